/*
 * Transform3D declares no members of its own.
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	public class Transform3D
	{
	}
}
