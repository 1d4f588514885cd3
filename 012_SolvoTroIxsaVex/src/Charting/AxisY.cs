namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.Drawing.Design;
	using System.Security.Permissions;

	/// <summary>
	/// AxisY defines the primary Y axis for linear cartesian charts.
	/// </summary>
	public class AxisY : Axis2DLinear
	{
		/// <summary>
		/// Axis Y constructor.
		/// </summary>
		public AxisY()
		{
			// Far horizontal alignment places labels on the far side of a left-hand axis.
			LabelProperties.HorizontalAlignment  =	StringAlignment.Far ;
			LabelProperties.VerticalAlignment =	StringAlignment.Center ;
			isHorizontal=false;
		}

		#region overload methods
		/// <summary>
		/// Returns the type of SeriesComponent being represented by this axis.
		/// For example the SeriesComponent's that a Y axis uses are SeriesType.X
		/// </summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y ;
		}
		/// <summary>
		/// Used to inform the Axis to pay attenion to the given IDataAttributes object.
		/// This is an ACCEPT -- REJECT in that it assumes all are rejected except the one that it needs.
		/// </summary>
		/// <param name="seriesDrawing">The seriesDrawing being tested</param>
		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{

			// Every series not flagged for YPrime belongs to this axis.
			return !seriesDrawing.MapToYPrime ;
		}
		/// <summary>
		/// Call back method specifically for Axis objects.  This signifies those derived because the signature is a little
		/// different from the GenerateDrawingObjects method found in the parent classes.
		/// </summary>
		/// <param name="visualGridObjList">The list of objects to add the VisualGrid objects to created by this call</param>
		/// <param name="visualAxisList">The list of objects ot add the VisualAxis to create by this call</param>
		/// <param name="axisMap">Map of the chart.  used to obtain access to other axis' if required</param>
		public override void GenerateDrawingObjects(System.Collections.ArrayList visualGridObjList,System.Collections.ArrayList visualAxisList,System.Collections.Hashtable axisMap)
		{
			try
			{
				// Grab the primary X axis as the dependant axis
				AxisX axis = (AxisX)axisMap[AxisTypes.X] ;
				// If there is no primary X axis in the map, nothing is drawn for this axis.
				if (axis != null)
				{
					GenerateDependantAxisDrawingObject(axis, visualGridObjList, visualAxisList) ;

				}
			}
			catch (System.Exception )
			{
			}
		}

		/// <summary>
		/// Gets the Axis Type
		/// </summary>
		/// <returns></returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Y ;
		}
		/// <summary>
		/// To string method
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return "AxisY";
		}
		#endregion
	}
}
