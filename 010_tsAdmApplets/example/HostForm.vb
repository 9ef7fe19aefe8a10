' The example host of the admin applets: the admin shell's part and no more. A window with the shell's
' tree, its toolbar and a panel; it creates every applet of tsAdmApplets, calls Init with the settings (one settings
' file), shows in the panel the applet that can process the selected tree key, and routes toolbar clicks, tree
' clicks, the context menu and the search box to that applet. Applets that stop (hidden strings etc.) are listed.
Imports System.Reflection

Public Class HostForm
    Inherits Form

    Public ReadOnly Settings As SetupSettings
    ''' <summary>The applets created, in the order they were loaded (an Init that stopped is listed in Errors).</summary>
    Public ReadOnly Applets As New List(Of Object)
    ''' <summary>What stopped: "Applet.Step: exception" for each creation, Init or call that threw.</summary>
    Public ReadOnly Errors As New List(Of String)
    ''' <summary>The applet shown in the panel.</summary>
    Public Property Current As Object

    Private ReadOnly pnlApplet As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
    Private ReadOnly lstErrors As New ListBox With {.Dock = DockStyle.Bottom, .Height = 90, .HorizontalScrollbar = True}
    Private ReadOnly txtSearch As New TextBox With {.Width = 160}
    ''' <summary>A tree key typed here is routed as a selection (for applets whose tree item stops at a hidden caption).</summary>
    Private ReadOnly txtKey As New TextBox With {.Width = 160}
    Private ReadOnly mnuMain As New MenuStrip

    Public Sub New(ByVal settings As SetupSettings)
        Me.Settings = settings
        Text = "Applet host - " & settings.ConfigurationName
        Size = New Drawing.Size(1000, 700)
        settings.Tree.Dock = DockStyle.Left
        settings.Tree.Width = 260
        settings.Toolbar.Dock = DockStyle.Top

        Dim mnuDialogs As New ToolStripMenuItem("Dialogs")
        For Each name As String In {"SQLLogin", "ChoosePBXDialog", "ArchiveWizardDialog"}
            Dim dialogName As String = name
            mnuDialogs.DropDownItems.Add(name, Nothing, Sub() ReportResult(dialogName, Function() OpenDialog(dialogName)))
        Next
        mnuMain.Items.Add(mnuDialogs)
        Dim tlbHost As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 28}
        tlbHost.Controls.AddRange({New Label With {.Text = "Key:", .AutoSize = True, .Padding = New Padding(0, 5, 0, 0)}, txtKey,
                                   New Label With {.Text = "Search:", .AutoSize = True, .Padding = New Padding(0, 5, 0, 0)}, txtSearch})

        Controls.Add(pnlApplet)
        Controls.Add(New Splitter With {.Dock = DockStyle.Left})
        Controls.Add(settings.Tree)
        Controls.Add(lstErrors)
        Controls.Add(settings.Toolbar)
        Controls.Add(tlbHost)
        Controls.Add(mnuMain)
        MainMenuStrip = mnuMain

        AddHandler settings.Tree.BeforeSelect, AddressOf Tree_BeforeSelect
        AddHandler settings.Tree.AfterSelect, Sub(s, e) SelectKey(e.Node.Name)
        AddHandler settings.Tree.NodeMouseClick, AddressOf Tree_NodeMouseClick
        AddHandler settings.ButtonClick, Sub(key) PressButton(key)
        AddHandler txtSearch.KeyDown, AddressOf txtSearch_KeyDown
        AddHandler txtKey.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter Then SelectKey(txtKey.Text)
    End Sub

    ''' <summary>The host with the settings of settingsFile (AppletHost.xml beside the program when Nothing).</summary>
    Public Shared Function Create(Optional ByVal settingsFile As String = Nothing) As HostForm
        If settingsFile Is Nothing Then settingsFile = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppletHost.xml")
        Return New HostForm(SetupSettings.FromFile(settingsFile))
    End Function

    ''' <summary>Every applet of tsAdmApplets: its user controls that answer the host's CanProcess.</summary>
    Public Shared Function AppletTypes() As Type()
        Return GetType(tsAdmApplets.NotificationsEdit).Assembly.GetTypes().Where(
            Function(t) t.IsSubclassOf(GetType(UserControl)) AndAlso t.GetMethod("CanProcess") IsNot Nothing).OrderBy(Function(t) t.Name).ToArray()
    End Function

    Public Sub LoadAll()
        For Each t As Type In AppletTypes()
            LoadApplet(t)
        Next
    End Sub

    ''' <summary>Creates the applet, registers it as a module and calls its Init; Nothing if its creation stops (listed in Errors).</summary>
    Public Function LoadApplet(ByVal appletType As Type) As Object
        Dim applet As Object = Nothing
        If Not Report(appletType.Name & ".New", Sub() applet = Activator.CreateInstance(appletType)) Then Return Nothing
        Settings.Modules(appletType.Name) = applet
        Applets.Add(applet)
        Report("Init", Sub() Invoke(applet, "Init", Settings), applet)
        Return applet
    End Function

    ''' <summary>Routes the tree key to the first applet that can process it and shows that applet; returns it.</summary>
    Public Function SelectKey(ByVal key As String) As Object
        For Each applet As Object In Applets
            Dim canProcess As Boolean
            Report("CanProcess", Sub() canProcess = CBool(Invoke(applet, "CanProcess", key)), applet)
            If canProcess Then
                If applet IsNot Current Then
                    Settings.Toolbar.Items.Clear()
                    pnlApplet.Controls.Clear()
                    DirectCast(applet, Control).Dock = DockStyle.Fill
                    pnlApplet.Controls.Add(DirectCast(applet, Control))
                    Current = applet
                Else
                    Settings.Toolbar.Items.Clear()
                End If
                Report("Show", Sub() Invoke(applet, "Show", key), applet)
                Return applet
            End If
        Next
        Return Nothing
    End Function

    Public Sub PressButton(ByVal key As String)
        If Current IsNot Nothing Then Report("ToolbarPressed", Sub() Invoke(Current, "ToolbarPressed", key), Current)
    End Sub

    Private Sub Tree_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        Dim canHide As Boolean = True
        If Current IsNot Nothing Then Report("CanHide", Sub() canHide = CBool(Invoke(Current, "CanHide")), Current)
        e.Cancel = Not canHide
    End Sub

    Private Sub Tree_NodeMouseClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs)
        If Current Is Nothing OrElse e.Node IsNot Settings.Tree.SelectedNode Then Return
        If e.Button = MouseButtons.Right Then
            Report("PopupMenu", Sub() Invoke(Current, "PopupMenu", e.Node.Name), Current)
        Else
            Report("ItemClick", Sub() Invoke(Current, "ItemClick", e.Node.Name), Current)
        End If
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode <> Keys.Enter OrElse Current Is Nothing Then Return
        Dim supported As Boolean = Current.GetType().GetMethod("StartSearch", {GetType(String)}) IsNot Nothing
        If supported AndAlso Current.GetType().GetMethod("IsSearchSupported") IsNot Nothing Then
            Report("IsSearchSupported", Sub() supported = CBool(Invoke(Current, "IsSearchSupported")), Current)
        End If
        If supported Then Report("StartSearch", Sub() Invoke(Current, "StartSearch", txtSearch.Text), Current)
    End Sub

    ''' <summary>Opens one of the three dialogs the shell calls (SQLLogin, ChoosePBXDialog, ArchiveWizardDialog) with the connection string.</summary>
    Public Function OpenDialog(ByVal name As String) As Object
        Dim connectionString As String = CStr(Settings.GetOption("ConnectionString"))
        Select Case name
            Case "SQLLogin"
                Dim dialog As New tsAdmApplets.SQLLogin
                dialog.Create(connectionString)
                Return dialog.ShowDialog()
            Case "ChoosePBXDialog"
                Dim dialog As New tsAdmApplets.ChoosePBXDialog
                dialog.InitObnerenLanguage()
                Return dialog.ShowDialog(connectionString)
            Case "ArchiveWizardDialog"
                Dim dialog As New tsAdmApplets.ArchiveWizardDialog
                dialog.InitObnerenLanguage()
                Return dialog.ShowDialog(connectionString)
        End Select
        Return Nothing
    End Function

    ''' <summary>Calls the applet's member as the shell does (late-bound, by name).</summary>
    Public Shared Function Invoke(ByVal applet As Object, ByVal member As String, ByVal ParamArray args() As Object) As Object
        Return applet.GetType().InvokeMember(member, BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Instance, Nothing, applet, args)
    End Function

    Private Function Report(ByVal stepName As String, ByVal action As Action, Optional ByVal applet As Object = Nothing) As Boolean
        Try
            action()
            Return True
        Catch ex As Exception
            While TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing
                ex = ex.InnerException
            End While
            Dim message As String = If(applet Is Nothing, "", applet.GetType().Name & ".") & stepName & ": " & ex.GetType().Name & ": " & ex.Message.Replace(vbLf, " ")
            Dim frames() As String = ex.StackTrace.Split(CChar(vbLf))
            Dim where() As String = frames.Where(Function(f) f.Contains(" tsAdmApplets.") AndAlso Not f.Contains("GetResourceManager")).Take(3).Select(Function(f) f.Trim().Split(" "c)(1)).ToArray()
            If frames.Any(Function(f) f.Contains("StringResolver.")) Then message &= " (stops at a hidden string)"
            If where.Length > 0 Then message &= " at " & String.Join(" < ", where)
            If Not Errors.Contains(message) Then
                Errors.Add(message)
                lstErrors.Items.Add(message)
                Console.Error.WriteLine(message & vbLf & ex.ToString())
            End If
            Return False
        End Try
    End Function

    Private Function ReportResult(ByVal stepName As String, ByVal action As Func(Of Object)) As Boolean
        Return Report(stepName, Sub() Console.WriteLine(stepName & ": " & CStr(action())))
    End Function

    ''' <summary>AppletHost [settings file] [/SQLLogin | /ChoosePBXDialog | /ArchiveWizardDialog]</summary>
    <STAThread>
    Public Shared Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Dim dialogs() As String = {"/SQLLogin", "/ChoosePBXDialog", "/ArchiveWizardDialog"}
        Dim dialogSwitch As String = args.FirstOrDefault(Function(a) dialogs.Contains(a, StringComparer.OrdinalIgnoreCase))
        Dim host As HostForm = Create(args.FirstOrDefault(Function(a) a IsNot dialogSwitch))
        If dialogSwitch IsNot Nothing Then
            host.ReportResult(dialogSwitch.Substring(1), Function() host.OpenDialog(dialogSwitch.Substring(1)))
            Return
        End If
        host.LoadAll()
        ' An exception in an applet's own event handler is listed like the others; the host goes on.
        AddHandler Application.ThreadException, Sub(sender, e) host.Report("Event", Sub() System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.Exception).Throw())
        Application.Run(host)
    End Sub

End Class
