namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.ComponentModel;
	using System.Collections;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Xml;
	using SolvoTro.IxsaVex.SeriesData;

	/// <summary>
	/// Polar axis that maps data values onto angles around a circle and back, set by start
	/// position, direction, units and the span of one revolution.
	/// </summary>
	[BrowsableAttribute(true),TypeConverter(typeof(AxisConverter)), DescriptionAttribute("Expand to see Axis properties")]
	public class AxisAngular : AxisBase
	{
		/***********************************************************************
			Class Members*
		***********************************************************************/
		#region Class Members
		private AxisScaleType propAxisScale;
		private PolarAxisPositionType propAxisStartLocation;
		private RotationDirection propRotationDirection;
		private AngularUnits propAngularUnits;
		private float propDegreesPerRevolution = 360.0F;
		private double propUserMinValue;
		private double propUserMaxValue;
		private double propMajorTickInterval;
		private TickDrawStyle propTickDrawStyle;
		private TickMode propTickMode;
		private int propMinorTicks;
		private int propTickSize;
		internal double minAxisValueCalculated;
		internal double maxAxisValueCalculated;
		internal int totalDataPoints;
		internal Rectangle worldExtent;
		internal Point originWorldPoint;
		internal int axisRadius;
		private int hitTestOffset;
		internal double activeMinValue;
		internal double activeMaxValue;
		internal double intervalSpan;

		#endregion


		/***********************************************************************
			Class Properties*
		***********************************************************************/
		#region Class Properties
		[DefaultValueAttribute(AxisScaleType.ZeroOrigin)]
		[NotifyParentPropertyAttribute(true)]
		[BrowsableAttribute(true), DescriptionAttribute("Determines where/how the axis obtains the value range for the axis.")]
		public AxisScaleType AxisScale
		{
			get { return propAxisScale; }
			set 
			{
				propAxisScale = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(PolarAxisPositionType.Right)]
		[BrowsableAttribute(true), DescriptionAttribute("Defines the angular staring position for the min value of the axis.")]
		[NotifyParentPropertyAttribute(true)]
		public PolarAxisPositionType StartPosition 
		{ 
			get { return propAxisStartLocation; }
			set 
			{
				propAxisStartLocation = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(RotationDirection.CounterClockwise)]
		[BrowsableAttribute(true), DescriptionAttribute("Defines which direction the series will display around the origin.")]
		[NotifyParentPropertyAttribute(true)]
		public RotationDirection RotationDirection 
		{ 
			get { return propRotationDirection; }
			set 
			{
				propRotationDirection = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(AngularUnits.Degrees)]
		[BrowsableAttribute(true), DescriptionAttribute("Determines the units for the angular values on the axis.")]
		[NotifyParentPropertyAttribute(true)]
		public AngularUnits AngularUnits
		{ 
			get { return propAngularUnits; }
			set 
			{
				propAngularUnits = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(360.0F)]
		[BrowsableAttribute(true), DescriptionAttribute("Determines the number of degress for one full revolution of the axis.")]
		[NotifyParentPropertyAttribute(true)]
		public float DegreesPerRevolution
		{ 
			get { return propDegreesPerRevolution; }
			set 
			{
				// Zero or negative values are ignored, because TransformPoint divides by this
				// span.
				if (value > 0)
				{
					propDegreesPerRevolution = value;
					FireRecalcLayoutEvent();
				}
			}
		}

		[DefaultValueAttribute(0.0)]
		[BrowsableAttribute(true), DescriptionAttribute("User defined minimum axis value.")]
		[NotifyParentPropertyAttribute(true)]
		public double MinAxisValueUser
		{ 
			get { return propUserMinValue; }
			set 
			{
				propUserMinValue = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(0.0)]
		[BrowsableAttribute(true), DescriptionAttribute("User defined maximum axis value.")]
		[NotifyParentPropertyAttribute(true)]
		public double MaxAxisValueUser
		{ 
			get { return propUserMaxValue; }
			set 
			{
				propUserMaxValue = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(0.0)]
		[BrowsableAttribute(true), DescriptionAttribute("Defines the interval between major tick marks.")]
		[NotifyParentPropertyAttribute(true)]
		public double MajorTickInterval
		{ 
			get { return propMajorTickInterval; }
			set 
			{
				propMajorTickInterval = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(TickDrawStyle.ThroughAxis)]
		[BrowsableAttribute(true), DescriptionAttribute("Determines how the tick marks draw when turned on.")]
		[NotifyParentPropertyAttribute(true)]
		public TickDrawStyle TickDrawStyle
		{ 
			get { return propTickDrawStyle; }
			set 
			{
				propTickDrawStyle = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(TickMode.OnStartAtMinValue)]
		[BrowsableAttribute(true), DescriptionAttribute("Turns tick marks on and off.")]
		[NotifyParentPropertyAttribute(true)]
		public TickMode TickMode
		{ 
			get { return propTickMode; }
			set 
			{
				propTickMode = value;
				FireRecalcLayoutEvent();
			}
		}
		
		[DefaultValueAttribute(0)]
		[BrowsableAttribute(true), DescriptionAttribute("Defines the number of minor ticks to display between each major tick.")]
		[NotifyParentPropertyAttribute(true)]
		public int MinorTicks
		{ 
			get { return propMinorTicks; }
			set 
			{
				propMinorTicks = value;
				FireRecalcLayoutEvent();
			}
		}

		[DefaultValueAttribute(4)]
		[BrowsableAttribute(true), DescriptionAttribute("Defines the size of the tick marks.")]
		[NotifyParentPropertyAttribute(true)]
		public int TickSize
		{ 
			get { return propTickSize; }
			set 
			{
				propTickSize = value;
				FireRecalcLayoutEvent();
			}
		}

		#endregion

		public override SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.Angle;
		}

		/// <summary>
		/// Screen point at the given angle, at axis radius plus radialOffset from the origin.
		/// </summary>
		public PointF TransformPointOnAxis(double angle, double radialOffset)
		{
			float xPointModifier = 0, yPointModifier = 0;
			TransformPoint(angle, out xPointModifier, out yPointModifier);
			PointF displayPoint = new PointF(originWorldPoint.X + xPointModifier * (float)(axisRadius + radialOffset), originWorldPoint.Y + yPointModifier * (float)(axisRadius + radialOffset));
			return displayPoint;
		}

	 
		/***********************************************************************
			TransformPoint*
		***********************************************************************/
		public void TransformPoint(double angle, out float xPointModifier, out float yPointModifier)
		{
			try
			{
				// This function will calculate where the angle being relayed falls along 
				// the points of this axis.  Start transforming the angle from begin of the axis, 
				// so we need to work with that point.

				double dbTransformAngle = angle;
				// Angles are measured from activeMinValue, so the minimum value lies at the start
				// position.
				double dbTransformMinValue = activeMinValue;		// start point of axis

				// One revolution in radians, whatever the axis units.
				float rotationDomain = (float)( propDegreesPerRevolution * 0.017453292F );

				// convert to radians
				float g;
				if (propAngularUnits==AngularUnits.Degrees)
				{
					// The factor converts degrees to radians (pi / 180).
					g = 0.017453292F;
					dbTransformAngle = (float)( angle * g );
					dbTransformMinValue = (float)( activeMinValue * g );
				}

				// Takes the fraction of one revolution and turns it into radians. With 360 degrees
				// per revolution, min 0 and angle 90, the result is pi / 2.
				float mathAngle = (float)((2.0d * Math.PI) / rotationDomain * (dbTransformAngle - dbTransformMinValue));
 
				float tempAngle;
				switch(propAxisStartLocation)
				{
					case PolarAxisPositionType.Right:
						tempAngle = 0;
						break;
					case PolarAxisPositionType.Top:
						tempAngle = (float)(Math.PI / 2);
						break;
					case PolarAxisPositionType.Left:
						tempAngle = (float)Math.PI;
						break;
					case PolarAxisPositionType.Bottom:
						// Bottom lies three quarters of a turn from Right in the counterclockwise
						// math sense.
						tempAngle = (float)(Math.PI * 3 / 2);
						break;
					// An unknown start position gives a zero offset, so the point lands on the
					// origin.
					default:
						xPointModifier = 0;
						yPointModifier = 0;
						return;
				}
 
				if (propRotationDirection ==  RotationDirection.CounterClockwise)
				{
					mathAngle = mathAngle + tempAngle;
				}
				else
				{
					mathAngle = mathAngle - tempAngle;
				}

				// Screen y grows downward, so counterclockwise flips the sine sign and clockwise
				// keeps it.
				float negativeMultiplier = 1 ;
				if (propRotationDirection == RotationDirection.CounterClockwise ) negativeMultiplier = -1;

				xPointModifier = (float)(Math.Cos(mathAngle));
				yPointModifier = (float)(negativeMultiplier * Math.Sin(mathAngle));
			}
			catch (Exception)
			{
				xPointModifier = 0;
				yPointModifier = 0;
			}
		}
 

		/***********************************************************************
			TransformToValue*
		***********************************************************************/
		public override double TransformToValue(Point point)
		{
			// The result stays 0 when the point is at the origin, off every quadrant, or when an
			// exception occurs.
			double transformedValue = 0;

			try
			{
				// First get the adjacent length (x value) and the opposite length (-y value).
				float adjacentLength = point.X - originWorldPoint.X;
				// Taken as origin minus point so that up on screen becomes positive y.
				float oppositeLength = originWorldPoint.Y - point.Y;

				// Now we need to get the hypotenuse.
				float hypotenuse = (float)Math.Sqrt(Math.Pow(adjacentLength,2) + Math.Pow(oppositeLength,2));
 
				// A point exactly on the origin has no angle.
				if (0 >= hypotenuse) return 0.0;

				// Any triangle can be described by a few functions...
				// Sine, Cosine, Tangent.
				// We will start with Cosine = Adjacent/Hypotenuese
				float cosineValue = adjacentLength/hypotenuse;
				// Clamped to [-1, 1] because float rounding can push the ratio just past the
				// domain of Acos and Asin.
				cosineValue = (float)System.Math.Min(cosineValue, 1);
				cosineValue = (float)System.Math.Max(cosineValue, (float)-1);

				// Sine is Opposite / Hypotenuese
				float sineValue = oppositeLength/hypotenuse;
				sineValue = (float)System.Math.Min(sineValue, 1);
				sineValue = (float)System.Math.Max(sineValue, (float)-1);

				// We will now take the inverse Cosine to determine the angle that matches up.  
				// Cos^-1(x) = y; Therefore, Acos(x)=y
				// There is also an arcsin(x).
				double angleFromCosine = System.Math.Acos(cosineValue);
				double angleFromSine = System.Math.Asin(sineValue);
 

				// now this angle is in the wrong "domain (0 - 2PI)", we need to convert it
				// to the user's axis domain to represent the value.
				double totalUserAxisRange = propDegreesPerRevolution;
				if (AngularUnits.Radians == AngularUnits)
				{
					// In radians mode the revolution is turned into radians here, and the next
					// step scales from 2 pi into that span.
					totalUserAxisRange *= Math.PI / 180.0d;
				}

				// Maps radians onto the user range. With 360 per revolution the factor is 360 / (2
				// pi), so pi / 2 becomes 90.
				double degreesToAxisUnits = totalUserAxisRange / (2.0d * Math.PI);
				angleFromCosine *= degreesToAxisUnits;
				angleFromSine *= degreesToAxisUnits;

				// Now take into account where the start of the Axis is on the polar 
				double tempAngle;
				// This offset is in user units, a quarter, half or three quarters of one
				// revolution.
				switch(propAxisStartLocation)
				{
					case PolarAxisPositionType.Right:
						tempAngle = 0;
						break;
					case PolarAxisPositionType.Top:
						tempAngle = totalUserAxisRange * .25;
						break;
					case PolarAxisPositionType.Left:
						tempAngle = totalUserAxisRange * .5;
						break;
					case PolarAxisPositionType.Bottom:
						tempAngle = totalUserAxisRange * .75;
						break;
					default:
						return 0.0;
				}
 
				// We need to determine what quadrant this angle is in (I, II, III, or IV)
				// All values are positive, but it is in a certain quadrant because of their signs.
				int quadrantNumber = 0;
				// The quadrant is judged from the scaled acos and asin results together, since
				// acos alone cannot tell an angle above the x axis from one below it.
				if (0 <= angleFromCosine && totalUserAxisRange/4 > angleFromCosine &&
					0 <= angleFromSine && totalUserAxisRange/4 > angleFromSine)
				{
					quadrantNumber = 1;
				}
				else if (totalUserAxisRange/4 <= angleFromCosine && totalUserAxisRange/2 > angleFromCosine &&
					0 < angleFromSine && totalUserAxisRange/4 >= angleFromSine)
				{
					quadrantNumber = 2;
				}
				else if (totalUserAxisRange/4 < angleFromCosine && totalUserAxisRange/2 >= angleFromCosine &&
							0 >= angleFromSine && -1*totalUserAxisRange/4 <= angleFromSine)
				{
					quadrantNumber = 3;
				}
				else if (0 < angleFromCosine && totalUserAxisRange/4 >= angleFromCosine &&
					0 > angleFromSine && -1*totalUserAxisRange/4 <= angleFromSine)
				{
					quadrantNumber = 4;
				}
				else
				{
					// we are way off the axis somewhere.
					return 0.0;
				}

				// we now have the x,y "angle" from where we want to determine this point
				// Now we are going to figure out which direction we are going around the polar
 
				if (PolarAxisPositionType.Right == propAxisStartLocation)
				{
					if (propRotationDirection == RotationDirection.CounterClockwise)
					{
						if (1 == quadrantNumber || 2 == quadrantNumber)
							transformedValue = (activeMinValue + tempAngle + angleFromCosine);
						else // 3 == quadrantNumber || 4 == quadrantNumber
							transformedValue = (activeMinValue + tempAngle + (totalUserAxisRange - angleFromCosine));
					}
					else // clockwise rotation
					{
						if (1 == quadrantNumber || 2 == quadrantNumber)
							transformedValue = (activeMinValue + tempAngle + (totalUserAxisRange - angleFromCosine));
						else // 3 == quadrantNumber || 4 == quadrantNumber
							transformedValue = (activeMinValue + tempAngle + angleFromCosine);
					}
				}
				else if (PolarAxisPositionType.Top == propAxisStartLocation)
				{
					if (propRotationDirection == RotationDirection.CounterClockwise)
					{
						if (1 == quadrantNumber ) // I
							transformedValue = (activeMinValue - tempAngle + totalUserAxisRange + angleFromCosine);
						else if (2 == quadrantNumber) // II
							transformedValue = (activeMinValue - tempAngle + angleFromCosine);
						else // 3 == quadrantNumber || 4 == quadrantNumber
							transformedValue = (activeMinValue - tempAngle + (totalUserAxisRange - angleFromCosine));
					}
					else // clockwise rotation
					{
						if (1 == quadrantNumber) // I
							transformedValue = (activeMinValue + tempAngle - angleFromCosine);
						else if (2 == quadrantNumber) // II
							transformedValue = (activeMinValue + tempAngle + totalUserAxisRange - angleFromCosine);
						else // 3 == quadrantNumber || 4 == quadrantNumber
							transformedValue = (activeMinValue + tempAngle + angleFromCosine);
					}
				}
				else if (PolarAxisPositionType.Left == propAxisStartLocation)
				{
					if (propRotationDirection == RotationDirection.CounterClockwise)
					{
						if (1 == quadrantNumber || 2 == quadrantNumber)
							transformedValue = (activeMinValue + tempAngle + angleFromCosine);
						else // 3 == quadrantNumber || 4 == quadrantNumber
							transformedValue = (activeMinValue + tempAngle - angleFromCosine);
					}
					else // clockwise rotation
					{
						if (1 == quadrantNumber || 2 == quadrantNumber)
							transformedValue = (activeMinValue + tempAngle - angleFromCosine);
						else // 3 == quadrantNumber || 4 == quadrantNumber
							transformedValue = (activeMinValue + tempAngle + angleFromCosine);
					}

				}
				else // PolarAxisPositionType.Bottom
				{
					if (propRotationDirection == RotationDirection.CounterClockwise)
					{
						if (1 == quadrantNumber || 2 == quadrantNumber)
							transformedValue = (activeMinValue - tempAngle + (totalUserAxisRange) + angleFromCosine);
						else if (3 == quadrantNumber) // III
							transformedValue = (activeMinValue - tempAngle + (2.0d * totalUserAxisRange) - angleFromCosine);
						else // 4 == quadrantNumber
							transformedValue = (activeMinValue - tempAngle + (totalUserAxisRange - angleFromCosine));
					}
					else // clockwise rotation
					{
						if (1 == quadrantNumber || 2 == quadrantNumber)
							transformedValue = (activeMinValue + tempAngle - angleFromCosine);
						else if (3 == quadrantNumber) // III
							transformedValue = (activeMinValue + tempAngle - totalUserAxisRange + angleFromCosine);
						else // 4 == quadrantNumber
							transformedValue = (activeMinValue + tempAngle + angleFromCosine);
					}
				}
			}
			catch(Exception)
			{
			}
 
			return transformedValue;
		}

		public override void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap)
		{
			// Creates the grid and axis visuals; any failure is swallowed and adds nothing.
			try
			{
				// Create visual grid object.
				GridAngular grid = new GridAngular(this, originWorldPoint);
				// Inserted at the front of the list, so the angular grid comes before grids
				// already in it.
				visualGridObjList.Insert(0, grid);

				// Create Axis2D Visual
				using (GraphicsPath gpOuter = new GraphicsPath())
				{
					Rectangle outerBoundEllipse = new Rectangle(worldExtent.Location, worldExtent.Size);
					// The hit band is the extent ellipse grown by hitTestOffset on each side.
					outerBoundEllipse.Inflate(hitTestOffset, hitTestOffset);
					gpOuter.AddEllipse(outerBoundEllipse);
					// The region is handed to the visual and not disposed here.
					Region outerBoundRegion = new Region(gpOuter);
					gpOuter.Reset();
					Rectangle innerBoundEllipse = new Rectangle(worldExtent.Location, worldExtent.Size);
					outerBoundEllipse.Inflate(-hitTestOffset, -hitTestOffset);
					gpOuter.AddEllipse(innerBoundEllipse);
					Region innerBoundRegion = new Region(gpOuter);

					outerBoundRegion.Intersect(innerBoundRegion);

					AxisVisual2DAngular visualAxis = new AxisVisual2DAngular(this, worldExtent, outerBoundRegion);
					visualAxisList.Add(visualAxis);
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>Gets the <see cref="AxisTypes"/> of the axis.</summary>
		/// <returns>AxisTypes</returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Angle;
		}

		/// <summary>
		/// Return axis rect region
		/// </summary>
		/// <returns></returns>
		internal Rectangle GetWorldExtent()
		{
			return worldExtent;
		}

		/// <summary>
		/// get axis min value
		/// </summary>
		/// <returns></returns>
		internal double GetActiveMinValue()
		{
			return activeMinValue;
		}

		/// <summary>
		/// get axis max value
		/// </summary>
		/// <returns></returns>
		internal double GetActiveMaxValue()
		{
			return activeMaxValue;
		}

		/// <summary>
		/// Same range reconcile as the other axes, but without any category handling.
		/// </summary>
		public override void ReconcileAxisToData( SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint)
		{
			try
			{
				minAxisValueCalculated = 0;
				maxAxisValueCalculated = 0;
				this.totalDataPoints = 0;
				double min = 0;
				double max = 0;
				int totalDataPoints = 0;
				chartTypeHelper.GetAxisData(this, seriesDrawingList, startDataPoint, endDataPoint, out min, out max, out totalDataPoints);
				this.totalDataPoints = totalDataPoints;
				maxAxisValueCalculated = max;
				minAxisValueCalculated = min;

				// With no data the axis falls back to 10 points and a maximum of 10.
				if (0 == totalDataPoints)
				{
					this.totalDataPoints = 10;
					maxAxisValueCalculated = 10;
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Prepare the axis for drawing
		/// </summary>
		/// <param name="rect"></param>
		public override void PrepareAxisCoordinateSystem(Rectangle rect)
		{
			try
			{
				
				// Extents must be set before the range and interval so that later transforms use
				// the current origin and radius.
				SetWorldExtents(rect);

				// Set up axis coordinate system.
				switch (AxisScale)
				{
					case AxisScaleType.ZeroOrigin:
						activeMaxValue = maxAxisValueCalculated;
						// Zero origin pulls a positive minimum down to 0, while a negative minimum
						// stays as it is.
						if (minAxisValueCalculated > 0)
						{
							activeMinValue = 0;
						}
						else
						{
							activeMinValue = minAxisValueCalculated;
						}
						break;
					case AxisScaleType.UserDefined:
						// A user range is only used when max is above min; the default of 0 and 0
						// falls back to the data range.
						if (propUserMaxValue > propUserMinValue)
						{
							activeMaxValue = propUserMaxValue;
							activeMinValue = propUserMinValue;
						}
						else
						{
							activeMaxValue = maxAxisValueCalculated;
							activeMinValue = minAxisValueCalculated;
						}
						break;
					case AxisScaleType.BestFit:
						activeMaxValue = maxAxisValueCalculated;
						activeMinValue = minAxisValueCalculated;
						break;
				}

				// The interval is recalculated on every prepare, so changes to the units take
				// effect.
				CalculateIntervalSpan();
			}
			catch (Exception)
			{
			}
		}


		/// <summary>
		/// Centres a square extent in rect. A 200 by 100 rect at (0,0) gives origin (100,50),
		/// radius 50 and extent (50,0,100,100).
		/// </summary>
		public virtual void SetWorldExtents(Rectangle rect)
		{
			// Now I have plot and axis area.  The axis area is the smallest of the two, so use it 
			// to calculate my bounds.
			// First, in CoordinatePointF units, find the Middle point of the rectangle, it will be the origin.
			originWorldPoint.X = rect.X + (int)(rect.Width / 2);
			originWorldPoint.Y = rect.Y + (int)(rect.Height / 2);

			// find a possible radius of the rect in CoordinatePointF units.

			// The smallest is the radius 
			int minRadius = System.Math.Min(rect.Width, rect.Height);
			axisRadius = (int)(minRadius / 2);

			// Create possible worldExtent by taking axisRadius as the width and height, and taking the origin, dislocating it
			// an axisRadius in both the x and y direction.

			worldExtent.X = (int)(originWorldPoint.X - axisRadius);
			worldExtent.Y = (int)(originWorldPoint.Y - axisRadius);
			worldExtent.Width = axisRadius * 2;
			worldExtent.Height = axisRadius * 2;
		}

		public virtual float GetHitTestOffset()
		{
			return hitTestOffset;
		}

		/// <summary>
		/// Gets the interval span for this axis.
		/// </summary>
		/// <returns></returns>
		public virtual double GetTickIntervalSpan()
		{
			return intervalSpan;
		}

		public PointF GetCenterPoint()
		{
			return originWorldPoint;
		}

		/// <summary>
		/// calculates the interval span for this axis
		/// </summary>
		public virtual void CalculateIntervalSpan()
		{
			// A zero interval means automatic: 90 degrees, or pi / 2 (about 1.5708) in radians.
			if (0 == propMajorTickInterval)
			{
				intervalSpan = 90;			// arbitrary tick interval for default.

				if (propAngularUnits == AngularUnits.Radians)
				{
					intervalSpan = (float)(intervalSpan * 2 * Math.PI / 360);
				}
			}
			else
			{
				intervalSpan = propMajorTickInterval;
			}
		}
		

		/// <summary>
		/// Get label of specified major tick
		/// </summary>
		/// <param name="val"></param>
		/// <returns></returns>
		public string GetLabel(double val)
		{
			string label = "";

			// Do we have a user defined label.
			object userLabel = GetUserLabel(val);
			// Null means no user label; an empty user label also falls through to the default
			// text.
			if (userLabel != null)
			{
				// null is our sentinal value, meaning the user never touched this value
				label = userLabel.ToString();
				// BlankString is only valid here if specifically set by the user.
				if (label.Length > 0)
					return label;
				// else we will do the default behavior for the label below, as if nothing happened.
			}

			label = base.GetLabel( val );

			// The unit suffix is only added to default labels, never to user labels.
			if (propAngularUnits == AngularUnits.Radians)
				label += " radians";
			else
				label += "°";

			return label;
		}

		#region XML Serialization
		/// <summary>
		/// Serializes the AxisAngular Axis properties to an XML file.
		/// </summary>
		/// <param name="writer">A System.Xml.XmlTextWriter for writing to the command file.</param>
		/// <param name="flags">A flags enum used for determining what data to include in the command file.</param>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// write all AxisAngular properties.
				base.SerializeToElement (writer, flags);

				writer.WriteElementString("axisScale", AxisScale.ToString());
				writer.WriteElementString("startPosition", StartPosition.ToString());
				writer.WriteElementString("rotationDirection", RotationDirection.ToString());
				writer.WriteElementString("angularUnits", AngularUnits.ToString() );
				writer.WriteElementString("degreesPerRevolution", DegreesPerRevolution.ToString(System.Globalization.CultureInfo.InvariantCulture) );
				writer.WriteElementString("minAxisValueUser", MinAxisValueUser.ToString(System.Globalization.CultureInfo.InvariantCulture) );
				writer.WriteElementString("maxAxisValueUser", MaxAxisValueUser.ToString(System.Globalization.CultureInfo.InvariantCulture) );
				writer.WriteElementString("majorTickInterval", MajorTickInterval.ToString(System.Globalization.CultureInfo.InvariantCulture) );
				writer.WriteElementString("minorTicks", MinorTicks.ToString() );
				writer.WriteElementString("tickDrawStyle", TickDrawStyle.ToString() );
				writer.WriteElementString("tickMode", TickMode.ToString() );
				writer.WriteElementString("tickSize", TickSize.ToString() );
			}
			catch(Exception)
			{
			}
		}
		
		/// <summary>
		/// Deserializes the AxisAngular Axis properties from an XML file.
		/// </summary>
		/// <param name="reader">A System.Xml.XmlTextReader to receive command file access for this AxisAngular.</param>
		/// <param name="flags">A flags enum used when determining how to deserialize from the file.</param>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				// read all AxisAngular properties.
				base.SerializeFromElement(reader, flags);
				// Enum names are parsed without regard to case, matching the names written by
				// ToString.
				AxisScale = (AxisScaleType)Enum.Parse(typeof(AxisScaleType), reader.ReadElementString("axisScale"), true);
				StartPosition = (PolarAxisPositionType)Enum.Parse(typeof(PolarAxisPositionType), reader.ReadElementString("startPosition"), true);
				RotationDirection = (RotationDirection)Enum.Parse(typeof(RotationDirection), reader.ReadElementString("rotationDirection"), true);
				AngularUnits = (AngularUnits)Enum.Parse(typeof(AngularUnits), reader.ReadElementString("angularUnits"), true);
				// Goes through the setter, so a zero or negative value in a template is ignored.
				DegreesPerRevolution = (float)ReadNumber(reader.ReadElementString("degreesPerRevolution"));
				MinAxisValueUser = ReadNumber(reader.ReadElementString("minAxisValueUser"));
				MaxAxisValueUser = ReadNumber(reader.ReadElementString("maxAxisValueUser"));
				MajorTickInterval = ReadNumber(reader.ReadElementString("majorTickInterval"));
				MinorTicks = System.Convert.ToInt32(reader.ReadElementString("minorTicks"));
				TickDrawStyle = (TickDrawStyle)Enum.Parse(typeof(TickDrawStyle), reader.ReadElementString("tickDrawStyle"), true);
				TickMode = (TickMode)Enum.Parse(typeof(TickMode), reader.ReadElementString("tickMode"), true);
				TickSize = System.Convert.ToInt32(reader.ReadElementString("tickSize"));
			}
			catch(Exception)
			{
			}

		}
		#endregion

		public override string ToString()
		{
			return "AxisAngular";
		}
	}
}
