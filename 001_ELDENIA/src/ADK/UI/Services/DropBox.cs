/*
 * A user control filled by a single drop-enabled label, which forwards every drag and click event
 * from the label as the control's own event. Because the label covers the whole control, users
 * always interact with the label, so without this forwarding no subscriber to the DropBox would
 * ever see these events.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Services
{
    /// <summary>
    /// Label-based drop zone that forwards its drag and click events to the control.
    /// </summary>
    public class DropBox : System.Windows.Forms.UserControl
    {
        #region Fields

        /// <summary>
        /// Docked to fill the control with AllowDrop set, so every drop or click on the DropBox
        /// lands on this label.
        /// </summary>
        private System.Windows.Forms.Label label1;
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        #endregion

        #region Constructors, Destructors

        public DropBox()
        {
            InitializeComponent();
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Child components are released only on an explicit Dispose, not from the finalizer
            // path.
            if( disposing )
            {
                if(components != null)
                    components.Dispose();
            }
            base.Dispose( disposing );
        }

        #endregion

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AllowDrop = true;
            this.label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label1.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(128, 56);
            this.label1.TabIndex = 0;
            this.label1.Text = "Drop Zone";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.label1.Click += new System.EventHandler(this.label1_Click);
            this.label1.DragEnter += new System.Windows.Forms.DragEventHandler(this.label1_DragEnter);
            this.label1.DragLeave += new System.EventHandler(this.label1_DragLeave);
            this.label1.DragDrop += new System.Windows.Forms.DragEventHandler(this.label1_DragDrop);
            this.label1.DragOver += new System.Windows.Forms.DragEventHandler(this.label1_DragOver);
            // 
            // DropBox
            // 
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                          this.label1});
            this.Name = "DropBox";
            this.Size = new System.Drawing.Size(128, 56);
            this.ResumeLayout(false);

        }
        #endregion

        #region Event Handling
		
        /// <summary>
        /// The same DragEventArgs instance is passed on, so a DropBox subscriber that sets e.Effect
        /// sets it for the label's drag operation.
        /// </summary>
        private void label1_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
        {
            OnDragOver(e);
        }

        private void label1_DragLeave(object sender, System.EventArgs e)
        {
            OnDragLeave(e);
        }

        private void label1_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            OnDragDrop(e);
        }

        private void label1_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            OnDragEnter(e);
        }
        private void label1_Click(object sender, System.EventArgs e)
        {
            OnClick(e);
        }
        #endregion
    }
}
