/*
 * Typed collection holding the Point objects of a connector's path. A new point is built through
 * the base factory, given its Index, and then appended or inserted. If assigning the Index throws,
 * the unfinished point is disposed and the error passes on, so it never enters the list. Lookups,
 * reordering and XML or transfer-string streaming all work on the base m_list.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    /// <summary>
    /// .NET representation of the Arena 'Connector.Points' Collection.
    /// </summary>
    [ArrayItemType(typeof(Point))]	
    public class ConnectorPoints : DataObjectCollection
    {
        #region Static Type Information and Accessors
        /// <summary>
        /// Static, so every ConnectorPoints instance reads and writes this same array through
        /// ItemTypes.
        /// </summary>
        private static Type[] m_itemTypes;
				protected override Type[] ItemTypes
				{
				    get {return m_itemTypes;}
				    set {m_itemTypes = value;}							
        }
        #endregion
        

        public new Point this[int index]
        {
            get { return m_list[index] as Point; }
        }
        

        [ComVisible(false)]
        public Point this[string id]
        {
            get
            {
                // Linear scan: the first Point whose ID equals id wins, and null comes back when
                // none matches.
                foreach (Point item in m_list)
                {
                    if (item.ID == id)
                        return item;
                }
                return null;
            }
        }


        #region Static and Non-Heirarchical Add Methods

        [ComVisible(false)]
        public Point Add(int _Index)
        {
            Point newFactoryObject = CreateNew(CreateOwnedObjectInitStructure(),(typeof(Point))) as Point;

            try
            {
                newFactoryObject.Index = _Index;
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
        public Point InsertAt(int index, int _Index)
        {
            // Here index is the position in the list, while _Index goes into the new Point's Index
            // property; the two are independent.
            Point newFactoryObject = CreateNew(CreateOwnedObjectInitStructure(),(typeof(Point))) as Point;

            try
            {
                newFactoryObject.Index = _Index;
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
        public bool Move(int index, Point obj)
        {
            //index is based on the master index
            if (!m_list.Contains(obj)) return false;

            // Same as index < Count, checked before removal, so after Remove the Insert position
            // is at most the new Count. Example: with [A,B,C], Move(2, A) removes A to give [B,C],
            // then inserts at 2 for [B,C,A]. Move(3, A) returns false and leaves the list alone.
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
				public new Point[] ToArray()
        {
            return ToArray<Point>();
        }
				#endregion

        #region Streaming Support Methods

				[ComVisible(false)]
				public Point RenderXferString(string data, RenderType type)
				{
					return StreamableObject.RenderXferString(data, type, this, typeof(Point)) as Point;
				}
			
				[ComVisible(false)]
				public void Paste(Point root, RenderType type)
				{
					StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
				}

				public Point AddFromXmlTemplate(string data)
				{
					return StreamableObject.CreateFromXmlTemplate<Point>(data, this, -1, false);
				}

				public Point AddFromXmlTemplate(string data, bool keepIds)
				{
					return StreamableObject.CreateFromXmlTemplate<Point>(data, this, -1, keepIds);
			}

				#endregion
    }
}
