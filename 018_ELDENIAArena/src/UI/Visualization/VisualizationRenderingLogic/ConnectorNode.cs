/*
 * Builds the scene graphics of a connector: a polyline through its points, a direction arrow on
 * the first segment, a midpoint mesh at each inner point, and an optional textured band along the
 * path. Init must run before Create. Init adds the meshes, lines and their stick relations, and it
 * records the element count that DisableActions later uses to make the points unselectable. Create
 * builds the node, finalizes the stick relations and switches off dragging and tooltips.
 * AddLinePattern offsets each segment sideways and mitres the corners with GetLinesIntersection.
 * It then turns each pair of consecutive cross sections into a quad whose texture coordinates come
 * from CountTCords.
 */
using System;
using System.Collections.Generic;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Services.Visualization;
using System.Drawing.Design;
using System.Drawing;
using BLL.PropertyGrid;
using System.Drawing.Drawing2D;
using ELDENIA.Arena.UI.CommandsAndActions;
using ELDENIA.DataStore.Common.AccessLayer;
using ELDENIA.DataStore.Common.DataStorage;
using ELDENIA.DataStore.Common.Base;
using EngineLibrary;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    public class ConnectorNode : BaseSceneNode
    {

        #region data
        /// <summary>
        /// Number of elements passed to Init; DisableActions uses it as the count of point items to
        /// make unselectable, so it is zero if Create runs before Init.
        /// </summary>
        int polygonCount;
        #endregion
        #region constructor

        public ConnectorNode(Batch batch, String name)
            : base(batch, name)
        {

        }
        #endregion

        #region methods

        public override void Create(Batch batch)
        {

            CreateNode(batch);

            // Stick relations registered in Init through StickTwoElementsAddRel are applied here,
            // after CreateNode has built the node.
            StickTwoElementsFinalize(batch);

            DisableActions(batch);
        }

        private void DisableActions(Batch batch)
        {
            DisableAction(batch, EActionType.atDragging);
            DisableAction(batch, EActionType.atTooltip);
            // Polygon 0 is the arrow mesh added first in Init; midpoint meshes follow at polygon
            // indices 1 and up.
            SetItemSelectable(batch, EDT_GO_TYPE.edtPOLYGON, 0, false);

            for (int i = 0; i < polygonCount; i++)
                SetItemSelectable(batch, EDT_GO_TYPE.edtPOINT, i, false);    
            
        }


        public override void Init(ISceneElement[] elements)
        {
           

            // prev and cur start equal and cur never changes, so the first element only seeds
            // prev; drawing starts with the second element, and each later element draws the
            // segment from the previous one.
            Vector prev = new Vector(999999999, 999999999, 999999999);
            Vector cur = new Vector(999999999, 999999999, 999999999);
            Connector parent = null;
            int index = 0;
            polygonCount = elements.Length;
            // With no elements parent stays null, but the loop then does nothing, so it is never
            // dereferenced.
            if (elements.Length > 0)
                parent = ((Connector)((Arena3D.Design.Point)elements[0]).Owner);
           

            foreach (ISceneElement elem in elements)
            {
                if (prev != cur)
                {
                    if (index == 0)
                    {
                        // Example: from prev (0,0,0) to (8,0,0) the arrow sits at (2,0,0).
                        Vector mid = prev + (elem.Position - prev) / 4;
                        Vector rot = (new Vector(0, 0, -90)) + (prev - elem.Position).HorizontalAngle2;
                        AddMesh(GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.ConnectorArrow), mid, rot, (Vector)(double)GraphicResourceProvider.ApplicationMeshesScale, System.Drawing.Color.FromArgb(parent.Color), true, true);
                        ++index;
                        AddLine(prev + new Vector(0, 0, 0.01), elem.Position + new Vector(0, 0, 0.01), Color.FromArgb(parent.Color), true);
                        StickTwoElementsAddRel(EDT_GO_TYPE.edtLINE, 0, EDT_GO_TYPE.edtPOLYGON, 0, false, true);
                        if (elements.Length > 2)
                        {
                            AddMidPoint(elem.Position, elem.Rotation, (Vector)(double)GraphicResourceProvider.ApplicationMeshesScale, System.Drawing.Color.FromArgb(parent.Color));
                            (elem).Index = index;
                            ++index;
                            StickTwoElementsAddRel(EDT_GO_TYPE.edtPOLYGON, index - 1, EDT_GO_TYPE.edtLINE, index - 2, false);
                        }
                    }
                    else if (index < parent.Points.Count - 1)
                    {
                        // Inner point: line index-1 joins the previous point to this one and is
                        // stuck to the previous midpoint (polygon index-1) and to the new midpoint
                        // (polygon index) added next; the branch is chosen from the parent's point
                        // count, not the elements array.
                        AddLine(prev + new Vector(0, 0, 0.01), elem.Position + new Vector(0, 0, 0.01), Color.FromArgb(parent.Color), true);
                        StickTwoElementsAddRel(EDT_GO_TYPE.edtPOLYGON, index - 1, EDT_GO_TYPE.edtLINE, index - 1, true);
                        StickTwoElementsAddRel(EDT_GO_TYPE.edtPOLYGON, index, EDT_GO_TYPE.edtLINE, index - 1, false);
                        AddMidPoint(elem.Position, elem.Rotation, (Vector)(double)GraphicResourceProvider.ApplicationMeshesScale, Color.FromArgb(parent.Color));
                        elem.Index = index;
                        ++index;
                    }
                    else
                    {
                        // Last point: only the closing line is added, stuck to the previous
                        // midpoint; the end point gets no midpoint mesh.
                        AddLine(prev + new Vector(0, 0, 0.01), elem.Position + new Vector(0, 0, 0.01), Color.FromArgb(parent.Color), true);
                        StickTwoElementsAddRel(EDT_GO_TYPE.edtPOLYGON, index - 1, EDT_GO_TYPE.edtLINE, index - 1, true);
                        (elem).Index = index;
                        ++index;
                    }
                }
                prev = elem.Position;
            }
        }

        /// <summary>
        /// Builds a point list whose ends come from the connector's locations. The connector
        /// position is moved to its FromLocation, the first point becomes the origin, and inner
        /// points are kept. The last point is ToLocation relative to that new position. Returns an
        /// empty array when the first element is not a Point.
        /// </summary>
        private ISceneElement[] TransformPoints(ISceneElement[] elements)
        {
            List<ISceneElement> convElems = new List<ISceneElement>();

            if (!(elements[0] is Arena3D.Design.Point))
                return convElems.ToArray();

            Connector parent = (Connector)(((Arena3D.Design.Point)elements[0]).Owner);

            ConnectorPoint convElem = new ConnectorPoint();
            Location convLoc = parent.FromLocation;
            parent.Position = convLoc.Position.Clone();
            convElem.Position = new Vector();
            convElem.Rotation = new Vector();
            convElem.Index = 0;
            convElems.Add(convElem);

            for (int i = 1; i < elements.Length - 1; i++)
                convElems.Add(elements[i]);

            convElem = new ConnectorPoint();
            convLoc = parent.ToLocation;
            convElem.Position = convLoc.Position - parent.Position;
            convElem.Rotation = new Vector();
            convElem.Index = elements.Length - 1;
            convElems.Add(convElem);

            return convElems.ToArray();
        }


        /// <summary>
        /// Needs at least two points; each point yields a cross section of two edge points, and
        /// each pair of consecutive sections becomes one textured quad.
        /// </summary>
        public void AddLinePattern(Connector omConnector)
        {
            ConnectorPoints points = omConnector.Points;
            Vector O1, O2, O3, O4, E1, E2, V1, V2, A1, A2, B1, B2;
            List<Vector[]> segments = new List<Vector[]>();
            
            V1 = points[0].Position;
            V2 = points[1].Position;

            // The edges lie LinePatternWidth/2 + LinePatternOffset away on one side and
            // LinePatternWidth/2 - LinePatternOffset on the other, so the offset shifts the band
            // sideways while its width stays LinePatternWidth; width 2 and offset 0.5 give edges
            // 1.5 and 0.5 from the line.
            O1 = OffsetPoint(V2 - V1, V1, omConnector.LinePatternWidth/2 + omConnector.LinePatternOffset, false);
            O2 = OffsetPoint(V2 - V1, V1, omConnector.LinePatternWidth/2 - omConnector.LinePatternOffset, true);
            O3 = OffsetPoint(V2 - V1, V2, omConnector.LinePatternWidth/2 + omConnector.LinePatternOffset, false);
            O4 = OffsetPoint(V2 - V1, V2, omConnector.LinePatternWidth/2 - omConnector.LinePatternOffset, true);

            // First cross section, at the start point, square to the first segment.
            segments.Add(new Vector[] { O1, O2 });
            
            for (int i = 2; i < points.Count; i++)
            {
                
                A1 = new Vector();
                A2 = new Vector();
                V1 = points[i - 2].Position;
                V2 = points[i - 1].Position;

                Vector V3 = points[i].Position;


                // Calculate all the offset corners - useful when no line's intersection
                O1 = OffsetPoint(V2 - V1, V1, omConnector.LinePatternWidth/2 + omConnector.LinePatternOffset, false);
                O2 = OffsetPoint(V2 - V1, V1, omConnector.LinePatternWidth/2 - omConnector.LinePatternOffset, true);
                E1 = OffsetPoint(V2 - V1, V2, omConnector.LinePatternWidth/2 + omConnector.LinePatternOffset, false);
                E2 = OffsetPoint(V2 - V1, V2, omConnector.LinePatternWidth/2 - omConnector.LinePatternOffset, true);

                // B1/B2 and O3/O4 are the edges of the outgoing segment; O3/O4 from the last pass
                // also serve as the end cross section.
                B1 = OffsetPoint(V3 - V2, V2, omConnector.LinePatternWidth/2 + omConnector.LinePatternOffset, false);
                B2 = OffsetPoint(V3 - V2, V2, omConnector.LinePatternWidth/2 - omConnector.LinePatternOffset, true);
                O3 = OffsetPoint(V3 - V2, V3, omConnector.LinePatternWidth/2+omConnector.LinePatternOffset, false);
                O4 = OffsetPoint(V3 - V2, V3, omConnector.LinePatternWidth/2-omConnector.LinePatternOffset, true);

                // Intersecting the offset edges of the incoming and outgoing segments gives a
                // mitred corner; for parallel segments the square offset at V2 is used instead.
                if (!GetLinesIntersection(O1, E1, B1, O3, ref A1))              
                    A1 = OffsetPoint(V2 - V1, V2, omConnector.LinePatternWidth/2+omConnector.LinePatternOffset, false);

                if (!GetLinesIntersection(O2, E2, B2, O4, ref A2))
                    A2 = OffsetPoint(V2 - V1, V2, omConnector.LinePatternWidth/2-omConnector.LinePatternOffset, true);


                // GetLinesIntersection sets only X and Y, so Z is taken from the corner point.
                A1.Z = V2.Z;
                A2.Z = V2.Z;
                segments.Add(new Vector[] { A1, A2 });
            }
            // End section at the last point; with only two points these are the values computed
            // before the loop.
            segments.Add(new Vector[] { O3, O4 });
            for (int i = 1; i < segments.Count; i++)
                AddLinePatternSegment(omConnector, segments[i - 1][1], segments[i][1], segments[i][0], segments[i - 1][0]);

        }


        /// <summary>
        /// Checks whether the two given directions are similar 
        /// </summary>
        /// <param name="k1">First vector</param>
        /// <param name="k2">Second vector</param>
        /// <returns>true if vectors has similar direction, false otherwise</returns>
        private bool IsSimilarDirection(Vector k1, Vector k2)
        {
            Vector v1 = k1.HorizontalAngle;
            Vector v2 = k2.HorizontalAngle;

            // Only the X component of the two HorizontalAngle results is compared, with a
            // tolerance of 10.
            double df = v1.X - v2.X;
            if (Math.Abs(df) < 10)
                return true;
            return false;            
        }

        /// <summary>
        /// Texture coordinates for the quad in order b1, b4, b3, b2. V is 0 along the b1-b2 edge
        /// and 1 along the b4-b3 edge. U is edge length divided by ratio*w, the world length of one
        /// image repeat when the image height is scaled to the band width. Example: a 100x50 image
        /// and width 2 give ratio 0.04 and a repeat every 4 units, so an 8-unit edge spans U 0 to
        /// 2.
        /// </summary>
        private Vector[] CountTCords(Connector omConnector, Vector b1,Vector b4, Vector b3,Vector b2)
        {
            Vector[] textureCorners = new Vector[4];
            double width = omConnector.LinePatternWidth;
            // The bitmap is opened only to read its pixel size.
            System.Drawing.Bitmap b = new System.Drawing.Bitmap(omConnector.LinePatternBitmap.ResourceStream);
            double w = b.Width;
            double h = b.Height;
            b.Dispose();
            double r = w/h;
            double ratio = width/h;
            Vector k = b2-b1;
            // k runs from b1 across the band by the full width, so k+b1 is where b4 would be for a
            // square end; dx is how far the mitred b4 lies from there, in texture units.
            k.RotateXYBy(90, new Vector());
            k.SetLength(omConnector.LinePatternWidth);
            double dx = (k+b1-b4).Length;
            dx = dx/(ratio*w);
            double l2;
            Vector c = (b1+b2+b3+b4)/4;
            // If b1 lies nearer the quad centre than b4, the b1-b2 edge starts at U = dx;
            // otherwise the b4-b3 edge does.
            if((c - b1).Length<(c-b4).Length)
            {
                l2 = (b2 - b1).Length/(ratio*w);
                textureCorners[0] = new Vector(dx,0,0);
                textureCorners[3] = new Vector(l2+dx,0,0);
                l2= (b3- b4).Length/(ratio*w);
                textureCorners[2] = new Vector(l2,1,0);
                textureCorners[1] = new Vector(0,1,0);
            }
            else
            {
                l2 = (b2 - b1).Length/(ratio*w);
                textureCorners[0] = new Vector(0,0,0);
                textureCorners[3] = new Vector(l2,0,0);
                l2= (b3- b4).Length/(ratio*w);
                textureCorners[2] = new Vector(l2+dx,1,0);
                textureCorners[1] = new Vector(dx,1,0);
            }




            return textureCorners;
        }

        public void AddLinePatternSegment(Connector omConnector, Vector b1, Vector b2, Vector b3, Vector b4)
        {
            // Vertices go in the order b1, b4, b3, b2, matching the texture coordinates from
            // CountTCords.
            AddPolygon(omConnector.LinePatternBitmap.ResourceStream,omConnector.LinePatternBitmap,
                      new Vector[] { b1, b4, b3, b2 }, CountTCords(omConnector,b1, b4, b3, b2), false);
        }

        #region Pomocne miforly
        /// <summary>
        /// Returns q1 moved by width perpendicular to k1 in the XY plane; k1 is flattened and
        /// normalised first, and right selects a -90 degree turn instead of +90. The result keeps
        /// q1's Z.
        /// </summary>
        private Vector OffsetPoint(Vector k1, Vector q1, double width, bool right)
        {
            Vector k2 = new Vector(k1.X, k1.Y, 0);
            k2.Normalize();
            if (right)
                k2.RotateXYBy(-90, (Vector)0.0);
            else
                k2.RotateXYBy(90, (Vector)0.0);
            return q1 + k2*width;
        }

        /// <summary>
        /// Pocita miesto priesecnika dvoch priamiek
        /// </summary>
        private bool GetLinesIntersection(Vector l1p1, Vector l1p2, Vector l2p1, Vector l2p2, ref Vector pIntersection)
        {
            // nua is the cross product of the two line directions; it is zero for parallel or
            // degenerate lines, where no single intersection exists.
            double nua = (l2p2.Y - l2p1.Y) * (l1p2.X - l1p1.X) - (l2p2.X - l2p1.X) * (l1p2.Y - l1p1.Y);
            double num = (l2p2.X - l2p1.X) * (l1p1.Y - l2p1.Y) - (l2p2.Y - l2p1.Y) * (l1p1.X - l2p1.X);
            double den = (l1p2.X - l1p1.X) * (l1p1.Y - l2p1.Y) - (l1p2.Y - l1p1.Y) * (l1p1.X - l2p1.X);

            if (nua == 0)
                return false;

            double ua = num / nua;
            double ub = den / nua;

            // Only X and Y of pIntersection are written; its Z stays as the caller set it.
            pIntersection.X = l1p1.X + ua * (l1p2.X - l1p1.X);
            pIntersection.Y = l1p1.Y + ua * (l1p2.Y - l1p1.Y);

            return true;
        }
        #endregion

        public void AddMidPoint(Vector position, Vector rotation, Vector scale, Color color)
        {
            AddMesh(GraphicResourceProvider.Instance.GetApplicationResource(ApplicationGraphicResourceType.MidPoint), position, rotation, scale, color, true, true);
        }

        public override void SetPosRotScale(Batch batch, SceneNode node)
        {
            if (node is Connector)
            {
                SetPosition(batch, node.Position, false);    
                SetRotation(batch, node.Rotation);
                // Scales polygon indices 0 through Points.Count inclusive, which covers the arrow
                // at 0 and the midpoint meshes after it; nodes that are not a Connector are left
                // unchanged.
                for (int i = 0; i <= ((Connector)node).Points.Count; i++)
                {
                    SetElementScale(batch, EDT_GO_TYPE.edtPOLYGON, i, (Vector)(double)GraphicResourceProvider.ApplicationMeshesScale);
                }
            }
        }

        #endregion
    }
}
