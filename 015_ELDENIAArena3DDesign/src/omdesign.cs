/*
 * Defines data-store model classes for a 3D arena design. Typed collections create, insert, look
 * up, reorder and paste the items they own. Property-bearing objects keep their values in an
 * indexed Properties table that is written through SetProperty. A root document wraps a
 * RootSerializer for loading, saving and header checks. Each non-collection class builds its
 * property table once in a static constructor from its own type and a two-character ID prefix,
 * then returns that table and prefix through overrides. Collections create an item, set any
 * required key, and only then add or insert it; if the setter fails, the new item is disposed and
 * the exception rethrown.
 */
using System;
using System.Collections;
using System.IO;

using System.Xml;
using System.Xml.Serialization;

using ELDENIA.DataStore.Engine;
using ELDENIA.DataStore;

namespace ELDENIA.Arena3D.Design
{
    //----- Member ---------------
    //----------------------------
	[ArrayItemType(typeof(TransporterUnit))]
	public class TransporterTransporterUnits : DataObjectCollection
	{
		/// <summary>
		/// Static, so one item-type array is shared by every instance of this collection; setting
		/// ItemTypes through any instance changes it for all of them.
		/// </summary>
		private static System.Type[] m_itemTypes;
		protected override Type[] ItemTypes
		{
			get{return m_itemTypes;}
			set{m_itemTypes = value;}
		}
		//------
		public TransporterTransporterUnits()
		{
		}
		//------
		public TransporterUnit this[int index] { get { return m_list[index] as TransporterUnit;} }
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public TransporterUnit this[string id]
		{
			// Linear search that returns the first item whose ID equals id, or null if none
			// matches. The typed foreach variable casts each element, so an element of another
			// type would throw InvalidCastException.
			get
			{
				foreach(TransporterUnit obj in m_list)
				{
					if(obj.ID == id)
						return obj;
				}
				return null;
			}
		}
		//------
		public TransporterUnit GetBySimIndex(int SimIndex)
		{
			// Compares through the engine's default comparer instead of ==, and returns the first
			// item whose SimIndex compares as 0 against the argument, or null.
			IComparer comparer = ELDENIA.DataStore.Engine.Comparer.DefaultComparer;
			foreach(TransporterUnit obj in m_list)
			{
				if(comparer.Compare(obj.SimIndex, SimIndex) == 0)
					return obj;
			}
			return null;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public TransporterUnit Add(int _SimIndex)
		{
			// The new item is not yet in the list when SimIndex is set. If that setter throws, the
			// item is disposed and the exception rethrown, so a half-initialised unit is never
			// added or leaked.
			TransporterUnit obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
					typeof(TransporterUnit)) as TransporterUnit;
			try
			{
				obj.SimIndex = _SimIndex;
			}
			catch{obj.Dispose();throw;}
			// Reached only after the key was set successfully.
			AddObject(obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public TransporterUnit InsertAt(int index, int _SimIndex)
		{
			// Same create, set key, dispose-on-failure sequence as Add, but the item is placed at
			// the given position instead of appended.
			TransporterUnit obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
					typeof(TransporterUnit)) as TransporterUnit;
			try
			{
				obj.SimIndex = _SimIndex;
			}
			catch{obj.Dispose();throw;}
			InsertObject(index, obj);
			return obj;
		}
		//------
		public bool Move(int index, TransporterUnit obj)
		{
			// An item that is not already in this collection is never moved or added here; the
			// method just reports false.
			if(!m_list.Contains(obj))
				return false;

			// The target index must be below Count. With Count 3, index 2 passes and index 3
			// fails. The item is removed before being reinserted, so with 3 items, moving the
			// first to index 2 leaves it last in the two-item list after removal.
			if(m_list.Count >= index+1)
			{
				// Works on m_list directly rather than through InsertObject or AddObject.
				m_list.Remove(obj);
				m_list.Insert(index, obj);
				return true;
			}
			return false;
		}
		//------
		public TransporterUnit[] ToArray()
		{
			// Delegates to the base generic helper to produce an array typed to this collection's
			// item type.
			return ToArray<TransporterUnit>();
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public TransporterUnit RenderXferString(string data, RenderType type)
		{
			// Hands the text, its render type, this collection as owner and the expected item type
			// to the engine. The as-cast yields null if the result is not a TransporterUnit.
			return StreamableObject.RenderXferString(data, type, this, 
				typeof(TransporterUnit)) as TransporterUnit;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(TransporterUnit root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}
		/// <summary>
		/// Shorthand for the keepIds overload with false.
		/// </summary>
		public TransporterUnit AddFromXmlTemplate(string data)
		{
			return StreamableObject.CreateFromXmlTemplate<TransporterUnit>(data, this, -1, false);
		}

		public TransporterUnit AddFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<TransporterUnit>(data, this, -1, keepIds);
		}
		//------
	}


    //----- Member ---------------
    //----------------------------
	public class ViewConfig : DSBase
	{
		//------
        public const string IdPrefix = "2B";

        /// <summary>
        /// Built once by the static constructor and shared by every ViewConfig; the TypeProperties
        /// override and the public TypePropertiesInfo both return it.
        /// </summary>
        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo
        {
            get { return m_TypeProperties; }
        }

		static ViewConfig()
		{
            // Runs once, before the first ViewConfig is used, so the table exists before any
            // instance reads Properties.
            m_TypeProperties = GetTypeProperties(typeof(ViewConfig), IdPrefix);
		}
		//------
		public ViewConfig()
		{
		}
		//------
		protected override TypePropertiesArray TypeProperties
		{
			get{return m_TypeProperties;}
		}
		//------
		protected override string ClassID
		{
			get{return IdPrefix;}
		}
		//------
		[AltType(typeof(Panel))]
		[ObjectProperty(3), SingleOwnerProperty]
		public Panel Layout
		{
			// Read-only: the object is reached through the getter, not replaced. The index 3 here
			// must match the ObjectProperty(3) attribute number.
			get{return (Panel)Properties[3];}
		}
	}
}

namespace ELDENIA.Arena3D.Design
{
    //----- Member ---------------
    //----------------------------
	public class AutomaticLights : DSBase
	{
		//------
        public const string IdPrefix = "50";

        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo
        {
            get { return m_TypeProperties; }
        }

