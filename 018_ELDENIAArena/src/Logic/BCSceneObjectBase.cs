using System;
using System.Linq;
using System.Collections;
using System.Collections.Generic;
using ELDENIA.ADK.UI;

using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.DataStore.Common;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Services.Visualization;
using VRL=ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena3D.Design;
using System.Drawing;
using System.Drawing.Drawing2D;
using EngineLibrary;

namespace ELDENIA.Arena.Logic
{
	public abstract partial class BCSceneObjectBase : BCExplorerBase, IActionHistoryContext, IDisposable
	{
		public const string PREFIX_ICON_BOUND = "Check";
		public const string PREFIX_ICON_UNBOUND = "PrefixInvalidIdentity";
		public const string PREFIX_ICON_LOCKED = "lockprefix";
		public const string PREFIX_ICON_TOOLTIP_LOCKED = "This object is locked in the scene.";
		public const string PREFIX_ICON_TOOLTIP_UNBOUND = "Binding to related simulation is broken. Update the object name to fix the binding.";

		protected CDataAccessServiceProvider m_DataService;
		protected Vis3dServiceProvider m_Vis3dService;

		private SimulationObjectBindingType m_SimulationObjectBinding;

		private PGWEditorBase m_pgw;
		
		protected SceneObjectManager m_sceneObjectManager;

		protected EngineLibraryControl m_engineControl;
		
		protected VRL.BaseSceneNode m_vrlNode;

		public bool IgnoreVrlUpdate;

		public bool SuspendUpdates;

		protected bool m_isSelected = false;
		
		/// <summary>
		/// Constructor invoked when a BC is created via Layout Merge.
		/// </summary>
		public BCSceneObjectBase(DataMemberInfo data) :base(data.Data) 
		{
			m_DataService = CDataAccessServiceProvider.Instance;
			m_Vis3dService = Vis3dServiceProvider.Instance;
		}

		public virtual SceneNode SceneNodeData
		{
			get{ return Data as SceneNode;}
		}

		public virtual DSBase[] GetSceneChildren()
		{
			return null;
		}

		/// <summary>
		/// Removes a the object from the Scene.
		/// </summary>
		/// <param name="obj">Data object to remove.</param>
		/// <returns>true = success</returns>
		public bool RemoveFromSceneObjectManager(DSBase obj)
		{
			// Returns false without doing anything when no manager reference has been set through
			// SetSceneObjectManagerReference.
			if (m_sceneObjectManager != null)
			{
				m_sceneObjectManager.RemoveObjectWithChildren(obj);
				return true;
			}
			return false;
		}

		#region Explorer Base Overrides

		protected virtual bool IsEditable
		{
			// Requires both a user-writable document and an editable visualization service. This
			// gates rename and delete.
			get{return GetEditMode(m_DataService.DocumentPort.DocumentEditMode) == EditMode.ReadWriteByUser && m_Vis3dService.IsEditable();}
		}
		
		public override RCBase GetRenderClass(object sender, IconDisplayFormat iconFormat, bool updateImmediately)
		{
			return new RCSceneObject(this, iconFormat, updateImmediately, sender);
		}

		#region BCModelBase Overrides

		/// <summary>
		/// Simulation object binding type; may be 'Bound' or 'Unbound'.  'Bound' means the object is
		/// currently connected to its related simulation object.
		/// </summary>
		public SimulationObjectBindingType SimulationObjectBinding
		{
			get { return m_SimulationObjectBinding; }
			set { m_SimulationObjectBinding = value; }
		}

		/// <summary>
		/// Gets or sets whether or not the object is selected.
		/// </summary>
		public virtual bool Selected
		{
			get{return m_isSelected;}
			set
			{
				if(value==m_isSelected)
					return;
				// The VRL highlight is updated before the field and the event. Handlers of
				// SelectedChanged therefore see the scene already showing the new state.
				if (Edgtr.Inst.Sedu || Edgtr.Inst.Nied)
					SetSelectedVrl(value);
				m_isSelected=value;
				OnSelectedChanged();
			}
		}

		#endregion

