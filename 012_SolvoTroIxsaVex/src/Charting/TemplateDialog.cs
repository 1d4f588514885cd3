/*
 * Modal form that lets the user pick a template file to read into the chart, or a file name to
 * write the chart's template to, and then applies that choice when OK is pressed. Each browse
 * handler fills one path and clears the other, so at most one of loadedTemplate and savedTemplate
 * is non-empty. In the shown code, the chart is read or written only in OKBtn_Click.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Template dialog box.
	/// </summary>
	public class TemplateDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button LoadTemplateBtn;
		private System.Windows.Forms.Button SaveTemplateBtn;
		private System.Windows.Forms.Button OKBtn;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.TextBox LoadTemplateTextbox;
		private System.Windows.Forms.TextBox SaveTemplateTextbox;

		/// <summary>
		/// The chart passed to the constructor; OKBtn_Click reads into it or writes from it.
		/// </summary>
		Chart theChart = null;
		/// <summary>
		/// An empty string means no file has been chosen. OKBtn_Click tests Length, so these fields
		/// must stay non-null.
		/// </summary>
		String loadedTemplate="";
		String savedTemplate="";

		/// <remarks>
		/// Constructor.
		/// </remarks>
		public TemplateDialog(Chart c)
		{
			theChart = c;
			InitializeComponent();
		}

		/// <remarks>
		/// Performs cleanup.
		/// </remarks>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.LoadTemplateBtn = new System.Windows.Forms.Button();
			this.SaveTemplateBtn = new System.Windows.Forms.Button();
			this.OKBtn = new System.Windows.Forms.Button();
			this.LoadTemplateTextbox = new System.Windows.Forms.TextBox();
			this.SaveTemplateTextbox = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// LoadTemplateBtn
			// 
			this.LoadTemplateBtn.Location = new System.Drawing.Point(24, 80);
			this.LoadTemplateBtn.Name = "LoadTemplateBtn";
			this.LoadTemplateBtn.Size = new System.Drawing.Size(112, 23);
			this.LoadTemplateBtn.TabIndex = 0;
			this.LoadTemplateBtn.Text = "Load Template...";
			this.LoadTemplateBtn.Click += new System.EventHandler(this.LoadTemplateBtn_Click);
			// 
			// SaveTemplateBtn
			// 
			this.SaveTemplateBtn.Location = new System.Drawing.Point(24, 16);
			this.SaveTemplateBtn.Name = "SaveTemplateBtn";
			this.SaveTemplateBtn.Size = new System.Drawing.Size(112, 23);
			this.SaveTemplateBtn.TabIndex = 1;
			this.SaveTemplateBtn.Text = "Save Template...";
			this.SaveTemplateBtn.Click += new System.EventHandler(this.SaveTemplateBtn_Click);
			// 
			// OKBtn
			// 
			this.OKBtn.Location = new System.Drawing.Point(168, 144);
			this.OKBtn.Name = "OKBtn";
			this.OKBtn.TabIndex = 2;
			this.OKBtn.Text = "OK";
			this.OKBtn.Click += new System.EventHandler(this.OKBtn_Click);
			// 
			// LoadTemplateTextbox
			// 
			this.LoadTemplateTextbox.Enabled = false;
			this.LoadTemplateTextbox.Location = new System.Drawing.Point(144, 80);
			this.LoadTemplateTextbox.Name = "LoadTemplateTextbox";
			this.LoadTemplateTextbox.ReadOnly = true;
			this.LoadTemplateTextbox.Size = new System.Drawing.Size(240, 20);
			this.LoadTemplateTextbox.TabIndex = 3;
			this.LoadTemplateTextbox.Text = "";
			// 
			// SaveTemplateTextbox
			// 
			this.SaveTemplateTextbox.Enabled = false;
			this.SaveTemplateTextbox.Location = new System.Drawing.Point(144, 16);
			this.SaveTemplateTextbox.Name = "SaveTemplateTextbox";
			this.SaveTemplateTextbox.ReadOnly = true;
			this.SaveTemplateTextbox.Size = new System.Drawing.Size(240, 20);
			this.SaveTemplateTextbox.TabIndex = 4;
			this.SaveTemplateTextbox.Text = "";
			// 
			// TemplateDialog
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(408, 182);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.SaveTemplateTextbox,
																		  this.LoadTemplateTextbox,
																		  this.OKBtn,
																		  this.SaveTemplateBtn,
																		  this.LoadTemplateBtn});
			this.Name = "TemplateDialog";
			this.Text = "Template Dialog";
			this.ResumeLayout(false);
		}

		private void LoadTemplateBtn_Click(object sender, System.EventArgs e)
		{
			try
			{
				OpenFileDialog template = new OpenFileDialog();
				template.Filter = "All files (*.*)|*.*";
				template.FilterIndex = 1 ;
				template.CheckFileExists=true;
				template.CheckPathExists=true;
				if (template.ShowDialog() == DialogResult.OK)
				{            
					loadedTemplate = template.FileName;
					LoadTemplateTextbox.Text=loadedTemplate;
					// Clearing the save choice leaves loading as the only pending action.
					savedTemplate="";
					SaveTemplateTextbox.Text=savedTemplate;
				}
			}
			catch(Exception)
			{}
		}

		private void SaveTemplateBtn_Click(object sender, System.EventArgs e)
		{
			try
			{
				SaveFileDialog template = new SaveFileDialog();
				template.Filter = "All files (*.*)|*.*";
				template.FilterIndex = 1 ;
				template.RestoreDirectory=true;
				if (template.ShowDialog() == DialogResult.OK)
				{
					savedTemplate = template.FileName;
					SaveTemplateTextbox.Text=savedTemplate;
					loadedTemplate="";
					LoadTemplateTextbox.Text=loadedTemplate;
				}
			}
			catch(Exception)
			{}
		}

		private void OKBtn_Click(object sender, System.EventArgs e)
		{
			// Load is checked first; if both paths are empty, OK only closes the dialog.
			if (loadedTemplate.Length!=0)
			{
				theChart.ReadTemplate(loadedTemplate, new TemplateFlags());
			}
			else if (savedTemplate.Length!=0)
			{
				theChart.WriteTemplate(savedTemplate, new TemplateFlags());
			}
			this.Close();
		}
	}
}
