/*
 * Typed collection of the Resource objects in a scene, each created around a SceneNodeTemplate.
 * Add and InsertAt build the Resource through the base factory and assign its Template before
 * listing it. If that assignment throws, the new object is disposed and the exception rethrown, so
 * the collection is unchanged. Lookup by ID, Move, typed ToArray and the streaming helpers all
 * read or change the base m_list.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    /// <summary>
    /// .NET representation of the Arena 'Scene.Resources' Collection.
    /// </summary>
    [ArrayItemType(typeof(Resource))]	
    public class SceneResources : DataObjectCollection
    {
        #region Static Type Information and Accessors
        /// <summary>
        /// Static field, so the item types are one array shared by every SceneResources instance.
        /// </summary>
        private static Type[] m_itemTypes;
				protected override Type[] ItemTypes
				{
				    get {return m_itemTypes;}
				    set {m_itemTypes = value;}							
        }
        #endregion
        

        public new Resource this[int index]
        {
            get { return m_list[index] as Resource; }
        }
        

        [ComVisible(false)]
        public Resource this[string id]
        {
            get
            {
                // Linear search that returns the first Resource whose ID equals id, or null if
                // none does.
                foreach (Resource item in m_list)
                {
                    if (item.ID == id)
                        return item;
                }
                return null;
            }
        }


        #region Static and Non-Heirarchical Add Methods

        [ComVisible(false)]
        public Resource Add(SceneNodeTemplate _Template)
        {
            Resource newFactoryObject = CreateNew(CreateOwnedObjectInitStructure(),(typeof(Resource))) as Resource;

            try
            {
                // The template is set while the Resource is still outside the list, so a failure
                // here leaves no entry to remove.
                newFactoryObject.Template = _Template;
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
        public Resource InsertAt(int index, SceneNodeTemplate _Template)
        {
            Resource newFactoryObject = CreateNew(CreateOwnedObjectInitStructure(),(typeof(Resource))) as Resource;

            try
            {
                newFactoryObject.Template = _Template;
            }
            catch
            {
                newFactoryObject.Dispose();
                throw;
            }

            // index places the Resource in the list; it is not stored on the object.
            InsertObject(index, newFactoryObject);
            return newFactoryObject;
        }
        #endregion
        #endregion

        #region Move Method
        public bool Move(int index, Resource obj)
        {
            //index is based on the master index
            if (!m_list.Contains(obj)) return false;

            // Accepts only index < Count, measured before removal. Example: with [R1,R2], Move(1,
            // R1) removes R1 to get [R2] and inserts at 1, giving [R2,R1]; Move(2, R1) returns
            // false.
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
				public new Resource[] ToArray()
        {
            return ToArray<Resource>();
        }
				#endregion

        #region Streaming Support Methods

				[ComVisible(false)]
				public Resource RenderXferString(string data, RenderType type)
				{
					return StreamableObject.RenderXferString(data, type, this, typeof(Resource)) as Resource;
				}
			
				[ComVisible(false)]
				public void Paste(Resource root, RenderType type)
				{
					// Both positions are passed as -1 to PasteRenderedObject.
					StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
				}

				public Resource AddFromXmlTemplate(string data)
				{
					return StreamableObject.CreateFromXmlTemplate<Resource>(data, this, -1, false);
				}

				public Resource AddFromXmlTemplate(string data, bool keepIds)
				{
					return StreamableObject.CreateFromXmlTemplate<Resource>(data, this, -1, keepIds);
			}

				#endregion
    }
}
