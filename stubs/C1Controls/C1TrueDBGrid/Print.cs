// Part of the stand-in for the data grid: printing. PrintPreview shows the grid's visible columns and rows, with the
// page header and footer, in the standard print preview dialog.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    /// <summary>
    /// Pages through the grid's rows with a cursor that BeginPrint resets. Each page draws the
    /// header, then the column captions (on the first page, or on every page when
    /// RepeatColumnHeaders is set), then as many rows as fit above the footer space, and finally
    /// the footer with \p replaced by the page number. The other settings are only stored.
    /// </summary>
    public class PrintInfo
    {
        private readonly C1TrueDBGrid m_grid;
        private int m_nextRow;
        private int m_page;

        internal PrintInfo(C1TrueDBGrid grid)
        {
            m_grid = grid;
            PageHeaderStyle = new Style { Font = new Font(FontFamily.GenericSansSerif, 10f) };
        }

        public Style PageHeaderStyle { get; private set; }
        public int MaxRowHeight { get; set; }
        public bool OwnerDrawPageFooter { get; set; }
        public bool OwnerDrawPageHeader { get; set; }
        public string PageFooter { get; set; }
        public int PageFooterHeight { get; set; }
        public string PageHeader { get; set; }
        public int PageHeaderHeight { get; set; }
        public bool PrintHorizontalSplits { get; set; }
        public string ProgressCaption { get; set; }
        public bool RepeatColumnFooters { get; set; }
        public bool RepeatColumnHeaders { get; set; }
        public bool RepeatGridHeader { get; set; }
        public bool RepeatSplitHeaders { get; set; }
        public bool ShowOptionsDialog { get; set; }
        public bool ShowProgressForm { get; set; }
        public bool ShowSelection { get; set; }
        public bool UseGridColors { get; set; }

        /// <summary>The document that prints the grid.</summary>
        public PrintDocument CreateDocument()
        {
            PrintDocument doc = new PrintDocument();
            doc.BeginPrint += (s, e) => { m_nextRow = 0; m_page = 0; };
            doc.PrintPage += PrintPage;
            return doc;
        }

        public void PrintPreview()
        {
            using (PrintPreviewDialog dlg = new PrintPreviewDialog())
            {
                dlg.Document = CreateDocument();
                dlg.Text = m_grid.PreviewInfo.Caption ?? PageHeader;
                dlg.ShowDialog();
            }
        }

        private void PrintPage(object sender, PrintPageEventArgs e)
        {
            m_page++;
            Font font = m_grid.Font ?? SystemFonts.DefaultFont;
            Font header = PageHeaderStyle.Font ?? font;
            Rectangle area = e.MarginBounds;
            float y = area.Top;
            e.Graphics.DrawString(PageHeader ?? "", header, Brushes.Black, area.Left, y);
            y += header.GetHeight(e.Graphics) * 1.5f;
            List<int> cols = m_grid.VisibleColumns();
            float colWidth = cols.Count == 0 ? area.Width : (float)area.Width / cols.Count;
            float line = font.GetHeight(e.Graphics) + 2;
            if (m_page == 1 || RepeatColumnHeaders)
            {
                for (int i = 0; i < cols.Count; i++)
                    e.Graphics.DrawString(m_grid.Columns[cols[i]].Caption, new Font(font, FontStyle.Bold), Brushes.Black, new RectangleF(area.Left + i * colWidth, y, colWidth, line));
                y += line;
            }
            int rows = m_grid.Rows.Count;
            while (m_nextRow < rows && y + line < area.Bottom - line * 2)
            {
                for (int i = 0; i < cols.Count; i++)
                    e.Graphics.DrawString(m_grid.Columns[cols[i]].CellText(m_nextRow), font, Brushes.Black, new RectangleF(area.Left + i * colWidth, y, colWidth, line));
                y += line;
                m_nextRow++;
            }
            string footer = (PageFooter ?? "").Replace("\\p", m_page.ToString());
            e.Graphics.DrawString(footer, font, Brushes.Black, area.Left, area.Bottom - line);
            e.HasMorePages = m_nextRow < rows;
        }
    }

    public class PreviewInfo
    {
        public PreviewInfo() { UIStrings = new UIStrings(); }
        public bool AllowSizing { get; set; }
        public string Caption { get; set; }
        public Point Location { get; set; }
        public Size Size { get; set; }
        public bool ToolBars { get; set; }
        public UIStrings UIStrings { get; private set; }
        public double ZoomFactor { get; set; }
    }

    public class UIStrings { public string[] Content { get; set; } }
}
