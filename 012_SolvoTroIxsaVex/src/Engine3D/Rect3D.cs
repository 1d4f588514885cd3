using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Engine3D
{
	// Figures that can be added cannot be negative on any axis
	// and cannot be zero on all axes - at least one must be
	// non-zero for valid view volume extent.
	[Serializable]
	public class Rect3D : Fig3D
	{
		internal float
			width, height, depth;

		/// <summary>
		/// Eight vertices: indices 0-3 are the bottom ring, and 4-7 are the top ring directly above
		/// 0-3 in the same order.
		/// </summary>
		internal Pt3D[]
			VerticesLog,		// Vertices array - logical coordinates.
			VerticesNor;

		/// <summary>
		/// Projected 2D positions, valid only after ResolveTransform has run.
		/// </summary>
		internal PointF[]
			VerticesView;		// View coordinates.

		/// <summary>
		/// Six faces. Their array order changes on every sort, so an index is not a surface once
		/// ResolveTransform has run.
		/// </summary>
		internal PolygonInfo[]
			Polygons;			// Polygon faces defined by edge pointers.

		internal bool
			bEnableInteriors = false;	// Flag whether to draw the interior surfaces.
									// Not usually necessary for paper.

		// Edges defined as pointers to vertices connected by edge.
		internal static EdgeInfo[]
			Edges = 
			{
												// Bottom
												// (remember orientation
												//  with respect to
												//  surface normal)
				new EdgeInfo(0,1),				// Right/Front		// S
				new EdgeInfo(1,2),				// Back/Right		// W
				new EdgeInfo(2,3),				// Left/Back		// N
				new EdgeInfo(3,0),				// Front/Left		// E

												// Tops
				new EdgeInfo(0,4),				// Front,Right		// SE
				new EdgeInfo(1,5),				// Back,Right		// SW
				new EdgeInfo(2,6),				// Back,Left		// NW
				new EdgeInfo(3,7),				// Front,Left		// NE

												// More Tops
				new EdgeInfo(4,5),				// Right			// S
				new EdgeInfo(5,6),				// Back				// W
				new EdgeInfo(6,7),				// Left				// N
				new EdgeInfo(7,4)				// Front			// E
			};

		// Constructor.
		public Rect3D(object owner, Pt3D originPoint, 
			float width, float height, float depth) : base(owner, originPoint)
		{
			VerticesLog = new Pt3D[8]; VerticesNor = new Pt3D[8];
			VerticesView = new PointF[8];

			Polygons = new PolygonInfo[6];	// Polygons composed of edges.

			// Initially the slot index equals the Surface value. The depth sort breaks that link,
			// so later lookups by surface must go through FindPolygonOffset.
			for(int i=0; i<=5; i++)
			{
				Polygons[i].EdgeIds = new byte[4];
				Polygons[i].ZOrderDotP = 0.0f;
				Polygons[i].ZOrderDSquared = -1.0f;
				Polygons[i].IncludeExterior = true;
				Polygons[i].IncludeInterior = true;
				Polygons[i].Surface = (Surface)i;
			}

			EstablishExtents(ref originPoint, width, height, depth);

			/* Establish polygons for this container as pointers into Edge array.
			Set up to go around polygon face in CCW direction to give
			outward surface normal. Depending on how container followed,
			stars may result for obtaining normals. */

			Polygons[0].EdgeIds[0] = 0; Polygons[0].EdgeIds[1] = 3;
			Polygons[0].EdgeIds[2] = 2; Polygons[0].EdgeIds[3] = 1;

			Polygons[1].EdgeIds[0] = 8; Polygons[1].EdgeIds[1] = 4;
			Polygons[1].EdgeIds[2] = 0; Polygons[1].EdgeIds[3] = 5;

			Polygons[2].EdgeIds[0] = 1; Polygons[2].EdgeIds[1] = 6;
			Polygons[2].EdgeIds[2] = 9; Polygons[2].EdgeIds[3] = 5;

			Polygons[3].EdgeIds[0] = 2; Polygons[3].EdgeIds[1] = 7;
			Polygons[3].EdgeIds[2] = 10; Polygons[3].EdgeIds[3] = 6;

			Polygons[4].EdgeIds[0] = 7; Polygons[4].EdgeIds[1] = 3;
			Polygons[4].EdgeIds[2] = 4; Polygons[4].EdgeIds[3] = 11;

			Polygons[5].EdgeIds[0] = 8; Polygons[5].EdgeIds[1] = 9;
			Polygons[5].EdgeIds[2] = 10; Polygons[5].EdgeIds[3] = 11;
		}
		
		// Set the origin and size and rebuild the logical vertices: 0-3 the bottom ring at
		// the origin's Y (0 left-back, 1 right-back, 2 right-front, 3 left-front, the back at the
		// origin's Z), 4-7 the top ring above them.
		public void EstablishExtents(ref Pt3D originPoint, float width, float height, float depth)
		{
			this.originPoint = originPoint;
			this.width = width;
			this.height = height;
			this.depth = depth;

			float x0 = originPoint.X, y0 = originPoint.Y, z0 = originPoint.Z;
			float x1 = x0 + width, y1 = y0 + height, z1 = z0 + depth;

			VerticesLog[0] = new Pt3D(x0, y0, z0);
			VerticesLog[1] = new Pt3D(x1, y0, z0);
			VerticesLog[2] = new Pt3D(x1, y0, z1);
			VerticesLog[3] = new Pt3D(x0, y0, z1);
			for (int i = 0; i < 4; i++)
			{
				VerticesLog[i + 4] = new Pt3D(VerticesLog[i].X, y1, VerticesLog[i].Z);
			}
		}

		// Outward unit normal of each face, in the current order of the Polygons array (which
		// the depth sort changes), so index i is the normal of Polygons[i].
		protected void SetSurfaceNormals(Pt3D[] ptSurfaceNormals)
		{
			for (int i = 0; i < Polygons.Length; i++)
			{
				switch (Polygons[i].Surface)
				{
					case Surface.Bottom: ptSurfaceNormals[i] = new Pt3D(0.0f, -1.0f, 0.0f); break;
					case Surface.Back:   ptSurfaceNormals[i] = new Pt3D(0.0f, 0.0f, -1.0f); break;
					case Surface.Right:  ptSurfaceNormals[i] = new Pt3D(1.0f, 0.0f, 0.0f); break;
					case Surface.Front:  ptSurfaceNormals[i] = new Pt3D(0.0f, 0.0f, 1.0f); break;
					case Surface.Left:   ptSurfaceNormals[i] = new Pt3D(-1.0f, 0.0f, 0.0f); break;
					default:             ptSurfaceNormals[i] = new Pt3D(0.0f, 1.0f, 0.0f); break;
				}
			}
		}

		// Return the width of the figure.
		public override float GetWidth()
		{
			return width;
		}

		// Return the height of the figure.
		public override float GetHeight()
		{
			return height;
		}

		// Return the depth of the figure.
		public override float GetDepth()
		{
			return depth;
		}

		// Flip X and Y - differs from SwapWidthWithHeight(). Modify this figure
		// only and do not operate on attached objects.
		public override void FlipXY()
		{
			// Swaps origin X with Y and width with height. Depth and Z are unchanged.
			Pt3D ptOrigin = new Pt3D(this.originPoint.Y, this.originPoint.X, this.originPoint.Z);
			this.EstablishExtents(ref ptOrigin, this.height, this.width, this.depth );
		}

		// 7/31/2018
		public override void FlipXYWithXDown(float xExtentAdj)
		{
			// Mirrors along the old X axis. Example: xExtentAdj 10, origin X 2, width 3 gives a
			// new origin Y of 10 - 2 - 3 = 5.
			Pt3D ptOrigin = new Pt3D(this.originPoint.Y, xExtentAdj - this.originPoint.X - this.width, this.originPoint.Z);
			this.EstablishExtents(ref ptOrigin, this.height, this.width, this.depth );
		}

		// Translate the rectangle by the specified amount. Only affects
		// this rectangle and not enclosed figures - descendent classes do that.
		public override void Translate(ref Pt3D ptTranslation)
		{
			// The origin is moved first, then all vertices are rebuilt from it.
			this.originPoint.Translate(ref ptTranslation);
			this.EstablishExtents(ref this.originPoint, this.width, this.height, this.depth);
		}

		// Return the linear measure needed to construct the face or perimeter
		// of the rectangle in the logical coordinate system.
		public float GetLinearMeasureLog(Pt3D ptScale)
		{
			float fLinearMeasure = 0.0f;

			// Example: a 2 x 3 x 4 box with scale (1,1,1) gives 9.
			fLinearMeasure = width * ptScale.X + height * ptScale.Y + depth * ptScale.Z;

			return fLinearMeasure;
		}

		public Pt3D[] CloneVerticesLog()
		{
			return (Pt3D[])VerticesLog.Clone();
		}

		// Control inclusion/exclusion of surfaces by specifying both interior
		// and exterior faces or a specific face and side.
		
		// This function exists primarily to include/exclude surfaces
		// normal to the x-axis path.
		public void IncludeSurface(Surface surface, bool bInclude)
		{
			Polygons[this.FindPolygonOffset(surface)].IncludeExterior = bInclude;
			Polygons[this.FindPolygonOffset(surface)].IncludeInterior = bInclude;
		}

		// Includes or excludes a surface or rectangle.
		public void IncludeSurface(Surface surface, Side side, bool bInclude)
		{
			if( side == Side.Exterior)
				Polygons[this.FindPolygonOffset(surface)].IncludeExterior = bInclude;
			else
				Polygons[this.FindPolygonOffset(surface)].IncludeInterior = bInclude;
		}

		// Includes or excludes all surfaces of a side all at once.
		public void IncludeSurfaces(Side side, bool bInclude)
		{
			for(int i=0; i<this.Polygons.Length; i++)
			{
				if( side == Side.Exterior)
					Polygons[i].IncludeExterior = bInclude;
				else
					Polygons[i].IncludeInterior = bInclude;
			}
		}

		// Return whether a surface is to be included.
		public bool IsSurfaceIncluded(Surface surface, Side side)
		{
			bool bInclude = false;

			if( side == Side.Exterior )
				bInclude = Polygons[this.FindPolygonOffset(surface)].IncludeExterior;
			else
				bInclude = Polygons[this.FindPolygonOffset(surface)].IncludeInterior;

			return bInclude;
		}

		// Return true if any are included.
		public bool IsAtLeastOneSurfaceIncluded(Side side, params Surface[] surfaces)
		{
			bool bInclude = false;
			for(int i=0; i<surfaces.Length; i++)
			{
				if( side == Side.Exterior )
					bInclude = Polygons[this.FindPolygonOffset(surfaces[i])].IncludeExterior;
				else
					bInclude = Polygons[this.FindPolygonOffset(surfaces[i])].IncludeInterior;

				if( bInclude )
					break;
			}

			return bInclude;
		}

		// Return true if any adjacent surface to the specified surface is
		// visible for inclusion.
		public bool IsAnyAdjacentWallVisible(Surface surface)
		{
			bool bVisible = false;

			switch( surface )
			{
				case Surface.Bottom:
					bVisible = IsAtLeastOneSurfaceIncluded(Side.Interior, 
						Surface.Back, Surface.Front, Surface.Left, Surface.Right);
					break;

				case Surface.Back:
					bVisible = IsAtLeastOneSurfaceIncluded(Side.Interior, 
						Surface.Bottom, Surface.Left, Surface.Right, Surface.Top);
					break;

				case Surface.Right:
					bVisible = IsAtLeastOneSurfaceIncluded(Side.Interior, 
						Surface.Back, Surface.Bottom, Surface.Front, Surface.Top);
					break;

				case Surface.Front:
					bVisible = IsAtLeastOneSurfaceIncluded(Side.Interior, 
						Surface.Bottom, Surface.Left, Surface.Right, Surface.Top);
					break;

				case Surface.Left:
					bVisible = IsAtLeastOneSurfaceIncluded(Side.Interior, 
						Surface.Back, Surface.Bottom, Surface.Front, Surface.Top);
					break;

				default:
					bVisible = IsAtLeastOneSurfaceIncluded(Side.Interior, 
						Surface.Back, Surface.Front, Surface.Left, Surface.Right);
					break;
			}

			return bVisible;
		}

		// Return whether the specified surface is adjacent to between two
		// surfaces.
		public static bool AreSurfacesAdjacent(Surface surface1, Surface surface2)
		{
			bool bAdjacent = false;

			switch( surface1 )
			{
				case Surface.Bottom:
					bAdjacent = (surface2 == Surface.Back || surface2 == Surface.Front
						|| surface2 == Surface.Left || surface2 == Surface.Right);
					break;

				case Surface.Back:
					bAdjacent = (surface2 == Surface.Bottom || surface2 == Surface.Left
						|| surface2 == Surface.Right || surface2 == Surface.Top);
					break;

				case Surface.Right:
					bAdjacent = (surface2 == Surface.Back || surface2 == Surface.Bottom
						|| surface2 == Surface.Front || surface2 == Surface.Top);
					break;

				case Surface.Front:
					bAdjacent = (surface2 == Surface.Bottom || surface2 == Surface.Left
						|| surface2 == Surface.Right || surface2 == Surface.Top);
					break;

				case Surface.Left:
					bAdjacent = (surface2 == Surface.Back || surface2 == Surface.Bottom
						|| surface2 == Surface.Front || surface2 == Surface.Top);
					break;

				default:
					bAdjacent = (surface2 == Surface.Back || surface2 == Surface.Front
						|| surface2 == Surface.Left || surface2 == Surface.Right);
					break;
			}

			return bAdjacent;
		}
	
		// Return whether the normal is facing towards the eye and is
		// therefore capable of being viewed. Just a status after the
		// most recent transform - it does not force one.
		public bool IsSurfaceFacingTowards(Surface surface)
		{
			bool bTowards = Polygons[this.FindPolygonOffset(surface)].IsFacingTowards();

			return bTowards;
		}

		// Return whether the normal is facing away from the eye and will
		// therefore not be visible.  Just a status after the
		// most recent transform - it does not force one.
		public bool IsSurfaceFacingAway(Surface surface)
		{
			bool bAway = Polygons[this.FindPolygonOffset(surface)].IsFacingAway();

			return bAway;
		}

		// Sometimes a user may want parts of the rectangle to be visible through
		// or only be seen in an x-ray type view. This happens by avoiding filling
		// the interior faces. Useful, for example, when showing pipes below-ground.
		// The interior is anything facing away from the eye and drawn before -
		// usually a bottom or back surface.
		public void EnableInteriors(bool bEnable)
		{
			this.bEnableInteriors = bEnable;
		}

		// Set exterior fill color independent of systematic colors. Must be done
		// after color for rectangle - which is designed to take priority.
		public void SetColorExterior(Color color)
		{
			for(int i=0; i<this.Polygons.Length; i++)
			{
				Polygons[i].ColorExterior = color;
			}
		}

		// Set interior fill color independent of systematic colors. Must be done
		// after color for rectangle - which is designed to take priority.
		public void SetColorInterior(Color color)
		{
			for(int i=0; i<this.Polygons.Length; i++)
			{
				Polygons[i].ColorInterior = color;
			}
		}

		// Exterior fill color for a specific surface.
		public void SetColorExterior(Surface surface, Color color)
		{
			this.Polygons[this.FindPolygonOffset(surface)].ColorExterior = color;
		}

		// Interior fill color for a specific surface.
		public void SetColorInterior(Surface surface, Color color)
		{
			this.Polygons[this.FindPolygonOffset(surface)].ColorInterior = color;
		}

		// Translate world 3D coordinates into 2D window coordinates. It also resolves
		// which surfaces polygons are facing the eye, drawing order, etc.
		public override void ResolveTransform(Transform3D transformer)
		{
			// Perform necessary transforms on vertices before drawing.
			for (int i=0; i<VerticesNor.Length; i++)
			{
				// The view point is projected from the normalized point, so it must be computed
				// after it in the same pass.
				transformer.TransformWC3DToVRC3D(ref VerticesLog[i], out VerticesNor[i]);
				transformer.TransformVRC3DToVRC2d(ref VerticesNor[i], out VerticesView[i]);
			}

			// Sort polygons by depths - by both polygon and Z-values, based on transform.
			this.SortPolygonsBySurfaceNormals(transformer);
		}

		// Surfaces of the rectangle now need to have a method to obtain their sorted depth order.
		public override float CalculateDistanceSquaredCopMinimum(Transform3D transformer)
		{
			// Starts at float.MaxValue. With eight vertices always present, the result is always
			// one of the real distances.
			float dMin = float.MaxValue;

			for(int i=0; i<this.VerticesNor.Length; i++)
			{
				float d = transformer.ProjectionDistanceSquared(ref this.VerticesNor[i]);
				dMin = Math.Min(dMin, d);
			}

			return dMin;
		}

		/* First step in sorting by surface order. Going around perpendicular axis
		 * causes surfaces to be intersected. Sort from top down.
		 * 
		 * The base implementation uses same vertex. Let it be a star.
		 * 
		 * Figure 7.8 of
		 * Computer Graphics Principles and Practice, 2nd Edition, Foley et. al.
		 * Addison Wesley, 1990. */
		protected virtual void CalculateDotProductForPolygonSurfaces(Transform3D transformer)
		{
			// Unit normal for each axis-aligned surface face. Index offset 
			// corresponds to face order defined in EstablishExtents().
			Pt3D[] ptSurfaceNormals = new Pt3D[6];
			SetSurfaceNormals(ptSurfaceNormals);

			for(int i=0; i<ptSurfaceNormals.Length; i++)
			{
				Pt3D ptSurfaceNormalNor;

				// Transform the surface normal from world to VRC to eliminate the translation
				// portion of the transform, which would not produce a surface normal.
				transformer.TransformWC3DToVRC3DWithoutTranslation(ref ptSurfaceNormals[i], out ptSurfaceNormalNor);

				// Projection vector used to determine faces showing.
				byte vertexCommon = Edges[Polygons[i].EdgeIds[0]].VertexID1;
				Pt3D ptSurfaceCommonVertexNor = this.VerticesNor[vertexCommon];
				Pt3D ptProjectionVectorNor = transformer.ProjectionVector(ref ptSurfaceCommonVertexNor);

				float dp = Pt3D.DotProduct(ptProjectionVectorNor, ptSurfaceNormalNor);

				this.Polygons[i].ZOrderDotP = dp;
			}
		}
		
		// Return the dot product of the projection vector and the surface
		// normal given by three vertices.
		protected static float GetZorderDotProduct(Transform3D transformer, 
			ref Pt3D vertexCommon, ref Pt3D vertexA, ref Pt3D vertexB)
		{
			Pt3D surfaceNormal;
			Pt3D.CrossProductVertices(ref vertexCommon, ref vertexA, ref vertexB, out surfaceNormal);
			surfaceNormal.Unitize();

			Pt3D projectionVector = transformer.ProjectionVector(ref vertexCommon);

			float dotp = Pt3D.DotProduct(projectionVector, surfaceNormal);

			return dotp;
		}

		// Establish the order in which surfaces are drawn.
		private void SortPolygonsBySurfaceNormals(Transform3D transformer)
		{
			// Dot products must be refreshed before sorting, because the sort reads them.
			this.CalculateDotProductForPolygonSurfaces(transformer);

			// Bubble sort into descending dot product. Equal values keep their order. Render
			// paints in index order, so faces early in the array are painted over by later ones.
			for(int i=0; i<Polygons.Length-1; i++)
			{
				for(int j=0; j<Polygons.Length-1-i; j++)
				{
					if( Polygons[j].ZOrderDotP < Polygons[j+1].ZOrderDotP)
					{
						PolygonInfo temp = Polygons[j];
						Polygons[j] = Polygons[j+1];
						Polygons[j+1] = temp;
					}
				}
			}
		}

		// Locate the index in the Polygons array for a particular surface.
		protected int FindPolygonOffset(Surface surface)
		{
			// If no face matches, the loop ends with i equal to Polygons.Length, which is out of
			// range for the caller.
			int i = -1;

			for(i=0; i<Polygons.Length; i++)
			{
				if( Polygons[i].Surface == surface )
					break;
			}

			return i;
		}

		// True if vertexID is an endpoint of the edge containing the ID.
		private bool IsVertexOfPolygon(int iPolygon, sbyte idVertex)
		{
			bool bYes = false;

			for(int i=0; i<Polygons[iPolygon].EdgeIds.Length; i++)
			{
				int IDEdge = Polygons[iPolygon].EdgeIds[i];

				if( Edges[IDEdge].VertexID1 == idVertex 
					|| Edges[IDEdge].VertexID2 == idVertex )
				{
					bYes = true;
					break;
				}
			}
			
			return bYes;
		}

		// Draw the rectangle on the specified graphics surface.
		public override void Render(Graphics g)
		{
			// One buffer is reused for every face. Each surface call overwrites all four entries.
			PointF[] points = new PointF[4];		// Assumes rectangle just above the bottom face always.
			bool bContainedFilled = false;			// Have we drawn the interior objects so far?

			for(int i=0; i<=5; i++)
			{
				// Exclude interior faces but include exterior faces. Equality to zero has no real meaning.
				if( !this.DoSurface(i) )
					continue;

				// Draw things contained within the rectangle. Do the step only
				// before drawing the surfaces most nearly facing towards
				// the eye - which are always drawn last - and not previously
				// done. Usually need only do once, but there may be some cases
				// where both interiors and exteriors have different content
				// characteristics.
				if( !bContainedFilled && Polygons[i].IsFacingTowards() )
				{
					// Must allow containment objects to have their interiors drawn!
					this.RenderContainedObjects(g);
					bContainedFilled = true;
				}

				int nMilliseconds = 0;
				System.Threading.Thread.Sleep(nMilliseconds);
			
				// An exception while drawing one face is discarded, so the remaining faces still
				// draw.
				try
				{
					this.ArrangeAndRenderSurface(g, i, points);
				}
				catch(Exception)
				{
				}
			}

			// Should never happen since hidden surface removal is used.
			if( !bContainedFilled )
			{
				this.RenderContainedObjects(g);
			}
		}

		// Arrange the points of a surface polygon appropriately before being
		// passed to the owner for drawing. It is designed this way
		// so that IRect3DRender could be used to render other shapes by
		// passing along different vertices.
		protected virtual void ArrangeAndRenderSurface(Graphics g, int iPoly, PointF[] points)
		{
			FillArrayWithPolygonSurfaceVertices(iPoly, points);
							
			// Let the parent render the polygon surface.
			IRect3DRender render = (IRect3DRender)owner;
			// The facing direction chooses between the exterior and interior colours and inclusion
			// flags.
			Side side = Polygons[iPoly].IsFacingTowards() ? Side.Exterior : Side.Interior;
			render.RenderSurfaceFill(g, points, Polygons[iPoly].Surface, side);
			render.RenderSurfaceLines(g, points, Polygons[iPoly].Surface, side);
		}

		// May be implemented by descendent classes.
		protected virtual void RenderContainedObjects(Graphics g)
		{
		}

		// Set up the faces of the rectangle by pairing two edges into a face for
		// actual drawing. Need to account for the fact that edge 2 may need to
		// be drawn as CW.
		protected void FillArrayWithPolygonSurfaceVertices(int iPoly, PointF[] points)
		{
			for(int i=0; i<4; i++)
			{
				int id1 = Edges[this.Polygons[iPoly].EdgeIds[i]].VertexID1;
				int id2 = Edges[this.Polygons[iPoly].EdgeIds[i]].VertexID2;
				int nextID1 = Edges[this.Polygons[iPoly].EdgeIds[(i+1)%4]].VertexID1;
				int nextID2 = Edges[this.Polygons[iPoly].EdgeIds[(i+1)%4]].VertexID2;

				// Find out which vertex is common between this edge and its consecutive edge.
				int intersectingID = -1;
				if( id1 == nextID1 )
					intersectingID = id1;
				else if ( id2 == nextID1 )
					intersectingID = id2;
				else if( id1 == nextID2)
					intersectingID = id1;
				else if ( id2 == nextID2)
					intersectingID = id2;
					
				// Ensure proper vertices order for surface normal shading,
				// which must go around in CCW orientation.
				points[i] = this.VerticesView[intersectingID];
			}
		}

		// Logical coordinates.
		protected void FillArrayWithPolygonSurfaceVerticesLog(int iPoly, Pt3D[] points)
		{
			for(int i=0; i<4; i++)
			{
				int id1 = Edges[this.Polygons[iPoly].EdgeIds[i]].VertexID1;
				int id2 = Edges[this.Polygons[iPoly].EdgeIds[i]].VertexID2;
				int nextID1 = Edges[this.Polygons[iPoly].EdgeIds[(i+1)%4]].VertexID1;
				int nextID2 = Edges[this.Polygons[iPoly].EdgeIds[(i+1)%4]].VertexID2;

				// Find out which vertex is common between this edge and its consecutive edge.
				int intersectingID = -1;
				if( id1 == nextID1 )
					intersectingID = id1;
				else if ( id2 == nextID1 )
					intersectingID = id2;
				else if( id1 == nextID2)
					intersectingID = id1;
				else if ( id2 == nextID2)
					intersectingID = id2;
					
				// Ensure proper vertices order for surface normal shading,
				// which must go around in CCW orientation.
				points[i] = this.VerticesLog[intersectingID];
			}
		}

		// Get the view coordinate of a vertex.
		public void GetVertexView(int idVertex, out PointF vertexView)
		{
			vertexView = this.VerticesView[idVertex];
		}

		// Determines whether to allow drawing of a surface by taking into account whether
		// it should be included based on facing orientation.
		protected bool DoSurface(int iPoly)
		{
			// A face is drawn only if its flag for the current side is set. Interior faces
			// additionally require bEnableInteriors.
			bool bDraw = false;
			Side side = Polygons[iPoly].IsFacingTowards() ? Side.Exterior : Side.Interior;

			// Exclude interior faces but include exterior faces. Equality to zero has no real meaning.
			if( (Polygons[iPoly].IncludeExterior && side == Side.Exterior)
				|| (Polygons[iPoly].IncludeInterior && side == Side.Interior) )
			{
				// Interiors can be explicitly included or excluded.
				if( bEnableInteriors || side == Side.Exterior )
				{
					bDraw = true;
				}
			}

			return bDraw;
		}

		// Test whether the passed point is contained in (hit) the rectangle. If it is, create a new HitResult3D
		// object, which erases previous stuff. If not then leave the hit result object alone and return what
		// was passed.
		public override HitResult3D HitTest(ref PointF ptTest)
		{
			HitResult3D hit = null;

			// Check if the point is contained in the rectangle bounds.
			RectangleF rect = new RectangleF(this.VerticesView[0].X, this.VerticesView[0].Y, 0.0f, 0.0f);
			for(int i=1; i<this.VerticesView.Length; i++)
			{
				rect = RectangleF.Union(rect, new RectangleF(this.VerticesView[i].X, this.VerticesView[i].Y, 0.0f, 0.0f ));
			}

			// Specific surfaces can only be obtained correctly if the end user enumerates through all containers and
			// figures individually and calls the function for each one individually. Basically this exposes the
			// kind of figure and their surfaces and sizes to the user so they can do meaningful things with them.
			if( rect.Contains(ptTest) )
			{
				PointF[] points = new PointF[4];	// Assumes rectangle just above the bottom face always.
				bool bContainedFilled = false;				// Have we drawn the interior objects so far?

				// Make sure that interior objects only get tested once - at the end.
				// Also windows include the closing edges, which requires sorting, so we do that too.
				for(int i=5; i>=0; i--)
				{
					// Exclude interior faces but include exterior faces. Equality to zero has no real meaning.
					if( !this.DoSurface(i) )
						continue;

					// Draw things contained within the rectangle. Do the step only
					// before testing surfaces most nearly facing toward
					// the eye - which are always drawn last - are always
					// tested first, and not previously done.
					if( !bContainedFilled && Polygons[i].IsFacingAway() )
					{
						hit = this.HitTestContainedObjects(ref ptTest);

						bContainedFilled = true;

						// Return to user immediately if something was hit, because it's always going to be on top.
						if( hit != null )
							return hit;
					}

					hit = this.ArrangeAndHitTestSurface(i, points, ref ptTest);

					// Return to user immediately if something was hit, because it's always going to be on top.
					if( hit != null )
						return hit;
				}

				// Should never happen since hidden surface removal is used.
				if( !bContainedFilled )
				{
					// Fallback matching Render when no drawn face triggered the child test.
					hit = this.HitTestContainedObjects(ref ptTest);
					bContainedFilled = true;
				}
			}
            
			return hit;
		}

		// Arrange the points of a surface polygon appropriately before being
		// passed to the owner for hit testing - for identification purposes.
		// It is designed this way so that IRect3DRender could be used to
		// characterize other shapes by passing along different vertices.
		public virtual HitResult3D ArrangeAndHitTestSurface(int iPoly, PointF[] points, ref PointF ptTest)
		{
			HitResult3D hit = null;

			/* Use GraphicsPath to identify a point within a 2D polygon - not one
				* in space but one projected on the 2D plane as we are doing here. */
			FillArrayWithPolygonSurfaceVertices(iPoly, points);
			GraphicsPath path = new GraphicsPath();
			path.AddPolygon(points);
			path.CloseFigure();

			// The test is done in 2D on the projected polygon, not in space.
			if( path.IsVisible(ptTest) )
			{
				// Must capture the rectangle itself, and child
				// objects will set the parent if found otherwise.
				Side side = Polygons[iPoly].IsFacingTowards() ? Side.Exterior : Side.Interior;
				// A new result is created only on a hit. A miss returns null, and the caller keeps
				// its earlier result.
				hit = new HitResult3D(this, owner, owner, Polygons[iPoly].Surface, side);	// Anything that directly incorporates the 3D engine, base or descendant.
			}

			return hit;
		}

		// May be implemented by descendent classes.
		public virtual HitResult3D HitTestContainedObjects(ref PointF ptTest)
		{
			return null;
		}

		// Write image map info. Base class writes whole thing. Descendent
		// classes must control this because they what is inside.
		public override void WriteImageMap(object appContext)
		{
			PointF[] points = new PointF[4]; 

			// Reverse paint order, so the topmost faces are written first.
			for(int i=5; i>=0; i--)
			{
				// Exclude interior faces but include exterior faces. Equality to zero has no real meaning.
				if( !this.DoSurface(i) )
					continue;

				ArrangeAndWriteImageMapForSurface(appContext, i, points);
			}
		}

		// Arrange the points of a surface polygon appropriately before being
		// passed to the owner for image mapping - for identification 
		// purposes. It is designed this way so that IRect3DRender could be 
		// used to characterize other shapes by passing along different 
		// vertices.
		protected virtual void ArrangeAndWriteImageMapForSurface(object appContext, int iPoly, PointF[] points)
		{
			FillArrayWithPolygonSurfaceVertices(iPoly, points);

			IRect3DRender render = (IRect3DRender)owner;
			render.WriteImageMap(appContext, points);
		}
	}
}
