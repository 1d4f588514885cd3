/*
 * Maps data values to pixel positions along one side of a rectangle for a two-dimensional chart
 * axis, and builds the axis line, grid and optional origin line drawing objects for it.
 * PrepareAxisCoordinateSystem must run first: it takes the pixel extents from the rectangle, picks
 * the active value range from the scale type, and derives transformRatio and intervalSpan. The
 * Transform* methods read those shared fields to turn values into pixels, and TransformToValue
 * turns pixels back into values. Vertical axes measure from the bottom extent upward. Label
 * alignment is recomputed from orientation, AxisPosition and label rotation whenever any of these
 * changes. Position, origin-line, tick and user date settings are written to and read from an XML
 * template in a fixed element order.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Web.UI;
using System.Xml;
using SolvoTro.IxsaVex.Utility;

namespace SolvoTro.IxsaVex.Charting
{
	// Axis2DLinear
	//
	// This class serves the base class for linear axis implementations in 2D space.
	// It maintains the display of gridlines and axis lines while also handling the
	// alignment of labels.
	[ TypeConverterAttribute( typeof( AxisConverter ) ) ]
	[ BrowsableAttribute( true ) ]
	[ DescriptionAttribute( "Expand to see Axis properties" ) ]
	public class Axis2DLinear : AxisLinear 
	{
		// Axis properties
		AxisPositionType	axisPosition			= AxisPositionType.Variable;
		/// <summary>
		/// Read only by GenerateDependantAxisDrawingObject, which also needs a non-Variable
		/// position and a dependent axis range that strictly spans zero before it adds the origin
		/// line.
		/// </summary>
		bool				displayOriginLine		= false;
		/// <summary>
		/// The constructor subscribes to this instance's change events, so the Line returned by
		/// OriginLine must be edited in place rather than replaced.
		/// </summary>
		Line				propOriginLine			= new Line();
        TickDrawStyle tickDrawStyle = TickDrawStyle.ThroughAxis;

		// members used internal to control chart rendering
		internal bool		propReverseValueDirection = false;
		/// <summary>
		/// Pixel length of one major tick interval, or of one value unit when MajorTickInterval is
		/// 0. In log mode it is the pixel length of one decade, and the log transforms multiply by
		/// it directly.
		/// </summary>
		float				intervalSpan			= 0.0f;
		/// <summary>
		/// Pixel bounds along the axis direction: rect.X to rect.Right when horizontal, rect.Y to
		/// rect.Bottom when vertical. Set by SetWorldExtents.
		/// </summary>
		internal float		minWorldExtent			= 0.0f;
		internal float		maxWorldExtent			= 0.0f;
		/// <summary>
		/// Pixels per value unit. For example, extents 50..450 over an active range of 0..100 give
		/// 400 / 100 = 4.
		/// </summary>
		internal float		transformRatio			= 0.0f;
		/// <summary>
		/// Decides whether X or Y extents are used, which transform path runs, and which label
		/// alignment table applies.
		/// </summary>
		internal bool		isHorizontal			= true;

		// hit tester variables
		float				hitTestOffset			= 10.0f;

		/// <summary>
		/// The setter reapplies label alignment before firing the layout event, so layout sees the
		/// new alignment.
		/// </summary>
		[ DescriptionAttribute( "Determines where and how the axis will display on the chart." ) ]
		[ NotifyParentPropertyAttribute( true ) ]
		public virtual AxisPositionType AxisPosition
		{
			get
			{
				return this.axisPosition;
			}
			set
			{
				this.axisPosition = value;
				AxisPositionChanged();

				FireRecalcLayoutEvent();
			}
		}
		/// <summary>
		/// The setter discards its value. The instance created in the constructor is the one that
		/// is edited through the getter, watched for changes and serialized.
		/// </summary>
		internal DateTimeExt propDateMinAxisValueUser;
		[ PersistenceModeAttribute( PersistenceMode.InnerProperty ) ]
		[ DescriptionAttribute( "Expand to see min date properties." ) ]
		[ DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Content ) ]
		[ NotifyParentPropertyAttribute( true ) ]
		public DateTimeExt DateMinAxisValueUser
		{
			set
			{
			}
			get
			{
				return propDateMinAxisValueUser;
			}
		}
		internal DateTimeExt propDateMaxAxisValueUser;
		[ PersistenceModeAttribute( PersistenceMode.InnerProperty ) ]
		[ DescriptionAttribute( "Expand to see max date properties." ) ]
		[ DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Content ) ]
		[ NotifyParentPropertyAttribute( true ) ]
		public DateTimeExt DateMaxAxisValueUser
		{
			set
			{
			}
			get
			{
				return propDateMaxAxisValueUser;
			}
		}

		// whether the optional origin line is displayed
		[ DefaultValueAttribute( false ) ]
		[ DescriptionAttribute( "Determines whether an optional line will display through the origin." ) ]
		[ NotifyParentPropertyAttribute( true ) ]
		public bool DisplayOriginLine
		{
			get
			{
				return this.displayOriginLine;
			}
			set
			{
				this.displayOriginLine = value;
				FireRecalcLayoutEvent();
			}
		}

		// Line object corresponding to origin
		[ BrowsableAttribute( true ) ]
		[ ReadOnlyAttribute( true ) ]
		[ DescriptionAttribute( "Expand to see line properties for displaying the optional origin line." ) ]
		[ PersistenceModeAttribute( PersistenceMode.InnerProperty ) ]
		[ DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Content ) ]
		[ NotifyParentPropertyAttribute( true ) ]
		public Line OriginLine
		{
			get
			{
				return this.propOriginLine;
			}
		}

        /// <summary>
        /// Unlike AxisPosition, this only fires a changed event and does not request a layout
        /// recalculation.
        /// </summary>
        [DefaultValueAttribute(SolvoTro.IxsaVex.Charting.TickDrawStyle.ThroughAxis)]
        [DescriptionAttribute("Determines how the tick marks draw when turned on.")]
        [NotifyParentPropertyAttribute(true)]
        public TickDrawStyle TickDrawStyle
        {
            set
            {
                this.tickDrawStyle = value;
                FireChangedEvent();
            }
            get
            {
                return this.tickDrawStyle;
            }
        }

		/// <summary>
		/// Read only by TransformPointVertical for gap-aligned category axes.
		/// </summary>
		[ BrowsableAttribute( false ) ]
		[ DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Hidden ) ]
		public bool ReverseValueDirection
		{
			get
			{
				return propReverseValueDirection;
			}
			set
			{
				propReverseValueDirection = value;
			}
		}

		/// <summary>
		/// Assignments are ignored. The value comes only from CalculateIntervalSpan.
		/// </summary>
		[ BrowsableAttribute( false ) ]
		[ DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Hidden ) ]
		public float IntervalSpan
		{
			get
			{
				return this.intervalSpan;
			}
			set
			{
			}
		}

		// constructor
		public Axis2DLinear() : base()
		{
			// Creates the user date objects and routes their change events, plus the origin
			// line's, to PropertyChangedHandler. The finalizer removes the same three
			// subscriptions.
			this.propDateMaxAxisValueUser = new DateTimeExt();
			this.propDateMinAxisValueUser = new DateTimeExt();
			this.propDateMaxAxisValueUser.PropertyChangedEvent				+= new PropertyObject.PropertyChangedEventHandler( this.PropertyChangedHandler );
			this.propDateMinAxisValueUser.PropertyChangedEvent				+= new PropertyObject.PropertyChangedEventHandler( this.PropertyChangedHandler );
			this.propOriginLine.PropertyChangedEvent						+= new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		~Axis2DLinear()
		{
			this.propDateMaxAxisValueUser.PropertyChangedEvent				-= new PropertyObject.PropertyChangedEventHandler( this.PropertyChangedHandler );
			this.propDateMinAxisValueUser.PropertyChangedEvent				-= new PropertyObject.PropertyChangedEventHandler( this.PropertyChangedHandler );
			this.propOriginLine.PropertyChangedEvent						-= new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		// get the calculated axis max and min values
		internal float GetMaxWorldExtent()
		{
			return this.maxWorldExtent;
		}
		internal float GetMinWorldExtent()
		{
			return this.minWorldExtent;
		}

		// set the coordinate system based on the output rectangle
		public override void PrepareAxisCoordinateSystem(Rectangle rect) 
		{
			// Any exception is swallowed, so the active range, ratio and span may keep values from
			// an earlier call.
			try
			{
				// best fit min, start of all calculations, also the default start for log axis display
				this.SetWorldExtents( rect );

				// A local copy lets the date checks fall back to BestFit without changing the
				// AxisScale property itself.
				AxisScaleType scaleType = this.AxisScale;

				// check for invalid conditions that should revert us back to AxisScaleType.BestFit
				if( ( AxisMode.Date == this.AxisMode ) )
				{
					if( AxisScaleType.None == scaleType )
					{
						scaleType = AxisScaleType.BestFit;
					}

					else if( AxisScaleType.UserDefined == scaleType )
					{
						// check to see if we have valid user date data, if not use best fit
						if( ( 0 == DateMaxAxisValueUser.Date.Ticks ) || ( 0 == DateMinAxisValueUser.Date.Ticks ) )
						{
							scaleType = AxisScaleType.BestFit;
						}
						else
						{
							System.DateTime minData = new System.DateTime( this.DateMinAxisValueUser.Date.Ticks );
							long min = this.DateMinAxisValueUser.Time.Ticks;
							minData = minData.AddTicks( min );

							System.DateTime maxData = new System.DateTime( this.DateMaxAxisValueUser.Date.Ticks );
							long max = this.DateMaxAxisValueUser.Time.Ticks;
							maxData = maxData.AddTicks( max );

							// An empty or inverted date range (max at or before min) falls back to
							// BestFit.
							if( maxData <= minData )
							{
								scaleType = AxisScaleType.BestFit;
							}
						}
					}
				}

				// determine the actual min and max we want to deal with
				switch( scaleType )
				{
					// Example: a calculated range of 5..80 becomes 0..80, and -20..-5 becomes
					// -20..0. A range of -10..40 already contains zero and stays the same. Scale
					// types not listed in this switch, such as None outside date mode, leave the
					// active range unchanged.
					case AxisScaleType.ZeroOrigin:
						this.activeMaxValue = this.maxAxisValueCalculated;
						if( this.maxAxisValueCalculated < 0.0 )
						{
							this.activeMaxValue = 0.0;
						}
						if( minAxisValueCalculated > 0.0 )
						{
							this.activeMinValue = 0.0;
						}
						else
						{
							this.activeMinValue = this.minAxisValueCalculated;
						}
						break;
					case AxisScaleType.UserDefined:
						if( AxisMode.Date == this.AxisMode )
						{
							System.DateTime minData = new System.DateTime( this.DateMinAxisValueUser.Date.Ticks );
							long min = this.DateMinAxisValueUser.Time.Ticks;
							minData = minData.AddTicks( min );

							System.DateTime maxData = new System.DateTime( this.DateMaxAxisValueUser.Date.Ticks );
							long max = this.DateMaxAxisValueUser.Time.Ticks;
							maxData = maxData.AddTicks( max );

							// Date ranges are held as raw tick counts, so transformRatio for date
							// axes is in pixels per tick.
							this.activeMinValue = (double)minData.Ticks;
							this.activeMaxValue = (double)maxData.Ticks;
						}
						else
						{
							// A numeric user range is used only when max is strictly greater than
							// min. Otherwise the calculated range is used.
							if( this.userMaxValue > this.userMinValue )
							{
								this.activeMaxValue	= this.userMaxValue;
								this.activeMinValue	= this.userMinValue;
							}
							else
							{
								this.activeMaxValue = this.maxAxisValueCalculated;
								this.activeMinValue = this.minAxisValueCalculated;
							}
						}
						break;
					case AxisScaleType.BestFit:
						this.activeMaxValue		= this.maxAxisValueCalculated;
						this.activeMinValue		= this.minAxisValueCalculated;
						break;
				}
				// The range is widened outward to whole powers of ten. Example: max 350 gives
				// Log10 of 2.54, ceiling 3, so 1000; min 7 gives Log10 of 0.85, floor 0, so 1. A
				// non-positive max becomes 100 and a non-positive min becomes 1.
				if( AxisMode.ValueLog == this.AxisMode )
				{
					// Value log axis requires special handling as we need to round up and down to the next major tick
					if( 0.0 >= activeMaxValue )
					{
						activeMaxValue = 100.0;
					}
					else
					{
						double tempTransform = Math.Log10( activeMaxValue );
						tempTransform = Math.Ceiling( tempTransform );
						activeMaxValue = Math.Pow( 10, tempTransform );
					}
					if( 0.0 >= activeMinValue )
					{
						activeMinValue = 1.0;
					}
					else
					{
						double tempTransform = Math.Log10( activeMinValue );
						tempTransform = Math.Floor( tempTransform );
						activeMinValue = Math.Pow( 10, tempTransform );
					}
				}

				// determine the working transform ratio
				this.transformRatio = (float)(this.maxWorldExtent - this.minWorldExtent) / (float)(this.activeMaxValue - this.activeMinValue);

				// setup the interval range
				this.CalculateIntervalSpan();
			}
			catch( Exception )
			{
				// catch all thrown exceptions to reduce chances of Draw method from failing
			}
		}

		/// <summary>
		/// Callers must set isHorizontal before this runs. The extents keep the previous
		/// orientation's edges until the next call.
		/// </summary>
		public virtual void SetWorldExtents(Rectangle rect) 
		{
			// set the maximum sizing extent values of the chart we need to visualize ourselves within
			if( true == isHorizontal )
			{
				this.minWorldExtent	= (float)rect.X;
				this.maxWorldExtent	= (float)rect.Right;
			}
			else
			{
				this.minWorldExtent	= (float)rect.Y;
				this.maxWorldExtent	= (float)rect.Bottom;
			}
		}

		// get the hit test offset for hit testing
		public virtual float GetHitTestOffset()
		{
			// Half the height (or width) of the hit rectangle built around the axis line in
			// GenerateDependantAxisDrawingObject.
			return this.hitTestOffset;
		}

		// get the range of the minor and major ticks
		public virtual float GetTickIntervalSpan()
		{
			return this.intervalSpan;
		}

		// determine the the range of an interval in pixels given the about of value range that will visually scale across it
		public virtual void CalculateIntervalSpan()
		{
			// Example for a linear axis: with a ratio of 4 and MajorTickInterval 10, the span is
			// |TransformPoint(10) − TransformPoint(0)| = 40 pixels. Abs keeps it positive on
			// vertical axes, where larger values map to smaller Y. A gap-aligned category axis
			// adds the same half-span offset to both transformed points, so the offset cancels in
			// the difference.
			if( AxisMode.ValueLog != this.AxisMode )
			{
				this.intervalSpan = 0.0f;

				// no ticks at all, so just use what ever is in out current scaling factor
				if( 0.0 == MajorTickInterval )
				{
					this.intervalSpan = Math.Abs( TransformPoint( 1.0 ) - TransformPoint( 0.0 ) );
				}
				else
				{
					this.intervalSpan	= Math.Abs( TransformPoint( MajorTickInterval ) - TransformPoint( 0.0 ) );
				}
			}
			else
			{
				// The count of whole decades is truncated to an int and is at least 1. Example:
				// 1..1000 gives 3 decades, so a 400-pixel axis gets about 133.3 pixels per decade.
				int ticks = (int)( Math.Log10( this.activeMaxValue ) - Math.Log10( this.activeMinValue ) );
				if( ticks < 1 )
				{
					ticks = 1;
				}
				this.intervalSpan = (float)( this.maxWorldExtent - this.minWorldExtent ) / (float)ticks;
			}
		}

		// returns a flag indicating the direction the axis is drawn
		public bool IsAxisHorizontal()
		{
			return this.isHorizontal;
		}

		// control the direction of the axis
		public void SetAxisHorizontal( bool horz )
		{
			// Only label alignment is refreshed here. The world extents follow the new orientation
			// after the next PrepareAxisCoordinateSystem call.
			this.isHorizontal = horz;
			AxisPositionChanged();
		}

		// notifies us when the position of the axis has changed on the chart
		public virtual void AxisPositionChanged()
		{
			// Angles of exactly 0, 90, 180 or 270 center the label on one axis. Angles strictly
			// inside a quadrant get a corner alignment. Any other angle, such as a negative value
			// or 360 and above, matches no branch and leaves the alignment as it was. Variable is
			// treated like Left and Bottom, and Right and Top use the mirrored table.
			if( true == isHorizontal )
			{
				switch( AxisPosition )
				{
					case AxisPositionType.Variable:
					case AxisPositionType.Left:
					case AxisPositionType.Bottom:
						if( 0.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Center;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( 90.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Center;
						}
						else if( 180.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Center;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( 270.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Center;
						}
						else if( this.LabelProperties.RotateAngle > 0.0f && LabelProperties.RotateAngle < 90.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( this.LabelProperties.RotateAngle > 90.0f && LabelProperties.RotateAngle < 180.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( this.LabelProperties.RotateAngle > 180.0f && LabelProperties.RotateAngle < 270.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( this.LabelProperties.RotateAngle > 270.0f && LabelProperties.RotateAngle < 360.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						break;
					case AxisPositionType.Right:
					case AxisPositionType.Top:
						if( 0.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Center;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( 90.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Center;
						}
						else if( 180.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Center;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( 270.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Center;
						}
						else if( this.LabelProperties.RotateAngle > 0.0f && LabelProperties.RotateAngle < 90.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( this.LabelProperties.RotateAngle > 90.0f && LabelProperties.RotateAngle < 180.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( this.LabelProperties.RotateAngle > 180.0f && LabelProperties.RotateAngle < 270.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( this.LabelProperties.RotateAngle > 270.0f && LabelProperties.RotateAngle < 360.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						break;
				}
			}
			else
			{
				// Any matching angle branch below overwrites this, so it only takes effect when
				// the angle falls outside every branch.
				this.LabelProperties.VerticalAlignment = StringAlignment.Center;
				switch( AxisPosition )
				{
					case AxisPositionType.Variable:
					case AxisPositionType.Left:
					case AxisPositionType.Bottom:
						if( 0.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Center;
						}
						else if( 90.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Center;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( 180.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Center;
						}
						else if( 270.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Center;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( this.LabelProperties.RotateAngle > 0.0f && LabelProperties.RotateAngle < 90.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( this.LabelProperties.RotateAngle > 90.0f && LabelProperties.RotateAngle < 180.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( this.LabelProperties.RotateAngle > 180.0f && LabelProperties.RotateAngle < 270.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( this.LabelProperties.RotateAngle > 270.0f && LabelProperties.RotateAngle < 360.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						break;
					case AxisPositionType.Right:
					case AxisPositionType.Top:
						if( 0.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Center;
						}
						else if( 90.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Center;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( 180.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Center;
						}
						else if( 270.0f == this.LabelProperties.RotateAngle )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Center;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( this.LabelProperties.RotateAngle > 0.0f && LabelProperties.RotateAngle < 90.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( this.LabelProperties.RotateAngle > 90.0f && LabelProperties.RotateAngle < 180.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Far;
						}
						else if( this.LabelProperties.RotateAngle > 180.0f && LabelProperties.RotateAngle < 270.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Far;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						else if( this.LabelProperties.RotateAngle > 270.0f && LabelProperties.RotateAngle < 360.0f )
						{
							LabelProperties.HorizontalAlignment = StringAlignment.Near;
							LabelProperties.VerticalAlignment = StringAlignment.Near;
						}
						break;
				}
			}
		}

		// convert a point on the axis to a point on the chart
		public override float TransformPoint(double point)
		{
			// This is the path used for plotting. A gap-aligned category axis is shifted half a
			// tick span so that points sit in the middle of their slots.
			if( true == isHorizontal )
			{
				return TransformPointHorizontal( point );
			}
			else
			{
				return TransformPointVertical( point );
			}
		}
		/// <summary>
		/// Skips the half-slot category shift. Used for the origin line and zero-location
		/// placement, which must match exact value positions.
		/// </summary>
		public float TransformPointNoGapAlign( double point )
		{
			if( true == isHorizontal )
			{
				return TransformPointNoGapAlignHorizontal( point );
			}
			else
			{
				return TransformPointNoGapAlignVertical( point );
			}
		}
		public float TransformPointHorizontal(double point)
		{
			// convert point into horizontal drawing coordinates
			if( AxisMode.Category == this.AxisMode && IsGapAligned )
			{
				// Example: active min 0, ratio 40, minWorldExtent 50 and span 40 put category 0 at
				// 50 + 20 = 70, the center of its first slot.
				return (float)( ( point - activeMinValue ) * transformRatio + minWorldExtent ) + GetTickIntervalSpan() / 2;
			}
			else if( AxisMode.ValueLog == this.AxisMode )
			{
				return TransformPointLogHorizontal( point );
			}
			return TransformPointNoGapAlignHorizontal( point );
		}
        public float TransformPointNoGapAlignHorizontal(double point)
		{
			if( AxisMode.ValueLog == this.AxisMode )
			{
				return TransformPointLogHorizontal( point );
			}
			// Example: value 25 with active min 0, ratio 4 and minWorldExtent 50 maps to 25 × 4 +
			// 50 = 150.
			return (float)( ( point - activeMinValue ) * transformRatio ) + minWorldExtent;
		}
		public float TransformPointLogHorizontal(double point)
		{
			// Counts decades above the active min and scales by pixels per decade. Example: min 1,
			// span 100 and value 100 give 2 × 100 + 50 = 250. Values of zero or below have no
			// finite Log10.
			return (float)( ( Math.Log10( point ) - Math.Log10( activeMinValue ) ) * intervalSpan ) + minWorldExtent;
		}
		public float TransformPointVertical(double point)
		{
			if( AxisMode.Category == this.AxisMode && true == IsGapAligned )
			{
				if( false == propReverseValueDirection )
				{
					// Measured upward from the bottom extent and moved up by half a slot. The
					// reversed branch instead measures from activeMaxValue and adds the half span.
					return (float)( maxWorldExtent - ( point - activeMinValue ) * transformRatio ) - GetTickIntervalSpan() / 2;
				}
				else
				{
					return (float)( maxWorldExtent - ( activeMaxValue - point ) * transformRatio ) + GetTickIntervalSpan() / 2;
				}
			}
			else if( AxisMode.ValueLog == this.AxisMode )
			{
				return TransformPointLogVertical( point );
			}
			
			return TransformPointNoGapAlignVertical( point );
		}
		public float TransformPointNoGapAlignVertical(double point)
		{
			if( AxisMode.ValueLog == this.AxisMode )
			{
				return TransformPointLogVertical( point );
			}
			// Y grows downward, so the value offset is subtracted from the bottom extent. Example:
			// bottom 450, ratio 4 and value 25 give 450 − 100 = 350.
			return (float)maxWorldExtent - (float)( point - activeMinValue ) * transformRatio;
		}
		public float TransformPointLogVertical(double point)
		{
			// The log form of the vertical mapping: decades above the min times the span, measured
			// up from the bottom extent.
			return (float)maxWorldExtent - (float)( ( Math.Log10( point ) - Math.Log10( activeMinValue ) ) * intervalSpan );
		}

		// convert a point on the chart to a value on the axis
		public override double TransformToValue(Point point)
		{
			// Inverts the non-gap-aligned transforms only, so the half-slot category shift is not
			// removed. Example: X 150 with min 0, minWorldExtent 50 and ratio 4 gives 0 + 100 / 4
			// = 25. In log mode, X 250 with min 1 and span 100 gives 10^(0 + 2) = 100.
			double retVal = 0.0;
			if( true == isHorizontal )
			{
				if( AxisMode.ValueLog == this.AxisMode )
				{
					retVal = Math.Pow( 10.0, Math.Log10( activeMinValue ) + (double)(point.X - minWorldExtent) / (double)intervalSpan );
				}
				else
				{
					retVal = activeMinValue + (double)(point.X - minWorldExtent) / (double)transformRatio;
				}
			}
			else
			{
				// subtract from maxWorldExtent because we are working from the bottom-up
				if( AxisMode.ValueLog == this.AxisMode )
				{
					retVal = Math.Pow( 10.0, Math.Log10( activeMinValue ) + (double)(maxWorldExtent - point.Y ) / (double)intervalSpan );
				}
				else
				{
					retVal = activeMinValue + (double)(maxWorldExtent - point.Y) / (double)transformRatio;
				}
			}
			return retVal;
		}

		// produce the drawing objects
		protected void GenerateDependantAxisDrawingObject(Axis2DLinear axisDependant, ArrayList visualGridObjList, ArrayList visualAxisList)
		{
			// Stays null if anything fails before the visual is built, so nothing is added. If a
			// later step throws, the visual already built is still added below.
			AxisVisualLinear draw = null;

			// cache off dependent axis world extents
			float minDependent = axisDependant.minWorldExtent;
			float maxDependent = axisDependant.maxWorldExtent;

			try
			{
				// first determine if we are responsible for producing the axis for this chart, get reference point
				float zeroLocation = GetDependantAxisZeroLocation( axisDependant );

				// next generate the axis lines, pass them to the drawing object to make them bigger in 1 direction
				PointF p1;
				PointF p2;
				if( true == isHorizontal)
				{
					// A horizontal axis line spans this axis's own X extents at the dependent
					// axis's Y position. Vertical axes swap the roles of X and Y.
					p1 = new PointF( this.minWorldExtent, zeroLocation );
					p2 = new PointF( this.maxWorldExtent, zeroLocation );
				}
				else
				{
					p1 = new PointF( zeroLocation, this.minWorldExtent );
					p2 = new PointF( zeroLocation, this.maxWorldExtent );
				}

				RectangleF hitTestRect;
				if( true == isHorizontal )
				{
					// The hit rectangle pads the line by hitTestOffset on each side. Its width and
					// height arguments are the line length and twice the offset.
					hitTestRect = new RectangleF( p1.X, p1.Y - GetHitTestOffset(), p2.X - p1.X, 2 * GetHitTestOffset() );
				}
				else
				{
					// Example: p1 (80, 20) and p2 (80, 420) with offset 10 give a rectangle at
					// (70, 20) that is 20 wide and 400 high.
					hitTestRect = new RectangleF( p1.X - GetHitTestOffset(), p1.Y, 2 * GetHitTestOffset(), p2.Y - p1.Y );
				}
				draw = new AxisVisualLinear( this, p1, p2, hitTestRect );

				// we are also responsible for drawing the grid based on our selected axis values, and directions
				// generate grid lines, pass them to the drawing object to make them bigger in 1 direction
				GridLinear gridLine = new GridLinear( this, p1, p2, minDependent, maxDependent );
				// Inserted at index 0, so the grid comes ahead of any objects already in the list.
				visualGridObjList.Insert( 0, gridLine );

				// now draw our axis optional origin line
                if (AxisPositionType.Variable != this.AxisPosition && DisplayOriginLine &&
					axisDependant.GetActiveMinValue() < 0.0 && axisDependant.GetActiveMaxValue() > 0.0 )
				{
					if( true == isHorizontal )
					{
						// we would convert it to a point in space, but we know x is equal to 0.0 so just feed the conversion results back in to override the Y value
						p1.Y = axisDependant.TransformPointNoGapAlign( 0.0 );
						p2.Y = p1.Y;
					}
					else
					{
						p1.X = axisDependant.TransformPointNoGapAlign( 0.0 );
						p2.X = p1.X;
					}
					draw.DisplayOriginLine( p1, p2 );
				}
			}
			catch( Exception )
			{
				// catch all thrown exceptions to reduce chances of Draw method from failing
			}

			if( null != draw )
			{
				visualAxisList.Add( draw );
			}
		}
		/// <summary>
		/// Returns a pixel along the dependent axis. Exceptions yield 0.
		/// </summary>
		protected float GetDependantAxisZeroLocation( Axis2DLinear axisDependant )
		{
			float zeroLocation = 0.0f;

			try
			{
				if( true == isHorizontal )
				{
					// A horizontal axis sits on a vertical dependent axis, whose max extent is its
					// bottom pixel. Bottom and Left use the bottom, Right and Top use the top.
					// Variable sits at the dependent zero unless the dependent min is above zero,
					// in which case it uses the bottom.
					switch( AxisPosition )
					{
						case AxisPositionType.Variable:
							if( axisDependant.GetActiveMinValue() > 0.0 )
							{
								zeroLocation = axisDependant.GetMaxWorldExtent();
							}
							else
							{
								zeroLocation = axisDependant.TransformPointNoGapAlign( 0.0 );
							}
							break;
						case AxisPositionType.Left:
						case AxisPositionType.Bottom:
							zeroLocation = axisDependant.GetMaxWorldExtent();
							break;
						case AxisPositionType.Right:
						case AxisPositionType.Top:
							zeroLocation = axisDependant.GetMinWorldExtent();
							break;
					}
				}
				else
				{
					// For a vertical axis, the dependent axis is horizontal, so its min extent is
					// the left edge. Variable uses the left edge when the dependent min is above
					// zero, and otherwise the pixel of the dependent zero.
					switch( AxisPosition )
					{
						case AxisPositionType.Variable:
							if( axisDependant.GetActiveMinValue() > 0.0 )
							{
								zeroLocation = axisDependant.GetMinWorldExtent();
							}
							else
							{
								zeroLocation = axisDependant.TransformPointNoGapAlign( 0.0 );
							}
							break;
						case AxisPositionType.Left:
						case AxisPositionType.Bottom:
							zeroLocation = axisDependant.GetMinWorldExtent();
							break;
						case AxisPositionType.Right:
						case AxisPositionType.Top:
							zeroLocation = axisDependant.GetMaxWorldExtent();
							break;
					}
				}
			}
			catch( Exception )
			{
				// catch all thrown exceptions to reduce chances of Draw method from failing
			}
			return zeroLocation;
		}

		// handle text painter changes
		public override void TextPainterPropsChanged()
		{
			// Text settings such as the rotation angle feed the alignment table, so it is rebuilt
			// here.
			AxisPositionChanged();
		}

        // used for serialization
        // serialize data into the XML template
        protected override void SerializeToElement( XmlTextWriter writer, TemplateFlags flags )
        {
            // Elements are written in the same fixed order that SerializeFromElement reads them
            // with ReadElementString, so the two methods must change together. An exception stops
            // writing midway with no error reported.
            try
            {
                base.SerializeToElement( writer, flags );
                XmlHelper.WriteElementString( writer, "axisPosition", Enum.GetName( typeof( AxisPositionType ), this.AxisPosition ) );
                XmlHelper.WriteElementString( writer, "displayOriginLine", this.DisplayOriginLine.ToString() );
                XmlHelper.WriteElementString( writer, "tickDrawStyle", Enum.GetName( typeof( TickDrawStyle ), this.TickDrawStyle ) );
                propDateMinAxisValueUser.SerializeToTemplate( writer, flags, "dateMinAxisValueUser" );
                propDateMaxAxisValueUser.SerializeToTemplate( writer, flags, "dateMaxAxisValueUser" );
                propOriginLine.SerializeToTemplate( writer, flags, "originLine" );
            }
            catch( Exception )
            {
            }
        }
        // handle to deserialization
        // deserialize the template into the object
        protected override void SerializeFromElement( XmlTextReader reader, TemplateFlags flags )
        {
            try
            {
                base.SerializeFromElement (reader, flags);
                // Names are parsed case-insensitively. Assigning through the properties fires
                // their layout or change events, and AxisPosition also reapplies label alignment.
                // A missing or out-of-order element throws, and that aborts the remaining reads
                // silently.
                this.AxisPosition = (AxisPositionType)System.Enum.Parse( typeof( AxisPositionType ), reader.ReadElementString( "axisPosition" ), true );
                this.DisplayOriginLine = Convert.ToBoolean( reader.ReadElementString( "displayOriginLine" ) );
                this.TickDrawStyle = (TickDrawStyle)System.Enum.Parse(typeof(TickDrawStyle), reader.ReadElementString("tickDrawStyle"), true);
                propDateMinAxisValueUser.SerializeFromTemplate( reader, flags, "dateMinAxisValueUser" );
                propDateMaxAxisValueUser.SerializeFromTemplate( reader, flags, "dateMaxAxisValueUser" );
                propOriginLine.SerializeFromTemplate( reader, flags, "originLine" );
            }
            catch( Exception )
            {
            }
        }
    }
}
