' Stand-in for the outside component QuataRo.Shared.Components.UI.PersistWindowState, written from its callers
' (014 frmMain, 010 forms): with Parent and RegistryPath set, the form's bounds and state are read back from
' HKCU\RegistryPath when it loads and written there when it closes. A minimized state is kept only with
' AllowSaveMinimized.
Imports Microsoft.Win32

Namespace QuataRo.Shared.Components.UI

    Public Class PersistWindowState
        Inherits System.ComponentModel.Component

        Private WithEvents m_Parent As Form
        Private m_NormalBounds As Drawing.Rectangle

        Public Property RegistryPath As String
        Public Property AllowSaveMinimized As Boolean

        Public Property Parent As Form
            Get
                Return m_Parent
            End Get
            Set(value As Form)
                m_Parent = value
            End Set
        End Property

        Private Sub m_Parent_Load(sender As Object, e As EventArgs) Handles m_Parent.Load
            If String.IsNullOrEmpty(RegistryPath) Then Exit Sub
            Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryPath)
                If key Is Nothing Then Exit Sub
                m_Parent.StartPosition = FormStartPosition.Manual
                m_Parent.Bounds = New Drawing.Rectangle(CInt(key.GetValue("Left", m_Parent.Left)), CInt(key.GetValue("Top", m_Parent.Top)),
                                                        CInt(key.GetValue("Width", m_Parent.Width)), CInt(key.GetValue("Height", m_Parent.Height)))
                Dim state As FormWindowState = CType(CInt(key.GetValue("WindowState", CInt(FormWindowState.Normal))), FormWindowState)
                If state <> FormWindowState.Minimized OrElse AllowSaveMinimized Then m_Parent.WindowState = state
            End Using
        End Sub

        Private Sub m_Parent_Resize(sender As Object, e As EventArgs) Handles m_Parent.Resize, m_Parent.Move
            If m_Parent.WindowState = FormWindowState.Normal Then m_NormalBounds = m_Parent.Bounds
        End Sub

        Private Sub m_Parent_FormClosing(sender As Object, e As FormClosingEventArgs) Handles m_Parent.FormClosing
            If String.IsNullOrEmpty(RegistryPath) OrElse e.Cancel Then Exit Sub
            If m_NormalBounds.IsEmpty Then m_NormalBounds = m_Parent.Bounds
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryPath)
                key.SetValue("Left", m_NormalBounds.Left)
                key.SetValue("Top", m_NormalBounds.Top)
                key.SetValue("Width", m_NormalBounds.Width)
                key.SetValue("Height", m_NormalBounds.Height)
                Dim state As FormWindowState = m_Parent.WindowState
                If state = FormWindowState.Minimized AndAlso Not AllowSaveMinimized Then state = FormWindowState.Normal
                key.SetValue("WindowState", CInt(state))
            End Using
        End Sub
    End Class

End Namespace
