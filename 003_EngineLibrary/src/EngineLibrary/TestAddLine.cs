/*
 * Adds a line object to scene node 0 on layer 0 through a one-command batch.
 */
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;

namespace EngineLibrary
{
    [RCScript]
    public class TestAddLine : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandAddLineToSceneNode addLine = new CCommandAddLineToSceneNode();
            // Both end_pt and start_pt are set to (0, 0, 0), so the line has zero length; end_pt
            // gets a new Vector, while start_pt's components are written in place.
            ELDENIA.Arena3D.Design.Vector end = new ELDENIA.Arena3D.Design.Vector();
            end.X = 0.0;
            end.Y = 0.0;
            end.Z = 0.0;
            addLine.end_pt = end;
            addLine.layerId = 0;
            addLine.start_pt.X = 0.0;
            addLine.start_pt.Y = 0.0;
            addLine.start_pt.Z = 0.0;
            addLine.nodeID = 0;
            addLine.objectType = EDT_GO_TYPE.EDT_GO_LINE;

            CCommandBatch commandBatch = new CCommandBatch();

            commandBatch.AddCommandToList(addLine);

            control.RunCommandBatch(commandBatch);

            

            return true;
        }
    }
}
