Imports System.IO.Ports
Public Class frmSerialDataSourceConfig
    Private mDataSourceSettings As DataSourceSettings

    Public ReadOnly Property Configuration() As String
        Get
            mDataSourceSettings.PortName = cmbPort.Text
            mDataSourceSettings.BaudRate = CInt(cmbBaudRate.Text)
            mDataSourceSettings.DataBits = CInt(cmbDataBits.Text)
            ' Parity and flow-control indices cast straight to their enums, so list order must
            ' match enum order.
            mDataSourceSettings.Parity = CType(cmbParity.SelectedIndex, Parity)
            ' Adding 1 skips StopBits.None, so index 0 gives One.
            mDataSourceSettings.StopBits = CType(cmbStopBits.SelectedIndex + 1, StopBits)
            mDataSourceSettings.Handshaking = CType(cmbFlowControl.SelectedIndex, Handshake)

            Return mDataSourceSettings.ToString()
        End Get
    End Property

    Private Sub lblBaudRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBaudRate.Click

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
