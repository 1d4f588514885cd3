/*
 * Holds the decoration parameters that an IStep owner returns from GetStepRules as an array; the
 * Rect3D surface renderers pass that array to RenderSurfaceDecorationDriver only when it is not
 * null. Each property just reads or writes its own backing field, with no checks or conversions.
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// Summary description for StepRules.
	/// </summary>
	public struct StepRules
	{
		private AxisOrientation propAxisOrientationStep;
		public AxisOrientation AxisOrientationStep
		{
			get
			{
				return this.propAxisOrientationStep;
			}
			set
			{
				this.propAxisOrientationStep = value;
			}
		}

		/// <summary>
		/// ValFirst is a double, while Interval and ParallelOffset are floats, so mixing them in
		/// arithmetic promotes the result to double.
		/// </summary>
		private double propValFirst;
		public double ValFirst
		{
			get
			{
				return this.propValFirst;
			}
			set
			{
				this.propValFirst = value;
			}
		}

		private Pt3D propPtFirst;
		public Pt3D FirstPoint
		{
			get
			{
				return this.propPtFirst;
			}
			set
			{
				this.propPtFirst = value;
			}
		}

		private Pt3D propPtCutoff;
		public Pt3D CutoffPoint
		{
			get
			{
				return this.propPtCutoff;
			}
			set
			{
				this.propPtCutoff = value;
			}
		}

		private float propInterval;
		public float Interval
		{
			get
			{
				return this.propInterval;
			}
			set
			{
				this.propInterval = value;
			}
		}			

		private AxisOrientation propAxisOrientationParallel;
		public AxisOrientation AxisOrientationParallel
		{
			get
			{
				return this.propAxisOrientationParallel;
			}
			set
			{
				this.propAxisOrientationParallel = value;
			}
		}

		private float propParallelOffset;
		public float ParallelOffset
		{
			get
			{
				return this.propParallelOffset;
			}
			set
			{
				this.propParallelOffset = value;
			}
		}

		/// <summary>
		/// Explicit constructor.
		/// </summary>
		public StepRules(AxisOrientation axisOrientationStep, double valFirst, Pt3D ptFirst, Pt3D ptCutoff, float interval, AxisOrientation axisOrientationParallel, float parallelOffset)
		{
			// Every field is assigned here, because a struct constructor must set all of its
			// fields before it returns.
			propAxisOrientationStep = axisOrientationStep;
			propValFirst = valFirst;
			propPtFirst = ptFirst;
			this.propPtCutoff = ptCutoff;
			this.propInterval = interval;
			this.propAxisOrientationParallel = axisOrientationParallel;
			this.propParallelOffset = parallelOffset;
		}
	}
}
