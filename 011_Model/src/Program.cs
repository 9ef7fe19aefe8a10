using System;
using System.Windows.Forms;

static class Program
{
    [STAThread]
    static void Main()
    {
        Application.EnableVisualStyles();
        AppState.Instance = ConfigurationProfile.FromConfiguration(AppState.Properties) ?? new ConfigurationProfile();
        Application.Run(new MainWindow());
    }
}
