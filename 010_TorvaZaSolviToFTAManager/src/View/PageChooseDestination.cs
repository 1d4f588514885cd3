/*
 * A wizard step where the user chooses whether the activation file goes to this computer's default
 * location or to a removable drive. The radio buttons show or hide the drive picker. Anything that
 * can change IsNextStepEnabled posts "NextStepEnableUpdated". The drive list is filled the first
 * time the page becomes active and again on every "DeviceChange" notification.
 * NavigateToNextPageApproved passes the chosen destination to the action handler.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTACommon;
using TorvaZa.SolviTo.FTACore;


namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageChooseDestination : PageBaseStepper
    {
        /// <summary>
        /// A combo box entry whose ToString supplies the shown text. DriveLetter is the first
        /// character of the drive's Name; for example, "E:\" gives "E".
        /// </summary>
        private class DriveItem
        {
            private string displayString;
            private string driveLetter;

            public DriveItem(System.IO.DriveInfo drive)
            {
                driveLetter = drive.Name.Substring(0, 1);

                // A drive with no volume label uses the format that shows only the letter.
                if (String.IsNullOrEmpty(drive.VolumeLabel))
                    displayString = String.Format(Strings.FormatNoVolumeLabelAndDriveLetter, driveLetter);
                else
                    displayString = String.Format(Strings.FormatVolumeLabelAndDriveLetter, drive.VolumeLabel, driveLetter);
            }

            public override string ToString()
            {
                return displayString;
            }

            public string DriveLetter
            {
                get { return driveLetter; }
            }
        }

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.RadioButton radioButtonDestThisComputer;
        private System.Windows.Forms.RadioButton radioButtonDestRemovableStorage;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label labelOptionDescription;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Label labelStorageDrive;
        private System.Windows.Forms.ComboBox comboBoxDrive;
        private System.Windows.Forms.ErrorProvider errorProvider;

        public PageChooseDestination(PageBase parentPage, IUserActionHandler actionHandler) : base(parentPage, actionHandler)
        {
            InitializeComponent();

            // The CheckedChanged handler is already wired at this point, so checking the button
            // here sets the description and hides the drive controls before the page is shown.
            this.radioButtonDestThisComputer.Checked = true;

            NotificationCenter.AddObserver(OnDeviceChange, "DeviceChange");
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                NotificationCenter.RemoveObserver(this);
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void OnDeviceChange(object sender, NotificationEventArgs args)
        {
            UpdateDrives();
        }

        /// <summary>
        /// Rebuilds the drive list and keeps the previously selected letter if that drive is still
        /// present, otherwise selects the first drive. Example: with E selected, inserting F gives
        /// E,F and E stays selected; removing E then selects F. With no drives the combo is flagged
        /// with an error and SelectedIndex is -1.
        /// </summary>
        private void UpdateDrives()
        {
            // Get current drive
            string currentDriveSelection = null;
            DriveItem currentItem = comboBoxDrive.SelectedItem as DriveItem;
            if (currentItem != null)
                currentDriveSelection = currentItem.DriveLetter;

            comboBoxDrive.Items.Clear();

            IEnumerable<DriveInfo> drives = PathList.GetRemovableDrives();

            foreach (DriveInfo drive in drives)
            {
                comboBoxDrive.Items.Add(new DriveItem(drive));
            }

            // Notify the user that the drive is not detected if there is no removable drive being detected.
            if (comboBoxDrive.Items.Count < 1)
            {
                errorProvider.SetError(comboBoxDrive, Strings.ErrorNoRemovableDriveDetected);
                comboBoxDrive.SelectedIndex = -1;
            }
            else
            {
                // An empty string clears the error icon left by an earlier scan that found no
                // drives.
                errorProvider.SetError(comboBoxDrive, String.Empty);

                // Re-select old drive or select first
                foreach (object item in comboBoxDrive.Items)
                {
                    DriveItem driveItem = item as DriveItem;
                    if (driveItem != null)
                    {
                        if (driveItem.DriveLetter == currentDriveSelection)
                        {
                            comboBoxDrive.SelectedItem = driveItem;
                            break;
                        }
                    }
                }

                if (comboBoxDrive.SelectedIndex < 0)
                    comboBoxDrive.SelectedIndex = 0;
            }

            // Posted on every rebuild, because the drive count affects IsNextStepEnabled when
            // removable storage is chosen.
            NotificationCenter.PostNotification(this, "NextStepEnableUpdated");

        }
        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleChooseDestination; }
        }

        public override PageID GetPageID
        {
            get { return PageID.GetNewActivationChooseDestination; }
        }

        /// <summary>
        /// Limits the initial drive scan to the first activation; after that, updates come only
        /// from "DeviceChange".
        /// </summary>
        private bool firstUpdate = true;
        public override void PageDidBecomeActive()
        {
            if (firstUpdate)
            {
                UpdateDrives();
            }
            firstUpdate = false;
        }

        public override bool IsNextStepEnabled
        {
            get 
            {
                // The "this computer" option is always enough; removable storage also needs a
                // selected drive.
                return (this.radioButtonDestThisComputer.Checked || comboBoxDrive.SelectedIndex >= 0); 
            }
        }

        /// <summary>
        /// Refuses to advance when removable storage is chosen but no DriveItem is selected.
        /// Otherwise it records the drive letter or the default destination and approves.
        /// </summary>
        public override bool NavigateToNextPageApproved()
        {
            if (this.radioButtonDestRemovableStorage.Checked)
            {
                if (comboBoxDrive.SelectedIndex < 0)
                    return false;

                DriveItem driveItem = comboBoxDrive.SelectedItem as DriveItem;
                if (driveItem == null)
                    return false;

                actionHandler.SetActivationFileDestinationToDrive(driveItem.DriveLetter);
            }
            else
            {
                actionHandler.SetActivationFileDestinationToDefault();
            }

            return true;
        }

        /// <summary>
        /// CheckedChanged fires on both radio buttons when the choice moves, so each handler acts
        /// only for the button that became checked.
        /// </summary>
        private void radioButtonDestThisComputer_CheckedChanged(object sender, EventArgs e)
        {
            if (!this.radioButtonDestThisComputer.Checked)
                return;

            this.labelOptionDescription.Text = Strings.DestinationThisComputer;
            this.labelStorageDrive.Visible = false;
            this.comboBoxDrive.Visible = false;

            NotificationCenter.PostNotification(this, "NextStepEnableUpdated");
        }
        

        private void radioButtonDestRemovableStorage_CheckedChanged(object sender, EventArgs e)
        {
            if (!this.radioButtonDestRemovableStorage.Checked)
                return;

            this.labelOptionDescription.Text = Strings.DestinationRemovableStorage;
            this.labelStorageDrive.Visible = true;
            this.comboBoxDrive.Visible = true;

            NotificationCenter.PostNotification(this, "NextStepEnableUpdated");
        }

        /// <summary>
        /// DropDownList style limits the choice to listed drives, and the error icon never blinks.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageChooseDestination));
            this.label1 = new System.Windows.Forms.Label();
            this.radioButtonDestThisComputer = new System.Windows.Forms.RadioButton();
            this.radioButtonDestRemovableStorage = new System.Windows.Forms.RadioButton();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.labelOptionDescription = new System.Windows.Forms.Label();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.labelStorageDrive = new System.Windows.Forms.Label();
            this.comboBoxDrive = new System.Windows.Forms.ComboBox();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // radioButtonDestThisComputer
            // 
            resources.ApplyResources(this.radioButtonDestThisComputer, "radioButtonDestThisComputer");
            this.radioButtonDestThisComputer.Name = "radioButtonDestThisComputer";
            this.radioButtonDestThisComputer.UseVisualStyleBackColor = true;
            this.radioButtonDestThisComputer.CheckedChanged += new System.EventHandler(this.radioButtonDestThisComputer_CheckedChanged);
            // 
            // radioButtonDestRemovableStorage
            // 
            resources.ApplyResources(this.radioButtonDestRemovableStorage, "radioButtonDestRemovableStorage");
            this.radioButtonDestRemovableStorage.Name = "radioButtonDestRemovableStorage";
            this.radioButtonDestRemovableStorage.UseVisualStyleBackColor = true;
            this.radioButtonDestRemovableStorage.CheckedChanged += new System.EventHandler(this.radioButtonDestRemovableStorage_CheckedChanged);
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonDestThisComputer, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.radioButtonDestRemovableStorage, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.labelOptionDescription, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 0, 4);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // labelOptionDescription
            // 
            resources.ApplyResources(this.labelOptionDescription, "labelOptionDescription");
            this.labelOptionDescription.Name = "labelOptionDescription";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.labelStorageDrive);
            this.flowLayoutPanel1.Controls.Add(this.comboBoxDrive);
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // labelStorageDrive
            // 
            resources.ApplyResources(this.labelStorageDrive, "labelStorageDrive");
            this.labelStorageDrive.Name = "labelStorageDrive";
            // 
            // comboBoxDrive
            // 
            this.comboBoxDrive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDrive.FormattingEnabled = true;
            this.errorProvider.SetIconPadding(this.comboBoxDrive, ((int)(resources.GetObject("comboBoxDrive.IconPadding"))));
            resources.ApplyResources(this.comboBoxDrive, "comboBoxDrive");
            this.comboBoxDrive.Name = "comboBoxDrive";
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // PageChooseDestination
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "PageChooseDestination";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
        }

    }
}
