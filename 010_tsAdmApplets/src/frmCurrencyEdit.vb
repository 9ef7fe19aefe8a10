' Edits one currency's list of exchange rates in a form bound to DataCurrency, whose DataSource
' must hold a CurrencyName and whose ConnectionString field must be set before any rate action
' runs. ShowRates loads the rates into lstRates. Toolbar, menu, double-click and key handlers send
' the user to ShowCurrencyRate, Add and Delete, and each of these opens its own SqlConnection and
' writes the change to the database before updating the list. Every new rate, whether typed in or
' fetched online by the shared FetchOnlineRate, points at the currency returned by
' GetMainCurrencyId. The list layout is restored on Load and saved when OK is clicked.
Imports System.Data.SqlClient
Imports QuataRo.Shared.Components

Public Class frmCurrencyEdit

    ''' <summary>
    ''' Each database action opens a fresh connection from this string, so it must be assigned
    ''' before ShowRates or any rate action is called.
    ''' </summary>
    Public ConnectionString As String

    Public Sub New()
        InitializeComponent()
        ' The handler is attached after InitializeComponent because txtName exists only once that
        ' call has run.
        AddHandler txtName.TextChanged, AddressOf txtName_TextChanged
    End Sub

    Public Sub ShowRates()
        ' The bound CurrencyName's ID selects the rates, and SetObjects replaces the whole list,
        ' so calling ShowRates again reloads it.
        Dim mCurrentObj As Obneren.DAL.CurrencyName = DataCurrency.DataSource
        Using SqlConn As New SqlConnection(ConnectionString)
            SqlConn.Open()
            Dim accessA As New CurrencyRateRepository(SqlConn)
            Dim crList As List(Of Obneren.DAL.CurrencyRate) = accessA.GetRates(mCurrentObj.ID)
            lstRates.SetObjects(crList)
            accessA = Nothing

            Dim accessN As New CurrencyNameRepository(SqlConn)
            ' The main currency is the target of every rate created here, so its own rate list and
            ' toolbar are locked.
            If mCurrentObj.ID = accessN.GetMainCurrencyId() Then
                lstRates.Enabled = False
                tsMain.Enabled = False
            End If
            accessN = Nothing
        End Using
    End Sub

