using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Xunit;

// The windows are made on one thread at a time: Mono's WinForms is not safe for windows on parallel threads.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>Runs the steps, each on the dialog of its type once that dialog is the newest open form.</summary>
internal sealed class DialogScript
{
    readonly Queue<KeyValuePair<Type, Action<Form>>> steps = new Queue<KeyValuePair<Type, Action<Form>>>();
    readonly Timer timer = new Timer { Interval = 100 };
    public Exception Error;
    int waited;

    public DialogScript On<T>(Action<T> act) where T : Form
    {
        steps.Enqueue(new KeyValuePair<Type, Action<Form>>(typeof(T), f => act((T)f)));
        return this;
    }

    /// <summary>Mono's own open/save dialog: types the path into its file name box and presses Open/Save.</summary>
    public DialogScript OnFileDialog(string path)
    {
        steps.Enqueue(new KeyValuePair<Type, Action<Form>>(typeof(Form).Assembly.GetType("System.Windows.Forms.CommonDialog+DialogForm"), f =>
        {
            List<Control> all = new List<Control>();
            for (int i = 0; i < all.Count + 1; i++) all.AddRange(System.Linq.Enumerable.Cast<Control>((i == 0 ? f : all[i - 1]).Controls));
            System.Linq.Enumerable.First(System.Linq.Enumerable.OfType<ComboBox>(all), c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
            System.Linq.Enumerable.First(System.Linq.Enumerable.OfType<Button>(all), b => b.Text == "Save" || b.Text == "Open").PerformClick();
        }));
        return this;
    }

    public void Start()
    {
        timer.Tick += delegate
        {
            if (steps.Count == 0) { timer.Stop(); Application.ThreadException -= OnThreadException; return; }
            if (++waited > 150) { Fail(new TimeoutException("No " + steps.Peek().Key.Name + " was shown.")); return; }
            Form top = Application.OpenForms.Count > 0 ? Application.OpenForms[Application.OpenForms.Count - 1] : null;
            if (top == null || top.GetType() != steps.Peek().Key || !top.Visible) return;
            // The step may open a modal dialog: it runs after this tick, so the timer goes on ticking in that dialog's loop.
            Action<Form> step = steps.Dequeue().Value;
            waited = 0;
            top.BeginInvoke(new Action(delegate
            {
                try { step(top); }
                catch (Exception ex) { Fail(ex); }
            }));
        };
        // An error inside a dialog's event handler ends the script instead of showing the error window.
        Application.ThreadException += OnThreadException;
        timer.Start();
    }

    void OnThreadException(object sender, System.Threading.ThreadExceptionEventArgs e)
    {
        Fail(e.Exception);
    }

    void Fail(Exception ex)
    {
        Error = Error ?? ex;
        steps.Clear();
        foreach (Form f in System.Linq.Enumerable.ToList(System.Linq.Enumerable.Cast<Form>(Application.OpenForms)))
            if (f.Modal) f.DialogResult = DialogResult.Cancel;
    }
}

