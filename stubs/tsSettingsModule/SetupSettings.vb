' Plain stand-in for the admin shell's tsSettingsModule type library (not to be had): the host object that the
' applets of 010 receive in Init, with only the members they call. Its options come from one settings file (FromFile),
' its tree items are nodes of a real TreeView (TreeObject), its toolbar buttons items of a real ToolStrip
' (ToolbarObject), and it keeps the loaded modules by name; a host window shows the tree and the toolbar.
Namespace tsSettingsModule

    Public Class SetupSettings

        Public ReadOnly Options As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Modules As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Raised when a toolbar button is clicked (its key).</summary>
        Public Event ButtonClick(ByVal key As String)

        Public Property TreeObject As Object = New TreeView With {.HideSelection = False}
        Public Property ToolbarObject As Object = New ToolStrip
        Public Property SettingsConnection As Object
        Public Property ApplicationPath As String = AppDomain.CurrentDomain.BaseDirectory
        Public Property ConfigurationName As String = "tsAdm"

        Public ReadOnly Property Tree As TreeView
            Get
                Return DirectCast(TreeObject, TreeView)
            End Get
        End Property

        Public ReadOnly Property Toolbar As ToolStrip
            Get
                Return DirectCast(ToolbarObject, ToolStrip)
            End Get
        End Property

        ''' <summary>
        ''' The settings of one settings file: &lt;ConnectionString&gt; (a .NET SQL Server connection string), then
        ''' &lt;Option Key="…" [Value="…"]/&gt; entries; an option without a value answers the connection string.
        ''' ServerName and DatabaseName answer the connection string's server and database unless the file sets them.
        ''' </summary>
        Public Shared Function FromFile(ByVal fileName As String) As SetupSettings
            Dim settings As New SetupSettings
            Dim doc As XDocument = XDocument.Load(fileName)
            Dim connectionString As String = CStr(doc.Root.Element("ConnectionString"))
            Dim builder As New Data.SqlClient.SqlConnectionStringBuilder(connectionString)
            settings.Options("ServerName") = builder.DataSource
            settings.Options("DatabaseName") = builder.InitialCatalog
            For Each opt As XElement In doc.Root.Elements("Option")
                settings.Options(CStr(opt.Attribute("Key"))) = If(opt.Attribute("Value") Is Nothing, connectionString, CStr(opt.Attribute("Value")))
            Next
            If doc.Root.Element("ConfigurationName") IsNot Nothing Then settings.ConfigurationName = CStr(doc.Root.Element("ConfigurationName"))
            Return settings
        End Function

        Public Function GetOption(ByVal key As String) As Object
            Dim value As Object = Nothing
            If key IsNot Nothing AndAlso Options.TryGetValue(key, value) Then Return value
            Return Nothing
        End Function

        Private Function FindNode(ByVal key As String) As TreeNode
            Dim found() As TreeNode = Tree.Nodes.Find(key, True)
            Return If(found.Length = 0, Nothing, found(0))
        End Function

        ''' <summary>Adds a tree item under the item parentKey; a parent that is not there yet becomes a root item.</summary>
        Public Sub AddTreeSubitem(ByVal key As String, ByVal caption As String, Optional ByVal parentKey As String = "")
            RemoveTreeSubitem(key)
            Dim nodes As TreeNodeCollection = Tree.Nodes
            If Not String.IsNullOrEmpty(parentKey) AndAlso parentKey <> key Then
                Dim parent As TreeNode = FindNode(parentKey)
                If parent Is Nothing Then parent = Tree.Nodes.Add(parentKey, parentKey)
                nodes = parent.Nodes
            End If
            nodes.Add(key, If(String.IsNullOrEmpty(caption), key, caption)).EnsureVisible()
        End Sub

        Public Sub RemoveTreeSubitem(ByVal key As String)
            Dim node As TreeNode = FindNode(key)
            If node IsNot Nothing Then node.Remove()
        End Sub

        Public Sub SelectNode(ByVal key As String)
            Dim node As TreeNode = FindNode(key)
            If node IsNot Nothing Then Tree.SelectedNode = node
        End Sub

        ''' <summary>Adds a toolbar button (shown by its key when it has no caption); a key naming a separator adds one.</summary>
        Public Sub AddButton(ByVal key As String, ByVal caption As String, ByVal style As Integer)
            Toolbar.Items.RemoveByKey(key)
            Dim item As ToolStripItem
            If key.ToUpperInvariant().Contains("SEPARATOR") Then
                item = New ToolStripSeparator
            Else
                item = New ToolStripButton(If(String.IsNullOrEmpty(caption), key, caption))
                AddHandler item.Click, Sub() RaiseEvent ButtonClick(key)
            End If
            item.Name = key
            Toolbar.Items.Add(item)
        End Sub

        Public Sub SetEnabled(ByVal key As String, ByVal enabled As Boolean)
            For Each item As ToolStripItem In Toolbar.Items.Find(key, False)
                item.Enabled = enabled
            Next
        End Sub

        Public Sub SetChecked(ByVal key As String, ByVal checked As Boolean)
            For Each item As ToolStripItem In Toolbar.Items.Find(key, False)
                If TypeOf item Is ToolStripButton Then DirectCast(item, ToolStripButton).Checked = checked
            Next
        End Sub

        Public Function GetModuleObj(ByVal name As String) As Object
            Dim value As Object = Nothing
            If name IsNot Nothing AndAlso Modules.TryGetValue(name, value) Then Return value
            Return Nothing
        End Function

        ''' <summary>The shell's licence; this stand-in holds none, so nothing is licensed.</summary>
        Public Function GetLicense() As Object
            Return Nothing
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
