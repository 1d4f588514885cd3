using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    /// <summary>
    /// The property wrapper of a resource's seize area. The area is not a scene object of its own,
    /// so its undo path is its resource's path followed by "SeizeArea".
    /// </summary>
    [PropertyWrapperClass("ELDENIA.Arena3D.Design.SeizeArea")]
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWHoldingArea")]
    public class PGWSeizeArea : PGWHoldingArea
    {
        public const string PATH_SEIZE_AREA = "SeizeArea";

        public PGWSeizeArea(BCHoldingArea bcObj, Boolean readOnly)
            : base(bcObj, readOnly)
        {
        }

        public override ActionHistoryPath GetRootPath()
        {
            ELDENIA.Arena3D.Design.Resource resource = Data.Owner as ELDENIA.Arena3D.Design.Resource;
            if (resource == null)
                return null;
            Scene scene = (Scene)resource.Owner;
            for (int i = 0; i < scene.Resources.Count; i++)
            {
                if (scene.Resources[i].ID == resource.ID)
                {
                    ActionHistoryPath path = PGWResource.GetRootPath(i);
                    path.SetNext(new ActionHistoryPath(PATH_SEIZE_AREA));
                    return path;
                }
            }
            return null;
        }
    }
}
