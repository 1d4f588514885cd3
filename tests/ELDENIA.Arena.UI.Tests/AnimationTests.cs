using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.Arena.SimanDataProvider.Tests;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using EngineLibrary;
using Xunit;
using Entity = ELDENIA.Arena3D.Design.Entity;
using SceneNodeState = EngineLibrary.SceneNodeState;

namespace ELDENIA.Arena.UI.Tests
{
	/// <summary>Runs handed to the package are animated in the open scene window, whose objects
	/// bind to the model's objects by name.</summary>
	[Collection("Shell")]
	public class AnimationTests
	{
		public AnimationTests(ShellFixture shell)
		{
		}

		/// <summary>A playback file (the bank's tables; customer 1 comes in at the entrance and walks to the exit
		/// in 2 time units while the Teller turns busy; time goes on to 5) is animated in the open scene window: the customer is created on the
		/// engine and walks from the entrance to the exit along the route between the two stations, and the Teller
		/// turns busy (its busy mesh shows).</summary>
		[Fact]
		public void APlaybackFileIsAnimatedInTheSceneWindow()
		{
			Run("Entrance", "Exit", Playback, (asp, window, scene, engine) =>
			{
				DateTime end = DateTime.Now.AddSeconds(20);
				while (asp.Engine.State.TNOW < 5 && DateTime.Now < end)
					Pump(1);

				Entity walker = scene.Entities.Cast<Entity>().Single(e => e.SimIndex == 1);
				SceneNodeState node = engine.Scene.GetNode(window.SceneObjectManager.GetBClass(walker.ID).GetEngID());
				Assert.True(node.Visible);
				Assert.Equal("0|0|0;5|0|4;10|0|0", string.Join(";", node.TransferPath));
				Assert.Equal(2000, node.TransferDuration);
				SceneNodeState teller = engine.Scene.GetNode(window.SceneObjectManager.GetBClass(scene.Resources[0].ID).GetEngID());
				Assert.Equal(new[] { false, true, false, false }, Enumerable.Range(0, 4).Select(i => teller.IsItemVisible(EDT_GO_TYPE.EDT_GO_MESH, i)));

				// The engine moves its animations at the run's speed: time units a frame over seconds a frame.
				SimulationProperties p = asp.Engine.Properties;
				Assert.Equal(p.TimeUnitsPerFrame / p.SecondsPerFrame, engine.Scene.Speed, 6);
				p.TimeUnitsPerFrame = 2;
				Assert.Equal(2 / p.SecondsPerFrame, engine.Scene.Speed, 6);
			});
		}

		/// <summary>The scene's objects bind to the model's objects of their kind by name (any case); a
		/// scene object the model lacks is unbound, and each model object no scene object shows is listed as a proxy.</summary>
		[Fact]
		public void SceneObjectsBindToModelObjectsByName()
		{
			Run("entrance", "Vault", Playback, (asp, window, scene, engine) =>
			{
				BCExplorerBase[] stations = new BCSceneFolderL2(new VDCSceneFolderL2(scene, VDCSceneFolderL2Type.Stations), window.SceneObjectManager).GetChildren();
				Assert.Equal(new[] { "entrance:Bound", "Vault:Unbound", "Exit:proxy" }, stations.Select(Describe));
				BCExplorerBase[] storages = new BCSceneFolderL2(new VDCSceneFolderL2(scene, VDCSceneFolderL2Type.Storages), window.SceneObjectManager).GetChildren();
				Assert.Equal(new[] { "Lobby:proxy" }, storages.Select(Describe));
				BCExplorerBase[] resources = new BCSceneFolderL2(new VDCSceneFolderL2(scene, VDCSceneFolderL2Type.Resources), window.SceneObjectManager).GetChildren();
				Assert.Equal(new[] { "Teller:Bound" }, resources.Select(Describe));
			});
		}

