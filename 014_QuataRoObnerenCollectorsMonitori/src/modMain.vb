Module modMain
    Public frm As frmMain
    Public CollectorInstances As Dictionary(Of String, CollectorInstance)

    Sub Main()
        If Not SingleInstance.Start() Then
            SingleInstance.ShowFirstInstance()
            Exit Sub
        End If
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        frm = New frmMain
        Application.Run(frm)
        SingleInstance.Stop()
    End Sub
End Module
