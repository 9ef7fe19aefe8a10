' Edits the dated settings of one tariff for each plane. Before Load, TarifItem must hold a
' TarifView and _connectionString must be set; Load fills the currency and plane lists, and
' choosing a plane fills cmbRateDate with that plane's settings for the tariff. Choosing a date
' first writes the previously bound setting back through SaveTarifSettings, then ShowMe reloads
' the chosen setting from the database, binds it to TarifSettingsItem and fills the modifier and
' stage lists. ShowMe appends a synthetic modifier row with ID 0 that stands for the setting's own
' base rate, so edits to it go into TarifSetting.Tarif rather than a stored modifier. Each
' database action opens its own SqlConnection, and most failures are either shown in a message box
' or ignored.
Imports QuataRo.Shared.Components
Imports QuataRo.Shared.Components.SerializeExtensions
Imports tsAdmApplets.Obneren.DAL
Imports BrightIdeasSoftware
Imports tsAdmApplets.Obneren

Partial Public Class frmTarifEdit
    ''' <summary>
    ''' Every handler builds a new SqlConnection from this string, so it must be set before the form
    ''' loads.
    ''' </summary>
    Friend _connectionString As String
    Friend _selectedTarifId As Integer?

    ''' <summary>
    ''' Holds the setting ShowMe last loaded, and is set back to Nothing when no date is selected.
    ''' </summary>
    Friend _currentTarifSetting As TarifSetting


    ''' <summary>
    ''' Saves the column layout of both lists. RestoreState reads it back in Load.
    ''' </summary>
    Private Sub frmTarifDean_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveState()
    End Sub

    ''' <summary>
    ''' Wires the per-period rate column, restores list layouts, then fills the currency and plane
    ''' lists over one shared connection before showing the tariff name.
    ''' </summary>
    Private Sub frmTarifDean_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' colRate2 shows a modifier's Tarif scaled to the current rounding period; PutObjectText
        ' converts typed values back.
        colRate2.AspectGetter = AddressOf GetObjectText
        colRate2.AspectPutter = AddressOf PutObjectText
        ListViewState.ApplyMenuLabels(olvTarifModifiers)
        ListViewState.ApplyMenuLabels(olvTarifStages)

        ' Runs before any rows are loaded, so restored column settings apply to the lists from
        ' their first fill.
        RestoreState()
        ' Throws if TarifItem was not given a TarifView before the form is shown.
        Dim tarifData As TarifView = DirectCast(TarifItem.DataSource, TarifView)
        Using cn As New SqlClient.SqlConnection(_connectionString)
            cn.Open()
            Dim dac As New CurrencyNameRepository(cn)
            Dim currList As List(Of CurrencyName) = dac.ListCurrencyNames
            ' Setting DataSource selects the first currency, which raises SelectedValueChanged and
            ' copies its name into the three connection-cost mode lists.
            cmbCurrency.DataSource = currList
            cmbCurrency.DisplayMember = "Name"
            dac = Nothing

            Dim planeDAC As New PlaneAccess(cn)
            Dim planeList As List(Of Plane) = planeDAC.GetAllPlanes
            Me.cmbPlane.Items.AddRange(planeList.ToArray)
            ' Passes the tariff's PlaneID, or 0 when it is null, so the matching plane is
            ' preselected.
            LateBoundHelpers.SelectToolStripItem(cmbPlane, If(tarifData.PlaneID, 0))
            ' Falls back to the first plane when none matched. Setting SelectedIndex raises
            ' cmbPlane_SelectedIndexChanged, which loads the dated settings for that plane.
            If planeList.Count > 0 AndAlso cmbPlane.SelectedIndex < 0 Then
                cmbPlane.SelectedIndex = 0
            End If

            planeDAC = Nothing
        End Using

        txtRateName.Text = tarifData.Name
    End Sub

    ''' <summary>
    ''' Copies the edited name onto the bound TarifView and writes the current setting to the
    ''' database. Only the setting is written here; the name change stays on the TarifView object.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim tarifData As TarifView = DirectCast(TarifItem.DataSource, TarifView)
        tarifData.Name = txtRateName.Text
        SaveTarifSettings(Nothing)
    End Sub 'cmdOK_Click

    ''' <summary>
    ''' Stretches the name box and the plane list to fill their tool strips, leaving the label width
    ''' plus a 20 pixel margin.
    ''' </summary>
    Private Sub tbcActions_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        txtRateName.Size = New Size(Me.tsName.Width - tslName.Width - 20, txtRateName.Height)
        cmbPlane.Size = New Size(tsbPlan.Width - tslPlan.Width - 20, cmbPlane.Height)
    End Sub 'tbcActions_Resize

    ''' <summary>
    ''' Switching dates first saves the setting still bound to TarifSettingsItem, then ShowMe
    ''' rebinds to the newly selected one.
    ''' </summary>
    Private Sub cmbRateDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRateDate.SelectedIndexChanged
        ' The order matters: after ShowMe the binding points at the new setting, so edits to the
        ' old one would be lost. The type check skips the save when the binding holds a Type
        ' placeholder, as set by tsbDateRemove_Click.
        If TypeOf TarifSettingsItem.DataSource Is TarifSetting Then
            SaveTarifSettings(Nothing)
        End If

        ShowMe()
    End Sub 'cmbRateDate_SelectedIndexChanged

    ''' <summary>
    ''' Сохраняет данные в базу
    ''' </summary>
    ''' <param name="tarifData">Данные для сохранения(если Nothing, то берутся из контрола)</param>
    Private Sub SaveTarifSettings(tarifData As TarifSetting)

        Try
            ' Nothing is saved unless a TarifSetting is bound; a passed tarifData is also ignored
            ' in that case.
            If TypeOf (TarifSettingsItem.DataSource) Is TarifSetting Then
                Dim ac As TarifSetting = If(tarifData, DirectCast(TarifSettingsItem.DataSource, TarifSetting))
                Using cn As New SqlClient.SqlConnection(_connectionString)
                    Try
                        cn.Open()
                        Dim dac As New TarifSettingRepository(cn)

                        ' The currency comes from the combo at save time, so a save triggered by a
                        ' date or plane change still uses the currency shown for the outgoing
                        ' setting. A null selection throws and is reported by the inner Catch.
                        ac.CurrencyID = DirectCast(cmbCurrency.SelectedItem, CurrencyName).ID

                        dac.UpdateTarifSetting(ac)

                        dac = Nothing
                    Catch ex As Exception
                        ' Database and cast errors are shown to the user; anything else escaping
                        ' is swallowed by the outer Catch.
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Using

            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Содержит настройки тарифа
    ''' </summary>
    Public Sub ShowMe()

        ' Reloads the selected setting by ID instead of binding the combo's object, so the editor
        ' always starts from stored values.
        Dim selSetting As TarifSetting = DirectCast(cmbRateDate.SelectedItem, TarifSetting)
        If selSetting IsNot Nothing Then
            tabMain.Enabled = True
            tsbDateEdit.Enabled = True
            tsbDateRemove.Enabled = True

            Using cn As New SqlClient.SqlConnection(_connectionString)
                Try
                    cn.Open()
                    Dim SDAC As New TarifSettingRepository(cn)

                    Dim curSetting As TarifSetting = SDAC.GetTarifSetting(selSetting.ID)

                    ' Both the field and the binding are set before the remaining loads, so if a
                    ' later step throws they still point at this setting while the tab is
                    ' disabled.
                    _currentTarifSetting = curSetting
                    Me.TarifSettingsItem.DataSource = curSetting
                    ' Maps RoundTo to a rounding choice: 1 gives index 0, 60 gives index 1; any
                    ' other value, e.g. 30, gives -1 and is corrected to index 2, the custom entry
                    ' that enables txtRoundCustom.
                    cmbRoundDuration.SelectedIndex = (New List(Of Integer) From {1, 60}).IndexOf(curSetting.RoundTo)
                    If cmbRoundDuration.SelectedIndex = -1 Then cmbRoundDuration.SelectedIndex = 2

                    ' The checkbox shows the inverse of NoAccounts; its CheckedChanged handler
                    ' enables the accounting panel to match.
                    chkAccounting.Checked = Not curSetting.NoAccounts

                    ' Selects the currency by ID. When no item matches, the previous selection
                    ' stays and would be written by the next save.
                    For Each currItm As CurrencyName In Me.cmbCurrency.Items
                        If currItm.ID = curSetting.CurrencyID Then
                            Me.cmbCurrency.SelectedItem = currItm
                            Exit For
                        End If
                    Next

                    Dim rateDac As New TarifModifierRepository(cn)
                    Dim arrRate As List(Of TarifModifier) = rateDac.GetTarifModifiersByTarif(curSetting.ID)
                    ' Adds the base-rate row: ID 0 marks it as having no stored modifier, and its
                    ' Tarif mirrors the setting's own rate so it can be edited in the same list.
                    arrRate.Add(New TarifModifier With {
                        .ID = 0,
                        .Tarif = curSetting.Tarif,
                        .DayType = -1
                                })
                    Me.olvTarifModifiers.SetObjects(arrRate)
                    rateDac = Nothing

                    Dim stageDac As New TarifStageRepository(cn)
                    Me.olvTarifStages.SetObjects(stageDac.ListStagesByTarif(curSetting.ID))
                    stageDac = Nothing
                    SDAC = Nothing

                Catch ex As Exception
                    ' A failed load leaves the editor disabled with empty lists rather than
                    ' showing partial data.
                    tabMain.Enabled = False
                    olvTarifModifiers.ClearObjects()
                    olvTarifStages.ClearObjects()
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End Using
        Else
            ' No date selected: disables editing and date commands and clears the lists, as
            ' happens after the last date is removed.
            tabMain.Enabled = False
            tsbDateEdit.Enabled = False
            tsbDateRemove.Enabled = False
            _currentTarifSetting = Nothing
            olvTarifModifiers.ClearObjects()
            olvTarifStages.ClearObjects()

        End If
    End Sub


    ''' <summary>
    ''' Восстанавливает состояние ObjectListView
    ''' </summary>
    Private Sub RestoreState()
        ' Both lists use an empty key. Any restore error is ignored, leaving the designer layout.
        Try
            ListViewState.RestoreObjectListViewState(olvTarifModifiers, String.Empty)
            ListViewState.RestoreObjectListViewState(olvTarifStages, String.Empty)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Cохраняет состояние ObjectListView
    ''' </summary>
    Private Sub SaveState()
        ' Stores the layouts under the same empty key RestoreState reads.
        Dim state As New ListViewState
        state.SaveObjectListViewState(olvTarifModifiers, String.Empty)
        state.SaveObjectListViewState(olvTarifStages, String.Empty)
        state = Nothing
    End Sub

    Private Sub rateStagesShowMe()
    End Sub

    ''' <summary>
    ''' Creates a new dated setting for the selected plane and the bound tariff, using only the date
    ''' part of the chosen value.
    ''' </summary>
    Private Sub tsbDateAdd_Click(sender As Object, e As EventArgs) Handles tsbDateAdd.Click
        Dim tarifData As TarifView = DirectCast(TarifItem.DataSource, TarifView)

        Dim mPlane As Plane = DirectCast(cmbPlane.SelectedItem, Plane)
        Dim frmD As New frmTarifDate
        If frmD.ShowDialog = DialogResult.OK Then
            Dim mTarifSetting As TarifSetting
            Using cn As New SqlClient.SqlConnection(_connectionString)
                Try
                    cn.Open()
                    Dim sdac As TarifSettingRepository = New TarifSettingRepository(cn)
                    ' If no plane is selected, mPlane.ID throws, the Catch clears mTarifSetting,
                    ' and nothing is added.
                    Dim TarifSettingID As Integer = sdac.CreateTarifSetting(mPlane.ID, tarifData.ID, frmD.dtpDate.Value.Date)

                    mTarifSetting = sdac.GetTarifSetting(TarifSettingID)

                    ' The reloaded setting is appended to the date list, so it shows the values
                    ' stored in the database.
                    cmbRateDate.Items.Add(mTarifSetting)
                    sdac = Nothing
                Catch
                    mTarifSetting = Nothing
                End Try
            End Using

            If mTarifSetting IsNot Nothing Then
                ' Selecting the new entry raises cmbRateDate_SelectedIndexChanged, which saves the
                ' previous setting and loads this one.
                cmbRateDate.SelectedItem = mTarifSetting
            End If

        End If
        frmD.Dispose()
    End Sub

    Private Sub tsbDateRemove_Click(sender As Object, e As EventArgs) Handles tsbDateRemove.Click
        ' Asks for confirmation, showing the selected date text in the message.
        If MessageBox.Show(String.Format(ResourceStrings.GetText074(), cmbRateDate.Text), Application.ProductName, MessageBoxButtons.YesNo) = DialogResult.Yes Then
            Using cn As New SqlClient.SqlConnection(_connectionString)
                Try
                    cn.Open()
                    Dim sdao As New TarifSettingRepository(cn)

                    ' The date list changes only when the repository reports the delete succeeded;
                    ' errors are silently ignored.
                    If sdao.DeleteTarifSetting(DirectCast(cmbRateDate.SelectedItem, TarifSetting)) Then
                        Dim selIndex As Integer = cmbRateDate.SelectedIndex
                        ' The removed setting is unbound first so it is not saved again. The entry
                        ' before it is selected, or the new first entry when the first was removed.
                        ' ShowMe is called directly when the selection change did not load a setting.
                        TarifSettingsItem.DataSource = GetType(TarifSetting)
                        Me.cmbRateDate.Items.Remove(cmbRateDate.SelectedItem)
                        ' Worked cases: removing index 3 selects index 2; removing index 0 with
                        ' entries left selects the new index 0; removing the only entry sets -1,
                        ' which clears the editor through ShowMe.
                        cmbRateDate.SelectedIndex = If(selIndex > 0 OrElse cmbRateDate.Items.Count = 0, selIndex - 1, 0)
                        If Not TypeOf TarifSettingsItem.DataSource Is TarifSetting Then
                            ShowMe()
                        End If
                    End If

                    sdao = Nothing
                Catch
                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Changes the date of the selected setting. The button is enabled only while ShowMe has a
    ''' setting selected.
    ''' </summary>
    Private Sub tsbDateEdit_Click(sender As Object, e As EventArgs) Handles tsbDateEdit.Click
        Dim tarifData As TarifView = DirectCast(TarifItem.DataSource, TarifView)

        Dim mPlane As Plane = DirectCast(cmbPlane.SelectedItem, Plane)
        Dim frmD As New frmTarifDate
        Dim curSetting As TarifSetting = DirectCast(cmbRateDate.SelectedItem, TarifSetting)
        Dim selIndex = cmbRateDate.SelectedIndex
        ' Pre-fills the dialog with the stored date, or today when RecDate is null.
        frmD.dtpDate.Value = If(curSetting.RecDate, DateTime.Now.Date)
        If frmD.ShowDialog() = DialogResult.OK Then
            Using cn As New SqlClient.SqlConnection(_connectionString)
                Try
                    curSetting.RecDate = frmD.dtpDate.Value.Date
                    cn.Open()
                    Dim sdac As TarifSettingRepository = New TarifSettingRepository(cn)
                    sdac.UpdateTarifSettingDate(curSetting)
                    ' The setting is removed and its reloaded copy reinserted at the same index,
                    ' so the list shows the updated date text.
                    Me.cmbRateDate.Items.Remove(curSetting)

                    curSetting = sdac.GetTarifSetting(curSetting.ID)
                    cmbRateDate.Items.Insert(selIndex, curSetting)

                    sdac = Nothing
                Catch
                    curSetting = Nothing
                End Try
            End Using
            If curSetting IsNot Nothing Then
                ' Reselecting raises SelectedIndexChanged, which saves the bound setting and
                ' reloads it through ShowMe.
                cmbRateDate.SelectedItem = curSetting
            End If


        End If
        frmD.Dispose()
    End Sub

    Sub ShowTarifSettings()
        Return

    End Sub

    ''' <summary>
    ''' Puts the current currency name into the first entry of each connection-cost mode list.
    ''' Errors, such as no selected currency, leave the lists unchanged.
    ''' </summary>
    Private Sub cmbCurrency_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbCurrency.SelectedValueChanged
        Dim cdata As String
        Try
            cdata = DirectCast(cmbCurrency.SelectedItem, CurrencyName).Name
            cmbConnectionCostAddLessMode.Items(0) = cdata
            cmbConnectionCostAddMoreMode.Items(0) = cdata
            cmbConnectionCostBoundMode.Items(0) = cdata
        Catch
        End Try
    End Sub

    Private Sub chkAccounting_CheckedChanged(sender As Object, e As EventArgs) Handles chkAccounting.CheckedChanged
        pnlAccounting.Enabled = chkAccounting.Checked
    End Sub

    ''' <summary>
    ''' Saves the outgoing setting, then reloads the date list for the newly chosen plane and the
    ''' bound tariff.
    ''' </summary>
    Private Sub cmbPlane_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPlane.SelectedIndexChanged
        ' SaveTarifSettings checks the binding type again, so a Type placeholder here is still
        ' skipped.
        If TarifSettingsItem.DataSource IsNot Nothing Then
            SaveTarifSettings(Nothing)
            Try
            Catch
            End Try
        End If
        Dim mTarifData As TarifView = DirectCast(TarifItem.DataSource, TarifView)
        Dim mPlane As Plane = DirectCast(cmbPlane.SelectedItem, Plane)


        If mPlane IsNot Nothing Then
            Using cn As New SqlClient.SqlConnection(_connectionString)
                Try
                    cn.Open()
                    Dim rdac As TarifSettingRepository = New TarifSettingRepository(cn)

                    ' Nothing is passed as the third search argument, so the search is narrowed by
                    ' plane and tariff only.
                    Dim arrTarifSetting As List(Of TarifSetting) = rdac.SearchTarifSettings(mPlane.ID, mTarifData.ID, Nothing)

                    cmbRateDate.Items.Clear()
                    cmbRateDate.Items.AddRange(arrTarifSetting.ToArray)
                    ' Selecting index 0 loads the first setting through
                    ' cmbRateDate_SelectedIndexChanged.
                    If cmbRateDate.Items.Count > 0 Then
                        cmbRateDate.SelectedIndex = 0
                    End If
                    ' With no settings no selection change occurs, so ShowMe is called directly to
                    ' disable and clear the editor.
                    If arrTarifSetting.Count = 0 Then ShowMe()
                    rdac = Nothing
                Catch
                End Try
            End Using


        End If
    End Sub

    ''' <summary>
    ''' Writes a custom rounding period into the bound setting, renames colRate2 with the new value
    ''' and redraws every row, because the per-period rates depend on RoundTo.
    ''' </summary>
    Private Sub txtRoundCustom_TextChanged(sender As Object, e As EventArgs) Handles txtRoundCustom.TextChanged

        Try

            Dim curSetting As TarifSetting = DirectCast(TarifSettingsItem.DataSource, TarifSetting)
            ' Non-numeric text, or a number beyond the Int16 range, throws and is ignored, leaving
            ' RoundTo unchanged.
            curSetting.RoundTo = Convert.ToInt16(txtRoundCustom.Text)
            Me.colRate2.Text = String.Format(ResourceStrings.GetText212(), curSetting.RoundTo)
            olvTarifModifiers.RefreshObjects(olvTarifModifiers.Objects)

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Index 0 and 1 write fixed periods of 1 and 60 through txtRoundCustom, which updates RoundTo
    ''' via its TextChanged handler; any other index unlocks the box for a custom value.
    ''' </summary>
    Private Sub cmbRoundDuration_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRoundDuration.SelectedIndexChanged
        txtRoundCustom.Enabled = False
        Select Case cmbRoundDuration.SelectedIndex
            Case 0
                txtRoundCustom.Text = "1"
            Case 1
                txtRoundCustom.Text = "60"
            Case Else
                txtRoundCustom.Enabled = True
        End Select
    End Sub


    Private Sub tsbOptions_Click(sender As Object, e As EventArgs)
        Return
    End Sub

    Private Sub mnuRateAdd_Click(sender As Object, e As EventArgs) Handles mnuRateAdd.Click
        EditRate(False)
    End Sub

    ''' <summary>
    ''' Adds a modifier to the selected setting through the edit dialog. Any error, including no
    ''' selected setting, is swallowed.
    ''' </summary>
    Private Sub EditRate(ByVal IsAdd As Boolean)
        Dim curSetting As TarifSetting = DirectCast(cmbRateDate.SelectedItem, TarifSetting)
        Cursor.Current = Cursors.WaitCursor
        Using cn As New SqlClient.SqlConnection(_connectionString)
            Try
                Using frmRE As New frmTarifSettingEdit
                    cn.Open()
                    Dim rdac As New TarifModifierRepository(cn)
                    ' The dialog edits this new object directly through its binding source, so on
                    ' OK it already holds the user's values.
                    Dim newRate As New TarifModifier With {
                        .ID = 1,
                        .Tarif = 0,
                        .TarifID = curSetting.ID,
                        .DayType = 1
                    }
                    frmRE.GetTarifModifierBindingSource.DataSource = newRate
                    Dim drateId As Integer
                    If frmRE.ShowDialog = DialogResult.OK Then
                        Cursor.Current = Cursors.WaitCursor

                        ' The insert returns the new ID; the row is then updated and reloaded by
                        ' that ID so the list holds the stored values.
                        drateId = rdac.InsertTarifModifier(newRate)
                        rdac.UpdateTarifModifier(newRate)
                        newRate = rdac.GetTarifModifier(drateId)

                        ' New rows go to the top, leaving the base-rate row from ShowMe at the
                        ' end.
                        olvTarifModifiers.InsertObjects(0, New Collection From {newRate})
                        olvTarifModifiers.SelectObject(newRate)
                        olvTarifModifiers.EnsureModelVisible(newRate)
                        olvTarifModifiers.RefreshObjects(olvTarifModifiers.Objects)
                    End If

                    rdac = Nothing
                End Using
            Catch

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Deletes the selected modifiers after confirmation, showing the count in the message.
    ''' </summary>
    Private Sub RemoveRate()
        Dim rlist As New List(Of TarifModifier)

        Try
            If olvTarifModifiers.SelectedObjects.Count > 0 AndAlso
            MessageBox.Show(String.Format(ResourceStrings.GetText075(), olvTarifModifiers.SelectedObjects.Count),
            Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Cursor.Current = Cursors.WaitCursor
                Using cn As New SqlClient.SqlConnection(_connectionString)
                    Try

                        cn.Open()
                        Dim rdac As New TarifModifierRepository(cn)
                        ' Only rows the repository reports as deleted are collected, so rows that
                        ' failed stay in the list.
                        For Each rate As TarifModifier In olvTarifModifiers.SelectedObjects
                            If rdac.DeleteTarifModifierById(rate.ID) Then
                                rlist.Add(rate)
                            End If
                        Next
                        rdac = Nothing

                        olvTarifModifiers.RemoveObjects(rlist)
                        olvTarifModifiers.RefreshObjects(olvTarifModifiers.Objects)
                    Catch ex As Exception
                        ' Rows already deleted before an error are still removed from the list,
                        ' keeping it in step with the database.
                        olvTarifModifiers.RemoveObjects(rlist)
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Using

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Edits the selected modifier on a copy, so cancelling the dialog leaves the list row
    ''' untouched.
    ''' </summary>
    Private Sub EditRate()
        Cursor.Current = Cursors.WaitCursor

        Try
            If olvTarifModifiers.SelectedObject IsNot Nothing Then

                Using frmRE As New frmTarifSettingEdit
                    Dim newRate As New TarifModifier
                    CloneExtensions.CopyTo(DirectCast(olvTarifModifiers.SelectedObject, TarifModifier), newRate)
                    frmRE.GetTarifModifierBindingSource.DataSource = newRate
                    If frmRE.ShowDialog = DialogResult.OK Then
                        If newRate.ID <= 0 Then
                            ' The base-rate row has no stored modifier. Its value goes into the
                            ' setting's own Tarif, as with inline editing.
                            DirectCast(TarifSettingsItem.DataSource, TarifSetting).Tarif = newRate.Tarif
                            DirectCast(olvTarifModifiers.SelectedObject, TarifModifier).Tarif = newRate.Tarif
                            olvTarifModifiers.RefreshSelectedObjects()
                        Else

                        Using cn As New SqlClient.SqlConnection(_connectionString)

                            cn.Open()
                            Dim rdac As New TarifModifierRepository(cn)
                            ' The row is refreshed only when the update succeeds; the reloaded
                            ' values are copied into the selected object so the list keeps the
                            ' same instance.
                            If rdac.UpdateTarifModifier(newRate) Then
                                newRate = rdac.GetTarifModifier(newRate.ID)
                                CloneExtensions.CopyTo(newRate, olvTarifModifiers.SelectedObject)
                                olvTarifModifiers.RefreshSelectedObjects()

                            End If
                            rdac = Nothing

                        End Using
                        End If
                    End If
                End Using
            End If

        Catch
        End Try
    End Sub

    Private Sub mnuRateDelete_Click(sender As Object, e As EventArgs) Handles mnuRateDelete.Click
        RemoveRate()
    End Sub

    Private Sub mnuRateEdit_Click(sender As Object, e As EventArgs) Handles mnuRateEdit.Click
        EditRate()
    End Sub

    ''' <summary>
    ''' Editing is allowed for any selection, including the base-rate row, but deletion only when
    ''' the first selected row has a stored ID above 0.
    ''' </summary>
    Private Sub olvTarifModifiers_SelectionChanged(sender As Object, e As EventArgs) Handles olvTarifModifiers.SelectionChanged
        If olvTarifModifiers.SelectedObjects.Count > 0 AndAlso DirectCast(olvTarifModifiers.SelectedObjects(0), TarifModifier).ID > 0 Then
            mnuRateDelete.Enabled = True
            mnuRateEdit.Enabled = True
        ElseIf olvTarifModifiers.SelectedObjects.Count > 0 Then
            mnuRateDelete.Enabled = False
            mnuRateEdit.Enabled = True
        Else
            mnuRateDelete.Enabled = False
            mnuRateEdit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' For the base-rate row only the two rate columns can be edited inline; any other column
    ''' cancels and opens the dialog instead.
    ''' </summary>
    Private Sub olvTarifModifiers_CellEditStarting(sender As Object, e As CellEditEventArgs) Handles olvTarifModifiers.CellEditStarting
        Dim rate As TarifModifier = DirectCast(e.RowObject, TarifModifier)
        If rate.ID <= 0 AndAlso e.Column IsNot colRateValue AndAlso e.Column IsNot colRate2 Then
            e.Cancel = True
            If mnuRateEdit.Enabled Then EditRate()
        Else

            If e.Column Is colDayType Then
                ' The day-type column gets a drop-down of all DateTypeEnum values, preselected
                ' from the row; CellEditFinishing reads its SelectedItem.
                Dim typesList As List(Of DateTypeEnum) = New List(Of DateTypeEnum)(DirectCast(System.Enum.GetValues(GetType(DateTypeEnum)), IEnumerable(Of DateTypeEnum)))
                Dim _comboBox = New ComboBox()
                _comboBox.Bounds = e.CellBounds
                _comboBox.DropDownStyle = ComboBoxStyle.DropDownList
                With _comboBox
                    For Each itm In typesList
                        .Items.Add(itm)

                    Next

                    .SelectedItem = CType(rate.DayType, DateTypeEnum)
                    e.Control = _comboBox
                End With
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes the edited cell into the row, then saves it either as a stored modifier or as the
    ''' setting's base rate.
    ''' </summary>
    Private Sub olvTarifModifiers_CellEditFinishing(sender As Object, e As CellEditEventArgs) Handles olvTarifModifiers.CellEditFinishing
        If e.Cancel Then Exit Sub
        Dim rate As TarifModifier = DirectCast(e.RowObject, TarifModifier)
        Dim cursetting As TarifSetting
        Dim oldValue As Object = e.Value

        Try
            If e.Column Is colDayType Then
                ' The combo holds enum values, so the integer DayType is stored and handed back as
                ' the new cell value.
                rate.DayType = CInt(DirectCast(e.Control, ComboBox).SelectedItem)

                e.NewValue = rate.DayType
            ElseIf e.Column Is colRateValue Then
                rate.Tarif = CDec(e.NewValue)
            ElseIf e.Column Is colRate2 Then
                cursetting = DirectCast(TarifSettingsItem.DataSource, TarifSetting)
                ' Converts a per-period price back to the price per 60: with RoundTo 30, entering
                ' 1.5 gives 60 × 1.5 / 30 = 3. A RoundTo of 0 or less is treated as 1.
                rate.Tarif = 60 * CDec(e.NewValue) / If(cursetting.RoundTo <= 0, 1, cursetting.RoundTo)
            ElseIf e.Column Is colFromHour Then
                rate.TimeFrom = CInt(e.NewValue)
            ElseIf e.Column Is colToHour Then
                rate.TimeTo = CInt(e.NewValue)
            End If
            Using cn As New SqlClient.SqlConnection(_connectionString)
                cn.Open()
                Dim rdac As TarifModifierRepository
                ' Rows whose TarifID is not positive, such as the base-rate row built in ShowMe,
                ' are not written to the modifier table.
                If rate.TarifID > 0 Then
                    rdac = New TarifModifierRepository(cn)

                    If rdac.UpdateTarifModifier(rate) Then
                        rate = rdac.GetTarifModifier(rate.ID)
                        CloneExtensions.CopyTo(rate, olvTarifModifiers.SelectedObject)
                        olvTarifModifiers.RefreshObject(olvTarifModifiers.SelectedObject)

                    End If
                    rdac = Nothing

                Else
                    'Редактируется основная ставка
                    Dim mainSetting As TarifSetting = DirectCast(TarifSettingsItem.DataSource, TarifSetting)
                    ' The base rate changes only on the bound setting in memory; it is written to
                    ' the database by the next SaveTarifSettings.
                    Try
                        mainSetting.Tarif = rate.Tarif
                    Catch
                        e.Cancel = True
                    End Try
                End If
            End Using


        Catch ex As Exception
            ' Any conversion or database error cancels the edit.
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Insert always adds a row; Delete and Enter act only when the matching menu item is enabled,
    ''' which guards the base-rate row from deletion.
    ''' </summary>
    Private Sub olvTarifModifiers_KeyDown(sender As Object, e As KeyEventArgs) Handles olvTarifModifiers.KeyDown
        Select Case e.KeyCode
            Case Keys.Insert
                EditRate(False)
            Case Keys.Delete
                If mnuRateDelete.Enabled Then RemoveRate()
            Case Keys.Enter
                If mnuRateEdit.Enabled Then EditRate()
        End Select
    End Sub

    ''' <summary>
    ''' Adds a stage to the selected setting through the stage dialog, following the same insert,
    ''' update and reload steps as EditRate(Boolean).
    ''' </summary>
    Private Sub EditStage(ByVal IsAdd As Boolean)
        Dim curSetting As TarifSetting = DirectCast(cmbRateDate.SelectedItem, TarifSetting)
        Cursor.Current = Cursors.WaitCursor
        Using cn As New SqlClient.SqlConnection(_connectionString)
            Try
                Using frmRE As New frmTarifStageEdit
                    cn.Open()
                    Dim rdac As New TarifStageRepository(cn)
                    ' New stages start with MaxAmount 0 and ScaleFactor 1 before the dialog edits
                    ' them.
                    Dim newStage As New TarifStage With {
                        .TarifID = curSetting.ID,
                        .MaxAmount = 0,
                        .ScaleFactor = 1
                    }
                    frmRE.GetTarifStageBindingSource.DataSource = newStage
                    Dim drateId As Integer
                    If frmRE.ShowDialog = DialogResult.OK Then
                        Cursor.Current = Cursors.WaitCursor

                        drateId = rdac.InsertStage(newStage)
                        rdac.UpdateStage(newStage)
                        newStage = rdac.GetStage(drateId)

                        olvTarifStages.InsertObjects(0, New Collection From {newStage})
                        olvTarifStages.SelectObject(newStage)
                        olvTarifStages.EnsureModelVisible(newStage)
                        olvTarifStages.RefreshObjects(olvTarifStages.Objects)
                    End If

                    rdac = Nothing
                End Using
            Catch

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Deletes the selected stages after confirmation; only stages the repository reports as
    ''' deleted leave the list, even when a later delete throws.
    ''' </summary>
    Private Sub RemoveStage()
        Dim rlist As New List(Of TarifStage)

        Try
            If olvTarifStages.SelectedObjects.Count > 0 AndAlso
            MessageBox.Show(String.Format(ResourceStrings.GetText075(), olvTarifStages.SelectedObjects.Count),
            Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Cursor.Current = Cursors.WaitCursor
                Using cn As New SqlClient.SqlConnection(_connectionString)
                    Try

                        cn.Open()
                        Dim rdac As New TarifStageRepository(cn)
                        For Each stage As TarifStage In olvTarifStages.SelectedObjects
                            If rdac.DeleteStageById(stage.ID) Then
                                rlist.Add(stage)
                            End If
                        Next
                        rdac = Nothing

                        olvTarifStages.RemoveObjects(rlist)
                        olvTarifStages.RefreshObjects(olvTarifStages.Objects)
                    Catch ex As Exception
                        olvTarifStages.RemoveObjects(rlist)
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Using

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Edits a copy of the selected stage, so cancelling leaves the row unchanged; on a successful
    ''' update the reloaded stage is copied back into the selected object.
    ''' </summary>
    Private Sub EditStage()
        Cursor.Current = Cursors.WaitCursor

        Try
            If olvTarifStages.SelectedObject IsNot Nothing Then

                Using frmRE As New frmTarifStageEdit
                    Dim newStage As New TarifStage
                    CloneExtensions.CopyTo(DirectCast(olvTarifStages.SelectedObject, TarifStage), newStage)
                    frmRE.GetTarifStageBindingSource.DataSource = newStage
                    If frmRE.ShowDialog = DialogResult.OK Then

                        Using cn As New SqlClient.SqlConnection(_connectionString)

                            cn.Open()
                            Dim rdac As New TarifStageRepository(cn)
                            If rdac.UpdateStage(newStage) Then
                                newStage = rdac.GetStage(newStage.ID)
                                CloneExtensions.CopyTo(newStage, olvTarifStages.SelectedObject)
                                olvTarifStages.RefreshSelectedObjects()

                            End If
                            rdac = Nothing

                        End Using
                    End If
                End Using
            End If

        Catch
        End Try
    End Sub

    Private Sub mnuStagesAdd_Click(sender As Object, e As EventArgs) Handles mnuStagesAdd.Click
        EditStage(False)
    End Sub

    Private Sub mnuStagesEdit_Click(sender As Object, e As EventArgs) Handles mnuStagesEdit.Click
        EditStage()
    End Sub

    Private Sub mnuStagesDelete_Click(sender As Object, e As EventArgs) Handles mnuStagesDelete.Click
        RemoveStage()
    End Sub

    ''' <summary>
    ''' Both edit and delete need a selected stage with a stored ID above 0.
    ''' </summary>
    Private Sub olvTarifStages_SelectionChanged(sender As Object, e As EventArgs) Handles olvTarifStages.SelectionChanged
        If olvTarifStages.SelectedObjects.Count > 0 AndAlso DirectCast(olvTarifStages.SelectedObjects(0), TarifStage).ID > 0 Then
            mnuStagesDelete.Enabled = True
            mnuStagesEdit.Enabled = True
        Else
            mnuStagesDelete.Enabled = False
            mnuStagesEdit.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Cancels inline editing of stages without a stored ID, except in the colRateValue column.
    ''' </summary>
    Private Sub olvTarifStages_CellEditStarting(sender As Object, e As CellEditEventArgs)
        Dim stage As TarifStage = DirectCast(e.RowObject, TarifStage)
        If stage.ID <= 0 AndAlso e.Column IsNot colRateValue Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Writes an inline-edited amount or factor into the stage and saves it when it belongs to a
    ''' stored setting; conversion or database errors cancel the edit.
    ''' </summary>
    Private Sub olvTarifStages_CellEditFinished(sender As Object, e As CellEditEventArgs)
        Dim stage As TarifStage = DirectCast(e.RowObject, TarifStage)
        Dim oldValue As Object = e.Value

        Try
            If e.Column Is colStageAmount Then
                stage.MaxAmount = CLng(e.NewValue)
            ElseIf e.Column Is colStageFactor Then
                stage.ScaleFactor = CDec(e.NewValue)
            End If
            Using cn As New SqlClient.SqlConnection(_connectionString)
                cn.Open()
                ' Stages without a positive TarifID keep the change only in memory.
                If stage.TarifID > 0 Then
                    Dim rdac As New TarifStageRepository(cn)

                    If rdac.UpdateStage(stage) Then
                        stage = rdac.GetStage(stage.ID)
                        CloneExtensions.CopyTo(stage, olvTarifStages.SelectedObject)
                        olvTarifStages.RefreshObject(olvTarifStages.SelectedObject)

                    End If
                    rdac = Nothing
                End If
            End Using

        Catch
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Insert always adds a stage; Delete and Enter act only when the matching menu item is
    ''' enabled.
    ''' </summary>
    Private Sub olvTarifStages_KeyDown(sender As Object, e As KeyEventArgs) Handles olvTarifStages.KeyDown
        Select Case e.KeyCode
            Case Keys.Insert
                EditStage(False)
            Case Keys.Delete
                If mnuStagesDelete.Enabled Then RemoveStage()
            Case Keys.Enter
                If mnuStagesEdit.Enabled Then EditStage()
        End Select
    End Sub

    Private Sub cmbPlane_Click(sender As Object, e As EventArgs) Handles cmbPlane.Click
    End Sub

    ''' <summary>
    ''' Shows a modifier's rate for one rounding period, assuming Tarif is the price per 60 units:
    ''' Tarif 3 with RoundTo 30 shows 3 / 60 × 30 = 1.5, rounded to 7 decimals.
    ''' </summary>
    Private Function GetObjectText(rowObject As Object) As Object
        Dim dM As TarifModifier = DirectCast(rowObject, TarifModifier)
        Dim cT As TarifSetting = DirectCast(TarifSettingsItem.DataSource, TarifSetting)
        Return Math.Round(dM.Tarif / 60 * cT.RoundTo, 7).ToString
    End Function

    ''' <summary>
    ''' Inverse of GetObjectText: the typed value is multiplied by 60 and divided by RoundTo, which
    ''' is treated as 1 when 0 or less. Bad input is ignored.
    ''' </summary>
    Private Sub PutObjectText(rowObject As Object, newValue As Object)
        Dim dM As TarifModifier
        Try
            dM = DirectCast(rowObject, TarifModifier)
            Dim cT As TarifSetting = DirectCast(TarifSettingsItem.DataSource, TarifSetting)
            dM.Tarif = 60 * CDec(newValue) / If(cT.RoundTo <= 0, 1, cT.RoundTo)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns a modifier's DayType into its display text from the resource strings.
    ''' </summary>
    Private Function colDayType_AspectGetter(rowObject As Object) As Object
        Dim rate As TarifModifier = DirectCast(rowObject, TarifModifier)
        Select Case rate.DayType
            Case DateTypeEnum.Workday
                Return ResourceStrings.GetText250()
            Case DateTypeEnum.Holiday
                Return ResourceStrings.GetText221()
            Case DateTypeEnum.Sunday
                Return ResourceStrings.GetText240()
            Case DateTypeEnum.Saturday
                Return ResourceStrings.GetText128()
            ' The Unknown case has no body, so it leaves the Select and reaches the count below;
            ' values not listed return the text for Case Else.
            Case DateTypeEnum.Unknown
            Case Else
                Return ResourceStrings.GetText248()
        End Select

        ' Counts the list rows, stopping at two, to choose between one text for a list of at most
        ' one row and another for longer lists.
        Dim valid As Integer = 0

        For Each obj As Object In olvTarifModifiers.Objects
            valid = valid + 1
            If valid > 1 Then Exit For
        Next

        If valid <= 1 Then
            Return ResourceStrings.GetText242()
        Else
            Return ResourceStrings.GetText243()

        End If

    End Function

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetTarifBindingSource() As BindingSource
        Return TarifItem
    End Function

End Class
