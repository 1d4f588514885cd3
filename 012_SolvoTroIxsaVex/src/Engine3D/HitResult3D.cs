/*
 * Holds the outcome of a hit test as a read-only record of the figure struck, its owner, an
 * application object, and the surface and side hit, all fixed by the constructor.
 */
using System.Windows.Forms;


namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// The base Fig3D.HitTest returns null, so an instance comes only from figures that override
	/// it.
	/// </summary>
	public class HitResult3D
	{
		private Fig3D propFig3D;
		public Fig3D Fig3D { get { return(this.propFig3D); } }


		private object propOwner;
		public object Owner { get { return(this.propOwner); } }


		private object propAppObject;
		public object AppObject { get { return(this.propAppObject); } }


		private Surface propHitSurface;
		public Surface HitSurface { get { return(this.propHitSurface); } }


		private Side propHitSide;
		public Side HitSide { get { return(this.propHitSide); } }


		/// <summary>
		/// Description is not available.
		/// </summary>
		public HitResult3D(Fig3D fig3D, object owner, object appObject, Surface surface, Side side)
		{
			this.propFig3D = fig3D;
			this.propOwner = owner;
			this.propAppObject = appObject;
			this.propHitSurface = surface;
			this.propHitSide = side;
		}
	}
}
