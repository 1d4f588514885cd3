using System;
using System.Collections;
using System.Collections.Generic;
namespace ELDENIA.Arena3D.Design{
/// <summary>
/// Mesh type class.
/// </summary>
public class Mesh: ScalableSceneElement, IGraphicResource, IScalableSceneElement, ISceneElement{
	/// <summary>
	/// Engine ID for this type - '20' for Mesh.
	/// </summary>
	public new const string IdPrefix = "20";
	/// <summary>
	/// This is filled once by the static constructor and shared by every Mesh.
	/// </summary>
	private static ELDENIA.DataStore.Engine.TypePropertiesArray m_TypeProperties;
	/// <summary>
	/// Static meta information for this type - cannot be modified.
	/// </summary>
	public new static ELDENIA.DataStore.Engine.TypePropertiesArray TypePropertiesInfo { get{ return m_TypeProperties; } }
	/// <summary>
	/// The instance override returns the same static array as TypePropertiesInfo.
	/// </summary>
	protected override ELDENIA.DataStore.Engine.TypePropertiesArray TypeProperties {get {return m_TypeProperties;}}
	static Mesh(){
		// This runs once per type, before first use, and registers the type under prefix "20".
		m_TypeProperties = ELDENIA.DataStore.Engine.SerializableObject.GetTypeProperties(typeof(Mesh), IdPrefix);
	}
	protected override string ClassID {get {return IdPrefix;}}
	/// <summary>
	/// Returns the string "Mesh".
	/// </summary>
    public override string SubClass{get{return "Mesh";}}
	/// <summary>
	/// Scalable element animation.
	/// </summary>
	/// <returns>MeshAnimation or null</returns>
	[ELDENIA.DataStore.Engine.SingleOwnerPropertyAttribute]
	[ELDENIA.DataStore.Engine.AltTypeAttribute(typeof(MeshAnimation))]
	[ELDENIA.DataStore.Engine.ObjectProperty(7, Validate = false)]
	public MeshAnimation Animation{get{return (MeshAnimation)Properties[7];}}
	public MeshAnimation SetAnimationMeshAnimation()
	{
		// Any existing animation is removed before the new one is created, so the single-owner
		// property 7 never holds two animations.
		if(Animation != null) RemoveAnimation();
		// The new animation is created with an init structure owned by this mesh, and then it is
		// stored at property 7.
		MeshAnimation obj = ELDENIA.DataStore.Engine.Serializable.CreateNew(this.CreateOwnedObjectInitStructure(), typeof(MeshAnimation)) as MeshAnimation;
		SetProperty(7, obj);
		return obj;
	}
	public MeshAnimation RenderAnimationMeshAnimationXferString(string data, ELDENIA.DataStore.Engine.RenderType type)
	{
		ELDENIA.DataStore.Engine.Serializable obj = ELDENIA.DataStore.Engine.StreamableObject.RenderXferString(data, type, this, typeof(MeshAnimation));
		return obj as MeshAnimation;
	}