#Region "Rates actions"
    Private Sub EditRate(sender As Object, e As EventArgs) Handles tsbEdit.Click, mnuEdit.Click
        ShowCurrencyRate()
    End Sub
    Private Sub ShowCurrencyRate()
        Using mFrm As New frmRate
            If lstRates.SelectedObject IsNot Nothing Then

                ' Circumvent a bug in ObjectListView. Follow this discussion to know more :
                ' http://sourceforge.net/projects/objectlistview/forums/forum/987919/topic/4863973

                Dim rate As Obneren.DAL.CurrencyRate = lstRates.SelectedObject
                ' The dialog edits a copy so that Cancel or a failed save leaves the listed object
                ' unchanged.
                Dim tmpRate As Obneren.DAL.CurrencyRate = New Obneren.DAL.CurrencyRate

                QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.CopyTo(rate, tmpRate)
                mFrm.DataRate.DataSource = tmpRate
                Try
                    Using SqlConn As New SqlConnection(ConnectionString)
                        SqlConn.Open()
                        mFrm.txtToCurrency.Text = rate.ToCurrencyName
                        mFrm.txtCurrency.Text = rate.CurrencyName

                        ' The connection stays open while the modal dialog is shown and is reused
                        ' for the save.
                        If mFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Dim accessA As New CurrencyRateRepository(SqlConn)
                            If accessA.SaveRate(tmpRate) Then
                                ' Only after SaveRate returns True are the edited values copied
                                ' back onto the listed object. RefreshSelectedObjects then redraws
                                ' the row because the model changed in place rather than being
                                ' replaced.
                                QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.CopyTo(tmpRate, rate)
                                lstRates.RefreshSelectedObjects()
                            End If
                        End If
                    End Using
                Catch ex As Exception
                    MessageBox.Show(String.Format(ResourceStrings.GetText052(), ex.Message))
                End Try
            End If
        End Using
    End Sub

    Public Sub Add()
        Dim mCurrentCurrency As Obneren.DAL.CurrencyName = DataCurrency.DataSource
        ' A currency with an ID of zero or below has no saved row yet, so it cannot own rates and
        ' the user is told so instead.
        If mCurrentCurrency.ID > 0 Then
            Using mFrm As New frmRate
                Try
                    Using SqlConn As New SqlConnection(ConnectionString)
                        SqlConn.Open()
                        Dim accessN As New CurrencyNameRepository(SqlConn)
                        Dim domCurrency As Obneren.DAL.CurrencyName = accessN.GetCurrencyName(accessN.GetMainCurrencyId())

                        ' The defaults are today's date and a rate value of 1 toward the main
                        ' currency, which the user can change in the dialog.
                        Dim mItem As New Obneren.DAL.CurrencyRate
                        mItem.CurrencyID = mCurrentCurrency.ID
                        mItem.CurrencyName = mCurrentCurrency.Name
                        mItem.RateDate = DateTime.Now.Date
                        mItem.RateValue = 1
                        mItem.ToCurrencyID = domCurrency.ID
                        mItem.ToCurrencyName = domCurrency.Name


                        mFrm.DataRate.DataSource = mItem
                        mFrm.txtToCurrency.Text = mItem.ToCurrencyName
                        mFrm.txtCurrency.Text = mItem.CurrencyName

                        If mFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                            Dim accessA As New CurrencyRateRepository(SqlConn)
                            ' Only the currency, date and value are passed to AddRate.
                            ' ToCurrencyID and ToCurrencyName on the list item just mirror what
                            ' the dialog displayed.
                            Dim res As Integer = accessA.AddRate(mItem.CurrencyID, mItem.RateDate, mItem.RateValue)
                            ' A positive result is taken as the new row's key and stored on the
                            ' item before it joins the list. Zero or less is reported together
                            ' with the rate date.
                            If res > 0 Then
                                mItem.ID = res
                                lstRates.AddObject(mItem)
                                lstRates.EnsureModelVisible(mItem)
                            Else
                                MessageBox.Show(String.Format(ResourceStrings.GetText058(), mItem.RateDate), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If

                        End If
                    End Using
                Catch ex As Exception
                    MessageBox.Show(String.Format(ResourceStrings.GetText052(), ex.Message))
                End Try
            End Using
        Else
            MessageBox.Show(ResourceStrings.GetText222(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
    Public Sub Delete()
        Dim items As New List(Of Obneren.DAL.CurrencyRate)

        Try
            ' Nothing happens when no row is selected or the user answers No. The prompt shows how
            ' many rows are selected.
            If lstRates.SelectedObjects.Count > 0 AndAlso MessageBox.Show(String.Format(ResourceStrings.GetText075(), lstRates.SelectedObjects.Count), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Cursor.Current = Cursors.WaitCursor
                Using SqlConn As New SqlConnection(ConnectionString)
                    Try
                        SqlConn.Open()
                        Dim accessA As New CurrencyRateRepository(SqlConn)
                        ' Rows are deleted one at a time, and a row whose DeleteRate returns False
                        ' stays in the list. For example, with three rows selected and the second
                        ' refused, only the first and third are removed.
                        For Each item As Object In lstRates.SelectedObjects
                            Dim obj As Obneren.DAL.CurrencyRate = CType(item, Obneren.DAL.CurrencyRate)
                            If accessA.DeleteRate(obj) Then
                                items.Add(obj)
                            End If
                        Next
                        accessA = Nothing
                        lstRates.RemoveObjects(items)
                    Catch ex As Exception
                        ' If a delete throws partway through, the rows already deleted are still
                        ' removed from the list so it matches the database, and the remaining rows
                        ' stay.
                        lstRates.RemoveObjects(items)
                        MessageBox.Show(String.Format(ResourceStrings.GetText052(), ex.Message))
                    End Try
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeleteCurrencyRate(sender As Object, e As EventArgs) Handles tsbRemove.Click, mnuRemove.Click
        Delete()
    End Sub
    Private Sub AddCurrencyRate(sender As Object, e As EventArgs) Handles tsbAdd.Click, mnuAdd.Click
        Add()
    End Sub
    Private Sub colDoubleClick(sender As Object, e As EventArgs) Handles lstRates.DoubleClick
        ShowCurrencyRate()
    End Sub

    ''' <summary>
    ''' This function is shared, so the connection string is passed in rather than read from the
    ''' field. It returns the stored rate, or Nothing when the download fails, the insert is refused
    ''' or another error has been shown.
    ''' </summary>
    Friend Shared Function FetchOnlineRate(ByVal ConnectionString As String, ByVal fromCurrency As Obneren.DAL.CurrencyName) As Obneren.DAL.CurrencyRate
        Try
            Using SqlConn As New SqlConnection(ConnectionString)
                SqlConn.Open()
                Dim accessN As New CurrencyNameRepository(SqlConn)
                Dim euroCurrency As Obneren.DAL.CurrencyName = accessN.GetCurrencyName(accessN.GetMainCurrencyId())

                Dim client As New System.Net.WebClient()
                Dim response As String = String.Empty
                Try
                    ' The first three characters of each currency Name serve as the codes in the
                    ' query, so a name shorter than three characters throws and is reported by the
                    ' outer Catch. A failed download returns Nothing without any message.
                    response = client.DownloadString(String.Format("http://rate-exchange.appspot.com/currency?from={0}&to={1}", fromCurrency.Name.Substring(0, 3), euroCurrency.Name.Substring(0, 3)))
                Catch
                    Return Nothing
                End Try


                Dim document As New System.Xml.XmlDocument()
                ' Setting XmlResolver to Nothing stops the parser from fetching external resources
                ' referenced by the response.
                document.XmlResolver = Nothing
                document.LoadXml(response)

                Dim accessA As New CurrencyRateRepository(SqlConn)
                Dim ratevalue As New tsAdmApplets.Obneren.DAL.CurrencyRate
                ratevalue.CurrencyID = fromCurrency.ID
                ratevalue.CurrencyName = fromCurrency.Name
                ratevalue.RateDate = DateTime.Now.Date
                ' The rate comes from the text of the double element under to_currency and is
                ' parsed with the invariant culture. A value such as 1.25 therefore reads as one
                ' and a quarter whatever the user's regional settings are.
                ratevalue.RateValue = Decimal.Parse(document.SelectSingleNode("/to_currency/double/text()").InnerText, Globalization.CultureInfo.InvariantCulture)
                ratevalue.ToCurrencyID = euroCurrency.ID
                ratevalue.ToCurrencyName = euroCurrency.Name

                ' The fetched rate is stored at once, so callers only need to add it to their
                ' list.
                Dim recID As Integer = accessA.AddRate(ratevalue.CurrencyID, ratevalue.RateDate, ratevalue.RateValue)
                If recID > 0 Then
                    ratevalue.ID = recID
                    Return ratevalue
                Else
                    MessageBox.Show(String.Format(ResourceStrings.GetText058(), ratevalue.RateDate), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetText052(), ex.Message))
        End Try
        Return Nothing
    End Function

    Private Sub DownloadCurrencyRate(sender As Object, e As EventArgs) Handles tsbImportOnline.Click
        Try
            Dim mCurrentObj As Obneren.DAL.CurrencyName = DataCurrency.DataSource
            ' FetchOnlineRate reports its own errors and returns Nothing in those cases, which
            ' leaves the list as it is.
            Dim ratevalue As Obneren.DAL.CurrencyRate = FetchOnlineRate(ConnectionString, mCurrentObj)
            If ratevalue IsNot Nothing Then
                lstRates.AddObject(ratevalue)
                lstRates.EnsureModelVisible(ratevalue)
            End If
        Catch ex As Exception
            ' do nothing
        End Try
    End Sub
    Private Sub lstRates_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstRates.KeyPress
        With e
            ' Chr(13) is Enter, so pressing Enter on the list opens the selected rate just as a
            ' double-click does.
            If .KeyChar = Chr(13) Then ShowCurrencyRate()
        End With
    End Sub
    Private Sub lstRates_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstRates.KeyDown
        With e
            ' The Delete key takes the same confirmation path as the toolbar and menu.
            If .KeyCode = Keys.Delete Then Delete()
        End With
    End Sub
#End Region
#Region "Form"
    Private Sub SaveState()
        With New ListViewState
            .SaveObjectListViewState(lstRates, String.Empty)
        End With
    End Sub
    Private Sub LoadState()
        Try
            Dim customView As String = String.Empty
            ' A failure while restoring the saved layout is ignored so the form still opens.
            ListViewState.RestoreObjectListViewState(lstRates, customView)
        Catch
            'do nothing
        End Try
    End Sub
    Private Sub InitListView(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Menu labels are applied before the saved state is restored, and any error here is
            ' ignored.
            ListViewState.ApplyMenuLabels(lstRates)
            LoadState()
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            ' The list layout is saved when OK is clicked, and errors while saving are ignored.
            SaveState()
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
#End Region

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetCurrencyDataSource() As BindingSource
        Return DataCurrency
    End Function

    ''' <summary>
    ''' A currency needs a name before it can be saved.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' An empty name gives a TextLength of 0 and disables OK, and typing any character enables
        ' it again.
        cmdOK.Enabled = txtName.TextLength > 0
    End Sub

End Class