		static AutomaticLights()
		{
            m_TypeProperties = GetTypeProperties(typeof(AutomaticLights), IdPrefix);
		}
		//------
		public AutomaticLights()
		{
		}
		//------
		protected override TypePropertiesArray TypeProperties
		{
			get{return m_TypeProperties;}
		}
		//------
		protected override string ClassID
		{
			get{return IdPrefix;}
		}
		//------
		[DataProperty(3), DefaultValue(0)]
		public int Ambient
		{
			// Each DataProperty(n) accessor reads and writes slot n of Properties. The unboxing
			// cast throws if the slot holds null or a non-int value.
			get{return (int)Properties[3];}
			set{SetProperty(3, value);}
		}
		//------
		[DataProperty(4), DefaultValue(0)]
		public int Brightness
		{
			get{return (int)Properties[4];}
			set{SetProperty(4, value);}
		}
		//------
		[DefaultValue(0), DataProperty(5)]
		public int Contrast
		{
			get{return (int)Properties[5];}
			set{SetProperty(5, value);}
		}
		//------
		[DataProperty(6), DefaultValue(0)]
		public int Diffuse
		{
			get{return (int)Properties[6];}
			set{SetProperty(6, value);}
		}
		//------
		[EnumProperty(7)]
		public LightTheme LightTheme
		{
			// Unboxes slot 7 to the enum. Validate makes sure this slot is not null before the
			// base validation runs.
			get{return (LightTheme)Properties[7];}
			set{SetProperty(7, value);}
		}
		//------
		[DataProperty(8), DefaultValue(0)]
		public int Specular
		{
			get{return (int)Properties[8];}
			set{SetProperty(8, value);}
		}
		//------
        protected override void Validate()
        {
            // Finds the slot by property name instead of hard-coding 7. A null LightTheme is
            // replaced with boxed int 0 before base.Validate runs, so later reads do not unbox
            // null.
            if (Properties[TypeProperties.GetIndex("LightTheme")] == null)
            {
                Properties[TypeProperties.GetIndex("LightTheme")] = (int)0;
            }
            base.Validate();
        }
	}
}

namespace ELDENIA.Arena3D.Design
{
    //----- Member ---------------
    //----------------------------
	public class Intersection : Location
	{
		//------
        public const string IdPrefix = "3D";

        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo
        {
            get { return m_TypeProperties; }
        }

		static Intersection()
		{
            m_TypeProperties = GetTypeProperties(typeof(Intersection), IdPrefix);
		}
		//------
		public Intersection()
		{
		}
		//------
		protected override TypePropertiesArray TypeProperties
		{
			get{return m_TypeProperties;}
		}
		//------
		protected override string ClassID
		{
			get{return IdPrefix;}
		}
		//------
		public override string SubClass
		{
			// Fixed subclass tag; Point returns its own literal in the same way.
			get { return "Intersection"; }
		}
		//------
		[Uniqueness(Scope.Graph, GenerateValue=true)]
        public override string Name
        {
            // Storage and behaviour come from the base Name; this override exists to carry the
            // Uniqueness attribute for this type.
            get { return base.Name; }
            set { base.Name = value; }
        }
	}
}

namespace ELDENIA.Arena3D.Design
{
    //----- Member ---------------
    //----------------------------
	public class Point : SceneElement, IPoint, ISceneElement
	{
		//------
        public const string IdPrefix = "36";

        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo
        {
            get { return m_TypeProperties; }
        }

