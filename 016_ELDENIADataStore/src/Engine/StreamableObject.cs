using System;
using System.Xml;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Store object that can be built from XML outside a document load: a transfer string (copy
	/// and paste) or a template. Unless IDs are kept, the IDs in the XML are dropped and the
	/// objects, owned objects included, get new ones.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class StreamableObject : CloneableObject, IPasteValidation
	{
		private bool m_isRenderStream;
		private bool m_isRendered;
		private RenderType m_renderType;
		private bool m_keepIds;

		#region static
		/// <summary>
		/// Builds an object of itemType from the XML (root element = the object) under parent,
		/// without adding it there; returns null when the XML cannot be read.
		/// </summary>
		public static Serializable RenderXferString(string data, RenderType type, Serializable parent, Type itemType)
		{
			try
			{
				return Serializable.Create(new InitStreamStructure(type, false, (IRootObject)((IAssociation)parent).Root, parent), itemType, RootSerializer.CreateXmlReader(data));
			}
			catch (XmlException)
			{
				return null;
			}
		}

		/// <summary>
		/// Puts a rendered object into the parent: into the collection (propertyIndex -1; appended,
		/// or inserted at rootIndex) or into the property slot propertyIndex. Then the object is
		/// validated for its new place.
		/// </summary>
		public static void PasteRenderedObject(Serializable parent, int propertyIndex, Serializable root, int rootIndex, RenderType type)
		{
			if (root == null) return;
			if (propertyIndex < 0)
			{
				if (rootIndex < 0)
					((IListInt)parent).AddInt(root);
				else
					((IListInt)parent).InsertInt(rootIndex, root);
			}
			else
				((ISerializableObject)parent).SetProperty(propertyIndex, root);

			IPasteValidation validation = root as IPasteValidation;
			if (validation != null) validation.ValidateRenderedObject(parent);
		}

		/// <summary>
		/// Builds an object from template XML and puts it into the parent (collection for index -1,
		/// else property slot index).
		/// </summary>
		public static T CreateFromXmlTemplate<T>(string data, Serializable parent, int index, bool keepIds) where T : class
		{
			T result = Serializable.Create(new InitStreamStructure(RenderType.NonRendered, keepIds, (IRootObject)((IAssociation)parent).Root, parent), typeof(T), RootSerializer.CreateXmlReader(data)) as T;
			PasteRenderedObject(parent, index, result as Serializable, index, RenderType.NonRendered);
			return result;
		}
		#endregion

		private static System.Collections.Generic.Dictionary<Type, TypePropertiesArray> m_typeProperties = new System.Collections.Generic.Dictionary<Type, TypePropertiesArray>();

		/// <summary>
		/// The stored properties of the object's own class (what a class's base.TypeProperties reads).
		/// </summary>
		protected override TypePropertiesArray TypeProperties
		{
			get
			{
				lock (m_typeProperties)
				{
					TypePropertiesArray result;
					if (!m_typeProperties.TryGetValue(GetType(), out result))
					{
						result = GetTypeProperties(GetType(), ClassID);
						m_typeProperties.Add(GetType(), result);
					}
					return result;
				}
			}
		}

		/// <summary>
		/// The data object that owns this one (collections between them skipped).
		/// </summary>
		protected new DataObject ObjectOwner { get { return base.ObjectOwner as DataObject; } }

		[System.Xml.Serialization.XmlIgnore]
		public new IAssociation Owner { get { return base.ObjectOwner; } }

		protected bool IsRenderStream { get { return m_isRenderStream; } }

		protected bool IsRendered { get { return m_isRendered; } }

		protected RenderType RenderType { get { return m_renderType; } }

		protected override void CreateSerializable(InitStructure init, XmlReader reader)
		{
			try
			{
				base.CreateSerializable(init, reader);
				if (m_isRenderStream) m_isRendered = true;
			}
			finally
			{
				m_isRenderStream = false;
			}
		}

		protected override void Initialize(InitStructure init)
		{
			if (init is InitStreamStructure)
			{
				m_isRenderStream = true;
				m_renderType = ((InitStreamStructure)init).RenderType;
				m_keepIds = ((InitStreamStructure)init).KeepIdentifiers;
			}
			base.Initialize(init);
		}

		protected override bool DeserializeDataProperty(XmlReader reader, DataProperty dProperty)
		{
			if (m_isRenderStream)
			{
				// The ID read is dropped; Validate then gives the object a new one.
				if (!m_keepIds && dProperty is IndexerProperty)
				{
					reader.ReadString();
					return true;
				}
				// Owned objects are read in the same stream mode, so their IDs are handled alike.
				if (dProperty.Type == DataPropertyType.Object)
				{
					DeserializeObjectProperty(reader, dProperty, new InitStreamStructure(m_renderType, m_keepIds, ObjectRoot, this));
					return true;
				}
			}
			return base.DeserializeDataProperty(reader, dProperty);
		}

		protected override InitStructure CreateOwnedObjectInitStructure()
		{
			if (m_isRendered) return new InitStreamStructure(m_renderType, m_keepIds, ObjectRoot, this);
			return base.CreateOwnedObjectInitStructure();
		}

		/// <summary>
		/// A pasted copy takes generated values for its unique properties whose value is already
		/// taken in the new place (e.g. "Queue 1" becomes "Queue 2").
		/// </summary>
		protected virtual void ValidateRenderedObject(Serializable parent)
		{
			m_isRendered = false;
			for (int i = 0; i < Properties.Length; i++)
			{
				DataProperty property = TypeProperties[i];
				if (m_renderType == RenderType.Copy && property.GenerateValue && property.Uniqueness != Scope.None
					&& !Convertible.IsEmpty(Properties[i]) && !IsPropertyUnique(i, Properties[i]))
				{
					Properties[i] = GenerateUniquePropertyValue(i, Properties[i]);
				}
				else if (property.Type == DataPropertyType.Object && Properties[i] is IPasteValidation)
				{
					((IPasteValidation)Properties[i]).ValidateRenderedObject(this);
				}
			}
		}

		void IPasteValidation.ValidateRenderedObject(Serializable parent)
		{
			ValidateRenderedObject(parent);
		}
	}
}
