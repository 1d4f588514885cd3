#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    public delegate void BeforeCellValueEditEventHandler(ICell sender, CellEditInitArgs e);
}
