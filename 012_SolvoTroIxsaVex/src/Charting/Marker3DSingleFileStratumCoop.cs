using System.Web.UI;
using Bravolix.Utilities;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for Marker3DSingleFileStratumCoop.
	/// </summary>
	public class Marker3DSingleFileStratumCoop : Marker3DSingleFile
	{
		// constructor
		// each of ths strata that are rendered through this container are of
		// varying heights, we pass in a maximum height that we want graphical representation
		// of.. each stratum that is added into this container gets processes, and
		// the significance of the height passed in is related to how heights of the
		// other strata heights. The caller will be able to control how much of the total
		// height is allowed to be devoted to one stratum
		public Marker3DSingleFileStratumCoop(Pt3D originPoint, 
			float	width, 
			float	height, 
			float	depth,
			AxisOrientation axisOrient,
			int iTotalStrata){
			// All six faces are excluded; the container only lays out and holds the strata, it
			// draws no faces of its own.
			rect3D = new Rect3DSingleFileStratumStackCoop(this,			
				originPoint,
				width,
				height,
				depth,
				axisOrient,
				iTotalStrata);
			
			IncludeSurface( Surface.Right, false );
			IncludeSurface( Surface.Front, false );
			IncludeSurface( Surface.Back,  false );

			IncludeSurface( Surface.Bottom,false );
			IncludeSurface( Surface.Left,  false );
			IncludeSurface( Surface.Top,   false );

		}
		
		// constructor
		// we leave the size rules to the container,
		// the fixed size of the container is
		// superceded by the data passed in... as strata are added, they will be constrained
		// in size and spacing to satisfy the amount of strata and thier relative values.
		public Marker3DSingleFileStratumCoop(
			AxisOrientation axisOrient,
			int iTotalStrata){
			// No fixed size here; extent and spacing follow from the strata added and their
			// relative heights.
			rect3D = new Rect3DSingleFileStratumStackCoop(this,			
				 axisOrient,
				iTotalStrata);
			
			IncludeSurface( Surface.Right, false );
			IncludeSurface( Surface.Front, false );
			IncludeSurface( Surface.Back,  false );

			IncludeSurface( Surface.Bottom,false );
			IncludeSurface( Surface.Left,  false );
			IncludeSurface( Surface.Top,   false );

		}
		
		// allow creation without any attributes supplied
		internal Marker3DSingleFileStratumCoop()
		{
		}


		// returns the rect3d for this graph
		public Rect3DSingleFileStratumStackCoop GetSingleFileStratumStackCoop()
		{
			// The field is declared under a different type, so the cast goes through object; it
			// fails if rect3D holds something else.
			return (Rect3DSingleFileStratumStackCoop)(object)this.rect3D;
		}		
	}

}
