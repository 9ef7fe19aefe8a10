// Plain stand-in for the COM user browser tsADUsersBrowser (not to be had): GetObjects shows a small picker and
// returns the chosen accounts as directory paths "WinNT://DOMAIN/user", as the callers split them.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace tsADUsersBrowser
{
    public interface BrowserClass
    {
        Array GetObjects(int hwndParent);
    }

    public class BrowserClassClass : BrowserClass
    {
        public Array GetObjects(int hwndParent)
        {
            using (Form f = new Form { Text = "Select user", FormBorderStyle = FormBorderStyle.FixedDialog, ClientSize = new Size(320, 110), StartPosition = FormStartPosition.CenterParent, MinimizeBox = false, MaximizeBox = false })
            {
                Label l = new Label { Text = @"Account (DOMAIN\user):", Location = new Point(10, 12), AutoSize = true };
                TextBox t = new TextBox { Location = new Point(10, 34), Width = 300, Text = Environment.UserDomainName + "\\" + Environment.UserName };
                Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(154, 72) };
                Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(235, 72) };
                f.Controls.AddRange(new Control[] { l, t, ok, cancel });
                f.AcceptButton = ok;
                f.CancelButton = cancel;
                if (f.ShowDialog() != DialogResult.OK || t.Text.Trim().Length == 0) return new string[0];
                string[] parts = t.Text.Trim().Split('\\');
                string domain = parts.Length > 1 ? parts[0] : Environment.MachineName;
                string user = parts[parts.Length - 1];
                return new[] { "WinNT://" + domain + "/" + user };
            }
        }
    }
}
