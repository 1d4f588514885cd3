/*
 * Folder node for the cross-reference tree, built either from a folder ID alone or around a data
 * object. With a data object, Text and ID come from that object. Without one, they come from the
 * folder ID. Folders start expanded, open no editor and have no context menu.
 */
using System.Windows.Forms;
using ComCtrlsNet;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	public class XReferentTreeFolder : XReferentBase
	{
		public XReferentTreeFolder() : this("")
		{
		}

        private string m_folderID = "undefined_ID";

        public XReferentTreeFolder(string folderID)
            : base(null)
		{
			// A null or empty ID, which the parameterless constructor passes, falls back to the
			// class name, so the folder ID is never empty.
			if (folderID == null || folderID == "") 
				m_folderID = this.GetType().Name;
			else
				m_folderID = folderID;
		}

        public XReferentTreeFolder(ADK.UI.BusinessClasses.BCObjectBase scDataObject)
            : base(scDataObject)
		{

		}
        
        public XReferentTreeFolder(ADK.UI.BusinessClasses.BCObjectBase scDataObject, XRefTargetBase xRefTarget)
            : base(scDataObject)
		{
			m_xRefTarget = xRefTarget;
		}

		public override string Text 
		{
			get
			{ 
				// Without a data object the text is built from the ID: a folder ID of "Bots" gives
				// "Folder_Bots".
				if (this.SCDataObject != null)
					return this.SCDataObject.Name;
				else
					return "Folder_" + this.ID;
			} 
		} 
		public override string ID 
		{
			get
			{ 
				if (this.SCDataObject != null)
					return this.SCDataObject.ID;
				else
                    return m_folderID;
			} 
		} 

		public override bool StartExpanded
		{
			get{return true;}
		}

		public override string IconKey 
		{
			get
			{
		        if (this.SCDataObject != null)
		        {
					if (m_xRefTarget != null)
						return m_xRefTarget.IconKey; 
					if (this.SCDataObject is ADK.UI.BusinessClasses.BCExplorerBase)
						return ((ADK.UI.BusinessClasses.BCExplorerBase)this.SCDataObject).IconKey;
		        }
				return "Folder";
			}
		}

		public override void OpenEditor() {}

		public override ContextMenuEx ContextMenu 
		{
			get{ return null;}
		}

		protected string m_text;
		protected XRefTargetBase m_xRefTarget;

    }
}
