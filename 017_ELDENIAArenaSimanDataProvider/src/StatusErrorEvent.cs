/*
 * Represents a status-error record tied to an object id. The initializing constructor sets ObjId,
 * while the file path goes through Parse, which reads nothing and sets ObjId to 0. Do and Undo
 * both throw NotSupportedException, so the event can be created and inspected but not applied or
 * reverted.
 */
using System;
using ELDENIA.DebugTrace;
using ELDENIA.Arena.SimanDataProvider.Structs;

namespace ELDENIA.Arena.SimanDataProvider
{

    public class StatusErrorEvent : SmEvent
    {
        #region Constants

        public new const int Type = 31;

        #endregion

        #region Private fields

        private int _ObjId;

        #endregion

        #region Public Properties

        public int ObjId
        {
            get
            {
                return _ObjId;
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor for reading an event from the file
        /// </summary>
        public StatusErrorEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {

        }

        /// <summary>
        /// Constructor for initialize an event
        /// </summary>
        public StatusErrorEvent(int objId)
        {
            _ObjId = objId;
        }

        #endregion

        #region Wethods override

        protected override void Parse(PbkFile file, int docVersion)
        {
            // Consumes no bytes from the file, so a record read this way always reports ObjId 0.
            _ObjId = 0;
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
