/*
 * Checks parts of the 3D package that the tests build directly, with no shell fixture: model
 * object names read from a playback file's tables through a service provider given the interpreter
 * itself, a split scene layout written into a view configuration and rebuilt in a second panel, a
 * thumbnail's XML read back, preview step values matched against the snapshot maker's masks,
 * validation texts taken from the message table, sub-state name splitting, and state text parsing.
 * Each test makes its own objects, and the one temporary file is deleted in a finally block.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.Arena.SimanDataProvider.Tests;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena3D.Design;
using EngineLibrary;
using Xunit;

namespace ELDENIA.Arena.UI.Tests
{
    public class PackageTests
    {
        /// <summary>The names scene objects bind to come from the model; for a playback file, its tables.</summary>
        [Fact]
        public void ModelNamesComeFromThePlaybackFileTables()
        {
            // A new GUID for the file name keeps repeated runs from sharing a file.
            string path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".pbf");
            BankPlayback.Write(false, 559).Save(path);
            // A fresh provider rather than the shared Instance, so disposing it in the finally
            // block leaves the shared one alone.
            ArenaServiceProvider asp = new ArenaServiceProvider();
            try
            {
                using (SimanPBFInterpreter engine = new SimanPBFInterpreter(path))
                {
                    // The provider is handed the interpreter directly instead of through
                    // StartSimulation, so the test starts and stops it itself.
                    asp.Engine = engine;
                    engine.Start();
                    // Polls every 10 ms until the interpreter's state lists a queue or 30 seconds
                    // pass; on timeout the loop falls through to the asserts instead of hanging.
                    System.DateTime end = System.DateTime.Now.AddSeconds(30);
                    while (engine.State.Queues.Count == 0 && System.DateTime.Now < end)
                        System.Threading.Thread.Sleep(10);
                    Assert.False(asp.IsSimulationStopped());
                    Assert.Equal(new[] { "Teller.Queue" }, asp.GetSimanObjectNameList(SimanObjectSpace.QueuesList));
                    Assert.Equal(new[] { "Lobby" }, asp.GetSimanObjectNameList(SimanObjectSpace.StoragesList));
                    Assert.Equal(new[] { "Teller" }, asp.GetSimanObjectNameList(SimanObjectSpace.ResourcesList));
                    // Station order is not fixed, so the names are sorted before comparing.
                    Assert.Equal(new[] { "Entrance", "Exit" }, asp.GetSimanObjectNameList(SimanObjectSpace.StationsList).OrderBy(n => n));
                    // The playback file has no model: no objects with properties.
                    Assert.Empty(asp.GetSimanObjectsList(SimanObjectSpace.LinksList));
                    // Stopping through the menu handler must make IsSimulationStopped true; the
                    // using block still disposes the interpreter afterwards.
                    asp.StopSimulationWithMenuHandler(null, EventArgs.Empty);
                    Assert.True(asp.IsSimulationStopped());
                }
            }
            finally
            {
                asp.Dispose();
                File.Delete(path);
            }
        }

        /// <summary>A split layout with a view in each half goes into the view configuration and back.</summary>
        [Fact]
        public void TheViewLayoutIsStoredAndReadBack()
        {
            ELDENIA.Arena3D.Design.Visualization viz = ELDENIA.Arena3D.Design.Visualization.CreateDocument();
            ViewConfig config = viz.SetSceneDesignScene().Config;
            using (Form form = new Form())
            {
                ScenePanel panel = new ScenePanel();
                panel.Size = new Size(400, 300);
                // The factory returns a label whose text is the requested type name, so any type
                // name yields a control.
                panel.GetControlInstance += (s, type) => new LabelControl { Text = type.Type };
                form.Controls.Add(panel);
                // The split is dropped first, which turns the panel into a container; the label
                // then goes into Panel2 only, leaving Panel1 empty for the checks on the reloaded
                // panel.
                panel.DropToolboxType(new ELDENIA.ADK.UI.ToolboxType(LayoutPanel.SPLIT_VERTICALLY, 150, 20));
                panel.Panel2.DropToolboxType(new ELDENIA.ADK.UI.ToolboxType("LabelControl", 150, 20));
                Assert.True(panel.IsContainerPanel);
                Assert.Single(panel.AllControls);

                // Storing makes the layout's Component a Container whose Panel2 is a Control
                // record carrying the type name "LabelControl".
                panel.StoreLayout(config.Layout);
                Assert.IsType<Container>(config.Layout.Component);
                Assert.Equal("LabelControl", ((ELDENIA.Arena3D.Design.Control)((Container)config.Layout.Component).Panel2.Component).Type);

                ScenePanel other = new ScenePanel();
                // The second panel has its own factory and no form, so the reload depends on
                // nothing but the stored layout.
                other.GetControlInstance += (s, type) => new LabelControl();
                other.LoadLayout(config.Layout);
                Assert.True(other.IsContainerPanel);
                Assert.True(other.Panel1.IsEmptyPanel);
                Assert.NotNull(other.Panel2.Control);
            }
        }

        /// <summary>A thumbnail dragged into the scene carries its origin and ID as XML.</summary>
        [Fact]
        public void AThumbnailDragIsReadBack()
        {
            var serializer = new System.Xml.Serialization.XmlSerializer(typeof(ThumbInfo));
            StringWriter xml = new StringWriter();
            // The round trip ties Thumbnails.GetThumbInfo to XmlSerializer's output for ThumbInfo;
            // the asserts check that the path comes back in FileId and "E" in Origin.
            serializer.Serialize(xml, new ThumbInfo("box.obj", @"C:\meshes\box.obj", "E", "Box"));
            ThumbInfo info = Thumbnails.GetThumbInfo(xml.ToString());
            Assert.Equal("E", info.Origin);
            Assert.Equal(@"C:\meshes\box.obj", info.FileId);
        }

        /// <summary>The preview steps the package asks for are the snapshot maker's steps.</summary>
        [Fact]
        public void PreviewStepsAreTheSnapshotMakersSteps()
        {
            // Each pair is compared as ints, so the two enums stay interchangeable by casting;
            // renumbering either side fails here.
            Assert.Equal((int)MultiactionParams.Masks.Thumbnail, (int)SnapshotAction.Thumbnail);
            Assert.Equal((int)MultiactionParams.Masks.FrameCount, (int)SnapshotAction.FramesCount);
            Assert.Equal((int)MultiactionParams.Masks.DependentFiles, (int)SnapshotAction.Dependencies);
            Assert.Equal((int)MultiactionParams.Masks.Size, (int)SnapshotAction.Size);
            Assert.Equal((int)MultiactionParams.Masks.PolygonCount, (int)SnapshotAction.PolygonCount);
            Assert.Equal((int)MultiactionParams.Masks.Scale, (int)SnapshotAction.Scale);
            Assert.Equal((int)MultiactionParams.Masks.MeshUnit, (int)SnapshotAction.DefaultUnits);
        }

        /// <summary>Validation findings reach the task list as texts of the message table.</summary>
        [Fact]
        public void ValidationFindingsAreWordedFromTheMessageTable()
        {
            // The two arguments fill the message in order, state name then style class name, and
            // the finding gets high priority.
            var item = ValidationHelper.CreateError(null, "E_SCENENODESTATE_UNDEFINED_VALUE_2", "Busy", "Teller Style");
            Assert.Equal("State 'Busy' of style class 'Teller Style' has no trigger value.", item.Description);
            Assert.Equal(ELDENIA.ADK.UI.Logging.TaskListItemPriority.High, item.Priority);
        }

        /// <summary>A sub-state's name groups it under its state.</summary>
        [Fact]
        public void SubStateNamesSplitAtTheFirstSeparator()
        {
            string key, level2;
            // Only the first '¦' splits: "Busy¦Loading¦Fast" gives "Busy" and "Loading¦Fast",
            // while "Idle" gives itself and an empty level2.
            BCSceneNodeState.SegmentedNameFromFullName("Busy¦Loading¦Fast", out key, out level2);
            Assert.Equal("Busy", key);
            Assert.Equal("Loading¦Fast", level2);
            BCSceneNodeState.SegmentedNameFromFullName("Idle", out key, out level2);
            Assert.Equal("Idle", key);
            Assert.Equal("", level2);
        }

        /// <summary>A state's text reads back only with its ten fields.</summary>
        [Fact]
        public void StateTextReadsBackOnlyWithItsTenFields()
        {
            // Ten semicolon-separated fields come back unchanged through ToString; four fields
            // throw, and Assert.Throws requires the exact type Exception, not a subclass.
            Assert.Equal("1|2|3;0|0|90;1;box.obj;False;0;0;1;False;False", new StateParams("1|2|3;0|0|90;1;box.obj;False;0;0;1;False;False").ToString());
            Assert.Throws<Exception>(() => new StateParams("1|2|3;0|0|90;1;box.obj"));
        }
    }
}
