using System;
using System.Xml;
using System.ComponentModel;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The AxisLinear provides numeric annotation for linearly scaled data.
	/// </summary>
	/// 
	[Browsable(true), 
		TypeConverterAttribute(typeof(AxisConverter)),
		DescriptionAttribute("Expand to see Axis properties")]
	public class AxisLinear : AxisBase
    {
		#region Properties

		/// <summary>
		/// Determines where/how the axis obtains the value range for the axis
		/// </summary>
		/// 
		[Description("Determines where/how the axis obtains the value range for the axis.")]
		[NotifyParentProperty(true)]
		[DefaultValue (AxisScaleType.ZeroOrigin)]
		public AxisScaleType AxisScale
		{
			get { return axisScale; }
			set
			{
				axisScale = value;
				FireRecalcLayoutEvent();
			}
		}
		internal AxisScaleType axisScale = AxisScaleType.ZeroOrigin;


		/// <summary>
		/// User defined minimum axis value.
		/// </summary>
		/// 
		[Description("User defined minimum axis value.")]
		[NotifyParentProperty(true)]
		[DefaultValue(0.0)]
		public Double MinAxisValueUser
		{
			get 
			{ 
				return userMinValue;
			}
			set 
			{
				userMinValue = value;
				FireRecalcLayoutEvent();
			}
		}
		internal Double userMinValue = 0.0;


		/// <summary>
		/// User defined maximum axis value.
		/// </summary>
		/// 
		[Description("User defined maximum axis value.")]
		[NotifyParentProperty(true)]
		[DefaultValue(0.0)]
		public Double MaxAxisValueUser
		{
			get 
			{
				return userMaxValue;
			}
			set 
			{
				userMaxValue = value;
				FireRecalcLayoutEvent();
			}
		}
		internal Double userMaxValue = 0.0;


		/// <summary>
		/// Defines the interval between major tick marks.
		/// </summary>
		/// 
		[Description("Defines the interval between major tick marks.")]
		[NotifyParentProperty(true)]
		[DefaultValue(0.0)]
		public double MajorTickInterval
		{
			get { return majorTickInterval; }
			set
			{
				// Negative intervals are clamped to 0, which GetDecorRules treats as "no fixed
				// interval".
				if(0.0 > value)
				{
					value = 0.0;
				}
				majorTickInterval = value;
				FireRecalcLayoutEvent();
			}
		}
		internal double majorTickInterval = 0.0;


		/// <summary>
		/// Defines the total number of major ticks to display.
		/// </summary>
		/// 
		[Description("Defines the total number of major ticks to display.")]
		[NotifyParentProperty(true)]
		[DefaultValue(0)]
		public int MajorTickCount
		{
			get { return propMajorTickCount; }
			set
			{
				if(0 > value)
				{
					value = 0;
				}
				propMajorTickCount = value;
				FireRecalcLayoutEvent();
			}
		}
		internal int propMajorTickCount = 0;


		/// <summary>
		/// Defines the number of minor ticks to display between each major tick.
		/// </summary>
		/// 
		[Description("Defines the number of minor ticks to display between each major tick.")]
		[NotifyParentProperty(true)]
		[DefaultValue(0)]
		public virtual int MinorTicks
		{
			get { return minorTicks; }
			set
			{
				minorTicks = value;
				FireChangedEvent();
			}
		}
		internal int minorTicks = 0;


		/// <summary>
		/// Turns tick marks on and off.
		/// </summary>
		/// 
		[Description("Turns tick marks on and off.")]
		[NotifyParentProperty(true)]
		[DefaultValue(TickMode.OnStartAtZero)]
		public TickMode TickMode
		{
			get {return tickMode;}
			set 
			{
				tickMode = value;
				FireChangedEvent();
			}
		}
		internal TickMode tickMode = TickMode.OnStartAtZero;


		/// <summary>
		/// Defines the size of the tick marks.
		/// </summary>
		/// 
		[Description("Defines the size of the tick marks.")]
		[NotifyParentProperty(true)]
		[DefaultValue(4)]
		public virtual int TickSize
		{
			get {return tickSize;}
			set 
			{
				tickSize = value;
				FireChangedEvent();
			}
		}
		internal int tickSize = 4;


		/// <summary>
		/// Determines whether the axis is gap aligned.
		/// </summary>
		///
		[Description("Determines whether the axis is gap aligned.")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public bool IsGapAligned
		{
			get { return isGapAligned; }
			set 
			{ 
				isGapAligned = value;
				FireRecalcLayoutEvent();
			}
		}
		internal bool isGapAligned = false;
		#endregion	//Properties

	
		internal double minAxisValueCalculated = 0.0;
		internal double maxAxisValueCalculated = 0.0;
		internal int totalDataPoints = 0;

		internal double activeMinValue = 0.0;
		internal double activeMaxValue = 0.0;


		/// <summary>
		/// AxisLinear() creates an AxisLinear object and instantiates child objects.
		/// </summary>
		/// 
		public AxisLinear()
		{
		}


		/// <summary>
		/// GetTotalDataPoints returns the total number of data points as
		/// a result of the last call to ReconcileAxisToData.
		/// </summary>
		/// 
		public int GetTotalDataPoints()
		{
			return totalDataPoints;
		}


		/// <summary>
		/// GetActiveMinValue returns the minimum axis value.
		/// </summary>
		///
		public double GetActiveMinValue()
		{
			return activeMinValue;
		}


		/// <summary>
		/// GetActiveMaxValue returns the maximum axis value.
		/// </summary>
		///
		public double GetActiveMaxValue()
		{
			return activeMaxValue;
		}


		/// <summary>
		/// GetCalculatedMinValue returns the minimum calculated value,
		/// regardless of whether the user has overriden the min value.
		/// </summary>
		/// 
		public double GetCalculatedMinValue()
		{
			return minAxisValueCalculated;
		}


		/// <summary>
		/// GetCalculatedMaxValue returns the maximum calculated value,
		/// regardless of whether the user has overriden the max value.
		/// </summary>
		/// 
		public double GetCalculatedMaxValue()
		{
			return maxAxisValueCalculated;
		}


		/// <summary>
		/// GetZeroValue returns the zero value for this axis.  In the case
		/// of log axes this is not always equal to zero.
		/// </summary>
		/// 
		internal double GetZeroValue()
		{
			// default value
			double dVal = 0.0;

			// for log axes this is not always equal to zero
			if(AxisMode.ValueLog == this.AxisMode)
			{
				dVal = this.GetActiveMinValue();
			}

			return dVal;
		}


		/// <summary>
		/// DoesSeriesBelongToAxis is a stub that always returns true.
		/// </summary>
		/// 
		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{
			return true;
		}


		/// <summary>
		/// ReconcileAxisToData reconciles the axis to match the series in the drawingList.
		/// </summary>
		/// 
		public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint)
		{
			try
			{
				// The results are reset first so that an exception from the helper leaves a zero
				// range rather than stale values.
				minAxisValueCalculated = 0.0;
				maxAxisValueCalculated = 0.0;
				totalDataPoints = 0;

				double minValue = 0.0;
				double maxValue = 0.0;
				int totalPoints = 0;
				chartTypeHelper.GetAxisData(this, seriesDrawingList, startDataPoint, endDataPoint, out minValue, out maxValue, out totalPoints);
				totalDataPoints = totalPoints;

				if(AxisMode.Category == this.AxisMode)
				{
					// sanity
					int minSlot = 0;
					int maxSlot = 0;
					int slotCount = 0;
					chartTypeHelper.CalcDataPointRange(startDataPoint, endDataPoint, this.totalDataPoints, out minSlot, out maxSlot, out slotCount);
					// In category mode the range comes from data slot indices, not from the min and
					// max returned by GetAxisData.
					minAxisValueCalculated = (double)minSlot;

					/*
					** GapAligned axis modify the axis controls.  A non GapAligned
					** axis when in bar mode will adjust the min and max values causing
					** the outlying bars to be clipped.
					*/
					if(this.IsGapAligned)
					{
						// A gap-aligned axis adds one extra slot so that each point sits in a
						// cell: slots 0 to 4 give a range of 0 to 5.
						this.maxAxisValueCalculated = ((double)maxSlot) + 1.0;
					}
					else if(chartTypeHelper.DoesContainSideBySideBars(this, seriesDrawingList))
					{
						// Side-by-side bars get half a slot of padding on each side so the outer
						// bars are not clipped: slots 0 to 4 give a range of -0.5 to 4.5.
						minAxisValueCalculated -= 0.5;
						maxAxisValueCalculated = (double)maxSlot + 0.5;
					}
					else
					{
						maxAxisValueCalculated = maxSlot;
					}
				}
				else
				{
					maxAxisValueCalculated = maxValue;
					minAxisValueCalculated = minValue;
				}

				// deal with degenerative geometry cases
				if(totalPoints == 0)
				{
					// With no data the axis shows 10 empty slots over the range 0 to 10.
					totalDataPoints = 10; // this display an empty grid
					maxAxisValueCalculated = 10.0;
				}

				// a grid in which the min and max values are identical is thorny.
				if(maxAxisValueCalculated == minAxisValueCalculated)
				{
					// Equal ends would make the span zero and break scaling or division, so the
					// maximum is widened by one.
					maxAxisValueCalculated++;
				}
			}
			catch(System.Exception)
			{
			}
		}


		/// <summary>
		/// IsLabelGapAligned returns true if the labels are gap aligned.
		/// </summary>
		///
		protected override bool IsLabelGapAligned()
		{
			bool retVal = isGapAligned;
			// Log axes never shift their labels by a slot, even when IsGapAligned is set.
			if(AxisMode.ValueLog == this.AxisMode)
			{
				retVal = false;
			}

			return retVal;
		}


		#region Serialize/Deserialize Methods

		/// <summary>
		/// SerializeToElement serializes axis information to an XML stream.
		/// </summary>
		///
		protected override void SerializeToElement(
			XmlTextWriter writer, 
			TemplateFlags flags)
		{
			try
			{
				// serialize parent's elements
				base.SerializeToElement(writer, flags);

				writer.WriteElementString("axisScale", AxisScale.ToString());
				writer.WriteElementString("minAxisValueUser", MinAxisValueUser.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("maxAxisValueUser", MaxAxisValueUser.ToString(System.Globalization.CultureInfo.InvariantCulture));

				writer.WriteElementString("majorTickInterval", MajorTickInterval.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("majorTickCount", MajorTickCount.ToString());
				writer.WriteElementString("minorTicks", MinorTicks.ToString());
				writer.WriteElementString("tickMode", TickMode.ToString());
				writer.WriteElementString("tickSize", TickSize.ToString());
				writer.WriteElementString("isGapAligned", IsGapAligned.ToString());
			}
			catch(System.Exception)
			{
			}
		}


		/// <summary>
		/// SerializeFromElement serializes axis information from an XML stream.
		/// </summary>
		///
		protected override void SerializeFromElement(
			XmlTextReader reader, 
			TemplateFlags flags)
		{
			try
			{
				// serialize parent's elements
				base.SerializeFromElement(reader, flags);

				AxisScale = (AxisScaleType)Enum.Parse(typeof(AxisScaleType), reader.ReadElementString("axisScale"), true);
				MinAxisValueUser = ReadNumber(reader.ReadElementString("minAxisValueUser"));
				MaxAxisValueUser = ReadNumber(reader.ReadElementString("maxAxisValueUser"));

				MajorTickInterval = ReadNumber(reader.ReadElementString("majorTickInterval"));
				MajorTickCount = System.Convert.ToInt32(reader.ReadElementString("majorTickCount"));
				MinorTicks = System.Convert.ToInt32(reader.ReadElementString("minorTicks"));
				TickMode = (TickMode)Enum.Parse(typeof(TickMode), reader.ReadElementString("tickMode"), true);
				TickSize = System.Convert.ToInt32(reader.ReadElementString("tickSize"));
				IsGapAligned = System.Convert.ToBoolean(reader.ReadElementString("isGapAligned"));
			}
			catch(System.Exception)
			{
			}
		}
		#endregion


		/// <summary>
		/// GetDecorRules calculates the first and last data position and sets the interval
		/// that can be used to paint a grid line or axis label at the appropriate place.
		/// </summary>
		///
		internal AxisDecorRules GetDecorRules(DecorType decorType)
		{
			AxisDecorRules retVal = new AxisDecorRules(false, false, 0.0, 0.0, 0.0, 0.0);
			if(DecorType.Tick == decorType || DecorType.Label == decorType)
			{
				// Hide tick marks and labels when tickmode is deactivated.
				if(TickMode.Off == this.TickMode)
				{
					return retVal;
				}
			}
			else if(DecorType.GridLine == decorType)
			{
				// No grid line decoration when grid lines are turned off.
				if(false == this.GridLinesOn)
				{
					return retVal;
				}
			}

			// minimum and maximum axis values
			double valFirst = GetActiveMinValue();
			double valLast = GetActiveMaxValue();

			// interval for labeling the axis
			double valInc = MajorTickInterval;

			// date-mode has no fixed labeling interval
			if(AxisMode.Date == this.AxisMode)
			{
				valInc = 0.0;
			}

			// if not manually set, calculate a sensible interval
			if(0 != MajorTickCount)
			{
				// A tick count overrides the interval, including in date mode: a range of 0 to 100
				// with a count of 4 gives steps of 25.
				valInc = (valLast - valFirst) / (double)MajorTickCount;
			}

			if(AxisMode.ValueLog == this.AxisMode)
			{
				// Log axes always step by 10, overriding any interval or count.
				valInc = 10;
			}

			// nothing to decorate if the interval is zero
			if(0.0 == valInc)
			{
				return retVal;
			}

			// sanity check for the tick count/size, don't allow a tick count wider than 500
			long tickCount = (long)((valLast - valFirst)/valInc);
			// Capping the ticks at about 500 keeps a tiny interval from producing a huge number of
			// decorations. Past the cap the span is split into 10 steps.
			if(tickCount > 500)
			{
				valInc = (valLast - valFirst) / 10;
			}

			// we need to adjust the first point so that it falls on an appropriate
			// major tick marker.  Here, we adjust it to be divisible by the
			// majorTickInterval
			double firstPt = 0.0;
			if(TickMode.OnStartAtMinValue == this.TickMode)
			{
				firstPt = valFirst;
			}
			else
			{
				// normal logic for positive axes test scenario
				double remainder = Math.IEEERemainder((double)valFirst, (double)valInc);
				if(0.0 == remainder)
				{
					firstPt = valFirst;
				}
				else if(0.0 < remainder)
				{
					// For a minimum of 12 and an interval of 5 the remainder is 2, so the first
					// point becomes 12 + 5 - 2 = 15, the next multiple at or above the minimum.
					firstPt = valFirst + valInc - remainder;
				}
				else
				{
					firstPt = valFirst - remainder;
				}
			}
			if(AxisMode.ValueLog == this.AxisMode)
			{
				firstPt = valFirst;
			}

			// save decorating results
			retVal.DoDecor = true;
			retVal.IsLog = (AxisMode.ValueLog == this.AxisMode);
			retVal.FirstDataPoint = firstPt;
			retVal.First = firstPt;
			retVal.Interval = valInc;
			retVal.Cutoff = valLast;

			// gap aligned labels are shifted about the first label tickmark.
			if(DecorType.Label == decorType)
			{
				if(isGapAligned)
				{
					// Gap-aligned labels sit halfway between ticks: with ticks at 0 and 1, the
					// first label is placed at 0.5.
					retVal.First = retVal.First + (retVal.Interval/2);
				}
			}

			// if the interval exceeds the cut off then don't attempt to plot
			if(retVal.First > retVal.Cutoff)
			{
				retVal = new AxisDecorRules(false, false, 0.0, 0.0, 0.0, 0.0);
			}

			return retVal;
		}
	}
}
