using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

using ELDENIA.ADK;
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Serializable so the item can cross process boundaries in drag and drop, where InstanceID
	/// identifies the originating process.
	/// </summary>
	[Serializable]
	public class DataItem
	{
		#region Instance Data Members

		private string m_PackageID;
		private string m_DocumentPath;
		private string m_DataID;
		private object m_Data;
		private string m_InstanceID;
		private DataItemType m_DataType;
		/// <summary>
		/// Defaults to all three effects; only derived classes can narrow it, since the setter is
		/// protected.
		/// </summary>
		private DragDropEffects    m_RequestedOperation = DragDropEffects.Copy | DragDropEffects.Move | DragDropEffects.Link;
        private string m_ClassName;
        private SortedList m_Tags;
        private DragDropEffects m_SourceEffects;

		#endregion

		#region Instance constructors

		/// <summary>
		/// Summary description for CDataItem class.
		/// </summary>
		public DataItem(  string packageID, 
											string documentPath,
											object data,  
											DataItemType dataType, 
											string dataID,
                                            string fullClassName,
                                            System.Windows.Forms.DragDropEffects sourceEffects)
		{
			m_PackageID = packageID;
			m_DocumentPath = documentPath;
			m_DataID = dataID;
			m_Data = data;
			m_DataType = dataType;
            m_ClassName = fullClassName;
            m_SourceEffects = sourceEffects;
            // Tags start as null rather than empty, so readers must check before use.
            m_Tags = null;
			
			// Instance IDs are generated based on process ID
			m_InstanceID = System.Diagnostics.Process.GetCurrentProcess().Id.ToString();
		}
		/// <summary>
		/// Takes an explicit instance ID, for rebuilding an item that came from another process.
		/// </summary>
		public DataItem( 
											string instanceID,
											string packageID, 
											string documentPath,
											object data,  
											DataItemType dataType, 
											string dataID,
                                            string fullClassName,
                                            System.Windows.Forms.DragDropEffects sourceEffects)
		{
			m_InstanceID = instanceID;
			m_PackageID = packageID;
			m_DocumentPath = documentPath;
			m_DataID = dataID;
			m_Data = data;
			m_DataType = dataType;
            m_ClassName = fullClassName;
            m_SourceEffects = sourceEffects;
    	    m_Tags = null;
        }
        #endregion

		#region Instance Properties

		/// <summary>
		/// PackageID indicates the package name the data item came from
		/// </summary>
		public string PackageID 
		{
			get { return m_PackageID;}
			set { m_PackageID = value; }
		}

		/// <summary>
		/// DataID is the ID of the data item itself (for example, template ID, job ID)
		/// </summary>
		public string DataID 
		{
			get { return m_DataID;}
			set { m_DataID = value; }
		}
		/// <summary>
		/// DataPath is the physical path of the original data item that came from a page
		/// </summary>
		public string DocumentPath 
		{
			get { return m_DocumentPath;}
			set { m_DocumentPath = value; }
		}

		/// <summary>
		/// Data property is the data item itself
		/// </summary>
		public object Data
		{
			get { return m_Data;}
			set { m_Data = value; }
		}

		public DataItemType DataType
		{
			get { return m_DataType; }
			set { m_DataType = value; }
		}

		public string FullClassName
		{
			get { return m_ClassName; }
			set { m_ClassName = value; }
		}

        public DragDropEffects SourceEffects
        {
            get { return m_SourceEffects; }
            set { m_SourceEffects = value; }
        }

        public DragDropEffects RequestedOperation
        {
            get { return m_RequestedOperation; }
            protected set { m_RequestedOperation = value; }
        }

        public SortedList Tags
        {
            get { return m_Tags; }
            set { m_Tags = value; }
        }

        public string InstanceID
        {
			get { return m_InstanceID; }
			set { m_InstanceID = value; }
        }
		#endregion


	}
}
