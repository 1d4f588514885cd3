/*
 * Makes a plain click on a top header sort the grid rows by that column. Dragging a header moves
 * only that column, and dragging near its right edge resizes it. OnMouseDown only arms resizing
 * and stores the press point in _mouseDownLocation. OnMouseMove turns a left-button drag that
 * leaves the double-click area into a move, then draws the drop marker and autoscrolls as the base
 * class does. OnMouseUp either moves the column or, when there was neither a move nor a resize,
 * sorts; base click handling is switched off.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{

	/// <summary>
	/// Implements a style behavior for the top header cells in normal mode with sorting as clicking on it.
	/// </summary>
  public class CellTopHeaderSortBehavior : CellTopHeaderBaseBehavior
  {
    /// <summary>
    /// Press point in cell coordinates; PointF.Empty means no press is pending. A press exactly at
    /// (0,0) also equals PointF.Empty, so it never arms a drag.
    /// </summary>
    protected PointF _mouseDownLocation = PointF.Empty;

    public CellTopHeaderSortBehavior(ICell cell) : base(cell)
    {

    }

    /// <summary>
    /// As in the base class, the template is not read.
    /// </summary>
    public CellTopHeaderSortBehavior(CellTopHeaderSortBehavior template, ICell cell) : base(template, cell)
    {

    }

    ///<summary>Creates a new object that is a copy of the current instance.</summary>
    public override ICellBehavior Clone(ICell cell)
    {
      return (new CellTopHeaderSortBehavior(this, cell));
    }

    ///<summary>Called for every cell under the mouse-pointer when it was moved.</summary>
    public override void OnMouseMove(GridPanel senderControl, MouseEventArgsCell e)
    {
      if (_cell.Cells != null)
      {
        if (_changingWidth)
        {
          senderControl.GridControl.Cells.Columns[_cell.Position.Column].Width = Math.Max(2, e.CellX + _startWidthChangePoint);
        }
        else if (_changingOrder)
        {
          if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
          {
            Position startPos = _cell.Position;
            PointF p2 = Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY));
            Position currentPos = senderControl.GridControl.Cells.PositionByPoint(p2);
            currentPos.Row = startPos.Row;

            // Targets are clamped to the first and last visible columns exactly as in the base
            // class.
            if (p2.X <= 0 || (p2.X > 0 && currentPos.Column < senderControl.GridControl.Columns.GetFirstVisibleColumnIndex(true) && currentPos.Column != -1))
              currentPos.Column = currentPos.Column = senderControl.GridControl.Columns.GetFirstVisibleColumnIndex(true);
            else if (p2.X > 0 && currentPos.Column == -1 || currentPos.Column > senderControl.GridControl.Columns.GetLastVisibleColumnIndex())
              currentPos.Column = currentPos.Column = senderControl.GridControl.Columns.GetLastVisibleColumnIndex();

            if (senderControl.GridControl.Cells.FullRange.Contains(currentPos))
            {
              RectangleF docRect = _cell.Cells.CellRectangle(currentPos);
              Point p3 = Transformations.TransformPoint(e.CellToDocumentMatrix, new Point((int) e.CellX, (int) e.CellY));

              senderControl.Refresh();
              using (Graphics g = senderControl.CreateGraphics())
              {
                float x = (p3.X < docRect.Left + docRect.Width / 2 ) ? docRect.Left : docRect.Right;

                System.Drawing.Drawing2D.Matrix m = Transformations.GetDocumentToControlMatrix(senderControl.GetScrollPosition(), senderControl.GridControl.Zoom);
                Point[] pt = new Point[]{new Point((int) x, (int) senderControl.GridControl.Cells.Rows[startPos.Row].Top), new Point((int) x, (int) senderControl.GridControl.Cells.Rows[startPos.Row].Bottom)};
                m.TransformPoints(pt);
                using (Pen p4 = new Pen(Brushes.Black, 5))
                  g.DrawLine(p4, pt[0], pt[1]);
              }
            }

            PointF po = Transformations.TransformPoint(e.CellToControlMatrix, new PointF(e.CellX, e.CellY));
            if (po.X < 0)
              senderControl.GridControl.ScrollBySmallScroll(0, -5);
            else if (Transformations.TransformPoint(e.CellToControlMatrix, new PointF(e.CellX, e.CellY)).X > senderControl.GridControl.ScrollableArea.Width)
              senderControl.GridControl.ScrollBySmallScroll(0, 5); 
          }						
        }
        else
        {
          // With the left button held, a move starts once the press point falls outside a
          // double-click-sized rectangle centred on the current point, i.e. about half the system
          // double-click size away on either axis. Because the resize test comes first, a resize
          // never turns into a move.
          if (_mouseDownLocation != PointF.Empty && (e.Button & MouseButtons.Left) == MouseButtons.Left)
          {
            PointF pt = new PointF(e.CellX - SystemInformation.DoubleClickSize.Width / 2, e.CellY - SystemInformation.DoubleClickSize.Height / 2);
            RectangleF r = new RectangleF(pt, SystemInformation.DoubleClickSize);
            if (!r.Contains(_mouseDownLocation))
              _changingOrder = true;
          }

          Position pos = _cell.Position;
          IColumnInfo col = senderControl.GridControl.Cells.Columns[pos.Column];
          float w = col.Width;
          bool sizable = col.Sizable;
          if (e.CellX + 5 > w && sizable && e.Button == MouseButtons.None)
            _cell.Cursor = Cursors.VSplit;
          else
            _cell.Cursor = Cursors.Default;
        }
      }
    }

    ///<summary>Called if one of the mouse-buttons is pressed and the mouse-pointer is inside of the given cell. </summary>
    public override void OnMouseDown(GridPanel senderControl, MouseEventArgsCell e)
    {
      if (_cell.Cells != null)
      {
        Position pos = _cell.Position;
        IColumnInfo col = senderControl.GridControl.Cells.Columns[pos.Column];
        float w = col.Width;
        bool sizable = col.Sizable;
        // Unlike the base class, a press never selects anything. The edge zone arms a resize only
        // for a sizable column, and the press point is recorded in every case.
        if (e.CellX + 5 > w)
        {
          if (sizable)
          {
            _changingWidth = true;
            _startWidthChangePoint = w - e.CellX;
          }
        }

        _mouseDownLocation = new PointF(e.CellX, e.CellY);
      }
    }



    ///<summary>Called if the mouse-pointer is inside of the given cell and one of the mouse-buttons is released.</summary>
    public override void OnMouseUp(GridPanel senderControl, MouseEventArgsCell e)
    {
      if (_cell.Cells != null)
      {

        if (_changingOrder)
        {
          Position startPos = _cell.Position;
          PointF p = Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY));
          Position currentPos = senderControl.GridControl.Cells.PositionByPoint(p);
          // The moved block is just this header's column, from the header row down to the last
          // row, so no selection is needed.
          Range fullRange = new Range(startPos, new Position(senderControl.GridControl.Cells.Rows.Count - 1, startPos.Column));
          currentPos.Row = startPos.Row;

          if (p.X <= 0 || (p.X > 0 && currentPos.Column < senderControl.GridControl.Columns.GetFirstVisibleColumnIndex(true) && currentPos.Column != -1) )
            currentPos.Column = currentPos.Column = senderControl.GridControl.Columns.GetFirstVisibleColumnIndex(true);
          else if (p.X > 0 && currentPos.Column == -1 || currentPos.Column > senderControl.GridControl.Columns.GetLastVisibleColumnIndex())
            currentPos.Column = currentPos.Column = senderControl.GridControl.Columns.GetLastVisibleColumnIndex();

          // Dropping onto the header's own column changes nothing. Otherwise the base class's
          // insert-and-skip loop runs: with a one-column block, dragging B of A B C D onto D's
          // right half gives position 4, reduced to 3, and the order A C D B.
          if (senderControl.GridControl.Cells.FullRange.Contains(currentPos) && startPos != currentPos)
          {
            RectangleF docRect = _cell.Cells.CellRectangle(currentPos);
            Point p2 = Transformations.TransformPoint(e.CellToDocumentMatrix, new Point((int) e.CellX, (int) e.CellY));

            int position = (p2.X < docRect.Left + docRect.Width / 2 )  ? currentPos.Column : currentPos.Column + 1;
            IColumnInfo[] columnsold = senderControl.GridControl.Cells.Columns.ToArray();
            IColumnInfo[] columnsnew = new IColumnInfo[columnsold.Length];

            if (position > fullRange.Left)
              position -= fullRange.Width;

            for (int i = 0, j = 0; i < columnsnew.Length || j < columnsnew.Length;)
            {
              if (j == position)
              {
                for (int k = 0; k < fullRange.Width; k++)
                {
                  columnsnew[j + k] = columnsold[fullRange.Left + k];
                }
                j += fullRange.Width;
              }
              else if (i == fullRange.Left)
              {
                i += fullRange.Width;
              }
              else
              {
                columnsnew[j] = columnsold[i];
                i++;
                j++;
              }
            }

            senderControl.GridControl.Cells.Columns.Sort(columnsnew);
          }

          senderControl.GridControl.Refresh();
          // Clearing the press point keeps OnMouseMove from arming a new move until the next
          // press.
          _mouseDownLocation = Point.Empty;
        }
        else if (!_changingWidth)
        {
          // A release that neither moved nor resized the column counts as a click; with the left
          // button on a sortable column, it sorts the rows after the FixedCount fixed rows by this
          // column alone.
          IColumnInfo c = senderControl.GridControl.Cells.Columns[_cell.Position.Column];

          if (c.Sortable && e.Button == MouseButtons.Left)
          {
            int headerRows = senderControl.GridControl.Cells.Rows.FixedCount;
            // The single flag is false when this column has sorting priority 1 or less and
            // ascending flags, and true otherwise. With 1 fixed row out of 11, the call passes 1
            // and 10.
            senderControl.GridControl.Cells.Rows.Sort(headerRows, senderControl.GridControl.Cells.Rows.Count - headerRows, new int[] {c.Index}, new bool[] {(c.SortingPriority <= 1 && c.SortingFlags == SortingFlags.Ascending ? false : true)});
          }
        }
        // Both modes are cleared on every release.
        _changingWidth = false;
        _changingOrder = false;
      }
    }

    ///<summary>Called if a mouse-button was clicked while the mouse-pointer is inside of the given cell.</summary>
    public override void OnMouseClick(GridPanel senderControl, MouseEventArgsCell e)
    {
    }
  }
}
