/*
 * Scene nodes for the visualization: a resource node that is only an animated mesh node, and a
 * light node that draws a light as a mesh with an engine point light attached as its child. Init
 * must be called with the light model before Create, because Create reads the model's colors,
 * radius and shadow flag. Create builds the mesh node, limits it to moving, then queues an
 * add-light command and keeps the returned node ID in LightID. The SetLight overloads queue
 * parameter updates addressed by LightID, and Delete queues the light node's deletion after the
 * base deletion.
 */
#region Namespaces


using ELDENIA.Arena.Configuration.Core;
using ELDENIA.Arena.Physical.Core;
using ELDENIA.Arena.Common;
using ELDENIA.Arena.Platform.VisualizationAdapter;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.Platform.ExecutionControl;
using ELDENIA.Arena.Platform.Definitions;
using ELDENIA.Arena.UI.Common.Constants;
using System.Windows.Forms;
using ELDENIA.Arena.UI.Services.Visualization;
using EngineLibrary;
#endregion

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    [RLClassAttribute]
    public class ResourceNode : AnimatedMeshNode
    {
        public ResourceNode(Batch batch, string name)
            : base(batch, name)
        {
        }
    }

    [RLClassAttribute]
    public class LightNode : BaseSceneNode
    {
        /// <summary>
        /// Engine node ID of the point light, separate from the mesh node's ID; Delete only issues
        /// a delete command when it is above -1.
        /// </summary>
        private int m_lightID;
        private Light m_omLight;
        public LightNode(Batch batch, string name)
            : base(batch, name)
        {
           
        }

        public void Init(Light light)
        {
            m_omLight = light;
        }

        public void SetLight(Light light)
        {    
            // The model stores colors as packed ARGB ints, so each is converted with FromArgb; the
            // overload used runs the batch at once.
            SetLight(System.Drawing.Color.FromArgb(light.AmbientColor),
                     System.Drawing.Color.FromArgb(light.DiffuseColor),
                     System.Drawing.Color.FromArgb(light.SpecularColor),
                     light.Radius, light.CastShadow);
        }

        public void SetLight(Batch batch, System.Drawing.Color ambientColor,
                            System.Drawing.Color diffuseColor,
                            System.Drawing.Color specularColor,
                            double radius, bool castShadow)
        {
            // -- Set light parameters. --
            EngineLibrary.CCommandSetLightParameters cmd = new EngineLibrary.CCommandSetLightParameters();
            // The light type is always point, and every update resets the position to a new
            // Vector.
            cmd.LightType = EngineLibrary.EnumLightType.enumLT_Point;
            cmd.AmbientColorLight = ambientColor;
            cmd.SpecularColor = specularColor;
            cmd.Color = diffuseColor;
            cmd.CastShadow = castShadow;   
            cmd.Radius = radius;
            cmd.Position = new ELDENIA.Arena3D.Design.Vector();
            // Addressed to LightID rather than ID, so the update changes the light node and not
            // the mesh node.
            cmd.nodeID = LightID;

            batch.AddCommand(this, (EngineLibrary.CCommand)cmd);
        }

        public void SetLight(System.Drawing.Color ambientColor, 
                            System.Drawing.Color diffuseColor,
                            System.Drawing.Color specularColor,
                            double radius, bool castShadow)
        {
            // Uses the shared batch and runs it immediately, whereas the overload taking a batch
            // only queues the command.
            Batch batch = Batch.Instance;

            SetLight(batch, ambientColor, diffuseColor, specularColor, radius, castShadow);
                     
            batch.Run();
        }

        protected int AddLight(Batch batch, System.Drawing.Color ambientColor,
                                System.Drawing.Color diffuseColor,
                                System.Drawing.Color specularColor,
                                double radius, bool castShadow)
        {
            // ID is switched to the new light's node ID while the add command is queued, so
            // AddCommand sees the light's ID, and is restored at the end so ID still names the
            // mesh node.
            int oldID = ID;
            int newID;

            EngineLibrary.CCommandAddLightSceneNode cmd = new EngineLibrary.CCommandAddLightSceneNode(batch.EngineControl);
            // The command supplies the new node ID when it is constructed, before anything is
            // queued.
            this.ID = cmd.nodeID;
            newID = this.ID;            

            // -- Set light parameters. --
            cmd.lightType = EngineLibrary.EnumLightType.enumLT_Point;
            cmd.AmbientColorLight = ambientColor;
            cmd.color = diffuseColor;
            cmd.SpecularColor = specularColor;
            cmd.position = new ELDENIA.Arena3D.Design.Vector();
            cmd.radius = radius;
            cmd.bCastShadow = castShadow;

            batch.AddCommand(this, cmd);

            // Makes the light a child of the mesh node, whose ID is held in oldID.
            EngineLibrary.CCommandSetNodeParent cmdParent = new EngineLibrary.CCommandSetNodeParent();
            cmdParent.nodeID = newID;
            cmdParent.parentID = oldID;

            batch.AddCommand(this, cmdParent);

            // Restores the mesh node's ID; without this the node would keep pointing at the light.
            ID = oldID;

            return newID;
        }
   
        public override void Delete(Batch batch)
        {
            
            base.Delete(batch);

            // Skips the light deletion when no light ID is set.
            if (m_lightID > -1)
            {
                EngineLibrary.CCommandDeleteSceneNode cmd = new EngineLibrary.CCommandDeleteSceneNode();
                cmd.nodeID = m_lightID;
                
                batch.AddCommand(this, cmd);
                
            }
            
        }

        public int LightID
        {
            get { return m_lightID; }
            set { m_lightID = value; }
        }

        public override void Create(Batch batch)
        {
            // The visible mesh is the application's light resource, with empty position and
            // rotation and unit scale.
            AddMesh(GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.Light),
                    Vector.Empty,
                    Vector.Empty, 
                    Vector.One, 
                    true, 
                    false);

            this.CreateNode(batch);

            // Rotate and scale actions are disabled, so the light can only be moved.
            this.DisableAction(batch, EActionType.ActionRotate);
            this.DisableAction(batch, EActionType.ActionScale);

            // Reads m_omLight, so Init must have been called first or this throws a
            // NullReferenceException.
            m_lightID = AddLight(batch, System.Drawing.Color.FromArgb(m_omLight.AmbientColor),
                                    System.Drawing.Color.FromArgb(m_omLight.DiffuseColor),
                                    System.Drawing.Color.FromArgb(m_omLight.SpecularColor),
                                    m_omLight.Radius,
                                    m_omLight.CastShadow);
        }

        #region Overrides

        /// <summary>
        /// Position and rotation come from the given node, but scale is always the fixed
        /// application mesh scale, so the node's own scale is ignored.
        /// </summary>
        public override void SetPosRotScale(Batch batch, SceneNode node)
        {
            SetPosition(batch, node.Position, false);
            SetRotation(batch, node.Rotation);
            SetScale(batch, GraphicResourceProvider.ApplicationMeshesScale);
        }

        #endregion Overrides
    }    
}
