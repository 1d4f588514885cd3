/*
 * Builds and updates a scene-graph node that draws a design-model station as a fixed application
 * mesh. CreateLocation copies the node's transform, attaches the mesh for the stored location type
 * tinted with the station's colour, creates the node in the batch, and then locks it against
 * rotation and selection. SetPosRotScale later applies the position and rotation but a shared
 * fixed scale.
 */
using System;
using System.Drawing;
using ELDENIA.Arena.UI.Services.Visualization;
using Attribute=System.Attribute;
using ELDENIA.ADK.Utilities;
using ELDENIA.Arena.UI.DataWrapper.Logic;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.EntityBrowser.Logic;
using System.Windows.Forms;
using ELDENIA.Arena.UI;
using ELDENIA.Arena.UI.Properties;
using ELDENIA.Arena.UI.Native3D;
using EngineLibrary;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    [RLClassAttribute()]
    public class LocationNode : BaseSceneNode
    {
        private ApplicationGraphicResourceType m_locationType;

        public LocationNode(Batch batch, string name, ApplicationGraphicResourceType locationType) : base(batch, name)
        {
            m_locationType = locationType;
        }

        /// <summary>
        /// The node must be a Station, because the colour comes from that cast and any other
        /// SceneNode subtype throws InvalidCastException.
        /// </summary>
        public void CreateLocation(Batch batch, ELDENIA.Arena3D.Design.SceneNode node)
        {
            m_name = node.Name;
            m_position = node.Position;
            m_rotation = node.Rotation;
            m_scale = node.Scale;

            // Mesh sits at zero offset with unit scale, turned 180 about Z; Color holds an ARGB
            // int.
            AddMesh(GraphicResourceProvider.Instance.GetApplicationResource(m_locationType),
                                    ELDENIA.Arena3D.Design.Vector.Empty,
                                    new ELDENIA.Arena3D.Design.Vector(0, 0, 180),
                                    ELDENIA.Arena3D.Design.Vector.One,
                                    System.Drawing.Color.FromArgb(((ELDENIA.Arena3D.Design.Station)node).Color),
                                    true,
                                    true);


            // The mesh is added before CreateNode.
            CreateNode(batch);

            // Ignore and rotate actions and selection are turned off only after the node exists in
            // the batch.
            DisableAction(batch, EActionType.ACTION_IGNORE);
            DisableAction(batch, EActionType.ACTION_ROTATE);
            SetItemSelectable(batch, EDT_GO_TYPE.NODE, 0, false);
        }

        public override void SetPosRotScale(Batch batch, ELDENIA.Arena3D.Design.SceneNode node)
        {
            SetPosition(batch, node.Position, false);
            SetRotation(batch, node.Rotation);
            // Uses the shared application mesh scale instead of node.Scale, which CreateLocation
            // stored in m_scale.
            SetScale(batch, GraphicResourceProvider.ApplicationMeshesScale);
        }

    }
}
