''' <summary>
''' A button with a drop-down arrow at its right edge: a click on the arrow opens SplitMenuStrip (or
''' SplitMenu), a click elsewhere raises Click as usual.
''' </summary>
Public Class SplitButton
    Inherits Button

    Private Const ArrowWidth As Integer = 16

    Public Property SplitMenu As ContextMenu
    Public Property SplitMenuStrip As ContextMenuStrip

    Protected Overrides Sub OnMouseDown(ByVal mevent As MouseEventArgs)
        If mevent.Button = MouseButtons.Left AndAlso mevent.X >= Width - ArrowWidth AndAlso (SplitMenuStrip IsNot Nothing OrElse SplitMenu IsNot Nothing) Then
            If SplitMenuStrip IsNot Nothing Then
                SplitMenuStrip.Show(Me, New Point(0, Height))
            Else
                SplitMenu.Show(Me, New Point(0, Height))
            End If
            Return
        End If
        MyBase.OnMouseDown(mevent)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        Dim p As Point = PointToClient(Cursor.Position)
        If p.X >= Width - ArrowWidth AndAlso (SplitMenuStrip IsNot Nothing OrElse SplitMenu IsNot Nothing) Then Return
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        MyBase.OnPaint(pevent)
        Dim x As Integer = Width - ArrowWidth
        pevent.Graphics.DrawLine(SystemPens.ButtonShadow, x, 4, x, Height - 5)
        Dim cx As Integer = x + ArrowWidth \ 2
        Dim cy As Integer = Height \ 2
        pevent.Graphics.FillPolygon(If(Enabled, SystemBrushes.ControlText, SystemBrushes.GrayText),
            New Point() {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 2)})
    End Sub

End Class
