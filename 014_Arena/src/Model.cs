using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ModelClass: the type that callers name. Beside the methods of IModel it carries the
    /// model's properties that callers read and set (state, names, run modes, SIMAN data, model logic).
    /// </summary>
    [ComImport, Guid("8D07D955-CC9C-11CF-ABE1-F1615BB39860"), CoClass(typeof(ModelClass))]
    public interface Model : IModel
    {
        string Name { get; }
        string FullName { get; }
        smStateType State { get; }
        int PreviousReplications { get; set; }
        bool AreDemoLimitsExceeded { get; }
        bool QuietMode { get; set; }
        bool BatchMode { get; set; }
        bool PauseBetweenReplications { get; set; }
        bool RunInFullScreenMode { get; set; }
        SIMAN SIMAN { [return: MarshalAs(UnmanagedType.Interface)] get; }
        ModelLogic ModelLogic { [return: MarshalAs(UnmanagedType.Interface)] get; }
    }
}
