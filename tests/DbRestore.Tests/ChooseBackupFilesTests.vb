''' <summary>
''' 012's backup file list (frmChooseBackupFiles, as Startup shows it): the location choice "Choose a folder" opens the
''' folder dialog once, and working on the list afterwards keeps the folder chosen.
''' </summary>
Public Class ChooseBackupFilesTests

    <Fact>
    Public Sub TheFolderDialogOpensOnlyWhenTheFolderIsChosen()
        Dim dialogs As Integer = 0
        Using form As New frmChooseBackupFiles(), user As New Timer With {.Interval = 300}
            AddHandler user.Tick, Sub()
                                      For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot form).ToList()
                                          dialogs += 1
                                          f.Close()
                                      Next
                                  End Sub
            user.Start()
            form.Show()
            DirectCast(form.Controls.Find("cmbDatabaseLocation", True).Single(), ComboBox).SelectedIndex = 2
            Assert.Equal(1, dialogs)
            Dim list = DirectCast(form.Controls.Find("lstBackupFiles", True).Single(), ListBox)
            list.Items.AddRange({"a.bak", "b.bak"})
            list.SelectedIndex = 0
            list.SelectedIndex = 1
            Assert.Equal(1, dialogs)
        End Using
    End Sub

End Class
