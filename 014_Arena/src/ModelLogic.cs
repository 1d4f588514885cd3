using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Handler of the model logic's SimanError event; msgType (0 error, 1 warning) and msgNum may be changed by the
    /// handler.
    /// </summary>
    [ComVisible(false)]
    public delegate void ModelLogic_SimanErrorEventHandler([In, MarshalAs(UnmanagedType.BStr)] string routineName, ref int msgType, ref int msgNum);

    /// <summary>
    /// The model's logic object: it raises SimanError when the simulation reports an error or warning.
    /// </summary>
    [ComVisible(false)]
    public interface ModelLogic
    {
        event ModelLogic_SimanErrorEventHandler SimanError;
    }
}
