/*
 * Defines the stored design model for a 3D scene: the Scene settings object, the per-node
 * SceneNodeState with its single Mesh, Network with its links, and typed collections for scene
 * network links and routes. Each DSBase-derived class keeps its values in the base Properties
 * array. A getter casts Properties[n] and a setter calls SetProperty(n, value), where n matches
 * the number in the property's attribute. A static constructor builds each class's property table
 * from its type and ID prefix, and the TypeProperties and ClassID overrides hand that table and
 * prefix to the base. New owned children are made with Serializable.CreateNew, filled in, and then
 * attached with SetProperty, AddObject or InsertObject.
 */
#pragma warning disable 1591

namespace ELDENIA.Arena3D.Design
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using ELDENIA.DataStore.Engine;
	
	public partial class Scene : ELDENIA.Arena3D.Design.DSBase
	{
		// Class ID prefix used to create unique object IDs
		public new const string IdPrefix = "43";
		
		// Static properties for the class
		private static ELDENIA.DataStore.Engine.TypePropertiesArray m_TypeProperties;
		/// <summary>
		/// Returns the table built once in the static constructor. The same pattern on the other
		/// classes lets Scene pass, for example, Route.TypePropertiesInfo to its name-uniqueness
		/// checks without an instance.
		/// </summary>
		public static ELDENIA.DataStore.Engine.TypePropertiesArray TypePropertiesInfo
		{
			get { return m_TypeProperties; }
		}
		
		// Private member variables
		private ELDENIA.Arena3D.Design.Camera m_ActivePerspectiveCamera;
		/// <summary>
		/// The two camera fields and the entity collection are plain instance fields outside the
		/// indexed Properties array, and their public properties carry XmlIgnore.
		/// </summary>
		private ELDENIA.Arena3D.Design.Camera m_ActiveOrthoCamera;
		/// <summary>
		/// Stays null until the Entities getter first reads it.
		/// </summary>
		private ELDENIA.Arena3D.Design.SceneEntities m_SceneEntities;
		
		/// <summary>
		/// Runs once per type before first use, so every Scene instance shares one table keyed by
		/// typeof(Scene) and prefix "43".
		/// </summary>
		static Scene()
		{
			// Static initializations
			m_TypeProperties = ELDENIA.DataStore.Engine.SerializableObject.GetTypeProperties (typeof(Scene), IdPrefix);
		}

		/// <summary>
		/// Returns Scene's own table, so base code such as the GetIndex lookups in Validate
		/// resolves names against Scene's layout rather than the base class's.
		/// </summary>
		protected override ELDENIA.DataStore.Engine.TypePropertiesArray TypeProperties
		{
			get { return m_TypeProperties; }
		}
		
		/// <summary>
		/// Because IdPrefix is a hiding const, base-class code that names IdPrefix would bind to
		/// the base constant; this virtual override is how base code reaches "43".
		/// </summary>
		protected override string ClassID
		{
			get { return IdPrefix; }
		}
		
		/// <summary>
		/// Slot numbers for Scene's own values start at 3, and getter, setter and attribute must
		/// use the same number. The getter unboxes to bool, so the slot must already hold a bool
		/// when it is read.
		/// </summary>
		[ELDENIA.DataStore.Engine.DataProperty(3)]
		[DefaultValue(true)]
		public bool AutoStart
		{
			get { return (bool)base.Properties[3]; }
			set { SetProperty (3, value); }
		}
		
		/// <summary>
		/// Colors are kept as plain int values; the default comes from the DefaultValue attribute.
		/// </summary>
		[ELDENIA.DataStore.Engine.DataProperty(4)]
		[DefaultValue(-8618373)]
		public int BackColor
		{
			get { return (int)base.Properties[4]; }
			set { SetProperty (4, value); }
		}
		
		/// <summary>
		/// The getter unboxes to double, so the slot must hold a boxed double, not an int.
		/// </summary>
		[ELDENIA.DataStore.Engine.DataProperty(5)]
		[DefaultValue(1d)]
		public double BackHalfSpherePercent
		{
			get { return (double)base.Properties[5]; }
			set { SetProperty (5, value); }
		}
		
		[ELDENIA.DataStore.Engine.DataProperty(6)]
		[DefaultValue(0.5)]
		public double BackTexturePercent
		{
			get { return (double)base.Properties[6]; }
			set { SetProperty (6, value); }
		}
		
		/// <summary>
		/// Enum slots have no DefaultValue attribute; Validate puts None here when the slot is
		/// null.
		/// </summary>
		[ELDENIA.DataStore.Engine.EnumProperty(7)]
		public BackType BackType
		{
			get { return (BackType)base.Properties[7]; }
			set { SetProperty (7, value); }
		}
		
		/// <summary>
		/// Validate fills this slot and DisplayUnit with Feet when they are null.
		/// </summary>
		[ELDENIA.DataStore.Engine.EnumProperty(8)]
		public UnitType BaseUnit
		{
			get { return (UnitType)base.Properties[8]; }
			set { SetProperty (8, value); }
		}
		
		[ELDENIA.DataStore.Engine.EnumProperty(9)]
		public UnitType DisplayUnit
		{
			get { return (UnitType)base.Properties[9]; }
			set { SetProperty (9, value); }
		}
		
		[ELDENIA.DataStore.Engine.DataProperty(10)]
		[DefaultValue(25)]
		public int FrameRate
		{
			get { return (int)base.Properties[10]; }
			set { SetProperty (10, value); }
		}
		
		/// <summary>
		/// The grid values follow the same int-slot pattern, with slots 11 to 14 in order.
		/// </summary>
		[ELDENIA.DataStore.Engine.DataProperty(11)]
		[DefaultValue(-12566464)]
		public int GridColor
		{
			get { return (int)base.Properties[11]; }
			set { SetProperty (11, value); }
		}
		
		[ELDENIA.DataStore.Engine.DataProperty(12)]
		[DefaultValue(-4144960)]
		public int GridMajorColor
		{
			get { return (int)base.Properties[12]; }
			set { SetProperty (12, value); }
		}
		
		[ELDENIA.DataStore.Engine.DataProperty(13)]
		[DefaultValue(10)]
		public int GridMajorSpacing
		{
			get { return (int)base.Properties[13]; }
			set { SetProperty (13, value); }
		}
		
		[ELDENIA.DataStore.Engine.DataProperty(14)]
		[DefaultValue(1)]
		public int GridSize
		{
			get { return (int)base.Properties[14]; }
			set { SetProperty (14, value); }
		}
		
		[ELDENIA.DataStore.Engine.DataProperty(15)]
		[DefaultValue(true)]
		public bool SceneInfo
		{
			get { return (bool)base.Properties[15]; }
			set { SetProperty (15, value); }
		}
		
		/// <summary>
		/// Looks up slots by property name through the type table instead of using 7, 8 and 9
		/// directly. The three enum slots are filled before base.Validate runs, so the base check
		/// sees values, not nulls.
		/// </summary>
		protected override void Validate ()
		{
			if (base.Properties[base.TypeProperties.GetIndex("BackType")] == null)
				base.Properties[base.TypeProperties.GetIndex("BackType")] = ELDENIA.Arena3D.Design.BackType.None;
			
			if (base.Properties[base.TypeProperties.GetIndex("BaseUnit")] == null)
				base.Properties[base.TypeProperties.GetIndex("BaseUnit")] = ELDENIA.Arena3D.Design.UnitType.Feet;
			
			if (base.Properties[base.TypeProperties.GetIndex("DisplayUnit")] == null)
				base.Properties[base.TypeProperties.GetIndex("DisplayUnit")] = ELDENIA.Arena3D.Design.UnitType.Feet;
			
			base.Validate();
		}
		
		/// <summary>
		/// Read-only: the collection object sits in slot 16, and callers change routes through it
		/// rather than replacing it.
		/// </summary>
		[ELDENIA.DataStore.Engine.ObjectProperty(16)]
		public ELDENIA.Arena3D.Design.SceneRoutes Routes
		{
			get { return (ELDENIA.Arena3D.Design.SceneRoutes)base.Properties[16]; }
		}
		
		/// <summary>
		/// Passes slot 16 (Routes), the item type's table and the "Name" property so the base can
		/// compare val with the names of objects owned in that slot. The route being named is
		/// passed as target.
		/// </summary>
		public bool IsRouteNameUnique (ELDENIA.Arena3D.Design.Route target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Route.TypePropertiesInfo, 16, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(17)]
		public ELDENIA.Arena3D.Design.SceneStations Stations
		{
			get { return (ELDENIA.Arena3D.Design.SceneStations)base.Properties[17]; }
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(18)]
		public ELDENIA.Arena3D.Design.SceneNetworks Networks
		{
			get { return (ELDENIA.Arena3D.Design.SceneNetworks)base.Properties[18]; }
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(19)]
		public ELDENIA.Arena3D.Design.SceneLights Lights
		{
			get { return (ELDENIA.Arena3D.Design.SceneLights)base.Properties[19]; }
		}
		
		/// <summary>
		/// Uses slot 19, which matches the Lights attribute; each later check likewise passes the
		/// slot of the collection it searches.
		/// </summary>
		public bool IsLightNameUnique (ELDENIA.Arena3D.Design.Light target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Light.TypePropertiesInfo, 19, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(20)]
		public ELDENIA.Arena3D.Design.SceneDistances Distances
		{
			get { return (ELDENIA.Arena3D.Design.SceneDistances)base.Properties[20]; }
		}
		
		public bool IsDistanceNameUnique (ELDENIA.Arena3D.Design.Distance target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Distance.TypePropertiesInfo, 20, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(21)]
		public ELDENIA.Arena3D.Design.SceneQueues Queues
		{
			get { return (ELDENIA.Arena3D.Design.SceneQueues)base.Properties[21]; }
		}
		
		public bool IsQueueNameUnique (ELDENIA.Arena3D.Design.Queue target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Queue.TypePropertiesInfo, 21, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(22)]
		public ELDENIA.Arena3D.Design.SceneCameras Cameras
		{
			get { return (ELDENIA.Arena3D.Design.SceneCameras)base.Properties[22]; }
		}
		
		public bool IsCameraNameUnique (ELDENIA.Arena3D.Design.Camera target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Camera.TypePropertiesInfo, 22, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(23)]
		public ELDENIA.Arena3D.Design.SceneSegments Segments
		{
			get { return (ELDENIA.Arena3D.Design.SceneSegments)base.Properties[23]; }
		}
		
		public bool IsSegmentNameUnique (ELDENIA.Arena3D.Design.Segment target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Segment.TypePropertiesInfo, 23, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(24)]
		public ELDENIA.Arena3D.Design.SceneEntityTypes EntityTypes
		{
			get { return (ELDENIA.Arena3D.Design.SceneEntityTypes)base.Properties[24]; }
		}
		
		/// <summary>
		/// Checks names in slot 24, the EntityTypes collection, using Entity's property table.
		/// </summary>
		public bool IsEntityNameUnique (ELDENIA.Arena3D.Design.Entity target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Entity.TypePropertiesInfo, 24, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(25)]
		public ELDENIA.Arena3D.Design.SceneResources Resources
		{
			get { return (ELDENIA.Arena3D.Design.SceneResources)base.Properties[25]; }
		}
		
		public bool IsResourceNameUnique (ELDENIA.Arena3D.Design.Resource target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Resource.TypePropertiesInfo, 25, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(26)]
		public ELDENIA.Arena3D.Design.SceneGlobalVariables GlobalVariables
		{
			get { return (ELDENIA.Arena3D.Design.SceneGlobalVariables)base.Properties[26]; }
		}
		
		public bool IsGlobalVariableNameUnique (ELDENIA.Arena3D.Design.GlobalVariable target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.GlobalVariable.TypePropertiesInfo, 26, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(27)]
		public ELDENIA.Arena3D.Design.SceneIntersections Intersections
		{
			get { return (ELDENIA.Arena3D.Design.SceneIntersections)base.Properties[27]; }
		}
		
		public bool IsIntersectionNameUnique (ELDENIA.Arena3D.Design.Intersection target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Intersection.TypePropertiesInfo, 27, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(28)]
		public ELDENIA.Arena3D.Design.SceneStorages Storages
		{
			get { return (ELDENIA.Arena3D.Design.SceneStorages)base.Properties[28]; }
		}
		
		public bool IsStorageNameUnique (ELDENIA.Arena3D.Design.Storage target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Storage.TypePropertiesInfo, 28, "Name", val);
		}
		
		/// <summary>
		/// Holds a single owned AutomaticLights object, and it has no name-uniqueness check because
		/// it is not a collection.
		/// </summary>
		[ELDENIA.DataStore.Engine.ObjectProperty(29)]
		[ELDENIA.DataStore.Engine.AltType(typeof(ELDENIA.Arena3D.Design.AutomaticLights))]
		[ELDENIA.DataStore.Engine.SingleOwnerProperty]
		public ELDENIA.Arena3D.Design.AutomaticLights AutomaticLights
		{
			get { return (ELDENIA.Arena3D.Design.AutomaticLights)base.Properties[29]; }
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(30)]
		public ELDENIA.Arena3D.Design.SceneTransporters Transporters
		{
			get { return (ELDENIA.Arena3D.Design.SceneTransporters)base.Properties[30]; }
		}
		
		public bool IsTransporterNameUnique (ELDENIA.Arena3D.Design.Transporter target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.Transporter.TypePropertiesInfo, 30, "Name", val);
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(31)]
		public ELDENIA.Arena3D.Design.SceneStaticGraphicObjects StaticGraphicObjects
		{
			get { return (ELDENIA.Arena3D.Design.SceneStaticGraphicObjects)base.Properties[31]; }
		}
		
		public bool IsStaticGraphicsObjectNameUnique (ELDENIA.Arena3D.Design.StaticGraphicsObject target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.StaticGraphicsObject.TypePropertiesInfo, 31, "Name", val);
		}
		
		/// <summary>
		/// Slot 32 holds one owned ViewConfig object, read-only through this getter.
		/// </summary>
		[ELDENIA.DataStore.Engine.ObjectProperty(32)]
		[ELDENIA.DataStore.Engine.AltType(typeof(ELDENIA.Arena3D.Design.ViewConfig))]
		[ELDENIA.DataStore.Engine.SingleOwnerProperty]
		public ELDENIA.Arena3D.Design.ViewConfig Config
		{
			get { return (ELDENIA.Arena3D.Design.ViewConfig)base.Properties[32]; }
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(33)]
		public ELDENIA.Arena3D.Design.SceneNetworkLinks NetworkLinks
		{
			get { return (ELDENIA.Arena3D.Design.SceneNetworkLinks)base.Properties[33]; }
		}
		
		public bool IsNetworkLinkNameUnique (ELDENIA.Arena3D.Design.NetworkLink target, string val)
		{
			return base.IsOwnedObjectPropertyUnique ((ELDENIA.DataStore.Engine.SerializableObject)target,
				ELDENIA.Arena3D.Design.NetworkLink.TypePropertiesInfo, 33, "Name", val);
		}
		
		/// <summary>
		/// Slot 34 stores the reference as an ID string, registered under the name "BackTexture"
		/// with Validate=false. It has no setter here, so the slot changes only through the
		/// BackTexture setter.
		/// </summary>
		[ELDENIA.DataStore.Engine.ReferenceProperty]
		[ELDENIA.DataStore.Engine.DataProperty(34, PropertyName="BackTexture", Validate=false)]
		public string BackTextureID
		{
			get { return (string)base.Properties[34]; }
		}
		
		[System.Xml.Serialization.XmlIgnore]
		[ELDENIA.DataStore.Engine.SingleReferenceProperty]
		public ELDENIA.Arena3D.Design.ResourceFile BackTexture
		{
			// Throws once the scene is disposed and otherwise resolves the stored ID through
			// GetReferenceProperty, passing the class prefix "47" along with it.
			get
			{
				if (IsDisposed)
					throw new System.ObjectDisposedException ("Scene");
				return (ELDENIA.Arena3D.Design.ResourceFile)GetReferenceProperty ("47", BackTextureID);
			}
			// Writes through slot 34, the same slot BackTextureID reads.
			set { SetReferenceProperty (34, value); }
		}

		[System.Xml.Serialization.XmlIgnore]
		public ELDENIA.Arena3D.Design.Camera ActivePerspectiveCamera
		{
			get { return m_ActivePerspectiveCamera; }
		}

		/// <summary>
		/// Each call disposes the camera from the previous call and makes a new Camera whose init
		/// structure names this scene's root and this scene. The camera is kept only in the field,
		/// not in the Cameras collection.
		/// </summary>
		public void AddActivePerspectiveCamera()
		{
			if (m_ActivePerspectiveCamera != null) {
				m_ActivePerspectiveCamera.Dispose();
			}
			m_ActivePerspectiveCamera = Serializable.CreateNew(new InitStructure(this.ObjectRoot, this), typeof(ELDENIA.Arena3D.Design.Camera)) as Camera;
		}

		[System.Xml.Serialization.XmlIgnore]
		public ELDENIA.Arena3D.Design.Camera ActiveOrthoCamera
		{
			get { return m_ActiveOrthoCamera; }
		}

		/// <summary>
		/// Follows the same replace-and-dispose steps as AddActivePerspectiveCamera, using the
		/// separate ortho field.
		/// </summary>
		public void AddActiveOrthoCamera()
		{
			if (m_ActiveOrthoCamera != null) {
				m_ActiveOrthoCamera.Dispose();
			}
			m_ActiveOrthoCamera = Serializable.CreateNew(new InitStructure(this.ObjectRoot, this), typeof(ELDENIA.Arena3D.Design.Camera)) as Camera;
		}

		
		/// <summary>
		/// Creates the collection on first read and returns that same instance on every later read.
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public ELDENIA.Arena3D.Design.SceneEntities Entities
		{
			get
			{
				if (m_SceneEntities == null) {
					m_SceneEntities = Serializable.CreateNew(new InitStructure(this.ObjectRoot, this), typeof(ELDENIA.Arena3D.Design.SceneEntities)) as SceneEntities;
				}
				return m_SceneEntities;
			}
		}
		
		
		/// <summary>
		/// Scans Routes from the start and returns the first route whose endpoint names match; it
		/// returns null if none match or Routes is empty. Routes with either endpoint null are
		/// skipped before their names are read. Names are compared with string ==, which is ordinal
		/// and case-sensitive. For example, with routes A→B and A→C, the query ("A","C") returns
		/// the second route.
		/// </summary>
		public ELDENIA.Arena3D.Design.Route GetRouteByLocations(string fromLocationName, string toLocationName)
		{
			Route targetRoute = null;
			for (int index = 0; index < Routes.Count; ++index)
			{
				if (Routes[index].FromLocation != null && Routes[index].ToLocation != null &&
					Routes[index].FromLocation.Name == fromLocationName &&
					Routes[index].ToLocation.Name == toLocationName)
				{
					targetRoute = Routes[index];
					break;
				}
			}
			return targetRoute;
		}

		public ELDENIA.Arena3D.Design.SceneNode GetSceneNodeByID(int val)
		{
			return null;
		}
	}
	
	public partial class SceneNodeState : ELDENIA.Arena3D.Design.DSBase
	{
		// Class ID prefix used to create unique object IDs
		public new const string IdPrefix = "49";
		
		// Static properties for the class
		private static ELDENIA.DataStore.Engine.TypePropertiesArray m_TypeProperties;
		public static ELDENIA.DataStore.Engine.TypePropertiesArray TypePropertiesInfo
		{
			get { return m_TypeProperties; }
		}
		
		static SceneNodeState()
		{
			// Static initializations
			m_TypeProperties = ELDENIA.DataStore.Engine.SerializableObject.GetTypeProperties (typeof(SceneNodeState), IdPrefix);
		}

		protected override ELDENIA.DataStore.Engine.TypePropertiesArray TypeProperties
		{
			get { return m_TypeProperties; }
		}
		
		protected override string ClassID
		{
			get { return IdPrefix; }
		}
		
		/// <summary>
		/// Unlike Network.Name, this Name carries a Uniqueness attribute with scope Objects.
		/// </summary>
		[ELDENIA.DataStore.Engine.Uniqueness(ELDENIA.DataStore.Engine.Scope.Objects)]
		[ELDENIA.DataStore.Engine.DataProperty(3)]
		public override string Name
		{
			get { return (string)base.Properties[3]; }
			set { SetProperty (3, value); }
		}
		
		/// <summary>
		/// Slot 4 holds at most one owned Mesh, registered with Validate=false; change it through
		/// SetMesh or RemoveMesh.
		/// </summary>
		[ELDENIA.DataStore.Engine.ObjectProperty(4, Validate=false)]
		[ELDENIA.DataStore.Engine.AltType(typeof(ELDENIA.Arena3D.Design.Mesh))]
		[ELDENIA.DataStore.Engine.SingleOwnerProperty]
		public ELDENIA.Arena3D.Design.Mesh Mesh
		{
			get { return (ELDENIA.Arena3D.Design.Mesh)base.Properties[4]; }
		}
		
		/// <summary>
		/// Removes any current mesh first, so slot 4 never holds two. The new mesh is filled in
		/// inside the try block; if a setter throws, it is disposed and the exception rethrown
		/// before SetProperty runs. In that case the old mesh stays removed and slot 4 is left
		/// without the new one.
		/// </summary>
		public ELDENIA.Arena3D.Design.Mesh SetMesh (int _Index, ELDENIA.Arena3D.Design.ResourceFile _ResourceFile)
		{
			// Clear the existing property
			if (Mesh != null)
				RemoveMesh ();
			
			// Add a new object to the property
			Mesh newObj = ELDENIA.DataStore.Engine.Serializable.CreateNew (this.CreateOwnedObjectInitStructure(),
				typeof(ELDENIA.Arena3D.Design.Mesh)) as ELDENIA.Arena3D.Design.Mesh;
			try
			{
				// Initialize its properties
				newObj.Index = _Index;
				newObj.ResourceFile = _ResourceFile;
			}
			catch
			{
				newObj.Dispose();
				throw;
			}
			
			// Set the object property
			SetProperty (4, newObj);
			return newObj;
		}
		
		/// <summary>
		/// Hands the data to the engine with this node as owner and Mesh as the expected type. The
		/// as cast gives null if the result is not a Mesh.
		/// </summary>
		public ELDENIA.Arena3D.Design.Mesh RenderMeshXferString (string data, ELDENIA.DataStore.Engine.RenderType type)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.RenderXferString (data, type,
				this, typeof(ELDENIA.Arena3D.Design.Mesh)) as ELDENIA.Arena3D.Design.Mesh;
		}
		
		/// <summary>
		/// Passes slot 4 both as the target slot on this node and as the slot argument for the
		/// pasted root.
		/// </summary>
		public void PasteMesh (ELDENIA.Arena3D.Design.Mesh root, ELDENIA.DataStore.Engine.RenderType type)
		{
			ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject (this, 4, root,
				4, type);
		}
		
		/// <summary>
		/// Same as the two-argument overload with keepIds set to false.
		/// </summary>
		public ELDENIA.Arena3D.Design.Mesh SetMeshFromXmlTemplate (string data)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Mesh>
				(data, this, 4, false);
		}

		public ELDENIA.Arena3D.Design.Mesh SetMeshFromXmlTemplate (string data, bool keepIds)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Mesh>
				(data, this, 4, keepIds);
		}

		/// <summary>
		/// Does nothing when no mesh is set; otherwise the mesh removes itself through its own
		/// Remove.
		/// </summary>
		public void RemoveMesh ()
		{
			if (Mesh != null)
				Mesh.Remove ();
		}
	}

	public partial class Network : ELDENIA.Arena3D.Design.DSBase
	{
		// Class ID prefix used to create unique object IDs
		public new const string IdPrefix = "53";
		
		// Static properties for the class
		private static ELDENIA.DataStore.Engine.TypePropertiesArray m_TypeProperties;
		public static ELDENIA.DataStore.Engine.TypePropertiesArray TypePropertiesInfo
		{
			get { return m_TypeProperties; }
		}
		
		static Network()
		{
			// Static initializations
			m_TypeProperties = ELDENIA.DataStore.Engine.SerializableObject.GetTypeProperties (typeof(Network), IdPrefix);
		}

		protected override ELDENIA.DataStore.Engine.TypePropertiesArray TypeProperties
		{
			get { return m_TypeProperties; }
		}
		
		protected override string ClassID
		{
			get { return IdPrefix; }
		}
		
		/// <summary>
		/// Carries no Uniqueness attribute, unlike SceneNodeState.Name.
		/// </summary>
		[ELDENIA.DataStore.Engine.DataProperty(3)]
		public override string Name
		{
			get { return (string)base.Properties[3]; }
			set { SetProperty (3, value); }
		}
		
		[ELDENIA.DataStore.Engine.ObjectProperty(4)]
		public ELDENIA.Arena3D.Design.NetworkNetworkLinks NetworkLinks
		{
			get { return (ELDENIA.Arena3D.Design.NetworkNetworkLinks)base.Properties[4]; }
		}
		
		/// <summary>
		/// Compares endpoints with == against the given objects instead of by name, as
		/// Scene.GetRouteByLocations does. It returns the first matching link, or null when none
		/// match or the collection is empty.
		/// </summary>
		public ELDENIA.Arena3D.Design.Connector GetNetworkLink(ELDENIA.Arena3D.Design.Intersection beginIntersection, ELDENIA.Arena3D.Design.Location endIntersection)
		{
			ELDENIA.Arena3D.Design.Connector targetLink = null;
			for (int index = 0; index < NetworkLinks.Count; ++index)
			{
				if (NetworkLinks[index].FromLocation == beginIntersection &&
					NetworkLinks[index].ToLocation == endIntersection)
				{
					targetLink = NetworkLinks[index];
					break;
				}
			}
			return targetLink;
		}

	}

	[ELDENIA.DataStore.Engine.ArrayItemType(typeof(NetworkLink))]
	public partial class SceneNetworkLinks : ELDENIA.DataStore.Engine.DataObjectCollection
	{
		// Private variables for class
		private static Type[] m_itemTypes;
		
		/// <summary>
		/// The backing field is static, so a set through any instance changes the item types for
		/// every SceneNetworkLinks.
		/// </summary>
		protected override Type[] ItemTypes
		{
			get { return m_itemTypes; }
			set { m_itemTypes = value; }
		}
		
		/// <summary>
		/// The as cast yields null for an item of another type, and an out-of-range index fails in
		/// m_list.
		/// </summary>
		public new ELDENIA.Arena3D.Design.NetworkLink this[int index]
		{
			get { return m_list[index] as ELDENIA.Arena3D.Design.NetworkLink; }
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public new ELDENIA.Arena3D.Design.NetworkLink this[string id]
		{
			// Linear search by ID that returns the first match or null. The typed foreach variable
			// casts every item, so an item that is not a NetworkLink throws InvalidCastException.
			get
			{
				foreach( ELDENIA.Arena3D.Design.NetworkLink m_Obj in m_list )
				{
					if(m_Obj.ID==id)
					{
					return m_Obj;
					}
				}
				return null;


			}
		}
		
		/// <summary>
		/// The new link is disposed and the exception rethrown if setting Name fails, so it is
		/// added to the collection only after it is fully initialized.
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public ELDENIA.Arena3D.Design.NetworkLink Add (string _Name)
		{
			// Create a new object owned by this collection
			ELDENIA.Arena3D.Design.NetworkLink newObj = ELDENIA.DataStore.Engine.Serializable.CreateNew (this.CreateOwnedObjectInitStructure(),
				typeof(ELDENIA.Arena3D.Design.NetworkLink)) as ELDENIA.Arena3D.Design.NetworkLink;
			try
			{
				// Initialize its properties
				newObj.Name = _Name;
			}
			catch
			{
				newObj.Dispose();
				throw;
			}
			
			// Add the object to the collection
			this.AddObject (newObj);
			return newObj;
		}

		/// <summary>
		/// Follows the same initialize-then-attach order as Add, with InsertObject placing the link
		/// at index.
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public ELDENIA.Arena3D.Design.NetworkLink InsertAt (int index, string _Name)
		{
			// Create a new object owned by this collection
			ELDENIA.Arena3D.Design.NetworkLink newObj = ELDENIA.DataStore.Engine.Serializable.CreateNew (this.CreateOwnedObjectInitStructure(),
				typeof(ELDENIA.Arena3D.Design.NetworkLink)) as ELDENIA.Arena3D.Design.NetworkLink;
			try
			{
				// Initialize its properties
				newObj.Name = _Name;
			}
			catch
			{
				newObj.Dispose();
				throw;
			}

			// Insert the object into the collection
			InsertObject(index, newObj);
			return newObj;
		}

		/// <summary>
		/// Returns false if obj is not in the list or index is past the last position (Count &gt;=
		/// index + 1 requires index &lt;= Count - 1). The object is removed and then reinserted,
		/// working on m_list directly. For example, with [a,b,c], Move(0,c) gives [c,a,b] and
		/// Move(2,a) gives [b,c,a], while Move(3,a) returns false.
		/// </summary>
		public bool Move (int index, ELDENIA.Arena3D.Design.NetworkLink obj)
		{
			if (!m_list.Contains(obj))
				return false;
			
			if (m_list.Count >= (index + 1))
			{
				m_list.Remove(obj);
				m_list.Insert (index, obj);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Hides the base ToArray to return a NetworkLink array through the generic base call.
		/// </summary>
		public new ELDENIA.Arena3D.Design.NetworkLink[] ToArray()
		{
			return base.ToArray<ELDENIA.Arena3D.Design.NetworkLink>();
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public ELDENIA.Arena3D.Design.NetworkLink RenderXferString (string data, ELDENIA.DataStore.Engine.RenderType type)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.RenderXferString (data, type,
				this, typeof(ELDENIA.Arena3D.Design.NetworkLink)) as ELDENIA.Arena3D.Design.NetworkLink;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste (ELDENIA.Arena3D.Design.NetworkLink root, ELDENIA.DataStore.Engine.RenderType type)
		{
			// Passes -1 for both slot arguments because the target is the collection itself, not a
			// numbered property slot.
			ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject (this, -1, root,
				-1, type);
		}
		
		/// <summary>
		/// Same as the two-argument overload with keepIds set to false; -1 means the collection
		/// itself receives the new item.
		/// </summary>
		public ELDENIA.Arena3D.Design.NetworkLink AddFromXmlTemplate (string data)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.NetworkLink>
				(data, this, -1, false);
		}

		public ELDENIA.Arena3D.Design.NetworkLink AddFromXmlTemplate (string data, bool keepIds)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.NetworkLink>
				(data, this, -1, keepIds);
		}

	}

	[ELDENIA.DataStore.Engine.ArrayItemType(typeof(Route))]
	public partial class SceneRoutes : ELDENIA.DataStore.Engine.DataObjectCollection
	{
		// Private variables for class
		private static Type[] m_itemTypes;
		
		/// <summary>
		/// Like the network-link collection, this static field is shared by every SceneRoutes
		/// instance.
		/// </summary>
		protected override Type[] ItemTypes
		{
			get { return m_itemTypes; }
			set { m_itemTypes = value; }
		}
		
		public new ELDENIA.Arena3D.Design.Route this[int index]
		{
			get { return m_list[index] as ELDENIA.Arena3D.Design.Route; }
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public new ELDENIA.Arena3D.Design.Route this[string id]
		{
			get
			{
				// The typed foreach casts every item to Route, and the first item whose ID matches
				// is returned.
				foreach( ELDENIA.Arena3D.Design.Route m_Obj in m_list )
				{
					if(m_Obj.ID==id)
					{
					return m_Obj;
					}
				}
				return null;


			}
		}
		
		/// <summary>
		/// Route has nothing to set at creation, so there is no try/dispose step and the new object
		/// goes straight to AddObject.
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public ELDENIA.Arena3D.Design.Route Add ()
		{
			// Create a new object owned by this collection
			ELDENIA.Arena3D.Design.Route newObj = ELDENIA.DataStore.Engine.Serializable.CreateNew (this.CreateOwnedObjectInitStructure(),
				typeof(ELDENIA.Arena3D.Design.Route)) as ELDENIA.Arena3D.Design.Route;

			// Add the object to the collection
			this.AddObject (newObj);
			return newObj;
		}

		/// <summary>
		/// Uses InsertObject at index with an otherwise empty Route.
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public ELDENIA.Arena3D.Design.Route InsertAt (int index)
		{
			// Create a new object owned by this collection
			ELDENIA.Arena3D.Design.Route newObj = ELDENIA.DataStore.Engine.Serializable.CreateNew (this.CreateOwnedObjectInitStructure(),
				typeof(ELDENIA.Arena3D.Design.Route)) as ELDENIA.Arena3D.Design.Route;

			// Insert the object into the collection
			InsertObject(index, newObj);
			return newObj;
		}

		/// <summary>
		/// Follows the same rule as SceneNetworkLinks.Move: the object must be present and index
		/// must be an existing position, or the method returns false.
		/// </summary>
		public bool Move (int index, ELDENIA.Arena3D.Design.Route obj)
		{
			if (!m_list.Contains(obj))
				return false;
			
			if (m_list.Count >= (index + 1))
			{
				m_list.Remove(obj);
				m_list.Insert (index, obj);
				return true;
			}
			return false;
		}

		public new ELDENIA.Arena3D.Design.Route[] ToArray()
		{
			return base.ToArray<ELDENIA.Arena3D.Design.Route>();
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public ELDENIA.Arena3D.Design.Route RenderXferString (string data, ELDENIA.DataStore.Engine.RenderType type)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.RenderXferString (data, type,
				this, typeof(ELDENIA.Arena3D.Design.Route)) as ELDENIA.Arena3D.Design.Route;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste (ELDENIA.Arena3D.Design.Route root, ELDENIA.DataStore.Engine.RenderType type)
		{
			// The -1 slot arguments make the collection itself the paste target.
			ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject (this, -1, root,
				-1, type);
		}
		
		/// <summary>
		/// Same as the two-argument overload with keepIds set to false.
		/// </summary>
		public ELDENIA.Arena3D.Design.Route AddFromXmlTemplate (string data)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Route>
				(data, this, -1, false);
		}

		public ELDENIA.Arena3D.Design.Route AddFromXmlTemplate (string data, bool keepIds)
		{
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<ELDENIA.Arena3D.Design.Route>
				(data, this, -1, keepIds);
		}

	}



}

#pragma warning restore 1591
