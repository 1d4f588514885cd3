/*
 * Keeps an ordered collection of SceneNodeState items in the base class's m_list. Add and InsertAt
 * create a state from the owned-object init structure and set its Name before attaching it, so a
 * rejected name leaves the list unchanged. Items can be found by position or ID and reordered in
 * place. Copies can be created from transfer strings, pasted objects or XML templates.
 */
using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    [ArrayItemType(typeof(SceneNodeState))]
	public class SceneNodeTemplateStates : DataObjectCollection
	{
		/// <summary>
		/// Static, so the item types set here apply to every SceneNodeTemplateStates instance at
		/// once.
		/// </summary>
		private static Type[] m_itemTypes;
		protected override Type[] ItemTypes
		{
			get { return m_itemTypes; }
			set { m_itemTypes = value; }		
		}
		

		public SceneNodeState this[int index]
		{
			get { return m_list[index] as SceneNodeState; }
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public SceneNodeState this[string id]
		{
			get
			{
				// Returns the first state whose ID matches, or null if none matches or the list is
				// empty.
				foreach (SceneNodeState obj in m_list )
				{
					if (obj.ID == id)
						return obj;
				}
				return null;
			}
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public SceneNodeState Add(string _Name)
		{
			SceneNodeState result = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(SceneNodeState)) as SceneNodeState;
			try
			{
				// Only Name is set here. If that throws, the new state is disposed and never
				// added.
				result.Name = _Name;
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
		public SceneNodeState InsertAt(int index, string _Name)
		{
			SceneNodeState result = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(SceneNodeState)) as SceneNodeState;														
			try
			{
				result.Name = _Name;
			}
			catch
			{
				((Serializable)result).Dispose();
				throw;
			}
			base.InsertObject(index, result);
			return result;
		}

		/// <summary>
		/// Fails with false unless obj is already in the list and index is at most Count - 1. The
		/// item is taken out and put back at index, so [A,B,C] with C moved to 0 becomes [C,A,B].
		/// </summary>
		public bool Move(int index, SceneNodeState obj)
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

		public SceneNodeState[] ToArray()
		{
			return base.ToArray<SceneNodeState>();
		}


		[System.Runtime.InteropServices.ComVisible(false)]
		public SceneNodeState RenderXferString( string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(SceneNodeState)) as SceneNodeState;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(SceneNodeState root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}

		public SceneNodeState AddFromXmlTemplate( string data )
		{
			return StreamableObject.CreateFromXmlTemplate<SceneNodeState>(data, this, -1, false);
		}
		/// <summary>
		/// Passes keepIds through to the template loader; the one-argument form always uses false.
		/// </summary>
		public SceneNodeState AddFromXmlTemplate( string data, bool keepIds )
		{
			return StreamableObject.CreateFromXmlTemplate<SceneNodeState>(data, this, -1, keepIds);
		}

	}
}
