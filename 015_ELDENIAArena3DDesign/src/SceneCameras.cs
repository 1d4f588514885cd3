using System;
using System.Collections.Generic;
using System.Xml.Schema;
using System.Xml.Serialization;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Implements strongly typed bucket container for camera objects.
	/// </summary>
	/// <remarks>
	/// This container can also store items of:
	/// <para><see cref="Camera"/></para>
	/// </remarks>
	[ArrayItemType(typeof(Camera))]
	public class SceneCameras : DataObjectCollection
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
		
		public new Camera this[int index]
		{
			get
			{
				return this.m_list[index] as Camera;
			}
		}
		
	    [System.Runtime.InteropServices.ComVisible(false)]
		public new Camera this[string id]
		{
			get
			{
				foreach (Camera obj in m_list)
				{
					if (obj.ID == id) { return obj; }
				}
				return null;
			}
		}		
		
	    [System.Runtime.InteropServices.ComVisible(false)]
		public Camera Add(string _Name, CameraType _Type )
		{
			// The camera is created as owned before its name and type are checked.
			Camera nuObj = Camera.CreateNew(CreateOwnedObjectInitStructure(), typeof(Camera)) as Camera;
			// If either setter throws, the unattached camera is disposed and the exception
			// rethrown, so a failed Add leaves the collection unchanged.
			try
			{
				nuObj.Name = _Name;
				nuObj.Type = _Type;
			}
			catch
			{
				nuObj.Dispose();
				throw;
			}
			AddObject(nuObj);
		    return nuObj;
		}

	    [System.Runtime.InteropServices.ComVisible(false)]
		public Camera InsertAt(int index, string _Name, CameraType _Type )
		{
			// The same set-then-insert order as Add. A bad index only fails after Name and Type
			// have been applied.
			Camera nuObj = Camera.CreateNew(CreateOwnedObjectInitStructure(), typeof(Camera)) as Camera;
			try
			{
				nuObj.Name = _Name;
				nuObj.Type = _Type;
			}
			catch
			{
				nuObj.Dispose();
				throw;
			}
			InsertObject(index, nuObj);
		    return nuObj;
		}

		/// <summary>
		/// Returns false when the camera is absent or index &gt;= Count. For example, with 2
		/// cameras only targets 0 and 1 move the camera.
		/// </summary>
		public bool Move( int index, Camera obj )
		{
			if( this.m_list.Contains(obj) == false )
			{
				return( false );
			}

			if( this.m_list.Count >= (index+1) )
			{
				this.m_list.Remove(obj);
				this.m_list.Insert(index, obj);
				return( true );
			}

			return( false );
		}
		
		public Camera[] ToArray()
		{
			return ToArray<Camera>();
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public Camera RenderXferString(string data, RenderType type)
		{
			return StreamableObject.RenderXferString(data, type, this, typeof(Camera)) as Camera;
		}
		
		[System.Runtime.InteropServices.ComVisible(false)]
		public void Paste(Camera root, RenderType type)
		{
			// -1 marks the collection itself as the paste target.
			StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
		}
		
		/// <summary>
		/// Creates a new instance of the collection's container property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
		/// </summary>
		/// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
		public Camera AddFromXmlTemplate(string data)
		{
			return StreamableObject.CreateFromXmlTemplate<Camera>(data, this, -1, false);
		}

        /// <summary>
        /// Creates a new instance of the collection's container property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
        /// </summary>
        /// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
        /// <param name="keepIds"> If keepIds is false then new Unique IDs will be assigned to the newly instantiated objects, otherwise the IDs specified in the template will be used </param>
		public Camera AddFromXmlTemplate(string data, bool keepIds)
		{
			return StreamableObject.CreateFromXmlTemplate<Camera>(data, this, -1, keepIds);
		}
	}
}