		/// <summary>
		/// Returns the PGW object used as a property editor for this object.
		/// </summary>
		public PGWEditorBase PGWObject
		{
			get
			{ 
				if(m_pgw == null)
				{
					// Created lazily on first access. Read-only state is decided once at that
					// moment and is not re-evaluated later.
					m_pgw = (PGWEditorBase) base.PropertyEditor;
					m_pgw.IsReadOnly = (Edgtr.Inst.Bed || Edgtr.Inst.Red);
				}
				return m_pgw; 
			}
		}

		public virtual void RescaleObject(double conversionRate)
		{
			if (IsStatusValid)
			{
				SceneNode s = SceneNodeData;
				// Only the position is scaled. Rotation and scale are left as they are.
				if (s != null)
					s.Position *= conversionRate;
			}
		}


		/// <summary>
		/// Returns the PGW object for property editing.
		/// </summary>
		public override IPropertyEditor PropertyEditor
		{
			get{ return PGWObject; }
		}


		/// <summary>
		/// Returns the BC's child nodes for the explorer tree.
		/// </summary>
		/// <returns>A one-dimensional array of BC's; null of no children exists.</returns>
		public override BCExplorerBase[] GetChildren()
		{
			return null;
		}


		/// <summary>
		/// Determines if this object as represented in the explorer tree can be deleted.
		/// </summary>
		public override bool IsDeleteEnabled 
		{ 
			get
			{
				return IsStatusValid && IsEditable;
			}
		}


		/// <summary>
		/// Determines if this object as represented in the explorer tree can be renamed.
		/// </summary>
		public override bool IsRenameEnabled 
		{ 
			get
			{
				return IsStatusValid && IsEditable;
			}
		}
		
		/// <summary>
		/// Rename the object.
		/// </summary>
		/// <param name="info">Includes rename information, such as the new name.</param>
		/// <returns>Returns whether or not the object was renamed successfully.</returns>
		public override bool Rename(RenameInfo info)
		{
			try
			{
				// Setting the name on the property editor performs validation. Any exception is
				// treated as an invalid or duplicate name and reported, and false is returned.
				PGWObject.Name = info.NewName;
				info.DirtyStatusHandled = true;
				info.UpdateList = null;
				return true;
			}
			catch
			{
				CReports.ReportInfo("Invalid or non-unique name.");
			}
			return false;
		}

		/// <summary>
		/// Removes the object from the scene, but does not actually delete it.
		/// </summary>
		/// <returns>True = success</returns>
		public virtual bool ActionRemove()
		{
			return false;
		}
		
		/// <summary>
		/// Deletes the object.
		/// </summary>
		/// <param name="deleteInfo">Includes delete information, such as a list of objects to delete.</param>
		/// <returns>Returns whether or not the object was deleted successfully.</returns>
		public override bool Delete(DeleteInfo deleteInfo)
		{
			// Dirty status and notifications are marked handled here. Actual removal is left to
			// ActionRemove, which in the base removes nothing and returns false.
			deleteInfo.DirtyStatusHandled = true;
			deleteInfo.DeleteNotificationList = null;
			return ActionRemove();	
		}

		#region Explorer Tree Notifications

		/// <summary>
		/// Determines if the editing the object should be enabled.
		/// </summary>
		/// <remarks>Derived classes should override if OpenEditorOnInsert should be true.</remarks>
		public override bool OpenEditorOnInsert
		{
			get{return false;}
		}


		public override int SortingPriority
		{
			get{ return 1; }
		}

		public override System.Collections.IComparer Comparer
		{
			get{ return null; }
		}
		
		#endregion

		#endregion

		public override string ExplorerID
		{
			get{ return "EditorExplorerToolWindow"; }
		}

		#region Explorer Prefix Icon

