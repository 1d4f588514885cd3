using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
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
	/// <summary>In the scene window: an entity queued in a run, a route drawn with the Path tool.</summary>
	[Collection("Shell")]
	public class RunSceneTests
	{
		public RunSceneTests(ShellFixture shell)
		{
		}

		/// <summary>A customer that a playback file puts in the queue Teller.Queue shows in the scene's queue of
		/// that name: at the head of the queue's line, which runs from the queue's place 50 mesh units back along X.</summary>
		[Fact]
		public void AnEntityPutInAQueueShowsInTheScenesQueue()
		{
			Open((window, scene, engine) =>
			{
				BCQueue.ActionAdd(window, window.BCScene, "Teller.Queue", false, new Vector(20, 0, 0), new Vector(0, 0, 0), 1);
				BCEntityType.ActionAdd(window, window.BCScene, "Picture.Customer", false, new Vector(0, 0, 0), new Vector(0, 0, 0), 1);
				PlaybackFile f = BankPlayback.Tables(false, 559).Lines(3);
				f.Event(12, "Marker", e => e.Int(0)).Lines(3);
				f.Event(1, "SetAttribute", e => e.Int(1).Int(1).Int(1)).Event(3, "InsertInQueue", e => e.Int(1).Int(1).Int(1));
				f.Event(0, "TimeAdvance", e => e.Dbl(5).Dbl(5)).Event(12, "Marker", e => e.Int(0));
				ArenaServiceProvider asp = Play(f);
				try
				{
					Entity customer = scene.Entities.Cast<Entity>().Single(e => e.SimIndex == 1);
					SceneNodeState node = engine.Scene.GetNode(window.SceneObjectManager.GetBClass(customer.ID).GetEngID());
					Assert.True(node.Visible);
					Assert.InRange(node.Position.X, 20 - 50 * GraphicResourceProvider.ApplicationMeshesScale, 20);
					Assert.Equal(0, node.Position.Y);
					Assert.Equal(0, node.Position.Z);
				}
				finally
				{
					asp.StopSimulationWithMenuHandler(null, EventArgs.Empty);
				}
			});
		}

		/// <summary>With the toolbox's Path, a click on a station, a click in the middle of the view and a click on
		/// the other station draw a route through the floor point under the middle of the view. The stations stand on the
		/// floor under the points clicked on them.</summary>
		[Fact]
		public void ARouteDrawnWithThePathToolGoesThroughTheClickedFloorPoint()
		{
			Open((window, scene, engine) =>
			{
				Rectangle view = engine.ActiveRectangle;
				int x = view.Left + view.Width / 2, y = view.Top + view.Height / 2;
				Vector from = EngineLibraryControlExtension.ConvertControlCoordinates(engine, x - view.Width / 4, y - view.Height / 4);
				Vector to = EngineLibraryControlExtension.ConvertControlCoordinates(engine, x + view.Width / 4, y - view.Height / 4);
				Vector middle = EngineLibraryControlExtension.ConvertControlCoordinates(engine, x, y);
				BCLocation.ActionAdd(window, window.BCScene, "Entrance", false, from);
				BCLocation.ActionAdd(window, window.BCScene, "Exit", false, to);
				CStateServiceProvider.Instance.SetState(new Toolbox_SelectedToggleItem("Path"));
				Click(engine, x - view.Width / 4, y - view.Height / 4);
				Click(engine, x, y);
				Click(engine, x + view.Width / 4, y - view.Height / 4);

				// The route's points are kept from its first one, the station it starts at.
				Vector[] points = scene.Routes.Cast<Route>().Single().Points.Cast<ELDENIA.Arena3D.Design.Point>().Select(p => p.Position).ToArray();
				Assert.Equal(3, points.Length);
				Assert.Equal(middle.X - from.X, points[1].X, 6);
				Assert.Equal(middle.Y - from.Y, points[1].Y, 6);
				Assert.Equal(to.X - from.X, points[2].X, 6);
				Assert.Equal(to.Y - from.Y, points[2].Y, 6);
			});
		}

		private static void Click(EngineLibraryControl engine, int x, int y)
		{
			typeof(System.Windows.Forms.Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(engine,
				new object[] { new MouseEventArgs(MouseButtons.Left, 1, x, y, 0) });
		}

		/// <summary>Plays the file in the open scene window up to time 5.</summary>
		private static ArenaServiceProvider Play(PlaybackFile f)
		{
			ArenaServiceProvider asp = ArenaServiceProvider.Instance ?? new ArenaServiceProvider();
			string pbf = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".pbf");
			f.Save(pbf);
			try
			{
				asp.StartSimulation(() => new SimanPBFInterpreter(pbf));
			}
			finally
			{
				File.Delete(pbf);
			}
			DateTime end = DateTime.Now.AddSeconds(20);
			while (asp.Engine.State.TNOW < 5 && DateTime.Now < end)
				Pump(1);
			return asp;
		}

		/// <summary>A new visualization's scene window.</summary>
		private static void Open(Action<SceneWindow, Scene, EngineLibraryControl> check)
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/RunScene.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = null;
			try
			{
				window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
				Pump(20);
				check(window, bc.Data.SceneDesign, window.GetEngineLibraryControl());
			}
			finally
			{
				if (window != null)
					window.Close();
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
