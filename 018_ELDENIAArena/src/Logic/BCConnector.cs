using System;
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.Arena.UI.StandardFramework;

using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI;
using ELDENIA.Arena.UI.Actions;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.States;
using ELDENIA.Arena3D.Design;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.StandardFramework;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.DataStore.Engine;
using ELDENIA.ADK.UI.Search.Explorer;
using ELDENIA.ADK.UI.Services;
using EngineLibrary;

namespace ELDENIA.Arena.Logic
{
	#region BCConnector
	
	/// <summary>
	/// Summary description for BCConnector.
	/// </summary>
	[BusinessClass("ELDENIA.Arena3D.Design.Route")]
	public class BCConnector: BCSceneObjectBase
	{
		#region Constants
			
		/// <summary>
		/// Name of data class
		/// </summary>
		public const string DATA_CLASS = "Route";	

		public const string ICON_KEY_ROUTE="route";

		/// <summary>
		/// Node type passed to the engine when sticking nodes together
		/// </summary>
		private const EDT_GO_TYPE UnspecifiedGoType = (EDT_GO_TYPE)(-1);
			
		#endregion

		#region Static members

		/// <summary>
		/// Reference to new connector
		/// </summary>
		private static BCConnector _newConnectorInProgress;

		/// <summary>
		/// Last added middle point
		/// </summary>
		private static Vector LastNewMidPointPosition;

		/// <summary>
		/// Add new points to current connector
		/// </summary>
		/// <param name="position">Position to add point to</param>
		/// <param name="parentWindow">Reference to scene window</param>
		/// <param name="sceneObjectManager">Reference to scene object manager</param>
		/// <param name="scene">Reference to scene data</param>
		/// <param name="moveOnTop">If true moves points on top of all visible objects</param>
		public static int AddTrackPoint(Vector position, SceneWindow parentWindow, ELDENIA.Arena.UI.Visualization.SceneObjectManager sceneObjectManager, Scene scene, bool moveOnTop = true)
		{
			// A non-null value means the previous click was handled by StartOrFinishRoute; the
			// next call is swallowed and the flag is cleared, so one double click never adds an
			// extra point.
			if (LastNewMidPointPosition != null)
			{
				// mouse click (2'd) event does generate 2 single (1st) event, 
				// we need to catch this and skip it
				LastNewMidPointPosition = null;
				return 0;
			}
			// Returns 1 only when a point was appended to the connector being drawn; 0 means
			// nothing was added.
			if (NewConnectorInProgress != null)
			{
				NewConnectorInProgress.AddMidPoint(position, moveOnTop);
				return 1;
			}
			return 0;
		}

		/// <summary>
		/// Set currently editing connector - null if no one. Delete old one if exists..
		/// </summary>
		public static BCConnector NewConnectorInProgress
		{
			get 
			{ 
				return _newConnectorInProgress;
			}
			set
			{
				// Assigning a new value, including null, first removes the old temporary connector
				// from the scene object manager and from the model, so at most one unfinished
				// route exists.
				if (_newConnectorInProgress != null)
				{
					// remove old connector
					Connector removedConnector = _newConnectorInProgress.Data;
					_newConnectorInProgress.RemoveFromSceneObjectManager(removedConnector);
					removedConnector.Remove();
					_newConnectorInProgress = null;
				}
				_newConnectorInProgress = value;
			}
		}	
		
