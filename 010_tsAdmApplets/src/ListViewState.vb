' Saves and restores the layout of list-style controls (a plain ListView, an ObjectListView and a
' TreeViewAdv with columns) as XML files named after each control, and adds helpers for scrolling,
' selection, top item and filling a ListView from a SQL reader. The save methods fill the Columns
' dictionary on an instance and then call ToFile. The restore methods call FromFile and apply the
' stored entries, swallowing failures such as a missing file. Two comparer classes give
' culture-aware ordering, one case-sensitive and one ignoring case, through IListViewSorter.
Imports System.Runtime.InteropServices
Imports QuataRo.Shared.Components.General
Imports System.Xml.Serialization
Imports QuataRo.Dialogs.Obneren
Imports System.IO
Imports QuataRo.Shared.Components.IO

Public Class ListViewTextSort

    Implements IListViewSorter

    ''' <summary>
    ''' Case-sensitive comparison under the current culture; the result is negative, zero or
    ''' positive as lhs sorts before, equal to or after rhs.
    ''' </summary>
    Public Function Compare(ByVal lhs As String, ByVal rhs As String) As Integer Implements IListViewSorter.Compare

        Return String.Compare(lhs, rhs, False, Globalization.CultureInfo.CurrentCulture)

    End Function

End Class

