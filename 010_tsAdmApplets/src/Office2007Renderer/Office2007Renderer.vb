Imports System.Drawing.Drawing2D

Namespace Office2007Renderer

    ''' <summary>
    ''' A tool strip renderer in the Office 2007 manner: selected and pressed buttons get a rounded,
    ''' softly shaded background drawn with anti-aliasing.
    ''' </summary>
    Public Class Office2007Renderer
        Inherits ToolStripProfessionalRenderer

        Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
            If Not (e.Item.Selected OrElse e.Item.Pressed) Then
                MyBase.OnRenderButtonBackground(e)
                Return
            End If
            Dim rect As New Rectangle(0, 0, e.Item.Width - 1, e.Item.Height - 1)
            Using path As GraphicsPath = RoundedPath(rect, 3)
                Using New UseAntiAlias(e.Graphics)
                    Dim top As Color = If(e.Item.Pressed, Color.FromArgb(255, 189, 105), Color.FromArgb(255, 245, 204))
                    Dim bottom As Color = If(e.Item.Pressed, Color.FromArgb(255, 171, 63), Color.FromArgb(255, 219, 117))
                    Using b As New LinearGradientBrush(rect, top, bottom, LinearGradientMode.Vertical)
                        e.Graphics.FillPath(b, path)
                    End Using
                    Using p As New Pen(Color.FromArgb(194, 169, 120))
                        e.Graphics.DrawPath(p, path)
                    End Using
                End Using
            End Using
        End Sub

        Private Shared Function RoundedPath(ByVal r As Rectangle, ByVal radius As Integer) As GraphicsPath
            Dim path As New GraphicsPath()
            Dim d As Integer = radius * 2
            path.AddArc(r.Left, r.Top, d, d, 180, 90)
            path.AddArc(r.Right - d, r.Top, d, d, 270, 90)
            path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            path.AddArc(r.Left, r.Bottom - d, d, d, 90, 90)
            path.CloseFigure()
            Return path
        End Function

    End Class

End Namespace
