/*
 * Checks the script classes against a live control. Each test runs one or more script objects'
 * ExecuteCommandBatch on the control. It then reads back the last command batch the control
 * received and the scene state the control built from it. xUnit makes a new test instance per
 * Fact, so every test gets its own control, disposed afterward, with no batches, nodes, lights or
 * cameras. AddNode puts nodes into the scene through an ordinary command batch, so scripts that
 * address nodes by index have targets.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Common.Scripting;
using EngineLibrary;
using Xunit;

namespace EngineLibrary.Scripts.Tests
{
    public class ScriptTests : IDisposable
    {
        /// <summary>
        /// The control is the only state the tests share with the scripts; it records each batch it
        /// runs and keeps the resulting scene.
        /// </summary>
        private readonly EngineLibraryControl control = new EngineLibraryControl();

        public void Dispose()
        {
            control.Dispose();
        }

        /// <summary>
        /// Compares each component with exact double equality, so it fits only values the scripts
        /// set literally, not values worked out by arithmetic.
        /// </summary>
        private static void AssertVector(double x, double y, double z, Vector v)
        {
            Assert.Equal(x, v.X);
            Assert.Equal(y, v.Y);
            Assert.Equal(z, v.Z);
        }

        [Fact]
        public void EveryRCScriptClassRunsOnTheControl()
        {
            // Finds script classes by the RC script attribute in the assembly holding
            // TestCommandScript; the cast below needs each one to derive from TestCommandScript
            // and have a parameterless constructor.
            List<Type> scripts = typeof(TestCommandScript).Assembly.GetTypes()
                .Where(t => t.GetCustomAttributes(typeof(RCScriptAttribute), false).Length > 0).ToList();
            // Pins the number of attributed classes, so adding or removing a script means changing
            // both this count and the batch count below.
            Assert.Equal(18, scripts.Count);
            foreach (Type type in scripts)
                Assert.True(((TestCommandScript)Activator.CreateInstance(type)).ExecuteCommandBatch(control), type.Name);
            // 18 scripts give 19 batches because SetComplexMultiview alone runs two, as its own
            // test shows.
            Assert.Equal(19, control.BatchCount);
        }

        [Fact]
        public void ClinicLightsAddThreeOfFourLightsAndAFirstPersonCamera()
        {
            new SetClinicModelLights().ExecuteCommandBatch(control);

            List<CCommand> commands = control.LastBatch.Commands;
            // Three light additions sit at indexes 0 to 2 and the camera comes last.
            Assert.Equal(4, commands.Count);
            Assert.IsType<CCommandSetCamera>(commands[3]);
            CCommandAddLightSceneNode third = (CCommandAddLightSceneNode)commands[2];
            Assert.Equal(4000, third.radius);
            Assert.True(third.bCastShadow);

            // light 4 is built but never added to the batch
            List<SceneNodeState> lights = control.Scene.Lights;
            Assert.Equal(3, lights.Count);
            Assert.All(lights, l => Assert.Equal(EnumLightType.LT_POINT, l.Light.Type));
            // Only the third light casts a shadow, matching bCastShadow on commands[2] above.
            Assert.Equal(new[] { false, false, true }, lights.Select(l => l.Light.CastShadow));
            AssertVector(-4000, 2000, 4000, lights[0].Position);
            Assert.Equal(Color.FromArgb(255, 90, 90, 90), lights[0].Light.AmbientColor);
            // The script's first-person camera takes slot 0 of the scene's cameras.
            CameraState camera = control.Scene.Cameras[0];
            Assert.Equal(CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON, camera.Type);
            AssertVector(-14, -270, 32, camera.Position);
        }

        [Fact]
        public void CameraPresetsSetTheUpperAndLowerWindowsCameras()
        {
            new SetMayaForUpperWindow().ExecuteCommandBatch(control);
            new SetFirstPersonForLowerWindow().ExecuteCommandBatch(control);
            CCommandSetCamera lower = (CCommandSetCamera)control.LastBatch.Commands.Single();
            // The lower window's camera is index 1 while the upper window's is index 0, which is
            // why two cameras exist after both presets.
            Assert.Equal(1u, lower.cameraIndex);

            Assert.Equal(2, control.Scene.Cameras.Count);
            Assert.Equal(CAMERA_TYPE.CAMERA_TYPE_MAYA, control.Scene.Cameras[0].Type);
            AssertVector(-20, -20, 20, control.Scene.Cameras[0].Position);
            Assert.Equal(CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON, control.Scene.Cameras[1].Type);

            // the upper-window first-person preset replaces the Maya camera of view 0
            new SetFirstPersonForUpperWindow().ExecuteCommandBatch(control);
            Assert.Equal(CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON, control.Scene.Cameras[0].Type);
            // The replacing camera keeps slot 0 and brings its own field of view of 170.
            Assert.Equal(170, control.Scene.Cameras[0].FOV);
        }

        [Fact]
        public void SplitModeTurnsOnWithEventResponseAndOffAgain()
        {
            new SetSplitMode().ExecuteCommandBatch(control);
            // Both commands come in one batch, split mode before event response.
            Assert.Equal(new[] { typeof(CCommandSetSplitMode), typeof(CCommandSetEventResponseMode) }, control.LastBatch.Commands.Select(c => c.GetType()));
            Assert.True(control.Scene.SplitMode);
            Assert.Equal(60, control.Scene.SplitPercentage);
            Assert.True(control.Scene.EventResponseMode);
            // Split mode gives two views, split at the 60 percent the script sets.
            Assert.Equal(2, control.Scene.ViewCount);

            new TurnOffSplitMode().ExecuteCommandBatch(control);
            Assert.False(control.Scene.SplitMode);
            Assert.False(control.Scene.EventResponseMode);
            // Turning split off also turns event response off and returns to one view.
            Assert.Equal(1, control.Scene.ViewCount);
        }

        [Fact]
        public void ComplexMultiviewRunsAnEmptyBatchThenNineViewsWithTheirCameras()
        {
            new SetComplexMultiview().ExecuteCommandBatch(control);

            // The control is fresh, so a count of 2 means this script ran two batches; LastBatch
            // is the second, which holds the layout.
            Assert.Equal(2, control.BatchCount);
            CCommandSetMultiviewMode layout = (CCommandSetMultiviewMode)control.LastBatch.Commands[0];
            Assert.Equal(9, layout.viewFractionRects.Count);
            Assert.Equal(9, control.Scene.ViewCount);
            Assert.Equal(7, control.Scene.SplitterThickness);
            CFractionRectangle last = control.Scene.ViewRects[8];
            // The ninth rectangle is the lower-right area from x 0.5 to 1 and y 0.75 to 1, in
            // fractions of the window.
            Assert.Equal(new[] { 0.5, 0.75, 1, 1 }, new[] { last.left, last.top, last.right, last.bottom });
            Assert.Equal(CAMERA_TYPE.CAMERA_TYPE_MAYA, control.Scene.Cameras[1].Type);
            Assert.Equal(CAMERA_TYPE.CAMERA_TYPE_ORTHO, control.Scene.Cameras[2].Type);
            // Each view gets its own camera type; view 2's orthographic camera has a width of 600.
            Assert.Equal(600, control.Scene.Cameras[2].Width);
        }

        [Fact]
        public void InputModeScriptsSwitchKeyModeSwitchingAndEventResponse()
        {
            new EnableModeKeySwitch().ExecuteCommandBatch(control);
            Assert.True(control.Scene.AllowKeyModeSwitching);
            new DisableModeKeySwitch().ExecuteCommandBatch(control);
            Assert.False(control.Scene.AllowKeyModeSwitching);

            new SetResponseMode().ExecuteCommandBatch(control);
            Assert.IsType<CCommandSetEventResponseMode>(control.LastBatch.Commands.Single());
            Assert.True(control.Scene.EventResponseMode);
            // Unlike SetSplitMode, this script turns event response on without split mode.
            Assert.False(control.Scene.SplitMode);
        }

        /// <summary>
        /// Adds one scene node with the given numbers of empty meshes and bitmaps through its own
        /// one-command batch, so the control applies it as it would a script's; nodes are indexed
        /// in call order and each call adds one to BatchCount.
        /// </summary>
        private void AddNode(int meshes, int bitmaps)
        {
            CCommandAddSceneNode add = new CCommandAddSceneNode(control);
            add.nodeStructure = new CNodeStructure();
            for (int i = 0; i < meshes; i++)
                add.nodeStructure.Meshes.Add(new CMesh());
            for (int i = 0; i < bitmaps; i++)
                add.nodeStructure.Bitmaps.Add(new CBitmap());
            CCommandBatch batch = new CCommandBatch();
            batch.AddCommandToList(add);
            control.RunCommandBatch(batch);
        }

        [Fact]
        public void ContentScriptsWorkOnTheNodesTheyName()
        {
            // Node 0 needs two meshes and a bitmap because the script hides mesh index 1 and
            // bitmap index 0; the other two nodes make index 2 exist for SetAnimation.
            AddNode(2, 1);
            AddNode(1, 0);
            AddNode(1, 0);

            new Hide2ndMesh1stBMP().ExecuteCommandBatch(control);
            SceneNodeState node0 = control.Scene.Nodes[0];
            Assert.True(node0.IsItemVisible(EDT_GO_TYPE.EDT_GO_MESH, 0));
            Assert.False(node0.IsItemVisible(EDT_GO_TYPE.EDT_GO_MESH, 1));
            Assert.False(node0.IsItemVisible(EDT_GO_TYPE.EDT_GO_BITMAP, 0));

            new TestAddLine().ExecuteCommandBatch(control);
            // Single also checks that exactly one line was added, running from the origin to the
            // origin.
            CLine line = node0.Structure.Lines.Single();
            AssertVector(0, 0, 0, line.Start);
            AssertVector(0, 0, 0, line.End);

            new SetAnimation().ExecuteCommandBatch(control);
            MeshAnimationState animation = control.Scene.Nodes[2].Animation;
            Assert.Equal(705, animation.StartFrame);
            Assert.Equal(740, animation.EndFrame);
            Assert.True(animation.Loop);
            // Node 1 keeps a null animation, showing the script changes only node 2.
            Assert.Null(control.Scene.Nodes[1].Animation);
        }
    }
}
