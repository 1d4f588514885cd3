/*
 * Referent shown when an object has no cross references. It gives the list two 100-pixel columns,
 * ID and Title, and one row of empty cells.
 */
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	public class XReferent_NoCrossReferences : XReferentBase
	{ 
		public XReferent_NoCrossReferences() : base(null)
		{ 
		} 

		protected XReferent_NoCrossReferences(ADK.UI.BusinessClasses.BCObjectBase dataObject) : base(dataObject)
		{ 
		} 

		public override string DisplayName
		{
			get{return "no Crossreferences";}
		}

		public override ColumnHeader[] GetColumnHeaders()
		{
			ColumnHeader header0 = new ColumnHeader();		
			header0.Text = "ID";
			header0.Width = 100;		
			ColumnHeader header1 = new ColumnHeader();		
			header1.Text = "Title";
			header1.Width = 100;	

			ColumnHeader[] columnHeaders = new ColumnHeader[2] {header0, header1 };
			return columnHeaders;
		}

		public override RowValues GetValues()
		{
			// The two empty strings give the row one cell for each column that GetColumnHeaders
			// returns.
			string[] val = {"",""};
			return new RowValues(val);
		}
	} 
}
