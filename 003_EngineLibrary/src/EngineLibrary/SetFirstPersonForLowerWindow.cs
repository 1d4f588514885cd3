/*
 * Puts camera 1 into first-person mode at (-100, -100, 100), aimed at the origin, through one
 * batched CCommandSetCamera; SetFirstPersonForUpperWindow does the same for camera 0 and also sets
 * FOV.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;

namespace EngineLibrary
{
    [RCScript]
    public class SetFirstPersonForLowerWindow : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetCamera cameraAttributes = new CCommandSetCamera();
            // Far 10000 is 10000 times near 1; from (-100, -100, 100) the origin target is
            // sqrt(30000) ≈ 173 units away, well within that range.
            cameraAttributes.cameraFar = 10000;
            cameraAttributes.cameraNear = 1;
            cameraAttributes.cameraIndex = 1;
            cameraAttributes.cameraType = CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON;
            cameraAttributes.cameraWidth = 0;
            cameraAttributes.position = new Vector();
            cameraAttributes.position.X = -100;
            cameraAttributes.position.Y = -100;
            cameraAttributes.position.Z = 100;
            cameraAttributes.target = new Vector();
            cameraAttributes.target.X = 0;
            cameraAttributes.target.Y = 0;
            cameraAttributes.target.Z = 0;

            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(cameraAttributes);
            control.RunCommandBatch(commandBatch);

            return true;
        }
    }
}
