/*
 * Describes one box edge together with the surfaces that meet it at each of its two end points,
 * and maps a pair of adjacent box surfaces to such a description. The lookup returns the same hint
 * whichever order the two surfaces are given in, because each of the twelve edges appears under
 * both of its surfaces.
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Plain value holder whose fields are internal, so they are read only within this assembly.
	/// </summary>
	public struct ThickEdgeHints
	{
		/// <summary>
		/// Edge shared by the two surfaces, or (Edge)(-1) when the pair shares none.
		/// </summary>
		internal Edge idEdge;
		/// <summary>
		/// Surface touching the edge at its vertex A end; for FrontLeft that is Bottom, with Top at
		/// vertex B.
		/// </summary>
		internal Surface surfaceAdjacentAtVertexA;
		internal Surface surfaceAdjacentAtVertexB;

		public ThickEdgeHints( Edge idEdge, Surface surfaceAdjacentAtVertexA, Surface surfaceAdjacentAtVertexB )
		{
			this.idEdge = idEdge;
			this.surfaceAdjacentAtVertexA = surfaceAdjacentAtVertexA;
			this.surfaceAdjacentAtVertexB = surfaceAdjacentAtVertexB;
		}

		/// <summary>
		/// Handles every ordered pair of distinct adjacent surfaces. Example: Front with Left, or
		/// Left with Front, gives FrontLeft with Bottom at vertex A and Top at vertex B.
		/// </summary>
		public static ThickEdgeHints ThickEdgeHintsForSurfacePair( Surface surface1, Surface surface2 )
		{
			// Result for pairs with no shared edge: the same surface twice, opposite surfaces such
			// as Front and Back or Top and Bottom, or a surface1 outside the six. idEdge is then
			// (Edge)(-1) and both adjacent surfaces are Front.
			ThickEdgeHints hint = new ThickEdgeHints( (Edge)(-1), Surface.Front, Surface.Front );
			if( surface1 == Surface.Front )
			{
				if( surface2 == Surface.Left )
					hint = new ThickEdgeHints( Edge.FrontLeft, Surface.Bottom, Surface.Top );
				if( surface2 == Surface.Top )
					hint = new ThickEdgeHints( Edge.TopFront, Surface.Right, Surface.Left );
				if( surface2 == Surface.Right )
					hint = new ThickEdgeHints( Edge.FrontRight, Surface.Bottom, Surface.Top );
				if( surface2 == Surface.Bottom )
					hint = new ThickEdgeHints( Edge.BottomFront, Surface.Right, Surface.Left );
			}
			else if( surface1 == Surface.Right )
			{
				if( surface2 == Surface.Back )
					hint = new ThickEdgeHints( Edge.BackRight, Surface.Bottom, Surface.Top );
				if( surface2 == Surface.Bottom )
					hint = new ThickEdgeHints( Edge.BottomRight, Surface.Back, Surface.Front );
				if( surface2 == Surface.Top )
					hint = new ThickEdgeHints( Edge.TopRight, Surface.Back, Surface.Front );
				if( surface2 == Surface.Front )
					hint = new ThickEdgeHints( Edge.FrontRight, Surface.Bottom, Surface.Top );
			}
			else if( surface1 == Surface.Top )
			{
				if( surface2 == Surface.Back )
					hint = new ThickEdgeHints( Edge.TopBack, Surface.Left, Surface.Right );
				if( surface2 == Surface.Left )
					hint = new ThickEdgeHints( Edge.TopLeft, Surface.Front, Surface.Back );
				if( surface2 == Surface.Front )
					hint = new ThickEdgeHints( Edge.TopFront, Surface.Right, Surface.Left );
				if( surface2 == Surface.Right )
					hint = new ThickEdgeHints( Edge.TopRight, Surface.Back, Surface.Front );
			}
			else if( surface1 == Surface.Back )
			{
				if( surface2 == Surface.Top )
					hint = new ThickEdgeHints( Edge.TopBack, Surface.Left, Surface.Right );
				if( surface2 == Surface.Bottom )
					hint = new ThickEdgeHints( Edge.BottomBack,  Surface.Left, Surface.Right );
				if( surface2 == Surface.Left )
					hint = new ThickEdgeHints( Edge.BackLeft, Surface.Bottom, Surface.Top );
				if( surface2 == Surface.Right )
					hint = new ThickEdgeHints( Edge.BackRight, Surface.Bottom, Surface.Top );
			}
			else if( surface1 == Surface.Left )
			{
				if( surface2 == Surface.Top )
					hint = new ThickEdgeHints( Edge.TopLeft, Surface.Front, Surface.Back );
				if( surface2 == Surface.Bottom )
					hint = new ThickEdgeHints( Edge.BottomLeft, Surface.Front, Surface.Back );
				if( surface2 == Surface.Front )
					hint = new ThickEdgeHints( Edge.FrontLeft, Surface.Bottom, Surface.Top );
				if( surface2 == Surface.Back )
					hint = new ThickEdgeHints( Edge.BackLeft, Surface.Bottom, Surface.Top );
			}
			else if( surface1 == Surface.Bottom )
			{
				if( surface2 == Surface.Front )
					hint = new ThickEdgeHints( Edge.BottomFront, Surface.Right, Surface.Left );
				if( surface2 == Surface.Back )
					hint = new ThickEdgeHints( Edge.BottomBack, Surface.Left, Surface.Right );
				if( surface2 == Surface.Left )
					hint = new ThickEdgeHints( Edge.BottomLeft, Surface.Front, Surface.Back );
				if( surface2 == Surface.Right )
					hint = new ThickEdgeHints( Edge.BottomRight, Surface.Back, Surface.Front );
			}
			return hint;
		}

	}
}
