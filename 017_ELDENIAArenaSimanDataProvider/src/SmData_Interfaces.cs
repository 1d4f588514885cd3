/*
 * Declares contracts for bool-returning do and undo steps on a runtime, and for holding-area
 * access.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    using System.Windows.Forms;

    public interface IHistoryEvent
    {
        bool Do(IRuntime rt);
        bool Undo(IRuntime rt);
    }

    public interface IHoldingAreaProvider
    {
        HoldingArea HoldingArea { get; }
    }
}
