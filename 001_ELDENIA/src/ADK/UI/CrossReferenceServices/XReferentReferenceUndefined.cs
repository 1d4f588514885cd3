/*
 * Placeholder referent shown when an object has no cross-reference information: it holds no data
 * object, so it answers with fixed text, null column headers, a single message row and no context
 * menu.
 */
using System.Windows.Forms;
using ComCtrlsNet;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	public class XReferentReferenceUndefined : XReferentBase
	{ 
		public XReferentReferenceUndefined() : base(null)
		{ 
		} 

		public override string DisplayName
		{
			get{return "";}
		}

		public override ColumnHeader[] GetColumnHeaders()
		{
			return null;
		}

		public override RowValues GetValues()
		{
			string[] val = {"No cross reference information available for this object."};
			return new RowValues(val);
		}

		public override string Text
		{
			get{return "Undefined";}
		} 
		
		public override ContextMenuEx ContextMenu
		{
			get{ return null;}
		}
	} 
}
