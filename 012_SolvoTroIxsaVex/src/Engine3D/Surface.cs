/*
 * Six box faces numbered 0 to 5; Size equals 6, the number of faces.
 */
namespace SolvoTro.IxsaVex.Engine3D
{
	public enum Surface : int
	{
		Bottom = 0,
		Back = 1,
		Right = 2,
		Front = 3,
		Left = 4,
		Top = 5,
		Size = 6
	}
}
