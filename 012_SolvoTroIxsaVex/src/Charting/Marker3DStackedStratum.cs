using System.Drawing.Drawing2D;
using System.Web.UI;
using Bravolix.Utilities;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A specific stratum class for user in SURFACE chart, it is a left to right stratum
	/// approximately 8 times as wide as it is high, with support for 6 transparent
	/// planes to contain multiple strata each with a different color backgground and transparency.
	/// The Renderer for this harness expects only a marker associated with one of the six available
	/// data planes, and then the whole triangular prism contains one data plane, but the prism
	/// containing the data plane is rendered only once, with multiple biases, planes colored in the back
	/// appear behind the front most into the page, and the data "wraps" around the back of the stratum
	/// </summary>
	public class Marker3DStackedStratum : IRect3DWrapper {
		/// <summary>
		/// 3D representation for a multi-stratum stack, heights are relative, corners oriented CCW starting in 
		/// upper left, as an example 
		/// ___
		/// \  \
		///  \__\
		///  
		///  the front plane of the rectangle is the one with depth zero,
		///  the back plane of the rectangle is the free standing one with depth of the
		///  total depth of the 3D object.
		///  
		///  Each stratum is drawn on one of the six supported planes ONLY, there is NO
		///  support for overlapping planes, only such that they are stacked in the only
		///  fashion... Height in world coordinates DOES NOT relate to height in relative
		///  coordinates
		///  
		///  Stacking produces borders on the surface
		///  
		///  
		///    _____
		///   /    /<---repeating stratum3
		///  /___ /
		///  | 4 | 4 <-- stratum 3
		///  _______
		/// /2  _/_ /<-- repeat stratum1
		////__/1_/__/
		/// stratum 1
		///
		/// 
		///      1      2      3       4     5        6
		/// +-------+-------+-------+-------+------+------+
		/// | Front | Right |  Top  | Back  | Left | Base |
		/// +-------+-------+-------+-------+------+------+
		/// </summary>
		internal StratumStack3D stack3D;

		/// <summary>
		/// Wraps a StratumStack3D; heights given to AddStratum are relative, not world units.
		/// </summary>
		public Marker3DStackedStratum (Pt3D originPoint, float width, float height, float depth) {
			stack3D = new StratumStack3D (originPoint, width, height, depth);
		}
		
		/// <summary>
		/// One height: a flat stratum.
		/// </summary>
		public void AddStratum (object owner, float height) {
			this.stack3D.AddStratum (owner, height);
		}

		/// <summary>
		/// Two heights: a stratum sloping along the given axis.
		/// </summary>
		public void AddStratum (object owner, float heightA, float heightB, AxisOrientation axisOrientation) {
			this.stack3D.AddStratum (owner, heightA, heightB, axisOrientation);
		}

		/// <summary>
		/// Four heights, one per top corner.
		/// </summary>
		public void AddStratum (object owner, float heightA, float heightB,	float heightC, float heightD) {
			this.stack3D.AddStratum (owner, heightA, heightB, heightC, heightD);
		}

		/// <summary>
		/// Count as reported by the stack, which may differ from the number of AddStratum calls.
		/// </summary>
		public int GetLogicalStrataCount() {
			return this.stack3D.GetLogicalStrataCount();
		}

		/// <summary>
		/// Defined for easier programming innthis domain.
		/// </summary>
		/// <param name="marker3DStratumStack">the stratum stack</param>
		/// <returns>the rect3d reference</returns>
		public static implicit operator Rect3D (Marker3DStackedStratum marker3DStratumStack) {
			// Hands out the stack itself as a Rect3D.
			return marker3DStratumStack.stack3D;
		}

	
		#region IRect3DWrapper implementation
		public Pt3D OriginPoint {
			get {
				return this.stack3D.GetOrigin();
			}
		}

		public float Width {
			get {
				return this.stack3D.GetWidth();
			}
		}
		public float Height {
			get {
				return this.stack3D.GetHeight();
			}
		}
		public float Depth {
			get {
				return this.stack3D.GetDepth();
			}
		}

		public void IncludeSurface( Surface surface, bool bInclude ) {
			stack3D.IncludeSurface( surface, bInclude );
		}

		public bool IsSurfaceIncluded( Surface surface, Side side ) {
			return stack3D.IsSurfaceIncluded( surface, side );
		}

		public void EnableInteriors( bool bEnable ) {
			this.stack3D.EnableInteriors( bEnable );
		}

		/// <summary>
		/// Marks an edge shared with a neighbor.
		/// </summary>
		public void SetSharedEdge( Edge edge, bool bIsShared ) {
			this.stack3D.SetSharedEdge( edge, bIsShared );
		}

		public void ResolveTransform( Transform3D transformer ) {
			this.stack3D.ResolveTransform( transformer );
		}
		#endregion


	}
}
