/*
 * How a scene window displays: one perspective view, one ortho view or split; Undefined is the
 * zero default.
 */
namespace ELDENIA.Arena.UI.Visualization
{
    public enum SceneWindowDisplayType : int
    {
        Undefined = 0,
        SinglePerspective = 1,
        SingleOrtho,
        Split
    }
}
