/*
 * Displays dropped or pasted data objects in a read-only rich text box that fills the window. A
 * drop box along the bottom edge is the input target. Dragging onto it, or clicking it to take the
 * clipboard contents, hands the data to the text box's TransferData. A button over the right end
 * of the drop box empties the clipboard.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.DataStore.Common;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Tool window that displays the content of data transfer objects.
	/// </summary>
  [ToolWndAttribute("DataTransferObject")]
  [DebugAttribute()]
	public class DTOViewerTW : ToolWindow
	{
    private DTORichTextBox _textBox;
    private Services.DropBox dropBox1;
    private System.Windows.Forms.Button btCleanClipboard;

    private System.ComponentModel.Container components;

    /// <summary>
    /// For the docked view
    /// </summary>
    /// <param name="twSP"></param>
    public DTOViewerTW(ToolWindowsServiceProvider twSP)
      : base(twSP)
		{
      InitializeComponent();
    }

    /// <summary>
    /// Use the view in the designer mode
    /// </summary>
    public DTOViewerTW()
      : base(null)
    {
      InitializeComponent();
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

		#region Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
      this._textBox = new ELDENIA.ADK.UI.DTORichTextBox();
      this.dropBox1 = new ELDENIA.ADK.UI.Services.DropBox();
			this.btCleanClipboard = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// _textBox
			// 
			this._textBox.AllowDrop = true;
			this._textBox.Cursor = System.Windows.Forms.Cursors.Arrow;
      this._textBox.DetectUrls = false;
			this._textBox.Dock = System.Windows.Forms.DockStyle.Fill;
      this._textBox.HideSelection = false;
			this._textBox.Location = new System.Drawing.Point(0, 0);
			this._textBox.Name = "_textBox";
			this._textBox.ReadOnly = true;
			this._textBox.Size = new System.Drawing.Size(216, 328);
			this._textBox.TabIndex = 0;
			this._textBox.Text = "";
			this._textBox.WordWrap = false;
			// 
			// dropBox1
			// 
			this.dropBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.dropBox1.Location = new System.Drawing.Point(0, 328);
			this.dropBox1.Name = "dropBox1";
			this.dropBox1.Size = new System.Drawing.Size(216, 40);
      this.dropBox1.TabIndex = 1;
      this.dropBox1.Click += new System.EventHandler(this.dropBox1_Click);
      this.dropBox1.DragEnter += new System.Windows.Forms.DragEventHandler(this.dropBox1_DragEnter);
      this.dropBox1.DragDrop += new System.Windows.Forms.DragEventHandler(this.dropBox1_DragDrop);
      this.dropBox1.DragOver += new System.Windows.Forms.DragEventHandler(this.dropBox1_DragOver);
      // 
      // btCleanClipboard
      //
      this.btCleanClipboard.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
      this.btCleanClipboard.Location = new System.Drawing.Point(152, 328);
      this.btCleanClipboard.Name = "btCleanClipboard";
      this.btCleanClipboard.Size = new System.Drawing.Size(64, 40);
      this.btCleanClipboard.TabIndex = 2;
      this.btCleanClipboard.Text = "Clean Clipboard";
      this.btCleanClipboard.Click += new System.EventHandler(this.btCleanClipboard_Click);
			// 
			// DTOViewerTW
			// 
			this.Controls.Add(this.btCleanClipboard);
			this.Controls.Add(this._textBox);
			this.Controls.Add(this.dropBox1);
      this.Caption = "DTO Viewer";
			this.DisplayName = "DTO Viewer";
			this.Name = "DTOViewerTW";
			this.Size = new System.Drawing.Size(216, 368);
			this.ResumeLayout(false);

		}
		#endregion

    protected override void InitializeCulture()
    {
      // Resource strings replace the captions set by the designer in InitializeComponent.
      Caption = ResManager.GetString("DTOViewer.Caption");
      DisplayName = ResManager.GetString("DTOViewer.DisplayName");
    }

    protected override IEnumerable<Control> ProvideActiveControlSet()
    {
      // Only the text box is yielded; the drop box and the button are not part of this set.
      yield return _textBox;
    }

    private void dropBox1_DragEnter(object sender, DragEventArgs e)
    {
      // Forwarding to the drop handler makes the data show as soon as a drag enters the box, and
      // the drop itself then passes the same data again.
      dropBox1_DragDrop(sender, e);
    }

     private void dropBox1_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
    {
      // Any drop effect is allowed while the drag moves over the box.
      e.Effect = DragDropEffects.All;
    }

    private void dropBox1_DragDrop(object sender, DragEventArgs e)
    {
      _textBox.TransferData(sender, e);
    }

    private void dropBox1_Click(object sender, System.EventArgs e)
    {
      // A click reuses the drag path: the clipboard object is wrapped as a Copy transfer without a
      // drag sender.
      IDataObject dataObject = Clipboard.GetDataObject();
      // trigger an Copy Drag Event 
      _textBox.TransferData(new TransferDataDTArgs(dataObject, DragDropEffects.Copy));
    }

    private void btCleanClipboard_Click(object sender, System.EventArgs e)
    {
      // An empty DataObject replaces whatever was on the clipboard, so a later click on the drop
      // box passes an empty object.
      Clipboard.SetDataObject(new DataObject());
    }
  }
}