Public Class ListViewTextCaseInsensitiveSort

    Implements IListViewSorter

    ''' <summary>
    ''' Same as the case-sensitive sorter but ignoring case, so "abc" and "ABC" compare as zero.
    ''' </summary>
    Public Function Compare(ByVal lhs As String, ByVal rhs As String) As Integer Implements IListViewSorter.Compare

        Return String.Compare(lhs, rhs, True, Globalization.CultureInfo.CurrentCulture)

    End Function

End Class

<ComVisible(False), Serializable()> Public Class ListViewState

    Public SelectedItem As String = String.Empty
    ''' <summary>
    ''' The value format depends on which save method filled it: "displayIndex:width" for a
    ''' ListView, a width alone for tree columns, or the special "__STATE__", "__SELECTED__" and
    ''' "__SELECTEDTEXT__" keys for an ObjectListView.
    ''' </summary>
    Public Columns As SerializableDictionary(Of String, String)
    ''' <summary>
    ''' Set only by SaveTreeColumns, from the last column whose SortOrder is not None; nothing shown
    ''' here reads it back.
    ''' </summary>
    Public SortColumnName As String
    Public SortColumnOrder As SortOrder

    <DllImport("user32.dll")>
    Public Shared Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean

    End Function

    <DllImport("user32.dll")>
    Private Shared Function GetScrollPos(ByVal hWnd As IntPtr, ByVal nBar As Integer) As Integer

    End Function

    <DllImport("user32.dll")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    End Function

    Const LVM_FIRST As Integer = &H1000
    ''' <summary>
    ''' LVM_FIRST + 20 gives &amp;H1014; the bar value 0 makes GetScrollPos read the horizontal
    ''' scroll bar.
    ''' </summary>
    Const LVM_SCROLL As Integer = (LVM_FIRST + 20)
    Const SBS_HORZ As Integer = 0

    Public Shared Function GetHorizontalScroll(ByVal lv As ListView) As Integer

        Return GetScrollPos(lv.Handle, SBS_HORZ)

    End Function

    ''' <summary>
    ''' Scrolls left by 10000 pixels to reach the left edge, then right by pos, so pos acts as an
    ''' absolute offset (such as one from GetHorizontalScroll) rather than a step relative to the
    ''' current position.
    ''' </summary>
    Public Shared Sub SetHorizontalScroll(ByVal lv As ListView, ByVal pos As Integer)

        SendMessage(lv.Handle, LVM_SCROLL, New IntPtr(-10000), IntPtr.Zero)
        SendMessage(lv.Handle, LVM_SCROLL, New IntPtr(pos), IntPtr.Zero)

    End Sub

    ''' <summary>
    ''' Writes this instance as XML to Name + ".xml" in the local folder and replaces any existing
    ''' file of that name.
    ''' </summary>
    Public Sub ToFile(ByVal Name As String)

        Dim filename As String
        filename = Path.Combine(ObnerenCommonPath.GetObnerenLocalFolder(), Name + ".xml")

        Dim s As XmlSerializer = New XmlSerializer(GetType(ListViewState))
        Dim ws As StreamWriter = New StreamWriter(filename)

        s.Serialize(ws, Me)

        ws.Close()
        ws.Dispose()

    End Sub

    ''' <summary>
    ''' Reads the file that ToFile wrote under the same name; FileMode.Open throws when no file
    ''' exists, and every restore method here catches that and leaves the control unchanged.
    ''' </summary>
    Public Shared Function FromFile(ByVal Name As String) As ListViewState

        Dim filename As String
        filename = Path.Combine(ObnerenCommonPath.GetObnerenLocalFolder(), Name + ".xml")

        Dim s As XmlSerializer = New XmlSerializer(GetType(ListViewState))
        Using rs As FileStream = New FileStream(filename, FileMode.Open)
            FromFile = CType(s.Deserialize(rs), ListViewState)
        End Using

    End Function

    ''' <summary>
    ''' A negative index, such as -1 from GetSelectedIndex, is ignored, and an out-of-range index is
    ''' swallowed by the Catch; other items stay selected.
    ''' </summary>
    Public Shared Sub SetSelectedIndex(ByVal lv As ListView, ByVal Index As Integer)

        Try
            If Index >= 0 Then
                Dim itm As ListViewItem = lv.Items(Index)
                itm.Selected = True
                itm = Nothing
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Returns -1 when nothing is selected, a value SetSelectedIndex ignores.
    ''' </summary>
    Public Shared Function GetSelectedIndex(ByVal lv As ListView) As Integer

        If (lv.SelectedItems.Count > 0) Then
            Return lv.SelectedItems.Item(0).Index
        Else
            Return -1
        End If

    End Function

    Public Shared Sub SetTopIndex(ByVal lv As ListView, ByVal Index As Integer)

        Try
            If Index >= 0 Then
                Dim itm As ListViewItem = lv.Items(Index)
                lv.TopItem = itm
                lv.TopItem = itm
                lv.TopItem = itm
            End If
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' TopItem is Nothing when the list is empty, so reading Index throws and -1 is returned.
    ''' </summary>
    Public Shared Function GetTopIndex(ByVal lv As ListView) As Integer

        Dim idx As Integer

        Try
            idx = lv.TopItem.Index
        Catch ex As Exception
            idx = -1
        End Try

        Return idx

    End Function

    ''' <summary>
    ''' Matches saved keys to columns by Tag; for example "2:150" gives DisplayIndex 2 and Width
    ''' 150. Any exception, such as a key with no matching column, ends the loop, so the columns
    ''' after that entry keep their current layout.
    ''' </summary>
    Friend Shared Sub RestoreColumnLayout(ByVal lv As ListView)

        Dim lvs As ListViewState
        Dim kvp As KeyValuePair(Of String, String)

        Try
            lvs = ListViewState.FromFile(lv.Name)
            For Each kvp In lvs.Columns
                Dim spl() As String = kvp.Value.Split(":"c)
                Dim h As ColumnHeader = GetColumnByTag(lv, kvp.Key)

                h.DisplayIndex = CInt(spl(0))
                h.Width = CInt(spl(1))
                h = Nothing
            Next

        Catch

        End Try

    End Sub

    Friend Shared Sub RestoreTreeColumns(ByVal lv As QuataRo.Controls.Tree.TreeViewAdv)

        Try

            Dim lvs As ListViewState = FromFile(lv.Name)

            ' The current columns are copied out and the control is cleared so they can be
            ' re-added in saved order; each matched column gets its saved width and is set to
            ' Nothing in the array so it is not added twice.
            Dim colums(lv.Columns.Count - 1) As QuataRo.Controls.Tree.TreeColumn

            lv.Columns.CopyTo(colums, 0)
            lv.Columns.Clear()

            For Each kvp In lvs.Columns


                For tc As Integer = 0 To colums.Length - 1
                    Dim col As QuataRo.Controls.Tree.TreeColumn = colums(tc)
                    If col IsNot Nothing AndAlso col.Header = kvp.Key Then

                        col.Width = CInt(kvp.Value)
                        lv.Columns.Add(col)
                        colums(tc) = Nothing

                    End If
                Next

            Next

            ' Columns that had no saved entry are appended after the saved ones, in their original
            ' relative order.
            For Each col As QuataRo.Controls.Tree.TreeColumn In colums
                If col IsNot Nothing Then
                    lv.Columns.Add(col)
                End If
            Next

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Keys each column by its Tag; a column at display position 1 with width 80 is stored as
    ''' "1:80". Two columns with the same Tag make Add throw before anything is written.
    ''' </summary>
    Friend Sub SaveListViewColumns(lv As System.Windows.Forms.ListView)

        Columns = New SerializableDictionary(Of String, String)
        For Each col As ColumnHeader In lv.Columns

            Columns.Add(CStr(col.Tag), col.DisplayIndex & ":" & col.Width.ToString())

        Next

        ToFile(lv.Name)

    End Sub

    Friend Sub SaveObjectListViewState(lv As BrightIdeasSoftware.ObjectListView, ByVal extrainfo As String)

        If lv IsNot Nothing Then

            Columns = New SerializableDictionary(Of String, String)

            ' The control's own state bytes are stored as Base64 so they fit in the string
            ' dictionary.
            Columns.Add("__STATE__", Convert.ToBase64String(lv.SaveState()))

            Try

                ' SelectedObjects(0) throws when nothing is selected, and the Catch then leaves
                ' "__SELECTED__" out; ItemID is resolved late-bound.
                Columns.Add("__SELECTED__", CStr(lv.SelectedObjects(0).ItemID))

            Catch

            End Try

            Try

                Columns.Add("__SELECTEDTEXT__", extrainfo)

            Catch

            End Try

            ToFile(lv.Name)

        End If

    End Sub

    ''' <summary>
    ''' The FilterMenuBuilder labels are shared fields, so setting them affects the filter menus of
    ''' every ObjectListView, not just lv.
    ''' </summary>
    Friend Shared Sub ApplyMenuLabels(ByVal lv As BrightIdeasSoftware.ObjectListView)

        lv.MenuLabelGroupBy = ResourceStrings.GetText141()
        lv.MenuLabelLockGroupingOn = ResourceStrings.GetText142()
        lv.MenuLabelSortAscending = ResourceStrings.GetText143()
        lv.MenuLabelSortDescending = ResourceStrings.GetText144()
        lv.MenuLabelTurnOffGroups = ResourceStrings.GetText145()
        lv.MenuLabelUnlockGroupingOn = ResourceStrings.GetText146()
        lv.MenuLabelUnsort = ResourceStrings.GetText147()

        BrightIdeasSoftware.FilterMenuBuilder.APPLY_LABEL = ResourceStrings.GetText137()
        BrightIdeasSoftware.FilterMenuBuilder.CLEAR_ALL_FILTERS_LABEL = ResourceStrings.GetText138()
        BrightIdeasSoftware.FilterMenuBuilder.FILTERING_LABEL = ResourceStrings.GetText139()
        BrightIdeasSoftware.FilterMenuBuilder.SELECT_ALL_LABEL = ResourceStrings.GetText140()

    End Sub

    Friend Shared Sub RestoreObjectListViewState(ByVal lv As BrightIdeasSoftware.ObjectListView, ByRef extrainfo As String)

        Dim lvs As ListViewState

        Try

            lvs = FromFile(lv.Name)

            ' The state is restored before the selection, so the saved sort and columns are in
            ' place when the item is located and scrolled into view.
            lv.RestoreState(Convert.FromBase64String(lvs.Columns("__STATE__")))

            Try

                Dim sel As String = lvs.Columns("__SELECTED__")

                For Each itm As Object In lv.Objects

                    ' Compares each model's ItemID late-bound to the saved string; only the first
                    ' match is selected.
                    If itm.ItemID = sel Then

                        lv.SelectedObject = itm
                        lv.EnsureModelVisible(itm)
                        Exit For

                    End If

                Next

                ' Reached only when reading "__SELECTED__" did not throw; if either key is
                ' missing, extrainfo keeps its incoming value.
                Dim str As String = lvs.Columns("__SELECTEDTEXT__").ToString()
                extrainfo = str

            Catch ex As Exception

            End Try

        Catch

        End Try

    End Sub

    Friend Sub SaveTreeColumns(lv As QuataRo.Controls.Tree.TreeViewAdv)

        Columns = New SerializableDictionary(Of String, String)
        For Each col As QuataRo.Controls.Tree.TreeColumn In lv.Columns

            ' The width is stored as a plain number keyed by header text, which RestoreTreeColumns
            ' parses with CInt.
            Columns.Add(col.Header, col.Width.ToString())
            If col.SortOrder <> SortOrder.None Then
                SortColumnName = col.Header
                SortColumnOrder = col.SortOrder
            End If

        Next

        ToFile(lv.Name)

    End Sub

    Friend Shared Sub FillListFromReader(ByVal lv As ListView, ByVal reader As SqlClient.SqlDataReader, ByVal translations As Dictionary(Of String, DelimitedPairs))

        Dim lvitm As ListViewItem

        ' EndUpdate is in Finally so painting resumes even when reading throws.
        lv.BeginUpdate()

        Try

            With lv

                .Items.Clear()

                While reader.Read()

                    ' The first column's text comes from the field named by its Tag, while the
                    ' item's Tag holds field 0 of the row.
                    lvitm = New ListViewItem(reader.Item(lv.Columns(0).Tag.ToString()).ToString().Trim())
                    lvitm.Tag = reader.Item(0)

                    With lvitm
                        For Each col As ColumnHeader In lv.Columns

                            ' A column whose field lookup fails adds no subitem, which shifts the
                            ' later values one column to the left.
                            Try
                                If col.Index > 0 Then

                                    Dim str As String = reader.Item(col.Tag.ToString()).ToString().Trim()

                                    If translations IsNot Nothing Then
                                        ' Looks up the translation table by column Tag and then
                                        ' the raw value; a missing table or value keeps the raw
                                        ' text.
                                        Try
                                            str = translations(col.Tag.ToString()).Pairs(str)
                                        Catch

                                        End Try
                                    End If

                                    .SubItems.Add(str)
                                End If

                            Catch

                            End Try

                        Next
                    End With

                    lv.Items.Add(lvitm)

                End While

            End With

        Catch ex As Exception

        Finally

            lv.EndUpdate()

        End Try

    End Sub

    ''' <summary>
    ''' Returns the first column whose Tag text equals Tag, or Nothing; a column with no Tag makes
    ''' ToString throw here.
    ''' </summary>
    Private Shared Function GetColumnByTag(ByVal lv As ListView, ByVal Tag As String) As ColumnHeader

        For Each lvitm As ColumnHeader In lv.Columns

            If lvitm.Tag.ToString() = Tag Then

                Return lvitm

            End If
        Next

        Return Nothing

    End Function

End Class

