/*
 * Base for chart markers, each tied to one data point index of a SeriesDrawing and a point in
 * chart coordinates. It supplies defaults that subclasses override: symbol and label anchors,
 * painting of symbols, labels and error bars, hit testing against rectMarker, and image-map
 * output. Label, URL and extra text first try the per-point user value from seriesDrawing, then a
 * series-wide or computed default. Every painting and hit-testing path here checks
 * IsDataPointVisible first, so hidden points draw nothing and never hit.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using SolvoTro;

namespace SolvoTro.IxsaVex.Charting
{
    public partial class MarkerBase : SolvoTro.IxsaVex.Charting.VisualGridObject
    {
        internal SeriesDrawing seriesDrawing;
        private int dataPoint;
        private PointF point;
        /// <summary>
        /// Default hit-test and image-map area, also returned by GetSymbolBoundingRect.
        /// </summary>
        private RectangleF rectMarker;

        internal TextPainter.LabelPosition labelPos; // position of label relative to symbol
        /// <summary>
        /// Values that GetMarkerLabel joins into the default label text.
        /// </summary>
        internal ArrayList labelData;

        internal Grid grid;

        [ReadOnly(true)]
        public int DataPoint
        {
            get { return this.dataPoint; }
        }

        [ReadOnly(true)]
        public PointF Point
        {
            get { return this.point; }
        }

        // What point do we draw the symbol centered on?
        // Override this if the symbol needs to center on the label point instead of the main point for the symbol.
        // Normally the label point is just the main point, but in the special cases when we need to put the
        // label somewhere other than the main point, we need to do this.
        public virtual PointF GetSymbolPoint()
        {
            return this.Point;
        }

        public RectangleF GetSymbolBoundingRect()
        {
            return this.rectMarker;
        }

        public virtual void PaintSymbols(PaintEventArgs e)
        {
            if (seriesDrawing.IsDataPointVisible(dataPoint))
            {
                PointF point = this.GetSymbolPoint();
                this.PaintTheSymbolAt(e.Graphics, point);
            }
        }

        public void PaintTheSymbolAt(Graphics g, PointF point)
        {
            // A point at (0,0) counts as empty and is skipped, so nothing is drawn there.
            if (point.IsEmpty)
            {
                return;
            }

            Symbol sym = seriesDrawing.Symbol;
            if (sym == null)
            {
                throw new ArgumentNullException("Symbol is null in PaintTheSymbolAt() in MarkerBase.");
            }
            // The series Symbol is moved to this point, truncated to whole pixels, and then
            // painted. Center must be set before Paint on every call, because it keeps the last
            // painted position.
            sym.Center = new System.Drawing.Point((int)point.X, (int)point.Y);
            sym.Paint(g);
        }

        public override bool IsPointInObject(System.Drawing.Point p)
        {
            bool ret = false;

            if (seriesDrawing.IsDataPointVisible(this.DataPoint))
            {
                ret = rectMarker.Contains(p);
            }
            return ret;
        }

        public override bool IsPointInObject(System.Drawing.Point p, MarkerMouseEventArgs markerArgs)
        {
            bool ret = this.IsPointInObject(p);

            // markerArgs is filled only on a hit and when a grid is set. The mouse point and
            // symbol point are converted to grid coordinates, and the grid supplies the axis
            // values at the mouse point; on a miss markerArgs is left unchanged.
            if (ret && this.grid != null)
            {
                Point gridPoint = this.grid.ChartToGridCoords(p);

                PointF symbolPoint = this.GetSymbolPoint();
                Point chartSymbol = new Point((int)symbolPoint.X, (int)symbolPoint.Y);
                Point gridSymbol = this.grid.ChartToGridCoords(chartSymbol);

                markerArgs.DataPoint = this.dataPoint;
                markerArgs.SeriesDrawing = this.seriesDrawing;
                markerArgs.ChartSymbolPoint = chartSymbol;
                markerArgs.GridPoint = gridPoint;
                markerArgs.GridSymbolPoint = gridSymbol;

                this.grid.GetAxisValues(gridPoint, markerArgs.AxisValues, this.seriesDrawing);
            }

            return ret;
        }

        protected virtual PointF GetMarkerLabelPoint()
        {
            return this.point;
        }

        public virtual void PaintLabels(PaintEventArgs e)
        {
            if (seriesDrawing.IsDataPointVisible(this.dataPoint))
            {
                // The anchor comes from the virtual GetMarkerLabelPoint, so subclasses can move
                // labels without changing the gap logic below.
                PointF p = this.GetMarkerLabelPoint();

                // set label alignment appropriately for positioned label
                seriesDrawing.MarkerLabelProperties.AutoSetAlignment(this.labelPos);

                // compute the Gap adjustment for X and Y
                switch (this.labelPos)
                {
                    // The gap moves the label away from the anchor on the chosen side, e.g. a gap
                    // of 4 moves a Top label from Y 100 to 96. Center and any other position get
                    // no shift.
                    case TextPainter.LabelPosition.Top:
                    {
                        p.Y -= seriesDrawing.MarkerLabelGap;
                        break;
                    }
                    case TextPainter.LabelPosition.Bottom:
                    {
                        p.Y += seriesDrawing.MarkerLabelGap;
                        break;
                    }
                    case TextPainter.LabelPosition.Left:
                    {
                        p.X -= seriesDrawing.MarkerLabelGap;
                        break;
                    }
                    case TextPainter.LabelPosition.Right:
                    {
                        p.X += seriesDrawing.MarkerLabelGap;
                        break;
                    }
                    case TextPainter.LabelPosition.Center:
                    default:
                    {
                        break;
                    }
                } // compute the Gap adjustment for X and Y leading up to Draw

                string label = this.GetLabel(this.dataPoint);

                seriesDrawing.MarkerLabelProperties.DrawString(e, label, p);
            }

        }

        /// <summary>
        /// Joins every labelData item with a comma and a space, e.g. "12" and 3.5 give "12, 3.5".
        /// Null or empty labelData gives an empty string; a null item makes ToString throw, which
        /// GetLabel catches.
        /// </summary>
        public virtual string GetMarkerLabel(int dataPointIndex)
        {
            string ret = "";

            if (this.labelData != null && this.labelData.Count > 0)
            {
                bool first = true;
                for (int i = 0; i < this.labelData.Count; i++)
                {
                    if (!first)
                    {
                        ret += ", ";
                    }
                    else
                    {
                        first = false;
                    }
                    if (this.labelData[i] is string)
                    {
                        ret += this.labelData[i].ToString();
                    }
                    else
                    {
                        object value = this.labelData[i];
                        ret += value.ToString();
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Uses the user label for this point when seriesDrawing has one, otherwise the virtual
        /// GetMarkerLabel. If either throws, the label falls back to 0.0f converted with ToString,
        /// which prints 0.
        /// </summary>
        protected string GetLabel(int dataPointIndex)
        {
            string ret;
            float def = (float)0.0;
            try
            {
                object retObj = seriesDrawing.GetUserMarkerLabel(dataPointIndex);
                if (retObj != null)
                {
                    ret = retObj.ToString();
                }
                else
                {
                    ret = this.GetMarkerLabel(dataPointIndex);
                }
            }
            catch (Exception)
            {
                ret = def.ToString();
            }

            return ret;
        }

        /// <summary>
        /// Defaults to no error-bar support; the area, bar and line markers override it to return
        /// true.
        /// </summary>
        protected virtual bool ErrorBarsSupported()
        {
            return false;
        }

        public void PaintXErrorBar(PaintEventArgs e)
        {
            // The X error bar is anchored at the symbol point, while PaintYErrorBar uses the label
            // point. For an area marker, the Y bar therefore sits at the halfway Y.
            if (seriesDrawing.IsDataPointVisible(dataPoint))
            {
                this.grid.ErrorBarX.Paint(e, this.GetSymbolPoint(),
                    seriesDrawing, this.DataPoint);
            }
        }

        public void PaintYErrorBar(PaintEventArgs e)
        {
            if (seriesDrawing.IsDataPointVisible(dataPoint))
            {
                this.grid.ErrorBarY.Paint(e, this.GetMarkerLabelPoint(),
                    seriesDrawing, this.DataPoint);
            }
        }

        /// <summary>
        /// Uses the per-point user URL first, then the series ImageMapUrl; an exception leaves an
        /// empty string. GetExtraString follows the same order with ImageMapExtraString.
        /// </summary>
        protected string GetUrl(int dataPointIndex)
        {
            string ret = "";
            try
            {
                object retObj = seriesDrawing.GetUserMarkerUrl(dataPointIndex);
                if (retObj != null)
                {
                    ret = retObj.ToString();
                }
                else
                {
                    ret = seriesDrawing.ImageMapUrl;
                }
            }
            catch (Exception)
            {
            }
            return ret;
        }

        protected string GetExtraString(int dataPointIndex)
        {
            string ret = "";
            try
            {
                object retObj = seriesDrawing.GetUserMarkerExtraString(dataPointIndex);
                if (retObj != null)
                {
                    ret = retObj.ToString();
                }
                else
                {
                    ret = seriesDrawing.ImageMapExtraString;
                }
            }
            catch (Exception)
            {
            }
            return ret;
        }

        // Default behavior for a marker is to create a rectangular area of the image map, overridden by some markers
        public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
        {
            // The float rectangle is truncated to whole pixels, e.g. (3.8, 5.2, 10.9, 4.5) becomes
            // (3, 5, 10, 4).
            Rectangle rect = new Rectangle((int)rectMarker.X, (int)rectMarker.Y, (int)rectMarker.Width, (int)rectMarker.Height);
            WriteImageMapRect(this.grid, output, rect, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
        }

        // Default behavior for a marker is to create a rectangular area of the image map, overridden by some markers
        public override string WriteImageMapString()
        {
            Rectangle rect = new Rectangle((int)rectMarker.X, (int)rectMarker.Y, (int)rectMarker.Width, (int)rectMarker.Height);
            return WriteImageMapRectString(this.grid, rect, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
        }
    }
}
