/*
 * Applies a recorded resource-state change during playback, either read from a PbkFile or built
 * from a resource id and state index. Do saves the resource's current state index and switches to
 * the new one unless the resource is filtered, and Undo puts the saved index back only if Do made
 * the change.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    public class ChgResourceStateEvent : ResourceEvent
    {
        public const int Type = 7;

        #region private fields

        private int _State;
        private int _oldState;
        /// <summary>
        /// Set by Do and read by Undo, so a filtered resource is never given a stale _oldState.
        /// </summary>
        private bool _stateChanged;

        #endregion

        #region Constructors

        public ChgResourceStateEvent(PbkFile file, int docVersion)
            : base(file, docVersion)
        {
        }

        public ChgResourceStateEvent(int resource, int state)
            : base(resource)
        {
            _State = state;
        }

        #endregion

        #region Public Properties

        public int State
        {
            get { return _State; }
        }

        public override string Name
        {
            get { return "ChgResourceState"; }
        }

        #endregion

        #region Protected Methods

        protected override void Parse(PbkFile file, int docVersion)
        {
            base.Parse(file, docVersion);

            _State = file.ReadInt();
        }

        protected override bool Do(IRuntime rt)
        {
            // An unknown resource id makes Do return false; a filtered resource still returns true
            // but is left unchanged.
            if (rt.State.Resources.ContainsKey(Resource))
            {
                var res = rt.State.Resources[Resource];

                _stateChanged = !res.Filtered;
                if (!res.Filtered)
                {
                    _oldState = res.State.Index;
                    res.SetStateByIndex(State);
                }
                return true;
            }
            return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            // Assumes the resource exists, as it does after Do returned true.
            var res = rt.State.Resources[Resource];

            if (_stateChanged)
                res.SetStateByIndex(_oldState);
            return true;
        }
        #endregion
    }
}
