#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    public delegate void PropertyChangeHandler(object sender, PropertyChangeEventArgs e);
}
