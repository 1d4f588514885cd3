using System.Runtime.InteropServices;
using EngineLibrary;

namespace ELDENIA.DataStore.Common.Scripting
{
    /// <summary>
    /// Base of the engine command scripts: a script builds its command batches and runs them on the
    /// engine control it is given.
    /// </summary>
    public abstract class TestCommandScript
    {
        /// <summary>
        /// Runs the script's batches on the control; true when the script ran.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public abstract bool ExecuteCommandBatch(EngineLibraryControl control);
    }
}
