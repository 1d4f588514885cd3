/*
 * 3D projection kind, either Axonometric (0) or Perspective (1).
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	public enum Projection : int
	{
		Axonometric = 0,
		Perspective = 1
	};
}
