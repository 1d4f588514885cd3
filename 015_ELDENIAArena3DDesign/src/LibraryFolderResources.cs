using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	#region LibraryFolderResources CLASS
	/// <summary>
	/// LibraryFolderResources object
	/// </summary>
	[ArrayItemType(typeof(LibraryResource))]
	public class LibraryFolderResources : DataObjectCollection
	{
		private static Type[] m_itemTypes;

		/// <summary>
		/// Gets array of types of classes that are
		/// allowed in a LibraryFolderResources object.
		/// </summary>
		protected override Type[] ItemTypes
		{
			get{return m_itemTypes;}
			set{m_itemTypes = value;}
		}

		/// <summary>
		/// Indexed property - returns item at index position
		/// </summary>
		public LibraryResource this[int index]
		{
			get
			{
				// The cast uses "as", so an item of another type reads as null; an index outside
				// the list throws.
				return m_list[index] as LibraryResource;
			}
		}

		/// <summary>
		/// Indexed property - returns item at given key
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public LibraryResource this[string id]
		{
			get
			{
				// A linear search with exact, case-sensitive ID matching; the first match wins and
				// null means no match.
				foreach(LibraryResource obj in m_list)
				{
					if (obj.ID == id)
						return obj;
				}
				return null;
			}
		}

		/// <summary>
		/// Add new LibraryResource
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public LibraryResource Add(string _Name,
			ResourceType _Type)
		{
			
			LibraryResource obj = Serializable.CreateNew(
				CreateOwnedObjectInitStructure(),
				typeof(LibraryResource)) as LibraryResource;
			// If setting the name or type throws, the object is disposed and never added, so no
			// half-set item is left in the collection.
			try
			{
				obj.Name = _Name;
				obj.Type = _Type;
			}
			catch
			{
				obj.Dispose();
				// Rethrow
				throw;
			}
			// The object is added only after both fields are set.
			AddObject(obj);
			return obj;
		}

		/// <summary>
		/// Add new LibraryResource
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public LibraryResource InsertAt(int index, string _Name,
			ResourceType _Type)
		{
			
			LibraryResource obj = Serializable.CreateNew(
				CreateOwnedObjectInitStructure(),
				typeof(LibraryResource)) as LibraryResource;
			try
			{
				obj.Name = _Name;
				obj.Type = _Type;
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
		public bool Move(int index, LibraryResource obj)
		{
			// If the object doesn't exist in the collection return false
			if(!m_list.Contains(obj))
			{
				return false;
			}
			// Make sure the desired index is not out of bounds
			if(m_list.Count >= (index + 1))
			{
				// After Remove the list is one shorter, so an index equal to the old last position
				// still inserts at the end; with 3 items, Move(2, first) gives the order b, c, a.
				m_list.Remove(obj);	
				m_list.Insert(index, obj);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Create a deep array copy of references to LibraryResource
		/// </summary>
		public new LibraryResource[] ToArray()
		{
			return base.ToArray<LibraryResource>();
		}

		/// <summary>
		/// Renders the string passed in to an LibraryResource.
		/// </summary>
		/// <param name="data">Data to render. Can be a file path, the actual data, a Uri, etc. (depending on the type).</param>
		/// <param name="type">The type of data.</param>
		[System.Runtime.InteropServices.ComVisible(false)]
		public LibraryResource RenderXferString(
			string data,
			RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(LibraryResource)) as LibraryResource;
		}

		/// <summary>
		/// Associates this LibraryResource with a rendered LibraryResource.
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(
			LibraryResource root,
			RenderType type)
		{
			// -1 means the pasted item goes into the collection itself rather than into a numbered
			// property slot.
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}

		/// <summary>
		/// Adds an LibraryResource from an xml template.
		/// </summary>
		/// <param name="data">Rendered data that is also an xml template.</param>
		/// <returns>The added LibraryResource.</returns>
		public LibraryResource AddFromXmlTemplate(
			string data)
		{
			return StreamableObject.CreateFromXmlTemplate<LibraryResource>(
				data,
				this,
				-1,
				false);
		}

		/// <summary>
		/// Adds an LibraryResource from an xml template.
		/// </summary>
		/// <param name="data">Rendered data that is also an xml template.</param>
		/// <param name="keepIds">True to keep the ReferenceIds of inner objects.</param>
		/// <returns>The added LibraryResource.</returns>
		public LibraryResource AddFromXmlTemplate(
			string data,
			bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<LibraryResource>(
				data,
				this,
				-1,
				keepIds);
		}
	}
	#endregion
}
