/*
 * Switches camera 1 to the Maya camera type through one batched CCommandSetCamera, with position
 * (-20, -20, 20), target at the origin and the same remaining settings as SetMayaForUpperWindow,
 * which differs only in using camera 0.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;

namespace EngineLibrary
{
    [RCScript]
    public class SetMayaForLowerWindow : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetCamera cameraAttributes = new CCommandSetCamera();
            cameraAttributes.cameraFar = 10000;
            cameraAttributes.cameraNear = 1;
            cameraAttributes.cameraIndex = 1;
            cameraAttributes.cameraType = CAMERA_TYPE.CAMERA_TYPE_MAYA;
            cameraAttributes.cameraWidth = 0;

            cameraAttributes.position = new Vector();
            cameraAttributes.position.X = -20;
            cameraAttributes.position.Y = -20;
            cameraAttributes.position.Z = 20;
            cameraAttributes.target = new Vector();
            cameraAttributes.target.X = 0;
            cameraAttributes.target.Y = 0;
            cameraAttributes.target.Z = 0;
            // rotationSpeed is negative while translationSpeed has the same magnitude, 1500, but
            // positive; SetComplexMultiview uses exactly these values, with rotationX 75 and Zoom
            // 10, for its index 1 camera.
            cameraAttributes.rotationSpeed = -1500;
            cameraAttributes.zoomSpeed = 200;
            cameraAttributes.translationSpeed = 1500;
            cameraAttributes.rotationX = 75;
            cameraAttributes.Zoom = 10;

            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(cameraAttributes);
            control.RunCommandBatch(commandBatch);
            return true;

        }
    }
}
