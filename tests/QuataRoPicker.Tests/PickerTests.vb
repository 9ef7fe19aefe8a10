Imports QuataRo.Dialogs.Obneren

''' <summary>
''' 009's PBX picker against Obneren on the SQL Server stand-in (127.0.0.1,1433, or OBNEREN_SQL_SERVER): the
''' nodes and their PBXs it loads, and the PBX it hands back. A missing database is made from the schema steps.
''' </summary>
Public Class PickerTests

    Private Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("OBNEREN_SQL_SERVER"), "127.0.0.1,1433")
    Private Shared ReadOnly ConnectionString As String = "Data Source=" & Server & ";Initial Catalog=Obneren;User ID=sa;Password=StandIn#2026"

    <Fact>
    Public Sub GetItems_ShowsTheNodesWithTheirPbxs_AndReturnsThePbxChosen()
        EnsureDatabase(Server)
        Dim tag As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim pbxId As Integer
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Dim nodeId As Integer = Insert(cn, "INSERT INTO Nodes (Name) VALUES (@p0)", "Node " & tag)
            Insert(cn, "INSERT INTO PBX (NodeID, Name, PBXType) VALUES (@p0, @p1, @p2)", nodeId, "Alpha " & tag, "Dnepr")
            pbxId = Insert(cn, "INSERT INTO PBX (NodeID, Name, PBXType) VALUES (@p0, @p1, @p2)", nodeId, "Beta " & tag, "Dnepr")
        End Using

        Dim rows As New List(Of String)
        Dim result As List(Of Integer) = Nothing
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                Try
                    Using dlg As New frmSelectActivePBX
                        AddHandler dlg.Shown,
                            Sub()
                                ' The user's part: pick the second PBX of the node and press OK.
                                For Each item As BrightIdeasSoftware.OLVListItem In dlg.lstEquipment.Items
                                    rows.Add(String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text.Trim())))
                                    If item.RowObject.ID = pbxId AndAlso item.Text.Contains("Beta") Then dlg.lstEquipment.SelectObject(item.RowObject)
                                Next
                                dlg.cmdOK.PerformClick()
                                If dlg.Visible Then dlg.Close()
                            End Sub
                        result = dlg.GetItems(ConnectionString, frmSelectActivePBX.EnumSQLConnectionType.ADONET)
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(60000), "the picker did not close")
        If failure IsNot Nothing Then Throw New Exception("picker failed", failure)

        Dim nodeRow As Integer = rows.FindIndex(Function(r) r.Contains("Node " & tag))
        Assert.True(nodeRow >= 0, "node missing: " & String.Join(", ", rows))
        Assert.Contains("Alpha " & tag & "|Dnepr", rows(nodeRow + 1))
        Assert.Contains("Beta " & tag & "|Dnepr", rows(nodeRow + 2))
        Assert.Equal(New List(Of Integer) From {pbxId}, result)
    End Sub
End Class
