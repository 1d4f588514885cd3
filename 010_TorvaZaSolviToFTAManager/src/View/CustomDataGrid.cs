/*
 * Extends DataGridView with a fixed look, with row states stored as a row's fore color, and with
 * multi-select checkbox behaviour. The constructor sets the appearance, and the hidden read-only
 * shadows at the end keep the designer from serializing or changing those values. The first column
 * whose cell type is DataGridViewCheckBoxCell becomes the checkbox column. Mouse-down or Space in
 * that column saves the current selection, and the next content click copies the clicked cell's
 * value to the saved cells. The column header is drawn as a checkbox image for all, none or mixed
 * editable cells, and clicking it flips them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using TorvaZa.SolviTo.ExceptionManagement;
using System.Drawing;
using System.Reflection;
using System.IO;

namespace TorvaZa.SolviTo.FTAManager.View
{
	public class CustomDataGrid : DataGridView
	{
		private bool checkboxMultiSelectEnable = true;
		private DataGridViewColumn checkboxColumn = null;
		private List<DataGridViewCell> formerlySelectedCells = new List<DataGridViewCell>();
		/// <summary>
		/// GetRowState compares against this colour, so a row counts as deemphasized only when its
		/// own DefaultCellStyle fore color is exactly Gray. Grid-level styles are not consulted.
		/// </summary>
		private static Color DeemphasizedRowForeColor = Color.Gray;
		private static Color NormalRowForeColor = Color.Black;

		/// <summary>
		/// Both states are stored only as the row's DefaultCellStyle.ForeColor, so setting that
		/// colour directly also changes what GetRowState reports.
		/// </summary>
		public enum RowState
		{
			Normal,
			Deemphasized
		}

		/// <summary>
		/// Mix means at least one editable cell in the checkbox column is checked and at least one
		/// is not.
		/// </summary>
		private enum CheckboxHeaderState
		{
			Unchecked,
			Checked,
			Mix
		}

		public CustomDataGrid()
		{
			// create a row style for everything to use
			DataGridViewCellStyle style = new DataGridViewCellStyle();
			style.BackColor = Color.LightYellow;

			// set some future cells to be normal and possible to change
			base.AllowUserToResizeRows = false;
			// Setting Black on the grid default gives rows a fore color that SetRowState can later
			// switch to Gray per row.
			this.DefaultCellStyle.ForeColor = CustomDataGrid.NormalRowForeColor;

			// set up alternating color style
			base.AlternatingRowsDefaultCellStyle = style;

			// background
			base.BackgroundColor = Color.WhiteSmoke;
			base.BorderStyle = BorderStyle.None;

			// set up grid look
			base.CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical;
			base.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
			base.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			base.GridColor = Color.LightGray;
			this.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect;
			// EditOnEnter starts editing as soon as a cell becomes current, so a checkbox cell
			// needs no extra click to enter edit mode.
			base.EditMode = DataGridViewEditMode.EditOnEnter;

			// other changes
			base.AllowUserToAddRows = false;
			base.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
		}

		/// <summary>
		/// Any state other than Deemphasized falls to the default branch and gets the normal
		/// colour.
		/// </summary>
		public static void SetRowState(DataGridViewRow row, RowState state)
		{
			RowState actualstate = state;

			switch (actualstate)
			{
				case RowState.Deemphasized:
					row.DefaultCellStyle.ForeColor = CustomDataGrid.DeemphasizedRowForeColor;
					break;
				default:
					row.DefaultCellStyle.ForeColor = CustomDataGrid.NormalRowForeColor;
					break;
			}
		}

		public static RowState GetRowState(DataGridViewRow row)
		{
			if (CustomDataGrid.DeemphasizedRowForeColor == row.DefaultCellStyle.ForeColor)
			{
				return RowState.Deemphasized;
			}
			return RowState.Normal;
		}

		#region Multiselect checkbox support

		/// <summary>
		/// OnColumnAdded reads this flag at the moment each column is added, so changing it later
		/// leaves an already captured checkbox column in place.
		/// </summary>
		[Category("Behavior"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		DefaultValue(true), Browsable(true),
		Description("Gets or sets the multi-select checkbox support. Enabled by default. Changing this property after columns have been added to the DataGridView will have no effect.")]
		public bool CheckboxMultiSelectEnable
		{
			get
			{
				return this.checkboxMultiSelectEnable;
			}
			set
			{
				this.checkboxMultiSelectEnable = value;
			}
		}

		/// <summary>
		/// Adopts the added column only when multi-select is on and no checkbox column is known
		/// yet. The cell type must equal DataGridViewCheckBoxCell exactly, so a later second
		/// checkbox column gets no multi-select behaviour.
		/// </summary>
		protected override void OnColumnAdded(DataGridViewColumnEventArgs e)
		{
			if (!this.checkboxMultiSelectEnable)
			{
				return;
			}

			if (this.checkboxColumn != null)
			{
				return;
			}

			if (typeof(DataGridViewCheckBoxCell) == e.Column.CellType)
			{
				this.checkboxColumn = e.Column;
			}

			base.OnColumnAdded(e);
		}

		/// <summary>
		/// Requires checkboxColumn to be non-null, which every caller checks first. The list is
		/// cleared before the selection test. A press on an unselected checkbox cell therefore
		/// leaves it empty, and the following content click copies the value to nothing. Otherwise
		/// it snapshots SelectedCells, which OnCellContentClick later re-selects and writes.
		/// </summary>
		private void RememberSelectedCells(int columnIndex, int rowIndex)
		{
			if (columnIndex != this.checkboxColumn.Index)
			{
				return;
			}

			formerlySelectedCells.Clear();
			if (!this.Rows[rowIndex].Cells[columnIndex].Selected)
			{
				return;
			}

			foreach (DataGridViewCell cell in SelectedCells)
			{
				formerlySelectedCells.Add(cell);
			}
		}

		/// <summary>
		/// Runs before base processing, so the snapshot holds the selection as it was before the
		/// click. A row index below zero is the header row and is skipped.
		/// </summary>
		protected override void OnCellMouseDown(DataGridViewCellMouseEventArgs e)
		{
			try
			{
				if (null != this.checkboxColumn)
				{
					if (e.RowIndex < 0)
					{
						return;
					}

					if (null == this.checkboxColumn)
					{
						return;
					}

					RememberSelectedCells(e.ColumnIndex, e.RowIndex);
				}
			}
			catch (Exception x)
			{
				ExceptionManager.SwallowException(x);
			}
			finally
			{
				base.OnCellMouseDown(e);
			}
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			try
			{
				if (null == this.checkboxColumn)
				{
					return;
				}

				if (e.KeyCode != Keys.Space)
				{
					return;
				}

				Point ptCurrentCell = this.CurrentCellAddress;
				// CurrentCellAddress holds the column in X and the row in Y. Any column other than
				// the checkbox column returns at once inside RememberSelectedCells.
				RememberSelectedCells(ptCurrentCell.X, ptCurrentCell.Y);

				// Space is left unhandled so base.OnKeyDown in finally can toggle the cell.
			}
			catch (Exception x)
			{
				ExceptionManager.SwallowException(x);
			}
			finally
			{
				base.OnKeyDown(e);
			}
		}

		/// <summary>
		/// Base handling runs first. The clicked cell's Value is then taken as the state to copy to
		/// every remembered cell.
		/// </summary>
		protected override void OnCellContentClick(DataGridViewCellEventArgs e)
		{
			try
			{
				base.OnCellContentClick(e);

				if (null == this.checkboxColumn)
				{
					return;
				}

				if (e.RowIndex < 0)
				{
					return;
				}

				if (e.ColumnIndex != this.checkboxColumn.Index)
				{
					return;
				}

				object newCheckState = Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
				foreach (DataGridViewCell cell in this.formerlySelectedCells)
				{
					cell.Selected = true;
					// The type must match exactly, and read-only cells are skipped. Such cells are
					// re-selected but keep their value.
					if ((typeof(DataGridViewCheckBoxCell) == cell.GetType()) && !cell.ReadOnly)
					{
						cell.Value = newCheckState;
					}
				}

				// update the header state
				InvalidateCheckboxHeader();
			}
			catch (Exception x)
			{
				ExceptionManager.SwallowException(x);
			}
		}

		// disable DCC double click on checkbox
		protected override void OnCellContentDoubleClick(DataGridViewCellEventArgs e)
		{
			base.OnCellContentDoubleClick(e);

			// Each call runs the whole copy and header refresh, reading the clicked cell's Value
			// at that moment.
			if ((null != this.checkboxColumn) && (e.ColumnIndex == this.checkboxColumn.Index))
			{
				OnCellContentClick(e);
				OnCellContentClick(e);
			}
		}

		/// <summary>
		/// Counts only cells that are not read-only, and a null value counts as unchecked. It
		/// returns Mix as soon as both counts are positive; for values true, null, that happens at
		/// the second row. A grid with no editable rows reports Unchecked.
		/// </summary>
		private CheckboxHeaderState GetCheckboxHeaderState()
		{
			if (null == this.checkboxColumn)
			{
				return CheckboxHeaderState.Unchecked;
			}

			int checkCount = 0;
			int uncheckCount = 0;
			foreach (DataGridViewRow row in this.Rows)
			{
				DataGridViewCell cell = row.Cells[this.checkboxColumn.Index];
				if (!cell.ReadOnly)
				{
					bool? isChecked = (bool?)cell.Value;
					if ((isChecked != null) && ((bool)isChecked))
					{
						checkCount++;
					}
					else
					{
						uncheckCount++;
					}
					if ((checkCount > 0) && (uncheckCount > 0))
					{
						return CheckboxHeaderState.Mix;
					}
				}
			}

			if (checkCount > 0)
			{
				return CheckboxHeaderState.Checked;
			}
			return CheckboxHeaderState.Unchecked;
		}

		/// <summary>
		/// The target is false only when the header is fully Checked. Unchecked or Mix sets every
		/// editable cell to true; for example, two of three checked becomes three of three. Cells
		/// already at the target are not touched, and CurrentCell is cleared when done.
		/// </summary>
		private void AdvanceCheckboxHeaderState()
		{
			if (null == this.checkboxColumn)
			{
				return;
			}

			bool newCheckState = !(CheckboxHeaderState.Checked == GetCheckboxHeaderState());

			foreach (DataGridViewRow row in this.Rows)
			{
				DataGridViewCell cell = row.Cells[this.checkboxColumn.Index];
				if (!cell.ReadOnly)
				{
					bool isChecked = (null != cell.Value) && ((bool)cell.Value);
					if (isChecked != newCheckState)
					{
						this.CurrentCell = cell;
						cell.Value = newCheckState;
					}
				}
			}
			this.CurrentCell = null;
		}

		protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
		{
			try
			{
				if (null != this.checkboxColumn)
				{
					// A row index below zero confirms the click landed on the header cell itself.
					// The header is then flipped and repainted to show the new state.
					if ((e.RowIndex < 0) && (e.ColumnIndex == this.checkboxColumn.Index))
					{
						AdvanceCheckboxHeaderState();
						InvalidateCheckboxHeader();
					}
				}
			}
			catch (Exception x)
			{
				ExceptionManager.SwallowException(x);
			}
			finally
			{
				base.OnColumnHeaderMouseClick(e);
			}
		}

		/// <summary>
		/// Requires checkboxColumn to be non-null. Every call site checks it first.
		/// </summary>
		private void InvalidateCheckboxHeader()
		{
			DataGridViewHeaderCell header = this.Columns[this.checkboxColumn.Index].HeaderCell;
			InvalidateCell(header);
		}

		/// <summary>
		/// Takes over painting only for the checkbox column's header, and only when its text is
		/// empty; a header with text is drawn normally. Handled is set so the default header look
		/// is not drawn over the image. base.OnCellPainting still runs in finally.
		/// </summary>
		protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
		{
			try
			{
				if (null == this.checkboxColumn)
				{
					return;
				}

				if (e.RowIndex >= 0)
				{
					return;
				}

				if (e.ColumnIndex != this.checkboxColumn.Index)
				{
					return;
				}

				DataGridViewHeaderCell header = this.Columns[this.checkboxColumn.Index].HeaderCell;
				string headerContent = header.Value as string;
				if (!string.IsNullOrEmpty(headerContent))
				{
					return;
				}

				e.PaintBackground(e.CellBounds, true);
				switch (GetCheckboxHeaderState())
				{
					case CheckboxHeaderState.Unchecked:
						DrawHeaderCheckbox("CheckboxUnchecked.png", e);
						break;
					case CheckboxHeaderState.Checked:
						DrawHeaderCheckbox("CheckboxChecked.png", e);
						break;
					case CheckboxHeaderState.Mix:
						DrawHeaderCheckbox("CheckboxMix.png", e);
						break;
				}

				e.Handled = true;
			}
			catch (Exception x)
			{
				ExceptionManager.SwallowException(x);
			}
			finally
			{
				base.OnCellPainting(e);
			}
		}

		/// <summary>
		/// Loads the image from an embedded resource whose name is built from the namespace prefix
		/// and imageName, on every paint. SetResolution makes DrawImage at a point use the bitmap's
		/// pixel size.
		/// </summary>
		private static void DrawHeaderCheckbox(string imageName, DataGridViewCellPaintingEventArgs e)
		{
			Assembly currentExe = Assembly.GetExecutingAssembly();
			using (Stream stream = currentExe.GetManifestResourceStream(
				string.Format("TorvaZa.SolviTo.FTAManager.View.{0}", imageName)))
			using (Bitmap im = new Bitmap(stream))
			{
				im.SetResolution(96, 96);	// 100% dpi

				// center the image
				int centerLeft = e.CellBounds.Left + (e.CellBounds.Width - im.Width) / 2 - 1;
				int centerTop = e.CellBounds.Top + (e.CellBounds.Height - im.Height) / 2 - 1;
				e.Graphics.DrawImage(im, centerLeft, centerTop);
			}
		}

		#endregion// Multiselect checkbox support

		#region Useless things to remove from UI design

		/// <summary>
		/// These getter-only shadows hide the constructor's settings from the designer. Code
		/// holding a DataGridView reference still reaches the base setters.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new bool AllowUserToAddRows
		{
			get
			{
				return base.AllowUserToAddRows;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new DataGridViewClipboardCopyMode ClipboardCopyMode
		{
			get
			{
				return base.ClipboardCopyMode;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new DataGridViewEditMode EditMode
		{
			get
			{
				return base.EditMode;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new Color GridColor
		{
			get
			{
				return base.GridColor;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new DataGridViewColumnHeadersHeightSizeMode ColumnHeadersHeightSizeMode
		{
			get
			{
				return base.ColumnHeadersHeightSizeMode;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new DataGridViewRowHeadersWidthSizeMode RowHeadersWidthSizeMode
		{
			get
			{
				return base.RowHeadersWidthSizeMode;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new DataGridViewCellBorderStyle CellBorderStyle
		{
			get
			{
				return base.CellBorderStyle;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new BorderStyle BorderStyle
		{
			get
			{
				return base.BorderStyle;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new Color BackgroundColor
		{
			get
			{
				return base.BackgroundColor;
			}
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new bool AllowUserToResizeRows
		{
			get
			{
				return base.AllowUserToResizeRows;
            }
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new DataGridViewCellStyle AlternatingRowsDefaultCellStyle
		{
			get
			{
				return base.AlternatingRowsDefaultCellStyle;
			}
		}

		#endregion// Useless things to remove from UI design
	}
}
