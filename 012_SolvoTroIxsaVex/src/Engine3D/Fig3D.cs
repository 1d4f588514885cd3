using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Engine3D
{
	#region Fig3D class

	/// <summary>
	/// A 3D figure (solid) that lives in a 3D world.
	/// </summary>
	public abstract class Fig3D : IComparable
	{
		#region Fig3D class - Variable Declarations

		/// <summary> The upper left corner of a three dimensional bounding box in world coordinates. </summary>
		internal Pt3D originPoint;

		/// <summary>
		/// The owner is the object that is contributing to the display.
		/// It is used mostly by external code, but is critical for us
		/// to be able to provide constructs like an 'image map'.
		/// </summary>
		internal object owner = null;

		/// <summary>
		/// The distance-squared between the center of projection and this figure.
		/// Distance is measured with respect to the figure's center.
		/// </summary>
		internal float distanceSquaredCop;
		#endregion Fig3D class - Variable Declarations


		#region Fig3D class - Constructors

		/// <summary>
		/// Description is not available.
		/// </summary>
		public Fig3D(object owner, Pt3D originPoint)
		{
			this.owner = owner;
			this.originPoint = originPoint;
		}

		#endregion Fig3D class - Constructors


		#region Fig3D class - Pure Methods

		/// <summary>
		/// Description is not available.
		/// </summary>
		public abstract void FlipXY();


		/// <summary>
		/// Description is not available.
		/// </summary>
		public abstract void FlipXYWithXDown(float xExtentAdj);


		/// <summary>
		/// Description is not available.
		/// </summary>
		public abstract void Translate(ref Pt3D ptTranslation);


		/// <summary>
		/// Description is not available.
		/// </summary>
		public abstract void ResolveTransform(Transform3D transformer);


		/// <summary>
		/// Description is not available.
		/// </summary>
		public abstract float CalculateDistanceSquaredCopMinimum(Transform3D transformer);


		/// <summary>
		/// Description is not available.
		/// </summary>
		public abstract void Render(Graphics g);


		/// <summary>
		/// Description is not available.
		/// </summary>
		public abstract void WriteImageMap(object appContext);

		#endregion Fig3D class - Pure Methods


		#region Fig3D class - Normal Methods


		/// <summary>
		/// Description is not available.
		/// </summary>
		public Pt3D GetOrigin()
		{
			return(originPoint);
		}


		/// <summary>
		/// Description is not available.
		/// </summary>
		public object GetOwner()
		{
			return(owner);
		}


		/// <summary>
		/// Description is not available.
		/// </summary>
		public virtual float GetWidth()
		{
			return(0.0f);
		}


		/// <summary>
		/// Description is not available.
		/// </summary>
		public virtual float GetHeight()
		{
			return(0.0f);
		}


		/// <summary>
		/// Description is not available.
		/// </summary>
		public virtual float GetDepth()
		{
			return(0.0f);
		}


		/// <summary>
		/// Description is not available.
		/// </summary>
		public void TrackDistanceSquaredCop(float distanceSquaredCop)
		{
			this.distanceSquaredCop = distanceSquaredCop;
		}


		/// <summary>
		/// Description is not available.
		/// </summary>
		public int CompareTo(object o)
		{
			// The sort runs in descending distance, so the farthest figures come first and are
			// drawn first, with nearer figures painted over them.
			int r;

			// The argument must be a Fig3D; any other type throws InvalidCastException on this
			// cast.
			if(this.distanceSquaredCop < ((Fig3D)o).distanceSquaredCop)
				r = 1;
			else if(this.distanceSquaredCop > ((Fig3D)o).distanceSquaredCop)
				r = -1;
			else
				r = 0;

			return(r);
		}


		/// <summary>
		/// Description is not available.
		/// </summary>
		public virtual HitResult3D HitTest(ref PointF ptTest)
		{
			// The base figure is never hit; subclasses that support hit testing override this.
			HitResult3D hr = null;

			return(hr);
		}

		/// <summary>
		/// Drive the logic to render a sweep of lines on a given surface and side, on a figure. 
		/// based on models like Excel, MATLAB, and Mathematica for stepping through data.
		/// </summary>
		/// <param name="stepRules">Passed in as an array of StepRules to accommodate linear and matrix surfaces.</param>
		protected void RenderSurfaceDecorationDriver(Graphics g, Surface surface, Side side,
			Transform3D transformer, StepRules[] stepRules)
		{
			// Each rule is applied in array order, one sweep at a time.
			for(int i=0; i<stepRules.Length; i++)
			{
				this.RenderSurfaceDecoration(g, surface, side, transformer, stepRules[i]);
			}
		}

		/// <summary>
		/// Driver logic to render one sweep of lines on a given surface and side, on a figure. 
		/// The logic is based on models like Excel, MATLAB, and Mathematica for stepping through data.
		/// </summary>
		protected void RenderSurfaceDecoration(Graphics g, Surface surface, Side side,
			Transform3D transformer, StepRules stepRules)
		{
			/// refers to a Chart figure - who'll give us some sizing information
			IStep stepper = (IStep)owner;

			/// determines whether abort necessary - or iteration to "world limits" only
			bool respectCutoff = true;
			// Cutoff at or beyond the first point means an ascending sweep, stopping once delta
			// goes negative; otherwise the sweep descends.
			switch(stepRules.AxisOrientationStep)
			{
				case AxisOrientation.xAxis:
					respectCutoff = stepRules.CutoffPoint.X>=stepRules.FirstPoint.X ? true : false;
					break;
				case AxisOrientation.yAxis:
					respectCutoff = stepRules.CutoffPoint.Y>=stepRules.FirstPoint.Y ? true : false;
					break;
				case AxisOrientation.zAxis:
					respectCutoff = stepRules.CutoffPoint.Z>=stepRules.FirstPoint.Z ? true : false;
					break;
			}

			/// setup for first iteration (and subsequence iterations)
			double stepValue = stepRules.ValFirst;
			Pt3D tWC = stepRules.FirstPoint;
			// Each step draws a segment from the stepped point to its copy shifted by
			// ParallelOffset along the parallel axis.
			Pt3D tWCFinite = tWC;

			/// drive iterations around using hydraulics details of a for-loop
			bool keepStepping = true;
			// The first point is always processed, even when it already lies past the cutoff.
			while(keepStepping)
			{
				/// compute the finite point
				tWCFinite = tWC;
				switch(stepRules.AxisOrientationParallel)
				{
					case AxisOrientation.xAxis: tWCFinite.X += stepRules.ParallelOffset; break;
					case AxisOrientation.yAxis: tWCFinite.Y += stepRules.ParallelOffset; break;
					case AxisOrientation.zAxis: tWCFinite.Z += stepRules.ParallelOffset; break;
				}
				
				/// project from access point offsets into logical 2D points
				PointF twVRC;
				PointF tfVRC;
				transformer.TransformWC3DToVRC2d(ref tWC, out twVRC);
				transformer.TransformWC3DToVRC2d(ref tWCFinite, out tfVRC);

				/// method in Chart2D figure surveys the orientation and consults
				/// StepRules through traversal to figure out where to render (around figure)
				/// and where to draw or whether to not draw at all.
				stepper.ProcessStep(g, surface, side, stepRules.AxisOrientationStep, stepValue, ref twVRC, ref tfVRC);

				/// compute for next possible iteration - if iteration occurs
				float delta = 0f;
				// The label value always increases, even when the world position decreases. For
				// example, with Interval -2, ValFirst 0 gives labels 0, 2, 4.
				stepValue += Math.Abs(stepRules.Interval);  // abs adjusts for asc/desc

				/// iterates am interlude assignments here
				switch(stepRules.AxisOrientationStep)
				{
					case AxisOrientation.xAxis:
						tWC.X += stepRules.Interval;
						// Example: first 0, cutoff 10, interval 2 processes 0, 2, ..., 10, and
						// stops once tWC reaches 12 and delta is -2.
						delta = stepRules.CutoffPoint.X - tWC.X;
						break;
					case AxisOrientation.yAxis:
						tWC.Y += stepRules.Interval;
						delta = stepRules.CutoffPoint.Y - tWC.Y;
						break;
					case AxisOrientation.zAxis:
						tWC.Z += stepRules.Interval;
						delta = stepRules.CutoffPoint.Z - tWC.Z;
						break;
				}

				/// allowable so long as this next iteration is not beyond bounds of world
				if(respectCutoff)
					keepStepping = delta>=0f ? true : false;
				else
					keepStepping = delta<=0f ? true : false;
			}
		}

		#endregion Fig3D class - Normal Methods
	}
	#endregion
}
