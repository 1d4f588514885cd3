/*
 * Turns split mode on at 50 percent with bVertical false, in a one-command batch.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;

namespace EngineLibrary
{
    [RCScript]
    public class SetHorizontalSplitMode : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetSplitMode SetSplitMode = new CCommandSetSplitMode();
            SetSplitMode.bSetSplit = true;
            // 50 divides the view evenly; SetSplitMode uses 60 and leaves bVertical unset, while
            // TurnOffSplitMode sends 0 with bSetSplit false.
            SetSplitMode.splitPercentage = 50;
            SetSplitMode.bVertical = false;
            

            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(SetSplitMode);
            control.RunCommandBatch(commandBatch);
            return true;
        }
    }
}
