' Three disposable scopes each save one Graphics setting in the constructor, change it, and
' restore the saved value in Dispose, so a Using block limits the change to its body. Nested
' scopes must end in reverse order, because each one restores exactly the value it found.
Imports System.Drawing.Drawing2D
Imports System.Drawing

Namespace Office2007Renderer

    Public Class UseClipping
        Implements IDisposable
        Private g As Graphics
        Private originalClip As Region

        Public Sub New(g As Graphics, path As GraphicsPath)


            Me.g = g
            originalClip = g.Clip
            ' The intersection is done on a clone so the saved clip stays unchanged for Dispose.
            ' The new clip is the overlap of the existing clip and the path, so a scope can only
            ' narrow the drawable area, never widen it.
            Dim intersectedClip = originalClip.Clone()
            intersectedClip.Intersect(path)
            g.Clip = intersectedClip
        End Sub

        Public Sub New(g As Graphics, region As Region)


            Me.g = g
            originalClip = g.Clip
            Dim intersectedClip = originalClip.Clone()
            intersectedClip.Intersect(region)
            g.Clip = intersectedClip
        End Sub


        ''' <summary>
        ''' This puts the saved region back on the Graphics; if Dispose is skipped, the narrowed
        ''' clip stays in force.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            g.Clip = originalClip
        End Sub
    End Class

    Public Class UseClearTypeGridFit
        Implements IDisposable
        Private g As Graphics
        Private textRenderingHint As System.Drawing.Text.TextRenderingHint
        Public Sub New(g As Graphics)


            Me.g = g
            textRenderingHint = g.TextRenderingHint

            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            g.TextRenderingHint = textRenderingHint
        End Sub
    End Class

    Public Class UseAntiAlias
        Implements IDisposable
        Private g As Graphics
        Private m_smoothingMode As System.Drawing.Drawing2D.SmoothingMode
        Public Sub New(g As Graphics)


            Me.g = g
            m_smoothingMode = g.SmoothingMode

            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            g.SmoothingMode = m_smoothingMode
        End Sub
    End Class

End Namespace
