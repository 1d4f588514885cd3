/*
 * Limit fill choices: Off at 0, then Outside and Inside.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum LimitFillMode
    {
        Off = 0,
        Outside,
        Inside
    }
}
