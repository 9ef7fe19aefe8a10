' Manages the services linked to one tariff plan, where the plan is the Plane held in DataItem's
' DataSource and its services are shown in lstPlanServices. Add, edit and delete each open their
' own SqlConnection from ConnectionString and work through PlaneServiceRepository. Toolbar
' buttons, menu items, double-click, Enter and the Delete key all lead to these three methods.
' ConnectionString must be set, and DataItem must hold a Plane, before ShowServices or Add runs.
' The list's column layout is restored on load and saved only when OK is clicked.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports QuataRo.Shared.Components
Imports QuataRo.Shared.Components.SerializeExtensions
Imports tsAdmApplets.Obneren.DAL
Imports tsAdmApplets.Obneren

''' <summary>
''' Форма добавления/редактирования тарифного плана
''' </summary>
Public Class frmPlanEdit

#Region "Properties"

    ''' <summary>
    ''' Backing field for ConnectionString, which is also handed to each frmPlaneService dialog.
    ''' </summary>
    Private _connStr As String

    ''' <summary>
    ''' Строка подключения
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return _connStr
        End Get
        Set(value As String)
            _connStr = value
        End Set
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Получение списка сервисов 
    ''' </summary>
    Public Sub ShowServices()
        Dim plan As Plane = CType(DataItem.DataSource, Plane)

        Using conn As New SqlConnection(ConnectionString)
            conn.Open()

            Dim bll As New PlaneServiceRepository(conn)
            ' SetObjects replaces the whole list content, so calling ShowServices again reloads
            ' the list rather than appending to it.
            Dim list = bll.GetPlaneServices(plan.ID)
            lstPlanServices.SetObjects(list)
        End Using
    End Sub

    ''' <summary>
    ''' Редактирование параметров сервиса
    ''' </summary>
    Private Sub EditService()

        Using frm As New frmPlaneService
            With frm
                .ConnectionString = Me.ConnectionString

                ' With nothing selected the method returns before showing the dialog, and the
                ' Using block still disposes the form.
                If Me.lstPlanServices.SelectedObject Is Nothing Then
                    Exit Sub
                End If


                Dim sourceUser As PlaneService = CType(lstPlanServices.SelectedObject, DAL.PlaneService)

                ' The dialog edits a copy, so Cancel or a failed save leaves the object shown in
                ' the list unchanged.
                Dim user As New PlaneService
                sourceUser.CopyTo(user)

                .DataItem.DataSource = user

                Try
                    .cmdOK.Enabled = False

                    If .ShowDialog = DialogResult.OK Then
                        'Сохраняем данные
                        Using conn1 As New SqlConnection(Me.ConnectionString)
                            conn1.Open()
                            Dim bll As New PlaneServiceRepository(conn1)
                            ' The record is read back only after a successful save, so the row
                            ' shows stored values. Copying that record into sourceUser keeps the
                            ' same object instance in the list, which lets RefreshSelectedObjects
                            ' redraw the row in place.
                            If bll.SavePlaneService(user) Then
                                'Читаем
                                user = bll.GetPlaneService(user.ID)
                                user.CopyTo(sourceUser)
                                lstPlanServices.RefreshSelectedObjects()
                            End If
                        End Using
                    End If
                Catch ex As Exception
                    ' Errors from the dialog or the database are shown to the user. The list
                    ' object is changed only by the CopyTo call after a successful save.
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End With
        End Using

    End Sub

    ''' <summary>
    ''' Добавляем сервис
    ''' </summary>
    Public Sub Add()
        Dim plan As Plane = CType(DataItem.DataSource, Plane)
        ' A plan with ID zero or less has not been stored, so no service can be linked to it yet,
        ' and message 222 is shown instead.
        If plan.ID > 0 Then
            Using frm As New frmPlaneService
                With frm
                    .ConnectionString = Me.ConnectionString

                    Try
                        Using conn As New SqlClient.SqlConnection(Me.ConnectionString)
                            conn.Open()
                            Dim bll As New PlaneServiceRepository(conn)

                            ' A new link starts with ServiceID 1 and Amount 1 for this plan, and
                            ' the dialog edits val in place.
                            Dim val As New PlaneService
                            val.ServiceID = 1
                            val.Amount = 1
                            val.PlaneID = plan.ID

                            .DataItem.DataSource = val

                            If .ShowDialog = DialogResult.OK Then
                                Dim bll_u As New PlaneServiceRepository(conn)
                                Dim val_id As Integer
                                ' LinkPlaneService returns the new link's ID. A result of zero or
                                ' less counts as a failed link and is reported with the service
                                ' name, and nothing is saved.
                                val_id = bll_u.LinkPlaneService(val.PlaneID, val.ServiceID)

                                If val_id > 0 Then
                                    val.ID = val_id
                                    ' The values entered in the dialog are written onto the new
                                    ' link row. The row is then read back whatever
                                    ' SavePlaneService returns, and the added row is scrolled into
                                    ' view.
                                    bll_u.SavePlaneService(val)
                                    val = bll_u.GetPlaneService(val.ID)
                                    lstPlanServices.AddObject(val)
                                    lstPlanServices.EnsureModelVisible(val)
                                Else
                                    MessageBox.Show(String.Format(ResourceStrings.GetText056(), val.ServiceName), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                            End If
                        End Using
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End With
            End Using
        Else
            MessageBox.Show(ResourceStrings.GetText222(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Запрос на удаление
    ''' </summary>
    Public Sub Delete()
        ' Collects only the services whose delete succeeded, so only those rows are removed from
        ' the list.
        Dim list As New List(Of PlaneService)
        Try
            If lstPlanServices.SelectedObjects.Count > 0 Then
                If MessageBox.Show(String.Format(ResourceStrings.GetText075(), lstPlanServices.SelectedObjects.Count), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Cursor.Current = Cursors.WaitCursor
                    Using conn As New SqlClient.SqlConnection(Me.ConnectionString)
                        Try
                            conn.Open()

                            Dim bll As New PlaneServiceRepository(conn)
                            ' If one delete throws, the rest of the selection is skipped. The
                            ' Finally block still removes the rows already deleted, so the list
                            ' keeps matching the database.
                            For Each item In lstPlanServices.SelectedObjects
                                Dim user As PlaneService = CType(item, PlaneService)
                                If bll.DeletePlaneService(user) Then list.Add(user)
                            Next
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            lstPlanServices.RemoveObjects(list)
                        End Try
                    End Using
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Event Handlers"

    Private Sub tsbEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbEdit.Click, mnuEdit.Click
        EditService()
    End Sub

    Private Sub tsbRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRemove.Click, mnuRemove.Click
        Delete()
    End Sub

    Private Sub tsbAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAdd.Click, mnuAdd.Click
        Add()
    End Sub

    Private Sub lstPlanServices_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPlanServices.DoubleClick
        EditService()
    End Sub

    Private Sub lstPlanServices_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstPlanServices.KeyPress
        ' The Enter key opens the selected service for editing, the same as a double-click.
        If e.KeyChar = vbCr Then
            EditService()
        End If
    End Sub

    Private Sub lstPlanServices_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstPlanServices.KeyDown
        If e.KeyCode = Keys.Delete Then
            Delete()
        End If
    End Sub


    Private Sub SaveFormStateSettings()
        Dim settings As New ListViewState
        ' Layout is saved under an empty key, the same key LoadFormStateSettings reads.
        settings.SaveObjectListViewState(Me.lstPlanServices, String.Empty)
    End Sub

    Private Sub LoadFormStateSettings()
        Try
            ' A failed restore is ignored, so the form opens with its default column layout.
            ListViewState.RestoreObjectListViewState(Me.lstPlanServices, String.Empty)
        Catch

        End Try

    End Sub

    Private Sub frmPlanEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Menu labels are applied before the saved layout is restored.
            ListViewState.ApplyMenuLabels(Me.lstPlanServices)

            LoadFormStateSettings()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Only the OK button saves the layout. Closing the form any other way keeps the
            ' previously saved state.
            SaveFormStateSettings()
        Catch ex As Exception

        End Try

    End Sub

#End Region

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetDataItemSource() As BindingSource
        ' Returns the form's BindingSource itself, so callers can assign the Plane that
        ' ShowServices and Add read.
        Return DataItem
    End Function

End Class
