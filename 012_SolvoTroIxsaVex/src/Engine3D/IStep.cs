using System.Drawing;

namespace SolvoTro.IxsaVex.Engine3D
{
	/// <summary>
	/// IStep underlies objects responsible for the construction of 3D surfaces (e.g. Cone3D, Cube3D, Cylinder3D)
	/// that process step events (e.g. adding a new segment, column, etc.); its purpose is to define the core
	/// interactions between stepping objects and the shape that is stepped on:
	/// </summary>
	public interface IStep
	{
		/// <summary>
		/// Applies one step of valStep along the given axis to a surface side, returning the step
		/// points by reference.
		/// </summary>
		void ProcessStep(Graphics g, Surface surface, Side side, AxisOrientation axisOrientationStep, double valStep, ref PointF ptStep, ref PointF ptStepParallel);

		/// <summary>
		/// Returns the rules for stepping along the edge idEdge of the given surface side.
		/// </summary>
		StepRules [] GetStepRules(Surface surface, Side side, int idEdge);

	}

}
