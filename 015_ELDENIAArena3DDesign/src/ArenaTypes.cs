/*
 * Declares three typed collections (points, distances, global variables) and two data-store
 * classes (Storage, Library) for the arena design model. Each collection wraps the base
 * DataObjectCollection list with typed indexers, creation helpers and transfer-string or
 * XML-template import. New items are built through Serializable.CreateNew with an owned-object
 * init structure, so they belong to the collection that made them. Storage and Library each build
 * their property metadata once in a static constructor, keyed by their own ID prefix, and read
 * properties by slot number.
 */
using System;
using ELDENIA.DataStore.Engine;
using System.Collections.Generic;
using System.Runtime.InteropServices;



namespace ELDENIA.Arena3D.Design
{
	[ArrayItemType(typeof(Point))]
	public class HoldingAreaPoints : DataObjectCollection
	{
		/// <summary>
		/// Static, so the item-type list is shared by every HoldingAreaPoints instance rather than
		/// held per collection.
		/// </summary>
		static Type[] m_itemTypes;
		protected override Type [] ItemTypes { get{return m_itemTypes;} set{m_itemTypes = value;} }
 
		public Point this[int index]
		{
			get {
				// The `as` cast gives null, not an exception, if the stored object is not a Point.
				return m_list[index] as Point;
			}
		}

		[ComVisible(false)] 
		public Point this[string id]
		{
			get {
				// Linear scan by ID, so lookup cost grows with the list; the first match wins and
				// null means no match.
				foreach (Point iObj in m_list)
					if (iObj.ID == id) return iObj;
				return null; 
			}
		}