		/// <summary>
		/// Check if currently editing connector. 
		/// No > create new one
		/// Yes > finish current connector
		/// </summary>
		/// <param name="vrlId">Id in vrl</param>
		/// <param name="parentWindow">Scene window</param>
		/// <param name="sceneObjectManager">Scene object Manager</param>
		/// <param name="scene">Scene data</param>
		public static int StartOrFinishRoute(int vrlId, SceneWindow parentWindow, ELDENIA.Arena.UI.Visualization.SceneObjectManager sceneObjectManager, Scene scene)
		{
			// The clicked node must be a location; any other business class makes this cast throw.
			ELDENIA.Arena3D.Design.Location omLoc = (ELDENIA.Arena3D.Design.Location) 
				sceneObjectManager.GetBClass(vrlId).Data;
			// Location position
			Vector  position = omLoc.Position.Clone();
			
			// moveOnTop is false so the end point stays exactly on the location and is not lifted
			// above other objects.
			int ret = AddTrackPoint(position, parentWindow, sceneObjectManager, scene, false); // finish current
			// Set after AddTrackPoint so the single-click event that follows this click is
			// skipped.
			LastNewMidPointPosition = position; // save last added position

			// 1 means a route was open and has just received its end point; 0 means no route was
			// open, so a new one is started below.
			if (ret == 1) // opened one finished
			{
				ELDENIA.Arena3D.Design.Connector newRouteConnector = NewConnectorInProgress.Data;

				Location omFromLocation = newRouteConnector.FromLocation;
				// Only the pair from the start location to the clicked location is checked, in
				// that order.
				ELDENIA.Arena3D.Design.Route omReverseConnector = scene.GetRouteByLocations(omFromLocation.Name, omLoc.Name);
				// The temporary connector is discarded and rebuilt through ActionAdd so that the
				// finished route is a single undoable step.
				if (omReverseConnector == null)
				{
					// re-create as undoable action
					Vector newPosition = newRouteConnector.Position.Clone();
					// Points are copied before the temporary connector is removed, because
					// clearing NewConnectorInProgress deletes its data.
					Vector[] newMidPoints = GetConnectorPoints(newRouteConnector);

					// remove this connector (obj + YAF)
					NewConnectorInProgress = null;

					ActionAdd(parentWindow, parentWindow.BCScene, omFromLocation, omLoc, newPosition, newMidPoints);
				}
				else
				{
					CReports.ReportInfo(
						String.Format("Route \"{0}\" already exists!", omReverseConnector.GetName()),
						MessageBoxButtons.OK,
						MessageBoxIcon.Warning);

					NewConnectorInProgress = null;
				}
				return 1;
			}

			ELDENIA.Arena3D.Design.Connector omConnector = null;
			// The route started here is not added to history; it only exists as a preview until
			// the second location is clicked.
			omConnector = scene.Routes.Add();
			omConnector.Name = PGWConnector.GetUniqueName(
				scene, DATA_CLASS, (int)ConnectorType.route);
			omConnector.Color = Color.FromArgb(
				230, 0, 0).ToArgb(); // default color: red
			omConnector.FromLocation = omLoc;
			BCConnector bcConnector = (BCConnector)
				sceneObjectManager.Add_OM_VRL_Object(omConnector);
			// The first point sets the connector's position, and every later point is stored
			// relative to it.
			bcConnector.AddMidPoint(position, false); // add starting point!
			NewConnectorInProgress = bcConnector;
			return 0;
		}

		/// <summary>
		/// Copy mid points from one connector to another
		/// </summary>
		/// <param name="tmpConnector">Connector to copy from</param>
		/// <param name="newConnector">Connector to copy to</param>
		private static void CopyMidPointsToNewConnector(
			Connector tmpConnector, Connector newConnector)
		{
			ELDENIA.Arena3D.Design.Point omNewPoint;
			foreach(ELDENIA.Arena3D.Design.Point omPoint in tmpConnector.Points)
			{
				omNewPoint = newConnector.Points.Add(omPoint.Index);
				omNewPoint.Position = omPoint.Position;
				omNewPoint.Rotation = omPoint.Rotation;
			}
		}
	
		#endregion

		#region Methods

		/// <summary>
		/// Create visual representation of connector
		/// </summary>
		/// <param name="batch">Reference to batch</param>
		/// <param name="parentID">Parent node's VRL ID</param>
		public override void CreateVrlNode(Batch batch, int parentID = -32768) 
		{
			// The parentID argument is ignored and the fixed default is always passed to the base.
			base.CreateVrlNode(batch, -32768);
			m_vrlNode = new ConnectorNode(batch, Data.Name);
			((ConnectorNode) m_vrlNode).Init(Data.ToArray()); // properties storage array
			if (Data.LinePatternBitmap != null)
			{
				// add pattern parameters in vrl
				((ConnectorNode) m_vrlNode).AddLinePattern(Data);
			}
			m_vrlNode.Create(batch, Data); // create connector itselves

			// Both stick steps return early unless both end locations are set, so a half-drawn
			// route is not tied to any station.
			StickStationsWithLines(batch);
			StickConnectorWithStations(batch);
			if (Data.IsLocked)
			{
				m_vrlNode.SetLock(batch, Data.IsLocked);
			}
			if (Selected)
			{
				m_vrlNode.SetSelected(batch, true);
			}
		}

