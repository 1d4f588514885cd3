/*
 * Same first-person setup as the lower-window script, but on camera 0 and with FOV set to 170;
 * both send a single CCommandSetCamera in its own batch.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;

namespace EngineLibrary
{
    [RCScript]
    public class SetFirstPersonForUpperWindow : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetCamera cameraAttributes = new CCommandSetCamera();
            cameraAttributes.cameraFar = 10000;
            cameraAttributes.cameraNear = 1;
            // cameraIndex 0 is what separates this from the lower-window script, which writes
            // index 1.
            cameraAttributes.cameraIndex = 0;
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
            // No other script in this set writes FOV; the rest leave it as the command holds it.
            cameraAttributes.FOV = 170;

            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(cameraAttributes);
            control.RunCommandBatch(commandBatch);

            return true;
        }
    }
}
