/*
 * Typed collection of the Network objects in a scene. Add and InsertAt build a Network through the
 * base factory and name it before it joins the list. If the setter rejects the name, the new
 * object is disposed and the exception rethrown, so it is never listed. Lookup by ID, reordering,
 * typed ToArray and XML or transfer-string streaming operate on the base m_list.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    /// <summary>
    /// .NET representation of the Arena 'Scene.Networks' Collection.
    /// </summary>
    [ArrayItemType(typeof(Network))]	
    public class SceneNetworks : DataObjectCollection
    {
        #region Static Type Information and Accessors
        /// <summary>
        /// Static: all SceneNetworks instances share this array, so a set through any one of them
        /// changes ItemTypes for all.
        /// </summary>
        private static Type[] m_itemTypes;
				protected override Type[] ItemTypes
				{
				    get {return m_itemTypes;}
				    set {m_itemTypes = value;}							
        }
        #endregion
        

        public new Network this[int index]
        {
            get { return m_list[index] as Network; }
        }
        

        [ComVisible(false)]
        public Network this[string id]
        {
            get
            {
                // Linear scan returning the first Network with a matching ID, or null.
                foreach (Network item in m_list)
                {
                    if (item.ID == id)
                        return item;
                }
                return null;
            }
        }


        #region Static and Non-Heirarchical Add Methods

        [ComVisible(false)]
        public Network Add(string _Name)
        {
            Network newFactoryObject = CreateNew(CreateOwnedObjectInitStructure(),(typeof(Network))) as Network;

            try
            {
                // This runs before AddObject, so the name is set while the object has no place in
                // this collection yet.
                newFactoryObject.Name = _Name;
            }
            catch
            {
                newFactoryObject.Dispose();
                throw;
            }

            AddObject(newFactoryObject);
            return newFactoryObject;
        }


        #region NEW OVERLOADED Add Methods
        [ComVisible(false)]
        public Network InsertAt(int index, string _Name)
        {
            // index is the list position for InsertObject; _Name only names the new Network.
            Network newFactoryObject = CreateNew(CreateOwnedObjectInitStructure(),(typeof(Network))) as Network;

            try
            {
                newFactoryObject.Name = _Name;
            }
            catch
            {
                newFactoryObject.Dispose();
                throw;
            }

            InsertObject(index, newFactoryObject);
            return newFactoryObject;
        }
        #endregion
        #endregion

        #region Move Method
        public bool Move(int index, Network obj)
        {
            //index is based on the master index
            if (!m_list.Contains(obj)) return false;

            // Equivalent to index < Count before removal. Example: with [N1,N2,N3], Move(0, N3)
            // gives [N3,N1,N2], while Move(5, N3) returns false with no change. Reordering uses
            // m_list directly rather than AddObject or InsertObject.
            if (m_list.Count >= index + 1)
            {
                m_list.Remove(obj);
                m_list.Insert(index, obj);
                return true;
            }
            return false;
        }
        #endregion


        #region Type Safe ToArray Method
				public new Network[] ToArray()
        {
            return ToArray<Network>();
        }
				#endregion

        #region Streaming Support Methods

				[ComVisible(false)]
				public Network RenderXferString(string data, RenderType type)
				{
					return StreamableObject.RenderXferString(data, type, this, typeof(Network)) as Network;
				}
			
				[ComVisible(false)]
				public void Paste(Network root, RenderType type)
				{
					StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
				}

				public Network AddFromXmlTemplate(string data)
				{
					// The one-argument overload passes keepIds as false.
					return StreamableObject.CreateFromXmlTemplate<Network>(data, this, -1, false);
				}

				public Network AddFromXmlTemplate(string data, bool keepIds)
				{
					return StreamableObject.CreateFromXmlTemplate<Network>(data, this, -1, keepIds);
			}

				#endregion
    }
}