		static Point()
		{
            m_TypeProperties = GetTypeProperties(typeof(Point), IdPrefix);
		}
		//------
		public Point()
		{
		}
		//------
		protected override TypePropertiesArray TypeProperties
		{
			get{return m_TypeProperties;}
		}
		//------
		protected override string ClassID
		{
			get{return IdPrefix;}
		}
		//------
		public override string SubClass
		{
			// Fixed subclass tag for this type.
			get { return "Point"; }
		}
	}
}

namespace ELDENIA.Arena3D.Design
{
    //----- Member ---------------
    //----------------------------
	[ArrayItemType(typeof(Segment))]
	public class SceneSegments : DataObjectCollection
	{
		private static System.Type[] m_itemTypes;
		protected override Type[] ItemTypes
		{
			get{return m_itemTypes;}
			set{m_itemTypes = value;}
		}
		//------
		public SceneSegments()
		{
		}
		//------
		public Segment this[int index] { get { return m_list[index] as Segment;} }
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Segment this[string id]
		{
			get
			{
				foreach(Segment obj in m_list)
				{
					if(obj.ID == id)
						return obj;
				}
				return null;
			}
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Segment Add()
		{
			// Segment has no required key, so the new item is added straight away and no
			// dispose-on-failure step is needed.
			Segment obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
					typeof(Segment)) as Segment;
			AddObject(obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Segment InsertAt(int index)
		{
			Segment obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
					typeof(Segment)) as Segment;
			InsertObject(index, obj);
			return obj;
		}
		//------
		public bool Move(int index, Segment obj)
		{
			if(!m_list.Contains(obj))
				return false;

			// Same bound as the other Move methods: index must be below Count, checked before the
			// item is removed and reinserted.
			if(m_list.Count >= index+1)
			{
				m_list.Remove(obj);
				m_list.Insert(index, obj);
				return true;
			}
			return false;
		}
		//------
		public Segment[] ToArray()
		{
			return ToArray<Segment>();
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Segment RenderXferString(string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, 
				typeof(Segment)) as Segment;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(Segment root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}
		public Segment AddFromXmlTemplate(string data)
		{
			return StreamableObject.CreateFromXmlTemplate<Segment>(data, this, -1, false);
		}

		public Segment AddFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Segment>(data, this, -1, keepIds);
		}
		//------
	}

