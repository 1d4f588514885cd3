using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The PlaybackMarker event type is used internally by SMDataProvider.
    /// </summary>
    public class PlaybackMarker : SmEvent
    {
        #region Constants

        public const int Type = 12;

        #endregion

        #region Members

        /// <summary>
        /// Flag associated with the PlaybackMarker record.
        /// </summary>
        int _ClearSystem;
        #endregion

        #region Constructors

        /// <summary>
        /// These records derive from SmEvent directly and call no base Parse.
        /// </summary>
        public PlaybackMarker(PbkFile file, int docVersion) : base(file, docVersion) { }

        public PlaybackMarker(int clearSystem)
        {
            _ClearSystem = clearSystem;
        }
        #endregion

        #region Properties

        public int ClearSystem
        {
            get { return _ClearSystem; }
        }

        public override string Name
        {
            get { return "Marker"; }
        }
        #endregion

        #region Serialization

        protected override void Parse(PbkFile file, int docVersion)
        {
            // The whole record body is this single integer.
            _ClearSystem = file.ReadInt();
        }
        #endregion

        #region Methods
        // PlaybackMarker events are ignored so these methods will never be called
        protected override bool Do(IRuntime rt)
        {
            // Throwing makes any attempt to apply or undo a marker fail immediately instead of
            // silently changing nothing.
            throw new NotSupportedException("The method is not used.");
        }

        protected override bool Undo(IRuntime rt)
        {
            throw new NotSupportedException("The method is not used.");
        }
        #endregion
    }
}
