using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// The toolbox control: its groups (by caption) one under another, each a header row with
	/// a plus/minus sign and, while expanded, a row per item with icon and caption. Clicking a
	/// header expands or collapses the group, clicking an enabled item selects it, dragging it drops its object.
	/// </summary>
	public class Toolbox : ScrollableControl
	{
		private const int ROW_HEIGHT = 20;

		private Dictionary<string, ToolboxGroup> m_groups = new Dictionary<string, ToolboxGroup>();
		private ToolboxItem m_selectedItem;
		private object m_mouseOver;
		private ImageList m_imageList;
		private Color m_groupColor = SystemColors.Control;
		private Color m_itemBorderColor = SystemColors.HotTrack;
		private Color m_mouseOverColor = SystemColors.GradientActiveCaption;
		private Color m_selectedItemColor = SystemColors.GradientInactiveCaption;
		private Color m_selectedMouseOverColor = SystemColors.ActiveCaption;

		public event EventHandler SelectedItemChanged;

		public Toolbox()
		{
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
		}

		/// <summary>
		/// The groups by caption, in the order they were added.
		/// </summary>
		public Dictionary<string, ToolboxGroup> Groups
		{
			get { return m_groups; }
		}

		public ImageList ImageList
		{
			get { return m_imageList; }
			set { m_imageList = value; Invalidate(); }
		}

		public ToolboxItem SelectedItem
		{
			get { return m_selectedItem; }
			set
			{
				if (m_selectedItem == value)
					return;
				m_selectedItem = value;
				Invalidate();
				if (SelectedItemChanged != null)
					SelectedItemChanged(this, EventArgs.Empty);
			}
		}

		public Color GroupColor { get { return m_groupColor; } set { m_groupColor = value; } }
		public Color ItemBorderColor { get { return m_itemBorderColor; } set { m_itemBorderColor = value; } }
		public Color MouseOverColor { get { return m_mouseOverColor; } set { m_mouseOverColor = value; } }
		public Color SelectedItemColor { get { return m_selectedItemColor; } set { m_selectedItemColor = value; } }
		public Color SelectedMouseOverColor { get { return m_selectedMouseOverColor; } set { m_selectedMouseOverColor = value; } }

		/// <summary>
		/// The visible rows: groups and the items of the expanded groups.
		/// </summary>
		private List<object> Rows()
		{
			List<object> rows = new List<object>();
			foreach (ToolboxGroup group in m_groups.Values)
			{
				rows.Add(group);
				if (group.Expanded)
					foreach (ToolboxItem item in group.Items)
						rows.Add(item);
			}
			return rows;
		}

		/// <summary>
		/// The group or item at a point of the client area (null if none).
		/// </summary>
		public object HitTest(Point p)
		{
			int index = (p.Y - AutoScrollPosition.Y) / ROW_HEIGHT;
			List<object> rows = Rows();
			return index >= 0 && index < rows.Count ? rows[index] : null;
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			List<object> rows = Rows();
			AutoScrollMinSize = new Size(AutoScrollMinSize.Width, rows.Count * ROW_HEIGHT);
			Graphics g = e.Graphics;
			int y = AutoScrollPosition.Y;
			foreach (object row in rows)
			{
				Rectangle r = new Rectangle(0, y, ClientSize.Width - 1, ROW_HEIGHT - 1);
				ToolboxGroup group = row as ToolboxGroup;
				if (group != null)
				{
					using (Brush b = new SolidBrush(m_groupColor))
						g.FillRectangle(b, r);
					Image sign = group.Expanded ? ApplicationTools.Toolbox.Resources.Minus : ApplicationTools.Toolbox.Resources.Plus;
					if (sign != null)
						g.DrawImage(sign, 2, y + (ROW_HEIGHT - sign.Height) / 2);
					g.DrawString(group.Caption, new Font(Font, FontStyle.Bold), SystemBrushes.ControlText, 16, y + 3);
				}
				else
				{
					ToolboxItem item = (ToolboxItem)row;
					bool selected = item == m_selectedItem;
					bool over = item == m_mouseOver;
					if (selected || over)
					{
						using (Brush b = new SolidBrush(selected && over ? m_selectedMouseOverColor : (selected ? m_selectedItemColor : m_mouseOverColor)))
							g.FillRectangle(b, r);
						using (Pen p = new Pen(m_itemBorderColor))
							g.DrawRectangle(p, r);
					}
					if (m_imageList != null && item.ImageIndex >= 0 && item.ImageIndex < m_imageList.Images.Count)
						g.DrawImage(m_imageList.Images[item.ImageIndex], 16, y + 2);
					g.DrawString(item.Caption, Font, item.Enabled ? SystemBrushes.ControlText : SystemBrushes.GrayText, 36, y + 3);
				}
				y += ROW_HEIGHT;
			}
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			Focus();
			object row = HitTest(e.Location);
			if (row is ToolboxGroup)
			{
				((ToolboxGroup)row).Expanded = !((ToolboxGroup)row).Expanded;
				Invalidate();
			}
			else if (row is ToolboxItem && ((ToolboxItem)row).Enabled)
				SelectedItem = (ToolboxItem)row;
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			object row = HitTest(e.Location);
			// An item dragged with the left button hands the object it stands for to the window it is dropped on.
			if (e.Button == MouseButtons.Left && row == m_selectedItem && m_selectedItem != null && m_selectedItem.Data != null)
				DoDragDrop(m_selectedItem.Data, DragDropEffects.Copy);
			if (row != m_mouseOver)
			{
				m_mouseOver = row;
				Invalidate();
			}
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			m_mouseOver = null;
			Invalidate();
		}
	}
}
