// Test helper: the program's main window as the service manager knows it (CServiceManager.Instance.Parent), shown on
// its own thread with a message loop, as the shell's execution driver hands it over. Set up once per test run.
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;
using ELDENIA.ADK.UI;

namespace ELDENIA.Arena.SimanDataProvider.Tests
{
    internal sealed class MainWindow : IExecutionDriver
    {
        private static Form s_form;

        public static Form Form
        {
            get
            {
                lock (typeof(MainWindow))
                {
                    if (s_form == null)
                    {
                        ManualResetEvent shown = new ManualResetEvent(false);
                        Thread ui = new Thread(() =>
                        {
                            s_form = new Form { Text = "Main window", ShowInTaskbar = false };
                            s_form.Load += (s, e) => shown.Set();
                            Application.Run(s_form);
                        }) { IsBackground = true, Name = "UI" };
                        ui.SetApartmentState(ApartmentState.STA);
                        ui.Start();
                        shown.WaitOne();
                        CServiceManager.InitializeSingleton(new MainWindow());
                    }
                    return s_form;
                }
            }
        }

        public event EventHandler DriverStop;
        public void ReceiveManagerInfo(CServiceManager.ManagerInfo info) { info.ParentForm = s_form; }
        public IEnumerable<IServiceWrapper> LoadServiceWrappers(string packageId) { return new IServiceWrapper[0]; }
        public IEnumerable<IManagerDriverWrapper> LoadManagerDrivers() { return new IManagerDriverWrapper[0]; }
        public void Dispose() { }
    }
}
