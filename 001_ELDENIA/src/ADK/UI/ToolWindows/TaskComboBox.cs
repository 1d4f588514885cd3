using System.ComponentModel;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Logging;
namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Drop-down list for picking Low, Normal or High priority.
	/// </summary>
	public class TaskComboBox : ComboBox
	{
		internal TaskListControl parent ;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public TaskComboBox(TaskListControl owner) : base()
		{
			this.parent = owner ;
		
			// This call is required by the Windows.Forms Designer.
			this.InitializeComponent();

			// Starts on "Normal"; index 1 must match the item order set in InitializeComponent.
			this.SelectedIndex = 1 ;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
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

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Location = new System.Drawing.Point(24, 88);
			this.Name = "TaskcomboBox";
			this.DropDownStyle = ComboBoxStyle.DropDownList ;
			this.DropDownWidth = 70 ;
			this.Items.AddRange( 
				new object[] 
				{
				 "Low",
				 "Normal",
				 "High" } );
			this.Size = new System.Drawing.Size(70, 21);
		}
		#endregion

		public TaskListItemPriority Priority
		{
			get 
			{
				// Indexes follow the item order Low, Normal, High; no selection (-1) reads as
				// Normal.
				switch(this.SelectedIndex)
				{
					case 0:
						return TaskListItemPriority.Low ;
					case 1:
						return TaskListItemPriority.Normal ;
					case 2:
						return TaskListItemPriority.High ;
					default:
						return TaskListItemPriority.Normal ;
				}
			}
			set 
			{
				// Any other priority value leaves the current selection unchanged.
				if( value == TaskListItemPriority.Low )
					this.SelectedIndex = 0 ;
				else if( value == TaskListItemPriority.Normal )
					this.SelectedIndex = 1 ;
				else if( value == TaskListItemPriority.High )
					this.SelectedIndex = 2 ;
			}
		}
	}
}
