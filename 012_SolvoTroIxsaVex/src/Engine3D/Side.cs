/*
 * Surface side; towards aliases Exterior (1) and away aliases Interior (0).
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	public enum Side : int
	{
        Interior = 0,
        Exterior = 1,
        towards = Exterior,
        away = Interior
	}
}
