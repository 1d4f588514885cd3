using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.ADK.UI.VirtualDataClasses
{
    /// <summary>
    /// A data class that is not stored in the document: a tree folder, a link or a proxy built over
    /// a stored object (RelatedDataObject, which may be null). By default it takes the ID of that object.
    /// It is a document member to the business classes built over it: it belongs to the related object (a
    /// folder's node is under its object's node), its root is that of the related object, and it is never used by
    /// others nor removed.
    /// </summary>
    public abstract class VirtualDataClass : IMember, IDataDisposable
    {
        protected string m_ID;
        protected bool m_IsValid;
        protected string m_RelatedDataObjectID;
        protected object m_RelatedDataObject;

        protected VirtualDataClass(object relatedDataObject)
        {
            m_RelatedDataObject = relatedDataObject;
            InitVirtualDataClassID();
        }

        protected virtual void InitVirtualDataClassID()
        {
            IMember member = m_RelatedDataObject as IMember;
            if (member != null)
            {
                m_RelatedDataObjectID = member.ID;
                m_ID = member.ID;
            }
        }

        public string ID
        {
            get { return m_ID; }
        }

        public bool IsValid
        {
            get { return m_IsValid; }
        }

        public object RelatedDataObject
        {
            get { return m_RelatedDataObject; }
        }

        public string RelatedDataObjectID
        {
            get { return m_RelatedDataObjectID; }
        }

        public virtual string Name
        {
            get { return m_ID; }
            set { }
        }

        public object Owner
        {
            get { return m_RelatedDataObject as IMember; }
        }

        public object Root
        {
            get
            {
                IMember member = m_RelatedDataObject as IMember;
                return member != null ? member.Root : null;
            }
        }

        public bool IsDisposed
        {
            get { return false; }
        }

        public bool IsUsed
        {
            get { return false; }
        }

        public string[] IsUsedBy
        {
            get { return null; }
        }

        public void Remove()
        {
        }

        public override string ToString()
        {
            return Name;
        }
    }
}
