''' <summary>
''' A small find window for a rich text box: finds the typed text from the caret on (wrapping to the
''' start once) and selects it.
''' </summary>
Friend Class RichTextBoxFinder
    Inherits Form

    Private ReadOnly mTarget As RichTextBox
    Private ReadOnly txtFind As New TextBox
    Private ReadOnly chkMatchCase As New CheckBox
    Private ReadOnly cmdFindNext As New Button
    Private ReadOnly cmdClose As New Button

    Public Sub New(ByVal target As RichTextBox)
        mTarget = target
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        ClientSize = New Size(330, 70)
        txtFind.SetBounds(8, 10, 220, 20)
        chkMatchCase.SetBounds(8, 40, 200, 20)
        chkMatchCase.Text = "Match case"
        cmdFindNext.SetBounds(238, 8, 84, 24)
        cmdFindNext.Text = "Find next"
        cmdClose.SetBounds(238, 38, 84, 24)
        cmdClose.Text = "Close"
        Controls.AddRange(New Control() {txtFind, chkMatchCase, cmdFindNext, cmdClose})
        AcceptButton = cmdFindNext
        CancelButton = cmdClose
        AddHandler cmdFindNext.Click, AddressOf cmdFindNext_Click
        AddHandler cmdClose.Click, Sub() Hide()
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub

    Private Sub cmdFindNext_Click(ByVal sender As Object, ByVal e As EventArgs)
        If txtFind.TextLength = 0 Then Return
        Dim options As RichTextBoxFinds = If(chkMatchCase.Checked, RichTextBoxFinds.MatchCase, RichTextBoxFinds.None)
        Dim start As Integer = mTarget.SelectionStart + mTarget.SelectionLength
        Dim found As Integer = -1
        If start < mTarget.TextLength Then found = mTarget.Find(txtFind.Text, start, options)
        If found < 0 Then found = mTarget.Find(txtFind.Text, 0, options)
        If found >= 0 Then
            mTarget.ScrollToCaret()
            mTarget.Focus()
        Else
            System.Media.SystemSounds.Beep.Play()
        End If
    End Sub

End Class
