using System.Drawing;

#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    #region ICellDraw
    public interface ICellDraw
    {
        #region Basic members

        void Draw(object sender, DrawArgs da);

        Size EstimateSize();
        Size EstimateSize(Graphics g);

        ICellDraw Clone(ICell newOwnerCell);
        #endregion

        #region Graphic properties

        Brush BackgroundBrush { get; set; }
        Brush TextBrush { get; set; }
        Font TextFont { get; set; }
        Pen BorderPen { get; set; }
        Brush TextReadOnlyBrush { get; set; }
        #endregion
    }
    #endregion
}
