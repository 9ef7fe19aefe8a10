Imports System.Data.SqlClient
Imports QuataRo.Dialogs.SQLConnect

Public Class SQLConnectDialogTests

    Private Shared Function NewDialog(ByVal password As String) As SQLConnectDialog
        Return New SQLConnectDialog With {
            .ConnectionInfo = New SqlConnectionStringBuilder With {.DataSource = UiDriver.ServerName, .InitialCatalog = "master",
                                                                   .IntegratedSecurity = False, .UserID = UiDriver.Login, .Password = password},
            .DisposeConnection = False}
    End Function

    <Fact>
    Public Sub ConnectsListsDatabasesAndHandsBackTheConnection()
        Dim dlg = NewDialog(UiDriver.Password)
        Dim result As DialogResult
        Dim stage As Integer = 0
        UiDriver.Run(Sub() result = dlg.ShowDialog(),
                     Sub()
                         If Not dlg.Visible Then Return
                         Select Case stage
                             Case 0
                                 dlg.cmbDatabaseName.DroppedDown = True
                                 stage = 1
                             Case 1
                                 ' The list is filled; the user picks from it a moment later, once its search has ended.
                                 If dlg.cmbDatabaseName.Items.Contains("master") Then stage = 2
                             Case 2
                                 dlg.cmbDatabaseName.DroppedDown = False
                                 dlg.cmbDatabaseName.Text = "master"
                                 DirectCast(UiDriver.FindControl(dlg, "cmdConnect"), Button).PerformClick()
                                 stage = 3
                         End Select
                     End Sub)
        Assert.Equal(DialogResult.OK, result)
        Assert.Equal(ConnectionState.Open, dlg.ActiveConnection.State)
        Assert.Equal("master", dlg.ActiveConnection.Database)
        Assert.Equal(UiDriver.ServerName, dlg.ConnectionInfo.DataSource)
        Assert.Equal(UiDriver.Login, dlg.ConnectionInfo.UserID)
        dlg.ActiveConnection.Close()
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsTheLoginErrorAndTheDialogStays()
        Dim dlg = NewDialog("wrong")
        Dim result As DialogResult
        Dim stage As Integer = 0
        Dim message As String = Nothing
        Dim stayed As Boolean
        UiDriver.Run(Sub() result = dlg.ShowDialog(),
                     Sub()
                         If Not dlg.Visible Then Return
                         Select Case stage
                             Case 0
                                 DirectCast(UiDriver.FindControl(dlg, "cmdConnect"), Button).PerformClick()
                                 stage = 1
                             Case 1
                                 Dim box = UiDriver.MessageBoxForm()
                                 If box IsNot Nothing Then
                                     message = UiDriver.MessageBoxText(box)
                                     box.Close()
                                     stage = 2
                                 End If
                             Case 2
                                 stayed = dlg.Visible AndAlso UiDriver.FindControl(dlg, "cmdConnect").Enabled
                                 dlg.Close()
                                 stage = 3
                         End Select
                     End Sub)
        Assert.Contains("Login failed for user 'sa'", message)
        Assert.True(stayed)
        Assert.NotEqual(DialogResult.OK, result)
        Assert.Null(dlg.ActiveConnection)
    End Sub
End Class
