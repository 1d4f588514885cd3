/*
 * Stands for a user key-hit record with no data of its own: Parse reads nothing, and Do and Undo
 * throw NotSupportedException, so the event may be read from a file but must not be applied or
 * reverted.
 */
using System;
using ELDENIA.DebugTrace;
using ELDENIA.Arena.SimanDataProvider.Structs;


namespace ELDENIA.Arena.SimanDataProvider
{
    public class UserKeyhitEvent : SmEvent
    {
        #region Constants

        public new const int Type = 26;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for reading an event from the file
        /// </summary>
        public UserKeyhitEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        #endregion

        #region Wethods override

        /// <summary>
        /// Empty, since no fields are read for this record.
        /// </summary>
        protected override void Parse(PbkFile file, int docVersion)
        {

        }

        protected override bool Do(IRuntime rt)
        {
            throw new NotSupportedException(
                "The method is not used.");
        }

        protected override bool Undo(IRuntime rt)
        {
            throw new NotSupportedException(
                "The method is not used.");
        }

        #endregion
    }

}
