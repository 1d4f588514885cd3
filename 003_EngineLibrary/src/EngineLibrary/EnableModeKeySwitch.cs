/*
 * Sends one batch whose only command sets bAllowKeyModeSwitching to true, turning key-driven mode
 * switching back on; DisableModeKeySwitch sends the same command with false.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Common.Scripting;

namespace EngineLibrary
{
    [RCScript]
    public class EnableModeKeySwitch : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetAllowKeyModeSwitching EnableSwitch = new CCommandSetAllowKeyModeSwitching();
            EnableSwitch.bAllowKeyModeSwitching = true;
            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(EnableSwitch);
            control.RunCommandBatch(commandBatch);
            // Returns true as soon as RunCommandBatch returns; no batch result is checked here.
            return true;
        }
    }
}
