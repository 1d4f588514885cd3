using System;
using System.IO;
using ELDENIA.DataStore.Engine;
using System.Xml.Serialization;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Visualization object
	/// </summary>
	public class Visualization : DSBase, IRootObject, IExternalDataObject, IRootMember, IMember
	{
		/// <summary>
		/// Id Prefix pattern.
		/// </summary>
		public const string IdPrefix = "1D";
		/// <summary>
		/// Internal Logic Version of the built-in object model
		/// </summary>
		public const int CurrentOMVersion = 11;
		/// <summary>
		/// Internal Logic Build Number of the object.
		/// </summary>
		public const int CurrentOMBuildNumber = 28;
		/// <summary>
		/// Minimum application version that understands this object model.
		/// </summary>
		public const string MinAppVersion = "1.0";

		/// <summary>
		/// Stores information about Serializable.TypeProperties.
		/// </summary>
		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}

  /// <summary>
  /// Built once per type from this class's attributes; each property's attribute number must match
  /// the slot index its getter and setter use.
  /// </summary>
  private static TypePropertiesArray m_TypeProperties = 
			SerializableObject.GetTypeProperties(typeof(Visualization), IdPrefix);

  /// <summary>
  /// Gets the type properties object (overridden)
  /// </summary>
  protected override TypePropertiesArray TypeProperties
		{
			get
			{
				return m_TypeProperties;
			}
		}

  /// <summary>
  /// Gets the Id Prefix
  /// </summary>
  protected override string ClassID
		{
			get
			{
				return IdPrefix;
			}
		}

  /// <summary>
  /// Product version that created the file object.
  /// </summary>
  [HeaderProperty(3, PropertyAlias="AppBuildNumberCreated")]
  public string AppBuildNumberCreated
		{
			get
			{
				return (string)Properties[3];
			}
			set
			{
				SetProperty(3, value);
			}
		}
		/// <summary>
		/// Product version that last saved the data.
		/// </summary>
		[HeaderProperty(4, PropertyAlias="AppBuildNumberModified")]
		public string AppBuildNumberModified
		{
			get
			{
				return (string)Properties[4];
			}
			set
			{
				SetProperty(4, value);
			}
		}
		/// <summary>
		/// Enable animation of the objects via the normal clock
		/// </summary>
		[DataProperty(5),
		 DefaultValue(false)]
		public bool EnableArenaAnimation
		{
			get
			{
				// A direct unboxing cast, so slot 5 must always hold a bool; the DefaultValue
				// attribute is what keeps a fresh document from holding null here.
				return (bool)Properties[5];
			}
			set
			{
				SetProperty(5, value);
			}
		}
		/// <summary>
		/// The name of this visualization
		/// </summary>
		[DataProperty(6)]
		public override string Name
		{
			get
			{
				return (string)Properties[6];
			}
			set
			{
				SetProperty(6, value);
			}
		}

        /// <summary>
        /// Whether playback is enabled.
        /// </summary>
        [DataProperty(7),
         DefaultValue(false)]
        public bool Playback
        {
            get
            {
                return (bool)Properties[7];
            }
            set
            {
                SetProperty(7, value);
            }
        }

        /// <summary>
        /// Playback data file.
        /// </summary>
        [DataProperty(8)]
        public string PlaybackFile
        {
            get
            {
                return (string)Properties[8];
            }
            set
            {
                SetProperty(8, value);
            }
        }

        /// <summary>
		/// Associated file location for the Arena Project File
		/// </summary>
		[DataProperty(9)]
		public string ProjectFile
        {
            get
            {
                return (string)Properties[9];
            }
            set
            {
                SetProperty(9, value);
            }
        }

        /// <summary>
        /// list of lastly used Styles in the Thumbnail gallery box on the Model Properties Dialog Box
        /// </summary>
        [DataProperty(10)]
        public string ThumbnailsRecentStyles
        {
            get
            {
                return (string)Properties[10];
            }
            set
            {
                SetProperty(10, value);
            }
        }

        /// <summary>
        /// Number of model time units in a visualization frame of time (1/15 second).
        /// </summary>
        [DataProperty(11), DefaultValue(.05)]
        public double TimeUnitsPerFrame
        {
            get
            {
                // Slot 11 must hold a double; a boxed int or float here would make this cast
                // throw.
                return (double)Properties[11];
            }
            set
            {
                SetProperty(11, value);
            }
        }

		/// <summary>
		/// Dashboards for this visualization
		/// </summary>
		[ObjectProperty(12)]
		public VisualizationDashboards Dashboards
		{
			get
			{
				return (VisualizationDashboards)Properties[12];
			}
		}

		/// <summary>
		/// Check to see if the name is unique for dashboards in this collection.
		/// </summary>
		/// <param name="target">The Dashboard that we want to check last modified name.</param>
		/// <param name="val">The value we desire to check.</param>
		/// <returns>True if unique, false otherwise.</returns>
		public bool IsDashboardNameUnique(Dashboard target, string val)
		{
			// 12 is the slot of the Dashboards collection; if that property's index changes, this
			// must change with it.
			return IsOwnedObjectPropertyUnique(target, 
				Dashboard.TypePropertiesInfo, 
				12, 
				"Name", val);
		}
		/// <summary>
		/// Library for this visualization
		/// </summary>
		[ObjectProperty(13),
		 SingleOwnerProperty,
		 AltType(typeof(Library))]
		public Library Library
		{
			get
			{
				return (Library)Properties[13];
			}
		}
		/// <summary>
		/// Temporary holder of 3D scene during authoring operations
		/// </summary>
		[ObjectProperty(14, Validate=false),
		 AltType(typeof(Scene)),
		 SingleOwnerProperty]
		public Scene SceneDesign
		{
			get
			{
				return (Scene)Properties[14];
			}
		}

		/// <summary>
		/// Sets the value of the SceneDesign property to a new Scene.
		/// </summary>
		/// <returns>The added Scene.</returns>
		public Scene SetSceneDesignScene()
		{
			// Only one scene may sit in slot 14, so an existing one is removed before a new one is
			// created.
			if (SceneDesign != null)
			{
				RemoveSceneDesign();
			}
			// The init structure ties the new scene to this document as its owner before it is
			// stored.
			Scene val = Serializable.CreateNew(
				CreateOwnedObjectInitStructure(),
				typeof(Scene)) as Scene;
			SetProperty(14, val);
			return val;
		}

		/// <summary>
		/// Associates a rendered Scene with the SceneDesign 
		/// object as its rendered value using the rendering type.
		/// </summary>
		/// <param name="data">The rendered data source.</param>
		/// <param name="type">The rendering method.</param>
		/// <returns>The associated copy of the object.</returns>
		public Scene RenderSceneDesignSceneXferString(
			string data,
			RenderType type)
		{
			return StreamableObject.RenderXferString(
				data, 
				type,
				this,
				typeof(Scene)) as Scene;
		}

		/// <summary>
		/// Causes this object to create a new copy of the currently rendered Scene
		/// attached to the SceneDesign property.
		/// </summary>
		/// <param name="root">The rendered Scene.</param>
		/// <param name="type">The type of rendering.</param>
		public void PasteSceneDesign(
			Scene root,
			RenderType type)
		{
			// Slot 14 is given both as target and source, so the pasted scene goes into the same
			// slot it came from.
			StreamableObject.PasteRenderedObject(
				this,
				14,
				root,
				14,
				type);
		}

		/// <summary>
		/// Adds a Scene from an xml template.
		/// </summary>
		/// <param name="data">Data rendered in an xml template.</param>
		/// <returns>The added Scene.</returns>
		public Scene SetSceneDesignSceneFromXmlTemplate(
			string data)
		{
			// Passing false gives the inner objects new ReferenceIds, so a template can be applied
			// more than once without clashing IDs.
			return StreamableObject.CreateFromXmlTemplate<Scene>(
				data,
				this,
				14,
				false);

		}

		/// <summary>
		/// Adds a Scene from an xml template.
		/// </summary>
		/// <param name="data">Data rendered in an xml template.</param>
		/// <param name="keepIds">True to keep the ReferenceIds of inner objects.</param>
		/// <returns>The added Scene.</returns>
		public Scene SetSceneDesignSceneFromXmlTemplate(
			string data,
			bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Scene>(
				data,
				this,
				14,
				keepIds);
		}

		/// <summary>
		/// Removes the SceneDesign object from this object.
		/// </summary>
		public void RemoveSceneDesign()
		{
			if (SceneDesign != null)
				SceneDesign.Remove();
		}

		#region Root Members

		/// <summary>
		/// Constructor
		/// </summary>
		public Visualization()
		{
			// Each document owns its own root serializer; the data-access members below go through
			// it, so it must exist from construction on.
			m_rs = new RootSerializer(this);
		}

		/// <summary>
		/// Releases resources used by the object.
		/// </summary>
		/// <param name="disposing">True if being destroyed, false is being finalized.</param>
		protected override void Dispose(bool disposing)
		{
			// The base is disposed before the serializer, so base clean-up can still reach it.
			base.Dispose(disposing);

			if (m_rs != null)
			{
				// The serializer is released only on an explicit dispose, not from the finalizer,
				// since it may already have been collected.
				if (disposing)
				{
					m_rs.Dispose();
					m_rs = null;
				}
			}
		}

		/// <summary>
		/// (override) Gets the root serializer object.
		/// </summary>
		protected override RootSerializer RootSerializer
		{
			get{return m_rs;}
		}

		private RootSerializer m_rs;

		/// <summary>
		/// Event that occurs on data errors
		/// </summary>
		public event NotifyEventHandler Notify
		{
			// Handlers are attached to the serializer, so adding or removing after Dispose fails
			// because the serializer has been set to null.
			add{m_rs.Notify += value;}
			remove{m_rs.Notify -= value;}
		}

		/// <summary>
		/// Remove override disables Remove
		/// </summary>
		public override void Remove()
		{
			// The root has no owner to be removed from; release it with Dispose instead.
			throw new System.NotSupportedException("Remove method on root object is not supported.");
		}

		/// <summary>
		/// Creates and loads a document into the object
		/// </summary>
		/// <param name="document">Path to the document</param>
		/// <param name="writeAccess">True to allow write access</param>
		/// <returns>New document</returns>
		public static Visualization LoadDocument(string document, bool writeAccess)
		{
			// If Load throws, the new object is not returned and is never disposed here.
			Visualization obj = new Visualization();
			obj.Load(document, writeAccess);
			return obj;
		}

        /// <summary>
        /// Loads a document from the stream
        /// </summary>
        /// <param name="dataStream">Stream to load from</param>
        /// <returns>Loaded document</returns>
        public static Visualization LoadDocument(Stream dataStream)
        {
            Visualization obj = new Visualization();
            obj.Load(dataStream);
            return obj;
        }

        /// <summary>
        /// Creates a new document
        /// </summary>
        /// <returns>new document</returns>
        public static Visualization CreateDocument()
		{
			Visualization obj = new Visualization();
			obj.InitNew();
			return obj;
		}

		#endregion

		#region IRootObject Members

		RootSerializer IRootObject.RootSerializer
		{
			get{return m_rs;}
		}

		/// <summary>
		/// Array of references to external files.
		/// </summary>
		public ExternalReferenceManager ExternalReferences
		{
			get{return RootSerializer.ExternalReferences;}
		}

		void IRootObject.CompareVersions()
		{
			// The version must match exactly: older data needs conversion and newer data is
			// refused, both by throwing.
			int curVersion = OMVersion;
			if (curVersion < CurrentOMVersion)
			{
				throw new System.Exception("Data must be converted to current version.");
			}
			if (curVersion > CurrentOMVersion)
			{
				throw new System.Exception("Data are newer version than supported.");
			}
		}

		/// <summary>
		/// The version headers are overwritten with this build's values, while the ID and the
		/// build-number headers are only checked.
		/// </summary>
		void IRootObject.HeaderValidation()
		{
			// Ensure the OMVersion and OMBuildNumber
			RootSerializer.SetHeaderPropertyValue("omversion", CurrentOMVersion.ToString());
			RootSerializer.SetHeaderPropertyValue("ombuildnumber", CurrentOMBuildNumber.ToString());
			RootSerializer.SetHeaderPropertyValue("minappversion", MinAppVersion);
			RootSerializer.ValidateHeaderProperty("documentid");
			RootSerializer.ValidateHeaderProperty("AppBuildNumberCreated");
			RootSerializer.ValidateHeaderProperty("AppBuildNumberModified");
		}

        /// <summary>
		/// Gets whether the document has changes that need to be saved.
		/// </summary>
		[XmlIgnore]
		public bool Dirty
		{
			get 
			{
				return RootSerializer.IsDirty;
			}
		}

        /// <summary>
		/// Gets whether the document is read only
		/// </summary>
		[XmlIgnore]
		public bool IsReadOnly
		{
			get 
			{
				return RootSerializer.IsReadOnly;
			}
		}

		/// <summary>
		/// Gets the build number of the application that last saved this document.
		/// </summary>
		[XmlIgnore]
		public string BuildNumber
		{
			get 
			{
				return RootSerializer.GetHeaderPropertyValue("ombuildnumber");
			}
		}

		/// <summary>
		/// Gets the object with the given ID (only exposed for serialization - internal use only!!!)
		/// </summary>
		/// <example>
		/// object o = oRootObj.GetObjectByID(sObjID);
		/// string id = o.ID;
		/// </example>
		public object GetObjectByID(string id)
		{
			if (IsDisposed)
				throw new System.ObjectDisposedException(GetType().Name);
			// The lookup is refused once disposed, because the serializer and its object list are
			// gone.
			return RootSerializer.GOL[id];
		}

		/// <summary>
		/// Gets a property value from the header 
		/// </summary>
		public string GetPropertyValueByName(CommonHeaderPropertiesEnum name)
		{
			// Header keys are lower case, so an enum name such as DocumentID becomes "documentid".
			return RootSerializer.GetHeaderPropertyValue(name.ToString().ToLower());
		}


		#endregion

		/// <summary>
		/// Serialized memo field
		/// </summary>
		[DataProperty(15)]
		public string TaskListItems
		{
			get
			{
				return (string)Properties[15];
			}
			set
			{
				SetProperty(15, value);
			}
		}
		/// <summary>
		/// Serialized memo field
		/// </summary>
		[ELDENIA.DataStore.Engine.XmlAttribute]
		[DataProperty(16)]
		public string DocumentMemo
		{
			get
			{
				return (string)Properties[16];
			}
			set
			{
				SetProperty(16, value);
			}
		}
		#region IRootObject Members

		/// <summary>
		/// Loads document data from a path to a file
		/// </summary>
		/// <param name="path">Path to load from</param>
		/// <param name="writeAccess">True to create a write lock on the file, thereby restricting editing of the file to this app instance.</param>
		public void Load(string path, bool writeAccess)
		{
			RootSerializer.InitializeDocumentDataFC(new FileInfo(path), writeAccess);
		}
        /// <summary>
        /// Loads document data from a data stream
        /// </summary>
        /// <param name="dataStream">The stream containing the data.</param>
        public void Load(Stream dataStream)
        {
            RootSerializer.InitializeDocumentDataStream(dataStream);
        }

		/// <summary>
		/// Gets the Object metadata version number of the current document instance.
		/// </summary>
		[XmlIgnore]
		public int OMVersion
		{
			get
			{
				// Throws if the header is missing or not a whole number.
				return System.Int32.Parse(RootSerializer.GetHeaderPropertyValue("omversion"));
			}
		}

		/// <summary>
		/// Writes document data to a path
		/// </summary>
		/// <param name="path">Path to save to</param>
		public void Save(string path)
		{
			RootSerializer.SaveDocumentDataFC(path);
		}
        /// <summary>
        /// Writes document data to a stream
        /// </summary>
        /// <param name="dataStream">Data stream to save to.</param>
        public void Save(Stream dataStream)
        {
            RootSerializer.SaveDocumentDataStream(dataStream);
        }

        /// <summary>
		/// Initializes a new in memory document
		/// </summary>
		public void InitNew()
		{
			// A null file means an in-memory document with write access and no file lock.
			RootSerializer.InitializeDocumentDataFC(null, true);
			// Ensure the DocumentID gets set
			RootSerializer.SetHeaderPropertyValue("documentid", Guid.NewGuid().ToString());
		}

		#endregion

		#region IExternalDataObject Members

		string IExternalDataObject.ExternalID
		{
			// The external ID is the document name, so renaming the document changes its external
			// ID.
			get { return Name; }
			set { Name = value; }
		}

        /// <summary>
        /// Gets the path from the document (as a string)
        /// </summary>
        [XmlIgnore]
        public string Path
        {
            // Throws if the document has no file behind it and Document is null, as after InitNew.
            get { return RootSerializer.Document.ToString(); }
        }

        #endregion

	}

}
