/*
 * Sends one batch holding a single command that sets bAllowKeyModeSwitching to false, so
 * key-driven mode switching is turned off.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Common.Scripting;

namespace EngineLibrary
{
    [RCScript]
    public class DisableModeKeySwitch : TestCommandScript
    {
        /// <summary>
        /// U1 marshals the bool result as a single byte when this override is called across an
        /// unmanaged boundary.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetAllowKeyModeSwitching DisableSwitch = new CCommandSetAllowKeyModeSwitching();
            DisableSwitch.bAllowKeyModeSwitching = false;
            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(DisableSwitch);
            control.RunCommandBatch(commandBatch);
            return true;
        }
    }
}
