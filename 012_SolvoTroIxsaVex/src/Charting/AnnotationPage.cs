/*
 * A tab page that lists a chart's annotations and edits the selected annotation's text, location,
 * size, background and text format. InitPage fills the list box from chart.AnnotationList, and
 * SetAnnotationInfo copies the selected annotation into the editors. Edits flow back through the
 * ValueChanged and Leave handlers. While the page writes to its own controls it raises
 * ignoreControlNotifications, so that the ValueChanged and selection handlers do not echo those
 * writes back. Add and remove use the same index in the list box and in chart.AnnotationList, so
 * the two collections must stay in the same order.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Property page for editing the annotations of a chart.
	/// </summary>
	public class AnnotationPage : System.Windows.Forms.TabPage, IPropertyPage
	{
		private System.Windows.Forms.Button fontButton;
		private System.Windows.Forms.Button backgroundButton;
		private System.Windows.Forms.NumericUpDown heightEdit;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.NumericUpDown widthEdit;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.NumericUpDown yLocationEdit;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.NumericUpDown xLocationEdit;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox textEdit;
		private System.Windows.Forms.Button removeAnnotationBtn;
		private System.Windows.Forms.Button addAnnotationBtn;
		private System.Windows.Forms.ListBox annotationListBox;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.Label label6;
		internal Chart chart = null;
		/// <summary>
		/// Checked by the ValueChanged and SelectedIndexChanged handlers but not by the Leave
		/// handlers; SetAnnotationInfo resets it to false when it ends.
		/// </summary>
		internal bool ignoreControlNotifications = false;
		/// <summary>
		/// Taken from the list box by SetAnnotationInfo and stays null until an item has been
		/// selected; every edit handler writes to this object.
		/// </summary>
		internal Annotation selectedAnnotation = null;
		internal IxsaVexPropertySheet propSheet;

		public AnnotationPage()
		{
			// This call is required by the Windows.Forms Form Designer.
			InitializeComponent();
			// The tab caption shown by the property sheet.
			this.Text = "Annotation";
		}
		/// <summary>
		/// Must run before Add or Remove is clicked, because those handlers dereference chart.
		/// </summary>
		internal void InitPage( Chart c, IxsaVexPropertySheet sheet )
		{
			chart = c;
			propSheet = sheet;

			// Raised so that setting SelectedIndex to 0 does not already load the editors through
			// the selection handler; SetAnnotationInfo is called explicitly below.
			ignoreControlNotifications = true;
			foreach( Annotation a in chart.AnnotationList )
			{
				annotationListBox.Items.Add( a );
			}
			if( annotationListBox.Items.Count > 0 )
				annotationListBox.SelectedIndex = 0;
			EnableControls();
			SetAnnotationInfo();
			ignoreControlNotifications = false;
		}
		/// <summary>
		/// Setting NumericUpDown.Value outside Minimum..Maximum throws, so an annotation 12000 wide
		/// would fail here: width and height accept 0..10000, and location accepts -10000..10000.
		/// </summary>
		internal void SetAnnotationInfo()
		{
			ignoreControlNotifications = true;
			if( annotationListBox.SelectedIndex >= 0 )
			{
				selectedAnnotation = (Annotation)annotationListBox.Items[ annotationListBox.SelectedIndex ];
				if( selectedAnnotation != null )
				{
					textEdit.Text = selectedAnnotation.Text;
					xLocationEdit.Value = selectedAnnotation.Location.X;
					yLocationEdit.Value = selectedAnnotation.Location.Y;
					widthEdit.Value = selectedAnnotation.Size.Width;
					heightEdit.Value = selectedAnnotation.Size.Height;
				}
			}
			else
			{
				textEdit.Text = "";
				xLocationEdit.Value = 0;
				yLocationEdit.Value = 0;
				widthEdit.Value = 0;
				heightEdit.Value = 0;
			}
			ignoreControlNotifications = false;
		}
		/// <summary>
		/// The Add button is left out, so it stays usable even with an empty list.
		/// </summary>
		internal void EnableControls()
		{
			bool bEnable = false;
			if( annotationListBox.SelectedIndex >= 0 )
				bEnable = true;

			removeAnnotationBtn.Enabled = bEnable;
			fontButton.Enabled = bEnable;
			backgroundButton.Enabled = bEnable;
			heightEdit.Enabled = bEnable;
			widthEdit.Enabled = bEnable;
			yLocationEdit.Enabled = bEnable;
			xLocationEdit.Enabled = bEnable;
			textEdit.Enabled = bEnable;
		}



		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.fontButton = new System.Windows.Forms.Button();
			this.backgroundButton = new System.Windows.Forms.Button();
			this.heightEdit = new System.Windows.Forms.NumericUpDown();
			this.label5 = new System.Windows.Forms.Label();
			this.widthEdit = new System.Windows.Forms.NumericUpDown();
			this.label4 = new System.Windows.Forms.Label();
			this.yLocationEdit = new System.Windows.Forms.NumericUpDown();
			this.label3 = new System.Windows.Forms.Label();
			this.xLocationEdit = new System.Windows.Forms.NumericUpDown();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.textEdit = new System.Windows.Forms.TextBox();
			this.removeAnnotationBtn = new System.Windows.Forms.Button();
			this.addAnnotationBtn = new System.Windows.Forms.Button();
			this.annotationListBox = new System.Windows.Forms.ListBox();
			this.label6 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.heightEdit)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.widthEdit)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.yLocationEdit)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.xLocationEdit)).BeginInit();
			this.SuspendLayout();
			// 
			// fontButton
			// 
			this.fontButton.Location = new System.Drawing.Point(368, 192);
			this.fontButton.Name = "fontButton";
			this.fontButton.Size = new System.Drawing.Size(84, 23);
			this.fontButton.TabIndex = 25;
			this.fontButton.Text = "Text &Format...";
			this.fontButton.Click += new System.EventHandler(this.fontButton_Click);
			// 
			// backgroundButton
			// 
			this.backgroundButton.Location = new System.Drawing.Point(260, 192);
			this.backgroundButton.Name = "backgroundButton";
			this.backgroundButton.Size = new System.Drawing.Size(88, 23);
			this.backgroundButton.TabIndex = 24;
			this.backgroundButton.Text = "&Background...";
			this.backgroundButton.Click += new System.EventHandler(this.backgroundButton_Click);
			// 
			// heightEdit
			// 
			this.heightEdit.Location = new System.Drawing.Point(388, 152);
			this.heightEdit.Maximum = new System.Decimal(new int[] {
																	   10000,
																	   0,
																	   0,
																	   0});
			this.heightEdit.Name = "heightEdit";
			this.heightEdit.Size = new System.Drawing.Size(64, 20);
			this.heightEdit.TabIndex = 23;
			this.heightEdit.ValueChanged += new System.EventHandler(this.heightEdit_ValueChanged);
			this.heightEdit.Leave += new System.EventHandler(this.heightEdit_Leave);
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(344, 156);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(40, 16);
			this.label5.TabIndex = 22;
			this.label5.Text = "&Height:";
			this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// widthEdit
			// 
			this.widthEdit.Location = new System.Drawing.Point(388, 120);
			this.widthEdit.Maximum = new System.Decimal(new int[] {
																	  10000,
																	  0,
																	  0,
																	  0});
			this.widthEdit.Name = "widthEdit";
			this.widthEdit.Size = new System.Drawing.Size(64, 20);
			this.widthEdit.TabIndex = 21;
			this.widthEdit.ValueChanged += new System.EventHandler(this.widthEdit_ValueChanged);
			this.widthEdit.Leave += new System.EventHandler(this.widthEdit_Leave);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(344, 124);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(40, 16);
			this.label4.TabIndex = 20;
			this.label4.Text = "&Width:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// yLocationEdit
			// 
			this.yLocationEdit.Location = new System.Drawing.Point(260, 152);
			this.yLocationEdit.Maximum = new System.Decimal(new int[] {
																		  10000,
																		  0,
																		  0,
																		  0});
			this.yLocationEdit.Minimum = new System.Decimal(new int[] {
																		  10000,
																		  0,
																		  0,
																		  -2147483648});
			this.yLocationEdit.Name = "yLocationEdit";
			this.yLocationEdit.Size = new System.Drawing.Size(64, 20);
			this.yLocationEdit.TabIndex = 19;
			this.yLocationEdit.ValueChanged += new System.EventHandler(this.yLocationEdit_ValueChanged);
			this.yLocationEdit.Leave += new System.EventHandler(this.yLocationEdit_Leave);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(192, 156);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(64, 16);
			this.label3.TabIndex = 18;
			this.label3.Text = "&Y Location:";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// xLocationEdit
			// 
			this.xLocationEdit.Location = new System.Drawing.Point(260, 120);
			this.xLocationEdit.Maximum = new System.Decimal(new int[] {
																		  10000,
																		  0,
																		  0,
																		  0});
			this.xLocationEdit.Minimum = new System.Decimal(new int[] {
																		  10000,
																		  0,
																		  0,
																		  -2147483648});
			this.xLocationEdit.Name = "xLocationEdit";
			this.xLocationEdit.Size = new System.Drawing.Size(64, 20);
			this.xLocationEdit.TabIndex = 17;
			this.xLocationEdit.ValueChanged += new System.EventHandler(this.xLocationEdit_ValueChanged);
			this.xLocationEdit.Leave += new System.EventHandler(this.xLocationEdit_Leave);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(192, 124);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(64, 16);
			this.label2.TabIndex = 16;
			this.label2.Text = "&X Location:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(224, 36);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(32, 16);
			this.label1.TabIndex = 14;
			this.label1.Text = "&Text:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// textEdit
			// 
			this.textEdit.Location = new System.Drawing.Point(260, 36);
			this.textEdit.Multiline = true;
			this.textEdit.Name = "textEdit";
			this.textEdit.Size = new System.Drawing.Size(192, 76);
			this.textEdit.TabIndex = 15;
			this.textEdit.Text = "";
			this.textEdit.Leave += new System.EventHandler(this.textEdit_Leave);
			// 
			// removeAnnotationBtn
			// 
			this.removeAnnotationBtn.Location = new System.Drawing.Point(100, 224);
			this.removeAnnotationBtn.Name = "removeAnnotationBtn";
			this.removeAnnotationBtn.TabIndex = 28;
			this.removeAnnotationBtn.Text = "&Remove";
			this.removeAnnotationBtn.Click += new System.EventHandler(this.removeAnnotationBtn_Click);
			// 
			// addAnnotationBtn
			// 
			this.addAnnotationBtn.Location = new System.Drawing.Point(12, 224);
			this.addAnnotationBtn.Name = "addAnnotationBtn";
			this.addAnnotationBtn.TabIndex = 27;
			this.addAnnotationBtn.Text = "&Add";
			this.addAnnotationBtn.Click += new System.EventHandler(this.addAnnotationBtn_Click);
			// 
			// annotationListBox
			// 
			this.annotationListBox.Location = new System.Drawing.Point(12, 32);
			this.annotationListBox.Name = "annotationListBox";
			this.annotationListBox.Size = new System.Drawing.Size(160, 186);
			this.annotationListBox.TabIndex = 26;
			this.annotationListBox.Enter += new System.EventHandler(this.annotationListBox_Enter);
			this.annotationListBox.SelectedIndexChanged += new System.EventHandler(this.annotationListBox_SelectedIndexChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(16, 12);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(152, 16);
			this.label6.TabIndex = 29;
			this.label6.Text = "Annotation List:";
			// 
			// AnnotationPage
			// 
			this.Controls.Add(this.label6);
			this.Controls.Add(this.removeAnnotationBtn);
			this.Controls.Add(this.addAnnotationBtn);
			this.Controls.Add(this.annotationListBox);
			this.Controls.Add(this.fontButton);
			this.Controls.Add(this.backgroundButton);
			this.Controls.Add(this.heightEdit);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.widthEdit);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.yLocationEdit);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.xLocationEdit);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.textEdit);
			this.Name = "AnnotationPage";
			this.Size = new System.Drawing.Size(500, 430);
			((System.ComponentModel.ISupportInitialize)(this.heightEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.widthEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.yLocationEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.xLocationEdit)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Text is committed only when the box loses focus, not on each keystroke.
		/// </summary>
		private void textEdit_Leave(object sender, System.EventArgs e)
		{
			if( selectedAnnotation != null )
			{
				selectedAnnotation.Text = textEdit.Text;
				// Update the items in the listbox
				ignoreControlNotifications = true;
				// Removing and reinserting the same object makes the list box read its display
				// text again; the raised flag stops the RemoveAt and SelectedIndex changes from
				// reloading the editors.
				int selIndex = annotationListBox.SelectedIndex;
				annotationListBox.Items.RemoveAt( selIndex );
				annotationListBox.Items.Insert( selIndex, selectedAnnotation );
				annotationListBox.SelectedIndex = selIndex;
				selectedAnnotation = (Annotation)annotationListBox.Items[ annotationListBox.SelectedIndex ];
				ignoreControlNotifications = false;
			}
		}

		/// <summary>
		/// Each location handler rebuilds the Point from both editors, so the untouched coordinate
		/// is kept, e.g. x 30 with y -5 gives Point(30, -5).
		/// </summary>
		private void xLocationEdit_Leave(object sender, System.EventArgs e)
		{
			if( selectedAnnotation != null )
			{
				selectedAnnotation.Location = new Point( (int)xLocationEdit.Value, (int)yLocationEdit.Value );
			}
		}

		private void yLocationEdit_Leave(object sender, System.EventArgs e)
		{
			if( selectedAnnotation != null )
			{
				selectedAnnotation.Location = new Point( (int)xLocationEdit.Value, (int)yLocationEdit.Value );
			}
		}

		/// <summary>
		/// As with location, width and height are always written together as one Size.
		/// </summary>
		private void widthEdit_Leave(object sender, System.EventArgs e)
		{
			if( selectedAnnotation != null )
			{
				selectedAnnotation.Size = new Size( (int)widthEdit.Value, (int)heightEdit.Value );
			}		
		}

		private void heightEdit_Leave(object sender, System.EventArgs e)
		{
			if( selectedAnnotation != null )
			{
				selectedAnnotation.Size = new Size( (int)widthEdit.Value, (int)heightEdit.Value );
			}		
		}

		/// <summary>
		/// Also fires when SetAnnotationInfo assigns Value, which is why the flag is checked here.
		/// </summary>
		private void xLocationEdit_ValueChanged(object sender, System.EventArgs e)
		{
			if( !ignoreControlNotifications && selectedAnnotation != null )
			{
				selectedAnnotation.Location = new Point( (int)xLocationEdit.Value, (int)yLocationEdit.Value );
			}
		}

		private void yLocationEdit_ValueChanged(object sender, System.EventArgs e)
		{
			if( !ignoreControlNotifications && selectedAnnotation != null )
			{
				selectedAnnotation.Location = new Point( (int)xLocationEdit.Value, (int)yLocationEdit.Value );
			}
		}

		private void widthEdit_ValueChanged(object sender, System.EventArgs e)
		{
			if( !ignoreControlNotifications && selectedAnnotation != null )
			{
				selectedAnnotation.Size = new Size( (int)widthEdit.Value, (int)heightEdit.Value );
			}		
		}

		private void heightEdit_ValueChanged(object sender, System.EventArgs e)
		{
			if( !ignoreControlNotifications && selectedAnnotation != null )
			{
				selectedAnnotation.Size = new Size( (int)widthEdit.Value, (int)heightEdit.Value );
			}		
		}

		/// <summary>
		/// The dialog gets the annotation's own Background object, and its result is not examined.
		/// </summary>
		private void backgroundButton_Click(object sender, System.EventArgs e)
		{
			if( selectedAnnotation != null )
			{
				BackgroundDlg dlg = new BackgroundDlg( selectedAnnotation.Background );
				dlg.ShowDialog( this );
			}
		}

		private void fontButton_Click(object sender, System.EventArgs e)
		{
			if( selectedAnnotation != null )
			{
				TextFormatDlg dlg = new TextFormatDlg( selectedAnnotation.TextFormat ) ;
				dlg.ShowDialog( this );
			}
		}

		private void annotationListBox_Enter(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Only user-driven selection changes reload the editors; changes the page makes under the
		/// flag are skipped.
		/// </summary>
		private void annotationListBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if( !ignoreControlNotifications )
			{
				SetAnnotationInfo();
			}
		}

		private void addAnnotationBtn_Click(object sender, System.EventArgs e)
		{
			// Add returns the new item's position, which is then used to fetch it back from the
			// chart.
			int nIndex = chart.AnnotationList.Add( new Annotation() );
			Annotation a = chart.GetAnnotation( nIndex );
			a.Text = "Text";
			a.FireChangedEvent();
			int nListBoxIndex = annotationListBox.Items.Add( a );
			// This raises SelectedIndexChanged, which already loads the editors; the explicit call
			// below repeats that load.
			annotationListBox.SelectedIndex = nListBoxIndex;
			EnableControls();
			SetAnnotationInfo();
		}

		private void removeAnnotationBtn_Click(object sender, System.EventArgs e)
		{
			if( annotationListBox.SelectedIndex >= 0 )
			{
				int nIndex = annotationListBox.SelectedIndex;
				// The annotation is fetched before removal so that its change event can still be
				// fired afterwards.
				Annotation a = chart.GetAnnotation( nIndex );
				annotationListBox.Items.RemoveAt( nIndex );
				chart.AnnotationList.RemoveAt( nIndex );
				a.FireChangedEvent();

				// Moves the selection to the neighbour: with 3 items, removing index 2 leaves 2
				// and selects index 1. Removing the only item gives -1, so nothing is selected and
				// SetAnnotationInfo clears the editors.
				if( nIndex >= annotationListBox.Items.Count )
					nIndex--;
				if( nIndex > -1 )
					annotationListBox.SelectedIndex = nIndex;
				EnableControls();
				SetAnnotationInfo();
			}
		}


		/// <summary>
		/// The interface IPropertyPage requires one function
		/// UpdatePage() which is intended
		/// to retrieve the current propertie values from the objects
		/// managed by the property page and then update the control
		/// state of the values of the property page.  It is called by
		/// the property sheet when it first opens the tab (switches to
		/// the tab) or whenever the tab is switched to after switching
		/// to another tab.  It returns nothing at this time.
		/// </summary>
		public void UpdatePage()
		{
		}

	}
}
