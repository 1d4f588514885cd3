using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;

namespace SolvoTro.IxsaVex.Charting
{
	// Axis3DLinear
	//
	// This class serves the base class for linear axis implementations in 3D space.
	// Since the 3D space is combined in the visualization, it must serve as a "dependant axis".
	[ BrowsableAttribute( true ) ]
	public class Axis3DLinear : AxisLinear 
	{   
		[ NotifyParentPropertyAttribute( true ) ]
		[ DefaultValueAttribute( 4 ) ]
		[ BrowsableAttribute( false ) ]
		public override int TickSize
		{
			set
			{
				this.tickSize = value;
			}
			get
			{
				return this.tickSize;
			}
		}
		[ NotifyParentPropertyAttribute( true ) ]
		[ DefaultValueAttribute( 0 ) ]
		[ BrowsableAttribute( false ) ]
		public override int MinorTicks
		{
			set
			{
				this.minorTicks = value;
			}
			get
			{
				return this.minorTicks;
			}
		}

		// constructor
		public Axis3DLinear() : base()
		{

		}

		// set the coordinate system based on the output rectangle
		public override void PrepareAxisCoordinateSystem(Rectangle rect) 
		{
			try
			{
				// get the settings for the axis
				AxisScaleType scaleType = this.AxisScale;

				// currently 3D axis do not support log or date scaling, fall back to linear
				if( AxisMode.ValueLog == this.AxisMode || AxisMode.Date == this.AxisMode )
				{
					this.AxisMode = AxisMode.ValueLinear;
				}

				// determine the actual min and max we want to deal with
				switch( scaleType )
				{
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
					// A valid user range here can only widen the range: the calculated data
					// extremes are never clipped. For example, user 0..50 with data max 80 gives
					// 0..80.
					case AxisScaleType.UserDefined:
						if( this.userMaxValue > this.userMinValue )
						{
							if( this.userMaxValue < this.maxAxisValueCalculated )
							{
								this.activeMaxValue = this.maxAxisValueCalculated;
							}
							else
							{
								this.activeMaxValue	= this.userMaxValue;
							}
							if( this.minAxisValueCalculated < this.userMinValue )
							{
								this.activeMinValue = this.minAxisValueCalculated;
							}
							else
							{
								this.activeMinValue	= this.userMinValue;
							}
						}
						else
						{
							this.activeMaxValue = this.maxAxisValueCalculated;
							this.activeMinValue = this.minAxisValueCalculated;
						}
						break;
					case AxisScaleType.BestFit:
						this.activeMaxValue		= this.maxAxisValueCalculated;
						this.activeMinValue		= this.minAxisValueCalculated;
						break;
				}
			}
			catch( Exception )
			{
				// catch all thrown exceptions to reduce chances of Draw method from failing
			}
		}
		/// <summary>
		/// A 3D axis serves as the dependent axis for every series.
		/// </summary>
		public override bool DoesSeriesBelongToAxis( SeriesDrawing seriesDrawing )
		{
			// since all series belong to us, always return true
			return true;
		}

		// produce drawing objects relative to the axis extents they were created well
		// since 3D axis do not have a positin relative to an axis, we do not follow the 
		// normal axis concept
		public override void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap)
		{
		}
	}
}
