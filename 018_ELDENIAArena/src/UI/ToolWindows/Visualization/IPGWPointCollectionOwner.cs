/*
 * Contract for an object owning a point collection: create a point and be told which point IDs
 * changed.
 */
namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    using ELDENIA.Arena3D.Design;

    public interface IPGWPointCollectionOwner
    {
        ELDENIA.Arena3D.Design.Point AddPoint();
        void PointsUpdated(string[] IDs);
    }
}
