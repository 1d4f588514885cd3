#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    public delegate void AfterCellValueEditEventHandler(ICell sender, CellEditStopArgs e);
}