		public override string PrefixIconKey
		{
			get
			{
				// Lock takes priority over a broken binding. A locked and unbound object shows
				// only the lock icon. Keep this order in step with PrefixIconToolTip.
				if (SceneNodeData != null && SceneNodeData.IsLocked)
					return PREFIX_ICON_LOCKED;

				if (m_SimulationObjectBinding == SimulationObjectBindingType.Unbound)
					return PREFIX_ICON_UNBOUND;

				return null;
			}
		}
		public override string PrefixIconToolTip
		{
			get
			{
				// Same priority order as PrefixIconKey, so the tooltip always matches the icon
				// shown.
				if (SceneNodeData != null && SceneNodeData.IsLocked)
					return PREFIX_ICON_TOOLTIP_LOCKED;

				if (m_SimulationObjectBinding == SimulationObjectBindingType.Unbound)
					return PREFIX_ICON_TOOLTIP_UNBOUND;

				return null;
			}
		}

		#endregion
		
		#region IActionHistoryContext

		/// <summary>
		/// gets whether operations related to the object, such as move, resize are worth recording
		/// </summary>
		public bool IsHistoryEnabled
		{
			get
			{
				// History is delegated to the form of the scene this node was created in. Without
				// one, the open scene window is used. With neither, history is disabled.
				if (m_engineControl != null) // opened scene
					return ((IActionHistoryContext)m_engineControl.ParentForm).IsHistoryEnabled;
				
				Vis3dServiceProvider sp = Vis3dServiceProvider.Instance;
				return sp.IsSceneWindowOpened && ((IActionHistoryContext)sp.GetSceneWindowInstance()).IsHistoryEnabled;
			}
		}

		public ActionHistory History
		{
			get
			{
				// Returns null when no scene is open. Callers must handle a missing history.
				if (m_engineControl != null) // opened scene
					return ((IActionHistoryContext)m_engineControl.ParentForm).History;
				
				Vis3dServiceProvider sp = Vis3dServiceProvider.Instance;
				if (sp.IsSceneWindowOpened)
					return ((IActionHistoryContext)sp.GetSceneWindowInstance()).History;
				
				return null;
			}
		}

		public ActionHistoryPath GetRootPath()
		{
			if (m_engineControl != null) // opened scene?
				return ((IActionHistoryContext)m_engineControl.ParentForm).GetRootPath();
			
			Vis3dServiceProvider sp = Vis3dServiceProvider.Instance;
			if (sp.IsSceneWindowOpened)
				return ((IActionHistoryContext)sp.GetSceneWindowInstance()).GetRootPath();

			return null;
		}

		/// <summary>
		/// Returns the related object when history path root is the given context object
		/// </summary>
		public object GetContextByRootPath(ActionHistoryPath path)
		{
			// opened scene
			if (m_engineControl != null)
				return ((IActionHistoryContext)m_engineControl.ParentForm).GetContextByRootPath(path);

			Vis3dServiceProvider sp = Vis3dServiceProvider.Instance;
			if (sp.IsSceneWindowOpened)
				return ((IActionHistoryContext)sp.GetSceneWindowInstance()).GetContextByRootPath(path);
			
			return null;
		}
		#endregion

		#region IDisposable

		public virtual void Dispose() { }
		#endregion
		
		#region Vrl
		/// <summary>
		/// Event receives notifications when the Selected property has changed.
		/// </summary>
		event Action<BCSceneObjectBase> m_selectedChanged;
		public event Action<BCSceneObjectBase> SelectedChanged { add { m_selectedChanged += value; } remove { m_selectedChanged -= value; } }
		/// <summary>
		/// Derived classes create m_vrlNode here. They should call the base so m_engineControl is
		/// set.
		/// </summary>
		public virtual void CreateVrlNode(VRL.Batch batch, int parentID = -32768)
		{
			// The base only records the engine control. This is what makes the history members
			// delegate to that scene's form.
			m_engineControl = batch.EngineControl;
		}

		/// <summary>
		/// Adds the business class to the scene and graphically display it.
		/// </summary>
		/// <param name="bcObj">The business class to add.</param>
		/// <returns>The added business class, or null if there is no scene object manager.</returns>
		public BCSceneObjectBase AddToScene(BCSceneObjectBase bcObj)
		{
			if (m_sceneObjectManager != null)
			{
				m_sceneObjectManager.Add_OM_VRL_Object(bcObj);
				return bcObj;
			}
			return null;
		}

