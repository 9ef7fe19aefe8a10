/*
 * Two disposable helpers change a Graphics state for the length of a using block and put the old
 * state back in Dispose. SmoothingScope turns on anti-aliasing, and ClipScope narrows the clip to
 * its intersection with a path or region.
 */
using System;

using System.Drawing;
using System.Drawing.Drawing2D;

public sealed class SmoothingScope : IDisposable
{
    private Graphics graphics;
    private SmoothingMode oldSmoothingMode;

    public SmoothingScope(Graphics graphics)
    {
        this.graphics = graphics;
        this.oldSmoothingMode = this.graphics.SmoothingMode;
        this.graphics.SmoothingMode = SmoothingMode.AntiAlias;
    }

    public void Dispose()
    {
        this.graphics.SmoothingMode = this.oldSmoothingMode;
    }
}

public sealed class ClipScope : IDisposable
{
    private Graphics graphics;
    private Region oldClip;

    public ClipScope(Graphics graphics, GraphicsPath clipPath)
    {
        this.graphics = graphics;
        this.oldClip = graphics.Clip;

        // Intersecting a clone of the current clip limits drawing to both areas, so nested scopes
        // only ever narrow it further.
        Region newClip = oldClip.Clone();
        newClip.Intersect(clipPath);
        this.graphics.Clip = newClip;
    }

    public ClipScope(Graphics graphics, Region newClip)
    {
        this.graphics = graphics;
        this.oldClip = graphics.Clip;

        Region combinedClip = oldClip.Clone();
        combinedClip.Intersect(newClip);
        this.graphics.Clip = combinedClip;
    }

    public void Dispose()
    {
        this.graphics.Clip = this.oldClip;
    }
}