		[ComVisible(false)] 
		public Point Add(int _Index)
		{
			// The item is created owned by this collection but is only added to the list after its
			// key property is set.
			Point newItem = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Point)) as Point;
			try {
				newItem.Index = _Index;

			} catch { newItem.Dispose(); throw; }
			AddObject(newItem);
			return newItem;
		}

		[ComVisible(false)] 
		public Point InsertAt(int index, int _Index)
		{
			Point newItem = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Point)) as Point;
			try {
				newItem.Index = _Index;

			} catch { newItem.Dispose(); throw; }
			// Same set-up as Add, but the finished item goes to a given position instead of the
			// end.
			InsertObject(index, newItem);
			return newItem;
		}

		public bool Move(int index, Point obj)
		{
			// Returns false without changes when the object is not already in this collection.
			if(!m_list.Contains(obj))
				return false;

			// The bound is checked against the count before removal, so index must be below the
			// current count; for [A,B,C], Move(2, A) passes since 3 >= 3, Remove gives [B,C], then
			// Insert at 2 gives [B,C,A].
			if(m_list.Count >= index+1)
			{
				m_list.Remove( obj );
				m_list.Insert(index, obj );
				return true;
			}	

			return false;
		}



		public Point[] ToArray()
		{
			// Uses the base class's generic ToArray to return a typed array.
			return ToArray<Point>();
		}


		[ComVisible(false)] 
		public Point RenderXferString(string data, RenderType type)
		{
			// Rebuilds an item from serialized transfer data into this collection, returning null
			// if the result is not a Point.
			return StreamableObject.RenderXferString(data, type, this, typeof(Point)) as Point;

		}

		[ComVisible(false)] 
		public void Paste( Point root, RenderType type)
		{
			// Both position arguments are passed as -1 to the base paste routine.
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);

		}

		public Point AddFromXmlTemplate(string data)
		{
			// Same as the two-argument overload with keepIds set to false.
			return StreamableObject.CreateFromXmlTemplate<Point>(data, this, -1, false);
		}

		public Point AddFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Point>(data, this, -1, keepIds);
		}
	}
	[ArrayItemType(typeof(Distance))]
	public class SceneDistances : DataObjectCollection
	{
		/// <summary>
		/// Static, like the other collections' item types, so it is shared by all SceneDistances
		/// instances.
		/// </summary>
		static Type[] m_itemTypes;
		protected override Type [] ItemTypes { get{return m_itemTypes;} set{m_itemTypes = value;} }
 
		public Distance this[int index]
		{
			get {
				return m_list[index] as Distance;
			}
		}

		[ComVisible(false)] 
		public Distance this[string id]
		{
			get {
				foreach (Distance iObj in m_list)
					if (iObj.ID == id) return iObj;
				return null; 
			}
		}

		[ComVisible(false)] 
		public Distance Add(string _Name)
		{
			Distance newItem = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Distance)) as Distance;
			try {
				newItem.Name = _Name;

			} catch { newItem.Dispose(); throw; }
			AddObject(newItem);
			return newItem;
		}

		[ComVisible(false)] 
		public Distance InsertAt(int index, string _Name)
		{
			Distance newItem = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Distance)) as Distance;
			try {
				newItem.Name = _Name;

			} catch { newItem.Dispose(); throw; }
			InsertObject(index, newItem);
			return newItem;
		}

		/// <summary>
		/// Same rules as the points collection's Move: the object must be present, and index must
		/// be below the count taken before removal.
		/// </summary>
		public bool Move(int index, Distance obj)
		{
			if(!m_list.Contains(obj))
				return false;

			if(m_list.Count >= index+1)
			{
				m_list.Remove( obj );
				m_list.Insert(index, obj );
				return true;
			}	

			return false;
		}



		public Distance[] ToArray()
		{
			return ToArray<Distance>();
		}


		[ComVisible(false)] 
		public Distance RenderXferString(string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(Distance)) as Distance;

		}

		[ComVisible(false)] 
		public void Paste( Distance root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);

		}

		public Distance AddFromXmlTemplate(string data)
		{
			return StreamableObject.CreateFromXmlTemplate<Distance>(data, this, -1, false);
		}

		public Distance AddFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Distance>(data, this, -1, keepIds);
		}
	}

	public class Storage : HoldingArea
	{
		/// <summary>
		/// The new prefix hides the one on HoldingArea; it is the key for this type's property
		/// metadata and its ClassID.
		/// </summary>
		public new const string IdPrefix = "3E";
		private static TypePropertiesArray m_TypeProperties;
		public static new TypePropertiesArray TypePropertiesInfo {get {return m_TypeProperties;}}
		/// <summary>
		/// Runs once per type, so every Storage shares one property table built for its own prefix.
		/// </summary>
		static Storage()
		{
			m_TypeProperties = SerializableObject.GetTypeProperties(typeof(Storage), IdPrefix);
		}
		protected override TypePropertiesArray TypeProperties {get {return m_TypeProperties;}}
		protected override string ClassID { get{ return IdPrefix;} }

		public override string SubClass{	get { return "Storage";	}	}
		
	    /// <summary>
	    /// The default color is given as a signed ARGB integer, which is why the value is negative.
	    /// </summary>
	    [DefaultValue(-16744448)]
		public override int Color { get {return base.Color;}   set {base.Color = value;} } 
		
		/// <summary>
		/// Name must be unique within the local scope, and the attribute asks for a value to be
		/// generated.
		/// </summary>
		[Uniqueness(Scope.Local, GenerateValue=true)]
		public override string Name { get {return base.Name;}   set {base.Name = value;} } 
																																			
	}

	public class Library : DSBase
	{
		public new const string IdPrefix = "1C";
		private static TypePropertiesArray m_TypeProperties;
		public static new TypePropertiesArray TypePropertiesInfo {get {return m_TypeProperties;}}
		static Library()
		{
			m_TypeProperties = SerializableObject.GetTypeProperties(typeof(Library), IdPrefix);
		}
		protected override TypePropertiesArray TypeProperties {get {return m_TypeProperties;}}
		protected override string ClassID { get{ return IdPrefix;} }

		[ObjectProperty(3)]
		public LibraryGraphicResources GraphicResources { get {return (LibraryGraphicResources)Properties[3];} }
		public bool IsResourceFileNameUnique(ResourceFile target, string val)
		{
			// Checks the proposed Name against other ResourceFile items in slot 3, using the
			// target to tell it apart from the others.
			return IsOwnedObjectPropertyUnique(target, ResourceFile.TypePropertiesInfo, 3, "Name", val );
		}

		[ObjectProperty(4)]
		public LibraryTemplates Templates { get {return (LibraryTemplates)Properties[4];} }
		public bool IsSceneNodeTemplateNameUnique(SceneNodeTemplate target, string val)
		{
			// Same check for template names, against slot 4, which must match the Templates
			// property's slot.
			return IsOwnedObjectPropertyUnique(target, SceneNodeTemplate.TypePropertiesInfo, 4, "Name", val );
		}
																																			
	}

	[ArrayItemType(typeof(GlobalVariable))]
	public class SceneGlobalVariables : DataObjectCollection
	{
		static Type[] m_itemTypes;
		protected override Type [] ItemTypes { get{return m_itemTypes;} set{m_itemTypes = value;} }
 
		public GlobalVariable this[int index]
		{
			get {
				return m_list[index] as GlobalVariable;
			}
		}

		[ComVisible(false)] 
		public GlobalVariable this[string id]
		{
			get {
				foreach (GlobalVariable iObj in m_list)
					if (iObj.ID == id) return iObj;
				return null; 
			}
		}

		[ComVisible(false)] 
		public GlobalVariable Add(SceneNodeTemplate _Template)
		{
			GlobalVariable newItem = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(GlobalVariable)) as GlobalVariable;
			try {
				newItem.Template = _Template;

			} catch { newItem.Dispose(); throw; }
			AddObject(newItem);
			return newItem;
		}

		[ComVisible(false)] 
		public GlobalVariable InsertAt(int index, SceneNodeTemplate _Template)
		{
			GlobalVariable newItem = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(GlobalVariable)) as GlobalVariable;
			try {
				newItem.Template = _Template;

			} catch { newItem.Dispose(); throw; }
			InsertObject(index, newItem);
			return newItem;
		}

		/// <summary>
		/// Same rules as the other collections' Move: false if the object is absent or index is not
		/// below the count.
		/// </summary>
		public bool Move(int index, GlobalVariable obj)
		{
			if(!m_list.Contains(obj))
				return false;

			if(m_list.Count >= index+1)
			{
				m_list.Remove( obj );
				m_list.Insert(index, obj );
				return true;
			}	

			return false;
		}



		public GlobalVariable[] ToArray()
		{
			return ToArray<GlobalVariable>();
		}


		[ComVisible(false)] 
		public GlobalVariable RenderXferString(string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(GlobalVariable)) as GlobalVariable;

		}

		[ComVisible(false)] 
		public void Paste( GlobalVariable root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);

		}

		public GlobalVariable AddFromXmlTemplate(string data)
		{
			return StreamableObject.CreateFromXmlTemplate<GlobalVariable>(data, this, -1, false);
		}

		public GlobalVariable AddFromXmlTemplate(string data, bool keepIds)
		{
			// With keepIds true, the template's IDs are passed through rather than left to the
			// default of false.
			return StreamableObject.CreateFromXmlTemplate<GlobalVariable>(data, this, -1, keepIds);
		}
	}

}
