using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	#region SceneLights CLASS
	/// <summary>
	/// SceneLights object
	/// </summary>
	[ArrayItemType(typeof(Light))]
	public class SceneLights : DataObjectCollection
	{
		private static Type[] m_itemTypes;

		/// <summary>
		/// Gets array of types of classes that are
		/// allowed in a SceneLights object.
		/// </summary>
		protected override Type[] ItemTypes
		{
			get{return m_itemTypes;}
			set{m_itemTypes = value;}
		}

		/// <summary>
		/// Indexed property - returns item at index position
		/// </summary>
		public Light this[int index]
		{
			get
			{
				return m_list[index] as Light;
			}
		}

		/// <summary>
		/// Indexed property - returns item at given key
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public Light this[string id]
		{
			get
			{
				// A linear search by exact ID; null is returned when nothing matches.
				foreach(Light obj in m_list)
				{
					if (obj.ID == id)
						return obj;
				}
				return null;
			}
		}

		/// <summary>
		/// Add new Light
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public Light Add(string _Name)
		{
			
			Light obj = Serializable.CreateNew(
				CreateOwnedObjectInitStructure(),
				typeof(Light)) as Light;
			// If setting the name throws, the light is disposed and not added, so the collection
			// is unchanged.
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
		/// Add new Light
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public Light InsertAt(int index, string _Name)
		{
			
			Light obj = Serializable.CreateNew(
				CreateOwnedObjectInitStructure(),
				typeof(Light)) as Light;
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
		public bool Move(int index, Light obj)
		{
			// If the object doesn't exist in the collection return false
			if(!m_list.Contains(obj))
			{
				return false;
			}
			// Make sure the desired index is not out of bounds
			if(m_list.Count >= (index + 1))
			{
				// The insert index refers to the list after removal; with 2 lights, Move(1, first)
				// swaps them.
				m_list.Remove(obj);	
				m_list.Insert(index, obj);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Create a deep array copy of references to Light
		/// </summary>
		public new Light[] ToArray()
		{
			return base.ToArray<Light>();
		}

		/// <summary>
		/// Renders the string passed in to an Light.
		/// </summary>
		/// <param name="data">Data to render. Can be a file path, the actual data, a Uri, etc. (depending on the type).</param>
		/// <param name="type">The type of data.</param>
		[System.Runtime.InteropServices.ComVisible(false)]
		public Light RenderXferString(
			string data,
			RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(Light)) as Light;
		}

		/// <summary>
		/// Associates this Light with a rendered Light.
		/// </summary>
		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(
			Light root,
			RenderType type)
		{
			// -1 means the target is the collection, not a numbered property.
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}

		/// <summary>
		/// Adds an Light from an xml template.
		/// </summary>
		/// <param name="data">Rendered data that is also an xml template.</param>
		/// <returns>The added Light.</returns>
		public Light AddFromXmlTemplate(
			string data)
		{
			return StreamableObject.CreateFromXmlTemplate<Light>(
				data,
				this,
				-1,
				false);
		}

		/// <summary>
		/// Adds an Light from an xml template.
		/// </summary>
		/// <param name="data">Rendered data that is also an xml template.</param>
		/// <param name="keepIds">True to keep the ReferenceIds of inner objects.</param>
		/// <returns>The added Light.</returns>
		public Light AddFromXmlTemplate(
			string data,
			bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Light>(
				data,
				this,
				-1,
				keepIds);
		}
	}
	#endregion
}
