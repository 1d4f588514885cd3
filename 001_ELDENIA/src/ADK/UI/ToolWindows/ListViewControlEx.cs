using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Runtime.InteropServices;

using ComCtrlsNet;

using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI.ToolWindows
{
    /// <summary>
    /// This ListView is configured to look like the MSDev Task List control.
    /// </summary>
    internal class ListViewControlEx : ListViewEx, IDataSourceControl, IDataTargetControl, IDataTargetItem
    {
        /// <summary>
        /// Column indices match the order columns are added in the constructor, and the custom
        /// drawing and cell-text code switch on these values.
        /// </summary>
        internal const int EMPTY_COLUMN = 0;
        internal const int TASKTYPE_COLUMN = 1;
        internal const int TASKFOCUS_COLUMN = 2;
        internal const int TASKDESCRIPTION_COLUMN = 3;
        internal const int TASKCREATOR_COLUMN = 4;

        internal const string TASK_DEFAULT_DESCRIPTION = "click here to add a new task";

        private const int MINIMUM_DESCRIPTION_WIDTH = 100;

        internal TaskListControl parent;
        
        private SolidBrush blackBrush;
        private SolidBrush whiteBrush;
        private SolidBrush headerBrush;
        private SolidBrush darkGrayBrush;
        private SolidBrush redBrush;
        private SolidBrush blueBrush;

        private Pen blackPen;
        private Pen wideBlackPen;
        private Pen whitePen;
        private Pen darkGrayPen;
        private Pen darkGrayPen2;

        private bool firstLineFocusChecked;
        private TaskListItemPriority firstLinePriority = TaskListItemPriority.Normal;
        
        private Image navigationImage;
        private ColumnHeader columnHeaderEmpty;
        private ColumnHeader columnHeaderTaskType;
        private ColumnHeader columnHeaderFocus;
        private ColumnHeader columnHeaderTaskDescription;

        private ScrollBarUsedEventHandler scrollBarUsedEvent;        

        private Font boldFont;
        private Font headerFont;

        private event MyMouseDownEventHandler myMouseDown;

        private GraphicsServiceProvider gsp;

        // In line editing
        private Control m_InLineEditingControl;

        // For quick setup view
        private bool m_DisplayFirstRow;
        /// <summary>
        /// Present only while DisplayFirstRow is true, and it always sits at index 0, which the
        /// drawing and copy code assume.
        /// </summary>
        private ListViewItem m_FirstRow;

        private HeaderHookEx m_HeaderEx;

        /// <summary>
        /// Constructor for the ListViewControlEx. This ListView control is configured to look
        /// exactly like the MSDev TaskList control.
        /// </summary>
        public ListViewControlEx()
            : base()
        {
            // Any failure during setup is written to the console and swallowed, so the control can
            // end up with null brushes or a null image and fail later while painting.
            try
            {
                ListViewItemSorter = new TaskListItemComparer();

                // Set up the brushes and pens
                blackBrush = new SolidBrush(Color.Black);
                whiteBrush = new SolidBrush(Color.White);
                darkGrayBrush = new SolidBrush(Color.DarkGray);
                redBrush = new SolidBrush(Color.Red);
                blueBrush = new SolidBrush(Color.Blue);
                headerBrush = new SolidBrush(Color.FromKnownColor(KnownColor.Control));

                blackPen = new Pen(blackBrush, 1);
                wideBlackPen = new Pen(blackBrush, 2);
                whitePen = new Pen(whiteBrush, 1);
                darkGrayPen = new Pen(darkGrayBrush, 1);
                darkGrayPen2 = new Pen(darkGrayBrush, 2);

                // Instantiate and configure the columns
                columnHeaderEmpty = new ColumnHeader();
                columnHeaderTaskType = new ColumnHeader();
                columnHeaderFocus = new ColumnHeader();
                columnHeaderTaskDescription = new ColumnHeader();

                Columns.AddRange(new System.Windows.Forms.ColumnHeader[]{columnHeaderEmpty, 
                            columnHeaderTaskType, columnHeaderFocus, columnHeaderTaskDescription});
                columnHeaderEmpty.Text = "Empty";
                // Zero width hides the placeholder first column, so visible content starts at the
                // task-type column.
                columnHeaderEmpty.Width = 0;

                columnHeaderTaskType.Text = string.Empty;
                columnHeaderTaskType.Width = 20;

                columnHeaderFocus.Text = string.Empty;
                columnHeaderFocus.Width = 20;

                columnHeaderTaskDescription.Text = "Description";
                columnHeaderTaskDescription.Width = MINIMUM_DESCRIPTION_WIDTH;

                // Disable header click notification.
                HeaderStyle = ColumnHeaderStyle.Nonclickable;

                // Set up the fonts for header and boldface.
                headerFont = new System.Drawing.Font("Microsoft Sans Serif", 8.25F,
                    FontStyle.Regular, GraphicsUnit.Point, ((System.Byte)(0)));
                boldFont = new Font(headerFont.FontFamily, headerFont.Size, FontStyle.Bold);

                // Pull in the 'Navigation' image index from the GraphicsServiceProvider.
                GraphicsServiceProvider graphicsSP = GraphicsServiceProvider.Instance;
                int index = graphicsSP.GetPictureIndex("Navigation");
                // Assumes "Navigation" exists in the shared image list; a negative index throws
                // here and is caught by the handler below.
                navigationImage = graphicsSP.ImageList.Images[index];

                SelectedIndexChanged += new EventHandler(ListViewControlEx_SelectedIndexChanged);
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
            }
        }

        /// <summary>
        /// Paints every cell itself and returns CDRF_SKIPDEFAULT (4), so the native list view draws
        /// nothing for the cell.
        /// </summary>
        protected override IntPtr DoListCustomDrawing(ref NMLVCUSTOMDRAW lvcd)
        {            
            int index = lvcd.nmcd.dwItemSpec;   // Row to paint
            int col = lvcd.iSubItem;            // Column to paint

            int startx, endx;
            ListViewItem lvi = Items[index];
            // Every row except the template row must carry a TaskListItemBase in Tag; the template
            // row's Tag is null and never reaches tlItem.
            TaskListItemBase tlItem = (TaskListItemBase)lvi.Tag;
            
            // Get sub items bounds
            Rectangle cellBounds = GetSubItemRect(index, col);

            // Paint the rectangle with the row backcolor
            Graphics g = Graphics.FromHdc(lvcd.nmcd.hdc);
            if (IsRowSelected(index))
            {
                // A new brush is created on every cell paint and never disposed.
                g.FillRectangle(new SolidBrush(Color.DarkBlue), cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height);
            }
            else
            {
                g.FillRectangle(new SolidBrush(BackColor), cellBounds.Left, cellBounds.Top, cellBounds.Width, cellBounds.Height);
            }

            // Paint the cell
            if (DisplayFirstRow && index == 0)
            {                
                switch (col)
                {
                    // The focus column draws nothing, so on the template row the focus cell
                    // shows only the background fill.
                    case TASKFOCUS_COLUMN: // Always do focus col, in case it has changed 
                        break;

                    case TASKDESCRIPTION_COLUMN: // Only do descriptiopn col, in case the text has changed
                        StringFormat sf = new StringFormat();
                        sf.Trimming = StringTrimming.EllipsisCharacter;
                        g.DrawString(lvi.SubItems[TASKDESCRIPTION_COLUMN].Text, lvi.Font, darkGrayBrush, cellBounds, sf);                       
                        break;

                    default:
                        break;
                }
            }
            else
            {
                switch (col)
                {
                    case EMPTY_COLUMN:
                        break;

                    case TASKTYPE_COLUMN:
                        // The icon is skipped when no GraphicsServiceProvider was set or when the
                        // key does not resolve to a valid image index.
                        if (tlItem.IconKey != null && gsp != null)
                            if (tlItem.IconKey.Length > 0 && gsp != null)
                            {
                                int picIndex = gsp.GetPictureIndex(tlItem.IconKey);
                                if (picIndex >= 0 && picIndex < gsp.ImageList.Images.Count)
                                {
                                    g.DrawImage(gsp.ImageList.Images[picIndex], cellBounds.X + 2, cellBounds.Y, 
                                        gsp.ImageList.Images[picIndex].Width, gsp.ImageList.Images[picIndex].Height);
                                }
                            }
                        break;

                    case TASKFOCUS_COLUMN:
                        if (tlItem.NavigationInfo != null)
                        {
                            g.DrawImage(navigationImage, cellBounds.X, cellBounds.Y);
                        }
                        break;
		
                    case TASKDESCRIPTION_COLUMN:

                        StringFormat sftd = new StringFormat(StringFormatFlags.LineLimit);
                        sftd.Trimming = StringTrimming.EllipsisCharacter;
                        // Starts the strike-through x at the sum of the widths of columns 0
                        // through 2 plus the row origin, while the text itself is drawn inside
                        // cellBounds.
                        startx = Columns[EMPTY_COLUMN].Width + Columns[TASKTYPE_COLUMN].Width + Columns[TASKFOCUS_COLUMN].Width;
                        startx += lvi.Bounds.X;
                        // The width of the strike-through line equals the measured width of the
                        // description text.
                        endx = (int)g.MeasureString(tlItem.Description, lvi.Font).Width;

                        if (IsRowSelected(index))
                        {
                            g.DrawString(tlItem.Description, lvi.Font, whiteBrush, cellBounds, sftd); 
                            if (tlItem.Checked)
                                g.DrawLine(whitePen, startx, lvi.Bounds.Y + lvi.Bounds.Height / 2 - 1,
                                    startx + endx, lvi.Bounds.Y + lvi.Bounds.Height / 2 - 1);
                        }
                        else
                        {
                            g.DrawString(tlItem.Description, lvi.Font, blackBrush, cellBounds, sftd);
                            if (tlItem.Checked)
                                g.DrawLine(blackPen, startx, lvi.Bounds.Y + lvi.Bounds.Height / 2 - 1,
                                    startx + endx, lvi.Bounds.Y + lvi.Bounds.Height / 2 - 1);
                        }
                        break;

                    default:
                        break;
                }
            }


            // Disposing the Graphics does not release the HDC, which is owned by the custom-draw
            // notification.
            g.Dispose();

            // All messages were processed, return CDRF_SKIPDEFAULT
            return new IntPtr(4);

        }

        /// <summary>
        /// Resize the description column so that is occupies all space after the other columns
        /// are sized.
        /// </summary>
        public void ResizeDescriptionColumn()
        {
            int totalColWidth = 0;
            foreach (ColumnHeader col in Columns)
            {
                totalColWidth += col.Width;
            }
            // A positive slack widens the description column to fill the client area; a negative
            // one shrinks it, but never below MINIMUM_DESCRIPTION_WIDTH.
            int descrWidth = ClientSize.Width - totalColWidth;
            if (descrWidth > 0)
            {
                Columns[TASKDESCRIPTION_COLUMN].Width += descrWidth;
            }
            else if (descrWidth < 0)
            {
                // With 150 px of description and -80 px of slack, 70 would be under 100, so the
                // width is clamped to 100 instead.
                if (Columns[TASKDESCRIPTION_COLUMN].Width + descrWidth >= MINIMUM_DESCRIPTION_WIDTH)
                {
                    Columns[TASKDESCRIPTION_COLUMN].Width += descrWidth;
                }
                else if (Columns[TASKDESCRIPTION_COLUMN].Width > MINIMUM_DESCRIPTION_WIDTH)
                {
                    Columns[TASKDESCRIPTION_COLUMN].Width = MINIMUM_DESCRIPTION_WIDTH;
                }
            }
            if (m_HeaderEx != null)
            {
                // Keeps the header hook's grip check in step with the description width.
                m_HeaderEx.CurrentDescriptionWidth = Columns[TASKDESCRIPTION_COLUMN].Width;
            }
        }

        /// <summary>
        /// Setting this property to true will display a empty 'template' row at the
        /// top of the list view.
        /// </summary>
        public bool DisplayFirstRow
        {
            get { return m_DisplayFirstRow; }
            set
            {
                if (value != m_DisplayFirstRow)
                {
                    m_DisplayFirstRow = value;
                    if (m_DisplayFirstRow)
                    {
                        // The template row only holds display text and no Tag, so code must test
                        // DisplayFirstRow and index 0 before casting Tag.
                        ListViewItem.ListViewSubItem[] subs = new ListViewItem.ListViewSubItem[4];
                        subs[0] = new ListViewItem.ListViewSubItem(null, "", SystemColors.WindowText, SystemColors.Window, new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((System.Byte)(0))));
                        subs[1] = new ListViewItem.ListViewSubItem(null, "");
                        subs[2] = new ListViewItem.ListViewSubItem(null, "");
                        subs[3] = new ListViewItem.ListViewSubItem(null, TASK_DEFAULT_DESCRIPTION);
                        m_FirstRow = new System.Windows.Forms.ListViewItem(subs, -1);
                        // Added last, so the comparer in ListViewItemSorter decides whether it
                        // actually ends up at index 0.
                        Items.Add(m_FirstRow);
                    }
                    else if (m_FirstRow != null)
                    {
                        m_FirstRow.Remove();
                        m_FirstRow = null;
                    }
                }
            }
        }

        /// <summary>
        /// Returns null if 'DisplayFirstRow' is false.
        /// </summary>
        public ListViewItem FirstRow
        {
            get { return m_FirstRow; }
        }
       
        /// <summary>
        /// Indicates whether the option to add a new task on the first line has
        /// the focus column set (checked).
        /// </summary>
        public bool FirstLineFocusChecked
        {
            get { return firstLineFocusChecked; }
            set { firstLineFocusChecked = value; }
        }

        /// <summary>
        /// Indicates whether the option to add a new task on the first line has
        /// the priority 'None', 'Normal', or 'High'.
        /// </summary>
        public TaskListItemPriority FirstLinePriority
        {
            get { return firstLinePriority; }
            set { firstLinePriority = value; }
        }

        /// <summary>
        /// A rectangle cannot be passed in to GetSubItemRect, so this function was created for MSDevTaskListControl use.
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <param name="row"></param>
        /// <param name="col"></param>
        /// <returns></returns>
        public bool isInside(int x, int y, int row, int col)
        {
            Rectangle rect = GetSubItemRect(row, col);
            if (x < rect.X || x > (rect.X + rect.Width) ||
                y < rect.Y || y > (rect.Y + rect.Height))
                return false;
            else
                return true;
        }

        /// <summary>
        /// A rectangle cannot be passed in to GetSubItemRect, so this function is an exact copy
        /// of the base class' version but an access method is provided here to access the protected
        /// first function.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="col"></param>
        /// <returns></returns>
        public Rectangle GetSubItemRectangle(int row, int col)
        {
            return GetSubItemRect(row, col);
        }

        /// <summary>
        /// This virtual function gets called when the given row and column are to be drawn.
        /// Overriders of this function need to return the text that should appear in the
        /// given row and column.
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <returns></returns>
        protected string GetCellText(int row, int column)
        {
            string text = null;

            ListViewItem lvi = null;
            TaskListItemBase task = null;
            if (row >= 0 && row < Items.Count)
            {
                lvi = Items[row];
                task = (TaskListItemBase)lvi.Tag;

                if (DisplayFirstRow && row == 0)
                {
                    switch (column)
                    {
                        case EMPTY_COLUMN: text = ""; break;
                        case TASKTYPE_COLUMN: text = ""; break;
                        // The focus column reports "1" or "0" as text instead of drawing an image
                        // for the native text queries.
                        case TASKFOCUS_COLUMN: text = (firstLineFocusChecked) ? "1" : "0"; break;
                        case TASKDESCRIPTION_COLUMN: text = lvi.SubItems[TASKDESCRIPTION_COLUMN].Text; break;
                        default: break;
                    }
                }
                else
                {
                    switch (column)
                    {
                        case EMPTY_COLUMN: text = ""; break;
                        case TASKTYPE_COLUMN:
                            text = "";
                            if (task.IconKey != null && task.IconKey.Length > 0)
                            {
                                text = task.IconKey;
                            }
                            break;

                        case TASKFOCUS_COLUMN: text = (task.NavigationInfo != null) ? "1" : "0"; break;
                        case TASKDESCRIPTION_COLUMN: text = task.Description; break;

                        default: break;
                    }
                }
            }
            return text;
        }

        /// <summary>
        /// Fires ScrollBarUsedEvent, letting control know they should regenerate the
        /// transparent bitmap.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnHorizontalScroll(EventArgs e)
        {
            base.OnHorizontalScroll(e);
            // Nothing is raised if nobody has subscribed to ScrollBarUsedEvent.
            if (scrollBarUsedEvent != null)
                scrollBarUsedEvent();
        }

        /// <summary>
        /// Fires ScrollBarUsedEvent, letting control know they should regenerate the
        /// transparent bitmap.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnVerticalScroll(EventArgs e)
        {
            base.OnVerticalScroll(e);
            if (scrollBarUsedEvent != null)
                scrollBarUsedEvent();
        }

        public event ScrollBarUsedEventHandler ScrollBarUsedEvent
        {
            add { scrollBarUsedEvent += value; }
            remove { scrollBarUsedEvent -= value; }
        }

        protected override HeaderHook CreateHeaderHookInstance()
        {
            m_HeaderEx = new HeaderHookEx(this);
            return m_HeaderEx;
        }

        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case (int)MSG.LVM_GETITEMCOUNT:
                    // Answers the item-count query from the managed Items collection rather than
                    // the native control.
                    m.Result = (IntPtr)Items.Count;
                    break;
            
                case (int)MSG.LVM_GETITEMTEXT:
                {
                    // m.WParam is the Row
                    // m.LParam is the column in a pointer to a STRINGBUFFER250.

                    Point pt = IntToPoint(m.WParam.ToInt32());
                    STRINGBUFFER250 stringBuffer = new STRINGBUFFER250();

                    //Call the virtual function GetItemText
                    string text = GetCellText(pt.X, pt.Y);

                    if (text != null)
                    {
                        //Marshal the result to our STRINGBUFFER250 structure.
                        stringBuffer.SzText = text;
                        // The true argument frees whatever the target buffer held before the
                        // struct is written into it.
                        Marshal.StructureToPtr(stringBuffer, m.LParam, true);
                        m.Result = new IntPtr(1);
                    }
                    else
                        m.Result = new IntPtr(-1);

                }
                    break;

                case (int)MSG.LVM_GETSUBITEMRECT:
                {
                    // m.WParam is the Row
                    // m.LParam is the column in a pointer to a STRINGBUFFER250.
                    // We will use the Top, Left and Bottom fields of the Rectangle.
                    Point pt = IntToPoint(m.WParam.ToInt32());
                    // Only columns 0 to 3 are valid; anything else returns -1.
                    if (pt.X >= 0 && pt.X < Items.Count && pt.Y >= 0 && pt.Y <= 3)
                    {
                        Rectangle rect = GetSubItemRect(pt.X, pt.Y);
                        RECT itemRect = new RECT(rect);
                        Marshal.StructureToPtr(itemRect, m.LParam, true);
                        m.Result = new IntPtr(1);
                    }
                    else
                        m.Result = new IntPtr(-1);
                }
                    break;
                default:
                    base.WndProc(ref m);
                    break;
            }

        }

        /// <summary>
        /// This function converts a point to an integer.
        /// </summary>
        /// <param name="coordinate"></param>
        /// <returns></returns>
        static internal int PointToInt(Point coordinate)
        {
            // Packs the row in the low word and the column in the high word, so (row 5, col 3)
            // becomes 0x30005.
            return(coordinate.Y << 16) + coordinate.X;
        }

        /// <summary>
        /// This function converts an integer to a point.
        /// </summary>
        /// <param name="coordinate"></param>
        /// <returns></returns>
        static internal Point IntToPoint(int coordinate)
        {
            // Inverse of PointToInt, but both values must fit in 16 bits; a negative packed value
            // gives a negative column.
            return new Point(coordinate & 0xFFFF, coordinate >> 16 );
        }


        /// <summary>
        /// This event gets fired when the user clicks down on the ListView control.
        /// </summary>
        public event MyMouseDownEventHandler MyMouseDown
        {
            add { myMouseDown += value; }
            remove { myMouseDown -= value; }
        }

        public GraphicsServiceProvider GraphicsSP
        {
            set { gsp = value;  }
        }

        #region IDataSourceControl/IDataTargetControl Members

        public void StartInLineEditing(Control editControl)
        {
            m_InLineEditingControl = editControl;
            OnSourceContextChanged();
            OnTargetContextChanged();
        }

        public void StopInLineEditing()
        {
            m_InLineEditingControl = null;
            OnSourceContextChanged();
            OnTargetContextChanged();
        }

        public bool IsInInLineEditing
        {
            get { return m_InLineEditingControl != null; }
        }

        public DataObject CreateDataObject(DragDropEffects requestedOperation)
        {
            DataObject dataObject = null;
            if (SelectedItems.Count > 0)
            {
                string data = "";
                if (m_InLineEditingControl != null)
                {
                    // Only text-box and combo-box editors contribute their selected text; any
                    // other editor yields an empty string.
                    if (typeof(TaskTextBox).IsInstanceOfType(m_InLineEditingControl))
                    {
                        data = ((TaskTextBox) m_InLineEditingControl).SelectedText;
                    }
                    else if (typeof(TaskComboBox).IsInstanceOfType(m_InLineEditingControl))
                    {
                        data = ((TaskComboBox) m_InLineEditingControl).SelectedText;
                    }
                }
                else
                {
                    foreach (ListViewItem item in SelectedItems)
                    {
                        // The template row is copied as its placeholder prompt text rather than as
                        // a task.
                        if (item.Index > 0 || !DisplayFirstRow)
                        {
                            TaskListItemBase task = item.Tag as TaskListItemBase;
                            if (task != null)
                            {
                                data += task.Description + Environment.NewLine;
                            }
                        }
                        else
                        {
                            data += TASK_DEFAULT_DESCRIPTION + Environment.NewLine;
                        }
                    }
                }
                dataObject = new DataObject(data);
                // A move out of the text box removes the dragged text from the editor once the
                // data object has been built.
                if (requestedOperation == DragDropEffects.Move && 
                    typeof(TaskTextBox).IsInstanceOfType(m_InLineEditingControl)) 
                {
                    ((TaskTextBox) m_InLineEditingControl).SelectedText = "";
                }
            }
            return dataObject;
        }

        public DragDropEffects GetSourceEffects()
        {
            DragDropEffects effects = DragDropEffects.None;
            if (Items.Count > 0 && SelectedItems.Count > 0)
            {
                effects = DragDropEffects.Copy;
                if (m_InLineEditingControl != null && 
                    typeof(TaskTextBox).IsInstanceOfType(m_InLineEditingControl)
                    )
                {
                    // Move is offered only while a TaskTextBox is being edited, because only its
                    // selected text can be removed.
                    effects |= DragDropEffects.Move;
                }
            }
            return effects;
        }

        public event DTOContextChangedEventHandler SourceContextChanged;

        protected void OnSourceContextChanged()
        {
            if (SourceContextChanged != null)
            {
                SourceContextChanged(this, EventArgs.Empty);
            }
        }

        public DragDropEffects GetTargetEffects(IDataObject data)
        {
            DragDropEffects effects = DragDropEffects.None;
            // Drops are accepted only as string data into an active TaskTextBox editor.
            if (Items.Count > 0 && SelectedItems.Count > 0 &&
                m_InLineEditingControl != null &&
                typeof(TaskTextBox).IsInstanceOfType(m_InLineEditingControl) &&
                data.GetDataPresent(typeof(string)))
            {
                effects = DragDropEffects.Copy | DragDropEffects.Move;
            }
            return effects;
        }

        public void TransferData(TransferDataDTArgs tda)
        {
            if (Items.Count > 0 && SelectedItems.Count > 0 &&
                m_InLineEditingControl != null &&
                typeof(TaskTextBox).IsInstanceOfType(m_InLineEditingControl) &&
                tda.Data.GetDataPresent(typeof(string)))
            {
                ((TaskTextBox) m_InLineEditingControl).SelectedText = (string)
                    tda.Data.GetData(typeof(string));
            }

        }

        public event DTOContextChangedEventHandler TargetContextChanged;

        protected void OnTargetContextChanged()
        {
            if (TargetContextChanged != null)
            {
                TargetContextChanged(this, EventArgs.Empty);
            }
        }

        #endregion

        private void ListViewControlEx_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSourceContextChanged();
            OnTargetContextChanged();
        }

        /// <summary>
        /// A super class to HeaderHook that allows us to get the current column widths.
        /// This allows use to use tricks such as 'Description column resizes to end of list view'
        /// while the user fiddles with other column widths.
        /// </summary>
        internal class HeaderHookEx : ListViewEx.HeaderHook
        {
            public int CurrentDescriptionWidth = MINIMUM_DESCRIPTION_WIDTH;

            public HeaderHookEx(ListViewEx lv)
                : base(lv)
            {
            }

            protected override void WndProc(ref Message m)
            {
                int msgid = m.Msg;
                Point pt = new Point(0,0);
                // 513 and 514 are WM_LBUTTONDOWN and WM_LBUTTONUP, whose LParam holds client x in
                // the low word and y in the high word.
                if (msgid == 513 || msgid == 514) 
                {
                    // The y value is divided by 65535 rather than shifted, so it can differ
                    // slightly from the exact high word; only x is used below.
                    pt = new Point((int)m.LParam & 65535, (short)(((int)m.LParam & -65536) / 65535));
                }
            
                switch (m.Msg)
                {
                    case (int)MSG.WM_LBUTTONDOWN:
                    
                        // Allow columns to be resized
                        if (pt.X >= 0 && pt.X <= 4)
                            break;   // Grip to resize first column

                        // Allow zero sized columns to be resized
                        if (pt.X >= 15 && pt.X <= 24) 
                            break;   // Grip to resize second column

                        // Allow zero sized columns to be resized
                        if (pt.X >= 35 && pt.X <= 44) 
                            break;   // Grip to resize third column

                        // Allow zero sized columns to be resized
                        if (pt.X >= 55 && pt.X <= 64) 
                            break;   // Grip to resize third column

                        // Allow zero sized columns to be resized
                        if (pt.X >= 75 && pt.X <= 84) 
                            break;   // Grip to resize third column
                        
                        // Disable resize of last column--this is the description which
                        // is always resized to fill up the lisview.
                        if (pt.X >= 75 + CurrentDescriptionWidth && pt.X <= 84 + CurrentDescriptionWidth) 
                            return;  // Grip to resize description column

                        base.WndProc(ref m);
                        break;
                    
                    case (int)MSG.WM_LBUTTONUP:
                        // We need to get the capture calls again
                        base.WndProc(ref m);
                        break;

                    // Swallowing WM_SETCURSOR leaves the cursor to the list view, so the header
                    // shows no resize cursor.
                    case (int)MSG.WM_SETCURSOR:
                        // Let the message go to list view
                        break;

                    case (int) MSG.WM_LBUTTONDBLCLK:
                        // Ignore double clicks on the header
                        break;

                    default:
                        base.WndProc(ref m);
                        break;

                }
            }
        }
    }
}
