/*
 * Fallback referent for a data object that has no more specific referent; it reports that no
 * referent information exists.
 */
using System.Windows.Forms;
using ComCtrlsNet;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	/**
	 * @class XReferentUndefined
	 * @brief aka 'unknown' referent
	 * @see XReferentBase
	 */
	public class XReferentUndefined : XReferentBase
	{ 
		public XReferentUndefined(ADK.UI.BusinessClasses.BCObjectBase scObject) : base(scObject)
		{ 
		} 

		public override string DisplayName
		{
			get{return "Undefined referent";}
		}

		public override ColumnHeader[] GetColumnHeaders()
		{
			return null;
		}

		public override RowValues GetValues()
		{
			string[] val = {"No referent information available for this object."};
			return new RowValues(val);
		}

		public override string Text
		{
			get{
				// With a data object, the text names the object's runtime type and ID. Without
				// one, it shows only the ID, which is then "<<Unknown ID>>".
				if (this.SCDataObject != null)
					return "No referent information for object type '" + this.SCDataObject.GetType().Name + "', ID: '" + this.ID + "'";
				return this.ID;}
		} 

		public override string ID
		{
			get
			{
				// Overriding ID keeps a missing data object from reaching the base getter, which
				// throws.
				if (this.SCDataObject != null)
					return this.SCDataObject.ID;
				return "<<Unknown ID>>";
			}
		}
		
		public override ContextMenuEx ContextMenu
		{
			get{ return null;}
		}
	} 
}
