/*
 * Serves as the root node of a scene tree and drives the 3D scene view from the scene's settings.
 * OnPropertyChanged routes each property name to a grid, background, object-size or lighting
 * update. These updates push values to the engine control, or queue work on a shared Batch that is
 * run once per pass. InitScene must run after construction, because it stores the engine control
 * that most methods dereference. It also fills m_baseLights with the light colours after the
 * stored brightness and contrast are undone, and UpdateBrightnessContrast later adjusts those
 * colours again. ZoomAll frames the union of object bounding boxes, while the other members supply
 * tree children, toolbox groups, action history taken from the engine's parent form, and object
 * rescaling.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using EngineLibrary;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using System.Drawing.Printing;
using ELDENIA.Arena.UI.Services;
using System.Windows.Forms;
using System.Collections;
using ELDENIA.DataStore.Common;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// Business class for root node of the VDC Scene tree hierarchy
	/// </summary>
	[BusinessClass( "ELDENIA.Arena.Logic.VDCSceneRoot" )]
	public class BCSceneRoot : BCExplorerRootBase, IActionHistoryContext
	{
		#region Private attributes
		/// <summary>
		/// Fixed display text returned by Name, so the root node always shows this label whatever
		/// the scene is called.
		/// </summary>
		public const string UI_NAME="Scene Layout";
		/// <summary>
		/// Manager of the business objects shown in the scene; bounding boxes, lights and
		/// add/remove calls all go through it.
		/// </summary>
		protected SceneObjectManager m_sceneObjectManager;
		/// <summary>
		/// Property grid object, fetched lazily from base.PropertyEditor on the first read of
		/// PGWObject and cached afterwards.
		/// </summary>
		private PGWBase m_pgw = null;
		/// <summary>
		/// Null until InitScene runs; zoom, grid, background and history members dereference it
		/// directly, so they need InitScene first.
		/// </summary>
		protected EngineLibraryControl m_engineControl = null;
        /// <summary>
        /// Unadjusted ambient, diffuse and specular colours for each scene light, in scene.Lights
        /// order; UpdateBrightnessContrast applies brightness and contrast on top of these.
        /// </summary>
        private Light[] m_baseLights = null;
		#endregion

		#region Initialization
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="vdc"></param>
        public BCSceneRoot( VDCSceneRoot vdc, SceneObjectManager sceneManager )
            : this( new DataMemberInfo( vdc ), sceneManager )
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="data"></param>
        public BCSceneRoot(DataMemberInfo data, SceneObjectManager sceneManager)
            : base( data.Data )
		{
            // Only the manager is stored here; the engine control and base lights stay unset until
            // InitScene is called.
            m_sceneObjectManager = sceneManager;
		}

        /// <summary>
        /// Must follow construction and come before any view update, since CountBaseLights reads
        /// the scene's stored lights and settings to rebuild m_baseLights.
        /// </summary>
        public void InitScene(EngineLibraryControl engineControl)
        {
            m_engineControl = engineControl;
            CountBaseLights();
        }

		#endregion

        #region Zoom all

        /// <summary>
        /// Fits all non-light, non-camera objects into view, using the ortho camera when it is
        /// visible, or the engine's perspective search in single perspective mode; other display
        /// types do nothing.
        /// </summary>
        public void ZoomAll()
        {
            Scene scene = this.Data;
            SceneWindow sceneWindow = Vis3dServiceProvider.Instance.GetSceneWindowInstance();
            BCCameraOrtho activeCam = sceneWindow.SceneViewManager.OrthoCamera;
            
            // Element 0 is the centre of the combined box and element 1 its extent, as built by
            // GetPositionAndSize.
            Vector[] positionAndSize = GetPositionAndSize();
            Vector pos = positionAndSize[0];
            Vector size = positionAndSize[1];

            // An empty manager leaves the bounds at their seeds (min 99999, max -99999), so size.X
            // is negative and the method returns here; a box narrower than one unit returns too.
            if (size.X < 1.0)
                return;

            if (sceneWindow.SceneViewManager.IsOrthoVisible())
            {
                // Keeps the camera's current height so that only X and Y are recentred on the
                // objects.
                pos.Z = (sceneWindow.SceneViewManager.OrthoCameraOM as SceneNode).Position.Z;

                double distance;
                double width = m_engineControl.Size.Width;
                // The buffer width is the control height scaled by the splitter percentage, so
                // toFitWidth compares the control's full width with that split height.
                double bufWidth = (m_engineControl.Size.Height) * (sceneWindow.SceneViewManager.SplitterPercentage / 100f);
                double toFitWidth = width / bufWidth;
                double aspectRatio = size.X / size.Y;

                // Worked example: an 800x600 control with a 50% splitter gives bufWidth 300 and
                // toFitWidth 2.667; objects 40 wide and 30 high give distance 80.
                distance = toFitWidth * size.Y;

                // The view width is never smaller than the objects' own width, so wide layouts are
                // not clipped horizontally.
                if (distance < size.X)
                    distance = size.X;

                // The extra 20% leaves a margin; in the example the camera width becomes 96.
                activeCam.SetPositionAndWidth(0, pos, distance * 1.2);
            }
            else if (sceneWindow.SceneViewManager.DisplayType == SceneWindowDisplayType.SinglePerspective)
            {
                // Only the first four vectors get X and Y values; they trace the box's corners
                // clockwise from top-left, at the default Z.
                Vector[] topEdges = new Vector[8];
                for (int i = 0; i < 8; i++)
                {
                    topEdges[i] = new Vector();
                }

                topEdges[0].X = pos.X - (size.X / 2);
                topEdges[0].Y = pos.Y + (size.Y / 2);
                topEdges[1].X = pos.X + (size.X / 2);
                topEdges[1].Y = pos.Y + (size.Y / 2);
                topEdges[2].X = pos.X + (size.X / 2);
                topEdges[2].Y = pos.Y - (size.Y / 2);
                topEdges[3].X = pos.X - (size.X / 2);
                topEdges[3].Y = pos.Y - (size.Y / 2);

                // In Maya mode the camera is switched back before the search, and its movement is
                // disabled afterwards.
                if( sceneWindow.EngineMode == IrrlichtMode.Maya )
                {
                    sceneWindow.SceneViewManager.BackToMayaMode();
                    m_engineControl.FindInScenePerspective( topEdges );
                    sceneWindow.SceneViewManager.DisableMayaCameraMovement();
                }
                else
                {
                    m_engineControl.FindInScenePerspective( topEdges );
                }
            }
            
        }

        /// <summary>
        /// Worked example: bounds min (0,0) and max (10,4) give a centre of (5,2,0) and a size of
        /// (10,4); the centre's Z is always 0, while the size keeps the real Z extent.
        /// </summary>
        public Vector[] GetPositionAndSize()
        {
            Vector[] boundingEdges = GetBoundingEdges();
            Vector pos = new Vector((boundingEdges[1].X - boundingEdges[0].X) / 2 + boundingEdges[0].X, (boundingEdges[1].Y - boundingEdges[0].Y) / 2 + boundingEdges[0].Y, 0);
            Vector size = new Vector();
            size.X = boundingEdges[1].X - boundingEdges[0].X;
            size.Y = boundingEdges[1].Y - boundingEdges[0].Y;
            size.Z = boundingEdges[1].Z - boundingEdges[0].Z;

            return new Vector[]{pos, size};
        }

        /// <summary>
        /// Takes the per-axis minimum and maximum over every object's box; element 0 of each box is
        /// read as its low corner and element 1 as its high corner.
        /// </summary>
        public Vector[] GetBoundingEdges()
        {
            Vector[] buffEdges;
            // The seeds lose to any real coordinate inside plus or minus 99999, so the first
            // counted box sets both bounds.
            Vector min = new Vector(99999, 99999, 99999);
            Vector max = new Vector(-99999, -99999, -99999);

            foreach (BCSceneObjectBase boundingBox in m_sceneObjectManager.GetBClasses())
            {
                // Lights and cameras are left out so that the bounds cover only visible scene
                // content.
                if (((boundingBox is BCLight) == true) || ((boundingBox is BCCamera) == true))
                    continue;

                buffEdges = boundingBox.GetBoundingEdges();

                min.X = (buffEdges[0].X < min.X) ? buffEdges[0].X : min.X;
                min.Y = (buffEdges[0].Y < min.Y) ? buffEdges[0].Y : min.Y;
                min.Z = (buffEdges[0].Z < min.Z) ? buffEdges[0].Z : min.Z;

                max.X = (buffEdges[1].X > max.X) ? buffEdges[1].X : max.X;
                max.Y = (buffEdges[1].Y > max.Y) ? buffEdges[1].Y : max.Y;
                max.Z = (buffEdges[1].Z > max.Z) ? buffEdges[1].Z : max.Z;
            }

            return new Vector[]{min, max};
        }

        #endregion

        #region Change scene from data objects

        #region Change grid

        /// <summary>
        /// Pushes the grid settings to the engine; the grid size is divided by the display-unit
        /// conversion rate before it is sent, and the stored ARGB integers become colours.
        /// </summary>
        private void ChangeGrid()
        {
            Scene scene = this.Data;

            m_engineControl.SetGridParameters(true,
                                                scene.GridMajorSpacing,
                                                scene.GridSize / GraphicResourceProvider.DisplayUnitConversionRate,
                                                Color.FromArgb(scene.GridMajorColor), Color.FromArgb(scene.GridColor));
        }


        /// <summary>
        /// Resizes objects that depend on display units, across ten scene collections, whenever the
        /// grid size or display units change.
        /// </summary>
        public void RefreshSizedAppObjects()
        {
            Scene scene = this.Data;

            List<DSBase> listOfAppObjs = new List<DSBase>();

            // The same Batch is handed to every object, and one Run at the end executes all the
            // queued work together.
            Batch batch = Batch.Instance;

            listOfAppObjs.AddRange(scene.EntityTypes.ToArray());

            listOfAppObjs.AddRange(scene.GlobalVariables.ToArray());

            listOfAppObjs.AddRange(scene.Resources.ToArray());

            listOfAppObjs.AddRange(scene.Queues.ToArray());

            listOfAppObjs.AddRange(scene.Lights.ToArray());

            listOfAppObjs.AddRange(scene.StaticGraphicObjects.ToArray());

            listOfAppObjs.AddRange(scene.Routes.ToArray());

            listOfAppObjs.AddRange(scene.Stations.ToArray());

            listOfAppObjs.AddRange(scene.Storages.ToArray());

            listOfAppObjs.AddRange(scene.Cameras.ToArray());

            foreach (DSBase dataObj in listOfAppObjs)
            {
                // Each data object is looked up by ID; this expects the manager to hold a business
                // class for every object listed.
                m_sceneObjectManager.GetBClass(dataObj.ID).RefreshApplicationObjectSize(batch);
            }

            batch.Run();
        }

        /// <summary>
        /// Same collection walk as RefreshSizedAppObjects, but each object refreshes for the base
        /// unit, and the active cameras refresh afterwards.
        /// </summary>
        public void RefreshBaseUnitSizedObjects()
        {
            Scene scene = this.Data;

            // With no base unit set there is nothing to scale against, so neither the objects nor
            // the cameras are touched.
            if (scene.BaseUnit == UnitType.Undefined)
                return;

            List<DSBase> listOfAppObjs = new List<DSBase>();

            Batch batch = Batch.Instance;

            listOfAppObjs.AddRange(scene.EntityTypes.ToArray());

            listOfAppObjs.AddRange(scene.GlobalVariables.ToArray());

            listOfAppObjs.AddRange(scene.Resources.ToArray());

            listOfAppObjs.AddRange(scene.Queues.ToArray());

            listOfAppObjs.AddRange(scene.Lights.ToArray());

            listOfAppObjs.AddRange(scene.Stations.ToArray());

            listOfAppObjs.AddRange(scene.Routes.ToArray());

            listOfAppObjs.AddRange(scene.Storages.ToArray());

            listOfAppObjs.AddRange(scene.Cameras.ToArray());

            listOfAppObjs.AddRange(scene.StaticGraphicObjects.ToArray());

            foreach (DSBase dataObj in listOfAppObjs)
            {
                m_sceneObjectManager.GetBClass(dataObj.ID).RefreshBaseUnitSized(batch);
            }

            batch.Run();

            // Camera refresh goes through the engine control's parent form as a SceneWindow, so it
            // is skipped until InitScene has supplied the control.
            if (m_engineControl != null)
                (m_engineControl.ParentForm as SceneWindow).SceneViewManager.RefreshBaseUnitSizedActiveCameras();
        }
        #endregion
                
        #region background

        /// <summary>
        /// Set background color
        /// </summary>
        private void SetBackgroundColor()
        {
            // Sends only the stored background colour and leaves the sky texture as it is;
            // OnPropertyChanged uses it for "BackColor".
            Scene scene = this.Data;
            Color color = Color.FromArgb(scene.BackColor);
            m_engineControl.SetBackgroundColor(color);
        }

        /// <summary>
        /// Chooses a texture and coverage values from BackType; for the built-in sky themes it can
        /// also replace the colour when changeColorWithTheme is true.
        /// </summary>
        public void SetBackground(bool changeColorWithTheme = true)
        {
            ELDENIA.Arena.UI.Services.Visualization.GraphicResourceProvider g = GraphicResourceProvider.Instance;
            Scene scene = this.Data;
            
            Color color = Color.FromArgb(scene.BackColor);
            double texturePercentage = 0;
            double halfSpherePercentage = 0;
            CStreamObject backTex = null;
            // A BackType not listed here keeps the starting values: the scene colour, no texture
            // and both percentages at 0.
            switch (scene.BackType)
            {
                case BackType.None:
                    backTex = null;
                    texturePercentage = 0;
                    break;
                case BackType.UserTexture:
                    backTex = GraphicResourceProvider.GetResourceFileStream(scene.BackTexture);
                    texturePercentage = scene.BackTexturePercent;
                    halfSpherePercentage = scene.BackHalfSpherePercent;
                    break;
                case BackType.NiceDay:
                    if (changeColorWithTheme)
                        color = Color.FromArgb(0, 100, 0);
                    backTex = g.GetApplicationResource(ApplicationGraphicResourceType.SkyNiceDay);
                    texturePercentage = 0.51f;
                    halfSpherePercentage = 1.0f;
                    break;
                case BackType.SunSet:
                    if (changeColorWithTheme)
                        color = Color.Black;
                    backTex = g.GetApplicationResource(ApplicationGraphicResourceType.SkySunSet);
                    texturePercentage = 0.51f;
                    halfSpherePercentage = 1.0f;
                    break;
            }

            // Writing the colour back keeps the stored scene in line with what the engine is given
            // in the next line.
            scene.BackColor = color.ToArgb();
            
                m_engineControl.SetBackgroundColor(color);
                
                // A null texture with zero percentages is what the None case sends to the engine.
                m_engineControl.SetSkyTexture(backTex, texturePercentage, halfSpherePercentage);
        }

        #endregion

        #region Brightness Contrast
        /// <summary>
        /// The Sun theme's light definition; CreateSceneLights names it "Sun" because the array
        /// holds fewer than two lights.
        /// </summary>
        private static Light[] sunLight = new Light[]{
            new Light(System.Drawing.Color.FromArgb(64, 64, 64), 
                                System.Drawing.Color.FromArgb(224, 224, 224), 
                                System.Drawing.Color.FromArgb(100, 100, 100),
                                new Vector(3000, 1000, 1500), 8000)
        };

        /// <summary>
        /// The TwoLights theme's definitions; the created scene lights are named "Light 1" and
        /// "Light 2".
        /// </summary>
        private static Light[] twoLights = new Light[]{
            new Light(System.Drawing.Color.FromArgb(100, 100, 100), 
                                System.Drawing.Color.FromArgb(192, 192, 192),
                                System.Drawing.Color.FromArgb(192, 192, 192),
                                new Vector(2000, -4000, 4000), 6500),
            new Light(System.Drawing.Color.FromArgb(32, 32, 32),
                                System.Drawing.Color.FromArgb(128, 128, 128), 
                                System.Drawing.Color.FromArgb(192, 192, 192),
                                new Vector(-2000, 4000, 4000), 6500)
        };

        /// <summary>
        /// The ThreeLights theme's definitions, also returned by GetLights for any theme not
        /// handled there.
        /// </summary>
        private static Light[] threeLights = new Light[]{
            new Light(System.Drawing.Color.FromArgb(53, 53, 53), 
                                System.Drawing.Color.FromArgb(98, 98, 98), 
                                System.Drawing.Color.FromArgb(61, 61, 61),
                                new Vector(-4000, 2000, 4000), 8000),
            new Light(System.Drawing.Color.FromArgb(31, 31, 31),
                                System.Drawing.Color.FromArgb(106, 106, 106), 
                                System.Drawing.Color.FromArgb(61, 61, 61),
                                new Vector(2000, -4000, 4000), 8000),
            new Light(System.Drawing.Color.FromArgb(31, 31, 31),
                                System.Drawing.Color.FromArgb(61, 61, 61), 
                                System.Drawing.Color.FromArgb(106, 106, 106),
                                new Vector(3000, 1000, 1500), 6500)
        };

        /// <summary>
        /// Moves a 0-255 component by a percentage: a positive value moves it toward 255 by that
        /// share of the gap, and zero or a negative value scales it toward 0. Examples: pattern 100
        /// with value 50 gives 100 + 155*0.5 = 177.5; with value -50 it gives 100 - 50 = 50.
        /// </summary>
        private double Transform(double pattern, int value)
        {
            double distance;
            if (value > 0)
            {
                distance = pattern + (255 - pattern) * value / 100;
            }
            else
            {
               distance = pattern + (pattern) * value / 100;
            }

            return distance;
        }

        /// <summary>
        /// reset light brightness to avoid double proceeding
        /// </summary>
        private double ReTransform(double pattern, int value)
        {
            // Inverts Transform for the same value: 255 - 77.5/0.5 = 100 undoes the positive
            // example, and 50/0.5 = 100 undoes the negative one; results are clamped to 0-255.
            double distance;
            if (value > 0)
            {
                distance = 255 - (255 - pattern) * (1 / (1 - value / 100.0));
                distance = (distance < 0) ? 0 : distance;
            }
            else
            {
                distance = pattern * (1 / (1 + (value) / 100.0));
                distance = (distance > 255) ? 255 : distance;
                distance = (distance < 0) ? 0 : distance;
            }

            return distance;
        }

        /// <summary>
        /// Turns two 0-255 components into the percentage Transform would need to go from old to
        /// new. Example: old 100 and new 177 give 77*100/155 = 49.7, which rounds to 50; old 100
        /// and new 50 give -50.
        /// </summary>
        private int CalculatePercentage(int oldValue, int newValue)
        {
            int difference = newValue - oldValue;
            if (difference < 0)
                return (int)Math.Round((double)(difference) * 100 / (oldValue));
            else
                return (int)Math.Round((double)(difference) * 100 / (255 - oldValue));
        }

        /// <summary>
        /// Adds the lights to the scene data, registers each with the manager, and then records
        /// their colours as the new base lights.
        /// </summary>
        private void CreateLightsInScene(Light[] lights)
        {
            ELDENIA.Arena3D.Design.Light[] sceneLights = CreateSceneLights(Data, lights);
            foreach ( ELDENIA.Arena3D.Design.Light scLight in sceneLights )
            {
                m_sceneObjectManager.Add_OM_VRL_Object(scLight);
            }
            SetBaseLights();
        }

        /// <summary>
        /// Appends one data light per definition to scene.Lights and copies its colours as ARGB
        /// integers, together with its position and radius; the new lights are also returned in
        /// definition order.
        /// </summary>
        public static ELDENIA.Arena3D.Design.Light[] CreateSceneLights( Scene scene, Light[] lights )
        {
            int lightCount = lights.Length;
            ELDENIA.Arena3D.Design.Light[] sceneLights = new ELDENIA.Arena3D.Design.Light[lightCount];
            ELDENIA.Arena3D.Design.Light sceneLight;
            string lightName;
            Light lightDef;
            // A single definition is named "Sun"; two or more are numbered from 1 as "Light 1",
            // "Light 2", and so on.
            bool getSunLightName = lightCount < 2;
            Scene s = scene;

            for( int i = 0; i < lightCount; i++ )
            {
                lightDef = lights[i];
                lightName = getSunLightName ? "Sun" : string.Format( "Light {0}", (i + 1) );
                sceneLight = s.Lights.Add( lightName );

                sceneLight.AmbientColor = lightDef.ambientColor.ToArgb();
                sceneLight.DiffuseColor = lightDef.diffuseColor.ToArgb();
                sceneLight.SpecularColor = lightDef.specularColor.ToArgb();
                sceneLight.Position = lightDef.positon;
                sceneLight.Radius = lightDef.radius;

                sceneLights[i] = sceneLight;
            }
            return sceneLights;

        }

        /// <summary>
        /// Existing lights are removed from the manager before the data collection is cleared, and
        /// the theme's lights are created in their place.
        /// </summary>
        private void ChangeLightTheme()
        {
            Scene scene = this.Data;

            m_sceneObjectManager.RemoveLightsFromScene();
            scene.Lights.Clear();
            CreateLightsInScene( GetLights() );
            // The new lights carry the theme's unadjusted colours, so both sets of percentages
            // reset to 0 to match them.
            ZeroBasicLightsSetting();            
            ZeroAdvanceLightsSetting();

            VDCSceneFolderL1 vdcLightsFolder = new VDCSceneFolderL1(scene, VDCSceneFolderL1Type.Lights);
            // A lights folder node is built only so that the Update state posted below refreshes
            // the lights part of the tree.
            BCSceneFolderL1 bcLightsFolder = new BCSceneFolderL1(vdcLightsFolder, m_sceneObjectManager);

            //refresh the downside data from light theme
            DataAccess_ObjectModified stateToRefresh = new DataAccess_ObjectModified(bcLightsFolder, ModificationType.Update);
            CStateServiceProvider.Instance.SetState(stateToRefresh);

        }

        /// <summary>
        /// Resets brightness and contrast; UpdateAllColorBrightness calls this after it applies
        /// per-channel percentages.
        /// </summary>
        public void ZeroBasicLightsSetting()
        {
            Scene scene = this.Data;
            scene.AutomaticLights.Brightness = 0;
            scene.AutomaticLights.Contrast = 0;
        }

        private void ZeroAdvanceLightsSetting()
        {
            Scene scene = this.Data;
            scene.AutomaticLights.Ambient = 0;
            scene.AutomaticLights.Diffuse = 0;
            scene.AutomaticLights.Specular = 0;
        }

        /// <summary>
        /// Derives the ambient, diffuse and specular percentages that would turn the theme's first
        /// light into the scene's first light; only the red channel is compared, and a modified
        /// state for this node is then posted.
        /// </summary>
        private void UpdateAdvanceLightsSetting()
        {
            Scene scene = this.Data;

            ELDENIA.Arena3D.Design.Light sceneLight = scene.Lights[0];
            Light light = GetLights()[0];

            // With no first scene light there is nothing to compare, so the stored percentages
            // stay as they were.
            if (sceneLight == null)
                return;

            scene.AutomaticLights.Ambient = CalculatePercentage(light.ambientColor.R, (Color.FromArgb(sceneLight.AmbientColor)).R);
            scene.AutomaticLights.Diffuse = CalculatePercentage(light.diffuseColor.R, (Color.FromArgb(sceneLight.DiffuseColor)).R);
            scene.AutomaticLights.Specular = CalculatePercentage(light.specularColor.R, (Color.FromArgb(sceneLight.SpecularColor)).R);

            DataAccess_ObjectModified state = new DataAccess_ObjectModified(this);
            CStateServiceProvider.Instance.SetState(state);            
        }

        /// <summary>
        /// Rebuilds the unadjusted colours from the stored ones by undoing the saved brightness and
        /// contrast on each colour's value component. Because UpdateBrightnessContrast applies
        /// brightness first and contrast second, contrast is undone first here.
        /// </summary>
        private void CountBaseLights()
        {
            Light light;
            List<Light> listOfBaseLights = new List<Light>();

            Scene scene = this.Data;

            int brightness = scene.AutomaticLights.Brightness;
            int contrast = scene.AutomaticLights.Contrast;

            Color tempAmbient;
            Color tempDiffuse;
            Color tempSpecular;

            double[] buffArray;

            foreach (ELDENIA.Arena3D.Design.Light myLight in scene.Lights)
            {
                buffArray = RGBToHSV(Color.FromArgb(myLight.AmbientColor));
                // Ambient is undone with -contrast because that is the sign
                // UpdateBrightnessContrast uses for ambient.
                buffArray[2] = ReTransform(ReTransform(buffArray[2], -contrast), brightness);
                tempAmbient = HSVToRGB(buffArray);

                buffArray = RGBToHSV(Color.FromArgb(myLight.DiffuseColor));
                buffArray[2] = ReTransform(ReTransform(buffArray[2], contrast), brightness);
                tempDiffuse = HSVToRGB(buffArray);

                buffArray = RGBToHSV(Color.FromArgb(myLight.SpecularColor));
                buffArray[2] = ReTransform(ReTransform(buffArray[2], contrast), brightness);
                tempSpecular = HSVToRGB(buffArray);

                light = new Light(tempAmbient, tempDiffuse, tempSpecular, 
                        myLight.Position, myLight.Radius);

                listOfBaseLights.Add(light);
            }

            m_baseLights = listOfBaseLights.ToArray();
        }
/// <summary>
/// Takes the scene lights' current colours as the base without any reverse adjustment;
/// CreateLightsInScene calls it right after creating lights with unadjusted theme colours.
/// </summary>
public void SetBaseLights()
        {
            Light light;

            Scene scene = this.Data;

            List<Light> listOfBaseLights = new List<Light>();

            foreach (ELDENIA.Arena3D.Design.Light myLight in scene.Lights)
            {
                light = new Light(Color.FromArgb(myLight.AmbientColor), 
                            Color.FromArgb(myLight.DiffuseColor), 
                            Color.FromArgb(myLight.SpecularColor),
                            myLight.Position, myLight.Radius);
                listOfBaseLights.Add(light);
            }

            m_baseLights = listOfBaseLights.ToArray();
        }
        /// <summary>
        /// Returns the definition array for this scene's current light theme.
        /// </summary>
        private Light[] GetLights()
        {
            Scene scene = this.Data;
            return GetLights( scene );
        }
        /// <summary>
        /// Hands back the shared static arrays themselves, so every caller sees the same Light
        /// instances; any unlisted theme falls back to three lights.
        /// </summary>
        public static Light[] GetLights( Scene scene )
        {
            switch (scene.AutomaticLights.LightTheme)
            {
                case LightTheme.ThreeLights:
                    return threeLights;
                case LightTheme.TwoLights:
                    return twoLights;
                case LightTheme.Sun:
                    return sunLight;
                default:
                    return threeLights;
            }            
        }        

        /// <summary>
        /// Requires InitScene to have filled m_baseLights. Each managed light is paired with the
        /// base light at the same position, and the loop stops once base lights run out.
        /// </summary>
        public void UpdateBrightnessContrast()
        {       
            int index = 0;
            Color tempAmbient;
            Color tempDiffuse;
            Color tempSpecular;

            Scene scene = this.Data;
            int brightness = scene.AutomaticLights.Brightness;
            int contrast = scene.AutomaticLights.Contrast;

            double[] buffArray;

            Batch batch = Batch.Instance;
            foreach (BCLight myLight in m_sceneObjectManager.GetLights())
            {
                if (index > (m_baseLights.Length - 1))
                    break;

                buffArray = RGBToHSV(m_baseLights[index].ambientColor);
                // Ambient uses the negated contrast while diffuse and specular use +contrast.
                // Raising contrast therefore darkens the ambient part and brightens the direct
                // parts. CountBaseLights inverts the matching contrast form for each colour.
                buffArray[2] = Transform(Transform(buffArray[2], brightness), -contrast);
                tempAmbient = HSVToRGB(buffArray);

                buffArray = RGBToHSV(m_baseLights[index].diffuseColor);
                buffArray[2] = Transform(Transform(buffArray[2], brightness), contrast);
                tempDiffuse = HSVToRGB(buffArray);

                buffArray = RGBToHSV(m_baseLights[index].specularColor);
                buffArray[2] = Transform(Transform(buffArray[2], brightness), contrast);
                tempSpecular = HSVToRGB(buffArray);
                
                ELDENIA.Arena3D.Design.Light eLight = myLight.Data;
                // The light's current radius and shadow flag are passed through unchanged, so only
                // the colours change, and all lights apply together at batch.Run.
                myLight.SetLight(batch, tempAmbient, tempDiffuse, tempSpecular, eLight.Radius, eLight.CastShadow);

                index++;
            }
            batch.Run();
        }

        /// <summary>
        /// Applies the ambient, diffuse and specular percentages to every RGB channel of the
        /// theme's definitions, not to m_baseLights. Example: a channel of 192 at +50 becomes 192 +
        /// 63*0.5 = 223.5, which truncates to 223.
        /// </summary>
        public void UpdateAllColorBrightness()
        {
            Scene scene = this.Data;

            int index = 0;
            Color tempAmbient;
            Color tempDiffuse;
            Color tempSpecular;

            int ambient = scene.AutomaticLights.Ambient;
            int diffuse = scene.AutomaticLights.Diffuse;
            int specular = scene.AutomaticLights.Specular;

            Light[] lights = GetLights();

            Batch batch = Batch.Instance;
            foreach (BCLight myLight in m_sceneObjectManager.GetLights())
            {
                // Managed lights beyond the theme's definition count keep their colours.
                if (index > (lights.Length - 1))
                    break;

                tempAmbient = Color.FromArgb((int)Transform(lights[index].ambientColor.R, ambient),
                                    (int)Transform(lights[index].ambientColor.G, ambient),
                                    (int)Transform(lights[index].ambientColor.B, ambient));

                tempDiffuse = Color.FromArgb((int)Transform(lights[index].diffuseColor.R, diffuse),
                                    (int)Transform(lights[index].diffuseColor.G, diffuse),
                                    (int)Transform(lights[index].diffuseColor.B, diffuse));

                tempSpecular = Color.FromArgb((int)Transform(lights[index].specularColor.R, specular),
                                    (int)Transform(lights[index].specularColor.G, specular),
                                    (int)Transform(lights[index].specularColor.B, specular));
                
                ELDENIA.Arena3D.Design.Light eLight = myLight.Data;
                myLight.SetLight(batch, tempAmbient, tempDiffuse, tempSpecular, eLight.Radius, eLight.CastShadow);

                index++;
            }
            batch.Run();
            // Brightness and contrast go back to 0 because the colours now come straight from the
            // per-channel percentages.
            ZeroBasicLightsSetting();
        }

        /// <summary>
        /// convert RGB to HSV.
        /// Hue - represents the disctionation (angle) of color [0, 360]
        /// (0 = red, 120 = green, 240 = blue).
        /// Saturation - represent the depth of colour - number of hues, number of shadows [0,1]
        /// 0 - no colour, only different shade of gray
        /// 1 - maximum colour saturation, without differences in grayscale
        /// </summary>
        /// <param name="color"></param>
        /// <returns></returns>
        private static double[] RGBToHSV(Color color)
        {
            // Hue comes out in degrees and saturation as 0-1, while value stays in 0-255 as the
            // largest channel, which is the range Transform works in. A grey gives delta 0, so hue
            // and saturation stay 0.
            double min;
            double max;
            double delta;
            double[] buffArray;

            double r = color.R;
            double g = color.G;
            double b = color.B;

            buffArray = new double[3];

            min = Math.Min(Math.Min(r, g), b);
            max = Math.Max(Math.Max(r, g), b);
            delta = max - min;

            if (delta != 0)
            {
                // if r == max, the color is between yellow and pink
                
                if (r == max)
                    buffArray[0] = (g - b) / delta;
                else if (g == max)
                    buffArray[0] = 2 + (b - r) / delta;
                else
                    buffArray[0] = 4 + (r - g) / delta;

                buffArray[0] = buffArray[0] * 60;
                // if the color is between yellow and pink,
                //then add 360 degrees to get non negative hue value
                if (buffArray[0] < 0)
                    buffArray[0] = buffArray[0] + 360; 
                
                // Worked example: colour (255,128,0) has red as the largest channel, giving hue
                // (128/255)*60 = 30.1, saturation 255/255 = 1 and value 255.
                buffArray[1] = delta / max;
            }

            buffArray[2] = max;

            return buffArray;
        }

        /// <summary>
        /// Turns the hue, saturation and value from RGBToHSV back into a colour: temp is the chroma
        /// (saturation times value), m is the second component from the hue's position within its
        /// 60-degree sector, and R is the amount added to all three channels.
        /// </summary>
        private static Color HSVToRGB(double[] HSV)
        {
            double R;
            double temp;
            double m;
            double angle;

            int[] RGB = new int[3];

            temp = HSV[1] * HSV[2]; // saturation * hightest colour
            angle = HSV[0] / 60; // hue/60

            // For hue 30.1, angle is 0.502, so m = 255*(1 - |0.502 - 1|) = 128, while temp is 255.
            m = temp * (1 - Math.Abs(angle % 2 - 1));

            // Each 60-degree sector places temp and m in two channels; the third channel stays 0
            // before R is added.
            if (angle < 1)
            {
                RGB[0] = (int)Math.Round(temp);
                RGB[1] = (int)Math.Round(m);
            }
            else if (angle < 2)
            {
                RGB[0] = (int)Math.Round(m);
                RGB[1] = (int)Math.Round(temp);
            }
            else if (angle < 3)
            {
                RGB[1] = (int)Math.Round(temp);
                RGB[2] = (int)Math.Round(m);
            }
            else if (angle < 4)
            {
                RGB[1] = (int)Math.Round(m);
                RGB[2] = (int)Math.Round(temp);
            }
            else if (angle < 5)
            {
                RGB[0] = (int)Math.Round(m);
                RGB[2] = (int)Math.Round(temp);
            }
            else if (angle < 6)
            {
                RGB[0] = (int)Math.Round(temp);
                RGB[2] = (int)Math.Round(m);
            }

            // With saturation 1, R is 0, so the example comes back as (255,128,0); for a grey,
            // temp is 0 and all three channels equal the value.
            R = HSV[2] - temp;

            RGB[0] += (int)Math.Round(R);
            RGB[1] += (int)Math.Round(R);
            RGB[2] += (int)Math.Round(R);

            return Color.FromArgb(RGB[0], RGB[1], RGB[2]);
        }
        #endregion

        #endregion

        #region Property grid support
        /// <summary>
        /// Maps each changed property name to its update; a name not listed here causes no change
        /// in the view.
        /// </summary>
        public void OnPropertyChanged( string propertyName )
        {
            switch( propertyName )
            {
                case "Brightness":
                case "Contrast":
                    UpdateBrightnessContrast();
                    // After new colours are applied, the per-channel percentages are recalculated
                    // from the first light so that they stay consistent.
                    UpdateAdvanceLightsSetting();
                    break;

                case "AmbientBrightness":
                case "DiffuseBrightness":
                case "SpecularBrightness":
                    UpdateAllColorBrightness();
                    break;

                case "LightTheme":
                    ChangeLightTheme();
                    break;

                case "BackType":
                case "BackImageFile":
                case "BackSpherePercent":
                case "BackTexturePercent":
                    SetBackground();
                    break;
                case "BackColor":
                    SetBackgroundColor();
                    break;
                case "GridMajorSpacing":
                case "MajorGridLineColor":
                case "MinorGridLineColor":
                    ChangeGrid();
                    break;

                case "GridSize":
                case "DisplayUnits":
                    ChangeGrid();
                    // Grid size and display units also change object sizes, so the objects are
                    // resized after the grid is redrawn.
                    RefreshSizedAppObjects();
                    break;

                case "BaseUnits":
                    ChangeGrid();
                    RefreshBaseUnitSizedObjects();
                    break;
            }
        }
        #endregion

        #region Explorable object support
		/// <summary>
		/// Data object
		/// </summary>
		public new Scene Data
		{
			// The wrapped node's related object is the scene that every other member reads and
			// writes.
			get
			{
				return ( base.Data as VDCSceneRoot ).RelatedDataObject;
			}
		}

		/// <summary>
		/// Type specific PGW object
		/// </summary>
		public PGWBase PGWObject
		{
			get
			{
				if( m_pgw == null )
				{
					// The editor is cached on first access and marked read-only when either
					// Edgtr.Inst.Bed or Edgtr.Inst.Red is set.
					m_pgw = base.PropertyEditor as PGWBase;
                    m_pgw.IsReadOnly = Edgtr.Inst.Bed || Edgtr.Inst.Red;
                    
				}
				return m_pgw;
			}
		}
		
		/// <summary>
		/// Property "Name" uses explorable object's string identifier - refer to member "UI_NAME"
		/// </summary>
		public override string Name
		{
			get
			{
				// Returns the fixed label rather than any name stored on the scene.
				return UI_NAME;
			}
		}

		/// <summary>
		/// Get property grid window object
		/// </summary>
		public override IPropertyEditor PropertyEditor
		{
			get
			{
				// Returns the same cached object as PGWObject, including its read-only setting.
				return PGWObject;
			}
		}
		#endregion

		#region Business class support
		/// <summary>
		/// Get the set of child explorable objects
		/// </summary>
		/// <returns></returns>
		public override BCExplorerBase[] GetChildren()
		{
			// One folder node is created for each folder type whose folder reports it is not
			// empty, in the enum's declared order.
			List<BCExplorerBase> bClasses = new List<BCExplorerBase>();

			foreach( VDCSceneFolderL1Type vdcFolderType in (VDCSceneFolderL1Type[])Enum.GetValues( typeof( VDCSceneFolderL1Type ) ) )
			{
				VDCSceneFolderL1 vdcFolder = new VDCSceneFolderL1( this.Data, vdcFolderType );
				if( vdcFolder.IsImpty() == false )
					bClasses.Add( new BCSceneFolderL1( vdcFolder, Vis3dServiceProvider.Instance.GetSceneWindowInstance().SceneObjectManager ) );
			}
			return bClasses.ToArray();
		}
		#endregion

		#region Render class support
		/// <summary>
		/// Get appropriate render class
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="iconFormat"></param>
		/// <param name="updateImmediately"></param>
		/// <returns></returns>
		public override RCBase GetRenderClass( object sender, IconDisplayFormat iconFormat, bool updateImmediately )
		{
			// A new render object is built on every call and receives this node, the icon format
			// and the sender.
			return new RCSceneRoot( this, iconFormat, updateImmediately, sender );
		}
		#endregion

        #region Explorable object support
		/// <summary>
		/// Get associated editor container
		/// </summary>
		public override string ExplorerID
		{
			get
			{
			    // Editor container identifier that ties this node to its explorer window.
			    return "EditorExplorerToolWindow";
			}
		}
        #endregion

		#region Render class support
		/// <summary>
		/// Get associated icon key
		/// </summary>
		public override string IconKey
		{
			get
			{
				// Key used to look up this node's icon.
				return "scene";
			}
		}

		/// <summary>
		/// Get associated icon display format
		/// </summary>
		public override IconDisplayFormat IconFormat
		{
			get
			{
                // Crop icon 
				return IconDisplayFormat.Cropped;
			}
		}
		#endregion

        #region Selection and toolbox

        public void Select()
        {
            // Selecting the root clears any selection of scene objects; it does nothing when no
            // manager was supplied.
            if (m_sceneObjectManager != null)
                m_sceneObjectManager.UnselectAll();
        }


        public override ToolboxGroup[] GetToolboxGroups()
        {
            // The toolbox is offered only when Edgtr.Inst.Sedu or Edgtr.Inst.Nied is set;
            // otherwise callers receive null.
            if( !( Edgtr.Inst.Sedu || Edgtr.Inst.Nied ) )
                return null;

            GraphicsServiceProvider gsp = GraphicsServiceProvider.Instance;
            // Each item pairs a label and icon index with a type name and two sizes; the groups
            // start expanded.
            ToolboxGroup tgAnimObj = new ToolboxGroup("Animation Objects");
            
            tgAnimObj.Items.Add(new ToolboxItem("Entity Picture", gsp.GetPictureIndex("entity"), new ToolboxType("Entity",
                                                                                                    100, 20)));

            tgAnimObj.Items.Add(new ToolboxItem("Global Variable", gsp.GetPictureIndex("globalvariable"), new ToolboxType("GlobalVariable",
                                                                                                    150, 20)));
            
            tgAnimObj.Items.Add(new ToolboxItem("Queue", gsp.GetPictureIndex("queue"), new ToolboxType("Queue",
                                                                                    100, 20)));
            tgAnimObj.Items.Add(new ToolboxItem("Resource", gsp.GetPictureIndex("resource"), new ToolboxType("Resource",
                                                                                    100, 20)));

            tgAnimObj.Expanded = true;

            ToolboxGroup tgStaticObj = new ToolboxGroup("Static Objects");
            tgStaticObj.Items.Add(new ToolboxItem("2D Image", gsp.GetPictureIndex("bitmap"), new ToolboxType("2dImage",
                                                                                    150, 20)));
            tgStaticObj.Items.Add(new ToolboxItem("3D Image", gsp.GetPictureIndex("mesh"), new ToolboxType("3dImage",
                                                                                    150, 20)));

            tgStaticObj.Expanded = true;

            ToolboxGroup tgTransferObj = new ToolboxGroup("Transfer Animation Objects");
            // Path is the only item built with the extra true argument.
            tgTransferObj.Items.Add(new ToolboxItem("Path", gsp.GetPictureIndex("ConnectorBase"), new ToolboxType("Path",
                                                                                    100, 20), true));
            tgTransferObj.Items.Add(new ToolboxItem("Station", gsp.GetPictureIndex("station"), new ToolboxType("Station",
                                                                                    100, 20)));
            tgTransferObj.Items.Add(new ToolboxItem("Storage", gsp.GetPictureIndex("storage"), new ToolboxType("Storage",
                                                                                    100, 20)));

            tgTransferObj.Expanded = true;

            return new ToolboxGroup[3] { tgAnimObj, tgStaticObj, tgTransferObj };
        }
        #endregion

        #region IActionHistoryContext Members

        public bool IsHistoryEnabled
        {
            // Delegates to the engine control's parent form, so this and the other history members
            // need InitScene to have run.
            get { return ( m_engineControl.ParentForm as IActionHistoryContext ).IsHistoryEnabled; }
        }

        public ActionHistory History
        {
            get { return ( m_engineControl.ParentForm as IActionHistoryContext ).History; }
        }

        public ActionHistoryPath GetRootPath()
        {
            // Root path queries are answered by the parent form as well.
            return ( m_engineControl.ParentForm as IActionHistoryContext ).GetRootPath();
        }

        public object GetContextByRootPath( ActionHistoryPath path )
        {
            // Context lookup by path is also forwarded to the parent form.
            return ( m_engineControl.ParentForm as IActionHistoryContext ).GetContextByRootPath( path );
        }

        #endregion

        #region Scene objects

        /// <summary>
        /// Rescales every non-default library template and then every scene object by the same
        /// conversion rate.
        /// </summary>
        public void RescaleAllSceneObjects(double conversionRate)
        {
            ELDENIA.Arena3D.Design.Library vdcLibrary = ( this.Data.Owner as ELDENIA.Arena3D.Design.Visualization ).Library;

            CDataAccessServiceProvider dal = CDataAccessServiceProvider.Instance;
            EditorWindowsServiceProvider ewm = EditorWindowsServiceProvider.Instance;

            BCSceneNodeTemplate bcTemplate;
            EditorWindow editor;

            // Update library
            foreach (SceneNodeTemplate vdcTemplate in vdcLibrary.Templates)
            {
                // Default templates are left unscaled.
                if (!vdcTemplate.IsDefault)
                {
                    bcTemplate = dal.CreateBusinessClass(vdcTemplate) as BCSceneNodeTemplate;
                    if (bcTemplate != null)
                    {
                        editor = ewm.EditorWindows.GetEditor(bcTemplate);
                        if (editor != null)
                        {
                            // Any open editor for the template is closed before rescaling, so it
                            // does not stay open on the template while its size changes.
                            editor.CloseEditor(false);
                        }

                        bcTemplate.RescaleObject(conversionRate);
                    }
                }
            }

            

            // Update scene
            if (m_sceneObjectManager != null)
            {
                List<BCSceneObjectBase> sceneObjects = new List<BCSceneObjectBase>();
                
                // The objects are copied into a list before rescaling, so the loop walks a fixed
                // snapshot.
                sceneObjects.AddRange( m_sceneObjectManager.GetAll() );
                // The active camera is saved before the objects are rescaled, but only when an
                // engine control exists.
                if( m_engineControl != null )
                    ( m_engineControl.ParentForm as SceneWindow ).SceneViewManager.AutoSaveActiveCamera();

                foreach (BCSceneObjectBase sceneObject in sceneObjects)
                {
                    sceneObject.RescaleObject(conversionRate);
                }
            }
        }

        /// <summary>
        /// Registers a data object with the manager and, by default, moves it on top; returns null
        /// when there is no manager.
        /// </summary>
        public BCSceneObjectBase AddToSceneObjectManager( DSBase obj, bool moveOnTop = true )
        {
            if( m_sceneObjectManager != null )
            {
                BCSceneObjectBase bco = m_sceneObjectManager.Add_OM_VRL_Object( obj );
                if( moveOnTop )
                {
                    bco.MoveOnTop();
                }
                return bco;
            }
            return null;
        }

        /// <summary>
        /// Returns true whenever a manager exists, whether or not it held an object with that ID.
        /// </summary>
        public bool RemoveFromSceneObjectManager(string objID)
        {
            if (m_sceneObjectManager != null)
            {
                m_sceneObjectManager.RemoveObject(objID);
                return true;
            }
            return false;
        }

        #endregion

    }
}
