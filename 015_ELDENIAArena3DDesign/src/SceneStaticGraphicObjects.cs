/*
 * Keeps an ordered collection of StaticGraphicsObject items in the base class's m_list. Add and
 * InsertAt create an object from the owned-object init structure and set its Name and ResourceType
 * before attaching it. If either setter throws, the object is disposed instead. The collection
 * supports lookup by position or ID, in-place reordering, and creation from transfer strings,
 * pasted objects or XML templates.
 */
using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    [ArrayItemType(typeof(StaticGraphicsObject))]
	public class SceneStaticGraphicObjects : DataObjectCollection
	{
		/// <summary>
		/// Static, so setting ItemTypes on one instance changes it for all of them.
		/// </summary>
		private static Type[] m_itemTypes;
		protected override Type[] ItemTypes
		{
			get { return m_itemTypes; }
			set { m_itemTypes = value; }		
		}
		

		public StaticGraphicsObject this[int index]
		{
			get { return m_list[index] as StaticGraphicsObject; }
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public StaticGraphicsObject this[string id]
		{
			get
			{
				// Returns the first object with a matching ID, or null.
				foreach (StaticGraphicsObject obj in m_list )
				{
					if (obj.ID == id)
						return obj;
				}
				return null;
			}
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public StaticGraphicsObject Add(string _Name, ResourceType _Type)
		{
			StaticGraphicsObject result = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(StaticGraphicsObject)) as StaticGraphicsObject;
			// Both values are set before AddObject. If either fails, the object is disposed and
			// the exception rethrown, so nothing is added.
			try
			{
				result.Name = _Name;
				result.Type = _Type;
			}
			catch
			{
				((Serializable)result).Dispose();
				throw;
			}
			base.AddObject(result);
			return result;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public StaticGraphicsObject InsertAt(int index, string _Name, ResourceType _Type)
		{
			StaticGraphicsObject result = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(StaticGraphicsObject)) as StaticGraphicsObject;														
			try
			{
				result.Name = _Name;
				result.Type = _Type;
			}
			catch
			{
				((Serializable)result).Dispose();
				throw;
			}
			// Same sequence as Add, ending with insertion at index rather than at the end.
			base.InsertObject(index, result);
			return result;
		}

		/// <summary>
		/// Only moves an object already in the list, and only to an index no greater than Count -
		/// 1. Removing first makes index the final slot: [A,B,C] with A moved to 1 becomes [B,A,C].
		/// </summary>
		public bool Move(int index, StaticGraphicsObject obj)
		{
			if (!m_list.Contains(obj)) 
				return false;
			if (m_list.Count >= index + 1)
			{
				m_list.Remove(obj);
				m_list.Insert(index, obj);
				return true;
			}
			else
				return false;
		}

		public StaticGraphicsObject[] ToArray()
		{
			return base.ToArray<StaticGraphicsObject>();
		}


		[System.Runtime.InteropServices.ComVisible(false)]
		public StaticGraphicsObject RenderXferString( string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(StaticGraphicsObject)) as StaticGraphicsObject;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(StaticGraphicsObject root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}

		public StaticGraphicsObject AddFromXmlTemplate( string data )
		{
			return StreamableObject.CreateFromXmlTemplate<StaticGraphicsObject>(data, this, -1, false);
		}
		/// <summary>
		/// Forwards keepIds; the shorter overload always passes false.
		/// </summary>
		public StaticGraphicsObject AddFromXmlTemplate( string data, bool keepIds )
		{
			return StreamableObject.CreateFromXmlTemplate<StaticGraphicsObject>(data, this, -1, keepIds);
		}

	}
}
