''' <summary>
''' Start of the import program: the processor that frmMain drives, joined to the form. Files named on
''' the command line are handed to the processor, and the form starts importing them as it loads.
''' </summary>
Module modMain
    Friend WithEvents ServicesProcessor As New ServicesProcessor
    Private MainForm As frmMain

    Sub Main()
        Application.EnableVisualStyles()
        ServicesProcessor.ConnectionString = My.Settings.ConnectionString
        ServicesProcessor.Files.AddRange(My.Application.CommandLineArgs)
        MainForm = New frmMain
        Application.Run(MainForm)
    End Sub

    Friend Function AddSlash(ByVal Path As String) As String
        If Path.EndsWith("\") OrElse Path.EndsWith("/") Then Return Path
        Return Path & "\"
    End Function

    Private Sub ServicesProcessor_CallAdded() Handles ServicesProcessor.CallAdded
        MainForm.AddUpdateRecordStatus()
    End Sub

    Private Sub ServicesProcessor_FileStarted(Filename As String, FileIndex As Integer, FileCount As Integer) Handles ServicesProcessor.FileStarted
        MainForm.Invoke(Sub() MainForm.tsLabelStatus.Text = String.Format("{0} ({1}/{2})", IO.Path.GetFileName(Filename), FileIndex, FileCount))
    End Sub

    Private Sub ServicesProcessor_ProcessError(ex As Exception) Handles ServicesProcessor.ProcessError
        MainForm.Invoke(Sub() MessageBox.Show(MainForm, String.Format(My.Resources.ImportServices.ErrorMessage, ex.ToString()), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error))
    End Sub

    Private Sub ServicesProcessor_ProcessComplete(IsSuccess As Boolean) Handles ServicesProcessor.ProcessComplete
        MainForm.SetProcessingMode(False)
    End Sub
End Module
