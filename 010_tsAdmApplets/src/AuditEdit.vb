' A COM-exposed user control that gives COM hosts parameterless Click and DblClick events, colors
' as OLE integers converted through AxFocusHost, and shadowed Visible and Enabled properties.
' Focus is tracked by hand. WndProc raises Enter when the control's window gets focus, or when a
' child is clicked while focus is elsewhere. Each child added is hooked so that leaving it calls
' HandleLeave, which raises Leave and then runs validation once focus has left the whole control.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

<ComClass("e7a1e998-5463-480b-9b2c-d01009575cb6", "f1e776da-576f-4138-961a-9cc79652b705", "42c376d3-ea62-4cf1-9788-f5fb389741a7")> _
Partial Public Class AuditEdit

    Public Const ClassId As String = "e7a1e998-5463-480b-9b2c-d01009575cb6"
    Public Const InterfaceId As String = "f1e776da-576f-4138-961a-9cc79652b705"
    Public Const EventsId As String = "42c376d3-ea62-4cf1-9788-f5fb389741a7"

    ''' <summary>
    ''' Shadows hides the base Click, so COM clients see an event with no arguments. AuditEdit_Click
    ''' raises it.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

#Region "COM Registration"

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

#Region "Events"

    Private Sub AuditEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Click()
    End Sub

    Private Sub AuditEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DblClick()
    End Sub

#End Region

#Region "Properties"

    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes ForeColor as an OLE color integer. Getting and setting convert in opposite
    ''' directions through AxFocusHost.
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The control never keeps a background image. The getter always returns Nothing, and the
    ''' setter clears the base image after showing a message when a non-null image is passed.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value IsNot Nothing Then
                MsgBox(StringResolver.DecodeString(1237674420), MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

#End Region

#Region "Methods"

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#End Region

#Region "Focus handling"

    Private Sub AuditEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    ''' <summary>
    ''' LinkDemand requires the direct caller to hold unmanaged code permission.
    ''' </summary>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_SETFOCUS As Integer = &H7
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_DESTROY As Integer = &H2
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204

        If m.Msg = WM_SETFOCUS Then
            Me.OnEnter(New System.EventArgs)
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32 = WM_LBUTTONDOWN OrElse m.WParam.ToInt32 = WM_RBUTTONDOWN) Then
            If Not Me.ContainsFocus Then
                Me.OnEnter(New System.EventArgs)
            End If
        ElseIf m.Msg = WM_DESTROY AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            Me.Dispose()
        End If

        ' Every message still goes to the base handler after the checks above.
        MyBase.WndProc(m)
    End Sub

    Private Sub AuditEdit_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        ' Each child added gets HandleLeave attached through AxFocusHost, which is how Leave and
        ' validation reach this control.
        AxFocusHost.HookFocusEvents(e.Control, New EventHandler(AddressOf HandleLeave))
    End Sub

    Friend Sub HandleLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focus moved to another child of this control, so the control as a whole has not been
        ' left.
        If Me.ContainsFocus Then
            Return
        End If
        Me.OnLeave(e)
        ' Follows the Leave, Validating, Validated order. When Cancel is set and a child is
        ' active, focus goes back to that child. Otherwise, including a cancel with no active
        ' child, Validated is raised.
        If Me.CausesValidation Then
            Dim validationArgs As New CancelEventArgs
            Me.OnValidating(validationArgs)
            If validationArgs.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region

End Class
