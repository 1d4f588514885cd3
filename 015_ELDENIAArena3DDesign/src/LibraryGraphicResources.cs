using System;
using System.Collections.Generic;
using System.Xml.Schema;
using System.Xml.Serialization;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    /// <summary>
    /// Implements strongly typed bucket container for resource file objects.
    /// </summary>
    /// <remarks>
    /// This container can also store items of:
    /// <para><see cref="ResourceFile"/></para>
    /// </remarks>
    [ArrayItemType(typeof(ResourceFile))]
    public class LibraryGraphicResources : DataObjectCollection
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
        /// Yields null if the stored item is not a ResourceFile.
        /// </summary>
        public new ResourceFile this[int index]
        {
            get
            {
                return this.m_list[index] as ResourceFile;
            }
        }
        
        [System.Runtime.InteropServices.ComVisible(false)]
        public new ResourceFile this[string id]
        {
            get
            {
                // Matches IDs exactly. The first hit is returned, and null is returned when
                // nothing matches.
                foreach (ResourceFile obj in m_list)
                {
                    if (obj.ID == id) { return obj; }
                }
                return null;
            }
        }       

        /// <summary>
        /// Names are compared with the data store's default comparer, not with ==, so the result
        /// follows that comparer's rules. The first match wins, and null is returned if none match.
        /// </summary>
        public ResourceFile GetByName(string Name)
        {
            System.Collections.IComparer comparer = ELDENIA.DataStore.Engine.Comparer.DefaultComparer;
            foreach (ResourceFile obj in m_list)
            {
                if (comparer.Compare(obj.Name, Name) == 0)
                {
                    return obj;
                }
            }
            return null;
        }

        [System.Runtime.InteropServices.ComVisible(false)]
        public ResourceFile Add(string _Name, ResourceType _Type )
        {
            // The new file is owned by this collection's structure but is not yet in the list.
            ResourceFile nuObj = ResourceFile.CreateNew(CreateOwnedObjectInitStructure(), typeof(ResourceFile)) as ResourceFile;
            // Name and Type are set before the object is added. If a setter throws, for example on
            // a rejected name, the object is disposed and the exception rethrown, so no
            // half-initialised item ever reaches the list.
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
            // The object is added only once both properties have been accepted.
            AddObject(nuObj);
            return nuObj;
        }

        [System.Runtime.InteropServices.ComVisible(false)]
        public ResourceFile InsertAt(int index, string _Name, ResourceType _Type )
        {
            // The same set-then-insert order as Add. The index is only checked by InsertObject,
            // after Name and Type have already been applied.
            ResourceFile nuObj = ResourceFile.CreateNew(CreateOwnedObjectInitStructure(), typeof(ResourceFile)) as ResourceFile;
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
        /// Returns false when obj is absent, or when index &gt;= Count. For example, with 4 items
        /// the valid targets are 0 to 3.
        /// </summary>
        public bool Move( int index, ResourceFile obj )
        {
            if( this.m_list.Contains(obj) == false )
            {
                return( false );
            }

            if( this.m_list.Count >= (index+1) )
            {
                // The item is removed first, so after the move the index counts the list without
                // it.
                this.m_list.Remove(obj);
                this.m_list.Insert(index, obj);
                return( true );
            }

            return( false );
        }
        
        public ResourceFile[] ToArray()
        {
            return ToArray<ResourceFile>();
        }
        
        [System.Runtime.InteropServices.ComVisible(false)]
        public ResourceFile RenderXferString(string data, RenderType type)
        {
            return StreamableObject.RenderXferString(data, type, this, typeof(ResourceFile)) as ResourceFile;
        }
        
        [System.Runtime.InteropServices.ComVisible(false)]
        public void Paste(ResourceFile root, RenderType type)
        {
            // -1 marks the collection as the paste target.
            StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
        }
        
        /// <summary>
        /// Creates a new instance of the collection's container property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
        /// </summary>
        /// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
        public ResourceFile AddFromXmlTemplate(string data)
        {
            // Without keepIds, new unique IDs are assigned to the instantiated objects.
            return StreamableObject.CreateFromXmlTemplate<ResourceFile>(data, this, -1, false);
        }

        /// <summary>
        /// Creates a new instance of the collection's container property from the given string of uuencoded XML, disposing the root of the current owned object graph before the paste.
        /// </summary>
        /// <param name="data">The data stream (uuencoded XML) that defines the object this method is to deserialize.</param>
        /// <param name="keepIds"> If keepIds is false then new Unique IDs will be assigned to the newly instantiated objects, otherwise the IDs specified in the template will be used </param>
        public ResourceFile AddFromXmlTemplate(string data, bool keepIds)
        {
            return StreamableObject.CreateFromXmlTemplate<ResourceFile>(data, this, -1, keepIds);
        }
    }
}
