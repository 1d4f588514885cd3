using System;
using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Summary description for Spot3DSymbol.
	/// </summary>
	public class Spot3DSymbol : Spot3D
	{
		internal Pt3D symbolPriorPoint;
		internal PointF symbolPriorViewPoint;

		internal PointF stickEndViewPoint;

		/// <summary>
		/// Overloaded constructor.
		/// </summary>
		/// <param name="owner">The spot's owner.</param>
		/// <param name="originPoint">The spot's origin as Pt3D.</param>
		/// <param name="symbolPriorPoint">The symbol's prior image.</param>
		public Spot3DSymbol(Object owner, Pt3D originPoint, Pt3D symbolPriorPoint): base(owner, originPoint)
		{
			this.symbolPriorPoint = symbolPriorPoint;
			this.symbolPriorViewPoint = PointF.Empty;
		}

		/// <summary>
		/// Get the point symbol as view.
		/// </summary>
		/// <returns>a point as the symbol in view.</returns>
		public PointF GetPointSymbolView()
		{
			return this.originViewPoint;
		}

		/// <summary>
		/// Get the point for the incremental difference between current symbol and prior symbol.
		/// </summary>
		/// <returns>a point for the incremental difference between current symbol and prior symbol.</returns>
		public PointF GetPointSymbolPriorView()
		{
			return this.symbolPriorViewPoint;
		}

		/// <summary>
		/// Get the point for the end of the line representing the trace.
		/// </summary>
		/// <returns>a point as the end of the line representing the trace.</returns>
		public PointF GetPointStickEndView()
		{
			return this.stickEndViewPoint;
		}

		public override void FlipXY()
		{
			base.FlipXY();

			float temp = this.symbolPriorPoint.X;

			this.symbolPriorPoint.X = this.symbolPriorPoint.Y;
			this.symbolPriorPoint.Y = temp;
		}

		public override void FlipXYWithXDown(float xExtentAdj)
		{
			// The base flips the origin first; symbolPriorPoint then uses the same xExtentAdj, so
			// both points mirror alike.
			base.FlipXYWithXDown(xExtentAdj);	// moved for calculating correct translated height

			float temp = xExtentAdj - this.symbolPriorPoint.X;

			this.symbolPriorPoint.X = this.symbolPriorPoint.Y;
			this.symbolPriorPoint.Y = temp;
		}

		/// <summary>
		/// Translate this spot3d by ptTranslation (const).
		/// </summary>
		/// <param name="ptTranslation"></param>
		public override void Translate(ref Pt3D ptTranslation)
		{
			base.Translate(ref ptTranslation);

			this.symbolPriorPoint.Translate(ref ptTranslation);
		}

		/// <summary>
		/// Resolve the VRC counterparts for the rect3d given transformer.
		/// </summary>
		/// <param name="transformer"></param>
		public override void ResolveTransform(Transform3D transformer)
		{
			// The base already computes originNorPoint and originViewPoint, so the next two lines
			// recompute the same values.
			base.ResolveTransform(transformer);

			transformer.TransformWC3DToVRC3D(ref this.originPoint, out this.originNorPoint);
			transformer.TransformVRC3DToVRC2d(ref this.originNorPoint, out this.originViewPoint);
			transformer.TransformWC3DToVRC2d(ref this.symbolPriorPoint, out this.symbolPriorViewPoint);

			Pt3D tempPt = originPoint;
			// The stick end is the origin dropped to y = 0, so the stick runs from the point down
			// to the base plane.
			tempPt.Y = 0.0F;

			transformer.TransformWC3DToVRC2d(ref tempPt, out this.stickEndViewPoint);
		}
	}
}
