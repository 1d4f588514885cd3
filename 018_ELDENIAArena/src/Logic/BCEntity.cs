using System;
using System.Windows.Forms;
using System.Collections.Generic;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena.SimanDataProvider;
using Entity = ELDENIA.Arena3D.Design.Entity;
using Queue = ELDENIA.Arena.SimanDataProvider.Queue;
using Resource = ELDENIA.Arena.SimanDataProvider.Resource;
using HoldingArea = ELDENIA.Arena.SimanDataProvider.HoldingArea;
using TransporterUnit = ELDENIA.Arena.SimanDataProvider.TransporterUnit;
using Scene = ELDENIA.Arena3D.Design.Scene;
using SimanStorage = ELDENIA.Arena.SimanDataProvider.Storage;
using Storage = ELDENIA.Arena3D.Design.Storage;
using Route = ELDENIA.Arena3D.Design.Route;

using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena.LicenseProvider;
using ELDENIA.Arena.UI.Services.Arena;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// This class is a wrapper class for a Simulation Entity object
	/// </summary>
	public class BCEntity : BCSimulationObjectBase
	{
		#region states
		/// <summary>
		/// Name of entity state that is representation of 3DCore template default entity image
		/// </summary>
		public const string ENTITY_STATE_IMAGE = "Image";

		/// <summary>
		/// Prefix of all entity states
		/// </summary>
		public const string ENTITY_STATE_PREFIX = "Image¦";

		/// <summary>
		/// Name of entity state that is representation of 3DCore template entity image during transfer
		/// </summary>
		public const string ENTITY_STATE_TRANSFER = "Image¦Transfer";

		/// <summary>
		/// Name of entity state that is representation of 3DCore template entity image in queue
		/// </summary>
		public const string ENTITY_STATE_QUEUE = "Image¦Queue";

		/// <summary>
		/// Name of entity state that is representation of 3DCore template entity image in seize area
		/// </summary>
		public const string ENTITY_STATE_SEIZE = "Image¦Seize";

		/// <summary>
		/// Name of entity state that is representation of 3DCore template entity image in storage
		/// </summary>
		public const string ENTITY_STATE_STORAGE = "Image¦Storage";

		/// <summary>
		/// When add new template-dependent state, declare it in this enum.
		/// In other method, update map in 'SubStateTranslateDict'.
		/// If nothing else works, use default value 'Undefined'
		/// </summary>
		public enum EntitySubStateType
		{
			/// <summary>
			/// Undefined stays 0 so a fresh field defaults to it, and it maps to the plain "Image"
			/// state when no matching template state exists.
			/// </summary>
			Undefined = 0,
			Transfer,
			Queue,
			Seize,
			Storage
		}

		/// <summary>
		/// Entity substate dictionary
		/// Translated default template state names to correspond to State names in Entity state dictionary
		/// </summary>
		public static Dictionary<EntitySubStateType, string> SubStateTranslateDict =
			new Dictionary<EntitySubStateType, string>
				{
					{EntitySubStateType.Undefined, ENTITY_STATE_IMAGE},
					{EntitySubStateType.Transfer, ENTITY_STATE_TRANSFER},
					{EntitySubStateType.Queue, ENTITY_STATE_QUEUE},
					{EntitySubStateType.Seize, ENTITY_STATE_SEIZE},
					{EntitySubStateType.Storage, ENTITY_STATE_STORAGE}
				};

		#endregion states
	
		/// <summary>
		/// The scene is taken from the owner of the design entity in the constructor, and all
		/// route, queue, resource, storage and transporter lookups below go through it.
		/// </summary>
		private Scene m_scene;
		private SimanDataProvider.Entity m_smEntity;
		/// <summary>
		/// Substate of Entity. Determines current view of entity
		/// </summary>
		private EntitySubStateType m_subState = EntitySubStateType.Undefined;

		/// <summary>container of entity - seize, storage or queue</summary>
		private IAnimationContainer m_container;
		private BCEntityType m_ccEntityType;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="obj">An entity (instance of BO entity)</param>
		public BCEntity(Entity obj)
			: this(new DataMemberInfo(obj))
		{
		}
		

		/// <summary>
		/// The owner of the design data must be a Scene, or the cast in the body throws.
		/// </summary>
		public BCEntity(DataMemberInfo data)
			: base(data)
		{
			m_scene = (Scene)Data.Owner;
		}

		public Entity Data
		{
			get
			{
				return (Entity)base.Data;
			}
		}

		/// <summary>
		/// Event arises when animation object engine model change event appear
		/// </summary>
		/// <param name="sender">event sender</param>
		/// <param name="args">event arguments</param>
		protected override void AnimationObjectChanged(object sender, ObjectChangeEventArgs args)
		{
			// The simulation entity is cached before the base handler runs, so the helpers called
			// below see the object from this event.
			m_smEntity = (SimanDataProvider.Entity) args.Object;

			try
			{
				base.AnimationObjectChanged(sender, args);

				switch (args.ChangeType)
				{
					case ObjectChangeType.Property:
						switch (args.Property)
						{
							// Property 3 starts a travel animation; it is skipped until the node
							// exists and the entity has a path.
							case 3:
								if (m_smEntity.Path != null && m_vrlNode != null)
									TransferFromStation();
								break;

							// Property 256 rebuilds the picture, and it is also the only place
							// where the node is first created, so events handled earlier on a
							// node-less entity are ignored.
							case 256:
								SetPicture();
								break;
						}
						break;

					case ObjectChangeType.Removed:
						// Property -1 on delete removes the whole object; property 257 removes the
						// entity from its container, and only from the one it is currently
						// recorded in.
						if (args.Property == -1)
						{
							m_sceneObjectManager.RemoveObject(Data.ID);
						}
						else if (m_vrlNode != null && args.Property == 257 && m_container == args.Value)
						{
							if (m_container is HoldingArea)
								RemoveFromSeize((HoldingArea) args.Value, true);
							else if (m_container is SimanStorage)
								RemoveFromStorage((SimanStorage) args.Value, true);
							else if (m_container is Queue)
								RemoveFromQueue((Queue) args.Value, true);
						}
						break;

					case ObjectChangeType.Added:
						// Property 257 on insert moves the entity into a new place; the old
						// container is kept so it can be emptied after the new one accepts the
						// entity.
						if (m_vrlNode != null && args.Property == 257)
						{
							IAnimationContainer oldContainer = m_container;

							bool flag = false;
							// Arriving at a station just hides the node; flag stays false, so the
							// previous container is not cleaned here.
							if (args.Value is SimanDataProvider.Station)
							{
								if (m_vrlNode != null)
								m_vrlNode.HideNodeAfterMilliseconds(0);
							}
							else if (args.Value is HoldingArea)
							{
								HoldingArea ha = (HoldingArea) args.Value;
								// Holding areas whose parent is not a resource are ignored and
								// leave flag false.
								if (ha.Parent is Resource)
									flag = SeizeToResource(ha);
							}
							else if (args.Value is SimanStorage)
								flag = AppendIntoStorage((SimanStorage) args.Value);
							else if (args.Value is Queue)
								flag = AppendIntoQueue((Queue) args.Value);

							// clean previous container
							if(oldContainer != null)
							if (flag && oldContainer != args.Value)
							{
								// The old container is only emptied when the new one accepted the
								// entity and differs from it, and with hide false, because the
								// entity is now shown in its new place.
								if (oldContainer is HoldingArea)
									RemoveFromSeize((HoldingArea)oldContainer, false);
								else if (oldContainer is SimanStorage)
									RemoveFromStorage((SimanStorage)oldContainer, false);
								else if (oldContainer is Queue)
									RemoveFromQueue((Queue)oldContainer, false);
							}
						}
						break;
				}
			}
			catch (Exception ex)
			{
				// Errors are reported rather than rethrown so one failed event does not stop later
				// change events from being handled.
				CReports.ReportError(ex);
			}
		}

		private bool SeizeToResource(HoldingArea holdingArea)
		{
			Resource smResource = (Resource)holdingArea.Parent;
		
			// The substate is set before the lookups, so it changes even when the method returns
			// false.
			m_subState = EntitySubStateType.Seize;

			Scene scene = this.m_scene;
			// The index in the simulation holding area gives the slot, and the design resource is
			// matched to the simulation resource by its Arena name.
			int arrayIndex = holdingArea.IndexOf(m_smEntity);
			ELDENIA.Arena3D.Design.Resource owner = scene.Resources.GetByArenaName<ELDENIA.Arena3D.Design.Resource>(smResource.Name);
			if (owner == null || owner.Seize == null) return false;
			BCHoldingArea bc = (BCHoldingArea)m_sceneObjectManager.GetBClass(owner.Seize.ID);

			if (bc == null) return false;
			bc.AddEntity(this, arrayIndex, ((SceneNode)owner).Position, ((SceneNode)owner).Rotation);
			
			m_container = holdingArea;
			return true;
		}

		private bool AppendIntoQueue(Queue queue)
		{
			// As with seizing, the substate is recorded before any check can return false.
			m_subState = EntitySubStateType.Queue;

			if (queue == null) return false;
			BCQueue bc;
			int arrayIndex = queue.IndexOf(m_smEntity);
			ELDENIA.Arena3D.Design.Queue owner = this.m_scene.Queues.GetByArenaName<ELDENIA.Arena3D.Design.Queue>(queue.Name);
			if (owner == null) return false;
			bc = (BCQueue)m_sceneObjectManager.GetBClass(owner.ID);
			if (bc == null) return false;

			bc.AddEntity(this, arrayIndex, queue);
			m_container = queue;
			return true;
		}

		private bool AppendIntoStorage(SimanStorage storage)
		{
			m_subState = EntitySubStateType.Storage;

			if (storage == null) return false;
			BCStorage bc;
			int arrayIndex = storage.IndexOf(m_smEntity);
			Storage owner = this.m_scene.Storages.GetByArenaName<Storage>(storage.Name);
			if (owner == null) return false;
			bc = (BCStorage)m_sceneObjectManager.GetBClass(owner.ID);
			if (bc == null) return false;

			bc.AddEntity(this, arrayIndex);
			m_container = storage;
			return true;
		}

		private void JoinToTransporter(TransporterUnit transUnit, bool flag)
		{
			// The caller decides the direction: with flag true the entity is placed on the ride
			// point and parented to the unit, otherwise it is put back at its own design position
			// and unparented.
			SimanDataProvider.Entity smEntity = (SimanDataProvider.Entity)m_animation;
			ELDENIA.Arena3D.Design.Entity ar3dEntity = Data;
			EntityNode vrlEntityNode = (EntityNode)m_vrlNode;
			// The container is cleared first, so the entity counts as being on a transporter only
			// after a successful attach to a ride point.
			m_container = null;
			SimanDataProvider.Transporter smTransporter = transUnit.Parent;
			ELDENIA.Arena3D.Design.Transporter transporter = this.m_scene.Transporters.GetByArenaName<ELDENIA.Arena3D.Design.Transporter>(smTransporter.Name);
			if(transporter != null)
			{
				Batch batch = Batch.Instance;
				ELDENIA.Arena3D.Design.TransporterUnit transporterUnit = transporter.TransporterUnits.GetBySimIndex(transUnit.Number);
				if(flag)
				{
					// Without a ride point nothing is attached, but the batch still runs.
					if(transporter.RidePoint != null)
					{
						SceneNode ar3dNode = transporter.RidePoint;
						vrlEntityNode.SetPosition(batch, ar3dNode.Position, false);
						vrlEntityNode.SetRotation(batch, ar3dNode.Rotation);
						vrlEntityNode.SetVisible(batch, smEntity.Displayable);
						vrlEntityNode.SetParent(batch, m_sceneObjectManager.GetBClass(transporterUnit.ID).GetEngID());
						m_container = transUnit;
					}
				}
				else
				{
					vrlEntityNode.SetPosition(batch, ar3dEntity.Position, false);
					vrlEntityNode.SetRotation(batch, ar3dEntity.Rotation);
					vrlEntityNode.SetVisible(batch, true);
					vrlEntityNode.RemoveParent(batch, m_sceneObjectManager.GetBClass(transporterUnit.ID).GetEngID());
				}
				batch.Run();
			}
			else
			{
				// A transporter missing from the scene is an error, so the event handler reports
				// it.
				throw new Exception(string.Format("There is no Transporter with name '{0}'", smTransporter.Name));
			}
		}

		public override void RemoveFromScene(Batch batch)
		{
			SimanDataProvider.Entity smEntity = (SimanDataProvider.Entity)m_animation;
			base.RemoveFromScene(batch);
			// The base removal runs first, then the design entity is dropped from the scene's
			// entity list.
			m_scene.Entities.Remove(Data);
		}

		/// <summary>
		/// Named method with all sequential graphical model methods for changing station
		/// </summary>
		private void TransferFromStation()
		{
			SimanDataProvider.Entity smEntity = (SimanDataProvider.Entity) m_animation;

			m_subState = EntitySubStateType.Transfer;

			EntityNode vrlEntityNode = (EntityNode) m_vrlNode;

			string path = smEntity.Path.BeginStation.Name;
			string path2 = smEntity.Path.EndStation.Name;
			bool isDirectionReversed = false;
			// Routes are stored one way; if there is none from begin to end, the reverse route is
			// used and its points are walked backwards. With no route in either direction nothing
			// is animated.
			Route route = m_scene.GetRouteByLocations(path, path2);
			if(route == null)
			{
				route = m_scene.GetRouteByLocations(path2, path);
				isDirectionReversed = true;
			}
			if (route != null)
			{
				Batch batch = Batch.Instance;

				SetState(batch, ENTITY_STATE_TRANSFER);
				
				ELDENIA.Arena3D.Design.Vector[] route_points = ElementsToVectorsAbsolute(route.Position, route.ToArray(), isDirectionReversed);

				// The transfer state was already set above, so no state name is passed and the
				// plain line animation is used.
				CreateLineTransferAnimation(batch, smEntity.Duration, route_points, "");

				batch.Run();
			}
		}

		private void SetPicture()
		{
			SimanDataProvider.Entity simEntity = (SimanDataProvider.Entity)m_animation;

			// The simulation value names the entity type picture; an unknown name leaves the
			// entity unchanged.
			ELDENIA.Arena3D.Design.Entity entity = m_scene.EntityTypes.GetByName(simEntity.Value);
			if (entity == null) return;

			const double xyz_offset = 10.0;

			m_ccEntityType = (BCEntityType)m_sceneObjectManager.GetBClass(entity.ID);
			
			Data.Template = entity.Template;
			// New entities start 10 units up the Z axis; an existing node keeps its current
			// position and rotation instead.
			Data.Position = new ELDENIA.Arena3D.Design.Vector(0, 0, xyz_offset);

			Batch batch = Batch.Instance;
			// set node state
			string nodeState = null;
			if (m_vrlNode != null)
			{
				Data.Position = m_vrlNode.GetPosition().Clone();
				Data.Rotation = m_vrlNode.GetRotation().Clone();
				// The current state may not exist in the new template, so it falls back to the
				// substate's state, then to "Image", then to an empty name.
				nodeState = VerifyAndCorrectState(((AnimatedMeshNode)m_vrlNode).GetCurrentState());

				((AnimatedMeshNode)m_vrlNode).RemoveAllStates(batch);
				((AnimatedMeshNode)m_vrlNode).AddAllStates(batch, Data.ToArray(), false);
				((AnimatedMeshNode) m_vrlNode).SetState(batch, nodeState);
			}
			else
			{
				// A new node has no previous state, so it is created with a null state name and
				// stays hidden until it is placed somewhere.
				m_vrlNode = new EntityNode(batch, entity.Name);
				((EntityNode)m_vrlNode).Init(Data.ToArray());
				((EntityNode)m_vrlNode).Create(batch, Data);
				((EntityNode)m_vrlNode).SetState(batch, nodeState);

				HideEntity(batch); // Entities aren't displayed by default (need to create them first!)
			}
			batch.Run();

			// The engine id is registered after the batch runs, so it refers to a node that has
			// been created.
			m_sceneObjectManager.SetVrlId(this, GetEngID());
		}

				#region batch animation

		#region Public methods 

				/// <summary>
				/// First step of line entity transfer animation
				/// </summary>
				/// <param name="batch">VRL batch</param>
				/// <param name="duration">Duration of transfer</param>
				/// <param name="transferPoints">Route points</param>
				/// <param name="stateName">Name of new entity state</param>
		public void CreateLineTransferAnimation(Batch batch,
												double duration,
												Vector[] transferPoints,
												string stateName = "")
		{
			AnimatedMeshNode vrlMeshNode = (AnimatedMeshNode)m_vrlNode;
			if (m_vrlNode != null)
			{
				// The global transfer end time only ever moves later, so it tracks the latest end
				// among all running transfers.
				if(EntityTransferInfo.EndSimTime < batch.TNOW + duration)
				{
					EntityTransferInfo.SetEndSimTime(batch.TNOW, duration);
				}
				if (stateName != "")
				{
					// Durations are in simulation seconds and the engine takes milliseconds; 2.5
					// becomes 2500, cut down to a whole number.
					vrlMeshNode.CreateLineTransferAnimationWithAnimation(batch, (int)(duration * 1000), transferPoints, stateName);
				}
				else
				{
					m_vrlNode.CreateLineTransferAnimation(batch, (int) (duration*1000), transferPoints, false);
				}
			}
		}

		public void ReplanLastAnimationPoint(ELDENIA.Arena3D.Design.Vector point)
		{
			if (m_vrlNode != null)
			{
				m_vrlNode.ReplanLastAnimationPoint(point);
			}
		}

		public void ChangePositionInQueue(Vector pos, Vector rot)
		{
			Batch batch = Batch.Instance;
			SetPositionInHoldingArea(batch, pos, rot );
			batch.Run();
		}

		private Vector CountPosition(Vector relPosition, Vector parentPosition, Vector parentRotation)
		{
			if (parentPosition == null) return relPosition;
			// The relative point is turned by the negative parent angles about X, then Y, then Z
			// before the parent position is added; changing the order changes the result.
			relPosition.RotateYZBy(-parentRotation.X, Vector.Empty);
			relPosition.RotateXZBy(-parentRotation.Y, Vector.Empty);
			relPosition.RotateXYBy(-parentRotation.Z, Vector.Empty);
			return relPosition + parentPosition;
		}


		public void SetPositionInHoldingArea(Batch batch, Vector pos, Vector rot = null, Vector parentPosition = null, Vector parentRotation = null)
		{
			// Every holding-area rotation gets an extra 180 degrees around Z. A null rotation plus
			// a vector is still null in the usual operator, so the check below is then false.
			rot += new Vector(0, 0, 180);
			if (m_vrlNode != null)
			{
				m_vrlNode.SetPosition(batch, CountPosition(pos, parentPosition, parentRotation), false);
				if (rot != null)
				{
					if (parentRotation != null)
						m_vrlNode.SetRotation(batch, rot + parentRotation);
					else
						m_vrlNode.SetRotation(batch, rot);
				}
			}
		}


		public void SetState(Batch batch, string stateName)
		{
			if (m_vrlNode != null)
			{
				// Without a template no state is set; a state missing from the template falls back
				// to "Image".
				if (Data.Template == null) return;
				if (Data.Template.States.GetByArenaName(stateName) != null)
				{
					((EntityNode)m_vrlNode).SetState(batch, stateName);
					return;
				}
				((EntityNode)m_vrlNode).SetState(batch, ENTITY_STATE_IMAGE);
			}
		}

		/// <summary>
		/// Prepare for unhide - should be called between Begin-EndExecution methods
		/// </summary>
		/// <param name="batch">Batch to operate</param>
		/// <param name="rotation">Rotation of unhided entity. (Picture may be rotated)</param>
		public void PrepareForUnhide(Batch batch, Vector rotation)
		{
			m_vrlNode.SetRotation(batch, rotation);
			m_vrlNode.HideNode(batch);
		}

		/// <summary>
		/// Hide node - should be called between Begin-EndExecution methods
		/// </summary>
		/// <param name="batch">Batch to operate</param>
		public void Hide(Batch batch)
		{
			m_vrlNode.HideNode(batch);
		}

		/// <summary>
		/// Returns BBox for entity in current state's template
		/// </summary>
		/// <returns>Entity's bounding box</returns>
		public BoundingBox GetBBox(string stateName)
		{
			if (Data.Template == null) return new BoundingBox();
			if (Data.Template.States.GetByArenaName(stateName) != null)
			{
				return m_ccEntityType.GetBBox(stateName);
			}
			// A state missing from the template gives the box of the node's current state instead.
			return m_ccEntityType.GetBBox(((AnimatedMeshNode)m_vrlNode).GetCurrentState());
		}
		/// <summary>
		/// Returns width for entity in current state's template
		/// </summary>
		/// <returns>Entity's width</returns>
		public override double GetWidth()
		{
			return m_ccEntityType.GetBBox(((EntityNode)m_vrlNode).GetCurrentState()).Width;
		}
		#endregion Public methods 

		#endregion batch animation

		#region Private methods

		/// <summary>
		/// Removes entity from resource
		/// </summary>
		/// <param name="holdingArea">Seize area event object for resource</param>
		/// <param name="hide">Should entity be hidden</param>
		private void RemoveFromSeize(HoldingArea holdingArea, bool hide = true)
		{
			SimanDataProvider.Entity smEntity = (SimanDataProvider.Entity)m_animation;
			EntityNode vrlEntityNode = (EntityNode) m_vrlNode;
			Resource smResource = (Resource)holdingArea.Parent;
			m_container = null;

			Batch batch = Batch.Instance;
			ELDENIA.Arena3D.Design.Resource owner = m_scene.Resources.GetByArenaName<ELDENIA.Arena3D.Design.Resource>(smResource.Name);
			if (owner == null || owner.Seize == null) return;

			BCHoldingArea bc = (BCHoldingArea)m_sceneObjectManager.GetBClass(owner.Seize.ID);

			if (bc != null)
			{
				if (owner.Seize.Line != null)
				{
					// The removed entity's width is handed to a line-shaped area before removal so
					// the remaining entities can be shifted by it.
					bc.RemovedEntitySize = GetWidth();
				}
				bc.RemoveEntity(batch, holdingArea, ((SceneNode)owner).Position, ((SceneNode)owner).Rotation);
			}

			if (hide)
			{
				HideEntity( batch );
			}

			batch.Run( );
		}

		private void RemoveFromQueue(Queue queue, bool hide = true)
		{
			SimanDataProvider.Entity smEntity = (SimanDataProvider.Entity)m_animation;
			EntityNode vrlEntityNode = (EntityNode) m_vrlNode;
			m_container = null;

			Batch batch = Batch.Instance;
			ELDENIA.Arena3D.Design.Queue owner = m_scene.Queues.GetByArenaName<ELDENIA.Arena3D.Design.Queue>(queue.Name);
			if (owner != null)
			{
				BCQueue bc = (BCQueue) m_sceneObjectManager.GetBClass(owner.ID);
				if (bc != null)
				{
					if (owner.Line != null)
					{
						// This reads the same width as GetWidth, from the node's current state.
						bc.RemovedEntitySize = m_ccEntityType.GetBBox(vrlEntityNode.GetCurrentState()).Width;
					}
					bc.UpdateQueue( batch, queue );
				}
			}

			if (hide)
			{
				HideEntity(batch);
			}
			batch.Run( );
		}

		private void RemoveFromStorage(  SimanStorage storage, bool hide = true )
		{
			SimanDataProvider.Entity smEntity = (SimanDataProvider.Entity)m_animation;
			EntityNode vrlEntityNode = (EntityNode) m_vrlNode;
			m_container = null;

			Batch batch = Batch.Instance;
			ELDENIA.Arena3D.Design.Storage owner = m_scene.Storages.GetByArenaName<ELDENIA.Arena3D.Design.Storage>(storage.Name);
			if (owner != null)
			{
				BCStorage bc =(BCStorage) m_sceneObjectManager.GetBClass(owner.ID);
				if (bc != null)
				{
					if( owner.Line != null)
					{
						bc.RemovedEntitySize = GetWidth();
					}

					bc.RemoveEntity( batch, storage );
				}
			}

			if (hide)
			{
				HideEntity( batch );
			}

			batch.Run( );
		}

		/// <summary>
		/// Hides entity from visualization
		/// </summary>
		/// <param name="batch">Batch to hide in</param>
		private void HideEntity(Batch batch)
		{
			// A delay of 0 hides the node within this batch, when it runs.
			m_vrlNode.HideNodeAfterMilliseconds( batch, 0 );
		}

		private string VerifyAndCorrectState(string stateName)
		{
			//check for existence of state
			if (Data.Template.States.GetByArenaName<SceneNodeState>(stateName) != null)
				return stateName;

			//check for existence of translated state
			if (Data.Template.States.GetByArenaName<SceneNodeState>(SubStateTranslateDict[m_subState]) != null)
				return SubStateTranslateDict[m_subState];

			// if translated state doesn't found, return default state
			if(Data.Template.States.GetByArenaName<SceneNodeState>(SubStateTranslateDict[EntitySubStateType.Undefined]) != null)
				return SubStateTranslateDict[EntitySubStateType.Undefined];
			// An empty name means the template has no matching state, not even "Image".
			return "";
		}
		#endregion Private methods

	}
}
