/*
 * A wizard step page that asks for the folder holding downloaded .lic files and enables Next only
 * once that folder directly contains at least one. The constructor builds the controls, subscribes
 * to "DeviceChange" notifications and pre-fills the path from removable drives. Device changes
 * refill the path only while the box is blank. Each text change posts "NextStepEnableUpdated" so
 * the host re-reads IsNextStepEnabled. On Next the trimmed path goes to the action handler, and an
 * exception there keeps the page open.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Net;

using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTAManager.View
{
  public class PageGetDownloadedFilesLocation : PageBaseStepper
  {
    private System.ComponentModel.IContainer components;
    private Button buttonBrowse;
    private Label labelPrompt;
    private TableLayoutPanel tableLayoutPanelOuter;
    private Label label2;
    private TextBox textBoxFileLocation;

    public PageGetDownloadedFilesLocation(PageBase parentPage, IUserActionHandler actionHandler)
      : base(parentPage, actionHandler)
    {
      InitializeComponent();
      // Clearing the box first lets UpdateDefaultLocation fill it, since it skips non-blank text.
      textBoxFileLocation.Text = string.Empty;
      NotificationCenter.AddObserver(new NotificationHandler(OnDeviceChange), "DeviceChange");
      UpdateDefaultLocation();
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        // Unsubscribes so device notifications stop reaching a disposed page.
        NotificationCenter.RemoveObserver(this);
      }

      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Prefers the first removable drive with an Activations subfolder named for this machine's
    /// host name that holds top-level .lic files, such as E:\Activations\&lt;host&gt;. Otherwise it
    /// returns the first removable drive root that exists. It returns an empty string if nothing
    /// matches or anything throws.
    /// </summary>
    private string GetDefaultSourceFolder()
    {
      try
      {
        var removableDrives = PathList.GetRemovableDrives();
        foreach (var drive in removableDrives)
        {
          var defaultSourcePath = Path.Combine(drive.Name, "Activations");
          defaultSourcePath = Path.Combine(defaultSourcePath, Dns.GetHostName());
          if (Directory.Exists(defaultSourcePath) == false) continue;
          if (Directory.GetFiles(defaultSourcePath, "*.lic", SearchOption.TopDirectoryOnly)?.Length <= 0) continue;
          return defaultSourcePath;
        }

        foreach (var drive in removableDrives)
        {
          var root = Path.GetPathRoot(drive.Name);
          if (Directory.Exists(root))
            return root;
        }
      }
      catch
      {
      }

      return string.Empty;
    }

    private void UpdateDefaultLocation()
    {
      // Whitespace-only text counts as blank, so a typed or browsed path is never overwritten.
      if (0 < textBoxFileLocation.Text.Trim().Length)
        return;

      textBoxFileLocation.Text = GetDefaultSourceFolder();
    }

    void OnDeviceChange(object sender, NotificationEventArgs args)
    {
      UpdateDefaultLocation();
    }

    #region Tabbing
    public override string PageNavigationTitle
    {
      get { return Strings.NavTitleGetDownloadedFilesLocation; }
    }

    public override PageID GetPageID
    {
      get { return PageID.GetNewActivationGetDownloadedFilesLocation; }
    }

    public override bool IsNextStepEnabled
    {
      get
      {
        // An invalid path or denied access throws, and that also disables Next.
        try
        {
          if (string.IsNullOrEmpty(textBoxFileLocation.Text))
          {
            return false;
          }

          if (!Directory.Exists(textBoxFileLocation.Text))
          {
            return false;
          }

          if (!(Directory.GetFiles(textBoxFileLocation.Text, "*.lic", SearchOption.TopDirectoryOnly)?.Length > 0))
          {
            return false;
          }

          return true;
        }
        catch
        {
          return false;
        }
      }
    }

    public override bool NavigateToNextPageApproved()
    {
      string location = textBoxFileLocation.Text.Trim();
      try
      {
        // A throw from the handler means the move is refused and the user stays on this page.
        actionHandler.OnMoveToDefaultFrom(location);
        return true;
      }
      catch (Exception)
      {
        return false;
      }
    }


    #endregion

    #region Event Handlers
    private void buttonBrowse_Click(object sender, EventArgs e)
    {
      FolderBrowserDialog dialog = new FolderBrowserDialog();
      dialog.ShowNewFolderButton = false;
      dialog.RootFolder = Environment.SpecialFolder.Desktop;
      // The dialog opens at the current text.
      dialog.SelectedPath = textBoxFileLocation.Text;
      dialog.Description = Strings.SourceFolderBrowserPrompt;
      DialogResult result = dialog.ShowDialog(this);
      if (DialogResult.OK == result)
      {
        textBoxFileLocation.Text = dialog.SelectedPath;
      }
    }

    private void textBoxFileLocation_TextChanged(object sender, EventArgs e)
    {
      NotificationCenter.PostNotification(this, "NextStepEnableUpdated");
    }

    private void textBoxFileLocation_KeyPress(object sender, KeyPressEventArgs e)
    {
      KeyFilter.FilePath(sender, e);
    }    
    #endregion

    #region Designer Code
    /// <summary>
    /// Row 0 holds the prompt spanning all three columns. Row 1 holds the label, text box and
    /// Browse button.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PageGetDownloadedFilesLocation));
      this.buttonBrowse = new System.Windows.Forms.Button();
      this.labelPrompt = new System.Windows.Forms.Label();
      this.tableLayoutPanelOuter = new System.Windows.Forms.TableLayoutPanel();
      this.label2 = new System.Windows.Forms.Label();
      this.textBoxFileLocation = new System.Windows.Forms.TextBox();
      this.tableLayoutPanelOuter.SuspendLayout();
      this.SuspendLayout();
      // 
      // buttonBrowse
      // 
      resources.ApplyResources(this.buttonBrowse, "buttonBrowse");
      this.buttonBrowse.BackColor = System.Drawing.SystemColors.ButtonFace;
      this.buttonBrowse.Name = "buttonBrowse";
      this.buttonBrowse.UseVisualStyleBackColor = false;
      this.buttonBrowse.Click += new System.EventHandler(this.buttonBrowse_Click);
      // 
      // labelPrompt
      // 
      resources.ApplyResources(this.labelPrompt, "labelPrompt");
      this.tableLayoutPanelOuter.SetColumnSpan(this.labelPrompt, 3);
      this.labelPrompt.Name = "labelPrompt";
      // 
      // tableLayoutPanelOuter
      // 
      resources.ApplyResources(this.tableLayoutPanelOuter, "tableLayoutPanelOuter");
      this.tableLayoutPanelOuter.Controls.Add(this.buttonBrowse, 2, 1);
      this.tableLayoutPanelOuter.Controls.Add(this.labelPrompt, 0, 0);
      this.tableLayoutPanelOuter.Controls.Add(this.label2, 0, 1);
      this.tableLayoutPanelOuter.Controls.Add(this.textBoxFileLocation, 1, 1);
      this.tableLayoutPanelOuter.Name = "tableLayoutPanelOuter";
      // 
      // label2
      // 
      resources.ApplyResources(this.label2, "label2");
      this.label2.Name = "label2";
      // 
      // textBoxFileLocation
      // 
      resources.ApplyResources(this.textBoxFileLocation, "textBoxFileLocation");
      this.textBoxFileLocation.Name = "textBoxFileLocation";
      this.textBoxFileLocation.TextChanged += new System.EventHandler(this.textBoxFileLocation_TextChanged);
      this.textBoxFileLocation.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBoxFileLocation_KeyPress);
      // 
      // $this
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.BackColor = System.Drawing.Color.White;
      this.Controls.Add(this.tableLayoutPanelOuter);
      this.Name = "PageGetDownloadedFilesLocation";
      this.tableLayoutPanelOuter.ResumeLayout(false);
      this.tableLayoutPanelOuter.PerformLayout();
      this.ResumeLayout(false);

    }
    #endregion Designer code
  }
}
