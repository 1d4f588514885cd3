/*
 * Contract for an object that exposes its templates as a non-generic IList.
 */
namespace ELDENIA.Arena.UI.Visualization
{
    using System.Collections;

    public interface ISceneNodeTemplateReferent
    {
        IList GetTemplatesList();
    }
}
