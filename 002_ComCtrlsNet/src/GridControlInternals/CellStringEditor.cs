namespace ComCtrlsNet.GridControlInternals
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;

	public class CellStringEditor : TextBox, ICellEditor
	{
		protected string _id;

		static CellStringEditor()
		{
		}

		#region Constructors
		
		/// <summary>
		/// Construtor inicializing all fields return the initial texts.
		/// </summary>
		public CellStringEditor()
		{
			_id = System.Guid.NewGuid().ToString();

			AutoSize = false;

			AcceptsReturn=false;
			AcceptsTab=false;
			Multiline=false;

			BorderStyle=System.Windows.Forms.BorderStyle.FixedSingle;
		}

		/// <summary>
		/// Construtor taking the initial text from a cell.
		/// </summary>
		/// <param name="template">The cell whose value is edited</param>
		public CellStringEditor(CellBase template) : this()
		{
			this.Value = template.Value;
		}
		
		#endregion
		
		#region ICellEditor Members

		public virtual string EditorID
		{
			get
			{
				return _id;
			}
		}
		/// <summary>
		/// Initialize the cell
		/// </summary>
		/// <param name="e">contains Value, InitValue, InitKeyChar for initialization</param>
		public void Initialize(CellEditInitArgs e) 
		{
			// A typed key replaces the content with that character and puts the caret after it.
			// Otherwise the current value is shown with all text selected, ready to overwrite.
			if (e.InitKeyChar!=0) 
			{
				this.Text = e.InitKeyChar.ToString();
				this.Select(this.Text.Length,0);
			}
			else
			{
				this.Text = (string)e.InitValue;
				this.SelectAll();
			}
		}

		#region Position

		private Position _cellPosition = Position.Empty;

		public Position CellPosition
		{
			get
			{
				return _cellPosition;
			}
			set
			{
				_cellPosition = value;
			}
		}
		#endregion
		#region Value

		/// <summary>
		/// Get and Set the text in the cell
		/// </summary>
		public object Value
		{
			get 
			{ 
				return this.Text;
			}
			set
			{
				// A null value is shown as empty text.
				if (value is string)
				{
					this.Text = (string)value;
				}
				else
				{
					this.Text = value == null ? string.Empty : value.ToString();
				}
			}
		}
		#endregion
		/// <summary>
		/// Stops a cell´s edit and return the edited Value and the Key causing the ending
		/// </summary>
		/// <param name="e"></param>
		public void StopEditing(KeyEventArgs e) 
		{
			// notify the owner
			GridPanel gridPanel = Parent as GridPanel;
			if (gridPanel!=null) 
			{
				gridPanel.GridControl.StopEdit(this, e);
			}
		}

		/// <summary>
		/// Handel the keys Return, Tab, Escape, Up and Down
		/// </summary>
		/// <param name="e">key event data</param>
		protected override void OnKeyDown(KeyEventArgs e) 
		{
			// Each of these keys ends the edit, and the grid receives the key so it can commit,
			// cancel or move to another cell.
			base.OnKeyDown(e);
			switch (e.KeyCode) 
			{
				case Keys.Return:
					StopEditing(e);
					e.Handled = true;
					break;
				case Keys.Escape:
					StopEditing(e);
					e.Handled = true;
					break;
				case Keys.Tab:
					StopEditing(e);
					e.Handled = true;
					break;
				case Keys.Up:
					StopEditing(e);
					e.Handled = true;
					break;
				case Keys.Down:
					StopEditing(e);
					e.Handled = true;
					break;
			}
		}

		/// <summary>
		/// Avoid beep on Return, Tab and Escape key
		/// </summary>
		/// <param name="e">key event data</param>
		protected override void OnKeyPress(KeyPressEventArgs e) 
		{
			// Marking these characters handled stops the default beep of a single-line TextBox.
			base.OnKeyPress(e);
			switch (e.KeyChar) 
			{
				case (char)(int)Keys.Return:
					e.Handled = true;
					break;
				case (char)(int)Keys.Tab:
					e.Handled = true;
					break;
				case (char)(int)Keys.Escape:
					e.Handled = true;
					break;
			}
		}

		/// <summary>
		/// Treat Return, Tab and the arrow keys as input keys.
		/// </summary>
		/// <param name="keyData"></param>
		/// <returns></returns>
		protected override bool IsInputKey(Keys keyData)
		{
			switch(keyData)
			{
				case Keys.Return:
				case Keys.Left:
				case Keys.Up:
				case Keys.Right:
				case Keys.Down:
				case Keys.Left|Keys.Shift:
				case Keys.Up|Keys.Shift:
				case Keys.Right|Keys.Shift:
				case Keys.Down|Keys.Shift:
					return true;
				default:
					switch (keyData)
					{
					case Keys.Tab:
					case Keys.Tab|Keys.Shift:
						return true;
					}
					break;
			}
			return base.IsInputKey (keyData);
		}
		#endregion

		#region TextChanged

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged (e);
		}
		#endregion

		#region Controling Editor Visibility

		public virtual void ShowEditor()
		{
			this.Show();
		}

		public virtual void HideEditor()
		{
			this.Hide();
		}

		public virtual bool FocusEditor()
		{
			return this.Focus();
		}
		#endregion

		#region Controling Editor Position

		public Point LocationEditor
		{
			get
			{
				return this.Location;
			}
			set
			{
				this.Location = value;
			}
		}

		/// <summary>
		/// Editors´s document size
		/// </summary>
		public Size SizeEditor
		{
			get
			{
				return this.Size;
			}
			set
			{
				this.Size = value;
			}
		}
		#endregion
		
	}
}
