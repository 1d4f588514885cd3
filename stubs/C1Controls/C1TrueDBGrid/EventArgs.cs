// Part of the stand-in for the data grid: the arguments of its events and the setting types the designer code names.
using System;

namespace C1.Win.C1TrueDBGrid
{
    /// <summary>
    /// These classes carry the view row and column numbers that the grid passes to its handlers.
    /// Only BeforeColEditEventArgs.Cancel is read back by the grid; the Cancel flags of
    /// ColResizeEventArgs and CancelEventArgs are ignored.
    /// </summary>
    public class FetchCellStyleEventArgs : EventArgs
    {
        public FetchCellStyleEventArgs(int row, int col, Style style) { Row = row; Col = col; CellStyle = style; }
        public int Row { get; private set; }
        public int Col { get; private set; }
        public Style CellStyle { get; private set; }
    }

    public class BeforeColEditEventArgs : EventArgs
    {
        public BeforeColEditEventArgs(int colIndex) { ColIndex = colIndex; }
        public int ColIndex { get; private set; }
        public bool Cancel { get; set; }
    }

    public class ColEventArgs : EventArgs
    {
        public ColEventArgs(int colIndex) { ColIndex = colIndex; }
        public int ColIndex { get; private set; }
    }

    public class ColResizeEventArgs : EventArgs
    {
        public ColResizeEventArgs(int colIndex) { ColIndex = colIndex; }
        public int ColIndex { get; private set; }
        public bool Cancel { get; set; }
    }

    public class RowColChangeEventArgs : EventArgs
    {
        public RowColChangeEventArgs(int lastRow, int lastCol) { LastRow = lastRow; LastCol = lastCol; }
        public int LastRow { get; private set; }
        public int LastCol { get; private set; }
    }

    public class CancelEventArgs : EventArgs
    {
        public bool Cancel { get; set; }
    }

    public enum PresentationEnum { Normal, RadioButton, ComboBox, SortedComboBox, CheckBox }
    public enum SortDirEnum { None, Ascending, Descending }
    public enum MultiSelectEnum { None, Simple, Extended }
    public enum MarqueeEnum { DottedCellBorder, SolidCellBorder, HighlightCell, HighlightRow, HighlightRowRaiseCell, NoMarquee, FloatingEditor, DottedRowBorder }
    public enum LineStyleEnum { None, Single, Double, Raised, Inset }
    public enum FlatModeEnum { Standard, Flat, Popup, System }
    public enum ExposeCellModeEnum { ScrollOnSelect, ScrollOnEdit, ScrollNever }
    public enum AlignHorzEnum { General, Near, Center, Far, Justify }
}
