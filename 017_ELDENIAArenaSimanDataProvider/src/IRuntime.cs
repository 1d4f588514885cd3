/*
 * Exposes a read-only current RuntimeState to whatever implements it.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    public interface IRuntime
    {
        RuntimeState State { get; }
    }
}
