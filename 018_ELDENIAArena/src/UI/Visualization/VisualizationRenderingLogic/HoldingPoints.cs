using System;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using System.Drawing;
using ELDENIA.ADK.UI.BusinessClasses.BasePages;
using ELDENIA.Arena.UI.Extensions;
using ELDENIA.ADK.UI.States.VDC;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Logging;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.UI.Editors;
using EngineLibrary;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    /// <summary>
    /// This is a MIDIPOINT way graph dynamic node.
    /// </summary>
    [RLClass]
    public class HoldingPoints: BaseSceneNode
    {
        private int m_elemCount;

        /// <summary>
        /// Constructior
        /// </summary>
        /// <param name="batch"></param>
        public HoldingPoints(Batch batch)
            : base(batch, "")
        {
        }

        /// <summary>
        /// Override create function
        /// </summary>
        /// <param name="batch"></param>
        public override void Create(Batch batch)
        {
            CreateNode(batch);
            SetRestriction(batch);
        }

        /// <summary>
        /// Sets the restriction for the node and elements
        /// </summary>
        /// <param name="batch"></param>
        private void SetRestriction(Batch batch)
        {
            SetActionsOnNode(batch, EActionType.EDT_OBJECT_SELECTED, false);
            DisableAction(batch, EActionType.MESH_NODE_ACTION_MOVED);

            // Selection is turned off for the node as a whole and turned back on for each element,
            // so single points can be picked. The element count comes from the last Init.
            for (int i = 0; i < m_elemCount; i++)
                SetActionsOnItems(batch, EDT_GO_TYPE.EDT_ELEMENT, i, EActionType.EDT_OBJECT_SELECTED, true);
        }

        /// <summary>
        /// Initializes the node elements with positions
        /// </summary>
        /// <param name="elements">Element array</param>
        public override void Init(ISceneElement[] elements)
        {
            // Both vectors start at the same far-away sentinel, so no line is drawn before the
            // first point; each later point is joined to the one before it.
            Vector pos = new Vector(9.99999999E+008, 9.99999999E+008, 9.99999999E+008); ;
            Vector prevPos = new Vector(9.99999999E+008, 9.99999999E+008, 9.99999999E+008);
            HoldingArea hArea = null;
            int count = 0;

            // The area colour is taken from the owner of the first element, which is cast to a
            // Point without a check.
            if (elements.Length > 0)
                hArea = (HoldingArea)((ELDENIA.Arena3D.Design.Point)elements[0]).Owner;

            foreach (ISceneElement elem in elements)
            {
                if (elem is ELDENIA.Arena3D.Design.Point)
                {
                    // Each point is turned a further 90 degrees about Z and gets its mesh index
                    // written back into the element.
                    elem.Index = AddMidPoint(elem.Position, elem.Rotation + new Vector(0, 0, 90), (Vector)GraphicResourceProvider.ApplicationMeshesScale, Color.FromArgb(hArea.Color));
                    count++;
                    
                    // Lines are raised by 0.01 on Z so they are drawn just above the point meshes.
                    if (prevPos != pos)
                        AddLine(prevPos + new Vector(0,0,0.01d), elem.Position + new Vector(0,0,0.01d), Color.FromArgb(hArea.Color),true);

                    prevPos = elem.Position;
                }
            }

            // Only Point elements are counted, and SetRestriction uses this count to enable
            // selection.
            m_elemCount = count;
        }

        /// <summary>
        /// Adds a point to the node with the given position
        /// </summary>
        /// <param name="position">Position</param>
        /// <returns>Index of the mesh</returns>
        public int AddMidPoint(Vector position, Vector rotation, Vector scale, System.Drawing.Color color)
        {
            return AddMesh(GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.HoldingPoint),
                position, rotation, scale, color, true, true);
        }

        /// <summary>
        /// Sets the position, rotation and scale
        /// </summary>
        /// <param name="batch">Batch object</param>
        /// <param name="node">HoldingArea object</param>
        public override void SetPosRotScale(Batch batch, SceneNode node)
        {
            if (node is HoldingArea)
            {
                SetPosition(batch, node.Position, false);
                SetRotation(batch, node.Rotation);

                // The loop runs once for each of the points.
                for (int i = 0; i < (node as HoldingArea).Points.Count; i++)
                    SetElementScale(batch, EDT_GO_TYPE.EDT_ELEMENT, i, 
                        (Vector)GraphicResourceProvider.ApplicationMeshesScale);
            }
        }
    }
}
