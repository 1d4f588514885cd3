/*
 * Runs the activation manager's pages and jobs end to end. Each test wires a new Model, Presenter
 * and MainForm, shows the form and then calls presenter methods as its pages would. Windows that
 * pop up during a call are answered by Dialogs.Run on a timer, and their texts come back for the
 * asserts. The shared fixture supplies a base folder, control of the helper service, its process
 * id and the audit log path. Each test works in its own subfolder of that base folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTACommon;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTAManager.View;
using Xunit;

namespace FTAManager.Tests
{
    /// <summary>
    /// The activation manager's jobs, from its start: the Model, the Presenter and the main
    /// window joined as Program.Main joins them, against the helper and the stand-ins.
    /// </summary>
    [Collection("manager")]
    public class JobTests : IClassFixture<ManagerFixture>, IDisposable
    {
        /// <summary>
        /// xUnit builds the fixture once and hands the same instance to every test of the class.
        /// </summary>
        private readonly ManagerFixture fixture;
        private readonly Model model;
        private readonly Presenter presenter;
        private readonly MainForm form;
        private readonly string work;

        public JobTests(ManagerFixture fixture)
        {
            this.fixture = fixture;
            model = new Model();
            presenter = new Presenter();
            // The presenter gets its model first; the form is built around the presenter and then
            // handed back as its view, so both directions are joined before the form is shown.
            presenter.SetModel(model);
            form = new MainForm(presenter);
            presenter.SetView(form);
            form.Show();
            // Pumps pending window messages once so the form's showing has been processed before a
            // test drives it.
            Application.DoEvents();
            // A GUID-named folder per test keeps the files each test writes apart.
            work = Path.Combine(fixture.Folder, Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(work);
        }

        public void Dispose()
        {
            form.Close();
            form.Dispose();
            model.Shutdown();
        }

        /// <summary>
        /// Fills a manual activation request with fixed product data; the 60-character signature is
        /// what the commit test later finds written in groups of four.
        /// </summary>
        private static ManualActivationInfo FillManualActivation(ManualActivationInfo info, string serial, string hostID)
        {
            info.SerialNumber = serial;
            info.HostID = hostID;
            info.ActivationName = "sim.pro";
            info.ProductName = "Simulation Pro";
            info.LicenseSerialNumber = "LS-" + serial;
            info.Version = "14.0";
            info.NumberOfActivations = 0;
            info.Signature = new string('A', 60);
            return info;
        }

        [Fact]
        public void StartsOnHomeAndNavigatesThePagesAndPassesOnDeviceChanges()
        {
            // A newly shown form starts on the Home page.
            Assert.Equal(PageID.Home, form.CurrentPage.GetPageID);
            foreach (PageID top in new[] { PageID.FindAvailableActivations, PageID.GetNewActivations, PageID.BorrowActivations,
                PageID.ReturnActivations, PageID.Rehost, PageID.ManageServer, PageID.Advanced })
            {
                // Each top-level page becomes the form's current page itself.
                presenter.OnNavigationRequest(top);
                Assert.Equal(top, form.CurrentPage.GetPageID);
            }
            presenter.OnNavigationRequest(PageID.BorrowSetTerm);
            // BorrowSetTerm is shown inside its parent page, so it is read through GetLeafPage.
            Assert.Equal(PageID.BorrowSetTerm, form.CurrentPage.GetLeafPage.GetPageID);

            int notices = 0;
            NotificationHandler observer = delegate { notices++; };
            NotificationCenter.AddObserver(observer, "DeviceChange");
            // Builds a window message addressed to the form and calls the protected WndProc by
            // reflection; the form is expected to turn it into exactly one DeviceChange
            // notification.
            Message m = Message.Create(form.Handle, 0x0219, IntPtr.Zero, IntPtr.Zero);
            object[] args = { m };
            typeof(MainForm).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, args);
            // The observer is removed by its target so it counts nothing after this point.
            NotificationCenter.RemoveObserver(observer.Target);
            Assert.Equal(1, notices);

            // Program.Main with the helper stopped: its own message comes before the main window; "No"
            // ends the program, "Yes" has the helper started
            fixture.Net("stop");
            List<string> seen = new List<string>();
            DialogResult reply = DialogResult.No;
            Timer answer = new Timer();
            answer.Interval = 200;
            // Each tick closes a main window, which lets Main return, and gives any other window
            // the current reply as its DialogResult, which ends its modal loop.
            answer.Tick += delegate
            {
                // This test's own form stays open throughout and is left alone.
                foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f != form && f.Visible).ToList())
                {
                    seen.Add(open is MainForm ? "main window" : open.Text);
                    if (open is MainForm)
                    {
                        open.Close();
                    }
                    else
                    {
                        open.DialogResult = reply;
                    }
                }
            };
            answer.Start();
            MethodInfo main = typeof(MainForm).Assembly.GetType("TorvaZa.SolviTo.FTAManager.Program")
                .GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic);
            // Main blocks until its windows close; the timer ticks while their modal loops pump
            // messages.
            main.Invoke(null, null);
            // With No, only the helper message is seen and no main window opens.
            Assert.Equal(new[] { TorvaZa.SolviTo.FTAManager.Strings.HelperSvcNotRunningCaption }, seen);
            seen.Clear();
            // The same running timer answers the second run, now with Yes.
            reply = DialogResult.Yes;
            main.Invoke(null, null);
            answer.Stop();
            Assert.Equal(new[] { TorvaZa.SolviTo.FTAManager.Strings.HelperSvcNotRunningCaption, "main window" }, seen);
        }

        [Fact]
        public void QueryIsRefusedByTheServiceWithTheProgramsMessage()
        {
            // The presenter hands out its live request list, so it is cleared and given one
            // request, and the same object then carries the outcome.
            ActRequestList requests = presenter.OnGetActivationRequestList();
            requests.Clear();
            requests.Add(new ActRequest("1234567890", "ABCD-EFGHJK", "001122334455"));
            List<string> seen = Dialogs.Run(() => Assert.False(presenter.OnQueryWebService()));
            Assert.Equal(eActReqSuccess.FailedQuery, requests[0].success);
            // The request records the service's password-invalid refusal, and the same text
            // reaches a window.
            Assert.Equal(CoreStrings.MSG_PASSWORDINVALID, requests[0].queryErrorMessage);
            Assert.Contains(seen, s => s.Contains(CoreStrings.MSG_PASSWORDINVALID));
        }

        [Fact]
        public void NewActivationOnlineIsRefused()
        {
            ActRequestList requests = presenter.OnGetActivationRequestList();
            requests.Clear();
            requests.Add(new ActRequest("1234567890", "ABCD-EFGHJK", "001122334455"));
            List<string> seen = Dialogs.Run(() => Assert.False(presenter.OnRequestActivationsFromWebService()));
            // the fetch reports its failure; no licence file comes back
            Assert.NotEmpty(seen);
            // A null file list is read as an empty one.
            Assert.Empty(presenter.OnGetActivationFileList() ?? new List<string>());
        }

        [Fact]
        public void HostIDFileIsWrittenAndReadAndLicenceFilesMoveToTheActivationFolder()
        {
            // "Internet near" keeps its phase page among the steps, and the "complete" phase leads on
            // to the licence files brought back
            presenter.OnNavigationRequest(PageID.GetNewActivations);
            ((RadioButton)form.CurrentPage.Controls.Find("radioButtonInternetNear", true)[0]).Checked = true;
            // The radio button checked on the current page decides which page the next navigation
            // opens.
            presenter.OnNavigationRequest(PageID.GetNewActivationChooseInternetNearPhase);
            PageBase phase = form.CurrentPage.GetLeafPage;
            Assert.Equal(PageID.GetNewActivationChooseInternetNearPhase, phase.GetPageID);
            ((RadioButton)phase.Controls.Find("radioButtonComplete", true)[0]).Checked = true;
            presenter.OnNavigationRequest(PageID.GetNewActivationCopyFilesConfirmation);
            // With the complete phase chosen, navigation reaches the copy-files confirmation page.
            Assert.Equal(PageID.GetNewActivationCopyFilesConfirmation, form.CurrentPage.GetLeafPage.GetPageID);

            // Folder and file name are set before the write, and the read uses the same pair.
            presenter.OnSetHostIDTransportFilePath(work);
            presenter.OnSetHostIDTransportFileName("hostids.xml");
            HostIDList local = model.GetHostIDs();
            Assert.NotEmpty(local);
            presenter.OnWriteHostIDFile(local);
            HostIDList read = presenter.OnReadHostIDFile(true);
            // Host ids must come back in the same order they were written.
            Assert.Equal(local.Select(h => h.HostID), read.Select(h => h.HostID));
            Assert.Equal(Environment.MachineName, read[0].Name);

            string brought = Path.Combine(work, "brought");
            Directory.CreateDirectory(brought);
            // A unique file name means a file already in the activation folder can't make the test
            // pass.
            string name = "moved-" + Guid.NewGuid().ToString("N") + ".lic";
            File.WriteAllText(Path.Combine(brought, name), "INCREMENT a.b flexsvr 1.0 permanent uncounted VENDOR_STRING=1234567890 HOSTID=ANY SIGN=\"0\"\r\n");
            // Dialogs.Run closes any window the move raises.
            Dialogs.Run(() => presenter.OnMoveToDefaultFrom(brought));
            string moved = Path.Combine(presenter.LocalActivationFolder, name);
            // The failure message lists each file's move result to show why the file did not
            // arrive.
            Assert.True(File.Exists(moved), moved + " " + string.Join(" | ", presenter.MoveFileResults.Select(r => r.Key + "=" + r.Value)));
            Assert.False(File.Exists(Path.Combine(brought, name)));
            File.Delete(moved);
        }

        [Fact]
        public void ManualActivationWritesTheLicenceFile()
        {
            ManualActivationInfo info = FillManualActivation(presenter.OnCreateManualActivationRequest(), "MAN0000001", "0a1b2c3d4e5f");
            // A null or empty error string means the commit succeeded.
            string error = presenter.OnManualActivationCommit(info);
            Assert.True(string.IsNullOrEmpty(error), error);
            string file = Path.Combine(presenter.LocalActivationFolder, info.FileName);
            string text = File.ReadAllText(file);
            // The file is deleted before the asserts, so a failed assert leaves nothing behind.
            File.Delete(file);
            Assert.Contains("INCREMENT sim.pro flexsvr 14.0 permanent uncounted", text);
            Assert.Contains("VENDOR_STRING=MAN0000001", text);
            // The 60-character signature is written in groups of four separated by spaces.
            Assert.Contains("SIGN=\"AAAA AAAA", text);
        }

        [Fact]
        public void RehostOfflineRemovesTheLinesAndOnlineIsRefused()
        {
            string licence = Path.Combine(work, "rehost.lic");
            // The first feature's line ends in a backslash and goes on in a tab-indented line;
            // with the other feature that gives 2 entries, and the comment line gives none.
            File.WriteAllText(licence,
                "# kept\r\nINCREMENT sim.pro flexsvr 14.0 permanent uncounted \\\r\n\tVENDOR_STRING=REH0000001 HOSTID=0a1b2c3d4e5f vendor_info=PRODUCT_NAME:Sim SIGN=\"1\"\r\n" +
                "INCREMENT sim.std flexsvr 14.0 permanent uncounted VENDOR_STRING=OTHER00001 HOSTID=0a1b2c3d4e5f SIGN=\"2\"\r\n");
            RehostList list = RehostList.CreateFromActivationFiles(new List<string> { work });
            Assert.Equal(2, list.Count);

            RehostList one = new RehostList();
            // Only REH0000001 is rehosted; OTHER00001 in the same file must stay.
            one.Add(list.Find(r => r.SerialNumber == "REH0000001"));
            presenter.OnSetRehostConnectionType(ConnectionType.InternetOnThisComputer);
            RehostResult online = null;
            // DialogConfirmRehost is answered with OK and every other window is closed.
            Dialogs.Run(() => online = presenter.OnRehost(form, one), typeof(DialogConfirmRehost));
            // Online, the service refusal gives FailButContinue and the licence file stays as it
            // was.
            Assert.Equal(RehostResultCode.FailButContinue, online.Code);
            Assert.Contains(CoreStrings.MSG_PASSWORDINVALID, online.ErrorMessage);
            Assert.Contains("REH0000001", File.ReadAllText(licence));

            presenter.OnSetRehostConnectionType(ConnectionType.NoInternet);
            // The work folder goes on the search path before the offline run; the failure message
            // below prints that path to show whether it is there.
            SaveSearchPathWith(work);
            RehostResult offline = null;
            Dialogs.Run(() => offline = presenter.OnRehost(form, one), typeof(DialogConfirmRehost));
            Assert.Equal(RehostResultCode.Success, offline.Code);
            string left = File.ReadAllText(licence);
            RehostInfo done = presenter.OnGetRehostResults()[0];
            // Offline, the rehosted feature's lines are removed while the other feature's line
            // stays.
            Assert.True(!left.Contains("REH0000001"), done.Error + " / " + string.Join(";", presenter.SearchPath.Select(e => e.Text)));
            Assert.Contains("OTHER00001", left);
            // The rehost code handed back is six characters long.
            Assert.Equal(6, done.RehostCode.Length);
        }

        /// <summary>
        /// Adds the folder only when it is absent, and saves only then, so repeated calls against
        /// the shared helper don't grow the path.
        /// </summary>
        private void SaveSearchPathWith(string folder)
        {
            PathList path = presenter.SearchPath;
            if (!path.Exists(e => e.Text == folder))
            {
                path.Add(new PathElementLocal(folder, "", true));
                presenter.SaveSearchPath(path);
            }
        }

        [Fact]
        public void FeatureListHoldsTheQueuedBorrowWithoutALicenceServer()
        {
            // a borrow in this user's queue of the helper (Mono has no SIDs: the client names the user)
            string feature = "f" + Guid.NewGuid().ToString("N");
            string queued = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                "TorvaZa", "Borrow", Environment.UserName, feature + ".lic");
            Directory.CreateDirectory(Path.GetDirectoryName(queued));
            // The expiry is 30 days ahead, in invariant day-month-year form, so the queued borrow
            // is still in force.
            File.WriteAllText(queued, "INCREMENT " + feature + " flexsvr 1.0 " +
                DateTime.UtcNow.AddDays(30).ToString("d-MMM-yyyy", System.Globalization.CultureInfo.InvariantCulture) + " 1 HOSTID=ANY SIGN=\"0\"\r\n");
            bool ended = false;
            NotificationHandler observer = delegate { ended = true; };
            NotificationCenter.AddObserver(observer, "FeatureListRefreshEnd");
            // the refresh reports back through the UI thread's context, as in the program
            System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            List<string> seen = Dialogs.Run(delegate
            {
                presenter.OnFeatureRefreshRequested();
                // Pumps messages up to 100 times with 100 ms sleeps, about 10 seconds, and stops
                // as soon as the end notification arrives.
                for (int i = 0; i < 100 && !ended; i++)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(100);
                }
            });
            // The observer and the queued file are removed before the asserts, so a failure leaves
            // neither behind.
            NotificationCenter.RemoveObserver(observer.Target);
            File.Delete(queued);
            // If the refresh never ended, the texts of the windows seen are the failure message.
            Assert.True(ended, string.Join(" | ", seen));
            presenter.OnNavigationRequest(PageID.FindAvailableActivations);
            // The feature name is compared first, so a null cell value simply doesn't match.
            Assert.Contains(((PageFindActivations)form.CurrentPage).DataGridActivations.Rows.Cast<DataGridViewRow>(),
                r => feature.Equals(r.Cells["colActActivation"].Value));
        }

        [Fact]
        public void BorrowAndReturnAreRefused()
        {
            FeatureInfo feature = new FeatureInfo();
            feature.FeatureName = "sim.pro";
            feature.Version = "14.0";
            feature.Server = "27000@licenceserver";
            feature.AvailableCount = 5;
            feature.MaxBorrowHours = 48;
            // One feature with 5 free and a 48-hour maximum; the 24 hours asked for below is
            // within it.
            presenter.OnSetBorrows(form, new List<FeatureInfo> { feature });
            presenter.OnSetBorrowHours(24);
            List<string> seen = Dialogs.Run(() => presenter.OnFeatureBorrowRequested());
            Assert.Empty(presenter.OnGetSuccessfulBorrows());
            // The refusal window names the feature that could not be borrowed.
            Assert.Contains(seen, s => s.Contains("sim.pro"));

            // A user borrow started an hour ago and ending in five hours.
            FeatureInfo borrowed = new FeatureInfo("sim.pro", DateTime.Now.AddHours(-1), DateTime.Now.AddHours(5), BorrowContext.User);
            seen = Dialogs.Run(() => presenter.OnFeatureReturnRequested(new List<FeatureInfo> { borrowed }));
            Assert.Empty(presenter.OnGetSuccessfulReturns());
            Assert.Contains(seen, s => s.Contains(CoreStrings.LM_CANTCONNECT));
        }

        [Fact]
        public void HostIDsOfThisComputer()
        {
            HostIDList ids = null;
            // The observer takes the list from the notification's LocalHostIDs argument.
            NotificationHandler observer = delegate(object s, NotificationEventArgs e) { ids = e["LocalHostIDs"] as HostIDList; };
            NotificationCenter.AddObserver(observer, "HostIDsUpdated");
            presenter.OnHostIDRefreshRequest();
            // The observer is removed right after the call, so the list must be delivered during
            // OnHostIDRefreshRequest itself.
            NotificationCenter.RemoveObserver(observer.Target);
            Assert.Contains(ids, h => h.Type == HostIDType.DiskVSN && h.HostID.StartsWith("DISK_SERIAL_NUM="));
            // A disk serial id with its prefix must be found, and no USB dongle id.
            Assert.DoesNotContain(ids, h => h.Type == HostIDType.USBDongle);
        }

        [Fact]
        public void LicenceServerStatusStartStopReread()
        {
            // no lmgrd and flexsvr here: never running (Unknown when the process list can't be read)
            Assert.NotEqual(ServerStatus.Running, presenter.OnServerGetStatus());
            // Start, stop and refresh are run for their paths only; the status must still not be
            // Running afterwards.
            presenter.OnServerStartRequested();
            presenter.OnServerStopRequested();
            presenter.OnServerRefreshRequested();
            Assert.NotEqual(ServerStatus.Running, presenter.OnServerGetStatus());
        }

        [Fact]
        public void SearchPathEditGoesThroughTheHelper()
        {
            string folder = Path.Combine(work, "more");
            Directory.CreateDirectory(folder);
            PathList path = presenter.SearchPath;
            // The new element is ticked and given the alias "more", which the reread below checks.
            path.Add(new PathElementLocal(folder, "more", true));
            presenter.SaveSearchPath(path);
            // the cache is dropped after the write, so this is what the helper stored
            Assert.Contains(presenter.SearchPath, e => e.Text == folder && e.Alias == "more");

            // the dialog: a server added and ticked is saved, with the activation folder's row kept
            using (DialogSearchPath dialog = new DialogSearchPath(presenter))
            {
                dialog.Show();
                // Reads the dialog's private controls by reflection, by field name.
                Func<string, object> field = name => typeof(DialogSearchPath).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dialog);
                ((Button)field("buttonAdd")).PerformClick();
                DataGridView grid = (DataGridView)field("dataGridViewPaths");
                // EndEdit commits the row the Add button created before it is read.
                grid.EndEdit();
                // Every row must hold a cell for each column, including the added one.
                Assert.All(grid.Rows.Cast<DataGridViewRow>(), row => Assert.Equal(grid.ColumnCount, row.Cells.Count));
                // The Add button puts the new row last.
                DataGridViewRow added = grid.Rows[grid.Rows.Count - 1];
                added.Cells["colPathPath"].Value = "27001@lic2.example";
                added.Cells["colPathSelected"].Value = true;
                ((Button)field("buttonSave2")).PerformClick();
            }
            Assert.Contains(presenter.SearchPath, e => e.Text == "27001@lic2.example" && e.Selected);
            // Saving from the dialog keeps the activation folder's row as well as the new server.
            Assert.Contains(presenter.SearchPath, e => e.Text == presenter.LocalActivationFolder);
        }

        [Fact]
        public void HelperServiceStatusRestartAndVersionCheck()
        {
            Assert.Equal(HelperServiceStatus.OK, model.GetHelperServiceStatus());
            Assert.NotEqual("?", model.FTABoostVersion);
            // The helper's process id before the restart, compared below.
            int before = fixture.HelperProcessId;
            model.RestartHelperService();
            // A changed process id shows the helper really was restarted.
            Assert.NotEqual(before, fixture.HelperProcessId);
            Assert.Equal(HelperServiceStatus.OK, model.GetHelperServiceStatus());
        }

        [Fact]
        public void LogLicenceFileAndFolderViewsReportWhatCantBeOpened()
        {
            // Created so that browsing has an existing folder to open.
            Directory.CreateDirectory(presenter.LocalActivationFolder);
            List<string> seen = Dialogs.Run(() => presenter.OnBrowseActivationDirectory(form));
            seen.AddRange(Dialogs.Run(() => presenter.OnEditTextFile(form, null, "none.lic")));
            seen.AddRange(Dialogs.Run(() => presenter.OnEditLogFile(form)));
            // The list gathers window texts from all three calls; only the can't-browse caption is
            // required.
            Assert.Contains(TorvaZa.SolviTo.FTAManager.Strings.CaptionCantBrowse, seen);
        }

        [Fact]
        public void ScriptAccess()
        {
            global::FTACore.FTAScript script = new global::FTACore.FTAScript();
            try
            {
                string folder = Path.Combine(work, "script");
                Directory.CreateDirectory(folder);
                // The script object reports the same activation folder as the model, and its
                // search path holds it.
                Assert.Equal(model.LocalActivationFolder, script.DefaultActivationsFolder);
                Assert.Contains(model.LocalActivationFolder, script.SearchPath);
                // metered: written 2 s after the last change
                script.AddSearchPathElement(folder);
                // Borrowing through the script is refused with an exception whose message carries
                // -1.
                Exception refused = Assert.ThrowsAny<Exception>(() => script.Borrow("sim.pro", "14.0", 1, 0));
                Assert.Contains("-1", refused.Message);
            }
            finally
            {
                // Disposed in finally so a failed assert still releases the script.
                script.Dispose();
            }
        }

        [Fact]
        public void AuditRecordsGoToTheDiagnosticsLog()
        {
            File.WriteAllText(Path.Combine(work, "audit.lic"),
                "INCREMENT sim.pro flexsvr 14.0 permanent uncounted VENDOR_STRING=AUD0000001 HOSTID=0a1b2c3d4e5f SIGN=\"1\"\r\n");
            SaveSearchPathWith(work);
            // The work folder is new, so the list holds only the feature written above.
            RehostList list = RehostList.CreateFromActivationFiles(new List<string> { work });
            presenter.OnSetRehostConnectionType(ConnectionType.NoInternet);
            Dialogs.Run(() => presenter.OnRehost(form, list), typeof(DialogConfirmRehost));
            // The offline rehost writes an audit record naming the serial into the fixture's
            // diagnostics log.
            Assert.Contains("AUD0000001", File.ReadAllText(fixture.AuditLog));
        }
    }
}
