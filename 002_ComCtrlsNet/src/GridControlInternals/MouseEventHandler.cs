#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    public delegate void MouseEventHandlerDoc(object sender, MouseEventArgsCell e);
    public delegate void MouseEventHandlerInternal(object sender, MouseEventArgsInternal e);
}
