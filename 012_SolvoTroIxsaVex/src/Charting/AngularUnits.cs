/*
 * Names the two angle units, Degrees as 0 and Radians as 1.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum AngularUnits
    {
		Degrees = 0,
		Radians = 1
    }
}
