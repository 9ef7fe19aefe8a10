' Shared helpers for user controls: converting between Color and signed OLE color integers, and
' steering keyboard focus. HookFocusEvents wires HandleTabKey into every control's KeyDown, so Tab
' at either end of the tab order wraps within the user control. FocusFirstControl picks where
' focus lands on entry. With Alt held it uses the mnemonic path (GetAltCode, FocusControlAlt,
' IsDuplicateMnemonic); otherwise it uses the tab order.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Friend NotInheritable Class AxFocusHost
    Inherits AxHost

    ''' <summary>
    ''' Private and never called in the shown code. The class is used only through shared members,
    ''' and inheriting AxHost lets them reach its protected shared color converters.
    ''' </summary>
    Private Sub New()
        MyBase.New("")
    End Sub

#Region "Private Declarations"
    Private Declare Function GetKeyState Lib "user32" (ByVal vKey As Integer) As Short

    Private Const Mnemonic As Short = &H1000
#End Region

    Friend Shared Function ColorFromOleColor(ByVal color As [Int32]) As Color
        Return GetColorFromOleColor(ToUnsignedInt(color))
    End Function

    Friend Shared Function OleColorFromColor(ByVal color As Color) As [Int32]
        Return ToSignedInt(GetOleColorFromColor(color))
    End Function

    Friend Shared Function ToSignedInt(ByVal color As [UInt32]) As [Int32]
        ' Values up to Int32.MaxValue are kept as they are. Larger ones wrap by subtracting 2^32,
        ' so 4294967295 - 4294967296 = -1, and 2147483648 becomes Int32.MinValue.
        If color <= Int32.MaxValue Then
            Return CInt(color)
        Else
            Return CInt(CLng(color) - 4294967296L)
        End If
    End Function

    Friend Shared Function ToUnsignedInt(ByVal color As [Int32]) As [UInt32]
        ' Negative values wrap by adding 2^32, with the arithmetic done in Long: -1 gives
        ' 4294967295 + (-1) + 1 = 4294967295.
        If color < 0 Then
            Return CUInt(4294967295L + color + 1L)
        Else
            Return CUInt(color)
        End If
    End Function

#Region "Private Methods"
    ''' <summary>
    ''' Scans letter keys A (65) to Z (90) and returns the first one whose GetKeyState result has
    ''' the Mnemonic bit set. Returns -1 when Alt is up or no letter matches.
    ''' </summary>
    Private Shared Function GetAltCode() As [Int32]
        If My.Computer.Keyboard.AltKeyDown Then
            For alt As [Int32] = 65 To 90
                Dim r As Short = GetKeyState(alt)
                If (r And Mnemonic) <> 0 Then
                    Return alt
                End If
            Next
        End If
        Return -1
    End Function
#End Region

#Region "Public Methods"
    <ComVisible(False)> _
    Friend Shared Sub FocusFirstControl(ByVal uc As UserControl)
        If My.Computer.Keyboard.AltKeyDown Then
            FocusControlAlt(uc.GetNextControl(Nothing, True), uc)
        Else
            ' Walks the tab order forward, or backward while Shift is held, so Shift+Tab entry
            ' lands on the last control. Focuses the first enabled, selectable control it meets
            ' and re-reads Shift at each step.
            Dim ctl As Control = uc.GetNextControl(Nothing, Not My.Computer.Keyboard.ShiftKeyDown)
            Do While ctl IsNot Nothing
                If ctl.Enabled AndAlso ctl.CanSelect Then
                    ctl.Focus()
                    Exit Do
                End If
                ctl = uc.GetNextControl(ctl, Not My.Computer.Keyboard.ShiftKeyDown)
            Loop
        End If
    End Sub

    Private Shared Sub FocusControlAlt(ByVal c As Object, ByVal uc As UserControl)
        Dim alt As [Int32] = GetAltCode()
        If alt = -1 Then
            Return
        End If
        Dim current As Control = uc.GetNextControl(DirectCast(c, Control), False)
        Do
            current = uc.GetNextControl(current, True)
            ' A control matches when its Text marks the letter as its mnemonic and no other direct
            ' child uses that letter. The duplicate check ignores current, so a shared letter
            ' makes every candidate fail and nothing gets focus.
            If current IsNot Nothing AndAlso Control.IsMnemonic(ChrW(alt), current.Text) AndAlso Not IsDuplicateMnemonic(ChrW(alt), uc) Then
                ' A matching control that cannot be selected, such as a label, hands focus to the
                ' next control in tab order, provided that control can focus.
                If Not current.CanSelect Then
                    Dim nc As Control = uc.GetNextControl(current, True)
                    If nc IsNot Nothing AndAlso nc.CanFocus Then
                        nc.Focus()
                    End If
                Else
                    current.Focus()
                End If
                Exit Do
            End If
        Loop While current IsNot Nothing
    End Sub

    Private Shared Function IsDuplicateMnemonic(ByVal charCode As [Char], ByVal uc As UserControl) As Boolean
        Dim ctrlFound As Boolean = False
        For Each ctrl As Control In uc.Controls
            If Control.IsMnemonic(charCode, ctrl.Text) Then
                If ctrlFound Then
                    Return True
                Else
                    ctrlFound = True
                End If
            End If
        Next
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Acts only on Tab at the first or last selectable control, or inside one of them. It moves
    ''' focus forward on Tab and backward on Shift+Tab, wrapping at the ends. The user control needs
    ''' at least one selectable control, or Contains is called on Nothing.
    ''' </summary>
    Friend Shared Sub HandleTabKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode <> Keys.Tab Then
            Return
        End If
        Dim ctrl As Control = DirectCast(sender, Control)
        Dim uc As UserControl = GetParentUserControl(ctrl)
        Dim first As Control = uc.GetNextControl(Nothing, True)
        Do While first IsNot Nothing AndAlso (Not first.CanSelect)
            first = uc.GetNextControl(first, True)
        Loop

        Dim last As Control = uc.GetNextControl(Nothing, False)
        Do While last IsNot Nothing AndAlso (Not last.CanSelect)
            last = uc.GetNextControl(last, False)
        Loop

        ' The Contains checks cover keys pressed inside a child of the first or last control.
        ' SelectNextControl moves forward unless Shift is held, stops only at tab stops, enters
        ' nested containers and wraps past either end.
        If ctrl Is last OrElse ctrl Is first OrElse last.Contains(ctrl) OrElse first.Contains(ctrl) Then
            uc.SelectNextControl(ctrl, Not e.Shift, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Climbs Parent links to the root of the tree and casts it. The cast throws
    ''' InvalidCastException when the root is not a UserControl, for example a Form.
    ''' </summary>
    Private Shared Function GetParentUserControl(ByVal c As Control) As UserControl
        If c Is Nothing Then
            Return Nothing
        Else
            Do While c.Parent IsNot Nothing
                c = c.Parent
            Loop
        End If
        If c IsNot Nothing Then
            Return DirectCast(c, UserControl)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Recursively attaches both handlers to ctrl and every descendant. Calling it twice attaches
    ''' them twice, and controls added afterwards get neither.
    ''' </summary>
    Friend Shared Sub HookFocusEvents(ByVal ctrl As Control, ByVal eventHandler As EventHandler)
        If ctrl Is Nothing Then
            Exit Sub
        End If

        AddHandler ctrl.KeyDown, AddressOf HandleTabKey

        AddHandler ctrl.LostFocus, eventHandler

        If ctrl.HasChildren Then
            For Each child As Control In ctrl.Controls
                HookFocusEvents(child, eventHandler)
            Next
        End If
    End Sub

End Class
