using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.View;

namespace FTAManager.Tests
{
    /// <summary>
    /// Runs a user action that opens modal windows and answers them as a user would: a progress form is
    /// read and closed once its task is done, any other window (a message box) is read and closed.
    /// </summary>
    internal static class Dialogs
    {
        public static List<string> Run(Action action, params Type[] confirm)
        {
            List<string> seen = new List<string>();
            Timer timer = new Timer();
            timer.Interval = 200;
            timer.Tick += delegate
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (form is MainForm || !form.Visible)
                    {
                        continue;
                    }
                    ProgressForm progress = form as ProgressForm;
                    if (progress != null)
                    {
                        if (progress.Finished)
                        {
                            seen.AddRange(progress.Results.Cast<object>().Select(o => o.ToString()));
                            progress.Close();
                        }
                        continue;
                    }
                    seen.Add(form.Text);
                    if (confirm.Contains(form.GetType()))
                    {
                        form.DialogResult = DialogResult.OK;
                    }
                    else
                    {
                        form.Close();
                    }
                }
            };
            timer.Start();
            try
            {
                action();
                // windows still open when the action returns (non-modal)
                Application.DoEvents();
            }
            finally
            {
                timer.Stop();
                timer.Dispose();
            }
            return seen;
        }
    }
}
