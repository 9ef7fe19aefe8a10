' A list view that takes keyboard focus when either of two particular window messages arrives,
' then lets the base class process the message as usual.
Imports System.ComponentModel

Friend NotInheritable Class FocusAwareListView
    Inherits Windows.Forms.ListView
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.Container = Nothing
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub 'InitializeComponent
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = 277 OrElse m.Msg = 276 Then
            Focus()
        End If
        ' Focus is taken before MyBase.WndProc runs, so the control already has focus while the
        ' base list view handles the message.
        MyBase.WndProc(m)
    End Sub 'WndProc

End Class
