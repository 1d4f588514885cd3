/*
 * Represents an entity initialization status event, type 22, built from a PbkFile and document
 * version through the SmEvent base constructor. Parse reads nothing, so no fields come from the
 * file. Do and Undo both throw NotSupportedException instead of returning a result.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
  //***************************************************************************
  /// <summary>
  /// Entity initialization status event.
  /// </summary>
  //---------------------------------------------------------------------------
  public class InitStatusEvent : SmEvent
  {
    /// <summary>Event type identifier.</summary>
    public const int Type = 22;

    //-------------------------------------------------------------------------
    public InitStatusEvent(PbkFile file, int docVersion)
      : base(file, docVersion)
    {
    }

    //-------------------------------------------------------------------------
    protected override void
    Parse(PbkFile file, int docVersion)
    {
    }

    //-------------------------------------------------------------------------
    protected override bool
    Do(IRuntime rt)
    {
      // Calling Do throws rather than returning true or false, so this event never applies a
      // change to the runtime.
      throw new System.NotSupportedException("The method is not used.");
    }

    //-------------------------------------------------------------------------
    protected override bool
    Undo(IRuntime rt)
    {
      // Undo throws the same way as Do, so this event offers no reversal.
      throw new System.NotSupportedException("The method is not used.");
    }
  }
}
