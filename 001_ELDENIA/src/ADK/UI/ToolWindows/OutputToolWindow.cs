/*
 * Hosts the application's log output in a read-only, non-wrapping text log control, with a
 * right-click menu to copy, select all, clear and save the text as plain text. The window is
 * reached through the static Instance lookup, because the constructor is marked obsolete as a
 * compile error. When disposing, the window unsubscribes from the document-loaded state it
 * subscribed to on creation. When a document is reported as not loaded, the log manager inside the
 * text box is emptied. Menu and dialog texts are read from resources in InitializeCulture.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ELDENIA.DataStore.Common;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;

using ComCtrlsNet;

namespace ELDENIA.ADK.UI.ToolWindows
{
  /// <summary>
  /// Output tool window
  /// </summary>
    [ToolWndAttribute("Output", false, Shortcut.CtrlShiftO)]
    public class OutputToolWindow : ToolWindow {
        #region Fields

        internal TextLogControl _outputTextBox;
        private System.ComponentModel.Container components;
        private string _saveDialogTitle;
        private ContextMenuEx _contextMenu;
        private MenuItemEx _mnuItemCopy;
        private MenuItemEx _mnuItemSelectAll;
        private MenuItemEx _mnuItemClear;

        private ContextMenu contextMenu1;

        private System.Windows.Forms.MenuItem menuItem1;
        private MenuItemEx _mnuItemSaveToFile;

        #endregion Fields 
        #region Constructors

    [Obsolete("Use Instance property instead of creating new instance of ToolWindow", true)]
    public OutputToolWindow(ToolWindowsServiceProvider twsp)
      : base(twsp)
          {
            InitializeComponent();
      InitializeContextMenu();
      // Only the DataAccess_DocumentLoaded state type is handled, and Dispose removes the handler
      // with the same method and type pairing.
      CStateServiceProvider.Instance.SubscribeState(new StateChangeHandler(StateChange_DocumentLoaded),
        typeof(DataAccess_DocumentLoaded));
    }

        #endregion Constructors 
        #region Methods

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if ( disposing )
      {
        // A new delegate over the same method and instance is passed, matching the one given at
        // subscription.
        CStateServiceProvider.Instance.UnsubscribeState(new StateChangeHandler(StateChange_DocumentLoaded),
          typeof(DataAccess_DocumentLoaded));

        if ( components != null )
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }

    private void StateChange_DocumentLoaded(StateBase state)
        {
      DataAccess_DocumentLoaded da_DocumentLoaded = state as DataAccess_DocumentLoaded;

      // Only a DataAccess_DocumentLoaded state whose Value is false clears the log; any other
      // state, or a true value, leaves it as it is.
      if ( da_DocumentLoaded != null && da_DocumentLoaded.Value == false )
      {
        // only clear the log manager if texts has already been added
        if ( LogManager.Items.Count > 0 )
        {
          LogManager.Clear();
        }
      }
    }

    /// <summary>
    /// The log control fills the window and uses a fixed-width font. MouseUp is hooked so the
    /// custom context menu can be shown on right-click.
    /// </summary>
    private void InitializeComponent()
        {
      this._outputTextBox = new ELDENIA.ADK.UI.Logging.TextLogControl();
      this.contextMenu1 = new System.Windows.Forms.ContextMenu();
      this.menuItem1 = new System.Windows.Forms.MenuItem();
      this.SuspendLayout();
      // 
      // _outputTextBox
      // 
      this._outputTextBox.AcceptsTab = true;
      this._outputTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
      this._outputTextBox.Font = new System.Drawing.Font("Courier New", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this._outputTextBox.HideSelection = false;
      this._outputTextBox.Location = new System.Drawing.Point(0, 0);
      this._outputTextBox.MaxLength = 0;
      this._outputTextBox.Name = "_outputTextBox";
      this._outputTextBox.ReadOnly = true;
      this._outputTextBox.Size = new System.Drawing.Size(200, 320);
      this._outputTextBox.TabIndex = 0;
      this._outputTextBox.Text = "";
      this._outputTextBox.WordWrap = false;
      this._outputTextBox.MouseUp += new System.Windows.Forms.MouseEventHandler(this._outputTextBox_MouseUp);
      // 
      // menuItem1
      // 
      this.menuItem1.Index = -1;
      this.menuItem1.Text = "";
      // 
      // OutputToolWindow
      // 
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
      this.Caption = "Output";
      this.Controls.Add(this._outputTextBox);
      this.DisplayName = "&Output";
      this.Name = "OutputToolWindow";
      this.Size = new System.Drawing.Size(200, 320);
      this.ResumeLayout(false);

    }

    void InitializeContextMenu()
        {
      _contextMenu = new ContextMenuEx();
      _mnuItemCopy = new MenuItemEx("Copy", new System.EventHandler(ContextMenu_Copy));
      _mnuItemSelectAll = new MenuItemEx("Select All", new System.EventHandler(ContextMenu_SelectAll));
      _mnuItemClear = new MenuItemEx("Clear", new System.EventHandler(ContextMenu_Clear));
      _mnuItemSaveToFile = new MenuItemEx("Save To File", new System.EventHandler(ContextMenu_SaveToFile));

      // The separator sits between Clear and Save To File. The item fields are kept so that the
      // MouseUp handler and InitializeCulture can reach them.
      _contextMenu.MenuItems.AddRange(new MenuItemEx[] { 
        _mnuItemCopy, _mnuItemSelectAll, _mnuItemClear, 
        MenuItemEx.CreateSeparatorItem(), 
        _mnuItemSaveToFile
      });
    }

    void ContextMenu_Copy(object sender, EventArgs e)
    {
      _outputTextBox.Copy();
    }

    void ContextMenu_SelectAll(object sender, EventArgs e)
    {
      _outputTextBox.SelectAll();
    }

    void ContextMenu_Clear(object sender, EventArgs e)
    {
      // This calls Clear on the control itself, not on LogManager as the unload handler does.
      _outputTextBox.Clear();
    }

    void ContextMenu_SaveToFile(object sender, EventArgs e)
    {
      SaveToFile();
    }

    protected override void InitializeCulture()
        {
            // A failing lookup is swallowed, leaving that text and every later one in this block
            // at its previous value.
            try
            {
                // Caption and display name come from the resource manager only when the package
                // resources do not supply them; the remaining texts are always read here.
                if (!InitializeCultureFromPackageResources())
                {
                    Caption = ResManager.GetString("OutputTool.Caption");
                    DisplayName = ResManager.GetString("OutputTool.DisplayName");
                }

                _saveDialogTitle = ResManager.GetString("OutputTool.SaveOutputDialogCaption");

                _mnuItemCopy.Text = ResManager.GetString("OutputTool.ContextMenuItemCopyText");
                _mnuItemSelectAll.Text = ResManager.GetString("OutputTool.ContextMenuItemSelectAllText");
                _mnuItemClear.Text = ResManager.GetString("OutputTool.ContextMenuClearText");
                _mnuItemSaveToFile.Text = ResManager.GetString("OutputTool.ContextMenuItemSaveText");
            }
            catch
            {
            }
        }

        protected override IEnumerable<Control> ProvideActiveControlSet()
        {
            yield return _outputTextBox;
        }

        void SaveToFile()
        {
            SaveFileDialog saveDialog = new SaveFileDialog();

            saveDialog.AddExtension = true;
            saveDialog.DefaultExt = "txt";
            saveDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*";
            saveDialog.Title = _saveDialogTitle;
            saveDialog.ValidateNames = true;

            // Whether to save depends only on FileName being non-empty after the dialog closes.
            saveDialog.ShowDialog();

            if ( saveDialog.FileName != null && saveDialog.FileName != "" )
            {
                SaveToFile(saveDialog.FileName);
      }
    }

    void SaveToFile(string fileName)
    {
      try
                {
        // The text is written without formatting. Any exception, for example from a path that
        // cannot be written, is passed to CReports instead of propagating.
        _outputTextBox.SaveFile(fileName, RichTextBoxStreamType.PlainText);
        }
      catch ( Exception ex )
      {
        CReports.ReportError(ex);
      }
    }
    #endregion Methods 
    #region Properties

    /// <summary>
    /// Get an instance to the tool window
    /// </summary>
    public static OutputToolWindow Instance
    {
      get
      {
        // The provider is indexed by type, and the as-cast yields null if the window found there
        // is of another type.
        ToolWindow tw = ToolWindowsServiceProvider.Instance[typeof(OutputToolWindow)];
        return tw as OutputToolWindow;
      }
    }

    /// <summary>
    /// Gets log manager
    /// </summary>
    public ILogManager LogManager
    {
      get
      {
        // logs is located inside the text box
        return _outputTextBox.LogManager;
      }
    }
    #endregion Properties

    private void _outputTextBox_MouseUp(object sender, MouseEventArgs e)
    {
      if ( e.Button == MouseButtons.Right )
      {
        // Copy needs a selection, while Clear, Select All and Save need only some text. For
        // example, with text present but nothing selected, only Copy is disabled.
        _mnuItemCopy.Enabled = (_outputTextBox.SelectionLength > 0);
        _mnuItemSaveToFile.Enabled = _mnuItemClear.Enabled = _mnuItemSelectAll.Enabled = (_outputTextBox.Text.Length > 0);
        // The mouse point is in control coordinates, so it is converted to screen coordinates for
        // the popup.
        _contextMenu.TrackPopup(_outputTextBox.PointToScreen(new Point(e.X, e.Y)), false);
      }
    }
  }
}
