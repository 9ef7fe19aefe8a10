' Mirrors a DataSourceSettings object into combo boxes: setting Configuration parses the text and
' fills the lists, and reading it writes the lists back into that object and returns its text.
Imports System.IO.Ports
Public Class frmSerialDataSourceConfig
    Private mDataSourceSettings As DataSourceSettings

    ''' <summary>
    ''' The port settings as text; setting it shows them in the lists (empty text: the defaults).
    ''' </summary>
    Public Property Configuration() As String
        Get
            mDataSourceSettings.PortName = cmbPort.Text
            ' CInt throws on text that is not a number, so reading Configuration can fail on typed
            ' input.
            mDataSourceSettings.BaudRate = CInt(cmbBaudRate.Text)
            mDataSourceSettings.DataBits = CInt(cmbDataBits.Text)
            ' List positions are cast straight to enum values, so each list's order must follow
            ' its enum's order.
            mDataSourceSettings.Parity = CType(cmbParity.SelectedIndex, Parity)
            ' The stop-bit list starts at StopBits.One, so index 0 gives value 1 and index 1 gives
            ' Two.
            mDataSourceSettings.StopBits = CType(cmbStopBits.SelectedIndex + 1, StopBits)
            mDataSourceSettings.Handshaking = CType(cmbFlowControl.SelectedIndex, Handshake)

            Return mDataSourceSettings.ToString()
        End Get
        Set(ByVal value As String)
            mDataSourceSettings = If(String.IsNullOrEmpty(value), New DataSourceSettings(), DataSourceSettings.FromString(value))
            cmbPort.Text = mDataSourceSettings.PortName
            cmbBaudRate.Text = mDataSourceSettings.BaudRate.ToString()
            cmbDataBits.Text = mDataSourceSettings.DataBits.ToString()
            cmbParity.SelectedIndex = CInt(mDataSourceSettings.Parity)
            ' Undoes the getter's +1 offset, so StopBits.One selects index 0.
            cmbStopBits.SelectedIndex = CInt(mDataSourceSettings.StopBits) - 1
            cmbFlowControl.SelectedIndex = CInt(mDataSourceSettings.Handshaking)
        End Set
    End Property

    Private Sub lblBaudRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBaudRate.Click

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
