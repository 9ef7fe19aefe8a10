' A dialog for editing one route or creating a new one. On load it fills the provider, second
' provider, subscriber and credit type lists, then binds either the stored route (when ID is above
' zero) or a new route built from the ItemType of EditedRoute. The combo boxes are then set to the
' items whose IDs match the route. On confirm the chosen IDs are copied back onto the bound route,
' the route is saved, and the dialog closes with OK. The caller must set cnString, and also
' EditedRoute when ID is not positive.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren.DAL

Public Class frmRouteMultiEdit

#Region "PROPERTIES"

    Public cnString As String
    Public ID As Integer
    Public PBXID As Integer
    Friend EditedRoute As Obneren.DAL.Route
    Dim _binding As Boolean
    Dim _modified As Boolean

#End Region


#Region "CONSTRUCTOR"

    Friend Sub New()
        'код, необходимый для поддержки конструктора
        Me.InitializeComponent()
        Me._binding = True

    End Sub

#End Region

    Private Sub frmRouteMultiEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' One connection serves every repository below and is closed when the Using block
            ' ends. Any failure is shown in a message box, and the form stays open.
            Using cn As New SqlClient.SqlConnection(Me.cnString)
                cn.Open()
                Dim prmManager As New ProviderRepository(cn)

                Me.cmbProvider.DataSource = prmManager.GetAllProvidersByProcedure
                Me.cmbProvider.DisplayMember = "Name"
                ' A second, separate list is fetched because combo boxes bound to the same list
                ' object share one current position. Their selections would then move together.
                Me.cmbProvider2.DataSource = prmManager.GetAllProvidersByProcedure
                Me.cmbProvider2.DisplayMember = "Name"

                prmManager = Nothing

                With New AbonentRepository(cn)
                    Dim subscribers As List(Of Abonent) = .LoadAbonents(Me.PBXID, Nothing)

                    ' Puts an empty entry first so the subscriber list has a first choice that is
                    ' not a real subscriber.
                    subscribers.Insert(0, New Abonent()) ' Нулевой элемент.

                    Me.cmbSubscriber.DataSource = subscribers
                End With

                With New CurrencyNameRepository(cn)
                    ' Only the main currency is offered as a credit type.
                    Me.cmbCreditType.Items.Add(.GetCurrencyName(.GetMainCurrencyId()).Name)
                End With

                With New RouteRepository(cn)
                    Dim routeItem As Obneren.DAL.Route

                    ' An ID of zero or less means a new route. EditedRoute must then be set, or
                    ' reading its ItemType fails and the error goes to the message box.
                    If Me.ID > 0 Then

                        routeItem = .GetRouteById(Me.ID)

                    Else

                        Me._binding = True

                        routeItem = New Obneren.DAL.Route()

                        ' Sets defaults by type. Type 2 gets the SMS modem gateway and route
                        ' number -2. Type 1 gets route number 0 and trunk -1. Type 3 copies the
                        ' route number and uses trunk 0. Any other type keeps the Route defaults.
                        Select Case Me.EditedRoute.ItemType
                            Case 2
                                routeItem.Gateway = "hw.modem.sms"
                                routeItem.RouteNumber = -2
                            Case 1
                                routeItem.RouteNumber = 0
                                routeItem.Trunk = -1
                            Case 3
                                routeItem.RouteNumber = Me.EditedRoute.RouteNumber
                                routeItem.Trunk = 0
                        End Select
                    End If

                    Me.RouteBindingSource.DataSource = routeItem

                    ' Matches by ID rather than by object, because the route and the lists come
                    ' from separate loads.
                    For Each item As Provider In Me.cmbProvider.Items
                        If item.ID = routeItem.ProviderID Then
                            Me.cmbProvider.SelectedItem = item
                            Exit For
                        End If
                    Next

                    For Each item As Provider In Me.cmbProvider2.Items
                        If item.ID = routeItem.ProviderID2 Then

                            Me.cmbProvider2.SelectedItem = item
                            Exit For
                        End If
                    Next

                    For Each item As Abonent In Me.cmbSubscriber.Items
                        If item.ID = routeItem.AbonentID Then

                            Me.cmbSubscriber.SelectedItem = item
                            Exit For

                        End If
                    Next

                End With

                ' Cleared last, since setting the bindings and selections above may raise change
                ' events.
                Me._modified = False
            End Using

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(String.Format(ResourceStrings.GetText048(), ex.Message))
        End Try
    End Sub

    Private Sub cmdConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        With CType(Me.RouteBindingSource.DataSource, Obneren.DAL.Route)

            Using cn As New SqlClient.SqlConnection(Me.cnString)
                cn.Open()

                Dim routeManager As New RouteRepository(cn)

                ' Copies the combo selections onto the bound route before saving, because the
                ' combos are not bound to these ID fields.
                .ProviderID = DirectCast(cmbProvider.SelectedItem, Provider).ID
                .ProviderID2 = DirectCast(cmbProvider2.SelectedItem, Provider).ID
                .AbonentID = DirectCast(cmbSubscriber.SelectedItem, Abonent).ID

                routeManager.SaveRoute(CType(Me.RouteBindingSource.DataSource, Obneren.DAL.Route))
                routeManager = Nothing

                ' Passes the saved route's ID back to the caller, so a new route's ID can be read
                ' after OK.
                Me.ID = .ID

            End Using
        End With

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    End Sub

    Private Sub RouteDAL_CurrentItemChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        With CType(Me.RouteBindingSource.DataSource, Obneren.DAL.Route)
            ' OK is enabled only for item types 1 and 2. For any other type, it is disabled after
            ' the current item changes.
            Me.cmdOK.Enabled = ((.ItemType = 2) OrElse (.ItemType = 1))
        End With

        Me._modified = True

    End Sub

End Class
