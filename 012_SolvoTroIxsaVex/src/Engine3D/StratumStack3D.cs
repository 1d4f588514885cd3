/*
 * Models a box split into strata stacked along Y. Each stratum is a four-corner outline held in
 * logical 3D coordinates and, after ResolveTransform, in 2D view coordinates. The list always
 * starts with a floor outline taken from the box's own first four vertices, and every AddStratum
 * call starts from the current top outline and raises its corners, so strata build on one another.
 * Rendering, hit testing and image-map writing each walk the list in floor/ceiling pairs, giving
 * one side quad per stratum with that stratum's owner, while Bottom and Top are handled as a
 * single quad. FlipXY, FlipXYWithXDown and Translate keep the stratum corners in step with the
 * base box, and the flip flag lets hit results report surfaces in unflipped terms.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Engine3D
{
	internal class StratumStack3D : Rect3D
	{
		// Keep track of shared edges
		protected SharedEdge sharedEdges;
		// Keep track of each individual stratum
		protected ArrayList	listStratumInfo = null;
		/// <summary>
		/// Changed only by FlipXY, which toggles it on every call, so two flips clear it again;
		/// GetSurfaceFlipXY reads it.
		/// </summary>
		protected bool bIsFlippedXY = false;

		/// <summary>
		/// Entry 0 of listStratumInfo is the stack's floor, with ID 255 and no owner. Its owner is
		/// never read, because the render, hit-test and image-map loops take owners starting at
		/// entry 1.
		/// </summary>
		public StratumStack3D( Pt3D originPoint, float width, float height, float depth ) : base( null, originPoint, width, height, depth )
		{
			sharedEdges = new SharedEdge();
			listStratumInfo = new ArrayList();
			StratumInfo stratumOne = new StratumInfo(255);
			stratumOne.VertexLog0 = VerticesLog[0];
			stratumOne.VertexLog1 = VerticesLog[1];
			stratumOne.VertexLog2 = VerticesLog[2];
			stratumOne.VertexLog3 = VerticesLog[3];
			stratumOne.Owner = null;
			listStratumInfo.Add(stratumOne);
		}

        public void SetSharedEdge(Edge edge, bool bIsShared)
        {
            // A shared edge is skipped by RenderNonSharedEdges on every surface and stratum quad
            // that uses it.
            this.sharedEdges[edge] = bIsShared;
        }

		/// <summary>
		/// Method returns a count of the number of strata in the stratum stack.
		/// </summary>
		public int GetLogicalStrataCount()
		{
			// Take into account that the top and bottom "stratum" are always present and only a shared object reference
			int cStratum = listStratumInfo.Count - 1;
			// Example: after two AddStratum calls Count is 3, so this returns 2.
			return cStratum;
		}

		/// <summary>
		/// Scans only added strata (from entry 1), so the floor's ID 255 never matches by itself.
		/// However, every stratum added through an overload without an ID also carries 255, so
		/// IsStratumPresent(255) is true once such a stratum exists.
		/// </summary>
		public bool IsStratumPresent(int stratumID)
		{
			bool bPresent = false;
			for( int i=1; i<listStratumInfo.Count; i++ )
			{
				StratumInfo stratumInfo = (StratumInfo)listStratumInfo[i];
				if( stratumInfo.StratumID == stratumID)
				{
					bPresent = true;
					break;
				}
			}
			return bPresent;
		}

		/// <summary>
		/// Mirrors the stratum corners across the X=Y diagonal in step with the base box and
		/// toggles the flip flag.
		/// </summary>
		public override void FlipXY()
		{
			base.FlipXY ();
			bIsFlippedXY = !bIsFlippedXY;
			Pt3D tmpSwap;
            foreach (StratumInfo stratumInfo in listStratumInfo)
            {
                // Corners 0 and 3 trade places, and corners 1 and 2 likewise, with X and Y
                // exchanged on the way while Z moves unchanged. tmpSwap is read from corner 0
                // (then corner 1) before that corner is overwritten.
                tmpSwap = stratumInfo.VertexLog0;
                stratumInfo.VertexLog0.X = stratumInfo.VertexLog3.Y;
                stratumInfo.VertexLog0.Y = stratumInfo.VertexLog3.X;
                stratumInfo.VertexLog0.Z = stratumInfo.VertexLog3.Z;
                stratumInfo.VertexLog3.X = tmpSwap.Y;
                stratumInfo.VertexLog3.Y = tmpSwap.X;
                stratumInfo.VertexLog3.Z = tmpSwap.Z;
                tmpSwap = stratumInfo.VertexLog1;
                stratumInfo.VertexLog1.X = stratumInfo.VertexLog2.Y;
                stratumInfo.VertexLog1.Y = stratumInfo.VertexLog2.X;
                stratumInfo.VertexLog1.Z = stratumInfo.VertexLog2.Z;
                stratumInfo.VertexLog2.X = tmpSwap.Y;
                stratumInfo.VertexLog2.Y = tmpSwap.X;
                stratumInfo.VertexLog2.Z = tmpSwap.Z;
            }
				
		}

		/// <summary>
		/// Rotates each corner so that the new X is the old Y and the new Y is xExtentAdj minus the
		/// old X; Z is left alone. With xExtentAdj 10, a corner at (2, 5) becomes (5, 8). Unlike
		/// FlipXY, this does not toggle bIsFlippedXY, so GetSurfaceFlipXY is unaffected.
		/// </summary>
		public override void FlipXYWithXDown( float xExtentAdj )
		{
			base.FlipXYWithXDown(xExtentAdj);
			float tmpSwap;
            foreach (StratumInfo stratumInfo in listStratumInfo)
            {
                tmpSwap = xExtentAdj - stratumInfo.VertexLog0.X;
                stratumInfo.VertexLog0.X = stratumInfo.VertexLog0.Y;
                stratumInfo.VertexLog0.Y = tmpSwap;
                tmpSwap = xExtentAdj - stratumInfo.VertexLog1.X;
                stratumInfo.VertexLog1.X = stratumInfo.VertexLog1.Y;
                stratumInfo.VertexLog1.Y = tmpSwap;
                tmpSwap = xExtentAdj - stratumInfo.VertexLog2.X;
                stratumInfo.VertexLog2.X = stratumInfo.VertexLog2.Y;
                stratumInfo.VertexLog2.Y = tmpSwap;
                tmpSwap = xExtentAdj - stratumInfo.VertexLog3.X;
                stratumInfo.VertexLog3.X = stratumInfo.VertexLog3.Y;
                stratumInfo.VertexLog3.Y = tmpSwap;
            }
				
		}

		/// <summary>
		/// Hit testing uses this to report a surface as it was before FlipXY. While flipped, Bottom
		/// and Left swap, Back and Front swap, Right becomes Top, and Top (or any other value)
		/// becomes Right; when not flipped, the input comes back as is.
		/// </summary>
		protected Surface GetSurfaceFlipXY(Surface surfaceIn)
		{
			Surface surfaceRet = surfaceIn;
			if( bIsFlippedXY )
			{
				switch( surfaceIn )
				{
					case Surface.Bottom:surfaceRet = Surface.Left;break;
					case Surface.Back:	surfaceRet = Surface.Front;break;
					case Surface.Right:	surfaceRet = Surface.Top;break;
					case Surface.Front:	surfaceRet = Surface.Back;break;
					case Surface.Left:	surfaceRet = Surface.Bottom;break;
					default:			surfaceRet = Surface.Right;break;
				}
			}
			return surfaceRet;
		}
		
        /// <summary>
        /// Stratum corners move by the same offset as the base box, so they keep their positions
        /// relative to it.
        /// </summary>
        public override void Translate( ref Pt3D ptTranslation )
		{
			base.Translate (ref ptTranslation);
			foreach( StratumInfo stratumInfo in this.listStratumInfo )
			{
				stratumInfo.VertexLog0.Translate( ref ptTranslation );
				stratumInfo.VertexLog1.Translate( ref ptTranslation );
				stratumInfo.VertexLog2.Translate( ref ptTranslation );
				stratumInfo.VertexLog3.Translate( ref ptTranslation );		
			}
		}

		/// <summary>
		/// Raises all four corners of the current top outline by the same amount and tags the new
		/// stratum with ID 255.
		/// </summary>
		public void AddStratum(Object owner, float height)
		{
			// Last represents the top vertical edge of the last stratum.
			// i.e. Begin with First's bottom and add a thickness to create Last.
			this.AddStratum(owner, height, height, AxisOrientation.xAxis, 255);
		}

        /// <summary>
        /// Same even stacking as the one-height form, but with a caller-chosen ID that
        /// IsStratumPresent and the public vertex lookup can find.
        /// </summary>
        public void AddStratum(Object owner, float height, int stratumID)
        {
            // Last represents the top vertical edge of the last stratum.
            // i.e. Begin with First's bottom and add a thickness to create Last.
            this.AddStratum(owner, height, height, AxisOrientation.xAxis, stratumID);
        }

		/// <summary>
		/// Tags the new stratum with ID 255, the same ID the floor entry has.
		/// </summary>
		public void AddStratum(Object owner, float heightA, float heightB, AxisOrientation axisOrientation)
		{
			this.AddStratum( owner, heightA, heightB, axisOrientation, 255 );
		}

		/// <summary>
		/// Starts from the current top stratum's corners and adds the heights to their Y values, so
		/// each height is a thickness on top of what is already stacked, not an absolute level. On
		/// xAxis, corners 0 and 3 get heightA and corners 1 and 2 get heightB; otherwise 0 and 1
		/// get heightA and 2 and 3 get heightB. Example: top corners all at Y 0, with heightA 2,
		/// heightB 4 and xAxis, give Y values 2, 4, 4, 2. Heights are not checked, so a negative
		/// one places the new outline below the previous one.
		/// </summary>
		public void AddStratum( Object owner, float heightA, float heightB, AxisOrientation axisOrientation, int stratumID )
		{
            StratumInfo stratumInfo = new StratumInfo( stratumID );
            stratumInfo.Owner = owner;
			
			// Get prior stratum to start
            StratumInfo stratumInfoPrior = (StratumInfo)listStratumInfo[listStratumInfo.Count - 1];
			stratumInfo.VertexLog0 = stratumInfoPrior.VertexLog0;
			stratumInfo.VertexLog1 = stratumInfoPrior.VertexLog1;
			stratumInfo.VertexLog2 = stratumInfoPrior.VertexLog2;
			stratumInfo.VertexLog3 = stratumInfoPrior.VertexLog3;
			
			// Tilt vertical edge of stratum to create thickness
			if( (int)axisOrientation == (int)AxisOrientation.xAxis )
			{
                stratumInfo.VertexLog0.Y += heightA;
                stratumInfo.VertexLog1.Y += heightB;
                stratumInfo.VertexLog2.Y += heightB;
                stratumInfo.VertexLog3.Y += heightA;
			}
			else
			{
                stratumInfo.VertexLog0.Y += heightA;
                stratumInfo.VertexLog1.Y += heightA;
                stratumInfo.VertexLog2.Y += heightB;
                stratumInfo.VertexLog3.Y += heightB;
			}
			// Add the stratum info
			listStratumInfo.Add(stratumInfo);

		}

		public void AddStratum( Object owner, float heightA, float heightB, float heightC, float heightD )
		{
            this.AddStratum(owner, heightA, heightB, heightC, heightD, 255);
		}

		/// <summary>
		/// Same stacking as the two-height form, but each corner gets its own increment: corner 0
		/// heightA, 1 heightB, 2 heightC, 3 heightD.
		/// </summary>
		public void AddStratum( Object owner, float heightA, float heightB, float heightC, float heightD, int stratumID )
		{
            StratumInfo stratumInfo = new StratumInfo(stratumID);
            stratumInfo.Owner = owner;

			// Get prior stratum to start
            StratumInfo stratumInfoPrior = (StratumInfo)listStratumInfo[listStratumInfo.Count - 1];
            stratumInfo.VertexLog0 = stratumInfoPrior.VertexLog0;
            stratumInfo.VertexLog1 = stratumInfoPrior.VertexLog1;
            stratumInfo.VertexLog2 = stratumInfoPrior.VertexLog2;
            stratumInfo.VertexLog3 = stratumInfoPrior.VertexLog3;

			// Raise each of the four vertical edges by its own height
			stratumInfo.VertexLog0.Y += heightA;
			stratumInfo.VertexLog1.Y += heightB;
			stratumInfo.VertexLog2.Y += heightC;
			stratumInfo.VertexLog3.Y += heightD;
			// Add the stratum info
			listStratumInfo.Add(stratumInfo);

		}

		#region Render Methods
		
        /// <summary>
        /// For side surfaces, draws one quad per added stratum, pairing entries (0,1), (1,2) and so
        /// on as floor and ceiling, and takes the owner and ID from the ceiling entry. Example:
        /// with three added strata (Count 4), Front draws three quads using the owners of entries
        /// 1, 2 and 3. Bottom is drawn once from entry 0 with entry 1's owner, and Top once from
        /// the last entry with its own owner. With no added strata nothing is drawn. The points
        /// buffer is refilled on each pass and needs at least four slots.
        /// </summary>
        protected override void ArrangeAndRenderSurface( Graphics g, int iPoly, PointF[] points )
		{
			int countStratum = listStratumInfo.Count - 1;	// Ignore 2D bottom and top
			if( countStratum > 0 )
			{
				int iCurrPolyOffset = 1;
				int iCurrPointsOffset = 0;
				int iCurrPointsAdjcentOffset = 1;
				Surface surface = Polygons[iPoly].Surface;
				// exception 2D 
				switch( surface )
				{
					case Surface.Bottom:
						countStratum = 1;
						iCurrPolyOffset = 1;
						iCurrPointsOffset = 0;
						iCurrPointsAdjcentOffset = 0;
						break;
					case Surface.Top:
						countStratum = 1;
						iCurrPolyOffset = listStratumInfo.Count - 1;
						iCurrPointsOffset = listStratumInfo.Count - 1;
						iCurrPointsAdjcentOffset = listStratumInfo.Count - 1;
						break;
					default: // nop .. for the rest of them
						break;
				}
				// adjust member variables to create true polygons
				for( int iStratum=0; iStratum<countStratum; iStratum++ )
				{
					this.FillArrayWithPolygonSurfaceVertices( iCurrPointsOffset, iCurrPointsAdjcentOffset, iPoly, points );
					Side side = Polygons[iPoly].IsFacingTowards() ? Side.towards : Side.away;
					int stratumID = ((StratumInfo)listStratumInfo[iCurrPolyOffset]).StratumID;
					object owner = ((StratumInfo)listStratumInfo[iCurrPolyOffset]).Owner;
					// Note: [IRect3DRender] onwers implement an interface call [IRect3DRender]
					//		 This interface has methods:
					//			void RenderSurfaceFill( Graphics graphics, PointF[] points, Surface surface, Side side );
					RenderSurfaceFill( g, points, surface, side, stratumID, owner );
					// The fill may render non-shared lines, 
					// or we'll do it here in a second pass
					RenderNonSharedEdges( g, points, surface, side, owner );
					// stride
					iCurrPolyOffset++;
					iCurrPointsOffset++;
					iCurrPointsAdjcentOffset++;
				}
			}
		}

        /// <summary>
        /// Virtual so a subclass can hand its owners more data; this version ignores stratumID. The
        /// owner must implement IRect3DRender for the cast to succeed.
        /// </summary>
        protected virtual void RenderSurfaceFill( Graphics graphics, PointF[] points, Surface surface, Side side, int stratumID, Object owner )
		{
			IRect3DRender	rectRender = (IRect3DRender)owner;
			rectRender.RenderSurfaceFill(graphics, points, surface, side );
		}

		/// <summary>
		/// Walks the quad's four sides in point order (0-1, 1-2, 2-3, 3-0), matching the corner
		/// order laid down by FillArrayWithPolygonSurfaceVertices, and draws each side whose Edge
		/// is not marked shared. For Front these are TopFront, FrontRight, BottomFront and
		/// FrontLeft. The flags apply to every stratum alike, so marking TopFront also hides the
		/// top line of each stratum's Front quad, not only the stack's top.
		/// </summary>
		protected void RenderNonSharedEdges( Graphics graphics, PointF[] points, Surface surface, Side side, Object owner )
		{
			IRect3DRender rectRender = (IRect3DRender)owner;

			// This two-point buffer is reused for every segment drawn during this call.
			PointF [] segment = new PointF[2];
			switch( surface )
			{
				case Surface.Bottom:
					if( !sharedEdges[Edge.BottomBack] )
						RenderSegment( graphics, points, 0, 1, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BottomRight] )
						RenderSegment( graphics, points, 1, 2, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BottomFront] )
						RenderSegment( graphics, points, 2, 3, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BottomLeft] )
						RenderSegment( graphics, points, 3, 0, segment, surface, side, rectRender );
					break;
				case Surface.Back:
					if( !sharedEdges[Edge.TopBack] )
						RenderSegment( graphics, points, 0, 1, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BackLeft] )
						RenderSegment( graphics, points, 1, 2, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BottomBack] )
						RenderSegment( graphics, points, 2, 3, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BackRight] )
						RenderSegment( graphics, points, 3, 0, segment, surface, side, rectRender );
					break;
				case Surface.Right:
					if( !sharedEdges[Edge.TopRight] )
						RenderSegment( graphics, points, 0, 1, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BackRight] )
						RenderSegment( graphics, points, 1, 2, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BottomRight] )
						RenderSegment( graphics, points, 2, 3, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.FrontRight] )
						RenderSegment( graphics, points, 3, 0, segment, surface, side, rectRender );
					break;
				case Surface.Front:
					if( !sharedEdges[Edge.TopFront] )
						RenderSegment( graphics, points, 0, 1, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.FrontRight] )
						RenderSegment( graphics, points, 1, 2,segment,  surface, side, rectRender );
					if( !sharedEdges[Edge.BottomFront] )
						RenderSegment( graphics, points, 2, 3, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.FrontLeft] )
						RenderSegment( graphics, points, 3, 0,segment,  surface, side, rectRender );
					break;
				case Surface.Left:
					if( !sharedEdges[Edge.TopLeft] )
						RenderSegment( graphics, points, 0, 1, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.FrontLeft] )
						RenderSegment( graphics, points, 1, 2, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BottomLeft] )
						RenderSegment( graphics, points, 2, 3, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.BackLeft] )
						RenderSegment( graphics, points, 3, 0, segment, surface, side, rectRender );
					break;
				case Surface.Top:
					if( !sharedEdges[Edge.TopBack] )
						RenderSegment( graphics, points, 0, 1, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.TopRight] )
						RenderSegment( graphics, points, 1, 2, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.TopFront] )
						RenderSegment( graphics, points, 2, 3, segment, surface, side, rectRender );
					if( !sharedEdges[Edge.TopLeft] )
						RenderSegment( graphics, points, 3, 0, segment, surface, side, rectRender );
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// Copies the two chosen corners into the caller's segment buffer and hands that same array
		/// to the owner, once per drawn side.
		/// </summary>
		protected void RenderSegment( Graphics graphics, PointF[] points, int iOffsetA, int iOffsetB,  PointF[] segment, 
							Surface surface, Side side, IRect3DRender renderer )
		{
			segment[0]=points[iOffsetA];
			segment[1]=points[iOffsetB];
			renderer.RenderSurfaceLines( graphics, segment, surface, side );			
		}
		#endregion

		#region Hit Test
        /// <summary>
        /// Mirrors the render walk, but tests ptTest against each quad through a GraphicsPath
        /// instead of drawing it. The loop does not stop at a hit, so when several quads contain
        /// the point, the one from the highest stratum entry is returned. The result's surface goes
        /// through GetSurfaceFlipXY. Returns null when no stratum was added or nothing is hit.
        /// </summary>
        public override HitResult3D ArrangeAndHitTestSurface( int iPoly, PointF[] points, ref PointF ptTest )
	{
		HitResult3D retResult = null;
		// NOTE: Non-simple polygons will fail.
		// As this code is based off the rendering portion ... it mirros rendering below
		int countStratum = this.listStratumInfo.Count-1;
		if( countStratum > 0 )
		{
			int iCurrPolyOffset = 1;
			int iCurrPointsOffset = 0;
			int iCurrPointsAdjcentOffset = 1;
			Surface surface = this.Polygons[iPoly].Surface;
			// exception 2D trick
			switch( surface )
			{
				case Surface.Bottom:
					countStratum = 1;
					iCurrPolyOffset = 1;
					iCurrPointsOffset = 0;
					iCurrPointsAdjcentOffset = 0;
					break;
				case Surface.Top:
					countStratum = 1;
					iCurrPolyOffset = this.listStratumInfo.Count - 1;
					iCurrPointsOffset = this.listStratumInfo.Count - 1;
					iCurrPointsAdjcentOffset = this.listStratumInfo.Count - 1;
					break;

				default: // nop .. for the rest of them
					break;
			}
			// Ajust member variables to create true polygons
			for( int iStratum=0; iStratum<countStratum; iStratum++ )
			{

				this.FillArrayWithPolygonSurfaceVertices( iCurrPointsOffset, iCurrPointsAdjcentOffset, iPoly, points );
				// In this code we hit test
				GraphicsPath path = new GraphicsPath( );
				path.AddPolygon( points );
				path.CloseFigure();
				if( path.IsVisible( ptTest ) )
				{
					object owner = ((StratumInfo)this.listStratumInfo[ iCurrPolyOffset ] ).Owner;
					// owners should also  be IRect3DRender objects
					retResult = new HitResult3D( this, owner,
						owner, 
						this.GetSurfaceFlipXY( this.Polygons[iPoly].Surface ), 
						this.Polygons[iPoly].IsFacingTowards() ? Side.towards : Side.away );
				}
				// stride
				iCurrPolyOffset++;
				iCurrPointsOffset++;
				iCurrPointsAdjcentOffset++;
			}
		}
		return retResult;
	}
	#endregion

		/// <summary>
		/// Writes the 2D view corners of one surface quad into points[0..3], reading the VertexView
		/// values that ResolveTransform fills. Bottom uses only the floor entry and Top only the
		/// ceiling entry. Side faces list two ceiling corners, then the matching floor corners in
		/// reverse, so the four points run around the outline; for Front that is ceiling 3, ceiling
		/// 2, floor 2, floor 3. A surface outside the six leaves points unchanged.
		/// </summary>
		protected void FillArrayWithPolygonSurfaceVertices( int iStratumFloor, int iStratumCeiling, int iPoly, PointF[] points )
		{
			// Assumes that 2D objects are handled first
			StratumInfo stratumInfoFloor = (StratumInfo)this.listStratumInfo[iStratumFloor];
			StratumInfo stratumInfoCeiling = (StratumInfo)this.listStratumInfo[iStratumCeiling];
			Surface surface  = this.Polygons[iPoly].Surface;
			switch( surface )
			{
				case Surface.Bottom:
					points[0] = stratumInfoFloor.VertexView0;
					points[1] = stratumInfoFloor.VertexView1;
					points[2] = stratumInfoFloor.VertexView2;
					points[3] = stratumInfoFloor.VertexView3;
					break;
				case Surface.Back:
					points[0] = stratumInfoCeiling.VertexView1;
					points[1] = stratumInfoCeiling.VertexView0;
					points[2] = stratumInfoFloor.VertexView0;
					points[3] = stratumInfoFloor.VertexView1;
					break;
				case Surface.Right:
					points[0] = stratumInfoCeiling.VertexView2;
					points[1] = stratumInfoCeiling.VertexView1;
					points[2] = stratumInfoFloor.VertexView1;
					points[3] = stratumInfoFloor.VertexView2;
					break;
				case Surface.Front:
					points[0] = stratumInfoCeiling.VertexView3;
					points[1] = stratumInfoCeiling.VertexView2;
					points[2] = stratumInfoFloor.VertexView2;
					points[3] = stratumInfoFloor.VertexView3;
					break;
				case Surface.Left:
					points[0] = stratumInfoCeiling.VertexView0;
					points[1] = stratumInfoCeiling.VertexView3;
					points[2] = stratumInfoFloor.VertexView3;
					points[3] = stratumInfoFloor.VertexView0;
					break;
				case Surface.Top:
					points[0] = stratumInfoCeiling.VertexView0;
					points[1] = stratumInfoCeiling.VertexView1;
					points[2] = stratumInfoCeiling.VertexView2;
					points[3] = stratumInfoCeiling.VertexView3;
					break;
				default:
					break;
			}

		}

        /// <summary>
        /// Bottom reads entry 0 and Top the last entry. A side face uses the first added stratum
        /// whose ID matches, paired with the entry below it. If no ID matches, the defaults 0 and 1
        /// stay, so the first added stratum is used; with duplicate IDs, such as the default 255,
        /// the lowest entry wins.
        /// </summary>
        public void FillArrayWithPolygonSurfaceVertices(Surface surface, int stratumID, PointF[] points)
        {
            int iPoly = FindPolygonOffset(surface);

            int iStratumFloor = 0;
            int iStratumCeiling = 1;

            switch(surface)
            {
                case Surface.Bottom:
                    iStratumFloor = 0;
                    iStratumCeiling = 0;
                    break;
                case Surface.Top:
                    iStratumFloor = listStratumInfo.Count - 1;
                    iStratumCeiling = listStratumInfo.Count - 1;
                    break;
                default:
                    for( int i=1; i<listStratumInfo.Count; i++ )
                    {
                        StratumInfo stratumInfo = (StratumInfo)listStratumInfo[i];
                        if( stratumInfo.StratumID == stratumID )
                        {
                            iStratumFloor = i-1;
                            iStratumCeiling = i;
                            break;
                        }
                    }
                    break;
            }

            FillArrayWithPolygonSurfaceVertices(iStratumFloor, iStratumCeiling, iPoly, points);
        }


		/// <summary>
		/// Unlike the view version, this always spans the whole stack, from the floor entry to the
		/// top entry, in logical 3D corners. The corner order for Bottom and Back differs from the
		/// view version.
		/// </summary>
		protected void FillArrayWithPolygonSurfaceVerticesLog( int iPoly, Pt3D[] points )
		{
			// Assumes that 2D objects are handled first
			StratumInfo stratumInfoFloor = (StratumInfo)this.listStratumInfo[0];
			StratumInfo stratumInfoCeiling = (StratumInfo)this.listStratumInfo[ this.listStratumInfo.Count - 1];
			Surface surface  = this.Polygons[iPoly].Surface;
			switch( surface )
			{
				case Surface.Bottom:
					points[0] = stratumInfoFloor.VertexLog0;
					points[1] = stratumInfoFloor.VertexLog3;
					points[2] = stratumInfoFloor.VertexLog2;
					points[3] = stratumInfoFloor.VertexLog1;
					break;
				case Surface.Back:
					points[0] = stratumInfoCeiling.VertexLog0;
					points[1] = stratumInfoFloor.VertexLog0;
					points[2] = stratumInfoFloor.VertexLog1;
					points[3] = stratumInfoCeiling.VertexLog1;
					break;
				case Surface.Right:
					points[0] = stratumInfoCeiling.VertexLog2;
					points[1] = stratumInfoCeiling.VertexLog1;
					points[2] = stratumInfoFloor.VertexLog1;
					points[3] = stratumInfoFloor.VertexLog2;
					break;
				case Surface.Front:
					points[0] = stratumInfoCeiling.VertexLog3;
					points[1] = stratumInfoCeiling.VertexLog2;
					points[2] = stratumInfoFloor.VertexLog2;
					points[3] = stratumInfoFloor.VertexLog3;
					break;
				case Surface.Left:
					points[0] = stratumInfoCeiling.VertexLog0;
					points[1] = stratumInfoCeiling.VertexLog3;
					points[2] = stratumInfoFloor.VertexLog3;
					points[3] = stratumInfoFloor.VertexLog0;
					break;
				case Surface.Top:
					points[0] = stratumInfoCeiling.VertexLog0;
					points[1] = stratumInfoCeiling.VertexLog1;
					points[2] = stratumInfoCeiling.VertexLog2;
					points[3] = stratumInfoCeiling.VertexLog3;
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// After the base calculation, recomputes the Z-order value of polygons 0 to 5 from the
		/// whole stacked outline. Each quad's corners are first moved into view-reference 3D
		/// coordinates.
		/// </summary>
		protected override void CalculateDotProductForPolygonSurfaces(Transform3D transformer)
		{
			base.CalculateDotProductForPolygonSurfaces (transformer);
			Pt3D [] points = new Pt3D[ 4 ];
			for( int i=0; i<6; i++ )
			{
				FillArrayWithPolygonSurfaceVerticesLog( i, points );
				Pt3D pt3D;
				for( int j=0; j<points.Length; j++ )
				{
					transformer.TransformWC3DToVRC3D( ref points[j], out pt3D );
					points[j] = pt3D;
				}
				float v;
				// If corner 1 coincides with corner 0 or corner 2, the first three corners do not
				// span a plane, so corners 2, 0 and 3 are used instead. Example: with nothing
				// stacked, floor and top are the same entry, so Back gets corners 0 and 1 equal
				// and Front gets corners 1 and 2 equal.
				if( points[1].IsEqualTo( ref points[0] )
					|| points[1].IsEqualTo( ref points[2] ) )
				{
					v = GetZorderDotProduct( transformer, ref points[2], ref points[0], ref points[3] );
				} else {
					// non-null size cell, Z-order dot product All set
					v = GetZorderDotProduct( transformer, ref points[1], ref points[0], ref points[2] );
				}
				// A NaN result leaves the value set by the base calculation in place.
				if( !float.IsNaN( v ) )
				{
					Polygons[i].ZOrderDotP = v;
				}
			}
		}

		/// <summary>
		/// Projects every stratum's four logical corners to the 2D view corners read by rendering,
		/// hit testing and image maps. It therefore has to run after flips or translations and
		/// before those steps. Strata are projected before the base box is.
		/// </summary>
		public override void ResolveTransform(  Transform3D transformer )
		{
			for( int i=0; i<this.listStratumInfo.Count; i++ )
			{
				StratumInfo stratumInfo = (StratumInfo)this.listStratumInfo[i];
				transformer.TransformWC3DToVRC2d( ref stratumInfo.VertexLog0, out stratumInfo.VertexView0 );
				transformer.TransformWC3DToVRC2d( ref stratumInfo.VertexLog1, out stratumInfo.VertexView1 );
				transformer.TransformWC3DToVRC2d( ref stratumInfo.VertexLog2, out stratumInfo.VertexView2 );
				transformer.TransformWC3DToVRC2d( ref stratumInfo.VertexLog3, out stratumInfo.VertexView3 );
				listStratumInfo[i] = stratumInfo;
			}		
			base.ResolveTransform (transformer);
		}

		#region IRect3DRend Related Methods

		/// <summary>
		/// Uses the same floor/ceiling walk as ArrangeAndRenderSurface, but asks each stratum's
		/// owner (cast to IRect3DRender) to write an image-map region for its quad.
		/// </summary>
		protected override void ArrangeAndWriteImageMapForSurface( object appContext, int iPoly, PointF[] points )
		{
			int countStratum = this.listStratumInfo.Count-1;	// Ignore 2D bottom and top
			if( countStratum > 0 )
			{
				int iCurrPolyOffset = 1;
				int iCurrPointsOffset = 0;
				int iCurrPointsAdjcentOffset = 1;
				Surface surface = this.Polygons[iPoly].Surface;
				// exception 2D trick
				switch( surface )
				{
					case Surface.Bottom:
						countStratum = 1;
						iCurrPolyOffset = 1;
						iCurrPointsOffset = 0;
						iCurrPointsAdjcentOffset = 0;
						break;
					case Surface.Top:
						countStratum = 1;
						iCurrPolyOffset = this.listStratumInfo.Count - 1;
						iCurrPointsOffset = this.listStratumInfo.Count - 1;
						iCurrPointsAdjcentOffset = this.listStratumInfo.Count - 1;
						break;

					default: // nop .. for the rest of them
						break;
				}
				for( int iStratum=0; iStratum<countStratum; iStratum++ )
				{
					// Get points
					this.FillArrayWithPolygonSurfaceVertices( iCurrPointsOffset, iCurrPointsAdjcentOffset, iPoly, points );
					StratumInfo stratumInfo = (StratumInfo)this.listStratumInfo[ iCurrPolyOffset ];
					Object owner = stratumInfo.Owner;
					IRect3DRender	rectRender = (IRect3DRender)owner;
					rectRender.WriteImageMap( appContext, points );
					// stride
					iCurrPolyOffset++;
					iCurrPointsOffset++;
					iCurrPointsAdjcentOffset++;
				}
			}
		}
		#endregion
	}
}
