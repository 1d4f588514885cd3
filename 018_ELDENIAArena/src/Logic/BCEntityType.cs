using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.Logic.Helpers;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;
using ELDENIA.DataStore.Engine;
using EngineLibrary;

namespace ELDENIA.Arena.Logic
{
	

	/// <summary>
	/// Business data element class implementing the logic for the Entity Data Element in the OM.
	/// </summary>
	[BusinessClass("ELDENIA.Arena3D.Design.Entity")]
	public class BCEntityType : BCSimulationObjectBase
	{
		#region Constants

		public const string DATA_CLASS = "Entity";
		public const string ICON_KEY = "entity";

		#endregion

		#region Fields

		private Dictionary<string, BoundingBox> m_boundigBoxes;
		private Scene m_scene;

		#endregion

		#region Methods
		/// <summary>
		/// Creates a Visualization element.
		/// </summary>
		/// <returns></returns>
		public override void CreateVrlNode(Batch batch, int parentID = -32768)
		{
			// Save information from the OM to make it easier mapping between the data elements.
			m_boundigBoxes = new Dictionary<string,BoundingBox>();
			// The fixed parent ID is passed on whatever parentID the caller supplied.
			base.CreateVrlNode(batch, -32768);

			m_vrlNode = new EntityNode(batch, Data.Name);
			Entity entityType = Data;
			((EntityNode)m_vrlNode).InitEntityType(entityType.ToArray());
			((EntityNode)m_vrlNode).Create(batch, entityType as SceneNode);

			// Set up state
			if (entityType.PreviewStateIndex + 1 > entityType.Template.States.Count)
			{
				entityType.PreviewStateIndex = entityType.Template.States.Count - 1;
			}
			((EntityNode)m_vrlNode).SetState(batch, entityType.Template.States[entityType.PreviewStateIndex].Name);

			// Default Lock always to false, so the object is in a "clean" state upon creation.
			if (Data.IsLocked)
			{
				// Only a locked entity needs a call, since a new node starts unlocked.
				m_vrlNode.SetLock(batch, Data.IsLocked);
			}

			// Set selected
			if (Selected)
				m_vrlNode.SetSelected(batch, true);

			m_vrlNode.SetActionsOnNode(batch, EActionType.Actions, false);

            // Boxes are measured after the node exists; GetBBox returns an empty box until this
            // has run.
            UpdateBBoxes();
		}

		private void SetState(Batch batch, string stateName)
		{
			ELDENIA.Arena3D.Design.SceneNodeState state = Data.Template.States.GetByArenaName<ELDENIA.Arena3D.Design.SceneNodeState>(stateName);
			if(state != null && state.Mesh.Animation != null)
			{
				((EntityNode)m_vrlNode).StartAnimation(batch, state);
			}
		}

		private void SetState( string stateName)
		{
			Batch batch = Batch.Instance;
			SetState(batch, stateName);
			batch.Run();
		}

		/// <summary>
		/// Called by the parent when the App size is changed
		/// </summary>
		public override void RefreshApplicationObjectSize(Batch batch)
		{
			// This property needs to recreate the whole node.
			Recreate(batch);
		}

		/// <summary>
		/// Called by the parent when the base units are changed
		/// </summary>
		public override void RefreshBaseUnitSized(Batch batch)
		{
			// This property needs to recreate the whole node.
			Recreate(batch);
		}

		// Called to tell the engine to switch from run to edit mode.
		public override void SwitchToEditMode(Batch batch)
		{
			if (m_vrlNode == null)
				return;
			Entity ent = Data;
			m_vrlNode.SwitchToEditMode(batch);
			((EntityNode)m_vrlNode).SetState(batch, ent.Template.States[ent.PreviewStateIndex].Name);
		}

		private void UpdateBBox(ELDENIA.Arena3D.Design.SceneNodeState state)
		{
			int frame = 0;
			// A one-shot animation is measured at its last frame, a looping one at its first; a
			// static mesh uses frame 0.
			if(state.Mesh.Animation != null)
			{
				if (!state.Mesh.Animation.IsLoop)
				{
					frame = state.Mesh.Animation.EndFrame;
				}
				else
				{
					frame = state.Mesh.Animation.StartFrame;
				}
			}
			Vector startCorners = new Vector();
			Vector endCorners = new Vector();
			CStreamObject strm = GraphicResourceProvider.GetResourceFileStream(state.Mesh.ResourceFile);
            // No box is stored when the edges cannot be computed, so GetBBox falls back to an
            // empty box for that state.
            if (GraphicResourceProvider.Instance.SnapshotMaker.GetBoundingBoxEdges(ref startCorners, ref endCorners, strm, state.Mesh.Scale, state.Mesh.Rotation, frame))
            {
                BoundingBox bBox = new BoundingBox(startCorners,endCorners);
				// Add throws on a repeated state name, so two template states with the same name
				// would fail here.
				m_boundigBoxes.Add(state.Name, bBox);
			}
		}

