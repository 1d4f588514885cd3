using System;
using System.Drawing;
using System.Windows.Forms;

#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    #region Interface: ICell
    #region ICell

    public interface ICell
    {
        #region Value
        object Value { get; set; }
        #endregion

        #region Basic methods

        ICell Clone();

        bool ReadOnly { get; set; }
        bool CanSelect { get; set; }
        bool IsEdited { get; set; }

        #region CellDraw
        ICellDraw CellDraw { get; set; }
        #endregion

        #region CellBehavior
        ICellBehavior CellBehavior { get; set; }
        #endregion

        void Clear();

        #endregion

        #region Basic properties
        bool IsCurrent { get; set; }

        string ErrorDescription { get; set; }

        CellsCollection Cells { get; set; }

        string Text { get; set; }

        Type GetType();

        Cursor Cursor { get; set; }

        string ToolTip { get; set; }

        object Tag { get; set; }

        #endregion

        #region TextAlignment

        ContentAlignment TextAlignment { get; set; }

        #endregion

        #region ImageAlignment

        int ImageIndex { get; set; }

        ImageList ImageList { get; set; }

        ContentAlignment ImageAlignment { get; set; }

        #endregion

        #region Position
        Position Position { get; set; }
        #endregion

        #region Invalidate()

        void Invalidate();

        #endregion
    }
    #endregion
    #endregion
}
