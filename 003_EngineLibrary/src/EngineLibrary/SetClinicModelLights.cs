/*
 * Sets up lighting and a viewpoint in one batch: three grey point lights of different strengths
 * are added, then camera 0 is placed as a first-person camera looking at the origin. The three
 * lights and the camera are queued into the same CCommandBatch, which is run at the end, so the
 * engine receives them together in the order they were added.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;
using System.Drawing;

namespace EngineLibrary
{
    [RCScript]
    public class SetClinicModelLights : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            //1
            CCommandAddLightSceneNode lightSceneNode1 = new CCommandAddLightSceneNode(control);
            //2
            CCommandAddLightSceneNode lightSceneNode2 = new CCommandAddLightSceneNode(control);
            //4
            CCommandAddLightSceneNode lightSceneNode4 = new CCommandAddLightSceneNode(control);
            //3
            CCommandAddLightSceneNode lightSceneNode3 = new CCommandAddLightSceneNode(control);
            

            // Light 1 sits at (-4000, 2000, 4000), which is sqrt(16e6 + 4e6 + 16e6) = 6000 units
            // from the origin, inside its 6500 radius; it also gets a slightly brighter grey
            // ambient colour (90 against 70) and a zero rotation.
            Vector position1 = new Vector();
            position1.X = -4000;
            position1.Y = 2000;
            position1.Z = 4000;
            lightSceneNode1.position = position1;
            lightSceneNode1.radius = 6500;
            lightSceneNode1.color = Color.FromArgb(255, 70, 70, 70);
            lightSceneNode1.lightType = EnumLightType.LT_POINT;
            lightSceneNode1.AmbientColorLight = Color.FromArgb(255, 90,90, 90);
            lightSceneNode1.rotation = new Vector();

            // Light 2 is light 1 with X and Y swapped, so it is also 6000 units from the origin
            // with the same radius, and a little brighter at grey 80.
            Vector position2 = new Vector();
            position2.X = 2000;
            position2.Y = -4000;
            position2.Z = 4000;
            lightSceneNode2.position = position2;
            lightSceneNode2.radius = 6500;
            lightSceneNode2.color = Color.FromArgb(255,80,80,80);
            lightSceneNode2.lightType = EnumLightType.LT_POINT;

            lightSceneNode4.lightType = EnumLightType.LT_POINT;
            Vector position4 = new Vector();
            position4.X = 0;
            position4.Y = 0;
            position4.Z = 0;
            lightSceneNode4.position = position4;
            lightSceneNode4.radius = 5000;
            lightSceneNode4.color = Color.FromArgb(255,80,80, 80);

            lightSceneNode3.lightType = EnumLightType.LT_POINT;

            // Light 3 is the dimmest (grey 25) and the one with shadow casting on; at (3000, 1000,
            // 1500) it is sqrt(12.25e6) = 3500 units from the origin, within its 4000 radius.
            Vector position3 = new Vector();
            position3.X = 3000;
            position3.Y = 1000;
            position3.Z = 1500;
            lightSceneNode3.position = position3;
            lightSceneNode3.radius = 4000;
            lightSceneNode3.color = Color.FromArgb(255, 25, 25, 25);
            lightSceneNode3.bCastShadow = true;

            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(lightSceneNode1);
            commandBatch.AddCommandToList(lightSceneNode2);
            commandBatch.AddCommandToList(lightSceneNode3);
            
            //set camera by using CCommandSetCamera.

            CCommandSetCamera cameraAttributes1 = new CCommandSetCamera();
            // Camera 0 with near 1 and far 10000; from (-14, -270, 32) its target at the origin is
            // about 272 units away, well inside the far plane.
            cameraAttributes1.cameraFar = 10000;
            cameraAttributes1.cameraNear = 1;
            cameraAttributes1.cameraIndex = 0;
            cameraAttributes1.cameraType = CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON;
            cameraAttributes1.cameraWidth = 0;
            cameraAttributes1.position = new Vector();
            cameraAttributes1.position.X = -14;
            cameraAttributes1.position.Y = -270;
            cameraAttributes1.position.Z = 32;
            cameraAttributes1.target = new Vector();
            cameraAttributes1.target.X = 0;
            cameraAttributes1.target.Y = 0;
            cameraAttributes1.target.Z = 0;

            commandBatch.AddCommandToList(cameraAttributes1);

            control.RunCommandBatch(commandBatch);
            return true;

        }
    }
}
