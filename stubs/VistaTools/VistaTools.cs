// Small working replacement of the UAC helper UAC.VistaTools: whether this process runs with administrator rights,
// the shield image shown beside commands that need them, and a restart of this program asking for them.
using System;
using System.Diagnostics;
using System.Drawing;
using System.Security.Principal;
using System.Windows.Forms;

namespace UAC
{
    public static class VistaTools
    {
        public static bool IsElevated()
        {
            using (WindowsIdentity id = WindowsIdentity.GetCurrent())
                return new WindowsPrincipal(id).IsInRole(WindowsBuiltInRole.Administrator);
        }

        public static Image GetUacShieldImage()
        {
            return new Icon(SystemIcons.Shield, 16, 16).ToBitmap();
        }

        /// <summary>Starts this program again with the "runas" verb and ends this instance when that start succeeds.</summary>
        public static void RestartElevated()
        {
            ProcessStartInfo psi = new ProcessStartInfo(Application.ExecutablePath)
            {
                Arguments = string.Join(" ", Array.ConvertAll(Environment.GetCommandLineArgs().Length > 1 ? Environment.GetCommandLineArgs() : new string[1], a => a == null ? "" : "\"" + a + "\""), 1, Math.Max(Environment.GetCommandLineArgs().Length - 1, 0)),
                UseShellExecute = true,
                Verb = "runas",
                WorkingDirectory = Environment.CurrentDirectory
            };
            try
            {
                Process.Start(psi);
            }
            catch (System.ComponentModel.Win32Exception)
            {
                return;
            }
            Application.Exit();
        }
    }
}