		/// <summary>
		/// Adds a Data Object to the Scene - creates a BC and graphically display it.
		/// </summary>
		/// <param name="obj">The Data Object to add.</param>
		/// <returns>The created business class, or null if there is no scene object manager.</returns>
		public BCSceneObjectBase AddToSceneObjectManager(DSBase obj, bool initVRL=true)
		{
			if (m_sceneObjectManager != null)
			{
				// With initVRL false, the object is added to the manager without creating its VRL
				// representation.
				if (initVRL)
					return m_sceneObjectManager.Add_OM_VRL_Object(obj);
				else
					return m_sceneObjectManager.AddObject(obj);
			}
			return null;
		}

		public virtual void SetSelectedVrl(bool value)
		{
			// IgnoreVrlUpdate blocks only this path. SelectVrlNode and UnselectVrlNode ignore the
			// flag.
			if (!IgnoreVrlUpdate && m_vrlNode != null)
				m_vrlNode.SetSelected(value);
		}
		/// <summary>
		/// Stores a reference to the SceneObject Manager.
		/// </summary>
		/// <param name="sceneObjectManager">Scene Objet Manager to store</param>
		public void SetSceneObjectManagerReference(SceneObjectManager sceneObjectManager)
		{
			m_sceneObjectManager = sceneObjectManager;
		}

		public void UnselectVrlNode()
		{
			if (m_vrlNode != null)
				m_vrlNode.SetSelected(false);
		}

		public void SelectVrlNode()
		{
			if (m_vrlNode != null)
				m_vrlNode.SetSelected(true);
		}

		protected virtual	void OnSelectedChanged()
		{
			// SuspendUpdates silences the event, but the selected state itself still changes.
			if(!SuspendUpdates && m_selectedChanged != null) m_selectedChanged(this);
		}

		public void SetVisible(VRL.Batch batch, bool flag)
		{
			if (m_vrlNode != null)
				m_vrlNode.SetVisible(batch, flag);
		}

		/// <summary>
		/// Does nothing when no VRL node exists; selection is then left untouched as well.
		/// </summary>
		public virtual void SwitchToSimMode(VRL.Batch batch)
		{
			if(m_vrlNode!=null)
			{
				m_vrlNode.SwitchToSimMode(batch);

				// Entering sim mode clears selection directly on the field. No SelectedChanged
				// event is raised and no VRL deselect call is made.
				m_isSelected = false;
			}
		}
		public virtual void SwitchToEditMode(VRL.Batch batch)
		{
			if(m_vrlNode!=null)
				m_vrlNode.SwitchToEditMode(batch);
		}
		/// <summary>
		/// moves the scene node to the height of the node that is at that position
		/// </summary>
		public virtual void MoveOnTop()
		{
			SceneNode sn = (SceneNode) Data;

			// Runs a private batch and reads its single result as the new position. The position
			// is cloned so the node does not share the vector with the batch result.
			VRL.Batch batch = VRL.Batch.Instance;
			MoveOnTop(batch);
			batch.Run();
			Vector v = (Vector)batch.SingleResult;
			sn.Position = v.Clone();
		}
		/// <summary>
		/// moves the scene node to the height of the node that is at that position, uses a exisiting batch
		/// to be used to export the script
		/// you have to store the new location manually
		/// </summary>
		public void MoveOnTop(VRL.Batch batch)
		{
			m_vrlNode.MoveOnTop(batch);
		}

		public Vector[] ElementsToVectors(ISceneElement[] elements)
		{
			List<Vector> list = new List<Vector>();
			foreach (ISceneElement e in elements)
				list.Add(e.Position);
			return list.ToArray();
		}