    //----- Member ---------------
    //----------------------------
	[ArrayItemType(typeof(Route))]
	[ArrayItemType(typeof(Connector))]
	[ArrayItemType(typeof(Segment))]
	[ArrayItemType(typeof(NetworkLink))]
	public class DistanceConnectors : DataObjectCollection
	{
		/// <summary>
		/// This collection accepts the four item types listed in its attributes, while its lookups
		/// and Move are typed to Connector.
		/// </summary>
		private static System.Type[] m_itemTypes;
		protected override Type[] ItemTypes
		{
			get{return m_itemTypes;}
			set{m_itemTypes = value;}
		}
		//------
		public DistanceConnectors()
		{
		}
		//------
		public Connector this[int index] { get { return m_list[index] as Connector;} }
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Connector this[string id]
		{
			get
			{
				foreach(Connector obj in m_list)
				{
					if(obj.ID == id)
						return obj;
				}
				return null;
			}
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Route AddRoute()
		{
			// Routes need no key, so they are created and appended directly; InsertRouteAt does
			// the same at a position.
			Route obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Route)) as Route;
			AddObject(obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Route InsertRouteAt(int index)
		{
			Route obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Route)) as Route;
			InsertObject(index, obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Connector AddConnector()
		{
			Connector obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
					typeof(Connector)) as Connector;
			AddObject(obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Connector InsertConnectorAt(int index)
		{
			Connector obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
					typeof(Connector)) as Connector;
			InsertObject(index, obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Segment AddSegment()
		{
			Segment obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Segment)) as Segment;
			AddObject(obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Segment InsertSegmentAt(int index)
		{
			Segment obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Segment)) as Segment;
			InsertObject(index, obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public NetworkLink AddNetworkLink(string _Name)
		{
			// NetworkLink needs a name before it joins the collection. If setting the name throws,
			// the new object is disposed and the exception rethrown, and nothing is added.
			NetworkLink obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
					typeof(NetworkLink)) as NetworkLink;
			try
			{
				obj.Name = _Name;
			}
			catch{obj.Dispose();throw;}
			AddObject(obj);
			return obj;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public NetworkLink InsertNetworkLinkAt(int index, string _Name)
		{
			NetworkLink obj = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
					typeof(NetworkLink)) as NetworkLink;
			try
			{
				// Same guarded name assignment as AddNetworkLink, followed by insertion at index.
				obj.Name = _Name;
			}
			catch{obj.Dispose();throw;}
			InsertObject(index, obj);
			return obj;
		}
		//------
		public bool Move(int index, Connector obj)
		{
			if(!m_list.Contains(obj))
				return false;

			if(m_list.Count >= index+1)
			{
				m_list.Remove(obj);
				m_list.Insert(index, obj);
				return true;
			}
			return false;
		}
		//------
		public Connector[] ToArray()
		{
			return ToArray<Connector>();
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public Connector RenderXferString(string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, 
				typeof(Connector)) as Connector;
		}
		//------
		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(Connector root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}
		public Connector AddFromXmlTemplate(string data)
		{
			return StreamableObject.CreateFromXmlTemplate<Connector>(data, this, -1, false);
		}

		public Connector AddFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Connector>(data, this, -1, keepIds);
		}

		//------
	}
}

namespace ELDENIA.Arena3D.Design
{
    //----- Member ---------------
    //----------------------------
	public class LibraryDocument : DSBase, IRootObject, IExternalDataObject, IRootMember, IMember
	{
        //------
        public const string IdPrefix = "55";
        /// <summary>
        /// The version constant is checked against a loaded header in CompareVersions. Both version
        /// constants are stamped into the header in HeaderValidation.
        /// </summary>
        public const int CurrentOMVersion = 11;
        public const int CurrentOMBuildNumber = 28;
        public const string MinAppVersion = "1.0";

        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo
        {
            get { return m_TypeProperties; }
        }

		static LibraryDocument()
		{
            m_TypeProperties = GetTypeProperties(typeof(LibraryDocument), IdPrefix);
		}
		/// <summary>
		/// Per-instance serializer, created in the constructor and released in Dispose; every load,
		/// save, header and dirty-state member goes through it.
		/// </summary>
		RootSerializer m_rs;
		//------
		public LibraryDocument()
		{
			m_rs = new RootSerializer(this);
		}
		//------
		protected override TypePropertiesArray TypeProperties
		{
			get{return m_TypeProperties;}
		}
		//------
		protected override string ClassID
		{
			get{return IdPrefix;}
		}
		//------
		[DataProperty(3)]
		public override string Name
		{
			get{return (string)Properties[3];}
			set{SetProperty(3, value);}
		}
		//------
		[ObjectProperty(4)]
		public LibraryDocumentFolders Folders
		{
			get{return (LibraryDocumentFolders)Properties[4];}
		}

        //------
        public bool IsLibraryFolderNameUnique(LibraryFolder target, string val)
        {
            // Checks uniqueness of a Name among the folders under object property 4, which is
            // Folders, using LibraryFolder's property table.
            return IsOwnedObjectPropertyUnique(target, LibraryFolder.TypePropertiesInfo, 4, "Name", val);
        }