	public void PasteAnimation(MeshAnimation root, ELDENIA.DataStore.Engine.RenderType type)
	{
		// The paste targets property index 7 and root index 7, both matching the Animation
		// property.
		ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject(
			this, // this = reference to SerializableObject
			7, // property index of this property
			root, // reference to RenderedObject
			7, // index to set root at
			type // RenderType
			);
	}
	public MeshAnimation SetAnimationMeshAnimationFromXmlTemplate(string data)
	{
		// Without keepIds, new IDs are generated, so templates can be instantiated repeatedly
		// without ID clashes.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<MeshAnimation>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			7, // property index of this property
			false // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
	
	public MeshAnimation SetAnimationMeshAnimationFromXmlTemplate(string data, bool keepIds)
	{
		// Passing true keeps the IDs from the template. Repeated use of the same template can then
		// produce duplicate IDs.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<MeshAnimation>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			7, // property index of this property
			keepIds // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
	/// <summary>
	/// Removes the Animation.
	/// </summary>
	public void RemoveAnimation()
	{
		// This does nothing when no animation is set.
		if (Animation != null) ((ELDENIA.DataStore.Engine.DataObject)Animation).Remove();
	}
	/// <summary>
	/// The file exported with the element.
	/// </summary>
	/// <remarks>
	/// This property is a reference to another object.  The Id of the referenced object is stored in this property.  It's very important to clone this object if you are planning on saving the object.  It includes the scene or resource that contains this mesh.  To clone the object, create a new scene and use the PasteRenderedObject method to paste this property into 1st position in the new scene.
	/// </remarks>
	/// <returns>ResourceFile or null</returns>
	[ELDENIA.DataStore.Engine.DataProperty(8, PropertyName = "ResourceFile")]
	[ELDENIA.DataStore.Engine.ReferencePropertyAttribute]
	public string ResourceFileID{get{return (string)Properties[8];}}
	/// <summary>
	/// The file exported with the element.
	/// </summary>
	/// <remarks>
	/// This property is a reference to another object.  The object containing the properties is stored in this property.  It's very important to clone this object if you are planning on saving the object.  It includes the scene or resource that contains this mesh.  To clone the object, create a new scene and use the PasteRenderedObject method to paste this property into 1st position in the new scene.
	/// </remarks>
	/// <returns>ResourceFile or null</returns>
	[System.Xml.Serialization.XmlIgnore]
	[ELDENIA.DataStore.Engine.SingleReferenceProperty()]
	public ResourceFile ResourceFile
	{
		get
		{
			// The reference is resolved only while the mesh is alive. Once it is disposed, reading
			// this property throws instead of returning a stale reference.
			if (this.IsDisposed)
				throw new ObjectDisposedException("Mesh");
		    // "47" is the type prefix passed when the stored ResourceFileID is resolved to an
		    // object.
		    return (ResourceFile)base.GetReferenceProperty("47", ResourceFileID);
		}
		// Only the reference is stored at property 8. The ResourceFile object itself stays owned
		// elsewhere.
		set{SetReferenceProperty(8, value);}
	}
	/// <summary>
	/// File name of exported ResourceFile.
	/// </summary>
	/// <returns>The ResourceFile.Name or null.</returns>
	public string GetFileName()
	{
		// ResourceFile is read once for the test and once for the name, which means two lookups.
		if(this.ResourceFile != null) return ((ELDENIA.DataStore.Engine.DataObject)this.ResourceFile).Name;
		return null;
	}

}
/// <summary>
/// Collection of Entity derived types.
/// </summary>
[ELDENIA.DataStore.Engine.ArrayItemTypeAttribute(typeof(Entity))]
public class SceneEntityTypes : ELDENIA.DataStore.Engine.DataObjectCollection
{
	/// <summary>
	/// This is static, so the item types are shared by every instance of this collection class.
	/// </summary>
	static Type[] m_itemTypes = null;
	/// <summary>
	/// ItemTypes override.  Do not remove - do not modify - do not use - review documentation for details.
	/// </summary>
	protected override Type[] ItemTypes
	{
		get { return m_itemTypes; }
		set { m_itemTypes = value; }
	}
    /// <summary>
    /// Indexed by position.
    /// </summary>
    new public Entity this[int index]{get{return (m_list[index]) as Entity;}}
	/// <summary>
	/// Indexed by ID.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	new public Entity this[string id]
	{
		get
		{
			// This is a linear scan by ID that returns the first match, or null when none matches
			// or the list is empty.
			foreach(Entity val in m_list)
				if(val.ID == id) return val;
			return null;
		}
	}
	/// <summary>
	/// Gets an object from the collection by its name property.
	/// </summary>
	/// <param name="Name">Name of the object.</param>
	/// <returns>The Entity in the collection that has Name as its name.  Returns null if there is no match.</returns>
	public new Entity GetByName(string Name)
	{
		// Names are compared with the engine's default comparer, not with ==. The first match
		// wins, so duplicate names return the earliest entry.
		System.Collections.IComparer comp = ELDENIA.DataStore.Engine.Comparer.DefaultComparer;
		foreach(Entity val in m_list)
			if(comp.Compare(val.Name,Name) == 0)
				return val;
		return null;
	}
	/// <summary>
	/// Gets an object from the collection by its SimIndex property.
	/// </summary>
	/// <param name="SimIndex">Name of the object.</param>
	/// <returns>The Entity in the collection that has SimIndex as its SimIndex.  Returns null if there is no match.</returns>
	public new Entity GetBySimIndex(int SimIndex)
	{
		// The first entry whose SimIndex compares equal is returned, so duplicates return the
		// earliest entry.
		System.Collections.IComparer comp = ELDENIA.DataStore.Engine.Comparer.DefaultComparer;
		foreach(Entity val in m_list)
			if(comp.Compare(val.SimIndex,SimIndex) == 0)
				return val;
		return null;
	}
	/// <summary>
	/// Adds a Entity to the end of the collection.
	/// </summary>
	/// <param name="_Name">Name of the new object.</param>
	/// <param name="_Template">Template of the new object.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Entity Add(
		string _Name, 
		SceneNodeTemplate _Template
	)
	{
		// The object is created first and added only after its properties are set, so a failed
		// setter never leaves a half-built entity in the list.
		Entity val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(Entity)
		) as Entity;
		try
		{
			val.Name = _Name;
			val.Template = _Template;
		}
		catch
		{
			// When a setter throws, the new object is disposed and the exception is rethrown
			// unchanged. The collection is left untouched.
			val.Dispose();
			throw;
		}
		// The object is added only after Name and Template have been set successfully.
		AddObject(val);
		return val;
	}
	/// <summary>
	/// Inserts a Entity into the collection. 
	/// </summary>
	/// <param name="index">Index at which the object will be inserted.</param>
	/// <param name="_Name">Name of the new object.</param>
	/// <param name="_Template">Template of the new object.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Entity InsertAt(
		int index, 
		string _Name, 
		SceneNodeTemplate _Template
	)
	{
		// This is the same create-then-set order as Add. The index is used only once the object is
		// fully set up.
		Entity val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(Entity)
		) as Entity;
		try
		{
			val.Name = _Name;
        	val.Template = _Template;
		}
		catch
		{
			// On failure, the new object is disposed and the list is not changed.
			val.Dispose();
			throw;
		}
		// The index is passed straight to InsertObject. Range handling is up to that method.
		InsertObject(index, val);
		return val;
	}
	/// <summary>
	/// Moves obj to position index in the collection.  Obj must already be a member of  this collection.
	/// </summary>
	/// <param name="index">New index for obj.</param>
	/// <param name="obj">obj to move.</param>
	/// <returns>true if successful, false if obj is not a member of the collection, or if index does not exist in this collection.</returns>
	public bool Move(int index, Entity obj)
	{
		// Membership is checked first, so an object that is not in this list causes no change and
		// returns false.
		if(!m_list.Contains(obj)) return false;
		// Only an index below Count is accepted. The object is removed before it is inserted, so
		// the index counts positions after the removal. For example, with three items A, B and C,
		// Move(2, A) removes A to leave [B, C], then inserts A at 2 to give [B, C, A].
		if(m_list.Count >= index + 1){
			m_list.Remove(obj);
			m_list.Insert(index, obj);
			return true;
		}
		return false;
	}
	/// <summary>
	/// Returns the contents of the collection as an array with content type Entity[].
	/// </summary>
	new public Entity[] ToArray()
	{
		// The base conversion is typed to Entity, so the result is Entity[].
		return base.ToArray<Entity>();
	}

	/// <summary>
	/// Rendering function for collections.
	/// </summary>
	/// <param name="data">Xml with root RenderedObject.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during rendering.  RenderType.NonRendered would ignore IO mapping.</param>
	/// <returns>The item that was rendered into the collection from the xml.  Returns null if serialization problems occur.</returns>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Entity RenderXferString(string data, ELDENIA.DataStore.Engine.RenderType type)
	{
		// When the rendered object is not an Entity, the as cast turns it into null.
		ELDENIA.DataStore.Engine.Serializable obj = ELDENIA.DataStore.Engine.StreamableObject.RenderXferString(data, type, this, typeof(Entity));
		return obj as Entity;
	}

	/// <summary>
	/// Paste function for collections.
	/// </summary>
	/// <param name="root">Item to paste into the collection.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during the paste.  RenderType.NonRendered would ignore IO mapping.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public void Paste(Entity root, ELDENIA.DataStore.Engine.RenderType type)
	{
		// The value -1 is used for both the property index and the root index, which marks the
		// target as the collection itself rather than a numbered property.
		ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject(
			this, // this = reference to SerializableObject
			-1, // property index of this property
			root, // reference to RenderedObject
			-1, // index to set root at
			type // RenderType
			);
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <returns>The newly created item.</returns>
	public Entity AddFromXmlTemplate(string data)
	{
		// Without keepIds, new IDs are generated for the created objects.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Entity>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			false // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <param name="keepIds">determines whether to generate new IDs for created objects (false)</param>
	/// <returns>The newly created item.</returns>
	public Entity AddFromXmlTemplate(string data, bool keepIds) // keepIds - determines whether to generate new IDs for created objects (false)
	{
		// Passing true keeps the template's IDs. Reusing a template can then produce duplicate
		// IDs.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Entity>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			keepIds // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
}
/// <summary>
/// Collection of ResourceDependency derived types.
/// </summary>
[ELDENIA.DataStore.Engine.ArrayItemTypeAttribute(typeof(LibraryResource))]
[ELDENIA.DataStore.Engine.ArrayItemTypeAttribute(typeof(ResourceDependency))]
public class LibraryResourceDependencies : ELDENIA.DataStore.Engine.DataObjectCollection
{
	/// <summary>
	/// This is shared by every LibraryResourceDependencies instance.
	/// </summary>
	static Type[] m_itemTypes = null;
	/// <summary>
	/// ItemTypes override.  Do not remove - do not modify - do not use - review documentation for details.
	/// </summary>
	protected override Type[] ItemTypes
	{
		get { return m_itemTypes; }
		set { m_itemTypes = value; }
	}
    /// <summary>
    /// Indexed by position.
    /// </summary>
    new public ResourceDependency this[int index]{get{return (m_list[index]) as ResourceDependency;}}
	/// <summary>
	/// Indexed by ID.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	new public ResourceDependency this[string id]
	{
		get
		{
			// The foreach casts each entry to ResourceDependency. LibraryResource entries pass the
			// cast because they derive from it.
			foreach(ResourceDependency val in m_list)
				if(val.ID == id) return val;
			return null;
		}
	}
	/// <summary>
	/// Adds a ResourceDependency to the end of the collection.
	/// </summary>
	/// <param name="_Name">Name of the new object.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public ResourceDependency AddResourceDependency(
		string _Name
	)
	{
		// Name is set before AddObject, so a failed setter leaves the list unchanged.
		ResourceDependency val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(ResourceDependency)
		) as ResourceDependency;
		try
		{
			val.Name = _Name;
		}
		catch
		{
			// The object created above is disposed and the exception is rethrown.
			val.Dispose();
			throw;
		}
		AddObject(val);
		return val;
	}
	/// <summary>
	/// Inserts a ResourceDependency into the collection. 
	/// </summary>
	/// <param name="index">Index at which the object will be inserted.</param>
	/// <param name="_Name">Name of the new object.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public ResourceDependency InsertResourceDependencyAt(
		int index, 
		string _Name
	)
	{
		// This follows the same create-then-set order as AddResourceDependency.
		ResourceDependency val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(ResourceDependency)
		) as ResourceDependency;
		try
		{
			val.Name = _Name;
		}
		catch
		{
			val.Dispose();
			throw;
		}
		InsertObject(index, val);
		return val;
	}

	/// <summary>
	/// Adds a LibraryResource to the end of the collection.
	/// </summary>
	/// <param name="_Name">Name of the new object.</param>
	/// <param name="_Type">Type of the new object.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public LibraryResource AddLibraryResource(
		string _Name, 
		ResourceType _Type
	)
	{
		// Both Name and Type are set before the object joins the list.
		LibraryResource val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(LibraryResource)
		) as LibraryResource;
		try
		{
			val.Name = _Name;
			val.Type = _Type;
		}
		catch
		{
			// If Name or Type throws, the new resource is disposed and never added.
			val.Dispose();
			throw;
		}
		AddObject(val);
		return val;
	}
	/// <summary>
	/// Inserts a LibraryResource into the collection. 
	/// </summary>
	/// <param name="index">Index at which the object will be inserted.</param>
	/// <param name="_Name">Name of the new object.</param>
	/// <param name="_Type">Type of the new object.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public LibraryResource InsertLibraryResourceAt(
		int index, 
		string _Name, 
		ResourceType _Type
	)
	{
		// Both setters run before InsertObject, so a failure leaves the list unchanged.
		LibraryResource val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(LibraryResource)
		) as LibraryResource;
		try
		{
			val.Name = _Name;
			val.Type = _Type;
		}
		catch
		{
			val.Dispose();
			throw;
		}
		InsertObject(index, val);
		return val;
	}
	/// <summary>
	/// Moves obj to position index in the collection.  Obj must already be a member of  this collection.
	/// </summary>
	/// <param name="index">New index for obj.</param>
	/// <param name="obj">obj to move.</param>
	/// <returns>true if successful, false if obj is not a member of the collection, or if index does not exist in this collection.</returns>
	public bool Move(int index, ResourceDependency obj)
	{
		if(!m_list.Contains(obj)) return false;
		// Only an index below Count is accepted. The index counts positions after the object is
		// removed. For example, with [A, B, C], Move(0, C) gives [C, A, B].
		if(m_list.Count >= index + 1){
			m_list.Remove(obj);
			m_list.Insert(index, obj);
			return true;
		}
		return false;
	}
	/// <summary>
	/// Returns the contents of the collection as an array with content type ResourceDependency[].
	/// </summary>
	new public ResourceDependency[] ToArray()
	{
		// The base conversion is typed to ResourceDependency, so LibraryResource items appear
		// through their base type.
		return base.ToArray<ResourceDependency>();
	}

	/// <summary>
	/// Rendering function for collections.
	/// </summary>
	/// <param name="data">Xml with root RenderedObject.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during rendering.  RenderType.NonRendered would ignore IO mapping.</param>
	/// <returns>The item that was rendered into the collection from the xml.  Returns null if serialization problems occur.</returns>
	[System.Runtime.InteropServices.ComVisible(false)]
	public ResourceDependency RenderXferString(string data, ELDENIA.DataStore.Engine.RenderType type)
	{
		// A result of another type comes back as null.
		ELDENIA.DataStore.Engine.Serializable obj = ELDENIA.DataStore.Engine.StreamableObject.RenderXferString(data, type, this, typeof(ResourceDependency));
		return obj as ResourceDependency;
	}

	/// <summary>
	/// Paste function for collections.
	/// </summary>
	/// <param name="root">Item to paste into the collection.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during the paste.  RenderType.NonRendered would ignore IO mapping.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public void Paste(ResourceDependency root, ELDENIA.DataStore.Engine.RenderType type)
	{
		// The value -1 is used for both indexes, which targets the collection itself.
		ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject(
			this, // this = reference to SerializableObject
			-1, // property index of this property
			root, // reference to RenderedObject
			-1, // index to set root at
			type // RenderType
			);
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <returns>The newly created item.</returns>
	public ResourceDependency AddFromXmlTemplate(string data)
	{
		// Without keepIds, new IDs are generated.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<ResourceDependency>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			false // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <param name="keepIds">determines whether to generate new IDs for created objects (false)</param>
	/// <returns>The newly created item.</returns>
	public ResourceDependency AddFromXmlTemplate(string data, bool keepIds) // keepIds - determines whether to generate new IDs for created objects (false)
	{
		// Passing true keeps the template IDs.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<ResourceDependency>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			keepIds // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
}
/// <summary>
/// Collection of NetworkLink objects.
/// </summary>
public class NetworkNetworkLinks : ELDENIA.DataStore.Engine.ReferenceCollection
{
	/// <summary>
	/// Indexed by position.
	/// </summary>
	new public NetworkLink this[int index]{get{return RootSerializer.GOL[(string)m_list[index]] as NetworkLink;}}
	/// <summary>
	/// Indexed by ID.
	/// </summary>
	new public NetworkLink this[string id]
	{
		get
		{
			// Only IDs held in this collection are resolved. A link that exists in the document
			// but is not referenced here returns null.
			if(m_list.Contains(id)) return RootSerializer.GOL[id] as NetworkLink;
			return null;
		}
	}
	/// <summary>
	/// Adds an existing NetworkLink to the collection.  Fires the ReferenceCreated event.
	/// </summary>
	/// <param name="obj">Existing NetworkLink already serializing in the Idb document.
	/// </param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public void AddExisting(NetworkLink obj)
	{
		// Only a reference is recorded. The link stays owned elsewhere in the document.
		AddReference(obj);
	}
	[System.Runtime.InteropServices.ComVisible(false)]
	public void RemoveExisting(NetworkLink obj)
	{
		// Only the reference is dropped. The link object itself stays in the document.
		RemoveReference(obj);
	}
}
/// <summary>
/// Collection of Dashboard derived types.
/// </summary>
[ELDENIA.DataStore.Engine.ArrayItemTypeAttribute(typeof(Dashboard))]
public class VisualizationDashboards : ELDENIA.DataStore.Engine.DataObjectCollection
{
	/// <summary>
	/// This is shared by every VisualizationDashboards instance.
	/// </summary>
	static Type[] m_itemTypes = null;
	/// <summary>
	/// ItemTypes override.  Do not remove - do not modify - do not use - review documentation for details.
	/// </summary>
	protected override Type[] ItemTypes
	{
		get { return m_itemTypes; }
		set { m_itemTypes = value; }
	}
    /// <summary>
    /// Indexed by position.
    /// </summary>
    new public Dashboard this[int index]{get{return (m_list[index]) as Dashboard;}}
	/// <summary>
	/// Indexed by ID.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	new public Dashboard this[string id]
	{
		get
		{
			// This is a linear scan by ID that returns null when there is no match.
			foreach(Dashboard val in m_list)
				if(val.ID == id) return val;
			return null;
		}
	}
	/// <summary>
	/// Adds a Dashboard to the end of the collection.
	/// </summary>
	/// <param name="_Name">Name of the new object.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Dashboard Add(
		string _Name
	)
	{
		// Name is set before AddObject, so a failure leaves the list unchanged.
		Dashboard val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(Dashboard)
		) as Dashboard;
		try
		{
			val.Name = _Name;
		}
		catch
		{
			// The unadded dashboard is disposed and the exception is rethrown.
			val.Dispose();
			throw;
		}
		AddObject(val);
		return val;
	}
	/// <summary>
	/// Inserts a Dashboard into the collection. 
	/// </summary>
	/// <param name="index">Index at which the object will be inserted.</param>
	/// <param name="_Name">Name of the new object.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Dashboard InsertAt(
		int index, 
		string _Name
	)
	{
		// This follows the same create-then-set order as Add.
		Dashboard val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(Dashboard)
		) as Dashboard;
		try
		{
			val.Name = _Name;
		}
		catch
		{
			val.Dispose();
			throw;
		}
		InsertObject(index, val);
		return val;
	}
	/// <summary>
	/// Moves obj to position index in the collection.  Obj must already be a member of  this collection.
	/// </summary>
	/// <param name="index">New index for obj.</param>
	/// <param name="obj">obj to move.</param>
	/// <returns>true if successful, false if obj is not a member of the collection, or if index does not exist in this collection.</returns>
	public bool Move(int index, Dashboard obj)
	{
		if(!m_list.Contains(obj)) return false;
		// Only an index below Count is accepted. Removal comes first, so the index counts
		// positions in the shortened list. For example, with [A, B, C], Move(1, A) gives [B, A,
		// C].
		if(m_list.Count >= index + 1){
			m_list.Remove(obj);
			m_list.Insert(index, obj);
			return true;
		}
		return false;
	}
	/// <summary>
	/// Returns the contents of the collection as an array with content type Dashboard[].
	/// </summary>
	new public Dashboard[] ToArray()
	{
		// The base conversion is typed to Dashboard.
		return base.ToArray<Dashboard>();
	}

	/// <summary>
	/// Rendering function for collections.
	/// </summary>
	/// <param name="data">Xml with root RenderedObject.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during rendering.  RenderType.NonRendered would ignore IO mapping.</param>
	/// <returns>The item that was rendered into the collection from the xml.  Returns null if serialization problems occur.</returns>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Dashboard RenderXferString(string data, ELDENIA.DataStore.Engine.RenderType type)
	{
		// A result of another type comes back as null.
		ELDENIA.DataStore.Engine.Serializable obj = ELDENIA.DataStore.Engine.StreamableObject.RenderXferString(data, type, this, typeof(Dashboard));
		return obj as Dashboard;
	}

	/// <summary>
	/// Paste function for collections.
	/// </summary>
	/// <param name="root">Item to paste into the collection.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during the paste.  RenderType.NonRendered would ignore IO mapping.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public void Paste(Dashboard root, ELDENIA.DataStore.Engine.RenderType type)
	{
		// The value -1 is used for both indexes, which targets the collection itself.
		ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject(
			this, // this = reference to SerializableObject
			-1, // property index of this property
			root, // reference to RenderedObject
			-1, // index to set root at
			type // RenderType
			);
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <returns>The newly created item.</returns>
	public Dashboard AddFromXmlTemplate(string data)
	{
		// Without keepIds, new IDs are generated.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Dashboard>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			false // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <param name="keepIds">determines whether to generate new IDs for created objects (false)</param>
	/// <returns>The newly created item.</returns>
	public Dashboard AddFromXmlTemplate(string data, bool keepIds) // keepIds - determines whether to generate new IDs for created objects (false)
	{
		// Passing true keeps the template IDs.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Dashboard>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			keepIds // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
}
/// <summary>
/// Collection of Station types.
/// </summary>
[ELDENIA.DataStore.Engine.ArrayItemTypeAttribute(typeof(Station))]
public class SceneStations : ELDENIA.DataStore.Engine.DataObjectCollection
{
	/// <summary>
	/// This is shared by every SceneStations instance.
	/// </summary>
	static Type[] m_itemTypes = null;
	/// <summary>
	/// ItemTypes override.  Do not remove - do not modify - do not use - review documentation for details.
	/// </summary>
	protected override Type[] ItemTypes
	{
		get { return m_itemTypes; }
		set { m_itemTypes = value; }
	}
    /// <summary>
    /// Indexed by position.
    /// </summary>
    new public Station this[int index]{get{return (m_list[index]) as Station;}}
	/// <summary>
	/// Indexed by ID.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	new public Station this[string id]
	{
		get
		{
			// This is a linear scan by ID that returns null when there is no match.
			foreach(Station val in m_list)
				if(val.ID == id) return val;
			return null;
		}
	}
	/// <summary>
	/// Adds a Station to the end of the collection.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Station Add(
	)
	{
		// No properties are set, so there is no dispose-on-failure step, and the station is added
		// as created.
		Station val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(Station)
		) as Station;
		AddObject(val);
		return val;
	}
	/// <summary>
	/// Inserts a Station into the collection. 
	/// </summary>
	/// <param name="index">Index at which the object will be inserted.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Station InsertAt(
		int index
	)
	{
		// The station is created with default properties and inserted at the given index.
		Station val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(Station)
		) as Station;
		InsertObject(index, val);
		return val;
	}
	/// <summary>
	/// Moves obj to position index in the collection.  Obj must already be a member of  this collection.
	/// </summary>
	/// <param name="index">New index for obj.</param>
	/// <param name="obj">obj to move.</param>
	/// <returns>true if successful, false if obj is not a member of the collection, or if index does not exist in this collection.</returns>
	public bool Move(int index, Station obj)
	{
		if(!m_list.Contains(obj)) return false;
		// Only an index below Count is accepted. Removal comes first, so the index counts
		// positions in the shortened list. For example, with [A, B], Move(1, A) gives [B, A].
		if(m_list.Count >= index + 1){
			m_list.Remove(obj);
			m_list.Insert(index, obj);
			return true;
		}
		return false;
	}
	/// <summary>
	/// Returns the contents of the collection as an array with content type Station[].
	/// </summary>
	new public Station[] ToArray()
	{
		// The base conversion is typed to Station.
		return base.ToArray<Station>();
	}

	/// <summary>
	/// Rendering function for collections.
	/// </summary>
	/// <param name="data">Xml with root RenderedObject.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during rendering.  RenderType.NonRendered would ignore IO mapping.</param>
	/// <returns>The item that was rendered into the collection from the xml.  Returns null if serialization problems occur.</returns>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Station RenderXferString(string data, ELDENIA.DataStore.Engine.RenderType type)
	{
		// A result of another type comes back as null.
		ELDENIA.DataStore.Engine.Serializable obj = ELDENIA.DataStore.Engine.StreamableObject.RenderXferString(data, type, this, typeof(Station));
		return obj as Station;
	}

	/// <summary>
	/// Paste function for collections.
	/// </summary>
	/// <param name="root">Item to paste into the collection.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during the paste.  RenderType.NonRendered would ignore IO mapping.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public void Paste(Station root, ELDENIA.DataStore.Engine.RenderType type)
	{
		// The value -1 is used for both indexes, which targets the collection itself.
		ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject(
			this, // this = reference to SerializableObject
			-1, // property index of this property
			root, // reference to RenderedObject
			-1, // index to set root at
			type // RenderType
			);
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <returns>The newly created item.</returns>
	public Station AddFromXmlTemplate(string data)
	{
		// Without keepIds, new IDs are generated.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Station>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			false // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <param name="keepIds">determines whether to generate new IDs for created objects (false)</param>
	/// <returns>The newly created item.</returns>
	public Station AddFromXmlTemplate(string data, bool keepIds) // keepIds - determines whether to generate new IDs for created objects (false)
	{
		// Passing true keeps the template IDs.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Station>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			keepIds // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
}
/// <summary>
/// Resource is an object which references an external file.  The external file provides the actual implementation of the resource.  Types of resources include models, animations, dials, scripts, environments, etc...
///  LibraryResources are CloneableObjects designed to be used within document collections.  The file ID property is defined in Resource.
/// </summary>
public class LibraryResource: ResourceDependency
{
	/// <summary>
	/// Engine ID for this type - '23' for LibraryResource.
	/// </summary>
	public new const string IdPrefix = "23";
	/// <summary>
	/// This is filled once by the static constructor and shared by every LibraryResource.
	/// </summary>
	private static ELDENIA.DataStore.Engine.TypePropertiesArray m_TypeProperties;
	/// <summary>
	/// Static meta information for this type - cannot be modified.
	/// </summary>
	public new static ELDENIA.DataStore.Engine.TypePropertiesArray TypePropertiesInfo { get{ return m_TypeProperties; } }
	protected override ELDENIA.DataStore.Engine.TypePropertiesArray TypeProperties {get {return m_TypeProperties;}}
	static LibraryResource(){
		// This registers the type under prefix "23".
		m_TypeProperties = ELDENIA.DataStore.Engine.SerializableObject.GetTypeProperties(typeof(LibraryResource), IdPrefix);
	}
	protected override string ClassID {get {return IdPrefix;}}
	/// <summary>
	/// Returns the string "LibraryResource".
	/// </summary>
    public override string SubClass{get{return "LibraryResource";}}
	/// <summary>
	/// Number of frames exported. Negative values indicate script exports.
	/// </summary>
	[ELDENIA.DataStore.Engine.DataProperty(4)]
	public int NumberOfFrames
	{
		// This unboxes directly to int, so property 4 must hold an int. A negative value marks a
		// script export.
		get{return (int)Properties[4];}
		set{SetProperty(4, value);}
	}
	/// <summary>
	/// Number of polygons exported.  Not all resources report polygon counts.
	/// </summary>
	[ELDENIA.DataStore.Engine.DataProperty(5)]
	public int PolygonCount
	{
		// Property 5 must hold an int for this cast to succeed.
		get{return (int)Properties[5];}
		set{SetProperty(5, value);}
	}
	/// <summary>
	/// Last-known size of the Model, in the Model's native units.
	/// </summary>
	[ELDENIA.DataStore.Engine.DataProperty(6)]
	public ELDENIA.Arena3D.Design.Vector Size
	{
		// The as cast returns null when property 6 holds no Vector.
		get{return Properties[6] as Vector;}
		set{SetProperty(6, value);}
	}
	/// <summary>
	/// Last-known 'type' of the LibraryResource - Model, Script, 2DDial, 3DDial...
	/// </summary>
	[ELDENIA.DataStore.Engine.EnumPropertyAttribute(7)]
	public ResourceType Type
	{
		// This unboxes to the ResourceType enum stored at property 7.
		get{return (ResourceType)Properties[7];}
		set{SetProperty(7, value);}
	}
	/// <summary>
	/// Last-known 'units' of the Model above, such as Kilometers, Miles...
	/// </summary>
	[ELDENIA.DataStore.Engine.EnumPropertyAttribute(8)]
	public UnitType Units
	{
		// This unboxes to the UnitType enum stored at property 8.
		get{return (UnitType)Properties[8];}
		set{SetProperty(8, value);}
	}
	/// <summary>
	/// The section key is built from the ID, so the thumbnail lives in the document's Sections and
	/// not in the property array. For an ID of "23abc", the key is
	/// "LibraryResource[23abc].Thumbnail".
	/// </summary>
	protected string GetEmbeddedThumbnailSectionID() {return string.Format("LibraryResource[{0}].Thumbnail", ID);}
	/// <summary>
	/// Last-known thumbnail image of the Library-Resource itself.  If this WBA was created from a VRML file, this will have been filled-in by Power Up.
	/// </summary>
	/// <remarks>
	/// This property holds a binary object and is not validated.  Use the nested StreamSection objects within the documents Sections property instead of trying to manually un/serialize.  Be sure to study the code below.
	///</remarks>
	public System.IO.Stream Thumbnail
	{
		get
		{
			// A missing section returns null instead of throwing, so a resource without a
			// thumbnail reads as null.
			ELDENIA.DataStore.StreamSection data = RootSerializer.Sections[GetEmbeddedThumbnailSectionID()];
			if (data != null)
				return data.Stream;
			return null;
		}
		set
		{
			// AddOrUpdate replaces any stream already stored under this key, so setting the
			// thumbnail twice keeps one section.
			RootSerializer.Sections.AddOrUpdate(GetEmbeddedThumbnailSectionID(), value);
		}
	}

	/// <summary>
	/// The base cleanup runs first. After that, the thumbnail section keyed by this resource's ID
	/// is dropped, so a deleted resource leaves no stream behind in the document's Sections.
	/// </summary>
	protected override void RemoveObjectResources(ELDENIA.DataStore.Engine.DataObject deleteTarget)
	{
		base.RemoveObjectResources(deleteTarget);
		// This key must stay identical to the one used by Thumbnail. Otherwise the section
		// outlives the resource.
		RootSerializer.Sections.Remove(GetEmbeddedThumbnailSectionID());
	}
	/// <summary>
	/// Collection of file references used by the resource itself.  In the case of Model, this will contain all textures used.
	/// </summary>
	[ELDENIA.DataStore.Engine.ObjectProperty(9)]
	public LibraryResourceDependencies Dependencies{get{return (LibraryResourceDependencies)Properties[9];}}
	/// <summary>
	/// Tells whether val is unique in Dependencies.
	/// </summary>
	/// <param name="target">object we would compare within. 'this' might work here.</param>
	/// <param name="val">value to test.</param>
	/// <returns>Dependencies.Name == val</returns>
	public bool IsResourceDependencyNameUnique(ResourceDependency target, string val)
	{
		// The index 9 must match the ObjectProperty index on Dependencies, and "Name" must match
		// the data property name on ResourceDependency. If either changes here but not there, the
		// uniqueness test looks at the wrong property.
		return IsOwnedObjectPropertyUnique(
			target, // SerializableObject implementer
			ResourceDependency.TypePropertiesInfo, // Static meta info from type
			9, // Position of the property in the target
			"Name", // DataPropAttribute.Name of the property to be tested
			val // Value to test
		); 
	}
}
/// <summary>
/// Segment type class.
/// </summary>
public class Segment: Connector{
	/// <summary>
	/// Engine ID for this type - '38' for Segment.
	/// </summary>
	public new const string IdPrefix = "38";
	/// <summary>
	/// This is filled once by the static constructor and shared by every Segment.
	/// </summary>
	private static ELDENIA.DataStore.Engine.TypePropertiesArray m_TypeProperties;
	/// <summary>
	/// Static meta information for this type - cannot be modified.
	/// </summary>
	public new static ELDENIA.DataStore.Engine.TypePropertiesArray TypePropertiesInfo { get{ return m_TypeProperties; } }
	protected override ELDENIA.DataStore.Engine.TypePropertiesArray TypeProperties {get {return m_TypeProperties;}}
	static Segment(){
		// This registers the type under prefix "38".
		m_TypeProperties = ELDENIA.DataStore.Engine.SerializableObject.GetTypeProperties(typeof(Segment), IdPrefix);
	}
	protected override string ClassID {get {return IdPrefix;}}
	/// <summary>
	/// Returns the string "Segment".
	/// </summary>
    public override string SubClass{get{return "Segment";}}
	/// <returns>the value of the property.</returns>
	[ELDENIA.DataStore.Engine.UniquenessAttribute(ELDENIA.DataStore.Engine.Scope.Global)]
	public override string Name{get{return base.Name;} set{base.Name = value;}}
}
/// <summary>
/// Collection of Storage types.
/// </summary>
[ELDENIA.DataStore.Engine.ArrayItemTypeAttribute(typeof(Storage))]
public class SceneStorages : ELDENIA.DataStore.Engine.DataObjectCollection
{
	/// <summary>
	/// This is shared by every SceneStorages instance.
	/// </summary>
	static Type[] m_itemTypes = null;
	/// <summary>
	/// ItemTypes override.  Do not remove - do not modify - do not use - review documentation for details.
	/// </summary>
	protected override Type[] ItemTypes
	{
		get { return m_itemTypes; }
		set { m_itemTypes = value; }
	}
    /// <summary>
    /// Indexed by position.
    /// </summary>
    new public Storage this[int index]{get{return (m_list[index]) as Storage;}}
	/// <summary>
	/// Indexed by ID.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	new public Storage this[string id]
	{
		get
		{
			// This is a linear scan by ID that returns null when there is no match.
			foreach(Storage val in m_list)
				if(val.ID == id) return val;
			return null;
		}
	}
	/// <summary>
	/// Adds a Storage to the end of the collection.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Storage Add(
	)
	{
		// No properties are set, so the storage is added as created.
		Storage val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(Storage)
		) as Storage;
		AddObject(val);
		return val;
	}
	/// <summary>
	/// Inserts a Storage into the collection. 
	/// </summary>
	/// <param name="index">Index at which the object will be inserted.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Storage InsertAt(
		int index
	)
	{
		// The storage is created with default properties and inserted at the given index.
		Storage val = ELDENIA.DataStore.Engine.Serializable.CreateNew(
			CreateOwnedObjectInitStructure(), 
			typeof(Storage)
		) as Storage;
		InsertObject(index, val);
		return val;
	}
	/// <summary>
	/// Moves obj to position index in the collection.  Obj must already be a member of  this collection.
	/// </summary>
	/// <param name="index">New index for obj.</param>
	/// <param name="obj">obj to move.</param>
	/// <returns>true if successful, false if obj is not a member of the collection, or if index does not exist in this collection.</returns>
	public bool Move(int index, Storage obj)
	{
		if(!m_list.Contains(obj)) return false;
		// Only an index below Count is accepted. Removal comes first, so the index counts
		// positions in the shortened list. For example, with [A, B, C], Move(2, B) gives [A, C,
		// B].
		if(m_list.Count >= index + 1){
			m_list.Remove(obj);
			m_list.Insert(index, obj);
			return true;
		}
		return false;
	}
	/// <summary>
	/// Returns the contents of the collection as an array with content type Storage[].
	/// </summary>
	new public Storage[] ToArray()
	{
		// The base conversion is typed to Storage.
		return base.ToArray<Storage>();
	}

	/// <summary>
	/// Rendering function for collections.
	/// </summary>
	/// <param name="data">Xml with root RenderedObject.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during rendering.  RenderType.NonRendered would ignore IO mapping.</param>
	/// <returns>The item that was rendered into the collection from the xml.  Returns null if serialization problems occur.</returns>
	[System.Runtime.InteropServices.ComVisible(false)]
	public Storage RenderXferString(string data, ELDENIA.DataStore.Engine.RenderType type)
	{
		// A result of another type comes back as null.
		ELDENIA.DataStore.Engine.Serializable obj = ELDENIA.DataStore.Engine.StreamableObject.RenderXferString(data, type, this, typeof(Storage));
		return obj as Storage;
	}

	/// <summary>
	/// Paste function for collections.
	/// </summary>
	/// <param name="root">Item to paste into the collection.</param>
	/// <param name="type">RenderType.Rendered lets IO Mapping set property values during the paste.  RenderType.NonRendered would ignore IO mapping.</param>
	[System.Runtime.InteropServices.ComVisible(false)]
	public void Paste(Storage root, ELDENIA.DataStore.Engine.RenderType type)
	{
		// The value -1 is used for both indexes, which targets the collection itself.
		ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject(
			this, // this = reference to SerializableObject
			-1, // property index of this property
			root, // reference to RenderedObject
			-1, // index to set root at
			type // RenderType
			);
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <returns>The newly created item.</returns>
	public Storage AddFromXmlTemplate(string data)
	{
		// Without keepIds, new IDs are generated.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Storage>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			false // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
	/// <summary>
	/// Creates and inserts a new object of template.  Fires the CollectionChanged event.
	/// </summary>
	/// <param name="data">Xml data of the template to create the new object from.</param>
	/// <param name="keepIds">determines whether to generate new IDs for created objects (false)</param>
	/// <returns>The newly created item.</returns>
	public Storage AddFromXmlTemplate(string data, bool keepIds) // keepIds - determines whether to generate new IDs for created objects (false)
	{
		// Passing true keeps the template IDs.
		return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<Storage>(
			data, // xml data from template
			this, // this = reference to ELDENIA.DataStore.Engine.Serializable
			-1, // property index of this property
			keepIds // keepIds - determines whether to generate new IDs for created objects (false)
			); 
	}
}
}
