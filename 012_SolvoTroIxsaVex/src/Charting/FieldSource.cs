/*
 * Holds a database connection given at construction and a series drawing collection that starts
 * null and is attached later through the internal setter. The attached type converter turns any
 * conversion to string into a fixed prompt, so the object's contents are never shown as text.
 */
using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	[TypeConverter(typeof(FieldSourceTypeConverter))]
	public class FieldSource
	{
		private SeriesDrawingCollection propSeriesDrawingList = null;
		public SeriesDrawingCollection SeriesDrawingList
		{
			get{return propSeriesDrawingList;}
			set{propSeriesDrawingList = value;}
		}

		private OleDBConnect propOleDBConnect = null;
		public OleDBConnect OleDBConnect
		{
			get{return propOleDBConnect;}
			set{propOleDBConnect = value;}
		}		

		public FieldSource(OleDBConnect db)
		{
			propOleDBConnect = db;
		}

		internal void SetSeriesDrawingList(SeriesDrawingCollection swl)
		{
			this.SeriesDrawingList = swl;
		}
	}

	public class FieldSourceTypeConverter : TypeConverter 
	{
		/// <summary>
		/// Only conversion to string is overridden; every other destination type goes to the base
		/// converter unchanged.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext pContext , System.Globalization.CultureInfo pCulture , object pValue , Type pDestinationType) 
		{
			if (pDestinationType == typeof(System.String)) 
				return "Click here to edit";
      
			else return base.ConvertTo(pContext, pCulture, pValue, pDestinationType);
		}
	}
}
