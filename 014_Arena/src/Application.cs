using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ApplicationClass: the type that callers name. Beside the methods of IArenaApp and the
    /// StatusNotification event it carries the application's properties that callers read.
    /// </summary>
    [ComImport, Guid("8D07D922-CC9C-11CF-ABE1-F1615BB39860"), CoClass(typeof(ApplicationClass))]
    public interface Application : IArenaApp, IArenaEvents_Event
    {
        /// <summary>The open models.</summary>
        Models Models { [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>The model whose window is active.</summary>
        Model ActiveModel { [return: MarshalAs(UnmanagedType.Interface)] get; }
        /// <summary>Version number of the application.</summary>
        int Version { get; }
        /// <summary>True when a licence of the optimization tool is installed.</summary>
        bool HasOptQuestLicense { get; }
    }
}
