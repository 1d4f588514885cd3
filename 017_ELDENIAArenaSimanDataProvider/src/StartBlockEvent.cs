/*
 * Marks a start-block record in the playback file: it carries no payload, so Parse reads no data,
 * and both Do and Undo throw NotSupportedException, so callers must not replay or revert it.
 */
using System;
using ELDENIA.Arena.SimanDataProvider.Structs;

namespace ELDENIA.Arena.SimanDataProvider
{

    public class StartBlockEvent : SmEvent
    {
        #region Constants

        public new const int Type = 28;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for reading an event from the file
        /// </summary>
        public StartBlockEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        #endregion

        #region Wethods override

        /// <summary>
        /// Empty because the record has no fields of its own to read.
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
