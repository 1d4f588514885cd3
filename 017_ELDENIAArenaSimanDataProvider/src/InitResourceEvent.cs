/*
 * Sets a resource's state from a recorded index and restores the previous state on Undo. Parse
 * reads the base resource fields and then one int state.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class InitResourceEvent : ResourceEvent
    {
        #region Constants

        public const int Type = 23;

        #endregion

        #region Members

        int _State;
        ResourceState _oldState;

        #endregion

        #region Constructors
        public InitResourceEvent(PbkFile file, int docVersion) : base(file, docVersion) { }

        public InitResourceEvent(int resource, int state) : base(resource)
        {
            _State = state;
        }
        #endregion

        #region Properties

        public int State
        {
            get { return _State; }
        }
        #endregion

        #region Serialization

        protected override void Parse(PbkFile file, int docVersion)
        {
            // The base fields come first in the stream, so base.Parse must run before the state is
            // read.
            base.Parse(file, docVersion);
            _State = file.ReadInt();
        }
        #endregion

        #region Methods

        protected override bool Do(IRuntime rt)
        {
            if (rt.State.Resources.ContainsKey(Resource))
            {
                Resource resource = rt.State.Resources[Resource];
                // For a filtered resource Do returns true but saves nothing and changes nothing.
                if (!resource.Filtered)
                {
                    _oldState = resource.State;
                    // Do sets the state through SetStateByIndex with the raw int, while Undo
                    // assigns the saved ResourceState value directly.
                    resource.SetStateByIndex(State);
                }
                return true;
            }
            return false;
        }

        protected override bool Undo(IRuntime rt)
        {
            if (rt.State.Resources.ContainsKey(Resource))
            {
                Resource resource = rt.State.Resources[Resource];
                // This matches Do, which saved no old state for a filtered resource.
                if (resource.Filtered)
                    return true;
                resource.State = _oldState;
                return true;
            }
            // A resource missing from the table makes Undo return false.
            return false;
        }
        #endregion
    }
}