		/// <summary>
		/// Sticks route/spur with station(s)
		/// </summary>
		/// <param name="batch">Reference to batch</param>
		private void StickStationsWithLines(Batch batch)
		{
			if (Data.FromLocation == null || Data.ToLocation == null)
			{
				return;
			}

			int fromLocationVrlID = m_sceneObjectManager.
					GetBClass(Data.FromLocation.ID).GetEngID();
			int toLocationVrlID = m_sceneObjectManager.
					GetBClass(Data.ToLocation.ID).GetEngID();

			// stick start station with route
			m_vrlNode.StickTwoNodes(batch, 
				fromLocationVrlID, UnspecifiedGoType, 
				m_vrlNode.GetID(), EDT_GO_TYPE.EDT_GO_TYPE_ROUTE, 
				0, true);

			// stick end station with route
			m_vrlNode.StickTwoNodes(batch,
				toLocationVrlID, UnspecifiedGoType,
				m_vrlNode.GetID(), EDT_GO_TYPE.EDT_GO_TYPE_ROUTE, 
				Data.Points.Count - 2, false);
		}

		/// <summary>
		/// Sticks route/spur with station(s)
		/// </summary>
		/// <param name="batch">Reference to batch</param>
		private void StickConnectorWithStations(Batch batch)
		{
			if (Data.FromLocation == null || Data.ToLocation == null)
			{
				return;
			}

			int fromLocationVrlID = m_sceneObjectManager.
					GetBClass(Data.FromLocation.ID).GetEngID();
			int toLocationVrlID = m_sceneObjectManager.
					GetBClass(Data.ToLocation.ID).GetEngID();
			
			// stick start station with route
			m_vrlNode.StickTwoNodes(batch, 
				UnspecifiedGoType, m_vrlNode.GetID(), 
				fromLocationVrlID, UnspecifiedGoType, -1, 
				true);

			// stick end station with route
			m_vrlNode.StickTwoNodes(batch, 
				UnspecifiedGoType, m_vrlNode.GetID(), 
				toLocationVrlID, UnspecifiedGoType, -1,
				false);
		}

		/// <summary>
		/// Add point to a line.
		/// </summary>
		/// <param name="position">Position to add point to</param>
		/// <param name="moveOnTop">If true moves points on top of all visible objects</param>
		public void AddMidPoint(Vector position, bool moveOnTop)
		{
			// add new point in om
			ELDENIA.Arena3D.Design.Point omPoint = Data.Points.Add(Data.Points.Count);
			// The first point defines the connector origin: the connector takes the absolute
			// position and the point stores an empty offset. For example, a first click at (5,5,0)
			// and a second at (8,5,0) store the offsets (0,0,0) and (3,0,0).
			if (Data.Points.Count == 1)
			{
				Data.Position = position; // position in first point is position of connector
				m_vrlNode.SetPosition(position, false);
				omPoint.Position = Vector.Empty;
			}
			else
			{
				omPoint.Position = position - Data.Position;
			}
			// add vrl mesh & element for point
			
			m_vrlNode.AddMeshElement(
				GraphicResourceProvider.Instance.
				GetApplicationResource(ApplicationGraphicResourceType.MidPoint),
				omPoint.Position, new Vector(0, 0, 0),
				GraphicResourceProvider.ApplicationMeshesScale,
				Color.FromArgb(Data.Color), true);

			// The position returned by the engine is written back into the model, so the stored
			// offset can differ from the clicked position.
			if (moveOnTop)
			{
				// update om
				omPoint.Position = m_vrlNode.MoveElementOnTop(
					EDT_GO_TYPE.EDT_GO_TYPE_POINT, Data.Points.Count - 1).Clone();
			}

			// A line segment is only drawn from the second point onward. The 0.01 Z offset lifts
			// the line slightly above the points.
			if (Data.Points.Count > 1)
			{
				// add vrl line element
				m_vrlNode.AddLineElement(
					Data.Points[Data.Points.Count - 2].Position + new Vector(0, 0, 0.01),
					omPoint.Position + new Vector(0, 0, 0.01),
					Color.FromArgb(Data.Color),
					Data.Points.Count - 2, true);
			}
		}

		public override double[] GetZoomNumbers ()
		{
			return new double[] {2.0, 1.5};
		}

		#region GetPositionAndWidth

