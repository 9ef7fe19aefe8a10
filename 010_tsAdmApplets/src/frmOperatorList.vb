Imports BrightIdeasSoftware

<Microsoft.InteropFormTools.InteropForm()> _
Public Class frmOperatorList

    ''' <summary>
    ''' Set only by the OK handler when a row is selected, so it keeps its previous value if OK is
    ''' pressed with no selection.
    ''' </summary>
    Public Property URL As String

    <Serializable()> Public Class ProviderWebInfo
        Public Property Name As String
        Public Property URL As String
        Public Property Language As String
        Public Property Country As String
        Public Property UpdateDate As Date
    End Class

    ''' <summary>
    ''' Downloads the list as a UTF-8 string and builds one entry per "operator" element from its
    ''' uri, Name, Country, Language and UpdateDate attributes. Any exception, whether from the
    ''' download, the parse or a missing attribute, stops the loop, and the entries added before it
    ''' are still returned, so the list can be partial or empty.
    ''' </summary>
    Public Function GetProvidersList() As List(Of ProviderWebInfo)
        Dim result As New List(Of ProviderWebInfo)
        Dim address As New Uri("http://www.operators.example/eFactoringShop/op_w_u.xml")

        Dim wc As New Net.WebClient
        wc.Encoding = System.Text.Encoding.UTF8

        Try
            Dim response = wc.DownloadString(address)
            Dim xmlDoc As New Xml.XmlDocument()
            ' With no resolver, loading does not fetch external DTDs or entities referenced by the
            ' document.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(response)

            Dim providersNode = xmlDoc.GetElementsByTagName("operator")

            For Each xmlProvider As Xml.XmlNode In providersNode
                ' Date.Parse uses the invariant culture, so the same attribute text yields the
                ' same date whatever the user's regional settings.
                result.Add(New ProviderWebInfo With _
                {
                    .URL = xmlProvider.Attributes("uri").Value,
                    .Name = xmlProvider.Attributes("Name").Value,
                    .Country = xmlProvider.Attributes("Country").Value,
                    .Language = xmlProvider.Attributes("Language").Value,
                    .UpdateDate = Date.Parse(xmlProvider.Attributes("UpdateDate").Value, Globalization.CultureInfo.InvariantCulture)
                })
            Next
        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Also handling Click re-checks the selection when the user clicks without changing it,
    ''' keeping OK enabled only while a row is selected.
    ''' </summary>
    Private Sub lstProviders_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstProviders.SelectionChanged, lstProviders.Click
        Me.cmdOK.Enabled = (Me.lstProviders.SelectedObject IsNot Nothing)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If Me.lstProviders.SelectedObject IsNot Nothing Then
            ' DirectCast assumes every model object in the list is a ProviderWebInfo.
            Me.URL = DirectCast(Me.lstProviders.SelectedObject, ProviderWebInfo).URL
        End If
    End Sub

    Private Sub aTextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSearch.TextChanged
        ApplyFilter(Me.lstProviders, Me.txtSearch.Text)
    End Sub

    Private Sub ApplyFilter(ByVal olv As ObjectListView, ByVal filterText As String)
        ApplyFilter(olv, filterText, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' An empty or Nothing filter text gives a Nothing filter, which clears the renderer, the
    ''' column highlight and the model filter so that all rows show again.
    ''' </summary>
    Private Sub ApplyFilter(ByVal olv As ObjectListView, ByVal filterText As String, ByVal comparison As StringComparison)
        Dim filter As TextMatchFilter = Nothing
        If Not String.IsNullOrEmpty(filterText) Then
            filter = New TextMatchFilter(olv, filterText, comparison)
        End If

        If filter Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            olv.DefaultRenderer = New HighlightTextRenderer(filter)
            olv.DefaultRenderer = New HighlightTextRenderer() With _
            {
                .Filter = filter,
                .UseGdiTextRendering = False
            }
        End If

        ' A HighlightTextRenderer already set on the first column gets the same filter, so its
        ' highlighting follows the current search text.
        Dim tr As HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, HighlightTextRenderer)
        If tr IsNot Nothing Then
            tr.Filter = filter
        End If

        olv.ModelFilter = filter

        ' After filtering, the first visible row is selected, and the handler is then called
        ' directly so the OK button matches the new selection.
        If olv.Items.Count > 0 Then
            olv.SelectedIndex = 0
        End If

        lstProviders_SelectionChanged(Nothing, New System.EventArgs)
    End Sub

    Private Sub LstProviders_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles lstProviders.KeyPress
        ' Typing a letter or digit in the list while the search box is empty starts a search. For
        ' example, pressing "a" sets the box to "a" and puts the caret at position 1. The text
        ' change then runs ApplyFilter.
        If Char.IsLetterOrDigit(e.KeyChar) AndAlso Me.txtSearch.Text = String.Empty Then
            Me.txtSearch.Text = e.KeyChar
            Me.txtSearch.Focus()
            Me.txtSearch.SelectionStart = Me.txtSearch.Text.Length
        End If
    End Sub

    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        Me.lstProviders.Focus()
    End Sub

End Class
