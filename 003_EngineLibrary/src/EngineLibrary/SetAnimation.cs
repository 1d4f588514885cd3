/*
 * Sends one command that plays a looping animation on mesh 0 of scene node 2, from frame 705 to
 * frame 740 at speed 1.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;

namespace EngineLibrary
{
    [RCScript]
    public class SetAnimation : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetMeshAnimation cSetMeshAnim = new CCommandSetMeshAnimation();

            // The start and end frames sit 740 - 705 = 35 frames apart.
            cSetMeshAnim.startFrame = 705;
            cSetMeshAnim.endFrame = 740;
            cSetMeshAnim.nodeID = 2;
            cSetMeshAnim.meshId = 0;
            cSetMeshAnim.loop = true;
            cSetMeshAnim.speed = 1;
            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(cSetMeshAnim);
            control.RunCommandBatch(commandBatch);
            return true;
        }

    }
}
