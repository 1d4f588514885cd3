/*
 * Keeps a scene light's data and its render node in step. CreateVrlNode builds the LightNode from
 * the current Data. Every setter and OnPropertyChanged then works the same way: it writes values
 * into Data and pushes the whole Data object back to the node with SetLight. These calls cast
 * m_vrlNode to LightNode, so they depend on CreateVrlNode having assigned it first.
 */
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.DataStore.Engine;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using Image = System.Drawing.Image;
using Color = System.Drawing.Color;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.Logic
{
	[BusinessClassAttribute("ELDENIA.Arena3D.Design.Light")]
	public class BCLight : BCSceneObjectBase
	{
		public new ELDENIA.Arena3D.Design.Light Data
		{
			get { return (ELDENIA.Arena3D.Design.Light) base.Data; }
		}

		public const string DATA_CLASS = "Light";
		public const string ICON_KEY = "light";

		public override void CreateVrlNode(Batch batch, int parentID = -32768)
		{
			base.CreateVrlNode(batch, -32768);
            // The scale is written into Data before the node is built, so Init and Create below
            // already see it.
            Data.Scale = GraphicResourceProvider.ApplicationMeshesScale;
			m_vrlNode = new LightNode(batch, Data.Name);
			LightNode light = (LightNode)m_vrlNode;
			// Init runs before Create, so the node is set up from Data before it is created in the
			// batch.
			light.Init(Data);
			m_vrlNode.Create(batch, Data);
		}

		public void SetLight(Batch batch, Color ambientColor, Color diffuseColor, Color specularColor, double radius, bool castShadow)
		{
			// ToArgb packs each colour into one 32-bit int, alpha in the top byte; for example,
			// Color.Red becomes 0xFFFF0000.
			Data.AmbientColor = ambientColor.ToArgb();
			Data.DiffuseColor = diffuseColor.ToArgb();
			Data.SpecularColor = specularColor.ToArgb();
			Data.Radius = radius;
			Data.CastShadow = castShadow;

			((LightNode)m_vrlNode).SetLight(Data);
			
		}

		/// <summary>
		/// Re-sends the current Data to the node without changing any value.
		/// </summary>
		public void SetLight()		
		{
			((LightNode)m_vrlNode).SetLight(Data);
		}

		public void SetAmbient(Batch batch, Color ambientColor)
		{
			Data.AmbientColor = ambientColor.ToArgb();
			((LightNode)m_vrlNode).SetLight(Data);
		}

		public void SetDiffuse(Batch batch, Color diffuseColor)
		{
			Data.DiffuseColor = diffuseColor.ToArgb();
			((LightNode)m_vrlNode).SetLight(Data);
		}

		public void SetSpecular(Batch batch, Color specularColor)
		{
			Data.SpecularColor = specularColor.ToArgb();
			((LightNode)m_vrlNode).SetLight(Data);
		}

		public override Vector[] GetBoundingEdges()
		{
			Vector pos = Data.Position;
			// Gives two corners 10 units to either side in X and Y at the light's Z. For example,
			// position (5,0,2) gives (-5,-10,2) and (15,10,2).
			Vector[] edges = new[] { new Vector(-10, -10, 0) + pos, new Vector(10, 10, 0) + pos };
			return edges;
		}

		public override void RefreshApplicationObjectSize(Batch batch)
		{
			// The scale cannot be applied until CreateVrlNode has built the node.
			if (m_vrlNode == null)
				return;
			m_vrlNode.SetScale(batch, GraphicResourceProvider.ApplicationMeshesScale);
		}

		public override void OnPropertyChanged(string propertyName)
		{
            // Any property change re-sends the full light data. Then the scene's lighting calls
            // run in this order, and only after them the base notification.
            LightNode light = (LightNode)m_vrlNode;
            light.SetLight(Data);
            m_sceneObjectManager.Scene.SetBaseLights();
			m_sceneObjectManager.Scene.ZeroBasicLightsSetting();
			base.OnPropertyChanged(propertyName);
		}

		public BCLight(ELDENIA.Arena3D.Design.Light obj) : this(new DataMemberInfo(obj))
		{
		}

		public BCLight(DataMemberInfo data) : base(data)
		{
		}

		public override string IconKey
		{
			get { return ICON_KEY; }
		}

	    public override IMember ParentData
		{
			get
			{
				// A new folder object is made on each call, but its ID comes from the scene ID and
				// the Lights type, so repeated calls give the same ID. The owner must be a Scene,
				// or the cast throws.
				var parent = new VDCSceneFolderL1((Scene) Data.Owner, VDCSceneFolderL1Type.Lights);
				return parent;
			}
		}
		protected override bool IsEditable { get { return false; } }
        /// <summary>
        /// Lights ignore unit conversion, so the rate has no effect.
        /// </summary>
        public override void RescaleObject(double conversionRate)
        {
        }
	}
}
