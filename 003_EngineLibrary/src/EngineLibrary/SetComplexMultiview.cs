/*
 * Splits the view into nine panes and gives each a camera. A CCommandSetMultiviewMode receives
 * nine fractional rectangles with a splitter thickness of 7, and nine CCommandSetCamera commands
 * follow with cameraIndex 0 through 8, mixing first-person, Maya and orthographic types. The
 * layout command precedes all the cameras in the batch, which is run at the end.
 */
using System.Collections.Generic;
using System.Runtime.InteropServices;
using ELDENIA.DataStore.Common.Scripting;
using ELDENIA.Arena3D.Design;
using EngineLibrary;

namespace EngineLibrary
{
    [RCScript]
    public class SetComplexMultiview : TestCommandScript
    {
        [return: MarshalAs(UnmanagedType.U1)]
        public override bool ExecuteCommandBatch(EngineLibraryControl control)
        {
            // splitterThickness is one value for the whole layout, not per rectangle.
            CCommandSetMultiviewMode multiviewMode = new CCommandSetMultiviewMode();
            multiviewMode.splitterThickness = 7;
            // Every rectangle edge lies between 0 and 1, with top smaller than bottom in each
            // entry. The top half (0 to 0.5) is cut into three columns at 0.33 and 0.66, and the
            // left and right columns are each split again at 0.25, giving five panes there.
            multiviewMode.viewFractionRects = new List<CFractionRectangle>();
            CFractionRectangle viewFractionRect1 = new CFractionRectangle();
            viewFractionRect1.left = 0;
            viewFractionRect1.top = 0;
            viewFractionRect1.right = 0.33;
            viewFractionRect1.bottom = 0.25;
            multiviewMode.viewFractionRects.Add(viewFractionRect1);
            CFractionRectangle viewFractionRect2 = new CFractionRectangle();
            viewFractionRect2.left = 0;
            viewFractionRect2.top = 0.25;
            viewFractionRect2.right = 0.33;
            viewFractionRect2.bottom = 0.5;
            multiviewMode.viewFractionRects.Add(viewFractionRect2);
            CFractionRectangle viewFractionRect3 = new CFractionRectangle();
            // The middle column stays whole, 0.33 wide by 0.5 tall, so its area 0.165 equals the
            // two stacked left panes together (2 × 0.33 × 0.25).
            viewFractionRect3.left = 0.33;
            viewFractionRect3.top = 0.0;
            viewFractionRect3.right = 0.66;
            viewFractionRect3.bottom = 0.5;
            multiviewMode.viewFractionRects.Add(viewFractionRect3);

            CCommandBatch commandBatch = new CCommandBatch();
            control.RunCommandBatch(commandBatch);
            // The right column repeats the left column's split at 0.25: pane 4 covers x 0.66–1, y
            // 0–0.25, and pane 5 covers the same x range at y 0.25–0.5.
            CFractionRectangle viewFractionRect4 = new CFractionRectangle();
            viewFractionRect4.left = 0.66;
            viewFractionRect4.top = 0;
            viewFractionRect4.right = 1;
            viewFractionRect4.bottom = 0.25;
            multiviewMode.viewFractionRects.Add(viewFractionRect4);
            CFractionRectangle viewFractionRect5 = new CFractionRectangle();
            viewFractionRect5.left = 0.66;
            viewFractionRect5.top = 0.25;
            viewFractionRect5.right = 1;
            viewFractionRect5.bottom = 0.5;
            multiviewMode.viewFractionRects.Add(viewFractionRect5);
            // The bottom half (0.5 to 1) uses other column edges: two quarter-width, full-height
            // panes at 0–0.25 and 0.25–0.5, then a half-width column from 0.5 to 1 split at 0.75.
            CFractionRectangle viewFractionRect6 = new CFractionRectangle();
            viewFractionRect6.left = 0;
            viewFractionRect6.top = 0.5;
            viewFractionRect6.right = 0.25;
            viewFractionRect6.bottom = 1;
            multiviewMode.viewFractionRects.Add(viewFractionRect6);
            CFractionRectangle viewFractionRect7 = new CFractionRectangle();
            viewFractionRect7.left = 0.25;
            viewFractionRect7.top = 0.5;
            viewFractionRect7.right = 0.5;
            viewFractionRect7.bottom = 1;
            multiviewMode.viewFractionRects.Add(viewFractionRect7);
            // The areas add up to the whole view: top half 0.0825 + 0.0825 + 0.165 + 0.085 + 0.085
            // = 0.5, bottom half 4 × 0.125 = 0.5, and panes only share edges, so none overlap.
            CFractionRectangle viewFractionRect8 = new CFractionRectangle();
            viewFractionRect8.left = 0.5;
            viewFractionRect8.top = 0.5;
            viewFractionRect8.right = 1;
            viewFractionRect8.bottom = 0.75;
            multiviewMode.viewFractionRects.Add(viewFractionRect8);
            CFractionRectangle viewFractionRect9 = new CFractionRectangle();
            viewFractionRect9.left = 0.5;
            viewFractionRect9.top = 0.75;
            viewFractionRect9.right = 1;
            viewFractionRect9.bottom = 1;
            multiviewMode.viewFractionRects.Add(viewFractionRect9);
            // Added only after all nine rectangles are in its list, so the command carries the
            // full layout.
            commandBatch.AddCommandToList(multiviewMode);

            //set camera by using SetCameraAttributes.
            CCommandSetCamera cameraAttributes3 = new CCommandSetCamera();
            // Cameras are identified by cameraIndex, not by variable name: cameraAttributes3 is
            // index 0, cameraAttributes8 is index 2, and so on. All nine share near 1 and far
            // 10000.
            cameraAttributes3.cameraFar = 10000;
            cameraAttributes3.cameraNear = 1;
            // Index 0 is a first-person camera at (-300, -300, 300) aimed at the origin,
            // sqrt(270000) ≈ 520 units away.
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

            CCommandSetCamera cameraAttributes4 = new CCommandSetCamera();
            cameraAttributes4.cameraFar = 10000;
            cameraAttributes4.cameraNear = 1;
            // Index 1 is a Maya-type camera: its position stays a zero vector, and it sets
            // rotationSpeed -1500, zoomSpeed 200, translationSpeed 1500, rotationX 75 and Zoom 10,
            // the same values the single-window Maya scripts use.
            cameraAttributes4.cameraIndex = 1;
            cameraAttributes4.cameraType = CAMERA_TYPE.CAMERA_TYPE_MAYA;
            cameraAttributes4.cameraWidth = 0;
            cameraAttributes4.position = new Vector();
            cameraAttributes4.target = new Vector();
            cameraAttributes4.target.X = 0;
            cameraAttributes4.target.Y = 0;
            cameraAttributes4.target.Z = 0;
            cameraAttributes4.rotationSpeed = -1500;
            cameraAttributes4.zoomSpeed = 200;
            cameraAttributes4.translationSpeed = 1500;
            cameraAttributes4.rotationX = 75;
            cameraAttributes4.Zoom = 10;
            commandBatch.AddCommandToList(cameraAttributes4);

            CCommandSetCamera cameraAttributes8 = new CCommandSetCamera();
            cameraAttributes8.cameraFar = 10000;
            cameraAttributes8.cameraNear = 1;
            cameraAttributes8.cameraIndex = 2;
            cameraAttributes8.cameraType = CAMERA_TYPE.CAMERA_TYPE_ORTHO;
            // The orthographic cameras (indices 2 and 6) are the only ones with a non-zero
            // cameraWidth, 600; the other seven leave it 0. Both look straight down the Z axis at
            // the origin, index 2 from height 40 and index 6 from 60.
            cameraAttributes8.cameraWidth = 600;
            cameraAttributes8.position = new Vector();
            cameraAttributes8.position.X = 0;
            cameraAttributes8.position.Y = 0;
            cameraAttributes8.position.Z = 40;
            cameraAttributes8.target = new Vector();
            cameraAttributes8.target.X = 0;
            cameraAttributes8.target.Y = 0;
            cameraAttributes8.target.Z = 0;
            commandBatch.AddCommandToList(cameraAttributes8);

            CCommandSetCamera cameraAttributes1 = new CCommandSetCamera();
            cameraAttributes1.cameraFar = 10000;
            cameraAttributes1.cameraNear = 1;
            // Indices 3 and 4 are first-person cameras at (200, -200, 200) and (200, 200, 200),
            // differing only in the sign of Y, each sqrt(120000) ≈ 346 units from the origin.
            cameraAttributes1.cameraIndex = 3;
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
            cameraAttributes2.cameraIndex = 4;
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

            CCommandSetCamera cameraAttributes5 = new CCommandSetCamera();
            cameraAttributes5.cameraFar = 10000;
            cameraAttributes5.cameraNear = 1;
            // Index 5 is the second Maya-type camera; it matches index 1 except that it targets
            // (0, 100, 100) and uses Zoom 20.
            cameraAttributes5.cameraIndex = 5;
            cameraAttributes5.cameraType = CAMERA_TYPE.CAMERA_TYPE_MAYA;
            cameraAttributes5.cameraWidth = 0;
            cameraAttributes5.position = new Vector();
            cameraAttributes5.target = new Vector();
            cameraAttributes5.target.X = 0;
            cameraAttributes5.target.Y = 100;
            cameraAttributes5.target.Z = 100;
            cameraAttributes5.rotationSpeed = -1500;
            cameraAttributes5.zoomSpeed = 200;
            cameraAttributes5.translationSpeed = 1500;
            cameraAttributes5.rotationX = 75;
            cameraAttributes5.Zoom = 20;
            commandBatch.AddCommandToList(cameraAttributes5);

            CCommandSetCamera cameraAttributes6 = new CCommandSetCamera();
            cameraAttributes6.cameraFar = 10000;
            cameraAttributes6.cameraNear = 1;
            cameraAttributes6.cameraIndex = 6;
            cameraAttributes6.cameraType = CAMERA_TYPE.CAMERA_TYPE_ORTHO;
            cameraAttributes6.cameraWidth = 600;
            cameraAttributes6.position = new Vector();
            cameraAttributes6.position.X = 0;
            cameraAttributes6.position.Y = 0;
            cameraAttributes6.position.Z = 60;
            cameraAttributes6.target = new Vector();
            cameraAttributes6.target.X = 0;
            cameraAttributes6.target.Y = 0;
            cameraAttributes6.target.Z = 0;
            commandBatch.AddCommandToList(cameraAttributes6);

            CCommandSetCamera cameraAttributes7 = new CCommandSetCamera();
            cameraAttributes7.cameraFar = 10000;
            cameraAttributes7.cameraNear = 1;
            // Index 7 sits at (200, 0, 200) and looks at the origin, sqrt(80000) ≈ 283 units away.
            cameraAttributes7.cameraIndex = 7;
            cameraAttributes7.cameraType = CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON;
            cameraAttributes7.cameraWidth = 0;
            cameraAttributes7.position = new Vector();
            cameraAttributes7.position.X = 200;
            cameraAttributes7.position.Y = 0;
            cameraAttributes7.position.Z = 200;
            cameraAttributes7.target = new Vector();
            cameraAttributes7.target.X = 0;
            cameraAttributes7.target.Y = 0;
            cameraAttributes7.target.Z = 0;
            commandBatch.AddCommandToList(cameraAttributes7);

            CCommandSetCamera cameraAttributes9 = new CCommandSetCamera();
            cameraAttributes9.cameraFar = 10000;
            cameraAttributes9.cameraNear = 1;
            // Unlike the other first-person cameras, index 8 aims away from the origin: from (0,
            // 200, 200) toward (0, -200, 0), a view direction of (0, -400, -200).
            cameraAttributes9.cameraIndex = 8;
            cameraAttributes9.cameraType = CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON;
            cameraAttributes9.cameraWidth = 0;
            cameraAttributes9.position = new Vector();
            cameraAttributes9.position.X = 0;
            cameraAttributes9.position.Y = 200;
            cameraAttributes9.position.Z = 200;
            cameraAttributes9.target = new Vector();
            cameraAttributes9.target.X = 0;
            cameraAttributes9.target.Y = -200;
            cameraAttributes9.target.Z = 0;
            commandBatch.AddCommandToList(cameraAttributes9);

            // Runs the batch holding the layout and all nine cameras; true is returned without
            // checking any result.
            control.RunCommandBatch(commandBatch);
            return true;
        }
    }
}
