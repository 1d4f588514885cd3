/*
 * Turns event response mode on by sending a single CCommandSetEventResponseMode with
 * bEventResponseMode true; TurnOffSplitMode sends the same command with false.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;

namespace EngineLibrary
{
    [RCScript]
    public class SetResponseMode : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            
            CCommandSetEventResponseMode SetEventResponse = new CCommandSetEventResponseMode();
            // SetSplitMode sends this same true setting, but batched after its split command.
            SetEventResponse.bEventResponseMode = true;

            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(SetEventResponse);
            control.RunCommandBatch(commandBatch);
            return true;
        }
    }
}