		/// <summary>
		/// 		'/** Retrieve the position and, if possible, the width/diameter of the object
		///     '* @return A vector containing [0] the position and [1] the width/diameter */
		/// </summary>
		/// <returns></returns>
		public override Vector[] GetPositionAndWidth ()
		{
			// don't use position since it can be far away as it is 
			// related to other point
			Vector[] omBounding = GetBoundingEdges ();

			// Midpoint of the bounding box in X and Y, with Z set to 0. For example, X from 2 to
			// 10 gives a centre X of 6.
			Vector center = new Vector(
				(omBounding[1].X - omBounding[0].X) / 2 + omBounding[0].X,
				(omBounding[1].Y - omBounding[0].Y) / 2 + omBounding[0].Y, 0);

			// return larger dimension of X and Y
			double maxSide = (omBounding[1].X - omBounding[0].X) > 
				(omBounding[1].Y - omBounding[0].Y) 
				? (omBounding[1].X - omBounding[0].X) 
				: (omBounding[1].Y - omBounding[0].Y);

			Vector[] omReturnValues = new Vector[2];
			omReturnValues[0] = center;
			// The width is the larger side times the first zoom number. For example, a largest
			// side of 4 gives a width of 8.
			omReturnValues[1] = new Vector(maxSide * GetZoomNumbers ()[0]);

			return omReturnValues;
		}

		#endregion

		/// <summary>
		/// Refresh graphics that is scaled only by base unit with new size of base unit.
		/// </summary>
		/// <param name="batch">Reference to batch</param>
		public override void RefreshBaseUnitSized(Batch batch)
		{
			Recreate(batch);
		}

		/// <summary>
		/// Response to change in BCConnector
		/// </summary>
		/// <param name="propertyName">Name of changed property</param>
		public override void OnPropertyChanged(string propertyName)
		{
			// No update is done before the node exists or while updates are suppressed.
			if (m_vrlNode == null || IgnoreVrlUpdate)
			{
				return;
			}

			switch (propertyName)
			{
				case "ELEMENT_POSITION":
				case "LinePatternWidth":
				case "LinePatternOffset":
				case "LinePatternBitmapFile":
				case "Points":
				case "Color":
					// Any change to geometry, pattern or colour rebuilds the whole node rather
					// than patching it.
					Recreate();
					break;
				case "Position":
					m_vrlNode.SetPosition(Data.Position, false);
					break;
				default:
					base.OnPropertyChanged(propertyName);
					break;
			}
		}

		#endregion

		#region Operations

		#endregion

		#region Constructors

		public BCConnector(ELDENIA.Arena3D.Design.Route obj): 
			this(new ELDENIA.ADK.UI.DataMemberInfo(obj))
		{
		}

		public BCConnector(ELDENIA.ADK.UI.DataMemberInfo data): 
			base(data)
		{
		}

		#endregion

		#region Data properties

		/// <summary>
		/// 
		/// Getter only:
		/// returns Data as ELDENIA.Arena3D.Design.Connector
		/// </summary>
		public new ELDENIA.Arena3D.Design.Connector Data
		{
			get
			{
				return (ELDENIA.Arena3D.Design.Connector) base.Data;
			}
		}

		public override string Name
		{
			get
			{
				return Data.GetName();
			}
		}

		public override bool IsRenameEnabled
		{
			get 
			{ 
				return false;
			}
		}

		public override string IconKey
		{
			get 
			{ 
				return ICON_KEY_ROUTE;
			}
		}
				
		public override void RescaleObject(double conversionRate) 
		{ 
			// Rescaling is applied only to valid objects. Point offsets are scaled together with
			// the base position, and pattern sizes are scaled only when a pattern bitmap is set.
			if (IsStatusValid == true)
			{
				base.RescaleObject(conversionRate);
				foreach (ELDENIA.Arena3D.Design.Point point in Data.Points)
				{
					point.Position *= conversionRate;
				}
				if(Data.LinePatternBitmap != null)
				{
					Data.LinePatternOffset*=conversionRate;
					Data.LinePatternWidth*=conversionRate;
				}			
			}
		}

		/// <summary>
		/// Virtual: Return related data of parent
		/// </summary>
		public override ELDENIA.DataStore.Engine.IMember ParentData 
		{ 
			get { return new VDCSceneFolderL2((Scene) Data.Owner, VDCSceneFolderL2Type.Path); }
		} 

		/// <summary>
		/// Get point from connector as vectors
		/// </summary>
		/// <param name="connector">Reference to connector</param>
		public static Vector[] GetConnectorPoints(Connector connector)
		{	
			if (connector != null)
			{
				int points = connector.Points.Count;
				if (points > 0)
				{
					Vector[] p = new Vector[points];
					for (int i = 0; i < points; ++i)
					{
						p[i] = connector.Points[i].Position.Clone();
					}
					return p;
				}
			}
			// Returns null, not an empty array, when the connector is null or has no points.
			return null;
		}
		#endregion
		
		#region Action methods

		#region Add