		/// <summary>
		/// Returns {position, rotation} for an object placed on a connector at a relative position.
		/// The rotation is the horizontal angle of the local segment direction minus 90 degrees
		/// about Z.
		/// </summary>
		public Vector[] PosRotOnConnector(Vector basePosition, double startPositionRelative, ISceneElement[] elements, bool reverse)
		{
			// Exact 0 and 1 are handled directly from the end elements, without walking the path.
			// Both branches index two neighbouring elements, so the path needs at least two
			// elements.
			if (startPositionRelative == 1) // at the end
				return
					(
						new List<Vector>()
							{
								basePosition + elements[(elements.Length - 1)].Position,
								(elements[(elements.Length - 1)].Position - elements[(elements.Length - 2)].Position).HorizontalAngle2  - new Vector(0, 0, 90)
							}
					).ToArray();
				
			else if (startPositionRelative == 0) // at the beginning
				return
					(
						new List<Vector>()
							{
								basePosition + elements[(0)].Position,
								(elements[(1)].Position - elements[(0)].Position).HorizontalAngle2  - new Vector(0, 0, 90)
							}
					).ToArray();
			else
			{			 // somewhere in between or outside
				Vector[] vectors = ConnectorPart(basePosition, startPositionRelative, elements, false);
				return new Vector[] { vectors[0], (vectors[1] - vectors[0]).HorizontalAngle2 - new Vector(0, 0, 90) };
			}
		}

		/// <summary>
		/// Returns the piece of a connector path from the relative position startPositionRelative
		/// (a fraction of the total path length) to its end. The first point is interpolated onto
		/// the crossing segment.
		/// </summary>
		public Vector[] ConnectorPart(Vector basePosition, double startPositionRelative, ISceneElement[] elements, bool reverse)
		{
			List<Vector> list = new List<Vector>();

			Vector last = null;
			double length = 0;
			foreach (ISceneElement e in elements)
			{
				if (last != null)
					length += (e.Position - last).Length;
				last = e.Position;
			}
			// Total path length times the fraction gives the arc distance where the part starts.
			// For example, points (0,0,0), (10,0,0), (10,10,0) make a length of 20, so 0.25 gives
			// foundStart = 5.
			double foundStart = length * startPositionRelative;
			length = 0;
			last = null;
			bool first = true;
			// Second pass: the running length is rebuilt so that the first segment crossing
			// foundStart can be found. Every point after that crossing is kept.
			foreach (ISceneElement e in elements)
			{
				if (last != null)
				{
					length += (e.Position - last).Length;
					if (length > foundStart)
					{
						// On the crossing segment, an interpolated start point is added once. It
						// lies (length - foundStart) back from the segment end toward the previous
						// point. In the example this is (10,0,0) moved 5 toward (0,0,0), which is
						// (5,0,0), followed by (10,0,0) and (10,10,0).
						if (first)
						{
							Vector lpd = last - e.Position;
							lpd.SetLength(length - foundStart);
							lpd = lpd + e.Position;
							first = false;
							list.Add(basePosition + lpd);
						}
						// Element positions are relative. basePosition is added so the result is
						// in scene coordinates.
						list.Add(basePosition + e.Position);
					}
				}
				last = e.Position;
			}

			// Reversal happens after the cut. The part still starts at foundStart measured from
			// the first element, and only the output order is flipped.
			if (reverse)
				list.Reverse();

			return list.ToArray();
		}

		public Vector[] ElementsToVectorsAbsolute(Vector basePosition, ISceneElement[] elements, bool reverse)
		{
			List<Vector> list = new List<Vector>();
			foreach (ISceneElement e in elements)
				list.Add(basePosition + e.Position);
			if (reverse)
				list.Reverse();
			return list.ToArray();
		}

		/// <summary>
		/// Gets the EngineControl ID for this Scene Node.  This ID is returned from the VRL during a create operation.
		/// </summary>
		/// <returns>Engine ID or -1 if it does not exist.</returns>
		public int GetEngID()
		{
			// -1 marks "no VRL node yet", since any real ID comes from the VRL on create.
			if (m_vrlNode == null)
				return -1;
			return m_vrlNode.ID;
		}

		/// <summary>
		/// Returns the coordinates of the bounding box in the scene.
		/// </summary>
		/// <returns>
		/// 2 Vectors of the opposite ends of the bounding box.
		/// .. index 0: lower left
		/// .. index 1: upper right
		/// </returns>
		public virtual Vector[] GetBoundingEdges()
		{
			if(m_vrlNode != null)
				return m_vrlNode.GetBoundingEdges();
			// Bounding data exists only once a VRL node has been created.
			throw new Exception(string.Format("VRL did not initialize of cclass '{0}' with name '{1}'", Data.GetType(), Data.Name));
		}
		/// <summary>
		/// Returns the bunding box width in Scene units.
		/// </summary>		
		public virtual double GetWidth()
		{
			Vector[] d = GetBoundingEdges();
			// Absolute X extent, so the edge order does not affect the sign.
			return Math.Abs(d[1].X - d[0].X) ;
		}

