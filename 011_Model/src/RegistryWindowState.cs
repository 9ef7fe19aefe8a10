using System.Windows.Forms;

/// <summary>
/// Keeps a window's position, size and state in the registry: read back when the form loads, written when
/// it closes. The key is given as a full path under HKEY_CURRENT_USER.
/// </summary>
internal sealed class RegistryWindowState : QuataRo.Shared.Components.UI.PersistWindowState
{
    public void SetWindow(Form form)
    {
        Parent = form;
    }

    public void SetKey(string key)
    {
        const string hive = "HKEY_CURRENT_USER\\";
        RegistryPath = key.StartsWith(hive) ? key.Substring(hive.Length) : key;
    }
}