		/// <summary>
		/// Add a new connector to scene
		/// </summary>
		/// <param name="historyContext">Reference to history context</param>
		/// <param name="bcScene">Reference to BCScene</param>
		/// <param name="omStatF">Reference to location which will be connected</param>
		/// <param name="omStatT">Reference to another location which will be connected</param>
		/// <param name="position">Center position off connector</param>
		/// <param name="midPoints">Mid point positions</param>
		/// <returns>New object ID</returns>
		public static string ActionAdd(IActionHistoryContext historyContext,
			BCSceneRoot bcScene, Location omStatF, Location omStatT,
			Vector position, Vector[] midPoints)
		{
			ELDENIA.Arena3D.Design.Scene omScene = bcScene.Data;
			ELDENIA.Arena3D.Design.Library omLibrary = ((ELDENIA.Arena3D.Design.Visualization) omScene.Owner).Library;
			string newName = PGWConnector.GetUniqueName(
				omScene, DATA_CLASS, (int)ConnectorType.route);
			string newObjectID = null;
			// The current route count becomes the new route's index, and undo finds the route
			// again through this path.
			int index = omScene.Routes.Count;
			ActionHistoryPath path = PGWConnector.GetRootPath(index);

			// Both locations are cast to Station, so the cast fails for locations of any other
			// type.
			ActionHistoryPath pathStaF = 
				new BCLocation((Station) omStatF).PGWObject.GetRootPath();
			ActionHistoryPath pathStaT = 
				new BCLocation((Station) omStatT).PGWObject.GetRootPath();

			#region Action redo

			// Objects are looked up again by path on each redo, because undo and redo can replace
			// the live objects.
			Func<ActionState, bool> actionRedo = delegate(ActionState s)
			{
				PGWLocation pgwStaF = historyContext.GetContextByRootPath(
					pathStaF) as PGWLocation;
				PGWLocation pgwStaT = historyContext.GetContextByRootPath(
					pathStaT) as PGWLocation;

				// With no points or a missing location the redo does nothing and returns false.
				if (pgwStaF != null && pgwStaT != null && 
					midPoints != null && midPoints.Length > 0)
				{
					Connector omConnector = (Connector) omScene.Routes.Add();
					omConnector.Name = newName;
					omConnector.Position = position.Clone();
					// A route created this way is always blue, whereas a route in progress is red.
					omConnector.Color = Color.Blue.ToArgb();
					omConnector.FromLocation = pgwStaF.Data;
					omConnector.ToLocation = pgwStaT.Data;
					ELDENIA.Arena3D.Design.Point omPoint;
					for (int i = 0; i < midPoints.Length; ++i)
					{
						omPoint = omConnector.Points.Add(i);
						omPoint.Position = midPoints[i].Clone();
					}

					BCSceneObjectBase bcConnector = 
						bcScene.AddToSceneObjectManager(omConnector, false);
					DataAccess_ObjectModified dataAccess = new DataAccess_ObjectModified(
						bcConnector, ModificationType.NEW);
					CStateServiceProvider.Instance.SetState(dataAccess);
					// newObjectID is only set once the first redo has run inside DoAction.
					newObjectID = omConnector.ID;
					return true;
				}
				return false;
			};
			#endregion

			#region Action undo

			Func<ActionState, bool> actionUndo = delegate(ActionState s)
			{
				try
				{
					PGWConnector pgw = (PGWConnector) 
						historyContext.GetContextByRootPath(path);
					if (pgw != null)
					{
						Connector omObject = pgw.Data;

						// remove from scene object manager
						bcScene.RemoveFromSceneObjectManager(omObject.ID);

						BCConnector bcObject = new BCConnector((ELDENIA.Arena3D.Design.Route) omObject);

						// remove object from scene
						omObject.Remove();

						// set this instance as removed
						bcObject.Status = BusinessClassStatus.DataRemoved;
						DataAccess_ObjectModified dataAccess = new DataAccess_ObjectModified(
							bcObject, ModificationType.SHALLOW_REMOVE);
						CStateServiceProvider.Instance.SetState(dataAccess);
						return true;
					}
				}	
				catch 
				{
				}		
				return false;
			};
			#endregion

			historyContext.History.DoAction(actionRedo, actionUndo);
			return newObjectID;
		}

		#endregion

		#region Remove

