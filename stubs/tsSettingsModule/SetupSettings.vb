' Plain stand-in for the admin shell's tsSettingsModule type library (not to be had): the host object that the
' applets of 010 receive in Init, with only the members they call. It keeps options, tree items, toolbar buttons
' and loaded modules in memory; a host fills them and shows them.
Namespace tsSettingsModule

    Public Class SetupSettings

        ''' <summary>One entry the applets added to the host's tree.</summary>
        Public Class TreeItem
            Public Key As String
            Public Caption As String
            Public ParentKey As String
        End Class

        ''' <summary>One button the applets added to the host's toolbar.</summary>
        Public Class ToolbarButton
            Public Key As String
            Public Caption As String
            Public Style As Integer
            Public Enabled As Boolean = True
            Public Checked As Boolean
        End Class

        Public ReadOnly Options As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly TreeItems As New List(Of TreeItem)
        Public ReadOnly Buttons As New List(Of ToolbarButton)
        Public ReadOnly Modules As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public SelectedKey As String

        Public Property TreeObject As Object
        Public Property ToolbarObject As Object
        Public Property SettingsConnection As Object
        Public Property ApplicationPath As String = AppDomain.CurrentDomain.BaseDirectory
        Public Property ConfigurationName As String = "tsAdm"
        Public Property License As Object

        Public Function GetOption(ByVal key As String) As Object
            Dim value As Object = Nothing
            If key IsNot Nothing AndAlso Options.TryGetValue(key, value) Then Return value
            Return Nothing
        End Function

        Public Sub AddTreeSubitem(ByVal key As String, ByVal caption As String, Optional ByVal parentKey As String = "")
            RemoveTreeSubitem(key)
            TreeItems.Add(New TreeItem With {.Key = key, .Caption = caption, .ParentKey = parentKey})
        End Sub

        Public Sub RemoveTreeSubitem(ByVal key As String)
            TreeItems.RemoveAll(Function(t) t.Key = key)
        End Sub

        Public Sub SelectNode(ByVal key As String)
            SelectedKey = key
        End Sub

        Public Sub AddButton(ByVal key As String, ByVal caption As String, ByVal style As Integer)
            Buttons.RemoveAll(Function(b) b.Key = key)
            Buttons.Add(New ToolbarButton With {.Key = key, .Caption = caption, .Style = style})
        End Sub

        Public Sub SetEnabled(ByVal key As String, ByVal enabled As Boolean)
            For Each b As ToolbarButton In Buttons.FindAll(Function(x) x.Key = key)
                b.Enabled = enabled
            Next
        End Sub

        Public Sub SetChecked(ByVal key As String, ByVal checked As Boolean)
            For Each b As ToolbarButton In Buttons.FindAll(Function(x) x.Key = key)
                b.Checked = checked
            Next
        End Sub

        Public Function GetModuleObj(ByVal name As String) As Object
            Dim value As Object = Nothing
            If name IsNot Nothing AndAlso Modules.TryGetValue(name, value) Then Return value
            Return Nothing
        End Function

        Public Function GetLicense() As Object
            Return License
        End Function

    End Class

    ''' <summary>Toolbar and tree keys the shell defines for every applet.</summary>
    Public NotInheritable Class Consts
        Public Const AddNewMeItem As String = "AddNewMeItem"
        Public Const EditMeItem As String = "EditMeItem"
        Public Const DeleteMeItem As String = "DeleteMeItem"
        Public Const Refresh As String = "Refresh"
        Public Const Categories As String = "Categories"
        Public Const CommandMine As String = "CommandMine"
    End Class

End Namespace