		private void UpdateBBoxes()
		{
			// Cleared first so a rebuild does not hit duplicate keys from an earlier pass.
			m_boundigBoxes.Clear();
			foreach (ELDENIA.Arena3D.Design.SceneNodeState state in Data.Template.States)
			{
				UpdateBBox(state);
			}
		}

		public BoundingBox GetBBox(string stateName)
		{
			if (m_boundigBoxes != null && m_boundigBoxes.ContainsKey(stateName))
			{
				return m_boundigBoxes[stateName];
			}
			// Unknown state names give a default box rather than an exception.
			return new BoundingBox();
		}

		/// <summary>
		/// This method is called by the Presentation in response to a change in the business data.
		/// </summary>
		/// <param name="propertyName"></param>
		public override void OnPropertyChanged(string propertyName)
		{
			// Changes are ignored before the node exists or while updates are suppressed.
			if (m_vrlNode == null || IgnoreVrlUpdate)
				return;

			switch (propertyName)
			{
				case "PreviewState":
					((EntityNode)m_vrlNode).SetState(Data.Template.States[Data.PreviewStateIndex].Name);
					break;
				case "StyleClass":
				case "Size":
					// Style and size change the geometry, so the node is rebuilt rather than
					// patched.
					Recreate();
					break;
				default:
					base.OnPropertyChanged(propertyName);
					break;
			}
		}

