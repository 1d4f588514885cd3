/*
 * Base for every node in the data tree. It holds the node's root and parent and builds instances
 * by type: Create runs Initialize, then Deserialize when a reader is given, then Validate.
 * Subclasses override these hooks, and the explicit interface members just forward to them.
 * Dispose and the finalizer follow the standard dispose pattern and record IsDisposed.
 */
using System;
using System.Xml;
using System.Xml.Serialization;

namespace ELDENIA.DataStore.Engine
{

	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class Serializable : ISerializable, IXmlSerializable, IDataDisposable, IDisposable, IAssociation
	{
		private bool m_isDisposed;

		private IRootObject m_root;
		private Serializable m_parent;

		#region static

		public static Serializable Create(InitStructure init, Type classType, XmlReader xr)
		{
			if (classType != null)
			{
				// The type needs a public parameterless constructor. Types that are not
				// Serializable, like a null type, give null.
				Serializable value = Activator.CreateInstance(classType) as Serializable;

				if (value != null)
				{
					value.CreateSerializable(init, xr);
					return value;
				}
			}

			return null;
		}

		public static Serializable CreateNew(InitStructure init, Type classType)
		{
			return Create(init, classType, null);
		}

        #endregion

		~Serializable()
		{
			Dispose(false);
			m_isDisposed = true;
		}

		[XmlIgnore]
		public bool IsDisposed
		{
			get { return m_isDisposed; }
		}

		public void Dispose()
		{
			Dispose(true);
			m_isDisposed = true;
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
		}

		#region abstract
		protected abstract void Serialize(XmlWriter writer, int serializationMask);
		protected abstract void Deserialize(XmlReader reader);
		#endregion

		#region properties

		protected Serializable ObjectOwner
		{
			// An item held in a collection has the collection as its parent, so its owner is the
			// collection's own parent.
			get { return ((ObjectParent is IListInt) ? (ObjectParent.ObjectParent) : (ObjectParent)); }
		}

		IAssociation IAssociation.Owner
		{
			get { return ObjectOwner; }
		}

		protected IRootObject ObjectRoot
		{
			get { return m_root; }
		}

		IAssociation IAssociation.Root
		{
			get { return (IAssociation)m_root; }
		}

		protected virtual RootSerializer RootSerializer
		{
			// This fails with a null reference until Initialize has set the root.
			get { return m_root.RootSerializer; }
		}

		protected Serializable ObjectParent
		{
			get { return m_parent; }
			set { m_parent = value; }
		}

		IAssociation IAssociation.Parent
		{
			get { return m_parent; }
		}

		#endregion

		protected virtual void CreateSerializable(InitStructure init, XmlReader reader)
		{
			// Initialize must come first, so that root and parent are set before any owned members
			// are read.
			Initialize(init);

			if (reader != null)
			{
				Deserialize(reader);
			}

			Validate();
		}

		protected virtual void Initialize(InitStructure init)
		{
			m_root = init.Root;
			m_parent = init.Parent;
		}

		protected virtual void Validate()
		{
		}

		protected virtual InitStructure CreateOwnedObjectInitStructure()
		{
			// By default, owned objects share this root and take this object as their parent.
			return new InitStructure(ObjectRoot, this);
		}

		#region IXmlSerializable
		void IXmlSerializable.WriteXml(XmlWriter writer, int serializationMask)
		{
			Serialize(writer, serializationMask);
		}

		void IXmlSerializable.ReadXml(XmlReader reader)
		{
			Deserialize(reader);
		}
		#endregion

		#region ISerializable
		InitStructure ISerializable.CreateOwnedObjectInitStructure()
		{
			return CreateOwnedObjectInitStructure();
		}

		void ISerializable.Initialize(InitStructure init)
		{
			Initialize(init);
		}

		void ISerializable.Validate()
		{
			Validate();
		}
		#endregion

	}
}
