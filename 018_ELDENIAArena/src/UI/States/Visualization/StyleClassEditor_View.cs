/*
 * A StateAttribute-marked state holding a camera view type that is fixed at construction, and
 * using that view's string form as its own text.
 */
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.ADK.UI.States;

namespace ELDENIA.Arena.UI.States.Visualization
{
    [StateAttribute]
    public class StyleClassEditor_View : StateBase
    {
        public StyleClassEditor_View(CameraViewType view)
        {
            Value = view;
        }

        public override string ToString()
        {
            return Value.ToString();
        }
        
        public CameraViewType Value { get; private set; }
    }
}
