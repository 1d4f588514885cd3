using System.Drawing.Drawing2D;
using System.Web.UI;
using Bravolix.Utilities;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// This class serves a special function it is the same as the Marker3DStratumStack,
	/// except that it allows for the subdivision of its surfaces in the Coop mode,
	/// whereas, the regular class was not prepared for the external subdivision of its
	/// surfaces.. so care should be taken to select the object which we are manipulating.
	/// </summary>
	public class Marker3DStratumStackCoop : IRect3DWrapper{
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
		private StratumStack3DCoop stack3D;

		/// <summary>
		/// Same as the non-coop stack, but each stratum is tied to the given single-file container
		/// so its faces can be subdivided there.
		/// </summary>
		public Marker3DStratumStackCoop (Pt3D originPoint, 
						   float width, 
						   float height, 
						   float depth, 
						   Rect3DSingleFileStratumStackCoop containerSFCoop) {
			stack3D = new StratumStack3DCoop(originPoint, width, height, depth, containerSFCoop);
		}
		
		/// <summary>
		/// stratumID ties the stratum to its slot in the container; the height is relative.
		/// </summary>
		public void AddStratum (object owner, float height, int stratumID) {
			this.stack3D.AddStratum (owner, height, stratumID);
		}

		/// <summary>
		/// Two heights, sloping along the given axis.
		/// </summary>
		public void AddStratum (object owner, float heightA, float heightB, AxisOrientation axisOrientation, int stratumID) {
			this.stack3D.AddStratum (owner, heightA, heightB, axisOrientation, stratumID);
		}

		/// <summary>
		/// Four heights, one per top corner.
		/// </summary>
		public void AddStratum (object owner, float heightA, float heightB,	float heightC, float heightD, int stratumID) {
			this.stack3D.AddStratum (owner, heightA, heightB, heightC, heightD, stratumID);
		}

		public int GetLogicalStrataCount() {
			return this.stack3D.GetLogicalStrataCount();
		}

		/// <summary>
		/// Defined for easier programming innthis domain.
		/// </summary>
		/// <param name="marker3DStratumStackCoop">the stratum stack</param>
		/// <returns>the rect3d reference</returns>
		public static implicit operator Rect3D (Marker3DStratumStackCoop marker3DStratumStackCoop) {
			// Hands out the coop stack itself as a Rect3D.
			return marker3DStratumStackCoop.stack3D;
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
