/*
 * Builds the scene graphics of a static object: either a 3D mesh, or a bitmap shown as a flat
 * textured quad with four helper meshes at its corners. Init adds the graphics and records whether
 * a bitmap was seen; Create reads that flag, so Init must run first. Helper meshes are scaled by
 * the inverse of the node scale, both when created and in SetPosRotScale, so their size does not
 * follow the node's scale.
 */
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena3D.Design;
using System;
using EngineLibrary;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    [RLClassAttribute]
    public class StaticNode : BaseSceneNode
    {
        #region fields

        #endregion

        /// <summary>
        /// Set by Init when any element is a Bitmap and never reset; it selects the item setup in
        /// Create.
        /// </summary>
        bool isBitmap;

        #region constructors
        public StaticNode(Batch batch, String name)
            : base(batch, name)
        {
        }


        #endregion

        #region overriden methods

        public override void
            SetPosRotScale(Batch batch, Arena3D.Design.SceneNode node)
        {
            // The node must be a StaticGraphicsObject. For a bitmap the four corner helper meshes
            // (polygons 0-3) get ApplicationMeshesScale divided by the node scale; a node scale of
            // 2 halves them, so the node scale cancels out.
            if (((StaticGraphicsObject)node).Element is Arena3D.Design.Bitmap)
            {
                for (int i = 0; i < 4; i++)
                {
                    SetElementScale(batch, EDT_GO_TYPE.edtPOLYGON, i, (Vector)(double)(GraphicResourceProvider.ApplicationMeshesScale / node.Scale));
                }
            }

            base.SetPosRotScale(batch, node);

        }

        public override void Create(Batch batch)
        {
            CreateNode(batch);

            if (isBitmap)
            {
                // Polygons 0-3 are the four corner helper meshes added first in
                // AddBitmapWithHelperPoints.
                for (int i = 0; i < 4; i++)
                {
                    SetActionsOnItems(batch, EDT_GO_TYPE.edtPOLYGON, i, EActionType.atDragging, false);
                    SetActionsOnItems(batch, EDT_GO_TYPE.edtPOLYGON, i, EActionType.atTooltip, false);
                }

                SetItemSelectable(batch, EDT_GO_TYPE.edtPOINT, 1, false);
                SetItemSelectable(batch, EDT_GO_TYPE.edtPOINT, 0, false);
            }
            else
            {
                // For a mesh, polygon 0 is the single mesh added in Init.
                SetItemSelectable(batch, EDT_GO_TYPE.edtPOLYGON, 0, false);
            }
        }

        public override void Init(ISceneElement[] elements)
        {
            foreach (ISceneElement se in elements)
            {
                if (se is Mesh)
                {
                    Mesh m = (Mesh)se;
                    // Meshes stored as application resources are drawn with the Static3D
                    // application mesh instead of their own data.
                    if (m.ResourceFile.IsApplicationResource)
                        AddMesh(GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.Static3D), false);
                    else
                        AddMesh(m, false);
                }
                else if (se is Bitmap)
                {
                    Bitmap bmp = (Bitmap)se;
                    isBitmap = true;
                    AddBitmapWithHelperPoints(bmp);
                }
            }
        }

        private void AddBitmapWithHelperPoints(Bitmap bitmapElem)
        {
            System.IO.Stream strm = bitmapElem.ResourceFile.ResourceStream;
            // Application resources are replaced by the Static2D application image stream.
            if (bitmapElem.ResourceFile.IsApplicationResource)
            {
                strm = Services.Visualization.GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.Static2D).StreamData;
            }
            AddBitmapWithHelperPoints(strm, bitmapElem);
        }

        private void AddBitmapWithHelperPoints(System.IO.Stream streamObject, Bitmap bitmapElem)
        {
            // A null stream adds nothing, yet isBitmap is already true.
            if (streamObject == null)
                return;

            System.Drawing.Bitmap myPict;
            myPict = new System.Drawing.Bitmap(streamObject);

            // Size in scene units is the pixel size divided by 10: a 200x100 image gives a 20x10
            // quad centred on the origin, with corners at ±10 and ±5.
            double width = myPict.Width / 10.0;
            double height = myPict.Height / 10.0;
            myPict.Dispose();

            Vector xOffset = new Vector(width / 2.0, 0, 0);
            Vector yOffset = new Vector(0, height / 2.0, 0);


            Vector[] corners;
            Vector[] textureCorners;

            corners = new Vector[] { -xOffset - yOffset, xOffset - yOffset, xOffset + yOffset, -xOffset + yOffset };            

            // V is 1 on the -Y side, since image rows run from the top.
            textureCorners = new Vector[] { 
                    new Vector(0, 1, 0), new Vector(1, 1, 0), new Vector(1, 0, 0), new Vector(0, 0, 0)    
                    };

            foreach (Vector elem in corners)
                AddMesh(GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.MidPoint), elem, Vector.Empty, (Vector)(double)(GraphicResourceProvider.ApplicationMeshesScale / ((SceneNode)bitmapElem.Owner).Scale), true, true);

            AddPolygon(streamObject, bitmapElem.ResourceFile, corners, textureCorners, false);


            // The same quad again with reversed vertex order and the texture coordinates reordered
            // to match, so each corner keeps its coordinate and the two polygons face opposite
            // ways.
            corners = new Vector[] { -xOffset - yOffset, -xOffset + yOffset, xOffset + yOffset, xOffset - yOffset };

            textureCorners = new Vector[] { 
                    new Vector(0, 1, 0), new Vector(0, 0, 0), new Vector(1, 0, 0), new Vector(1, 1, 0)    
                    };

            AddPolygon(streamObject, bitmapElem.ResourceFile, corners, textureCorners, false);
        }
        #endregion


    }
}
