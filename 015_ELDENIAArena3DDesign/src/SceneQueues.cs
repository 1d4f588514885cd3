/*
 * Keeps an ordered collection of Queue items in the base class's m_list. Add and InsertAt set
 * nothing on the new queue, so they need no dispose-on-failure step. Queues can be found by
 * position or ID, reordered within the list, and created from transfer strings, pasted objects or
 * XML templates.
 */
using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    [ArrayItemType(typeof(Queue))]
	public class SceneQueues : DataObjectCollection
	{
		/// <summary>
		/// Static storage, so every SceneQueues instance shares the same item types.
		/// </summary>
		private static Type[] m_itemTypes;
		protected override Type[] ItemTypes
		{
			get { return m_itemTypes; }
			set { m_itemTypes = value; }		
		}
		

		public Queue this[int index]
		{
			get { return m_list[index] as Queue; }
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public Queue this[string id]
		{
			get
			{
				// Linear search by ID that gives null when no queue matches.
				foreach (Queue obj in m_list )
				{
					if (obj.ID == id)
						return obj;
				}
				return null;
			}
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public Queue Add()
		{
			// The queue is attached as soon as it is created.
			Queue result = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Queue)) as Queue;								
			base.AddObject(result);
			return result;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public Queue InsertAt(int index)
		{
			Queue result = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(Queue)) as Queue;														
			base.InsertObject(index, result);
			return result;
		}

		/// <summary>
		/// Returns false if obj is absent or index exceeds the last position. With 2 queues only 0
		/// and 1 are accepted. The item is removed and then inserted, so index is its final
		/// position.
		/// </summary>
		public bool Move(int index, Queue obj)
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

		public Queue[] ToArray()
		{
			return base.ToArray<Queue>();
		}


		[System.Runtime.InteropServices.ComVisible(false)]
		public Queue RenderXferString( string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(Queue)) as Queue;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(Queue root, RenderType type)
		{
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}

		public Queue AddFromXmlTemplate( string data )
		{
			return StreamableObject.CreateFromXmlTemplate<Queue>(data, this, -1, false);
		}
		/// <summary>
		/// keepIds is forwarded unchanged; the one-argument overload passes false.
		/// </summary>
		public Queue AddFromXmlTemplate( string data, bool keepIds )
		{
			return StreamableObject.CreateFromXmlTemplate<Queue>(data, this, -1, keepIds);
		}

	}
}
