/*
 * Keeps an ordered collection of SceneNodeTemplate items in the base class's m_list. New templates
 * are created from the owned-object init structure, given a name and type, and only then attached.
 * Items can be looked up by position or ID and reordered. They can also be created from a transfer
 * string, pasted, or built from an XML template, with -1 passed as the slot argument.
 */
using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    [ArrayItemType(typeof(SceneNodeTemplate))]
	public class LibraryTemplates : DataObjectCollection
	{
		/// <summary>
		/// This field is static, so a value set through ItemTypes is shared by every
		/// LibraryTemplates instance.
		/// </summary>
		private static Type[] m_itemTypes;
		protected override Type[] ItemTypes
		{
			get { return m_itemTypes; }
			set { m_itemTypes = value; }		
		}
		

		public SceneNodeTemplate this[int index]
		{
			get { return m_list[index] as SceneNodeTemplate; }
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public SceneNodeTemplate this[string id]
		{
			// Linear search that returns the first item whose ID equals id, or null when none
			// does.
			get
			{
				foreach (SceneNodeTemplate obj in m_list )
				{
					if (obj.ID == id)
						return obj;
				}
				return null;
			}
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public SceneNodeTemplate Add(string _Name, SceneNodeType _Type)
		{
			SceneNodeTemplate result = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(SceneNodeTemplate)) as SceneNodeTemplate;
			// If setting Name or Type throws, the half-built template is disposed and the
			// exception rethrown before AddObject runs, so the collection is left unchanged.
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
		public SceneNodeTemplate InsertAt(int index, string _Name, SceneNodeType _Type)
		{
			SceneNodeTemplate result = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(SceneNodeTemplate)) as SceneNodeTemplate;														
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
			// Same create, set and dispose-on-failure sequence as Add, but the template is placed
			// at index instead of at the end.
			base.InsertObject(index, result);
			return result;
		}

		/// <summary>
		/// Returns false when obj is not in the list or when index is past the last position. With
		/// 3 items, index 2 passes (3 &gt;= 3) and index 3 fails. Because obj is removed before it
		/// is inserted, index is its final position: moving A to 2 in [A,B,C] gives [B,C,A].
		/// </summary>
		public bool Move(int index, SceneNodeTemplate obj)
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

		public SceneNodeTemplate[] ToArray()
		{
			return base.ToArray<SceneNodeTemplate>();
		}


		[System.Runtime.InteropServices.ComVisible(false)]
		public SceneNodeTemplate RenderXferString( string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(SceneNodeTemplate)) as SceneNodeTemplate;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(SceneNodeTemplate root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}

		public SceneNodeTemplate AddFromXmlTemplate( string data )
		{
			return StreamableObject.CreateFromXmlTemplate<SceneNodeTemplate>(data, this, -1, false);
		}
		/// <summary>
		/// Same as the one-argument overload except that keepIds is passed through; the other
		/// overload always passes false.
		/// </summary>
		public SceneNodeTemplate AddFromXmlTemplate( string data, bool keepIds )
		{
			return StreamableObject.CreateFromXmlTemplate<SceneNodeTemplate>(data, this, -1, keepIds);
		}

	}
}