		#endregion

		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="obj"></param>
		public BCEntityType(Entity obj) : this(new DataMemberInfo(obj))
		{
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="data"></param>
		public BCEntityType(DataMemberInfo data) : base(data)
		{
			// The owner is assumed to be a Scene; any other owner makes this cast throw.
			m_scene = (Scene)Data.Owner;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Returns the wrapped entity object.
		/// </summary>
		public Entity Data
		{
			get { return (Entity)base.Data; }
		}

		/// <summary>
		/// Sorting priority in the state explorer (higher is better)
		/// </summary>
		public override int SortingPriority
		{
			get { return 5; }
		}

		/// <summary>
		/// Property used to retrieve the object's icon key.
		/// </summary>
		public override string IconKey
		{
			get { return ICON_KEY; }
		}
		
		/// <summary>
		/// Returns the model element's children.
		/// </summary>
		/// <returns></returns>
		public override BCExplorerBase[] GetChildren()
		{
			VDCSceneNodeTemplateLink tempLink = new VDCSceneNodeTemplateLink(Data.Template, Data);
			return new BCExplorerBase[] {new BCSceneNodeTemplateLink(tempLink)};
		}

		/// <summary>
		/// Provides a data V DataMember with the parent data of the element, see also the ELDENIA.ADK.UI.ADKDataMemberInfo class.
		/// </summary>
		public override IMember ParentData
		{
			get
			{
				return new VDCSceneFolderL2(((Scene)Data.Owner), VDCSceneFolderL2Type.Entities);
			}
		}

		#endregion

		#region ACTION


		/// <summary>
		/// Adds a new entity to the given scene.
		/// </summary>
		public static string ActionAdd(IActionHistoryContext historyContext, BCSceneRoot bcScene, string name, bool enforceUniqueValue, Vector position, Vector rotation, double scale)
		{
			Scene scene = bcScene.Data;
			Library omLibrary = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;

			// Name suffixes start at 1 when uniqueness is enforced; otherwise the name is used as
			// given.
			string newName = enforceUniqueValue ? PGWEntityType.GetUniqueName(scene, name, 1) : name;
			string newObjectID = null;

			// The new entity goes at the end, so its history path is built from the current count
			// before adding.
			int indexToAdd = scene.EntityTypes.Count;

			ActionHistoryPath path = PGWEntityType.GetRootPath(indexToAdd);

			historyContext.History.DoAction(
				(s) =>
					{
						
					Entity omEntity = scene.EntityTypes.Add(newName, BCSceneNodeTemplate.GetDefaultTemplate(scene, VDCSimulationObjectType.Entity));
						omEntity.Position = position.Clone();
						omEntity.Rotation = rotation.Clone();
					omEntity.Scale = scale;

						// The second argument is passed as true on every add here and in the undo
						// of a remove.
						BCSceneObjectBase bcEntity = bcScene.AddToSceneObjectManager(omEntity, true);

						var modified = new DataAccess_ObjectModified(bcEntity, ModificationType.Add);
						CStateServiceProvider.Instance.SetState(modified);

						// Set inside the do step, so the returned ID stays null if the action does
						// not run right away.
						newObjectID = omEntity.ID;
						return true;
					}
					,
					(s) =>
						{
							try
							{
								// Undo finds the entity through the history path rather than a
								// captured reference, so it follows the object after later history
								// steps.
								var actionContext = (PGWEntityType)historyContext.GetContextByRootPath(path);
								if (actionContext != null)
								{
									var currentOMEnt = actionContext.Data;
									var currentBCEnt = new BCEntityType(currentOMEnt);
									// The design object is removed before the business object is
									// marked deleted and dropped from the manager.
									currentOMEnt.Remove();
									currentBCEnt.Status = BusinessClassStatus.Deleted;
									bcScene.RemoveFromSceneObjectManager(currentBCEnt.ID);

									var modified1 = new DataAccess_ObjectModified(currentBCEnt, ModificationType.Remove);
									CStateServiceProvider.Instance.SetState(modified1);

									// The parent folder is refreshed so the explorer no longer
									// lists the entity.
									var bcExplorerParent = CDataAccessServiceProvider.Instance.CreateBusinessClass(currentBCEnt.ParentData) as BCExplorerBase;

									if (bcExplorerParent != null)
									{
										var modified2 = new DataAccess_ObjectModified(bcExplorerParent, ModificationType.Update);
										CStateServiceProvider.Instance.SetState(modified2);
									}

									return true;
								}
							}
							catch { }

							return false;
						}
			);

			return newObjectID;
		}

		/// <summary>
		/// Removes the PGW Object from the scene.
		/// </summary>
		/// <returns></returns>
		public override bool ActionRemove()
		{
			// Only an active object can be removed, which guards against removing twice.
			if (Status != BusinessClassStatus.Active)
				return false;

			Entity omEntity = Data;
			Scene scene = (Scene)omEntity.Owner;
			Library omLibrary = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;

			// Save state to undo action
			string oldName = omEntity.Name;
			// Position and rotation are cloned so later edits to the removed object cannot change
			// what undo restores.
			Vector oldPosition = omEntity.Position.Clone();
			Vector oldRotation = omEntity.Rotation.Clone();
			double oldScale = omEntity.Scale;
			bool oldLocked = omEntity.IsLocked;
			string templateID = omEntity.TemplateID;

			ActionHistoryPath path = PGWObject.GetRootPath();

			bool ok = History.DoAction(
				(s) =>
					{
						try
						{
							// The entity is looked up through the path at run time, so a redo
							// after undo acts on the recreated object.
							var actionCtx = (PGWEntityType)GetContextByRootPath(path);
							if(actionCtx != null)
							{
								var currentEntity = actionCtx.Data;
								RemoveFromSceneObjectManager(currentEntity);
								var currentBCEntityType = new BCEntityType(currentEntity);

								//omEntity is not a valid dataobject for garbage collection because it belongs to the Ogre scene.
								//This causes two issues: 1) omEntity cannot be reused, and 2) the Ogre resources remains in memory.
								//Here we need to remove the omEntity physically from the scene to provide proper garbage collection.
								currentEntity.Remove();

								currentBCEntityType.Status = BusinessClassStatus.Deleted;

								var modified1 = new DataAccess_ObjectModified(currentBCEntityType, ModificationType.Remove);
								CStateServiceProvider.Instance.SetState(modified1);

								var bcExplorerParent = CDataAccessServiceProvider.Instance.CreateBusinessClass(currentBCEntityType.ParentData) as BCExplorerBase;

								if (bcExplorerParent != null)
								{
									var modified2 = new DataAccess_ObjectModified(bcExplorerParent, ModificationType.Update);
									CStateServiceProvider.Instance.SetState(modified2);
								}

								return true;
							}
						}
						catch
						{
						}

						return false;
					}
					,
					(s) =>
						{
							// The template is looked up by its saved ID in the library; undo fails
							// if that template no longer exists.
							Entity newEnt = scene.EntityTypes.Add(oldName, omLibrary.Templates[templateID]);

							//Reinsert at proper position
							int index = PGWEditorBase.ParseCollectionIndexFromPath(path);
							// The entity is first added at the end and then moved back to its old
							// index when that index is still in range.
							if (index > -1 && index < scene.EntityTypes.Count)
							{
								scene.EntityTypes.Move(index, newEnt);
							}

							newEnt.Position = oldPosition.Clone();
							newEnt.Rotation = oldRotation.Clone();
							newEnt.Scale = oldScale;
							// The lock flag is restored as well, unlike ActionAdd, which always
							// leaves it at its default.
							newEnt.IsLocked = oldLocked;

							AddToSceneObjectManager(newEnt, true);

							var bcEntity = new BCEntityType(newEnt);
							var modified = new DataAccess_ObjectModified(bcEntity, ModificationType.Add);
							CStateServiceProvider.Instance.SetState(modified);

							return true;
						}
			);

			return ok;
		}

		#endregion
		
	}
}
