/*
 * Hides two parts of scene node 0 in one batch: a single visibility command carries a list of
 * entries, each naming a part by type and index and setting it invisible.
 */
using System.Collections.Generic;
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;

namespace EngineLibrary
{
    [RCScript]
    public class Hide2ndMesh1stBMP : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetVisibilityOfNodeItems ssvsParams = new CCommandSetVisibilityOfNodeItems();
            ssvsParams.nodeID = 0;
            // The list has to be created before the Add calls below; each entry's partIndex is
            // read together with its typeOfPart, so the two entries can use different indices.
            ssvsParams.nodeItemsList = new System.Collections.Generic.List<CNodeItemVisibility>();

            CNodeItemVisibility nodeItemVisibilityMesh = new CNodeItemVisibility();
            // Index 1 of the mesh type, paired below with index 0 of the bitmap type.
            nodeItemVisibilityMesh.partIndex = 1;
            nodeItemVisibilityMesh.typeOfPart = EDT_GO_TYPE.EDT_GO_MESH;
            nodeItemVisibilityMesh.visible = false;
            ssvsParams.nodeItemsList.Add(nodeItemVisibilityMesh);

            CNodeItemVisibility nodeItemVisibilityBmp = new CNodeItemVisibility();
            nodeItemVisibilityBmp.partIndex = 0;
            nodeItemVisibilityBmp.typeOfPart = EDT_GO_TYPE.EDT_GO_BITMAP;
            nodeItemVisibilityBmp.visible = false;
            ssvsParams.nodeItemsList.Add(nodeItemVisibilityBmp);
            
            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(ssvsParams);
            control.RunCommandBatch(commandBatch);
            return true;
        }
    }
}
