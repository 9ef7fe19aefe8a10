/*
 * Saves and restores a SplitContainer's orientation and splitter position as text in the form
 * orientation;percent. The percent is relative to the container's height for horizontal splits and
 * to its width otherwise, so a saved layout fits a container of a different size.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

static class LayoutHelper
{
    public static string GetLayoutString(SplitContainer source)
    {
        Size size = source.Size;
        int splitterDistance = source.SplitterDistance;

        int relativeSplit = 0;

        // Example: a horizontal container 600 high with the splitter at 150 gives 25, stored as
        // Horizontal;25. A zero size leaves the value at 0.
        if (source.Orientation == Orientation.Horizontal && size.Height > 0)
            relativeSplit = Convert.ToInt32(((decimal)splitterDistance / (decimal)size.Height) * 100M);
        else if (source.Orientation != Orientation.Horizontal && size.Width > 0)
            relativeSplit = Convert.ToInt32(((decimal)splitterDistance / (decimal)size.Width) * 100M);

        return string.Format("{1};{0}", relativeSplit, source.Orientation);
    }
    public static void ApplyLayout(SplitContainer target, string source)
    {
        try
        {
            string[] parameters = source.Split(';');

            Orientation orientation = (Orientation)Enum.Parse(typeof(Orientation), parameters[0]);

            target.Orientation = orientation;
            if (orientation == Orientation.Horizontal)
            {
                // Example: Horizontal;25 applied to a container 400 high sets the splitter to 100.
                // Any parse or assignment exception is caught and ignored.
                target.SplitterDistance = (int)(Convert.ToDecimal(parameters[1]) / 100M * target.Height);
            }
            else
            {
                target.SplitterDistance = (int)(Convert.ToDecimal(parameters[1]) / 100M * target.Width);
            }
        }
        catch
        {
        }
    }
}
