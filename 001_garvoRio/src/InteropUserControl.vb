Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.InteropFormTools

''' <summary>
''' Exposed to COM as an ActiveX control. Register and Unregister add the control-specific registry
''' entries.
''' </summary>
<ComClass(InteropUserControl.ClassId, InteropUserControl.InterfaceId, InteropUserControl.EventsId)> _
Public Class InteropUserControl

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "80d57276-f78a-4712-a211-be4a1021a65d"
    Public Const InterfaceId As String = "16d41fc6-8c27-47a6-9059-9e6a203bf28f"
    Public Const EventsId As String = "d93a3195-8c3b-486b-9477-fac112340630"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' constructor, otherwise, it will not be registered by
    ' COM registration.
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.OnCreateControl()
    End Sub

#Region "COM Registration"
    ' Additional COM registration needed by ActiveX controls.
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

    ''' <summary>
    ''' Fires the Enter event when the Interop control gets the focus and disposes the control when its window is destroyed.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Security.Permissions.SecurityPermission( _
        System.Security.Permissions.SecurityAction.LinkDemand, _
        Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The Enter event is raised from window messages because the hosting container does not
        ' raise it for this control.
        If m.Msg = 7 Then ' WM_SETFOCUS
            Me.OnEnter(New System.EventArgs)
        ElseIf m.Msg = 528 Then ' WM_PARENTNOTIFY
            If m.WParam.ToInt32() = 513 OrElse m.WParam.ToInt32() = 516 Then ' WM_LBUTTONDOWN, WM_RBUTTONDOWN
                If Not Me.ContainsFocus Then
                    Me.OnEnter(New System.EventArgs) ' Clicking on a control contianed in the 
                End If                              ' UserControl, doesn't generate a GotFocus
            End If                                  ' event for the UserControl.
        ElseIf m.Msg = 2 Then ' WM_DESTROY
            ' Dispose destroys the window, which sends WM_DESTROY again. The guard stops a second
            ' Dispose while the first is running.
            If Not (Me.IsDisposed OrElse Me.Disposing) Then
                Me.Dispose()
            End If
        End If

        ' Every message, including WM_DESTROY, still reaches the base control after the handling
        ' above.
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Wire up all of the controls added to this UserControl for validation.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each added child reports its focus loss to ValidationHandler, so the control as a whole
        ' raises Leave and the validation events.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf Me.ValidationHandler)
    End Sub

    ''' <summary>
    ''' Fires the Leave and Validating events when a control within the
    ''' UserControl loses the focus.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Bail if we still have the focus.
        If Me.ContainsFocus Then Return

        ' Simulate the UserControl losing the focus
        Me.OnLeave(e)

        ' If the last control with the focus causes validation
        ' do the validation logic.
        If Me.CausesValidation Then
            ' Create a new CancelEventArgs to pass to the 
            ' Validating event handler. Set e.Cancel to true
            ' in the handler to suppress the Validated event.
            Dim cea As New System.ComponentModel.CancelEventArgs()
            Me.OnValidating(cea)

            ' If validation was suppressed, set the focus
            ' back to the last control that had the focus.
            If cea.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                ' Otherwise fire the Validated event.
                Me.OnValidated(e)
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Demo handler for the sample button.
        MsgBox("Hello world!!")
    End Sub


#Region "inherited properties"
    ''' <summary>Used for garvoRio Interop User Control only</summary>
    Public Shadows Property Visible() As Boolean
        Get
            ' Visible and Enabled are re-declared so that ComClass puts them on the class
            ' interface. The value stays in the base control.
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    ''' <summary>Used for garvoRio Interop User Control only</summary>
    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property


    ''' <summary>Used for garvoRio Interop User Control only</summary>
    Public Property ForegroundColor() As Integer
        Get
            ' Colors cross COM as OLE color integers, converted in both directions by the toolkit.
            Return AxFocusHost.OleColorFromColor(Me.ForeColor)
        End Get
        Set(ByVal value As Integer)
            Me.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>Used for garvoRio Interop User Control only</summary>
    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(Me.BackColor)
        End Get
        Set(ByVal value As Integer)
            Me.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>Not supported for garvoRio Interop User Control</summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get

        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            ' The setter always clears the image, and the getter always returns Nothing. A
            ' non-null value also shows an information box.
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    ''' <summary>Refresh the control - force repaint.</summary>
    Public Overrides Sub Refresh()
        ' Re-declared only so that Refresh appears on the COM interface.
        MyBase.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' If control has not been contained in focus, shows edit select when leave control.
    ''' </summary>
    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' The toolkit decides how focus is restored when the control loses it.
        AxFocusHost.FocusFirstControl(Me)
    End Sub
#Region "triggered events"

    ''' <summary>
    ''' Triggered when the control is clicked.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Click()

    ''' <summary>
    ''' Triggered when the control is double-clicked.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event DblClick()

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click
        ' Raised as parameterless events so that COM clients receive them through the events
        ' interface. Click is bracketed because it shares its name with the base event.
        RaiseEvent [Click]()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

#End Region

End Class
