' Shows a dialog listing the PBX types built from the setup settings and lets the user pick one.
' Typing in the search box, or typing into the list while the box is empty, filters the list and
' highlights matches. After each filter pass the last chosen type is reselected and the OK button
' is re-evaluated. OK is enabled only while a row is selected, and a double-click accepts the
' dialog the same way.
Imports QuataRo.Shared.CSV

Public Class frmChoosePBXType

    ''' <summary>
    ''' Holds the last non-empty selection; a cleared selection leaves it unchanged, so it can be
    ''' restored after filtering.
    ''' </summary>
    Private selectedModule As PBXTypesModel

    Friend Sub New(ByVal setupSettings As tsSettingsModule.SetupSettings)

        InitializeComponent()
        Dim pbx_types As List(Of PBXTypesModel) = PBXTypesModel.BuildPBXTypes(setupSettings)
        ListViewState.ApplyMenuLabels(lstModules)
        lstModules.SetObjects(pbx_types)


    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged

        FilterList(lstModules, txtSearch.Text)

    End Sub

    Private Sub FilterList(ByVal list As BrightIdeasSoftware.ObjectListView, ByVal filterText As String)

        ' Matching ignores case, so "ab" matches "AB".
        FilterList(list, filterText, StringComparison.CurrentCultureIgnoreCase)
    End Sub
    Private Sub FilterList(ByVal list As BrightIdeasSoftware.ObjectListView, ByVal filterText As String, ByVal comparison As StringComparison)

        Dim filter As BrightIdeasSoftware.TextMatchFilter = Nothing
        ' Empty text leaves the filter as Nothing, which clears both filtering and highlighting so
        ' every row shows again.
        If String.IsNullOrEmpty(filterText) = False Then
            filter = New BrightIdeasSoftware.TextMatchFilter(list, filterText, comparison)
        End If

        ' Setup a default renderer to draw the filter matches
        If filter Is Nothing Then
            list.DefaultRenderer = Nothing
        Else
            list.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer(filter)
            list.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer() With {.Filter = filter, .UseGdiTextRendering = False}
        End If

        ' Some lists have renderers already installed
        Dim highlightingRenderer = TryCast(list.GetColumn(0).Renderer, BrightIdeasSoftware.HighlightTextRenderer)
        ' A column that already has a highlighting renderer gets the same filter, so its
        ' highlights match the default renderer's.
        If highlightingRenderer IsNot Nothing Then
            highlightingRenderer.Filter = filter
        End If

        list.ModelFilter = filter
        If list.Items.Count > 0 Then

            ' Brings back the previous choice after the visible rows have changed.
            list.SelectedObject = selectedModule
            list.EnsureModelVisible(selectedModule)

        End If

        ' Recomputes the OK button state, because filtering can change the selection.
        Me.lstModules_SelectionChanged(Nothing, New System.EventArgs)

    End Sub

    Private Sub lstModules_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstModules.SelectionChanged, lstModules.Click

        Me.cmdOK.Enabled = (Me.lstModules.SelectedObject IsNot Nothing)

        If Me.lstModules.SelectedObject Is Nothing Then Exit Sub

        selectedModule = DirectCast(Me.lstModules.SelectedObject, PBXTypesModel)

    End Sub

    Private Sub lstModules_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstModules.KeyPress
        'If we receive input and the search text box is empty...then let it
        If Char.IsLetterOrDigit(e.KeyChar) AndAlso Me.txtSearch.Text = String.Empty Then
            ' Setting the text raises TextChanged, which filters the list on this first character.
            Me.txtSearch.Text = e.KeyChar.ToString
            Me.txtSearch.Focus()
            Me.txtSearch.SelectionStart = Me.txtSearch.Text.Length 'Otherwise the next char "selects" the text 
            e.Handled = True
        End If
    End Sub

    Private Sub frmChoosePBXType_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Me.lstModules.Focus()

    End Sub

    Private Sub lstModules_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstModules.DoubleClick

        ' A double-click on empty space does nothing while no row is selected.
        If Me.cmdOK.Enabled = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

End Class
