/*
 * Reverses SetSplitMode in one batch: split mode off with percentage 0, then event response mode
 * off, in the same order SetSplitMode turned them on.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;

namespace EngineLibrary
{
    [RCScript]
    public class TurnOffSplitMode : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetSplitMode SetSplitMode = new CCommandSetSplitMode();
            SetSplitMode.bSetSplit = false;
            // splitPercentage goes out as 0 with bSetSplit false, instead of the 50 or 60 that the
            // enabling scripts send.
            SetSplitMode.splitPercentage = 0;

            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(SetSplitMode);
            CCommandSetEventResponseMode SetEventResponse = new CCommandSetEventResponseMode();
            SetEventResponse.bEventResponseMode = false;
            commandBatch.AddCommandToList(SetEventResponse);
            control.RunCommandBatch(commandBatch);
            return true;
        }
    }
}
