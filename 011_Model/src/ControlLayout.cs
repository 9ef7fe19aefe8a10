using System.Reflection;
using System.Windows.Forms;

/// <summary>
/// Layout helpers for the call grids.
/// </summary>
internal static class ControlLayout
{
    /// <summary>
    /// Turns on double buffering of the grid (a protected property), so large tables scroll without flicker.
    /// </summary>
    public static void SetDoubleBuffered(DataGridView grid)
    {
        typeof(Control).GetProperty("DoubleBuffered", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(grid, true, null);
    }
}
