using System;
using System.Globalization;
using System.Web;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.Design;

using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Charting
{												
	/// <summary>
	/// PropertyGridForm is the basic form used by the custom editor to edit and
	/// customize the IxsaVexWebChart control at design time.
	/// </summary>
	#region UIForm
	public class PropertyGridForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Simple code that creates a property browser screen using the component model. New classes can be 
		/// easily created that inherit from this class to provide a custom browser for a more complex editing
		/// scenario by providing new constructors to the new class that set the specific objects to the browser
		/// </summary>
		#region FormCode

		internal System.Windows.Forms.PropertyGrid propertyGrid1;
		private System.Windows.Forms.Button OKButton;
		private System.Windows.Forms.Button ApplyBtn;
		
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// This is set by EditValue before the dialog is shown.
		/// </summary>
		internal ITypeDescriptorContext context = null;

		public PropertyGridForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.propertyGrid1 = new System.Windows.Forms.PropertyGrid();
			this.OKButton = new System.Windows.Forms.Button();
			this.ApplyBtn = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// propertyGrid1
			// 
			this.propertyGrid1.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.propertyGrid1.CommandsVisibleIfAvailable = true;
			this.propertyGrid1.LargeButtons = false;
			this.propertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar;
			this.propertyGrid1.Location = new System.Drawing.Point(0, 2);
			this.propertyGrid1.Name = "propertyGrid1";
			this.propertyGrid1.Size = new System.Drawing.Size(520, 467);
			this.propertyGrid1.TabIndex = 0;
			this.propertyGrid1.Text = "propertyGrid1";
			this.propertyGrid1.ViewBackColor = System.Drawing.SystemColors.Window;
			this.propertyGrid1.ViewForeColor = System.Drawing.SystemColors.WindowText;
			// 
			// OKButton
			// 
			this.OKButton.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.OKButton.Location = new System.Drawing.Point(346, 479);
			this.OKButton.Name = "OKButton";
			this.OKButton.TabIndex = 1;
			this.OKButton.Text = "Close";
			this.OKButton.Click += new System.EventHandler(this.OKButton_Click);
			// 
			// ApplyBtn
			// 
			this.ApplyBtn.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.ApplyBtn.Location = new System.Drawing.Point(440, 479);
			this.ApplyBtn.Name = "ApplyBtn";
			this.ApplyBtn.TabIndex = 2;
			this.ApplyBtn.Text = "Apply";
			this.ApplyBtn.Click += new System.EventHandler(this.ApplyBtn_Click);
			// 
			// PropertyGridForm
			// 
			this.AcceptButton = this.OKButton;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(520, 509);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.ApplyBtn,
																		  this.OKButton,
																		  this.propertyGrid1});
			this.Name = "PropertyGridForm";
			this.Text = "Properties for {0} (class: {1})";
			this.ResumeLayout(false);

		}

		/// <summary>
		/// OK button to close 
		/// </summary>
		private void OKButton_Click(object sender, System.EventArgs e)
		{
			// Setting DialogResult closes the modal dialog and makes ShowDialog in EditValue
			// return OK.
			DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Method called to apply the properties from this instance to the designer
		/// for immediate updates while the property grid editor is active
		/// </summary>
		private void ApplyBtn_Click(object sender, System.EventArgs e)
		{
			// Apply sends a changing/changed pair through the context saved by EditValue, so the
			// designer picks up grid edits while the dialog stays open. Only EditValue sets
			// context.
			this.context.OnComponentChanging();
			this.context.OnComponentChanged();
		}

		#endregion FormCode
	}
	#endregion UIForm


	#region UITypeEditors
	/// <summary>
	/// This class is an implementation of a very cool editor. This method and 'UITypeEditor' class provide designer
	/// property support for creating new editors that are attached to properties in the designer. This interface
	/// is typically used to present UI to the developer for a complex property to make it much more intuitive to
	/// use.
	/// </summary>
	#region PropertyGridUITypeEditor
	public class PropertyGridUITypeEditor : System.Drawing.Design.UITypeEditor
	{
		/// <summary>
		/// We really only need this instance to protect the alias from getting killed
		/// </summary>
		private IWindowsFormsEditorService fEdSvc = null;

		/// <summary>
		/// Standard code method to get the edit style of this editor. This stuff
		/// will vary depending what sort of editor you are implementing.
		/// </summary>
		#region GetEditStyle
		public override UITypeEditorEditStyle GetEditStyle( ITypeDescriptorContext pContext )
		{
			// Modal style, which shows the ellipsis button, applies only when there is an instance
			// to edit. Otherwise the base style applies, which for UITypeEditor is None.
			if (null != pContext && null != pContext.Instance )
				return UITypeEditorEditStyle.Modal;

			return base.GetEditStyle(pContext);
		}
		#endregion GetEditStyle

		#region EditValue
		/// <summary>
		/// Returns pValue unchanged when the context, instance or provider is null, or when the
		/// provider has no editor service.
		/// </summary>
		public override object EditValue(ITypeDescriptorContext pContext, IServiceProvider pProvider, object pValue)
		{
			// verify the passed in variables are valid
			if (null != pContext && null != pContext.Instance && null != pProvider)
			{
				// The finally clears fEdSvc even if building or showing the dialog throws.
				try
				{
					// get the editorservice so we can edit the form and change the selected component through the property grid
					fEdSvc = (IWindowsFormsEditorService)pProvider.GetService(typeof(IWindowsFormsEditorService));

					// if the editorservice is not null, we have editor access
					if (null != fEdSvc)
					{
						// use the custom dialog we have created for complex property editors
						PropertyGridForm wdlg = new PropertyGridForm();

						// create a new caption for the dialog
						wdlg.Text = string.Format(wdlg.Text, pContext.PropertyDescriptor.Name, pValue.GetType().Name);
						// now set the default selected object to be the complex object -- IT ALL WORKS 
						//TOGETHER FROM HERE -- THE INTROSPECTION DOES THE REST ON THAT CLASS AND SCROLLING THROUGH ITS PROPERTIES
						wdlg.propertyGrid1.SelectedObject = pValue;
						// This must be set before ShowDialog, because ApplyBtn_Click uses it while
						// the dialog is open.
						wdlg.context = pContext;
						// tell the component we are editing it, and we are about to change values
						pContext.OnComponentChanging();

						// The grid edits pValue in place, so the changed notice is sent however
						// the dialog is closed, by the Close button or the window's close box.
						wdlg.ShowDialog();
						// reset our variable
						pValue = wdlg.propertyGrid1.SelectedObject;

						pContext.OnComponentChanged();
					}
				}
				finally
				{
					// release our service
					fEdSvc = null;
				}
			}
			// After the dialog this is the grid's selected object; otherwise it is the value passed in.
			return pValue;

		}
		#endregion EditValue
	}
	#endregion PropertyGridUITypeEditor


	/// <summary>
	/// This class is the base of properties we really don't want to be shown as the default
	/// childs. For lists of data we will show this default text and let the designer go to work editing
	/// it in the property browser with a custom editor.
	/// </summary>
	#region PropertyGridTypeConverter
	public class PropertyGridTypeConverter : TypeConverter
	{
		/// <summary>
		/// We override this method to display a custom solid text inside the preview actions
		/// in the design time property window. The reasoning is that the actions are used to
		/// edit the control, not display the properties. The all text view seems to be an objects
		/// constant interface with itself. In this instance we prefer it to look like the other actions
		/// which are normally configuration actions.
		/// </summary>
		#region type conversion	
		public override object ConvertTo(ITypeDescriptorContext pContext, CultureInfo pCulture, object pValue, Type pDestinationType)
		{
			// if they are only wanting a string return something relevant
			if (pDestinationType == typeof(string))
				return "Click here to edit";

			// otherwise the object is asking for UI editing which should be handled by the type editor above
			return base.ConvertTo(pContext, pCulture, pValue, pDestinationType);
		}
		#endregion Type Conversion		
	}
	#endregion PropertyGridTypeConverter
	#endregion UITypeEditors


	#region Designer
	/// <summary>
	/// This class is designed to support customizing the design time
	/// view and interface of a web custom control.
	/// </summary>
	#region ControlDesigner
	public class WebChartControlDesigner : System.Web.UI.Design.ControlDesigner 
	{
		public WebChartControlDesigner() {}

		#region public methods
		public override void Initialize( IComponent component ) 
		{
			base.Initialize(component);

			// jam a reference into the object so we can get to the chart from the designtime representation
			IxsaVexWebChart webChart = (IxsaVexWebChart)component;
			// Setting InDesignTime also turns on the chart's AutoInvalidate. It makes rendering
			// use the fixed design-time file and skip the image map.
			webChart.InDesignTime = true;

			// jam a reference to us into the control so Dirty messages can be sent to the control from within it
			webChart.controlDesigner = this;
		}
		#endregion public methods

		/// <summary>
		/// PostFilter properties allows you to remove inherited properties as are displayed in the PropertyWindow for 
		/// the object and irrelevant to the based control
		/// </summary>
		protected override void PostFilterProperties( System.Collections.IDictionary properties ) 
		{
			// These are also marked Browsable(false) in IxsaVexWebChart; removing them here drops
			// them from the designer's property list as well.
			properties.Remove("BackColor");
			properties.Remove("BorderColor");
			properties.Remove("BorderStyle");
			properties.Remove("BorderWidth");
			properties.Remove("Font");
			properties.Remove("CssClass");
			properties.Remove("ForeColor");

			base.PostFilterProperties( properties );
		}
	}	
	#endregion ControlDesigner
	#endregion Designer
}
