/*
 * Typed collection of the Transporter objects in a scene. Add and InsertAt create a Transporter
 * through the base factory, then set its Name and its Template in that order. If either setter
 * throws, the object is disposed and the exception rethrown before it is added, so a half-built
 * Transporter never appears in the list. Lookups, Move, typed ToArray and XML or transfer-string
 * streaming work on the base m_list.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    /// <summary>
    /// .NET representation of the Arena 'Scene.Transporters' Collection.
    /// </summary>
    [ArrayItemType(typeof(Transporter))]	
    public class SceneTransporters : DataObjectCollection
    {
        #region Static Type Information and Accessors
        /// <summary>
        /// Static: one item-type array shared by all SceneTransporters instances.
        /// </summary>
        private static Type[] m_itemTypes;
				protected override Type[] ItemTypes
				{
				    get {return m_itemTypes;}
				    set {m_itemTypes = value;}							
        }
        #endregion
        

        public new Transporter this[int index]
        {
            get { return m_list[index] as Transporter; }
        }
        

        [ComVisible(false)]
        public Transporter this[string id]
        {
            get
            {
                // Returns the first Transporter with a matching ID, or null after scanning the
                // whole list.
                foreach (Transporter item in m_list)
                {
                    if (item.ID == id)
                        return item;
                }
                return null;
            }
        }


        #region Static and Non-Heirarchical Add Methods

        [ComVisible(false)]
        public Transporter Add(string _Name, SceneNodeTemplate _Template)
        {
            Transporter newFactoryObject = CreateNew(CreateOwnedObjectInitStructure(),(typeof(Transporter))) as Transporter;

            try
            {
                newFactoryObject.Name = _Name;
                // Runs only after Name was accepted; a rejected Template still disposes the object
                // even though Name was already set on it.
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
        public Transporter InsertAt(int index, string _Name, SceneNodeTemplate _Template)
        {
            // index is the list position for InsertObject and is unrelated to the Transporter's
            // own fields.
            Transporter newFactoryObject = CreateNew(CreateOwnedObjectInitStructure(),(typeof(Transporter))) as Transporter;

            try
            {
                newFactoryObject.Name = _Name;
                newFactoryObject.Template = _Template;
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
        public bool Move(int index, Transporter obj)
        {
            //index is based on the master index
            if (!m_list.Contains(obj)) return false;

            // Only index < Count before removal passes. Example: with [T1,T2,T3], Move(1, T3)
            // removes T3 to get [T1,T2], then inserts at 1 for [T1,T3,T2]. Move(3, T3) returns
            // false and nothing moves.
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
				public new Transporter[] ToArray()
        {
            return ToArray<Transporter>();
        }
				#endregion

        #region Streaming Support Methods

				[ComVisible(false)]
				public Transporter RenderXferString(string data, RenderType type)
				{
					return StreamableObject.RenderXferString(data, type, this, typeof(Transporter)) as Transporter;
				}
			
				[ComVisible(false)]
				public void Paste(Transporter root, RenderType type)
				{
					StreamableObject.PasteRenderedObject(this, -1, root, -1, type);
				}

				public Transporter AddFromXmlTemplate(string data)
				{
					// Uses keepIds false; the two-argument overload below lets the caller choose.
					return StreamableObject.CreateFromXmlTemplate<Transporter>(data, this, -1, false);
				}

				public Transporter AddFromXmlTemplate(string data, bool keepIds)
				{
					return StreamableObject.CreateFromXmlTemplate<Transporter>(data, this, -1, keepIds);
			}

				#endregion
    }
}
