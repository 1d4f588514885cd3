using System;
using System.Collections;
using System.Drawing;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The chart's list of SeriesDrawing objects, in the order they were added.
	/// </summary>
	[CLSCompliant(true)]
	public class SeriesDrawingCollection : ArrayList
	{
		/// <summary>
		/// Gives the series the next default colour (by its position in the list) for its fill,
		/// line and symbol, then adds it; returns its index.
		/// </summary>
		public int AddWithDefaultColor(SeriesDrawing seriesDrawing)
		{
			Color color = DefaultColors.GetNextColor(Count);
			seriesDrawing.MarkerFill.Color = color;
			seriesDrawing.MarkerLine.Color = color;
			seriesDrawing.Symbol.Color = color;
			return Add(seriesDrawing);
		}

		public SeriesDrawing GetSeriesDrawing(int index)
		{
			return (SeriesDrawing)this[index];
		}

		public int GetReconciledSeriesCount()
		{
			int count = 0;
			foreach (SeriesDrawing sd in this)
			{
				if (sd.IsReconciled)
					++count;
			}
			return count;
		}

		/// <summary>
		/// A new collection of the reconciled series, in list order.
		/// </summary>
		public SeriesDrawingCollection FetchAllReconciledSeriesDrawingObjects()
		{
			SeriesDrawingCollection reconciled = new SeriesDrawingCollection();
			foreach (SeriesDrawing sd in this)
			{
				if (sd.IsReconciled)
					reconciled.Add(sd);
			}
			return reconciled;
		}

		/// <summary>
		/// Writes the count, then each series drawing's settings.
		/// </summary>
		public void SerializeToTemplate(XmlTextWriter writer, TemplateFlags flags, string elementName)
		{
			writer.WriteStartElement(elementName);
			writer.WriteElementString("count", Count.ToString());
			foreach (SeriesDrawing sd in this)
			{
				sd.SerializeToTemplate(writer, flags, "seriesDrawing");
			}
			writer.WriteEndElement();
		}

		/// <summary>
		/// Applies the stored settings to the series drawings in order; settings stored for more
		/// series than the chart has are read and dropped, since a template carries no data.
		/// </summary>
		public void SerializeFromTemplate(XmlTextReader reader, TemplateFlags flags, string elementName)
		{
			reader.ReadStartElement(elementName);
			int count = Convert.ToInt32(reader.ReadElementString("count"));
			for (int i = 0; i < count; i++)
			{
				SeriesDrawing sd = (i < Count) ? GetSeriesDrawing(i) : new SeriesDrawing();
				sd.SerializeFromTemplate(reader, flags, "seriesDrawing");
			}
			reader.ReadEndElement();
		}
	}
}
