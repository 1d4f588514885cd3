using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;

namespace ELDENIA.Arena.UI.Visualization.States
{
    /// <summary>
    /// The mode the package is in (the mode service's mode name), which the editors follow.
    /// </summary>
    [StateAttribute]
    public class Application_PackageMode : StateBase
    {
        public string Value { get; private set; }
        public Application_PackageMode(string value)
        {
            Value = value;
        }

        public override string ToString()
        {
            return Value;
        }
    }
}
