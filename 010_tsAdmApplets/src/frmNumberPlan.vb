' Edits a DNRange bound through DataItem. Load copies its FromStr and ToStr into the two range
' boxes, and OK copies the boxes back. The type combo sets both boxes' content style and the
' advice link text, then rechecks whether OK can be used. Leaving the From box may fill the To box
' from it. OK is enabled only while both range boxes are valid and all three text boxes are
' non-empty.
Imports QuataRo.Shared.Components

Public Class frmNumberPlan
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.cmbType.Items.AddRange(New Object() {ResourceStrings.GetText175(), ResourceStrings.GetText173(), ResourceStrings.GetText174()})
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Writes go straight into the bound object, so DataSource must hold a DNRange or this
        ' assignment fails at run time.
        Dim ItemData As Obneren.DAL.DNRange = Me.DataItem.DataSource

        ItemData.FromStr = Me.txtDNFrom.Text
        ItemData.ToStr = Me.txtDNTo.Text
    End Sub

    Private Sub frmDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ItemData As Obneren.DAL.DNRange = Me.DataItem.DataSource
        Me.txtDNFrom.Text = ItemData.FromStr
        Me.txtDNTo.Text = ItemData.ToStr
    End Sub

    Private Sub cmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        If Me.cmbType.SelectedIndex = 0 Then
            Me.txtDNFrom.Style = TextBoxIP.enumContentStyle.DN
            Me.txtDNTo.Style = TextBoxIP.enumContentStyle.DN
            LinkLabelHelper.SetLinkText(Me.lnkAdvice, ResourceStrings.GetText077())
        ElseIf Me.cmbType.SelectedIndex = 1 Then
            Me.txtDNFrom.Style = TextBoxIP.enumContentStyle.IP
            Me.txtDNTo.Style = TextBoxIP.enumContentStyle.IP
            LinkLabelHelper.SetLinkText(Me.lnkAdvice, ResourceStrings.GetText135())
        Else
            Me.txtDNFrom.Style = TextBoxIP.enumContentStyle.Anything
            Me.txtDNTo.Style = TextBoxIP.enumContentStyle.Anything
            LinkLabelHelper.SetLinkText(Me.lnkAdvice, String.Empty)
        End If

        ' A style change can change whether the boxes are valid, so the OK state is recomputed
        ' here.
        EnableCmdOK(sender, e)
    End Sub

    Private Sub txtDNFrom_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDNFrom.Validated
        If Me.cmbType.SelectedIndex = 0 And Me.txtDNTo.TextLength = 0 Then
            ' For DN with an empty To box, a From value containing the decoded string X becomes a
            ' range: From "12X" yields To "12*" and From "120".
            If Me.txtDNFrom.Text.Contains(StringResolver.DecodeString(1237657359)) Then
                Me.txtDNTo.Text = Me.txtDNFrom.Text.Replace(StringResolver.DecodeString(1237657359), "*")
                Me.txtDNFrom.Text = Me.txtDNFrom.Text.Replace(StringResolver.DecodeString(1237657359), "0")
            End If

        ElseIf Me.txtDNTo.TextLength = 0 And Me.txtDNFrom.IsValid And Me.cmbType.SelectedIndex = 1 Then
            ' IP2 is read first, while From still holds the entered text, and only then is From
            ' reduced to IP.
            Me.txtDNTo.Text = Me.txtDNFrom.IP2
            Me.txtDNFrom.Text = Me.txtDNFrom.IP

        ElseIf Me.txtDNFrom.IsValid And Me.cmbType.SelectedIndex = 1 Then
            ' To is already filled, so only From is normalised to its IP part.
            Me.txtDNFrom.Text = Me.txtDNFrom.IP
        End If
    End Sub

    Private Sub EnableCmdOK(ByVal sender As Object, ByVal e As EventArgs) Handles txtDNFrom.TextChanged, txtDNTo.TextChanged, txtName.TextChanged
        ' This runs on every text change in the three boxes and after each type change. AndAlso
        ' stops at the first false test.
        Me.cmdOK.Enabled = Me.txtDNFrom.IsValid AndAlso Me.txtDNTo.IsValid AndAlso Me.txtName.TextLength > 0 AndAlso Me.txtDNFrom.TextLength > 0 AndAlso Me.txtDNTo.TextLength > 0
    End Sub

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetDataItemSource() As BindingSource
        Return DataItem
    End Function

    Friend Function GetNameTextBox() As TextBox
        Return txtName
    End Function

    Friend Function GetFromIpTextBox() As QuataRo.Shared.Components.TextBoxIP
        Return txtDNFrom
    End Function

    Friend Function GetToIpTextBox() As QuataRo.Shared.Components.TextBoxIP
        Return txtDNTo
    End Function

    ''' <summary>
    ''' Gives the applets read-only access to the combo, so they can read or set its selection.
    ''' </summary>
    Friend ReadOnly Property cbType() As ComboBox
        Get
            Return cmbType
        End Get
    End Property

End Class
