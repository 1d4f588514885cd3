/*
 * Contract for an object that supplies state names for preview properties.
 */
namespace ELDENIA.Arena.UI.Visualization
{
    public interface IPreviewStatePropertyOwner
    {
        string[] GetStateNames();
    }
}