		/// <summary>
		/// Get the numbers used for zoom to extents for this object.
		/// </summary>
		/// <returns>index 0 = total zoom size,  index 1 = (optional) api zoom size, null = no zooming defined</returns>
		public virtual double[] GetZoomNumbers()
		{
			// Default zoom numbers. Index 0 is used by GetPositionAndWidth as the extent
			// multiplier.
			return new double[] { 7, 3 };
		}

		/// <summary>
		/// Runs its own batch. Use the batch overload to combine the recreate with other VRL
		/// operations.
		/// </summary>
		protected virtual void Recreate()
		{
			VRL.Batch batch = VRL.Batch.Instance;
			Recreate(batch);
			batch.Run();
		}

		protected virtual void Recreate(VRL.Batch batch)
		{
			// The old ID must be read before Delete. CreateVrlNode replaces the node, and the
			// manager needs the old ID to re-key this object to the new one.
			int oldid = m_vrlNode.ID;
			m_vrlNode.Delete(batch);
			// Called with the default parentID, so any parent given at first creation is not
			// passed again here.
			CreateVrlNode(batch);
			m_sceneObjectManager.UpdateVrlNodeID(oldid, this);
		}

		public virtual Vector[] GetPositionAndWidth()
		{
			Vector[] edges = GetBoundingEdges();

			// Centre of the bounding box in X/Y, with Z forced to 0. For example, edges (2,4) and
			// (8,6) give (5,5,0).
			Vector pos = new Vector(
			((edges[1].X - edges[0].X) / 2) + edges[0].X,
			((edges[1].Y - edges[0].Y) / 2) + edges[0].Y, 0);

			// Size is the larger of the X and Y extents, scaled by the first zoom number. The
			// example gives max(6,2) = 6, and 6 * 7 = 42 with the default zoom numbers.
			double size = ((edges[1].X - edges[0].X) > (edges[1].Y - edges[0].Y) ? (edges[1].X - edges[0].X) : (edges[1].Y - edges[0].Y));

			return new Vector[] { pos, new Vector(size * GetZoomNumbers()[0]) };
		}

		public virtual void RefreshApplicationObjectSize(VRL.Batch batch)
		{
			SceneNode sn = (SceneNode) Data;
			if (m_vrlNode == null) return;
			m_vrlNode.SetPosRotScale(batch, sn);
		}

		public virtual void SetPosRot(VRL.Batch batch, Vector position, Vector rotation)
		{
			m_vrlNode.SetPosition(batch, position);
			m_vrlNode.SetRotation(batch, rotation);
		}
		
		public virtual void RefreshBaseUnitSized(VRL.Batch batch)
		{
			RefreshApplicationObjectSize(batch);
		}
		
		public virtual void OnPropertyChanged(string propertyName)
		{
			// Property changes are ignored until a VRL node exists, or while IgnoreVrlUpdate is
			// set.
			if (m_vrlNode == null || IgnoreVrlUpdate)
				return; 
				
			if (propertyName == "Locked")
				m_vrlNode.SetLock(SceneNodeData.IsLocked);

			// Any transform-related property pushes the whole position, rotation and scale from
			// the scene node.
			if (propertyName == "Position"
				|| propertyName == "Rotation"
				|| propertyName == "Scale" || propertyName == "Size")	// all objects by implementing SceneNode
				m_vrlNode.SetPosRotScale(SceneNodeData);
		}
		
		public virtual void RemoveFromScene()
		{
			// Dispose is called even when no VRL node exists, so the object is torn down either
			// way.
			if (m_vrlNode != null)
				m_vrlNode.Delete();
			Dispose();
		}
		public virtual void RemoveFromScene(VRL.Batch batch)
		{
			if (m_vrlNode != null)
				m_vrlNode.Delete(batch);
			Dispose();
		}
		#endregion //VRL END
	}
}
