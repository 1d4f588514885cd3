/*
 * Contract for including surfaces, enabling interiors and resolving a Transform3D.
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	public interface IRect3DWrapper
	{
		void IncludeSurface(Surface surface, bool bInclude);

		void EnableInteriors(bool bEnable);

		void ResolveTransform(Transform3D transformer);
	}
}
