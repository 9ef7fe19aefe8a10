using System;
using System.Windows.Forms;
using QuataRo.Dialogs.vDialog;

/// <summary>
/// Reports an error to the user: its message, with the full exception text as details.
/// </summary>
internal static class ErrorLogger
{
    public static void Report(Exception ex)
    {
        VDialog md = new VDialog()
        {
            Content = string.Format(StringResources.Error(), ex.Message),
            WindowTitle = Application.ProductName,
            ExpandedInformation = ex.ToString(),
            ExpandFooterArea = true,
            ExpandedControlText = StringResources.HideDetails(),
            CollapsedControlText = StringResources.ViewDetails(),
            MainIcon = VDialogIcon.Error,
            Buttons = new VDialogButton[1] { new VDialogButton(VDialogResult.OK) }
        };
        md.Show();
    }
}
