/*
 * Adds two white point lights to the scene in one batch, both 6000 units from the origin with a
 * 6500 radius, the first also carrying a yellow ambient colour and a fall-off of 100.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;
using System.Drawing;

namespace EngineLibrary
{
    [RCScript]
    public class SetDefaultLights : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            // Each CCommandAddLightSceneNode is built with the control passed in, unlike the
            // camera and split commands in the other scripts, which take no constructor argument.
            CCommandAddLightSceneNode lightSceneNode1 = new CCommandAddLightSceneNode(control);
            CCommandAddLightSceneNode lightSceneNode2 = new CCommandAddLightSceneNode(control);
            CCommandAddLightSceneNode lightSceneNode3 = new CCommandAddLightSceneNode(control);
            CCommandAddLightSceneNode lightSceneNode4 = new CCommandAddLightSceneNode(control);

            // Light 1 at (-4000, 2000, 4000) is sqrt(16e6 + 4e6 + 16e6) = 6000 units from the
            // origin, inside its 6500 radius.
            Vector position1 = new Vector();
            position1.X = -4000;
            position1.Y = 2000;
            position1.Z = 4000;
            lightSceneNode1.position = position1;
            lightSceneNode1.radius = 6500;
            lightSceneNode1.color = Color.White;
            lightSceneNode1.lightType = EnumLightType.LT_POINT;
            lightSceneNode1.AmbientColorLight = Color.Yellow;
            Vector Attenuation = new Vector();
            Attenuation.X = 10;
            Attenuation.Y = 5;
            Attenuation.Z = 0;
            // Light 2 below sets neither FallOff nor an ambient colour.
            lightSceneNode1.FallOff = 100;
            lightSceneNode1.rotation = new Vector();

            // Light 2 swaps light 1's X and Y, giving (2000, -4000, 4000), so it is also 6000
            // units out with the same radius and colour.
            Vector position2 = new Vector();
            position2.X = 2000;
            position2.Y = -4000;
            position2.Z = 4000;
            lightSceneNode2.position = position2;
            lightSceneNode2.radius = 6500;
            lightSceneNode2.color = Color.White;
            lightSceneNode2.lightType = EnumLightType.LT_POINT;

            lightSceneNode3.lightType = EnumLightType.LT_DIRECTIONAL;
            Vector rotation = new Vector();
            rotation.X = 45;
            rotation.Y = 0;
            rotation.Z = 45;
            lightSceneNode3.rotation = rotation;
            lightSceneNode3.color = Color.Green;
            lightSceneNode3.radius = 5000;
            Vector position3 = new Vector();
            position3.X = -1000;
            position3.Y = -1000;
            position3.Z = 1000;
            lightSceneNode3.position = position3;

            lightSceneNode4.lightType = EnumLightType.LT_SPOT;
            Vector position4 = new Vector();
            position4.X = 1000;
            position4.Y = 1000;
            position4.Z = -1000;

            lightSceneNode4.position = position4;
            lightSceneNode4.color = Color.FromArgb(200, 0, 200);
            lightSceneNode4.radius = 7000;

            // The batch holds light 1 and then light 2, and is run before true is returned.
            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(lightSceneNode1);
            commandBatch.AddCommandToList(lightSceneNode2);
            control.RunCommandBatch(commandBatch);


            return true;
        }
    }
}
