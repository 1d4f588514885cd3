using System.Windows.Forms;

#if !COMFORMS
using ComCtrlsNet;
#endif

namespace ComCtrlsNet.GridControlInternals
{
    public enum Orientations{
        None,
        Up,
        Down,
        Left = 4,
        Right = 8}
    ;
    public enum ScrollBarVisibilities
    {
        Automatic,
        AlwaysVisible,
        AlwaysHidden
    };
    public enum SortingFlags
    {
        None,
        Ascending,
        Descending
    };
}
