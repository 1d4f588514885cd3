/*
 * Draws error bars around a plotted point along one axis and holds the settings that size them.
 * Paint picks the primary or prime axis from the series drawing's mapping flag. It then dispatches
 * on ErrorBarType to a Paint method that turns an error amount in data units into a pixel length.
 * PaintErrorBars draws the plus and minus stems and their cross bars with the Line settings.
 * User-defined amounts come from two per-point tables filled through the Set and Get methods, and
 * all settings go to and from XML elements in one fixed order.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Xml;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Web.UI;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting

{
	/// <summary>
	/// Designates an error bar object
	/// </summary>
	[TypeConverter(typeof(ErrorBarConverter))]
	[Browsable(true), Description("Expand to see Error Barproperties")]
	public class ErrorBar : PropertyObject
	{
		/// <summary>
		/// The two axes Paint chooses between; the chosen one converts error amounts to pixels and
		/// decides whether bars run horizontally or vertically.
		/// </summary>
		internal Axis2DLinear axis;
		internal Axis2DLinear axisPrime;


		[
		NotifyParentPropertyAttribute(true),
		Description("Determines the type of error bars to display."),
		DefaultValue(ErrorBarType.Off)
		]
		public ErrorBarType ErrorBarType
		{
			get 
			{
				return propErrorBarType;
			}
			set 
			{
				// A type change asks for a layout recalculation, while the other setters only
				// raise a change notification.
				propErrorBarType = value;
				FireRecalcLayoutEvent();
			}
		}

		[
		NotifyParentPropertyAttribute(true),
		Browsable(true),
		Description("Expand to see Line object properties that control the painting of the error bars."),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		ReadOnly(true)
		]
		public Line LineProperties
		{
			get
			{
				// The Line instance is created with the object and never replaced, so the property
				// is read-only and the line's settings are edited in place.
				return propLineProperties;
			}
		}

		/// <summary>
		/// Half-length in pixels of each cross bar: PaintErrorBars extends it both ways from the
		/// stem end, so 5 gives a 10-pixel cap.
		/// </summary>
		[
		Description("Determines the width of the error bar cross bar."),
		DefaultValue(5)
		]
		public int CrossBarWidth
		{
			get 
			{
				return propCrossBarWidth;
			}
			set 
			{
				propCrossBarWidth = value;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// Error amount in data units, used for both directions; PaintFixed converts it to pixels.
		/// </summary>
		[
		NotifyParentPropertyAttribute(true),
		Description("Contains fixed error value for fixed value error bars."),
		DefaultValue(0.0)
		]
		public double FixedValue
		{
			get
			{
				return propFixedValue;
			}
			set 
			{
				propFixedValue = value;
				FireChangedEvent();
			}
		}


		[
		NotifyParentPropertyAttribute(true),
		Description("Set to true to display error bars in the positive direction."),
		DefaultValue(true)
		]
		public bool DisplayPlusBar
		{
			get
			{
				return propDisplayPlusBar;
			}
			set
			{
				propDisplayPlusBar = value;
				FireChangedEvent();
			}
		}


		[
		NotifyParentPropertyAttribute(true),
		Description("Set to true to display error bars in the negative direction."),
		DefaultValue(true)
		]
		public bool DisplayMinusBar
		{
			get
			{
				return propDisplayMinusBar;
			}
			set
			{
				propDisplayMinusBar = value;
				FireChangedEvent();
			}
		}


		/// <summary>
		/// Percentage of the point's own series value; for example 5 means 5% of that value.
		/// </summary>
		[
		NotifyParentPropertyAttribute(true),
		Description("Contains percent error value for percent type error bars."),
		DefaultValue(0.0)
		]
		public double Percent
		{
			get
			{
				return propPercent;
			}
			set
			{
				propPercent = value;
				FireChangedEvent();
			}
		}


		/// <summary>
		/// Multiplier applied to the series drawing's standard deviation by PaintStandardDeviation.
		/// </summary>
		[
		Description("Contains number of standard deviations for standard deviation type error bars."),
		DefaultValue(1.0)
		]
		public double NumberOfStdDev
		{
			get
			{
				return propNumberOfStdDev;
			}
			set
			{
				propNumberOfStdDev = value;
				FireChangedEvent();
			}
		}



		/// <summary>
		/// Initial values match the DefaultValue attributes on the properties, which the designer
		/// and property grid compare against to decide whether a value has changed, so keep both in
		/// step.
		/// </summary>
		internal ErrorBarType	  propErrorBarType = ErrorBarType.Off;
		internal Line				  propLineProperties = new Line();
		internal int					  propCrossBarWidth = 5;
		internal double				  propFixedValue = 0;
		internal bool				  propDisplayPlusBar = true;
		internal bool				  propDisplayMinusBar = true;
		internal double				  propPercent = 0;
		internal double				  propNumberOfStdDev = 1;

		//minus and plus error data point map
		internal Hashtable		 minusErrorDataPointMap = new Hashtable();
		/// <summary>
		/// Keys are data point indexes as boxed ints and values are error amounts in data units as
		/// boxed doubles; a point missing from a table gets an error of 0.
		/// </summary>
		internal Hashtable		 plusErrorDataPointMap = new Hashtable();

		/// <summary>
		/// Leaves both axes null; Paint reads axis.AxisMode, so SetAxisData must supply the axes
		/// before painting.
		/// </summary>
		public ErrorBar()
		{
		}

		public ErrorBar(Axis2DLinear a, Axis2DLinear aPrime)
		{
			axis = a ;
			axisPrime = aPrime ;
			// Only this constructor forwards changes of the Line settings to this object's
			// listeners through PropertyChangedHandler.
			propLineProperties.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// Replaces the axes only; the Line event subscription is left as it is.
		/// </summary>
		internal void SetAxisData(Axis2DLinear a, Axis2DLinear aPrime)
		{
			axis = a ;
			axisPrime = aPrime ;
		}
		~ErrorBar()
		{
			propLineProperties.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		protected void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			// Passes the Line's event args on unchanged, so listeners see the line's own
			// invalidation details.
			FirePropertyChangedEvent(e);
		}

		///<summary>
		/// removes any userdefined error values
		///</summary>
		public void RemoveAllUserDefinedMinusErrors()
		{
			minusErrorDataPointMap.Clear();
		}

		///<summary>
		/// changes the minus error corresponding to the data point in the current series
		///</summary>
		public void SetDataPointMinusError(int dataPoint, double errorVal)
		{
			// Hashtable.Add throws on an existing key, so an old entry is removed first and the
			// net effect is an overwrite.
			if (minusErrorDataPointMap.Contains(dataPoint))
			{
				minusErrorDataPointMap.Remove(dataPoint);
			}
			minusErrorDataPointMap.Add(dataPoint, errorVal);
		}

		///<summary>
		/// retrieves a minus error value corresponding to the data point
		///</summary>
		public double GetDataPointMinusError(int dataPoint)
		{
			// A point with no entry reports 0, which draws a zero-length stem whose cross bar sits
			// on the point itself.
			double val = 0;
			if (minusErrorDataPointMap.Contains(dataPoint))
			{
				val = (double)minusErrorDataPointMap[dataPoint];
			}
			return val;
		}

		///<summary>
		/// removes all user set plus errors
		///</summary>
		public void RemoveAllUserDefinedPlusErrors()
		{
			plusErrorDataPointMap.Clear();
		}

		///<summary>
		/// sets a plus error corresponding to a data point
		///</summary>
		public void SetDataPointPlusError(int dataPoint, double errorVal)
		{
			// Same overwrite pattern as the minus table, since Add rejects duplicate keys.
			if (plusErrorDataPointMap.Contains(dataPoint))
			{
				plusErrorDataPointMap.Remove(dataPoint);
			}
			plusErrorDataPointMap.Add(dataPoint, errorVal);
		}

		///<summary>
		/// gets a plus error corresponding to a data point
		///</summary>
		public double GetDataPointPlusError(int dataPoint)
		{
			double val = 0;
			if (plusErrorDataPointMap.Contains(dataPoint))
			{
				val = (double)plusErrorDataPointMap[dataPoint];
			}
			return val;
		}

		/// <summary>
		/// Selects which series component supplies percent values, which standard error or
		/// deviation is used and which prime-mapping flag picks the axis; ErrorBarX and ErrorBarY
		/// override it with X and Y.
		/// </summary>
		protected virtual SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.X;
		}
		
		/// <summary>
		/// True only when a type other than Off is selected and at least one direction is shown.
		/// </summary>
		internal bool IsEnabled() 
		{
			bool enabled= false;

			if (this.ErrorBarType != ErrorBarType.Off)
			{
				if (this.DisplayMinusBar || this.DisplayPlusBar)
				{
					enabled = true;
				}
			}

			return enabled;
		}

		internal void Paint(PaintEventArgs e, PointF centerPoint, SeriesDrawing sw, int dataPoint)
		{
			// Checks the primary axis only; with AxisMode.None nothing is drawn for either axis.
			if (axis.AxisMode == AxisMode.None)
			{
				return;
			}

			if (DisplayPlusBar == false && DisplayMinusBar == false)
			{
				return;
			}

			Axis2DLinear a ;
			// X bars follow the X-prime flag and Y bars the Y-prime flag, so a series drawn
			// against the prime axis gets bars scaled by that axis.
			if (GetSeriesComponentType() == SeriesComponent.X)
			{
				if (sw.MapToXPrime)
				{
					a = axisPrime;
				}
				else
				{
					a = axis;
				}

			}
			else
			{
				if (sw.MapToYPrime)
				{
					a = axisPrime;
				}
				else
				{
					a = axis;
				}
			}

			// Off and any type not listed here fall through without drawing.
			switch (this.ErrorBarType) 
			{
				case ErrorBarType.Fixed:
					PaintFixed(e, a, centerPoint, sw, dataPoint);
					break;
				case ErrorBarType.Percent:
					PaintPercent(e, a, centerPoint, sw, dataPoint);
					break;
				case ErrorBarType.Standard:
					PaintStandard(e, a, centerPoint, sw, dataPoint);
					break;
				case ErrorBarType.StandardDeviation:
					PaintStandardDeviation(e, a, centerPoint, sw, dataPoint);
					break;
				case ErrorBarType.UserDefined:
					PaintUserDefined(e, a, centerPoint, sw, dataPoint);
					break;
			}
		}


		/// <summary>
		/// Draws the plus stem from centerPoint out errorIntervalPos pixels and the minus stem out
		/// errorIntervalNeg pixels, each with a cross bar, honouring DisplayPlusBar and
		/// DisplayMinusBar; both lengths are pixels, not data units.
		/// </summary>
		protected void PaintErrorBars(PaintEventArgs e, Axis2DLinear a, PointF centerPoint, float errorIntervalPos, float errorIntervalNeg)
		{
			PointF p0 = new PointF();
			PointF p1 = new PointF();
			PointF p2 = new PointF();
			PointF p3 = new PointF();
			PointF p4 = new PointF();
			PointF p5 = new PointF();
			// On a horizontal axis plus runs right and minus left with vertical caps; otherwise
			// plus runs up (smaller Y) and minus down. Example: vertical, center (100,50), plus
			// 20, minus 10, width 5 gives p0 (100,30), p1 (100,60) and caps (95,30)-(105,30) and
			// (95,60)-(105,60).
			if (a.IsAxisHorizontal())
			{
				p0.X = centerPoint.X + errorIntervalPos;
				p0.Y = centerPoint.Y;
				p1.X = centerPoint.X - errorIntervalNeg;
				p1.Y = centerPoint.Y;

				p2.X = p0.X;
				p2.Y = p0.Y + (float) CrossBarWidth;
				p3.X = p0.X;
				p3.Y = p0.Y - (float) CrossBarWidth;
				p4.X = p1.X;
				p4.Y = p1.Y + (float) CrossBarWidth;
				p5.X = p1.X;
				p5.Y = p1.Y - (float) CrossBarWidth;
			}
			else
			{
				p0.Y = centerPoint.Y - errorIntervalPos;
				p0.X = centerPoint.X;
				p1.Y = centerPoint.Y + errorIntervalNeg;
				p1.X = centerPoint.X;

				p2.X = p0.X + (float)CrossBarWidth;
				p2.Y = p0.Y;
				p3.X = p0.X - (float)CrossBarWidth;
				p3.Y = p0.Y;
				p4.X = p1.X + (float)CrossBarWidth;
				p4.Y = p1.Y;
				p5.X = p1.X - (float)CrossBarWidth;
				p5.Y = p1.Y;
			}

			// Lines are drawn without antialiasing, and the caller's smoothing mode is restored at
			// the end.
			System.Drawing.Drawing2D.SmoothingMode saveSM = e.Graphics.SmoothingMode;
			e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

			if (DisplayPlusBar)
			{
				LineProperties.PaintLine(e, p0, centerPoint);
				LineProperties.PaintLine(e, p2, p3);
			}

			if (DisplayMinusBar)
			{
				LineProperties.PaintLine(e, p1, centerPoint);
				LineProperties.PaintLine(e, p4, p5);
			}
			e.Graphics.SmoothingMode= saveSM;
		}

		protected void PaintFixed(PaintEventArgs e, Axis2DLinear a, PointF centerPoint, SeriesDrawing sw, int dataPoint)
		{
			// The absolute difference of two transformed points gives a pixel length independent
			// of axis offset and direction; if 0 maps to 200 and FixedValue 10 maps to 150, each
			// stem is 50 pixels.
			float errorVal = (float)System.Math.Abs(a.TransformPoint(FixedValue) - a.TransformPoint(0));
			PaintErrorBars(e, a, centerPoint, errorVal, errorVal);
		}

		protected void PaintPercent(PaintEventArgs e, Axis2DLinear a,PointF centerPoint, SeriesDrawing sw, int dataPoint)
		{
			// The point's own value on this bar's component; value 40 with Percent 5 gives 2 data
			// units, and a negative value still yields a positive length through Abs.
			double seriesErrorVal = sw.GetSeries().GetValue(GetSeriesComponentType(), dataPoint);
			double errorVal = (seriesErrorVal*(Percent/100));
			float graphErrorRange = (float)System.Math.Abs(a.TransformPoint(errorVal) - a.TransformPoint(0));
			//the error bars are used as symmetric here
			PaintErrorBars(e, a,centerPoint, graphErrorRange, graphErrorRange);
		}

		protected void PaintUserDefined(PaintEventArgs e,  Axis2DLinear a, PointF centerPoint, SeriesDrawing sw, int dataPoint)
		{
			// Plus and minus amounts are looked up and converted separately, so only this type can
			// draw stems of different length on each side.
			double errorVal = GetDataPointPlusError(dataPoint);
			float graphErrorRangePos = (float) System.Math.Abs(a.TransformPoint(errorVal) - a.TransformPoint(0));

			errorVal = GetDataPointMinusError(dataPoint);
			float graphErrorRangeNeg = (float) System.Math.Abs(a.TransformPoint(errorVal) - a.TransformPoint(0));

			PaintErrorBars(e, a,centerPoint, graphErrorRangePos, graphErrorRangeNeg);
		}

		protected void PaintStandard(PaintEventArgs e,  Axis2DLinear a, PointF centerPoint, SeriesDrawing sw, int dataPoint)
		{
			double errorVal = 0;
			if (GetSeriesComponentType() == SeriesComponent.X)
			{
				// The standard error call takes no point index, so the bar length does not vary
				// with dataPoint.
				errorVal = sw.GetStandardErrorX();
			}
			else
			{
				errorVal = sw.GetStandardErrorY();
			}

			float graphErrorRange = (float) System.Math.Abs(a.TransformPoint(errorVal) - a.TransformPoint(0));
			//the error bars are used as symmetric here
			PaintErrorBars(e, a,centerPoint, graphErrorRange, graphErrorRange);
		}

		protected void PaintStandardDeviation(PaintEventArgs e, Axis2DLinear a, PointF centerPoint, SeriesDrawing sw, int dataPoint)
		{
			double errorVal = 0;
			if (GetSeriesComponentType() == SeriesComponent.X)
			{
				// A standard deviation of 3 with NumberOfStdDev 2 gives 6 data units each way.
				errorVal = sw.GetStandardDeviationErrorX() * NumberOfStdDev;
			}
			else
			{
				errorVal = sw.GetStandardDeviationErrorY() * NumberOfStdDev;
			}

			float graphErrorRange = (float) System.Math.Abs(a.TransformPoint(errorVal) - a.TransformPoint(0));
			//the error bars are used as symmetric here
			PaintErrorBars(e, a,centerPoint, graphErrorRange, graphErrorRange);
		}




		/// <summary>
		/// Element order here is the order SerializeFromElement expects, and the doubles use the
		/// invariant culture so 0.5 is never written with a comma.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try	{
				writer.WriteElementString("errorBarType", this.ErrorBarType.ToString());
				writer.WriteElementString("crossBarWidth", CrossBarWidth.ToString());
				writer.WriteElementString("fixedValue", FixedValue.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("displayPlusBar", DisplayPlusBar.ToString());
				writer.WriteElementString("displayMinusBar", DisplayMinusBar.ToString());
				writer.WriteElementString("percent", Percent.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("numberOfStdDev", NumberOfStdDev.ToString(System.Globalization.CultureInfo.InvariantCulture));

				LineProperties.SerializeToTemplate(writer, flags, "lineProperties");
			}
			catch (Exception )
			{
			}
		}


		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try	
			{
				// Elements are read strictly in the written order, Enum.Parse ignores case, and
				// each setter fires its change or layout event as the value is restored.
				this.ErrorBarType = (ErrorBarType)Enum.Parse(typeof(ErrorBarType), reader.ReadElementString("errorBarType"), true);
				CrossBarWidth = Convert.ToInt32(reader.ReadElementString("crossBarWidth"));
				FixedValue = ReadNumber(reader.ReadElementString("fixedValue"));
				DisplayPlusBar = Convert.ToBoolean(reader.ReadElementString("displayPlusBar"));
				DisplayMinusBar = Convert.ToBoolean(reader.ReadElementString("displayMinusBar"));
				Percent = ReadNumber(reader.ReadElementString("percent"));
				NumberOfStdDev = ReadNumber(reader.ReadElementString("numberOfStdDev"));

				LineProperties.SerializeFromTemplate(reader,flags, "lineProperties");
			}
			catch (Exception )
			{
			}
		}


	}
}