		//------
		protected override void Dispose(bool disposing)
		{
			// The base is disposed first. The serializer is released only on an explicit dispose
			// and then set to null, so a second Dispose skips it.
			base.Dispose(disposing);
			if(m_rs != null)
			{
				if(disposing)
				{
					m_rs.Dispose();
					m_rs = null;
				}
			}
		}
		//------
		protected override RootSerializer RootSerializer
		{
			get{return m_rs;}
		}
		//------
		public event NotifyEventHandler Notify
		{
			// Subscribers attach to the serializer's Notify event, not to the document itself.
			add{m_rs.Notify += value;}
			remove{m_rs.Notify -= value;}
		}
		//------
		public override void Remove()
		{
			// The root document cannot remove itself from any owner, so this always throws.
			throw new NotSupportedException("Remove method on root object is not supported.");
		}
		//------
		public static LibraryDocument LoadDocument(string document, bool writeAccess)
		{
			// Static factories construct a document and then call Load or InitNew; a bare
			// constructor leaves the serializer unloaded.
			LibraryDocument tmp = new LibraryDocument();
			tmp.Load(document, writeAccess);
			return tmp;
		}
		//------
		public static LibraryDocument LoadDocument(Stream dataStream)
		{
			LibraryDocument tmp = new LibraryDocument();
			tmp.Load(dataStream);
			return tmp;
		}
		//------
		public static LibraryDocument CreateDocument()
		{
			LibraryDocument tmp = new LibraryDocument();
			tmp.InitNew();
			return tmp;
		}
		//------
		RootSerializer IRootObject.RootSerializer
		{
			get{return m_rs;}
		}
		//------
		public ExternalReferenceManager ExternalReferences
		{
			get{return RootSerializer.ExternalReferences;}
		}
		//------
		void IRootObject.CompareVersions()
		{
			// Only an exact match passes. For example, a header omversion of 10 throws the convert
			// message, 12 throws the newer-version message, and 11 returns normally.
			int omVersion = OMVersion;
			if(omVersion < CurrentOMVersion)
				throw new Exception("Data must be converted to current version.");
			if(omVersion > CurrentOMVersion)
				throw new Exception("Data are newer version than supported.");
		}
		//------
		void IRootObject.HeaderValidation() 
		{
			// The current version constants are written into the header on every validation, while
			// the document id and app build numbers are only checked.
			RootSerializer.SetHeaderPropertyValue("omversion", CurrentOMVersion.ToString());
			RootSerializer.SetHeaderPropertyValue("ombuildnumber", CurrentOMBuildNumber.ToString());
			RootSerializer.SetHeaderPropertyValue("minappversion", MinAppVersion);
			RootSerializer.ValidateHeaderProperty("documentid");
			RootSerializer.ValidateHeaderProperty("AppBuildNumberCreated");
			RootSerializer.ValidateHeaderProperty("AppBuildNumberModified");
		}
		//------
		[XmlIgnore]
		public bool Dirty
		{
			get{return RootSerializer.IsDirty;}
		}
		//------
		[XmlIgnore]
		public bool IsReadOnly
		{
			get{return RootSerializer.IsReadOnly;}
		}
		//------
		[XmlIgnore]
		public string BuildNumber
		{
			get{return RootSerializer.GetHeaderPropertyValue("ombuildnumber");}
		}
		//------
		public object GetObjectByID(string id)
		{
			// Lookup by id goes through the serializer's GOL table, and is refused once the
			// document is disposed.
			if(IsDisposed)
				throw new ObjectDisposedException("LibraryDocument");
			return RootSerializer.GOL[id];
		}
		//------
		public string GetPropertyValueByName(CommonHeaderPropertiesEnum name)
		{
			// The enum member name is lowercased to form the header key, so a member named AbcDef
			// reads key abcdef.
			return RootSerializer.GetHeaderPropertyValue(name.ToString().ToLower());
		}
		//------
		[DataProperty(5)]
		public string TaskListItems
		{
			get{return (string)Properties[5];}
			set{SetProperty(5, value);}
		}
		//------
		[DataProperty(6)]
		[ELDENIA.DataStore.Engine.XmlAttribute]
		public string DocumentMemo
		{
			get{return (string)Properties[6];}
			set{SetProperty(6, value);}
		}
		//------
		public void Load(string path, bool writeAccess)
		{
			// Opens the file at path through the serializer; writeAccess is passed on unchanged.
			RootSerializer.InitializeDocumentDataFC(new FileInfo(path), writeAccess);
		}
		//------
		public void Load(System.IO.Stream dataStream)
		{
			RootSerializer.InitializeDocumentDataStream(dataStream);
		}
		//------
		[XmlIgnore]
		public int OMVersion
		{
			// Int32.Parse throws if the header value is missing or not numeric, so CompareVersions
			// fails on such data.
			get{return Int32.Parse(RootSerializer.GetHeaderPropertyValue("omversion"));}
		}
		//------
		public void Save(string path)
		{
			RootSerializer.SaveDocumentDataFC(path);
		}
		//------
		public void Save(Stream dataStream)
		{
			RootSerializer.SaveDocumentDataStream(dataStream);
		}
		//------
		public void InitNew()
		{
			// Starts an empty, writable document with no backing file, then gives it a fresh GUID
			// as documentid. HeaderValidation later checks that value.
			RootSerializer.InitializeDocumentDataFC(null, true);
			RootSerializer.SetHeaderPropertyValue("documentid", Guid.NewGuid().ToString());
		}
		//------
		string IExternalDataObject.ExternalID
		{
			// The external identity of the document is its Name, read and written in both
			// directions.
			get{return Name;}
			set{Name = value;}
		}
		//------
		[XmlIgnore]
		public string Path
		{
			get{return RootSerializer.Document.ToString();}
		}
		//------
	}
}
