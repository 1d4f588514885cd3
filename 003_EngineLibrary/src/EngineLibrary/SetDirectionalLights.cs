/*
 * Adds three equal grey (80, 80, 80) directional lights in one batch, differing only in their
 * rotation about X: -90, 0 and -180. Each is created, configured and added to the batch in turn,
 * and the batch is run once all three are in.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;
using System.Drawing;

namespace EngineLibrary
{
    [RCScript]
    public class SetDirectionalLights : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            //bottom light
            CCommandAddLightSceneNode LightSceneNode3 = new CCommandAddLightSceneNode(control);
            // Each light gets a zero position and a fresh rotation Vector before its components
            // are written, so the three lights never share a Vector instance.
            LightSceneNode3.color = (Color)Color.FromArgb(255, 80, 80, 80);
            LightSceneNode3.lightType = EnumLightType.LT_DIRECTIONAL;
            LightSceneNode3.position = new Vector();
            LightSceneNode3.rotation = new Vector();
            LightSceneNode3.rotation.X = -90;
            LightSceneNode3.rotation.Y = 0;
            LightSceneNode3.rotation.Z = 0;


            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(LightSceneNode3);


            CCommandAddLightSceneNode LightSceneNode2 = new CCommandAddLightSceneNode(control);

            LightSceneNode2.color = (Color)Color.FromArgb(255, 80, 80, 80);
            LightSceneNode2.lightType = EnumLightType.LT_DIRECTIONAL;
            LightSceneNode2.position = new Vector();
            LightSceneNode2.rotation = new Vector();
            // The middle light of the batch keeps an all-zero rotation.
            LightSceneNode2.rotation.X = 0;
            LightSceneNode2.rotation.Y = 0;
            LightSceneNode2.rotation.Z = 0;

            commandBatch.AddCommandToList(LightSceneNode2);

            //Top light
            CCommandAddLightSceneNode LightSceneNode = new CCommandAddLightSceneNode(control);


            LightSceneNode.color = (Color)Color.FromArgb(255, 80, 80, 80);
            LightSceneNode.lightType = EnumLightType.LT_DIRECTIONAL;
            LightSceneNode.position = new Vector();

            LightSceneNode.rotation = new Vector();
            // -180 about X is half a turn, against -90 for the first light in the batch.
            LightSceneNode.rotation.X = -180;
            LightSceneNode.rotation.Y = 0;
            LightSceneNode.rotation.Z = 0;

            commandBatch.AddCommandToList(LightSceneNode);

            control.RunCommandBatch(commandBatch);

            return true;
        }
    }
}