		/// <summary>
		/// Remove connector from scene
		/// </summary>
		public override bool ActionRemove()
		{
			// can remove only valid objects (not old)
			if (Status != BusinessClassStatus.Valid)
				return false;

			Connector omObject = this.Data;
			ELDENIA.Arena3D.Design.Scene omScene = (ELDENIA.Arena3D.Design.Scene) omObject.Owner;
			ELDENIA.Arena3D.Design.Library omLibrary = ((ELDENIA.Arena3D.Design.Visualization) omScene.Owner).Library;
			string oldName = omObject.Name;
			Vector oldPosition = omObject.Position.Clone();
			bool oldLocked = omObject.IsLocked;
			int oldColor = omObject.Color;
			double oldLinePatternWidth = omObject.LinePatternWidth;
			double oldLinePatternOffset = omObject.LinePatternOffset;
			// The pattern is kept by resource ID and restored only if the ID still refers to a
			// bitmap in the library.
			string oldLinePatternResID = null;
			if(omObject.LinePatternBitmap != null)
			{
				oldLinePatternResID = omObject.LinePatternBitmapID;
			}

			// The point snapshot is taken before removal and reapplied when the route is restored.
			object oldPoints = ((PGWConnector) PGWObject).Snapshot;

			ActionHistoryPath path = PGWObject.GetRootPath();
			ActionHistoryPath pathStaF = new BCLocation(
				(Station) omObject.FromLocation).PGWObject.GetRootPath();
			ActionHistoryPath pathStaT = new BCLocation(
				(Station) omObject.ToLocation).PGWObject.GetRootPath();

			#region Action redo

			Func<ActionState, bool> actionRedo = delegate(ActionState s)
			{
				try
				{
					PGWConnector pgw = (PGWConnector) 
						GetContextByRootPath(path);
					if (pgw != null)
					{
						Connector omObject2 = pgw.Data;

						// remove from scene object manager
						RemoveFromSceneObjectManager(omObject2);

						BCConnector bcObject = new BCConnector((ELDENIA.Arena3D.Design.Route) omObject2);

						// remove object from scene
						omObject2.Remove();

						// set this instance as removed
						bcObject.Status = BusinessClassStatus.DataRemoved;
						DataAccess_ObjectModified dataAccess = new DataAccess_ObjectModified(
							bcObject, ModificationType.SHALLOW_REMOVE);
						CStateServiceProvider.Instance.SetState(dataAccess);
						return true;
					}
				}	
				catch 
				{
				}
				return false;
			};
			#endregion

			#region Action undo

			Func<ActionState, bool> actionUndo = delegate(ActionState s)
			{
				PGWLocation pgwStaF = GetContextByRootPath(pathStaF) as PGWLocation;
				PGWLocation pgwStaT = GetContextByRootPath(pathStaT) as PGWLocation;

				if (pgwStaF != null && pgwStaT != null)
				{
					Connector omObject2 = (Connector) omScene.Routes.Add();
					int index = PGWEditorBase.ParseCollectionIndexFromPath(path);
					// The route is re-added at its original index so that the stored history paths
					// stay valid.
					if (index > -1 && index < omScene.Routes.Count)
					{
						omScene.Routes.Move(index, (Route)omObject2);
					}

					omObject2.FromLocation = pgwStaF.Data;
					omObject2.ToLocation = pgwStaT.Data;
					omObject2.Name = oldName;
					omObject2.Position = oldPosition.Clone();
					omObject2.IsLocked = oldLocked;
					omObject2.Color = oldColor;

					BCSceneObjectBase bcObject = AddToSceneObjectManager(omObject2, false);					
					((PGWConnector)bcObject.PGWObject).Snapshot = oldPoints;

					// If the pattern resource cannot be restored, the route comes back without its
					// pattern rather than failing.
					if(oldLinePatternResID != null)
					{
						try
						{
							ResourceFile omResFile = omLibrary.GraphicResources[oldLinePatternResID];
							if(omResFile.Type == ResourceType.Bitmap)
							{
								omObject2.LinePatternBitmap = omResFile;
								omObject2.LinePatternOffset = oldLinePatternOffset;
								omObject2.LinePatternWidth = oldLinePatternWidth;
							}
						}
						catch
						{
						}
					}

					AddToScene(bcObject);
					DataAccess_ObjectModified dataAccess = new DataAccess_ObjectModified(
						bcObject, ModificationType.NEW);
					CStateServiceProvider.Instance.SetState(dataAccess);
					return true;
				}
				return false;
			};
			#endregion

			// Removal runs through the history so that it can be undone.
			return History.DoAction(actionRedo, actionUndo);
		}

		#endregion
		#endregion
	}

	#endregion
}
