using System;
using System.ComponentModel;
using System.Xml;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Utility
{
	/// <summary>
	/// A date and a time of day edited apart (a date axis' user minimum and maximum); a Date of 0
	/// ticks means unset.
	/// </summary>
	[CLSCompliant(true), TypeConverter(typeof(ExpandableObjectConverter))]
	public class DateTimeExt : PropertyObject
	{
		internal DateTime propDate = new DateTime(0);
		internal TimeSpan propTime = TimeSpan.Zero;

		/// <summary>
		/// The day; only its date part is kept.
		/// </summary>
		public DateTime Date
		{
			get{return propDate;}
			set{propDate = (value.Ticks == 0) ? value : value.Date; FireRecalcLayoutEvent();}
		}

		/// <summary>
		/// The time of day.
		/// </summary>
		public TimeSpan Time
		{
			get{return propTime;}
			set{propTime = value; FireRecalcLayoutEvent();}
		}

		public override string ToString()
		{
			return (propDate.Ticks == 0) ? "(none)" : propDate.Add(propTime).ToString();
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				writer.WriteElementString("date", propDate.Ticks.ToString());
				writer.WriteElementString("time", propTime.Ticks.ToString());
			}
			catch(Exception){}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				Date = new DateTime(Convert.ToInt64(reader.ReadElementString("date")));
				Time = new TimeSpan(Convert.ToInt64(reader.ReadElementString("time")));
			}
			catch(Exception){}
		}
	}
}
