/*
 * Switches camera 0 to the Maya camera type in a one-command batch; every other setting matches
 * SetMayaForLowerWindow, which targets camera 1.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;

namespace EngineLibrary
{
    [RCScript]
    public class SetMayaForUpperWindow : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetCamera cameraAttributes = new CCommandSetCamera();
            cameraAttributes.cameraFar = 10000;
            cameraAttributes.cameraNear = 1;
            cameraAttributes.cameraIndex = 0;
            cameraAttributes.cameraType = CAMERA_TYPE.CAMERA_TYPE_MAYA;
            cameraAttributes.cameraWidth = 0;

            // The position (-20, -20, 20) is sqrt(1200) ≈ 34.6 units from the origin target, much
            // nearer than the (-100, -100, 100) used by the first-person scripts.
            cameraAttributes.position = new Vector();
            cameraAttributes.position.X = -20;
            cameraAttributes.position.Y = -20;
            cameraAttributes.position.Z = 20;
            cameraAttributes.target = new Vector();
            cameraAttributes.target.X = 0;
            cameraAttributes.target.Y = 0;
            cameraAttributes.target.Z = 0;
            // Negative rotationSpeed with a positive translationSpeed of equal size, 1500;
            // zoomSpeed 200 and Zoom 10 are likewise set only for Maya-type cameras here.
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
