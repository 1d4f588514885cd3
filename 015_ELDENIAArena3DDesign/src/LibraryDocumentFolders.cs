using System;
using ELDENIA.DataStore.Engine;
using System.Collections;

namespace ELDENIA.Arena3D.Design
{
	#region LibraryDocumentFolders CLASS
	/// <summary>
	/// LibraryDocumentFolders object
	/// </summary>
	[ArrayItemType(typeof(LibraryFolder))]
	public class LibraryDocumentFolders : DataObjectCollection
	{
		private static Type[] m_itemTypes;

		/// <summary>
		/// Gets array of types of classes that are
		/// allowed in a LibraryDocumentFolders object.
		/// </summary>
		protected override Type[] ItemTypes
		{
			get{return m_itemTypes;}
			set{m_itemTypes = value;}
		}

		/// <summary>
		/// Indexed property - returns item at index position
		/// </summary>
		public LibraryFolder this[int index]
		{
			get
			{
				return m_list[index] as LibraryFolder;
			}
		}

		/// <summary>
		/// Indexed property - returns item at given key
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public LibraryFolder this[string id]
		{
			get
			{
				// A linear search by exact ID; the first match is returned and null means none was
				// found.
				foreach(LibraryFolder obj in m_list)
				{
					if (obj.ID == id)
						return obj;
				}
				return null;
			}
		}

		/// <summary>
		/// Get object by property name
		/// </summary>
		public new LibraryFolder GetByName(string Name)
		{
			// Names are compared with the data store's default comparer instead of ==, so matching
			// follows its rules, and the first match wins.
			IComparer comparer = ELDENIA.DataStore.Engine.Comparer.DefaultComparer;

			foreach(LibraryFolder obj in m_list)
			{
				if(comparer.Compare(obj.Name,Name)==0)
				{
					return obj;
				}
			}
			return null;
		}
		/// <summary>
		/// Add new LibraryFolder
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public LibraryFolder Add(string _Name)
		{
			
			LibraryFolder obj = Serializable.CreateNew(
				CreateOwnedObjectInitStructure(),
				typeof(LibraryFolder)) as LibraryFolder;
			// If setting the name throws, the new folder is disposed and never added to the
			// collection.
			try
			{
				obj.Name = _Name;
			}
			catch
			{
				obj.Dispose();
				// Rethrow
				throw;
			}
			AddObject(obj);
			return obj;
		}

		/// <summary>
		/// Add new LibraryFolder
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public LibraryFolder InsertAt(int index, string _Name)
		{
			
			LibraryFolder obj = Serializable.CreateNew(
				CreateOwnedObjectInitStructure(),
				typeof(LibraryFolder)) as LibraryFolder;
			try
			{
				obj.Name = _Name;
			}
			catch
			{
				obj.Dispose();
				// Rethrow
				throw;
			}
			InsertObject(index, obj);
			return obj;
		}

		/// <summary>
		/// Move the specified object from its current postion to the new index position.
		/// </summary>
		public bool Move(int index, LibraryFolder obj)
		{
			// If the object doesn't exist in the collection return false
			if(!m_list.Contains(obj))
			{
				return false;
			}
			// Make sure the desired index is not out of bounds
			if(m_list.Count >= (index + 1))
			{
				// The index applies to the list after removal; with 4 folders, Move(3, first) puts
				// it last.
				m_list.Remove(obj);	
				m_list.Insert(index, obj);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Create a deep array copy of references to LibraryFolder
		/// </summary>
		public new LibraryFolder[] ToArray()
		{
			return base.ToArray<LibraryFolder>();
		}

		/// <summary>
		/// Renders the string passed in to an LibraryFolder.
		/// </summary>
		/// <param name="data">Data to render. Can be a file path, the actual data, a Uri, etc. (depending on the type).</param>
		/// <param name="type">The type of data.</param>
		[System.Runtime.InteropServices.ComVisible(false)]
		public LibraryFolder RenderXferString(
			string data,
			RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(LibraryFolder)) as LibraryFolder;
		}

		/// <summary>
		/// Associates this LibraryFolder with a rendered LibraryFolder.
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(
			LibraryFolder root,
			RenderType type)
		{
			// -1 targets the collection as a whole, not a property slot.
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}

		/// <summary>
		/// Adds an LibraryFolder from an xml template.
		/// </summary>
		/// <param name="data">Rendered data that is also an xml template.</param>
		/// <returns>The added LibraryFolder.</returns>
		public LibraryFolder AddFromXmlTemplate(
			string data)
		{
			// With false the inner objects get new ReferenceIds, so the same template can be added
			// more than once.
			return StreamableObject.CreateFromXmlTemplate<LibraryFolder>(
				data,
				this,
				-1,
				false);
		}

		/// <summary>
		/// Adds an LibraryFolder from an xml template.
		/// </summary>
		/// <param name="data">Rendered data that is also an xml template.</param>
		/// <param name="keepIds">True to keep the ReferenceIds of inner objects.</param>
		/// <returns>The added LibraryFolder.</returns>
		public LibraryFolder AddFromXmlTemplate(
			string data,
			bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<LibraryFolder>(
				data,
				this,
				-1,
				keepIds);
		}
	}
	#endregion
}
