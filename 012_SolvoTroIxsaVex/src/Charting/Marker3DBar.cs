/*
 * Supplies per-data-point 3D bar figures. Marker3DFig ties a figure to one series drawing and data
 * point and builds its image-map text: a label from the Y value, plus a URL and an extra string
 * taken from per-point user values or from the series-wide ones. Marker3DBar wraps a Rect3D box
 * built from an origin, width, height and depth, and forwards geometry, surface and transform
 * calls to it. It paints each projected face using the series' per-point fill, outline and colour
 * settings, and writes each face polygon to the image map.
 */
using System;
using System.Windows;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;

using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
    public class Marker3DFig
    {
        internal SeriesDrawing propSeriesDrawing;
        /// <summary>
        /// propDataPoint is -1 and propSeriesDrawing is null after the protected constructor; the
        /// accessors below then dereference a null series.
        /// </summary>
        internal int propDataPoint;

        public SeriesDrawing SeriesDrawing
        {
            get
            {
                return propSeriesDrawing;
            }
        }

        public int DataPoint
        {
            get
            {
                return propDataPoint;
            }
        }

        public Marker3DFig(SeriesDrawing seriesDrawing, int dataPoint)
        {
            propSeriesDrawing = seriesDrawing;
            propDataPoint = dataPoint;
        }

        protected Marker3DFig()
        {
            propSeriesDrawing = null;
            propDataPoint = -1;
        }

        /// <summary>
        /// Reads the Y value at this point, narrows it to float and formats it with the 3D Y axis
        /// label mask when one is set. Any exception, including a null series or context, yields
        /// "0".
        /// </summary>
        protected virtual string GetLabel(ImageMapContext imageMapContext)
        {
            string label;
            try
            {
                float value = (float)SeriesDrawing.GetSeries().GetValue(SeriesComponent.Y, DataPoint);
                if (null != imageMapContext.Grid.Axis3DY.LabelFormatMask)
                {
                    label = value.ToString(imageMapContext.Grid.Axis3DY.LabelFormatMask);
                }
                else
                {
                    label = value.ToString();
                }
            }
            catch (System.Exception ex)
            {
                ex.ToString();
                label = "0";
            }

            return label;
        }

        /// <summary>
        /// A per-point user URL takes precedence; when that is null, the series-wide ImageMapUrl is
        /// used. An exception leaves the empty string.
        /// </summary>
        protected string GetUrl()
        {
            string url = "";
            try
            {

                object propValue = null;

                propValue = SeriesDrawing.GetUserMarkerUrl(DataPoint);
                if (null != propValue)
                {
                    url = propValue.ToString();
                }
                else
                {
                    url = SeriesDrawing.ImageMapUrl;
                }
            }
            catch (System.Exception ex)
            {
                ex.ToString();
            }


            return url;
        }

        /// <summary>
        /// Same precedence as GetUrl: the per-point user extra string wins over the series-wide
        /// ImageMapExtraString, and an exception leaves the empty string.
        /// </summary>
        protected string GetExtraString()
        {
            string extraString = "";
            try
            {

                object propValue = null;

                propValue = SeriesDrawing.GetUserMarkerExtraString(DataPoint);
                if (null != propValue)
                {
                    extraString = propValue.ToString();
                }
                else
                {
                    extraString = SeriesDrawing.ImageMapExtraString;
                }
            }
            catch (System.Exception ex)
            {
                ex.ToString();
            }


            return extraString;
        }
    }

    public class Marker3DBar : Marker3DFig, IRect3DRender, IRect3DWrapper
    {
        /// <summary>
        /// All the geometry lives in rect3D, and every property and surface call below goes through
        /// it. The protected constructor leaves it null, so those calls throw until it is assigned.
        /// </summary>
        internal Rect3D rect3D;

        public Marker3DBar(Pt3D originPoint, float width, float height, float depth, SeriesDrawing seriesDrawing, int dataPoint) :
                    base(seriesDrawing, dataPoint)
        {
            rect3D = null;
            // The bar passes itself to Rect3D as the first argument, together with the box
            // dimensions.
            rect3D = new Rect3D(this, originPoint, width, height, depth);
        }

        protected Marker3DBar()
        {
            rect3D = null;
        }

        /// <summary>
        /// Lets a bar stand wherever a Rect3D is expected by returning the wrapped box; a null bar
        /// throws NullReferenceException.
        /// </summary>
        static public implicit operator Rect3D(Marker3DBar marker3DBar)
        {
            return marker3DBar.rect3D;
        }

        public Pt3D OriginPoint
        {
            get
            {
                return rect3D.GetOrigin();
            }
        }

        public float Width
        {
            get
            {
                return rect3D.GetWidth();
            }
        }

        public float Height
        {
            get
            {
                return rect3D.GetHeight();
            }
        }

        public float Depth
        {
            get
            {
                return rect3D.GetDepth();
            }
        }

        public void IncludeSurface(Surface surface, bool bInclude)
        {
            rect3D.IncludeSurface(surface, bInclude);
        }

        public void IncludeSurface(Surface surface, Side side, bool bInclude)
        {
            rect3D.IncludeSurface(surface, side, bInclude);
        }

        public void IncludeSurfaces(Side side, bool bInclude)
        {
            rect3D.IncludeSurfaces(side, bInclude);
        }

        public void EnableInteriors(bool bEnable)
        {
            rect3D.EnableInteriors(bEnable);
        }

        /// <summary>
        /// Fills the face with the point's marker fill. Smoothing is switched off for solid fills
        /// and restored afterwards, and every surface except Front passes true as the last argument
        /// of FillPolygon.
        /// </summary>
        public virtual void RenderSurfaceFill(Graphics g, PointF[] points, Surface surface, Side side)
        {
            try
            {
                Background background = SeriesDrawing.GetDataPointMarkerFill(DataPoint);

                SmoothingMode origSmoothingMode = g.SmoothingMode;
                if (background.BackgroundType == BackgroundType.SolidFill)
                {
                    g.SmoothingMode = SmoothingMode.None;
                }
                
                bool bNotFront = ((Surface.Front == surface) ? false : true);
                background.FillPolygon(g, points, bNotFront);

                g.SmoothingMode = origSmoothingMode;
            }
            catch (System.Exception ex)
            {
                ex.ToString();
            }
        }

        /// <summary>
        /// Hidden points get no lines. With outlines enabled, the series outline traces the face.
        /// Otherwise only solid fills get a one-pixel border, in the point colour with the same
        /// not-front flag as the fill; other fill types get no border.
        /// </summary>
        public virtual void RenderSurfaceLines(Graphics g, PointF[] points, Surface surface, Side side)
        {
            try
            {
                if (SeriesDrawing.IsDataPointVisible(DataPoint))
                {
                    if (SeriesDrawing.MarkerOutlineEnabled)
                    {
                        SeriesDrawing.MarkerOutline.PaintPolygon(g, points);
                    }
                    else
                    {
                        Background background = SeriesDrawing.GetDataPointMarkerFill(DataPoint);
                        if (background.BackgroundType == BackgroundType.SolidFill)
                        {
                            bool bNotFront = ((Surface.Front == surface) ? false : true);
                            Color color = SeriesDrawing.GetDataPointColor(DataPoint, bNotFront);
                            Line border = new Line(color, 1.0f);
                            border.PaintPolygon(g, points);
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                ex.ToString();
            }
        }

        /// <summary>
        /// Both flips only change the wrapped box; xExtentAdj is passed through to Rect3D
        /// unchanged.
        /// </summary>
        public virtual void FlipXY()
        {
            rect3D.FlipXY();
        }

        public virtual void FlipXYWithXDown(float xExtentAdj)
        {
            rect3D.FlipXYWithXDown(xExtentAdj);
        }

        public void ResolveTransform(Transform3D transformer)
        {
            rect3D.ResolveTransform(transformer);
        }

        /// <summary>
        /// appContext must be an ImageMapContext or the cast throws. The face polygon is written
        /// with this point's URL, label and extra string, built by the Marker3DFig helpers.
        /// </summary>
        public virtual void WriteImageMap(object appContext, PointF[] points)
        {
            ImageMapContext imageMapContext = (ImageMapContext)appContext;

            imageMapContext.VisualGridObj3D.WriteImageMapPoly(imageMapContext.Grid, imageMapContext.Output, points, GetUrl(), GetLabel(imageMapContext), GetExtraString());
        }
    }
}
