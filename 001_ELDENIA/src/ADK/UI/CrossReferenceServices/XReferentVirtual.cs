/*
 * Abstract referent that mirrors another referent, the owner, which is assigned through
 * OwnerXReferentObject after construction. Text, ID, IconKey, tree parent, editor opening and
 * context menu are forwarded to the owner, with placeholder or null results while no owner is set.
 * The data object passed to the constructor is not used by these members.
 */
using System.Windows.Forms;
using ComCtrlsNet;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	/**
	 * @class XReferentVirtual
	 * @brief Assumes the owner's characteristics (mostly)
	 * @see XReferentBase
	 */
	public abstract class XReferentVirtual : XReferentBase
	{
		protected XReferentVirtual(ADK.UI.BusinessClasses.BCObjectBase scDataObject) : base(scDataObject)
		{
		}

		public override string Text
		{
			get
			{
				if (this.OwnerXReferentObject != null)
					return this.OwnerXReferentObject.Text;
				return "<<Undefined name>>";
			}
		} 

		public override string ID 
		{
			get
			{ 
				if (this.OwnerXReferentObject != null)
					return this.OwnerXReferentObject.ID;
				return "<<Undefined ID>>";
			}
		} 

		public override string IconKey 
		{
			get
			{
				if (this.OwnerXReferentObject != null)
					return this.OwnerXReferentObject.IconKey;
				return null;
			}
		}

		public override XReferentBase TreeParentXReferentObject
		{
			get
			{
				if (this.OwnerXReferentObject != null)
					return this.OwnerXReferentObject.TreeParentXReferentObject;
				return null;
			}
		}

		/// <summary>
		/// Set this before the node is displayed; until then the forwarded members return their
		/// fallbacks and OpenEditor does nothing.
		/// </summary>
		public virtual XReferentBase OwnerXReferentObject
		{
			get{ return _ownerXReferentObject;}
			set{_ownerXReferentObject = value;}
		}

		public override void OpenEditor()
		{
			if(this.OwnerXReferentObject != null)
			{	
				this.OwnerXReferentObject.OpenEditor();
			}
		}

		public override ContextMenuEx ContextMenu
		{
			get
			{
				if (this.OwnerXReferentObject != null)
					return this.OwnerXReferentObject.ContextMenu;
				return null;
			}
		}
		#region members
		private XReferentBase _ownerXReferentObject;
		#endregion
	}
}
