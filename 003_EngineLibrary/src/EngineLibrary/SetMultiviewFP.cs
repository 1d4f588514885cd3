/*
 * Splits the view into three panes and gives each a first-person camera aimed at the origin. The
 * CCommandSetMultiviewMode with its three rectangles goes into the batch first, then camera
 * indices 0, 1 and 2 follow, and the whole batch is run once.
 */
using System.Collections.Generic;
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;

namespace EngineLibrary
{
    [RCScript]
    public class SetMultiviewFP : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            CCommandSetMultiviewMode multiviewMode = new CCommandSetMultiviewMode();
            multiviewMode.splitterThickness = 7;
            // Edges lie between 0 and 1 with top smaller than bottom: pane 1 takes the left half
            // at full height, and the right half is split at 0.5 into pane 2 (y 0.5–1) and pane 3
            // (y 0–0.5), so areas 0.5 + 0.25 + 0.25 cover the whole view.
            multiviewMode.viewFractionRects = new List<CFractionRectangle>();
            CFractionRectangle viewFractionRect1 = new CFractionRectangle();
            viewFractionRect1.left = 0;
            viewFractionRect1.top = 0;
            viewFractionRect1.right = 0.5;
            viewFractionRect1.bottom = 1;
            multiviewMode.viewFractionRects.Add(viewFractionRect1);
            CFractionRectangle viewFractionRect2 = new CFractionRectangle();
            viewFractionRect2.left = 0.5;
            viewFractionRect2.top = 0.5;
            viewFractionRect2.right = 1;
            viewFractionRect2.bottom = 1;
            multiviewMode.viewFractionRects.Add(viewFractionRect2);
            CFractionRectangle viewFractionRect3 = new CFractionRectangle();
            viewFractionRect3.left = 0.5;
            viewFractionRect3.top = 0;
            viewFractionRect3.right = 1;
            viewFractionRect3.bottom = 0.5;
            multiviewMode.viewFractionRects.Add(viewFractionRect3);
            // The batch is created after the layout list is complete, and the layout command is
            // its first entry, ahead of every camera.
            CCommandBatch commandBatch = new CCommandBatch();
            commandBatch.AddCommandToList(multiviewMode);

            //set camera by using SetCameraAttributes.
            CCommandSetCamera cameraAttributes3 = new CCommandSetCamera();
            // All three cameras share near 1, far 10000, cameraWidth 0 and an origin target; only
            // position and index differ.
            cameraAttributes3.cameraFar = 10000;
            cameraAttributes3.cameraNear = 1;
            // Despite the variable name, this is index 0, at (-300, -300, 300), sqrt(270000) ≈ 520
            // units from the origin.
            cameraAttributes3.cameraIndex = 0;
            cameraAttributes3.cameraType = CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON;
            cameraAttributes3.cameraWidth = 0;
            cameraAttributes3.position = new Vector();
            cameraAttributes3.position.X = -300;
            cameraAttributes3.position.Y = -300;
            cameraAttributes3.position.Z = 300;
            cameraAttributes3.target = new Vector();
            cameraAttributes3.target.X = 0;
            cameraAttributes3.target.Y = 0;
            cameraAttributes3.target.Z = 0;
            commandBatch.AddCommandToList(cameraAttributes3);

            CCommandSetCamera cameraAttributes1 = new CCommandSetCamera();
            cameraAttributes1.cameraFar = 10000;
            cameraAttributes1.cameraNear = 1;
            // Indices 1 and 2 sit at (200, -200, 200) and (200, 200, 200), differing only in the
            // sign of Y, each sqrt(120000) ≈ 346 units out.
            cameraAttributes1.cameraIndex = 1;
            cameraAttributes1.cameraType = CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON;
            cameraAttributes1.cameraWidth = 0;
            cameraAttributes1.position = new Vector();
            cameraAttributes1.position.X = 200;
            cameraAttributes1.position.Y = -200;
            cameraAttributes1.position.Z = 200;
            cameraAttributes1.target = new Vector();
            cameraAttributes1.target.X = 0;
            cameraAttributes1.target.Y = 0;
            cameraAttributes1.target.Z = 0;
            commandBatch.AddCommandToList(cameraAttributes1);

            CCommandSetCamera cameraAttributes2 = new CCommandSetCamera();
            cameraAttributes2.cameraFar = 10000;
            cameraAttributes2.cameraNear = 1;
            cameraAttributes2.cameraIndex = 2;
            cameraAttributes2.cameraType = CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON;
            cameraAttributes2.cameraWidth = 0;
            cameraAttributes2.position = new Vector();
            cameraAttributes2.position.X = 200;
            cameraAttributes2.position.Y = 200;
            cameraAttributes2.position.Z = 200;
            cameraAttributes2.target = new Vector();
            cameraAttributes2.target.X = 0;
            cameraAttributes2.target.Y = 0;
            cameraAttributes2.target.Z = 0;
            commandBatch.AddCommandToList(cameraAttributes2);

            // True is returned without checking what RunCommandBatch did.
            control.RunCommandBatch(commandBatch);
            return true;
        }
    }
}
