/*
 * Defines state types for the visualization view, each marked with StateAttribute. Three of them
 * carry a display type, a camera or an engine mode value, set once in the constructor and exposed
 * read-only, with ToString returning that value's own text. The other two are boolean states built
 * on StateBoolean.
 */
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.UI.Visualization;
using EngineLibrary;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization.States
{
    [StateAttribute]
    public class Visualization_DisplayType : StateBase
    {
        public SceneWindowDisplayType Value { get; private set; }
        public Visualization_DisplayType(SceneWindowDisplayType value)
        {
            Value = value;
        }

        public override string ToString()
        {
            return Value.ToString();
        }
    }

    [StateAttribute]
    public class Visualization_ActiveCamera : StateBase
    {
        public Camera Value { get; private set; }
        public Visualization_ActiveCamera(Camera value)
        {
            Value = value;
        }

        public override string ToString()
        {
            return Value.ToString();
        }
    }

    [StateAttribute]
    public class Visualization_EngineMode : StateBase
    {
        public IrrlichtMode Value { get; private set; }
        public Visualization_EngineMode(IrrlichtMode value)
        {
            Value = value;
        }

        public override string ToString()
        {
            return Value.ToString();
        }
    }

    /// <summary>
    /// The flag is passed to and held by StateBoolean; this class and the next add only a distinct
    /// type for the state.
    /// </summary>
    [StateAttribute]
    public class Visualization_WalkthroughMode : StateBoolean
    {
        public Visualization_WalkthroughMode(bool value)
            : base(value)
        {

        }
    }

    [StateAttribute]
    public class Visualization_ViewSynchronization : StateBoolean
    {
        public Visualization_ViewSynchronization(bool value)
            : base(value)
        {

        }
    }
}
