/*
 * Contract for a resource scene node template to list its state names.
 */
namespace ELDENIA.Arena.UI.Visualization
{
    public interface IResourceSceneNodeTemplate
    {
        string[] GetStateNames();
    }
}
