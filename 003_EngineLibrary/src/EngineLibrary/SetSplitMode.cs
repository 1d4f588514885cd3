/*
 * Turns split mode on at 60 percent and event response mode on, with both commands in one batch
 * and the split command first.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;

namespace EngineLibrary
{
    [RCScript]
    public class SetSplitMode : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetSplitMode SetSplitMode = new CCommandSetSplitMode();
            SetSplitMode.bSetSplit = true;
            // bVertical is never written here, so the split direction is whatever the command
            // holds by default; SetHorizontalSplitMode sets it to false explicitly.
            SetSplitMode.splitPercentage = 60;

            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(SetSplitMode);
            CCommandSetEventResponseMode SetEventResponse = new CCommandSetEventResponseMode();
            SetEventResponse.bEventResponseMode = true;
            commandBatch.AddCommandToList(SetEventResponse);
            control.RunCommandBatch(commandBatch);
            return true;
        }
    }
}
