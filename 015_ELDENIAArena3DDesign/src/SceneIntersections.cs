using System;
using System.Collections.Generic;
using System.Xml.Schema;
using System.Xml.Serialization;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	[ArrayItemType(typeof(Intersection))]
	public class SceneIntersections : DataObjectCollection
	{
		private static System.Type[] m_itemTypes;
		
		override protected System.Type[] ItemTypes
		{
			get 
			{ 
				return m_itemTypes; 
			}
			set 
			{ 
				m_itemTypes = value; 
			}
		}
		
		/// <summary>
		/// The "as" cast yields null for an item that is not an Intersection. An index outside the
		/// range throws from the underlying list.
		/// </summary>
		public new Intersection this[int index]
		{
			get
			{
				return this.m_list[index] as Intersection;
			}
		}
		
	    [System.Runtime.InteropServices.ComVisible(false)]
		public new Intersection this[string id]
		{
			get
			{
				// Linear scan by ID. The first match wins, and an unknown ID returns null.
				foreach (Intersection obj in m_list)
				{
					if (obj.ID == id) { return obj; }
				}
				return null;
			}
		}		
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public Intersection Add()
		{
			// The item is created as owned by this collection before it is added.
			Intersection nuObj = Intersection.CreateNew(CreateOwnedObjectInitStructure(), typeof(Intersection)) as Intersection;
			AddObject(nuObj);
		    return nuObj;
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public Intersection InsertAt(int index)
		{
			Intersection nuObj = Intersection.CreateNew(CreateOwnedObjectInitStructure(), typeof(Intersection)) as Intersection;
			InsertObject(index, nuObj);
		    return nuObj;
		}

		/// <summary>
		/// Returns false when obj is not in the list. Otherwise it only moves when index &lt;
		/// Count: with 3 items, Move(2, x) places x last, and Move(3, x) returns false and leaves
		/// the list unchanged.
		/// </summary>
		public bool Move( int index, Intersection obj )
		{
			if( this.m_list.Contains(obj) == false )
			{
				return( false );
			}

			if( this.m_list.Count >= (index+1) )
			{
				// The item is removed before it is reinserted, so the index refers to its position
				// in the final list.
				this.m_list.Remove(obj);
				this.m_list.Insert(index, obj);
				return( true );
			}

			return( false );
		}
		
		public Intersection[] ToArray()
		{
			return ToArray<Intersection>();
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public Intersection RenderXferString(string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(Intersection)) as Intersection;
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(Intersection root, RenderType type)
		{
			// -1 marks the collection itself, not a property slot, as the paste target.
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}
		
		/// <summary>
		/// Creates a new instance of the collection's container property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
		/// </summary>
		/// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
		public Intersection AddFromXmlTemplate(string data)
		{
			// -1 means the new item goes into this collection rather than into an indexed
			// property.
			return StreamableObject.CreateFromXmlTemplate<Intersection>(data, this, -1, false);
		}

        /// <summary>
        /// Creates a new instance of the collection's container property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
        /// </summary>
        /// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
        /// <param name="keepIds"> If keepIds is false then new Unique IDs will be assigned to the newly instantiated objects, otherwise the IDs specified in the template will be used </param>
		public Intersection AddFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Intersection>(data, this, -1, keepIds);
		}
	}
}
