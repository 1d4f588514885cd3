/*
 * Contract for an object owning scene node states: create a state and be told which state IDs
 * changed.
 */
namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    using ELDENIA.Arena3D.Design;

    public interface IPGWSnStateCollectionOwner
    {
        ELDENIA.Arena3D.Design.SceneNodeState AddState();
        void StatesCollectionUpdated(string[] IDs);
    }
}