		/// <summary>Run/Go runs the simulation program's model (its stand-in's bank) and animates it live: a
		/// customer walks from the entrance to the counter along the route, and the Teller turns busy.</summary>
		[Fact]
		public void ALiveRunIsAnimatedInTheSceneWindow()
		{
			System.Reflection.Assembly.Load("ArenaApplication");
			IModel model = ArenaObject.Instance.ActiveModel;
			model.NumberOfReplications = "1";
			model.ReplicationLength = "30";
			Run("Bank Entrance", "Teller Counter", asp => asp.GoWithMenuHandler(null, EventArgs.Empty), (asp, window, scene, engine) =>
			{
				asp.Engine.Properties.TimeUnitsPerFrame = 0.5;
				SceneNodeState teller = engine.Scene.GetNode(window.SceneObjectManager.GetBClass(scene.Resources[0].ID).GetEngID());
				SceneNodeState walker = null;
				bool busy = false;
				DateTime end = DateTime.Now.AddSeconds(30);
				while ((walker == null || !busy) && DateTime.Now < end)
				{
					Pump(1);
					busy |= teller.IsItemVisible(EDT_GO_TYPE.EDT_GO_MESH, 1) && !teller.IsItemVisible(EDT_GO_TYPE.EDT_GO_MESH, 0);
					walker = walker ?? scene.Entities.Cast<Entity>().Select(e => window.SceneObjectManager.GetBClass(e.ID)).Where(b => b != null)
						.Select(b => engine.Scene.GetNode(b.GetEngID())).FirstOrDefault(n => n != null && n.TransferPath != null);
				}
				Assert.NotNull(walker);
				Assert.Equal("0|0|0;5|0|4;10|0|0", string.Join(";", walker.TransferPath));
				Assert.True(busy, "the Teller's busy mesh showed");
			});
		}

		private static void Playback(ArenaServiceProvider asp)
		{
			string pbf = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".pbf");
			PlaybackFile f = BankPlayback.Tables(false, 559).Lines(3);
			f.Event(23, "InitResourceEvent", e => e.Int(1).Int(-1)).Event(12, "Marker", e => e.Int(0)).Lines(3);
			f.Event(1, "SetAttribute", e => e.Int(1).Int(1).Int(1)).Event(9, "Station", e => e.Int(1).Int(1).Int(0).Int(0));
			f.Event(10, "Transfer", e => e.Int(1).Int(1).Int(2).Dbl(2).Int(0).Int(0).Int(0).Int(15).Dbl(0));
			f.Event(7, "ChgResourceState", e => e.Int(1).Int(-2));
			f.Event(0, "TimeAdvance", e => e.Dbl(5).Dbl(5)).Event(12, "Marker", e => e.Int(0));
			f.Save(pbf);
			try
			{
				asp.StartSimulation(() => new SimanPBFInterpreter(pbf));
			}
			finally
			{
				File.Delete(pbf);
			}
		}

		private static string Describe(BCExplorerBase bc)
		{
			BCSimulationProxyObject proxy = bc as BCSimulationProxyObject;
			if (proxy != null)
				return proxy.Data.Name + ":proxy";
			return ((BCSceneObjectBase)bc).Name + ":" + ((BCSceneObjectBase)bc).SimulationObjectBinding;
		}

		/// <summary>A new visualization's scene window with two stations and the route between them, the two pictures
		/// and the Teller; the run is started and checked, then ended.</summary>
		private static void Run(string from, string to, Action<ArenaServiceProvider> start, Action<ArenaServiceProvider, SceneWindow, Scene, EngineLibraryControl> check)
		{

			ArenaServiceProvider asp = ArenaServiceProvider.Instance ?? new ArenaServiceProvider();
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Bank.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			try
			{
				SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
				Pump(20);
				Scene scene = bc.Data.SceneDesign;
				BCLocation.ActionAdd(window, window.BCScene, from, false, new Vector(0, 0, 0));
				BCLocation.ActionAdd(window, window.BCScene, to, false, new Vector(10, 0, 0));
				BCConnector.ActionAdd(window, window.BCScene, scene.Stations[0], scene.Stations[1], new Vector(0, 0, 0),
					new[] { new Vector(0, 0, 0), new Vector(5, 0, 4), new Vector(10, 0, 0) });
				BCEntityType.ActionAdd(window, window.BCScene, "Picture.Customer", false, new Vector(0, 0, 0), new Vector(0, 0, 0), 1);
				BCEntityType.ActionAdd(window, window.BCScene, "Picture.Report", false, new Vector(0, 0, 0), new Vector(0, 0, 0), 1);
				BCResource.ActionAdd(window, window.BCScene, "Teller", false, new Vector(5, 5, 0), new Vector(0, 0, 0), 1);

				start(asp);
				Assert.NotNull(asp.Engine);
				check(asp, window, scene, window.GetEngineLibraryControl());

				// Ended, the package is back in edit mode and the run's entities are gone from the scene.
				asp.StopSimulationWithMenuHandler(null, EventArgs.Empty);
				Assert.Null(asp.Engine);
				Assert.Equal(0, scene.Entities.Count);
				window.Close();
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		private static void Pump(int times)
		{
			for (int i = 0; i < times; i++)
			{
				Application.DoEvents();
				System.Threading.Thread.Sleep(5);
			}
		}
	}
}
