Imports tsAdmApplets.Obneren.DAL

Public Class frmRouteEdit

    Public cnString As String
    Public ID As Integer
    Public PBXID As Integer
    Friend _sourceRoute As Obneren.DAL.Route
    Private fTypeChanged As Boolean
    Private fDoCheck As Boolean
    Dim CheckThread As System.Threading.Thread

    ''' <summary>
    ''' Fills the provider, subscriber and credit-type lists, then loads the route or builds a new
    ''' one. It binds the route, selects the list items whose IDs match it, sets up ItemTextBox from
    ''' the RouteNumber/Trunk values and starts background hardware detection. Any exception shows a
    ''' message and leaves the form partly filled.
    ''' </summary>
    Private Sub frmRouteEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Добавляем в список провайдеров и адонентов
        Dim VirtualCase As String = String.Empty

        Dim Entity As Obneren.DAL.Route

        Try

            Using cn As New SqlClient.SqlConnection(cnString)

                cn.Open()

                Dim mgrProv As New ProviderRepository(cn)

                ' Each provider combo box gets its own list, so the two boxes do not share one
                ' position in the form's binding context.
                Dim Provs As Generic.List(Of Obneren.DAL.Provider) = mgrProv.GetAllProvidersByProcedure()

                ProviderComboBox.DataSource = Provs
                ProviderComboBox.DisplayMember = "Name"

                Provs = mgrProv.GetAllProvidersByProcedure()

                Provider2ComboBox.DataSource = Provs
                Provider2ComboBox.DisplayMember = "Name"

                mgrProv = Nothing

                Dim mgrAbon As New AbonentRepository(cn)
                Dim Abons As Generic.List(Of Obneren.DAL.Abonent) = mgrAbon.LoadAbonents(PBXID, 0)
                ' An empty Abonent is placed first so the subscriber list has a blank entry when
                ' no subscriber ID matches below.
                Abons.Insert(0, New Obneren.DAL.Abonent())
                SubscriberComboBox.DataSource = Abons

                mgrAbon = Nothing

                Dim trc As New CurrencyNameRepository(cn)

                ' Only the name of the main currency is offered as a credit type.
                CreditTypeComboBox.Items.Add(trc.GetCurrencyName(trc.GetMainCurrencyId()).Name)

                trc = Nothing

                Dim tr As New RouteRepository(cn)

                ' An ID of zero or less means a new route. Its defaults come from
                ' _sourceRoute.ItemType, so _sourceRoute must be set. If it is Nothing, the
                ' exception reaches the catch below. Kinds not listed keep the new Route's own
                ' defaults.
                If ID > 0 Then

                    ' Данные существующей транзитной связи
                    Entity = tr.GetRouteById(ID)
                Else

                    ' Данные новой транзитной связи
                    fTypeChanged = True

                    Entity = New Obneren.DAL.Route

                    Select Case _sourceRoute.ItemType
                        Case Obneren.DAL.Route.RouteItemKind.Trunk

                            Entity.Gateway = "enter gateway"

                            Entity.RouteNumber = -2

                        Case Obneren.DAL.Route.RouteItemKind.GatewayGroup

                            Entity.RouteNumber = 0
                            Entity.Trunk = -1

                        Case Obneren.DAL.Route.RouteItemKind.WildCard
                            Entity.RouteNumber = _sourceRoute.RouteNumber
                            Entity.Trunk = 0
                    End Select

                End If

                ' Controls bound through RouteBindingSource edit this Route object directly, and
                ' the click handlers read it back from DataSource.
                RouteBindingSource.DataSource = Entity

                ' Заполняем свойства транка и абонента

                For Each Prov As Provider In ProviderComboBox.Items

                    If Prov.ID = Entity.ProviderID Then

                        ProviderComboBox.SelectedItem = Prov

                        Exit For

                    End If

                Next


                For Each Prov As Provider In Provider2ComboBox.Items

                    If Prov.ID = Entity.ProviderID2 Then

                        Provider2ComboBox.SelectedItem = Prov

                        Exit For

                    End If

                Next


                For Each Abon As Abonent In SubscriberComboBox.Items

                    If Abon.ID = Entity.AbonentID Then

                        SubscriberComboBox.SelectedItem = Abon

                        Exit For

                    End If

                Next

                ' RouteNumber -2 marks a gateway item and -1 a catch-all "*". Otherwise, Trunk -1
                ' means the box edits RouteNumber, and any other Trunk means it edits Trunk. For
                ' example, RouteNumber 5 with Trunk 12 shows "12" and gives "gateway 5, trunks:
                ' 12".
                If Entity.RouteNumber = -2 Then

                    ' An existing gateway item with no gateway hides the box. New items are
                    ' flagged by fTypeChanged and stay editable.
                    If String.IsNullOrEmpty(Entity.Gateway) And Not fTypeChanged Then

                        ItemTextBox.ReadOnly = True

                        ItemTextBox.Visible = False
                        ItemTextBox.Text = String.Empty

                        VirtualCase = "gateway"

                    Else

                        ItemTextBox.Text = Entity.Gateway
                        VirtualCase = String.Format("gateway {0}", Entity.Gateway)

                    End If

                ElseIf Entity.RouteNumber = -1 Then

                    ItemTextBox.ReadOnly = True

                    ItemTextBox.Visible = False
                    ItemTextBox.Text = (String.Empty)

                    VirtualCase = "*"

                ElseIf Entity.Trunk = -1 Then

                    ItemTextBox.Text = Entity.RouteNumber
                    VirtualCase = String.Format("trunks: {0}", Entity.RouteNumber)

                Else

                    ItemTextBox.Text = Entity.Trunk
                    VirtualCase = String.Format("gateway {0}, trunks: {1}", Entity.RouteNumber, Entity.Trunk)

                End If

                ItemLabel.Text = Entity.ItemTypeDescription

                ' RestrictStatus 0 picks one resource text, and any other value picks the other.
                StatusTextBox.Text = If(Entity.RestrictStatus = 0, ResourceStrings.GetText172(), ResourceStrings.GetText218())

                tr = Nothing

                ' Setting ItemTextBox.Text above raises TextChanged, which sets fDoCheck to True.
                ' Clearing it here means only later user edits make cmdOK re-check uniqueness.
                fDoCheck = False

                ' The loaded text is passed as the thread's start argument and becomes
                ' LinePattern.
                CheckThread = New Threading.Thread(AddressOf DetectAcode)
                CheckThread.Start(ItemTextBox.Text)

            End Using

        Catch ex As Exception

            MessageBox.Show(String.Format(ResourceStrings.GetText048(), ex.Message))

        End Try

    End Sub

    ''' <summary>
    ''' Rejects an empty value unless the kind allows it. A new route gets its ID from the
    ''' repository by kind; an edited existing route calls UpdateRouteValue. The handler then copies
    ''' the three combo selections into the route, saves it and closes with OK.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        Dim Entity As Obneren.DAL.Route = CType(RouteBindingSource.DataSource, Obneren.DAL.Route)

        ' This is the same rule that txtItem_TextChanged uses to enable OkButton: only Trunk and
        ' GatewayGroup may have an empty value.
        If (ItemTextBox.TextLength = 0) AndAlso (Not Entity.ItemType = tsAdmApplets.Obneren.DAL.Route.RouteItemKind.Trunk) AndAlso (Not Entity.ItemType = tsAdmApplets.Obneren.DAL.Route.RouteItemKind.GatewayGroup) Then
            Return
        End If

        Using cn As New SqlClient.SqlConnection(cnString)

            cn.Open()

            ' Добавляем в базу, если Id = 0

            If Entity.ID = 0 Then

                Dim mgrTran As New RouteRepository(cn)

                ' Val keeps the leading number of the text, so "12abc" gives 12 and "" gives 0.
                ' Kinds not listed keep ID 0 when SaveRoute is called.
                If Entity.ItemType = Obneren.DAL.Route.RouteItemKind.SingleRoute Then

                    Entity.ID = mgrTran.GetTranID(PBXID, ItemTextBox.Text)

                ElseIf Entity.ItemType = Obneren.DAL.Route.RouteItemKind.WildCard Then

                    Entity.ID = mgrTran.GetTranIDWildCard(PBXID, Val(ItemTextBox.Text), -1)

                ElseIf Entity.ItemType = Obneren.DAL.Route.RouteItemKind.UniversalWildCard Then

                    Entity.ID = mgrTran.GetTranIDWildCard(PBXID, Entity.RouteNumber, Val(ItemTextBox.Text))

                End If

                mgrTran = Nothing

            Else

                ' Обновляем данные, если код был изменён и обновление не повлияет на уникальность других записей

                If fDoCheck Then

                    Dim mgrTran As New RouteRepository(cn)

                    ' Проверка номера транка на уникальность

                    Try

                        ' A False result or any exception shows the resource message with the item
                        ' label. The form stays open with the text selected for correction.
                        If Not mgrTran.UpdateRouteValue(Entity, ItemTextBox.Text) Then
                            Throw New Exception
                        End If

                    Catch

                        MessageBox.Show(String.Format(ResourceStrings.GetText087(), ItemLabel.Text))

                        ItemTextBox.SelectAll()
                        ItemTextBox.Focus()

                        Return

                    End Try

                    mgrTran = Nothing

                End If

            End If

            ' Обновляем данные транка
            Dim mgrRoute As New RouteRepository(cn)

            Entity.ProviderID = CType(ProviderComboBox.SelectedItem, Provider).ID
            Entity.ProviderID2 = CType(Provider2ComboBox.SelectedItem, Provider).ID
            Entity.AbonentID = CType(SubscriberComboBox.SelectedItem, Abonent).ID

            mgrRoute.SaveRoute(Entity)

            mgrRoute = Nothing

            ' The caller can read the saved route's ID from this field after the dialog returns
            ' OK.
            ID = Entity.ID

        End Using

        Me.DialogResult = DialogResult.OK

        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

    End Sub

    ''' <summary>
    ''' Runs on CheckThread, not the UI thread. For levels 1 to 5 it runs a command built from a
    ''' resource format with PBXID, the pattern and the level. It reads column 0 as a description
    ''' and column 1 as a count. It stops at the first level with no calls or without a clear
    ''' leader, and the last accepted description is shown.
    ''' </summary>
    Public Sub DetectAcode(ByVal LinePattern)

        Dim PBXOrder As Integer = Me.PBXID

        Dim DetectedAcode As String = String.Empty

        Try
            Dim elb As String = ResourceStrings.GetText234()

            Using cn As New SqlClient.SqlConnection(cnString)

                cn.Open()

                ' Собираем статистику по вызовам
                ' Потом выбираем наиболее вероятный вариант


                For I = 1 To 5

                    Dim AcodePrefix As String = String.Format(elb, PBXOrder, LinePattern.ToString, I)

                    Dim cmd As New SqlClient.SqlCommand(AcodePrefix, cn)

                    ' Each level's query gets five seconds, so detection cannot hang the worker
                    ' for long.
                    cmd.CommandTimeout = 5

                    Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()

                        Dim CallsCount As Integer = 0

                        Dim CurrLinDescription As String = String.Empty
                        Dim CurrLinDescriptionCount As Integer = 0


                        While rdr.Read()

                            ' The leader is the first row with a nonzero count, not the largest
                            ' count; the code relies on the rows' order.
                            If CurrLinDescriptionCount = 0 Then
                                CurrLinDescriptionCount = rdr.GetInt32(1)
                                CurrLinDescription = rdr.GetString(0)
                            End If

                            CallsCount = CallsCount + rdr.GetInt32(1)

                        End While

                        If CallsCount = 0 Then

                            Exit For

                        End If

                        ' The leader must hold more than 95% of the calls. For example, 96 of 100
                        ' calls (0.96) is accepted, but 95 of 100 (0.95) ends the search.
                        If (CurrLinDescriptionCount / CallsCount) > 0.95 Then

                            DetectedAcode = CurrLinDescription

                        Else
                            Exit For

                        End If

                    End Using

                Next

                If Not DetectedAcode = String.Empty Then

                    ' Invoke moves the label change onto the UI thread, because this method runs
                    ' on a worker thread.
                    Invoke(Sub() Me.EquipmentAdviceLink.Text = "Recomended hardware (based on calls log): " & DetectedAcode)

                End If

            End Using

        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Re-evaluates OkButton, restarts detection for the new text and marks the value as edited so
    ''' cmdOK checks uniqueness.
    ''' </summary>
    Private Sub txtItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemTextBox.TextChanged

        Dim Entity As Obneren.DAL.Route = CType(RouteBindingSource.DataSource, Obneren.DAL.Route)

        OkButton.Enabled = If(ItemTextBox.Text.Trim.Length > 0 OrElse Entity.ItemType = tsAdmApplets.Obneren.DAL.Route.RouteItemKind.Trunk OrElse Entity.ItemType = tsAdmApplets.Obneren.DAL.Route.RouteItemKind.GatewayGroup, True, False)

        Try

            ' Exceptions here are ignored, for example when CheckThread is still Nothing during
            ' the first TextChanged raised from Load. Errors inside the aborted worker are
            ' swallowed by DetectAcode's own catch.
            CheckThread.Abort()

        Catch ex As Exception


        End Try

        CheckThread = New Threading.Thread(AddressOf DetectAcode)
        CheckThread.Start(ItemTextBox.Text)

        fDoCheck = True

    End Sub

End Class
