namespace SolvoTro.IxsaVex.Charting {
///////////////////////////////////////////////////////////////
//
// Marker2DScatter   (class)
//
    public class Marker2DScatter :  Marker2DLine {
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public Marker2DScatter(Grid grid, SeriesDrawing wrapper, int dataPointIndex, System.Drawing.PointF p, Marker2DLine prev, float xAxisZero, TextPainter.LabelPosition pos, System.Collections.ArrayList markerLabelData) : base(grid, wrapper, dataPointIndex, p, prev, xAxisZero, pos, markerLabelData){}
    }

///////////////////////////////////////////////////////////////
//
// Marker2DStick   (class)
//
    public class Marker2DStick :  Marker2DLine {
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public Marker2DStick(Grid grid, SeriesDrawing wrapper, int dataPointIndex, System.Drawing.PointF p, Marker2DLine prev, float xAxisZero, TextPainter.LabelPosition pos, System.Collections.ArrayList markerLabelData) : base(grid, wrapper, dataPointIndex, p, prev, xAxisZero, pos, markerLabelData){}
    }

///////////////////////////////////////////////////////////////
//
// Marker3DPie  (class)
//
    public class Marker3DPie :  MarkerBase {
        System.Drawing.RectangleF   pieRect;
        float                       pieRadius;
        System.Drawing.PointF       pieCenter;
        float                       startAngle;
        float                       angleSpan;
        float                       markerValue;
        float                       explodeDistance;
        float                       centerAngle;
        int                         pieThickness;
        float                       pieRatio;
        float                       startAngleRotated;
        float                       angleSpanRotated;
        float                       centerAngleRotated;

        System.Drawing.PointF       spanStartPoint;
        System.Drawing.PointF       spanEndPoint;

        float                       startEndAngle;
        bool                        isClockwise;        // true=clockwise; false=counter-clockwise
        System.Drawing.Drawing2D.GraphicsPath
                                    piePath;

        Background                  sliceFill;
        int                         pieLayer;

    /// <summary>
    /// One slice of a tilted pie: the circle of the radius about center is squashed to ratio of
    /// its height and raised thickness pixels; startAngle and angleSpan are degrees on the
    /// circle. Layer 0 until SetPieLayer says otherwise. A data point without a fill of its own
    /// gets the next default colour of its legend icon (by its index - 1).
    /// </summary>
    public Marker3DPie(Grid grid, SeriesDrawing wrapper, int dataPointIndex, System.Drawing.PointF center, float radius,
        float startAngle, float angleSpan, float value, float explodeDistance, int thickness, float ratio,
        System.Collections.ArrayList markerLabelData)
        : base(grid, wrapper, dataPointIndex, center, TextPainter.LabelPosition.Center, markerLabelData)
    {
        this.pieCenter = center;
        this.pieRadius = radius;
        this.startAngle = startAngle;
        this.angleSpan = angleSpan;
        this.markerValue = value;
        this.explodeDistance = explodeDistance;
        this.pieThickness = System.Math.Max(1, thickness);
        this.pieRatio = ratio;
        this.pieRect = new System.Drawing.RectangleF(center.X - radius, center.Y - radius * ratio, 2 * radius, 2 * radius * ratio);
        this.centerAngle = (startAngle + angleSpan / 2.0f) * (float)(System.Math.PI / 180.0);
        this.centerAngleRotated = startAngle + angleSpan / 2.0f;
        this.startEndAngle = startAngle + angleSpan;
        this.isClockwise = true;

        // The drawn (screen) angles of the squashed circle: atan2(ratio * sin, cos).
        float screenStart = ScreenAngle(startAngle);
        float screenEnd = ScreenAngle(startAngle + angleSpan);
        float span = screenEnd - screenStart;
        while (span < 0) span += 360.0f;
        if (angleSpan >= 360.0f) span = 360.0f;
        this.startAngleRotated = screenStart;
        this.angleSpanRotated = span;

        double a1 = startAngle * System.Math.PI / 180.0, a2 = this.startEndAngle * System.Math.PI / 180.0;
        this.spanStartPoint = new System.Drawing.PointF((float)(System.Math.Cos(a1) * radius), (float)(System.Math.Sin(a1) * radius * ratio));
        this.spanEndPoint = new System.Drawing.PointF((float)(System.Math.Cos(a2) * radius), (float)(System.Math.Sin(a2) * radius * ratio));
        this.piePath = new System.Drawing.Drawing2D.GraphicsPath();
        if (wrapper.GetDataPointMarkerFillSpecified(dataPointIndex))
            this.sliceFill = wrapper.GetDataPointMarkerFill(dataPointIndex);
        else
            this.sliceFill = new Background(0, DefaultColors.GetNextColor(dataPointIndex - 1));
    }

    private float ScreenAngle(float circleAngle)
    {
        double a = circleAngle * System.Math.PI / 180.0;
        double screen = System.Math.Atan2(pieRatio * System.Math.Sin(a), System.Math.Cos(a)) * 180.0 / System.Math.PI;
        if (screen < 0) screen += 360.0;
        return (float)screen;
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override System.Drawing.PointF GetSymbolPoint()
    {
        return new System.Drawing.Point(0, 0);
    }

    /////////////////////////////////////////////////////////////
    //  Paint a pie slice.
    //
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void Paint(System.Windows.Forms.PaintEventArgs e)
    {
        // Slices are painted once per layer of thickness. Every layer below the top one paints
        // only the darker side surface, shifted up by the layer number; the top layer paints the
        // face, outline and label line. Painting the layers in rising order builds the 3D edge.
        try {
            System.Drawing.Graphics g = e.Graphics;

            if (!seriesDrawing.IsDataPointVisible(this.DataPoint)){
                return;
            }

            // Exploded slices move outward along the centre angle. Math.Cos and Math.Sin take
            // radians, so centerAngle is used here as a radian value, unlike the degree angles
            // passed to FillPie.
            float xTranform = 0;
            float yTranform = 0;
            if (explodeDistance > 0) {
                xTranform = (float) System.Math.Cos(centerAngle) * explodeDistance;
                yTranform = (float) System.Math.Sin(centerAngle) * explodeDistance;
            }else{
                xTranform = 0;
                yTranform = 0;
            }

            System.Drawing.RectangleF  pieRectTransformed = new System.Drawing.RectangleF(pieRect.Location, pieRect.Size);
            pieRectTransformed.X += xTranform;
            pieRectTransformed.Y += yTranform;

            // The side surface is always a simple fill. Gradient or textured slices get a flat
            // DimGray side, since there is no single colour to darken; simple slices get a shadow
            // shade of their own colour.
            Background sliceFillShadow = new Background();
            if (sliceFill.BackgroundType != BackgroundType.Simple){
                sliceFillShadow.BackgroundType = BackgroundType.Simple;
                sliceFillShadow.Color = System.Drawing.Color.DimGray;
            }else{
                sliceFillShadow.BackgroundType = BackgroundType.Simple;
                sliceFillShadow.Color = DefaultColors.GetShadowColor(sliceFill.Color);
            }

            // Each layer is raised by its layer number. With pieThickness 10, layers 0..8 are side
            // surfaces and layer 9 is the top face, drawn 9 pixels above the base rectangle.
            pieRectTransformed.Y -= pieLayer;
            if (pieLayer < pieThickness - 1){
                // fill the shadow surface
                sliceFillShadow.FillPie(e, pieRectTransformed, startAngleRotated, angleSpanRotated);
            }else{
                // piePath is rebuilt only when the top face is painted. Hit testing and the image
                // map read this path, so they match the last painted top face and stay empty until
                // one has been painted.
                piePath.Reset();
                piePath.StartFigure();
                piePath.AddPie(
                    pieRectTransformed.X, 
                    pieRectTransformed.Y, 
                    pieRectTransformed.Width, 
                    pieRectTransformed.Height, 
                    startAngleRotated, 
                    angleSpanRotated);
                piePath.CloseFigure();
                
                //
                // fill the slice surface
                //
                sliceFill.FillPie(e, pieRectTransformed, startAngleRotated, angleSpanRotated);

                //
                // draw marker outline
                //
                if (seriesDrawing.MarkerOutlineEnabled){
                    seriesDrawing.MarkerOutline.PaintPie(e, pieRectTransformed, startAngleRotated, angleSpanRotated);
                }

                ////////////////////////////////////////////////////
                //  Draw label lines
                //
                if (seriesDrawing.PieLabelLocation == PieLabelLocation.Outside){
                    // The label line runs outward from the rim of the top face. Both ends are
                    // raised by pieThickness so the line starts on the top surface, not the base.
                    System.Drawing.PointF pt1 = new System.Drawing.PointF(0,0);
                    System.Drawing.PointF pt2 = new System.Drawing.PointF(0,0);

                    // generate the first point located at the outer border of the radius
                    float radius1 = pieRadius;
                    pt1 = GetPointOnPie(centerAngleRotated, radius1);
                    pt1.Y -= pieThickness;

                    // generate the second point further away from the outer border by the label line length (percent of the radius)
                    float radius2 = radius1 + seriesDrawing.PieLabelLineLength/100.0f * pieRadius;
                    pt2 = GetPointOnPie(centerAngleRotated, radius2);
                    pt2.Y -= pieThickness;
                    System.Drawing.Pen     labelPen = new System.Drawing.Pen(System.Drawing.Color.Black, 1.0f);
                    g.DrawLine(labelPen, pt1, pt2);
                    labelPen.Dispose();
                }
            }
        } catch (System.Exception) {
        }
    }
    //
    // end of paint function
    ////////////////////////////////////////////

    ///////////////////////////////////////////////////////
    //  Determine whether a point is inside an arc-2D object.
    //
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override bool IsPointInObject(System.Drawing.Point p)
    {
        // Hidden data points never report a hit, even if a path was built for them earlier.
        bool    retVal = false;
        // Find out if point is contained in polygon
        
        if (seriesDrawing.IsDataPointVisible(this.DataPoint)){
            retVal = piePath.IsVisible(p);
        }

        return retVal;
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override bool IsPointInObject(System.Drawing.Point p, MarkerMouseEventArgs markerArgs)
    {
        // Hit detail is filled only on a hit and only with a grid, because the grid converts chart
        // coordinates to grid coordinates.
        bool	ptInPoly = IsPointInObject(p);
        
        if (ptInPoly && (grid!=null)){
            System.Drawing.Point   gridCoordinates = grid.ChartToGridCoords(p);

            // GetSymbolPoint returns the origin for pie slices, so the symbol point reported here
            // is always the converted (0,0).
            System.Drawing.PointF  symbolPoint = GetSymbolPoint();
            System.Drawing.Point   chartSymbolPoint = new System.Drawing.Point((int)symbolPoint.X, (int)symbolPoint.Y);
            System.Drawing.Point   gridSymbolPoint  = grid.ChartToGridCoords(chartSymbolPoint);

            markerArgs.DataPoint = this.DataPoint;
            markerArgs.SeriesDrawing  = seriesDrawing;
            markerArgs.ChartSymbolPoint = chartSymbolPoint;
            markerArgs.GridPoint        = gridCoordinates;
            markerArgs.GridSymbolPoint  = gridSymbolPoint;

            // The slice value is reported as the Y value; a pie has no X value to report.
            markerArgs.AxisValues.YValue = this.markerValue;

        }

        return (ptInPoly);
    }

    /// <summary>
    /// Gives the label anchor for the slice. Outside labels sit past the label line plus
    /// MarkerLabelGap: radius 100, line 20%, gap 5 gives 125. Inside labels sit at two thirds of
    /// the radius, 66 for radius 100. textOffset then pushes the anchor further out.
    /// </summary>
    protected System.Drawing.PointF GetMarkerLabelPoint(float textOffset)
    {
        System.Drawing.PointF   pt = new System.Drawing.PointF(0,0);

        float  radius = pieRadius;
        if (seriesDrawing.PieLabelLocation == PieLabelLocation.Outside){
            radius += seriesDrawing.PieLabelLineLength/100.0f * radius + seriesDrawing.MarkerLabelGap;
        }else{
            radius *= 0.66f;
        }

        radius += textOffset;

        pt = GetPointOnPie(centerAngleRotated, radius);
        // Raised by the thickness so labels follow the top face.
        pt.Y -= pieThickness;

        return pt;
    }
    
    //
    // paint labels over the data points
    //
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void PaintLabels(System.Windows.Forms.PaintEventArgs e)
    {
        if (!this.seriesDrawing.IsDataPointVisible(this.DataPoint)){
            return;
        }

        string   sMarkerLabel = GetLabel(this.DataPoint);
        
        // PieLabelThreshold is a percent of the whole pie. A slice spanning 18 degrees is 5%, so a
        // threshold of 5 or more turns its outside label radial. The anchor moves out by half the
        // text width so the rotated text starts at the line end rather than straddling it.
        float  textOffset = 0;
        bool  rotateLabel = false;
        if (seriesDrawing.PieLabelThreshold >= (this.angleSpan/360.0f*100.0f)){
            if (seriesDrawing.PieLabelLocation == PieLabelLocation.Outside){
                rotateLabel = true;
                System.Drawing.SizeF   size = e.Graphics.MeasureString(sMarkerLabel, seriesDrawing.MarkerLabelProperties.Font);
                textOffset = size.Width/2.0f;
            }
        }

        System.Drawing.PointF   pt = GetMarkerLabelPoint(textOffset);
        
        TextPainter.LabelPosition   position = this.labelPos;

        // normalize to positive angle
        float normalizedAngle = centerAngleRotated;
        if(normalizedAngle < 0){
            normalizedAngle = 360f + normalizedAngle;
        }else if(normalizedAngle >= 360f){
            normalizedAngle -= 360f;
        }
        if (seriesDrawing.PieLabelLocation == PieLabelLocation.Outside){
            if (!rotateLabel){
                // Horizontal outside labels are aligned by sector, so the text grows away from the
                // pie: right of 0..60 and 300..360, below 60..120, left of 120..240, above
                // 240..300.
                if ((0f <= normalizedAngle && normalizedAngle <  60f) ||
                    (300f <= normalizedAngle && normalizedAngle < 360f)){
                    position = TextPainter.LabelPosition.Right;
                }else if (60f <= normalizedAngle && normalizedAngle < 120f){
                    position = TextPainter.LabelPosition.Bottom;
                }else if (120f <= normalizedAngle && normalizedAngle < 240f){
                    position = TextPainter.LabelPosition.Left;
                }else if (240f <= normalizedAngle && normalizedAngle < 300f){
                    position = TextPainter.LabelPosition.Top;
                }
            }
        }

        if (seriesDrawing.PieLabelLocation == PieLabelLocation.Outside){
            if (rotateLabel){
                // Radial text on the far side would read upside down, so it is turned half a turn.
                // An angle of 200 becomes 20, and one of 270 becomes 90.
                if (90f < normalizedAngle && normalizedAngle <= 270f){
                    normalizedAngle -= 180f;
                }
                // RotateAngle is set on the series' shared label properties, so every slice must
                // set it before drawing. That is why the non-rotated branch resets it to 0. Inside
                // labels leave whatever the previous slice set.
                seriesDrawing.MarkerLabelProperties.RotateAngle = normalizedAngle;
            }else{
                seriesDrawing.MarkerLabelProperties.RotateAngle = 0f;
            }
        }


        // Alignment is set from the position just before drawing, because the label properties are
        // shared across slices.
        seriesDrawing.MarkerLabelProperties.AutoSetAlignment(position);
        seriesDrawing.MarkerLabelProperties.DrawString(e, sMarkerLabel, pt);
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override string GetMarkerLabel(int dataPoint)
    {
        string  sMarkerUserLabel;
        string  sMarkerLabel = "";

        // User have specified a label for this data point
        object  oMarkerUserLabel = seriesDrawing.GetUserMarkerLabel(dataPoint);
        // A user label wins only when its text is non-empty; an empty user label falls through to
        // the value labels.
        if (oMarkerUserLabel!=null){
            sMarkerLabel = oMarkerUserLabel.ToString();
            if (sMarkerLabel.Length > 0){
                return (sMarkerLabel);
            }
        }
        
        // Fetch the value label associated with this data point
        if ((labelData==null) || (labelData.Count < 2)){
            return (sMarkerLabel);
        }
        
        if (seriesDrawing.PieUnits==PieUnits.Percent){
            sMarkerUserLabel = ((System.String)labelData[1]);
        }else{
            sMarkerUserLabel = ((System.String)labelData[0]);
        }
        
        sMarkerLabel = sMarkerUserLabel;
        return (sMarkerLabel);
    }

    //
    // set which layer this pie marker occupies.  This is used later on
    // for proper surface drawing sequencing
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public void SetPieLayer(int layer)
    {
        this.pieLayer = layer;
    }


    /// <summary>
    /// Maps an angle in degrees and a radius to a point on the elliptical pie. Only the radius part
    /// is squashed by pieRatio; the explode offset is not. Angle 90, radius 100, ratio 0.5 and
    /// explode 10 give Y = centre + 50 + 10.
    /// </summary>
    protected System.Drawing.PointF  GetPointOnPie(float angle, float radius)
    {
        double  xTransform, yTransform;

        // f(x) = cx + a.f(x)
        // f(y) = cx + b.f(y)
        // where a and b are the radius

        TransformPoint(angle, out xTransform, out yTransform);

        System.Drawing.PointF  endpoint = new System.Drawing.PointF(0.0f,0.0f);
        endpoint.X = (float)(pieCenter.X + (xTransform * radius) + (xTransform * explodeDistance));
        endpoint.Y = (float)(pieCenter.Y + ((yTransform * radius) * pieRatio) + (yTransform * explodeDistance));

        return (endpoint);
    }
    //
    //  This method will transform a given angle into
    //  its corresponding coordinate 
    //

    protected void TransformPoint(float angle, out double xTranform, out double yTranform)
    {
        try{
            // Converts degrees to radians before calling Cos and Sin; if anything fails, the point
            // collapses onto the centre.
            double     degree = System.Math.PI/180.0;
            double     a = angle * degree;
            double     b = a;
            
            xTranform = System.Math.Cos(b); 
            yTranform = System.Math.Sin(b);
        } catch (System.Exception) {
            xTranform = yTranform = 0;
        }
    }
    //
    // this method take a point and traces it back
    // to the angle that the points resided on
    //

    protected double CalculatePieAngle(System.Drawing.PointF pt, bool isStartingPoint)
    {
        double angleToReturn = -1 ;
        try {

            // make sure x is within bound
            if (pt.X >0 ){
                if ( pt.X > pieRadius) {
                    pt.X = pieRadius;
                }
            }else{
                if ( pt.X < -1*pieRadius) {
                    pt.X = -1*pieRadius;
                }
            }
            double xSquare = (double) System.Math.Pow(pt.X, 2);
            double radiusSquare = (double) System.Math.Pow(pieRadius, 2);
            double ratioRadiusSquare = (double) System.Math.Pow(pieRadius*pieRatio, 2);
            // This is the ellipse equation y = r*ratio*sqrt(1 - x²/r²). With r 100, ratio 0.5 and
            // x 60, y = 50*0.8 = 40.
            double yToUse = (double) System.Math.Sqrt(ratioRadiusSquare * (1- xSquare/radiusSquare));

            // A zero pieRadius divides by zero here; that case returns -1 instead of an angle.
            if (double.IsNaN(yToUse) || double.IsInfinity(yToUse)){
                return (-1.0);
            }

            // determine if the y coordinate value should be negative or positive
            System.Drawing.PointF  pt1 = this.spanStartPoint;
            if (!isStartingPoint){
                pt1 = this.spanEndPoint;
            }

            if (0.0f >= pt1.Y){
                yToUse *= -1;
            }

            
            angleToReturn = TransformToAngle(pt.X, yToUse);
        } catch (System.Exception) {
            angleToReturn  = -1;
        }
        return (angleToReturn);
    }

    //
    // this method take two points and calculate the angle
    // from a common center
    //
    protected double TransformToAngle(double pointX, double pointY)
    {
        double angleToReturn = -1;
        try{
            // The length is narrowed to float before the division, so the cos and sin ratios can
            // stray just past ±1; they are clamped to that range before Acos and Asin.
            double     c = (float) System.Math.Sqrt( System.Math.Pow(pointX,2) + System.Math.Pow(pointY,2) );

            if (0 >= c){
                return (-1.0);
            }


            double cosTheta = pointX / c;
            cosTheta = System.Math.Min(cosTheta,1);
            cosTheta = System.Math.Max(cosTheta,-1);

            double sinTheta = pointY / c;
            sinTheta = System.Math.Min(sinTheta,1);
            sinTheta = System.Math.Max(sinTheta,-1);

            double arccos = (double)System.Math.Acos(cosTheta);
            double arcsin = (double)System.Math.Asin(sinTheta);
            double angle = (double)360; 
            double conv = angle/(2.0*System.Math.PI);

            arccos = arccos * conv; //(2nd & 3rd quadrant have negative y coordinate value)
            arcsin = arcsin * conv; //(3nd & 4rd quadrant have negative y coordinate value)

            double realArcAngle = ((double)0.0);
            int         quadrant = -1;

            if ((((double)0.0 < arccos) && (arccos < (angle/(double)4))
                    && ((double)0.0 < arcsin) && (arcsin < (angle/(double)4)))){
                //in 1 quadrant
                quadrant = 1;
            }else if ((((double)(angle/(double)4) <= arccos) && (arccos < (angle/(double)2))
                    && ((double)0.0 < arcsin) && ((angle/(double)4) >= arcsin))){
                //in 2 quadrant
                quadrant = 2;
            }else if ((((double)(angle/(double)4) < arccos) && (arccos <= (angle/(double)2))
                    && ((double)0.0 >= arcsin) && ((double)-1.0 * (angle/(double)4) <= arcsin))){
                //in 3 quadrant
                quadrant = 3;
            }else if ((((double)0.0 <= arccos) && ((angle/(double)4) >= arccos)
                    && ((double)0.0 >= arcsin) && ((double)(-1.0 * (angle/(double)4)) <= arcsin))){
                //in 4 quadrant
                quadrant = 4;
            }else {
                return ((double)-1.0);
            }

            // below we will flip the result for 3rd and 4th quadrant, in other words
            // it always gives an angle from 0 to 360 degree, not from -180 to 180 like
            // .NET SIN, COS and ASIN

            #region Angle Correction
            double angleCorrection = 0.0;
            #endregion

            if (((int)1 == quadrant) || ((int)2 == quadrant)){
                realArcAngle = ((double) angleCorrection + (double)angle - arccos);
                angleToReturn = realArcAngle;
            }else{
                realArcAngle = ((double)angleCorrection + arccos);
                angleToReturn = realArcAngle; //because of circular circumference
            }
        }catch (System.Exception){
            angleToReturn = (double) -1.0;
        }
        return (angleToReturn);
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
    {
        // The top face path is the clickable region, so a slice whose top face was never painted
        // writes an empty polygon.
        WriteImageMapPoly(this.grid, output, this.piePath.PathPoints, GetUrl(DataPoint), GetLabel(DataPoint), GetExtraString(this.DataPoint));
    }
    };

///////////////////////////////////////////////////////////////
//
// SeriesMarkerBase  -- base class for grouping markers together
//
public class SeriesMarkerBase : VisualGridObject {

    internal System.Collections.ArrayList markerList = new System.Collections.ArrayList();
    internal SeriesDrawing  seriesDrawing = null;
    internal Grid            grid = null;

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarkerBase(Grid g, SeriesDrawing wrapper)
    {
        grid            = g;
        seriesDrawing   = wrapper;
    }
    public virtual void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {

        return;
    }

    /// <summary>
    /// Negative or reversed bounds select the whole series. The end is always clamped to
    /// MaxDataPoints - 1: with 10 points, (3, 20) gives 3..9 and totalPoints 7. A start past the
    /// last point gives zero or fewer points, and loops over totalPoints then do nothing.
    /// </summary>
    public void CalcDataPointRange(int startDataPoint, int endDataPoint, out int startAt, out int endAt, out int totalPoints)
    {
        startAt = 0;
        endAt = 0;
        if ((startDataPoint < 0) || (endDataPoint < 0) || (endDataPoint < startDataPoint)){
            startAt = 0;
            endAt = this.seriesDrawing.MaxDataPoints - 1;
        }else{
            startAt = startDataPoint;
            endAt = System.Math.Min(endDataPoint, this.seriesDrawing.MaxDataPoints-1);
        }

        totalPoints = endAt - startAt + 1;
    }

    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        // The order of these passes sets the stacking: bodies first, then symbols, error bars and
        // labels on top. Labels come last so nothing covers them. One exception stops every later
        // pass for this series.
        try{
            foreach (MarkerBase marker in markerList){
                marker.Paint(e);
            }
    
            if (this.seriesDrawing.SymbolsOn){
                foreach (MarkerBase marker in markerList){
                    marker.PaintSymbols(e);
                }
            }
    
            bool    drawXErrorBar = this.grid.ErrorBarX.IsEnabled();
            bool    drawYErrorBar = this.grid.ErrorBarY.IsEnabled();
            if (drawXErrorBar || drawYErrorBar){
                foreach(MarkerBase marker in markerList){
                    if (drawXErrorBar){
                        marker.PaintXErrorBar(e);
                    }
                    if (drawYErrorBar){
                        marker.PaintYErrorBar(e);
                    }
                }
            }

            if (seriesDrawing.MarkerLabelsOn){
                foreach (MarkerBase marker in markerList){
                    marker.PaintLabels(e);
                }
            }
        }catch (System.Exception){
        }
            
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override bool IsPointInObject(System.Drawing.Point p)
    {
        bool    retVal = false;

        // check out the series marker first then the symbol marker
        foreach(MarkerBase marker in markerList){
             if (marker.IsPointInObject(p)){
                retVal = true;
                break;
             }
        }

        return (retVal);
    }

    public virtual bool IsPointInSeriesMarker(System.Drawing.Point p)
    {
	bool    retVal = false;
        return (retVal);
    }
        
    //
    // provide the info for knowing whether the mouse is over the object
    //
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override bool IsPointInObject(System.Drawing.Point p, MarkerMouseEventArgs markerArgs)
    {
        bool                retVal = false;
        MarkerMouseEventArgs tempArgs = new MarkerMouseEventArgs();
        System.Drawing.Point            saveP = new System.Drawing.Point(0, 0);

        // check out the series marker first then the symbol marker
        foreach(MarkerBase marker in markerList){
            if (marker.IsPointInObject(p, markerArgs)){
                retVal = true;
                tempArgs = markerArgs;
                saveP = p;
            }
        }

        if (retVal){
            markerArgs = tempArgs;
            p = saveP;
        }

        // When no single marker is hit, the series shape itself (for example an area) is tried.
        // Only the series, grid point and axis values under the mouse are filled in; no data point
        // is set.
        if (!retVal){
             retVal = IsPointInSeriesMarker(p);
             if (retVal){
                System.Drawing.Point   gridCoordinates = this.grid.ChartToGridCoords(p);

                markerArgs.SeriesDrawing = seriesDrawing;
                markerArgs.GridPoint = gridCoordinates;
                this.grid.GetAxisValues(gridCoordinates, markerArgs.AxisValues, seriesDrawing);
             }
        }

        return (retVal);
    }

    ////////////////////////////////////////////////
    //
    //  Utilities 
    //

    //
    // format the date label
    protected string FormatDateLabel(double val, SeriesDrawing sw, AxisBase axis){
        
        string  sMarkerLabel;

        // The value is read as DateTime ticks. A value outside the DateTime range gives the
        // default DateTime rather than an error.
        System.DateTime  dt;
        try{
            dt = new System.DateTime((long)val);
        }catch(System.Exception){
            dt = new System.DateTime();
        }
        if (axis.LabelFormatMask != null){
            sMarkerLabel = dt.ToString(axis.LabelFormatMask);
        }else{
            sMarkerLabel = dt.ToString("M/d/yy hh:mm:ss tt");
        }

        return (sMarkerLabel);
    }

    //
    // create a marker label
    protected void CreateMarkerLabel(double val, SeriesDrawing sw, AxisBase axis, System.Collections.ArrayList  markerLabelData)
    {
        string  sMarkerLabel;

        if (AxisMode.Date == axis.AxisMode){
            // create
            sMarkerLabel = FormatDateLabel(val, sw, axis);

            markerLabelData.Add(sMarkerLabel);
        }else{
            // Concatenating onto null yields the formatted text alone, so the added entry is never
            // null.
            string markerLabel = null;

            if (axis.LabelFormatMask != null){
                markerLabel += val.ToString(axis.LabelFormatMask);
            } else{
                markerLabel += val.ToString();
            }
            markerLabelData.Add(markerLabel);
        }
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
    {
        foreach (MarkerBase marker in markerList){
            marker.WriteImageMapInfo(output);
        }
    }

    /// <summary>
    /// The same areas as WriteImageMapInfo, as a string (Chart.GetImageMap).
    /// </summary>
    public override string WriteImageMapString()
    {
        string mapString = "";
        foreach (MarkerBase marker in markerList){
            mapString += marker.WriteImageMapString();
        }
        return mapString;
    }
};




///////////////////////////////////////////////////////////////
//
// SeriesMarker2DLinear  -- base class for Grouping Line and Point Markers
//
public class SeriesMarker2DLinear : SeriesMarkerBase {

    internal AxisX   axisX = null;
    internal AxisY   axisY = null;

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DLinear(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap) : base(grid, wrapper)
    {
        if (seriesDrawing.MapToXPrime){
            axisX = (AxisX) axisMap[AxisTypes.XPrime];
        }else{
            axisX = (AxisX) axisMap[AxisTypes.X];
        }

        if (seriesDrawing.MapToYPrime){
            axisY = (AxisY) axisMap[AxisTypes.YPrime];
        }else{
            axisY = (AxisY) axisMap[AxisTypes.Y];
        }
    }
};

//
// SeriesMarker2DArea  -- base class for Grouping Area Markers
//
///////////////////////////////////////////////////////////////
//
public class SeriesMarker2DArea : SeriesMarker2DLinear{
    internal System.Drawing.Drawing2D.GraphicsPath    seriesArea = new System.Drawing.Drawing2D.GraphicsPath();

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DArea(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap) : base(grid, wrapper, axisMap){
    }

    /// <summary>
    /// The area between each point's Y value and the Y axis' zero line.
    /// </summary>
    public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {
        try{
            int startAt, endAt, totalPoints;
            CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);
            int count = System.Math.Max(totalPoints, 0);
            float zero = (float)this.axisY.TransformPoint(this.axisY.GetZeroValue());
            double[] values = new double[count];
            System.Drawing.PointF[] top = new System.Drawing.PointF[count];
            System.Drawing.PointF[] bottom = new System.Drawing.PointF[count];
            for (int row = 0; row < count; row++){
                float x;
                if (AxisMode.Scalar == axisX.AxisMode){
                    x = (float)this.axisX.TransformPoint((float)(row+startAt));
                }else{
                    x = (float)this.axisX.TransformPoint(this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.X, row+startAt));
                }
                values[row] = this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y, this.axisX.GetSortedDataPoint(row+startAt));
                top[row] = new System.Drawing.PointF(x, (float)this.axisY.TransformPoint(values[row]));
                bottom[row] = new System.Drawing.PointF(x, zero);
            }
            BuildArea(top, bottom, values, startAt);
        }catch(System.Exception){
        }
    }

    /// <summary>
    /// The area runs along the tops and back along the bottoms; one label marker per point,
    /// its label halfway between the two.
    /// </summary>
    protected void BuildArea(System.Drawing.PointF[] top, System.Drawing.PointF[] bottom, double[] values, int startAt)
    {
        int count = top.Length;
        this.seriesArea.Reset();
        if (count > 0){
            System.Drawing.PointF[] outline = new System.Drawing.PointF[2 * count];
            for (int row = 0; row < count; row++){
                outline[row] = top[row];
                outline[2 * count - 1 - row] = bottom[row];
            }
            this.seriesArea.AddPolygon(outline);
        }
        for (int row = 0; row < count; row++){
            System.Collections.ArrayList markerLabelData = new System.Collections.ArrayList();
            CreateMarkerLabel(values[row], this.seriesDrawing, this.axisY, markerLabelData);
            Marker2DArea marker = new Marker2DArea(this.grid, this.seriesDrawing, this.axisX.GetSortedDataPoint(row+startAt), top[row], TextPainter.LabelPosition.Center, markerLabelData, (top[row].Y + bottom[row].Y) / 2);
            this.markerList.Add(marker);
        }
    }

    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            System.Drawing.RectangleF  areaRect = new System.Drawing.RectangleF(new System.Drawing.PointF(0.0f,0.0f), new System.Drawing.SizeF(500.0f, 500.0f));

            // The fill works on a copy of seriesArea, so the fill cannot alter the path that hit
            // testing and the image map use.
            using(System.Drawing.Drawing2D.GraphicsPath  areaPath = new System.Drawing.Drawing2D.GraphicsPath()){
                areaPath.AddPath(this.seriesArea, false);

                //
                // fill the marker area
                //
                seriesDrawing.MarkerFill.FillPath(e, areaPath);
            }

            //
            // draw the area outline
            //
            if (seriesDrawing.MarkerOutlineEnabled){
                seriesDrawing.MarkerOutline.PaintPath(e, seriesArea);
            }
                
            // Called last so point markers, symbols and labels sit on top of the filled area.
            base.Paint(e);
        }catch (System.Exception){
        }
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override bool IsPointInObject(System.Drawing.Point p)
    {
        // Point markers are tested before the area, so a click on a point is not taken by the area
        // around it.
        bool    retVal = base.IsPointInObject(p);

        if (!retVal){
            retVal = seriesArea.IsVisible(p);
        }
        return (retVal);
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override bool IsPointInSeriesMarker(System.Drawing.Point p)
    {
	bool    retVal = false;

        if (!retVal){
            retVal = seriesArea.IsVisible(p);
        }
        return (retVal);
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
    {
        // Point regions are written before the area polygon. In an HTML image map the first
        // matching area wins, so points stay clickable inside the area.
        foreach (MarkerBase marker in markerList){
            marker.WriteImageMapInfo(output);
        }
        
        WriteImageMapPoly(this.grid, output, this.seriesArea.PathPoints, this.seriesDrawing.ImageMapUrl, this.seriesDrawing.SeriesName,  this.seriesDrawing.ImageMapExtraString);
    }
};



///////////////////////////////////////////////////////////////
//
// SeriesMarker2DAreaStacked  -- base class for Grouping Stacked Area Markers
//
public class SeriesMarker2DAreaStacked : SeriesMarker2DArea {

    internal int            seriesNumber;
    internal int            seriesTotal;

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DAreaStacked(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap)
    {
        this.seriesNumber = nthSeries;
        this.seriesTotal  = totalSeries;
    }

    /// <summary>
    /// Stacks this series' Y values onto fBase (value units, one entry per plotted point) and
    /// raises fBase by them; the area runs along the new tops and back along the old base.
    /// </summary>
    public void GenerateStackedDrawingObjects(float[] fBase, int startDataPoint, int endDataPoint)
    {
        int startAt, endAt, totalPoints;
        CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);
        double[] values = new double[System.Math.Max(totalPoints, 0)];
        for (int row = 0; row < values.Length; row++){
            values[row] = this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y, this.axisX.GetSortedDataPoint(row+startAt));
        }
        GenerateStackedArea(values, fBase, startAt);
    }

    /// <summary>
    /// Builds the area and one label marker per point from the values stacked on fBase; a
    /// floating chart's first series only raises the base.
    /// </summary>
    protected void GenerateStackedArea(double[] values, float[] fBase, int startAt)
    {
        try{
            int count = System.Math.Min(values.Length, fBase.Length);
            System.Drawing.PointF[] top = new System.Drawing.PointF[count];
            System.Drawing.PointF[] bottom = new System.Drawing.PointF[count];
            for (int row = 0; row < count; row++){
                float x;
                if (AxisMode.Scalar == axisX.AxisMode){
                    x = (float)this.axisX.TransformPoint((float)(row+startAt));
                }else{
                    x = (float)this.axisX.TransformPoint(this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.X, row+startAt));
                }
                double lower = fBase[row];
                double upper = lower + values[row];
                fBase[row] = (float)upper;
                top[row] = new System.Drawing.PointF(x, (float)this.axisY.TransformPoint(upper));
                bottom[row] = new System.Drawing.PointF(x, (float)this.axisY.TransformPoint(lower));
            }
            if (IsFloating() && 1 == this.seriesNumber){
                return;
            }
            BuildArea(top, bottom, values, startAt);
        }catch(System.Exception){
        }
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {
        return;
    }

    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }
        
    //
    // determine whether this type of marker floats
    // 
    //
    protected virtual bool IsFloating()
    {
        return (false);
    }
};



///////////////////////////////////////////////////////////////



public class SeriesMarker2DAreaStackedFloating : SeriesMarker2DAreaStacked {

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DAreaStackedFloating(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap, nthSeries, totalSeries)
    {
    }

    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }
        
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    protected override bool IsFloating()
    {
        return (true);
    }
};








///////////////////////////////////////////////////////////////
//
// SeriesMarker2DAreaStackedPercent  -- base class for Grouping Percent Stacked Area Markers
//
public class SeriesMarker2DAreaStackedPercent : SeriesMarker2DAreaStacked {
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DAreaStackedPercent(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap, nthSeries, totalSeries)
    {
    }

    /// <summary>
    /// Stacks this series' percentages (one per plotted point) onto fBase.
    /// </summary>
    public void GeneratePercentAreaMarker(double[] percentVal, float[] fBase, int startDataPoint, int endDataPoint)
    {
        int startAt, endAt, totalPoints;
        CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);
        GenerateStackedArea(percentVal, fBase, startAt);
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {
        return;
    }
    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }
};






///////////////////////////////////////////////////////////////
//
// SeriesMarker2DBar  -- base class for Grouping Bar Markers
//
public class SeriesMarker2DBar : SeriesMarker2DLinear {

    internal int            seriesNumber;
    internal int            seriesTotal;


    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DBar(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap)
    {
        this.seriesNumber = nthSeries;
        this.seriesTotal  = totalSeries;
    }


    //
    //  create a bar at every data point in order to draw the bar.
    //  create the left hand corner and right hand corner
    //
    //  Paint bar at exact location corresponding to value in graph
    //
    //    In order to determine min and max we need to find a 
    //    reference point.  This reference point is the 0 point
    //    in the Y displacement.
    //
    //    And then starting from the 0 base line, draw the bar up 
    //    exactly the height of the value specified in the graph.
    //

    public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {
        try {
            int     startAt  = 0;
            int     endAt    = 0;
            int     totalPoints;
            CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);

            System.Drawing.PointF barPt = new System.Drawing.PointF();
            System.Drawing.RectangleF barRect = new System.Drawing.RectangleF();

            //
            // for bar chart it will always be 0, since we need the bar to start at some value
            double yAxisZero = this.axisY.GetZeroValue();
            float yAxisOffset =  (float)this.axisY.TransformPoint(yAxisZero);

            //
            //calculate width and position
            float units = CalculateUsableGapWidth();

            // Without overlap, the series split the width evenly and sit side by side. With 80
            // units and 4 series, each bar is 20 wide and each step is 20.
            float xSpan = units/this.seriesTotal;
            barRect.Width = xSpan; 

            float xOverlap = xSpan;
            // BarOverlap is a percent. Bars widen so that n bars, each stepping (1 - overlap) of a
            // bar width, still fill the units. 80 units, 4 series and 50% overlap give a width of
            // 80/(1+3*0.5) = 32 and a step of 16.
            if (axisX.BarOverlap != 0){
                xOverlap = axisX.BarOverlap;
                float xUnitSpan = units/(1 + (seriesTotal-1)*(1-xOverlap/100.0f));
                xOverlap = (1-xOverlap/100.0f)*xUnitSpan;
                xSpan = xUnitSpan;

                barRect.Width = xSpan; 
            }

            //calculate bar X-start position
            float xBarStart = -(units/2.0f) + xOverlap*(this.seriesNumber - 1);

            TextPainter.LabelPosition   pos = TextPainter.LabelPosition.Top;
            for (int row=0; row < totalPoints; row++){
                System.Collections.ArrayList  markerLabelData = new System.Collections.ArrayList();

                //
                // find x pos position
                //
                if(AxisMode.Scalar == axisX.AxisMode){
                    // On a scalar X axis the category position is the row number itself, not an X
                    // value. Only non-scalar axes add an X label, so a bar's label list then holds
                    // just the Y text.
                    barPt.X     = (float)this.axisX.TransformPoint((float)(row+startAt));
                }else{
                    double  val = this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.X, this.axisX.GetSortedDataPoint(row+startAt));
                    barPt.X     = (float)this.axisX.TransformPoint(val);
                    
                    CreateMarkerLabel(val, this.seriesDrawing, this.axisX, markerLabelData);
                }

                
                // The Y value is read at the axis' sorted index, as is the X value above. Both
                // must refer to the same point when the X axis reorders data.
                double  yVal = this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y, this.axisX.GetSortedDataPoint(row+startAt));
                barPt.Y     = (float)this.axisY.TransformPoint(yVal);


                CreateMarkerLabel(yVal, this.seriesDrawing, this.axisY, markerLabelData);


                // Points whose value cannot be placed on screen get no marker, so markerList can
                // hold fewer entries than totalPoints.
                if (!float.IsInfinity(barPt.Y) && !float.IsNaN(barPt.Y)
                    && !float.IsInfinity(barPt.X) && !float.IsNaN(barPt.X)){
                    if(AxisMode.Scalar == axisX.AxisMode){
                        barRect.X = barPt.X + xBarStart;
                    }else{
                        // Non-scalar X axes ignore the series slots and draw a fixed 20-pixel bar
                        // centred on the X position.
                        barRect.X = barPt.X - 10;
                        barRect.Width = 20;
                    }
                    // Screen Y grows downward. A value above the zero line spans from the value
                    // down to the zero line, with its label on top; the other branch spans from
                    // the zero line down to the value, with its label below.
                    if (barPt.Y < yAxisOffset){
                        barRect.Y = barPt.Y;
                        barRect.Height = yAxisOffset - barPt.Y;
                        pos = TextPainter.LabelPosition.Top;
                    }else{
                        barRect.Height = barPt.Y - yAxisOffset;
                        barRect.Y = barPt.Y - barRect.Height;
                        pos = TextPainter.LabelPosition.Bottom;
                    }

                    Marker2DBar bar = new Marker2DBar(this.grid, this.seriesDrawing, this.axisX.GetSortedDataPoint(row+startAt), barPt, barRect, pos, markerLabelData);
                    this.markerList.Add(bar);
                }
            }
        }catch(System.Exception){
        }
        return;
    }
        
    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }

    /// <summary>
    /// Returns the category width minus BarGap percent of it, or 0 if the axis cannot be read; a
    /// zero width gives zero-width bars.
    /// </summary>
    protected float CalculateUsableGapWidth()
    {
        float  usableWidth = 0;
        try{
            float gapPercent = 0;

            gapPercent = this.axisX.BarGap / 100.0f;
            float gap        = this.axisX.IntervalSpan * gapPercent;

            usableWidth = this.axisX.IntervalSpan - gap;
        }catch(System.Exception){
        }
        return (usableWidth);
    }
};



///////////////////////////////////////////////////////////////
//
// SeriesMarker2DBarHorz  -- base class for Grouping Bar Markers (Horizontally Oriented)
//
public class SeriesMarker2DBarHorz : SeriesMarker2DBar {

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DBarHorz(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap, nthSeries, totalSeries)
    {
    }


    //
    //  create a bar at every data point in order to draw the bar.
    //  create the left hand corner and right hand corner
    //
    //  Paint bar at exact location corresponding to value in graph
    //
    //    In order to determine min and max we need to find a 
    //    reference point.  This reference point is the 0 point
    //    in the Y displacement.
    //
    //    And then starting from the 0 base line, draw the bar up 
    //    exactly the height of the value specified in the graph.
    //

    public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {
        try {
            int     startAt  = 0;
            int     endAt    = 0;
            int     totalPoints;
            CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);

            System.Drawing.PointF barPt = new System.Drawing.PointF();
            System.Drawing.RectangleF barRect = new System.Drawing.RectangleF();

            //
            // for bar chart it will always be 0, since we need the bar to start at some value
            double yAxisZero = this.axisY.GetZeroValue();
            float  xAxisOffset =  (float)this.axisY.TransformPoint(yAxisZero);

            //
            //calculate width and position
            float units = CalculateUsableGapWidth();

            float ySpan = units/this.seriesTotal;
            barRect.Height = ySpan; 

            float yOverlap = ySpan;
            if (axisX.BarOverlap != 0){
                yOverlap = axisX.BarOverlap;
                float yUnitSpan = units/(1 + (seriesTotal-1)*(1-yOverlap/100.0f));
                yOverlap = (1-yOverlap/100.0f)*yUnitSpan;
                ySpan = yUnitSpan;

                barRect.Height = ySpan; 
            }

            //calculate bar Y-start position
            float yBarStart = -(units/2.0f) + yOverlap*(this.seriesNumber - 1);

            TextPainter.LabelPosition   pos = TextPainter.LabelPosition.Right;
            for (int row=0; row < totalPoints; row++){
                System.Collections.ArrayList  markerLabelData = new System.Collections.ArrayList();

                //
                // find x pos position
                //
                if(AxisMode.Scalar == axisX.AxisMode){
                    barPt.Y = (float)this.axisX.TransformPoint((float)(row+startAt));
                }else{
                    double  val = this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.X, (row+startAt));
                    barPt.Y     = (float)this.axisX.TransformPoint(val);
                    
                    CreateMarkerLabel(val, this.seriesDrawing, this.axisX, markerLabelData);
                }

                
                double  yVal = this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y, this.axisX.GetSortedDataPoint(row+startAt));
                barPt.X      = (float)this.axisY.TransformPoint(yVal);

                CreateMarkerLabel(yVal, this.seriesDrawing, this.axisY, markerLabelData);


                if (!float.IsInfinity(barPt.Y) && !float.IsNaN(barPt.Y)
                    && !float.IsInfinity(barPt.X) && !float.IsNaN(barPt.X)){
                    if(AxisMode.Scalar == axisX.AxisMode){
                        barRect.Y = barPt.Y + yBarStart;
                    }else{
                        barRect.Y = barPt.Y - 10;
                        barRect.Height = 20;
                    }

                    // A value left of the zero line spans from the value to the zero line, with
                    // its label on the left; otherwise the bar spans from the zero line rightward
                    // to the value, labelled on the right.
                    if(barPt.X < xAxisOffset){
                        barRect.X      = barPt.X;
                        barRect.Width  = xAxisOffset - barPt.X;
                        pos = TextPainter.LabelPosition.Left;
                    }else{
                        barRect.Width  = barPt.X - xAxisOffset;
                        barRect.X      = barPt.X - barRect.Width;
                        pos = TextPainter.LabelPosition.Right;
                    }


                    Marker2DBar bar = new Marker2DBar(this.grid, this.seriesDrawing, this.axisX.GetSortedDataPoint(row+startAt), barPt, barRect, pos, markerLabelData);
                    this.markerList.Add(bar);
                }
            }
        }catch(System.Exception){
        }
        return;
    }
};


///////////////////////////////////////////////////////////////
//
// SeriesMarker2DBarStacked  -- base class for Grouping Stacked Bar Markers
//
public class SeriesMarker2DBarStacked : SeriesMarker2DBar {

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DBarStacked(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap, nthSeries, totalSeries)
    {
    }

    /// <summary>
    /// Stacks one bar segment per point onto fBase (value units) and raises fBase by it; the
    /// segments take the whole usable width of the category. A floating chart's first series
    /// only raises the base. On a vertical X axis the bars run across.
    /// </summary>
    public void GenerateStackedDrawingObjects(float[] fBase, int startDataPoint, int endDataPoint)
    {
        try{
            int startAt, endAt, totalPoints;
            CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);
            bool horizontal = !this.axisX.IsAxisHorizontal();
            float units = CalculateUsableGapWidth();
            int count = System.Math.Min(totalPoints, fBase.Length);
            for (int row = 0; row < count; row++){
                int dataPoint = this.axisX.GetSortedDataPoint(row+startAt);
                double yVal = this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y, dataPoint);
                double lower = fBase[row];
                double upper = lower + yVal;
                fBase[row] = (float)upper;
                if (IsFloating() && 1 == this.seriesNumber){
                    continue;
                }

                System.Collections.ArrayList markerLabelData = new System.Collections.ArrayList();
                float pos;
                if (AxisMode.Scalar == axisX.AxisMode){
                    pos = (float)this.axisX.TransformPoint((float)(row+startAt));
                }else{
                    double xVal = this.seriesDrawing.GetSeries().GetValue(SolvoTro.IxsaVex.SeriesData.SeriesComponent.X, row+startAt);
                    pos = (float)this.axisX.TransformPoint(xVal);
                    CreateMarkerLabel(xVal, this.seriesDrawing, this.axisX, markerLabelData);
                }
                CreateMarkerLabel(yVal, this.seriesDrawing, this.axisY, markerLabelData);
                float pLower = (float)this.axisY.TransformPoint(lower);
                float pUpper = (float)this.axisY.TransformPoint(upper);
                if (float.IsNaN(pos) || float.IsInfinity(pos) || float.IsNaN(pUpper) || float.IsInfinity(pUpper)){
                    continue;
                }

                System.Drawing.PointF barPt;
                System.Drawing.RectangleF barRect;
                if (horizontal){
                    barPt = new System.Drawing.PointF(pUpper, pos);
                    barRect = new System.Drawing.RectangleF(System.Math.Min(pLower, pUpper), pos - units/2, System.Math.Abs(pUpper - pLower), units);
                }else{
                    barPt = new System.Drawing.PointF(pos, pUpper);
                    barRect = new System.Drawing.RectangleF(pos - units/2, System.Math.Min(pLower, pUpper), units, System.Math.Abs(pUpper - pLower));
                }
                Marker2DBar bar = new Marker2DBar(this.grid, this.seriesDrawing, dataPoint, barPt, barRect, TextPainter.LabelPosition.Center, markerLabelData);
                this.markerList.Add(bar);
            }
        }catch(System.Exception){
        }
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {
        return;
    }
    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }
        
    //
    // determine whether this type of marker floats
    // 
    //
    protected virtual bool IsFloating()
    {
        return (false);
    }
};

///////////////////////////////////////////////////////////////



public class SeriesMarker2DBarStackedFloating : SeriesMarker2DBarStacked {

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DBarStackedFloating(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap, nthSeries, totalSeries)
    {
    }

    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }
        
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    protected override bool IsFloating()
    {
        return (true);
    }
};


///////////////////////////////////////////////////////////////
//
// SeriesMarker2DBarStackedHorz  -- base class for Grouping Bar Markers (Horizontally Oriented)
//
public class SeriesMarker2DBarStackedHorz : SeriesMarker2DBarStacked {

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DBarStackedHorz(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap, nthSeries, totalSeries)
    {
    }

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {
        return;
    }
    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }
        
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    protected override bool IsFloating()
    {
        return (false);
    }
};








///////////////////////////////////////////////////////////////
//
// SeriesMarker2DBarStackedFloatingHorz  -- base class for Grouping Floating Bar Markers (Horizontally Oriented)
//
public class SeriesMarker2DBarStackedFloatingHorz : SeriesMarker2DBarStackedHorz {

    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DBarStackedFloatingHorz(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap, nthSeries, totalSeries)
    {
    }

    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }
        
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    protected override bool IsFloating()
    {
        return (true);
    }
};

///////////////////////////////////////////////////////////////
//
// SeriesMarker2DBarStackedPercent  -- base class for Grouping Percent Stacked Bar Markers
//
public class SeriesMarker2DBarStackedPercent : SeriesMarker2DBarStacked {


    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public SeriesMarker2DBarStackedPercent(Grid grid, SeriesDrawing wrapper, System.Collections.Hashtable axisMap, int nthSeries, int totalSeries) : base(grid, wrapper, axisMap, nthSeries, totalSeries)
    {
    }


    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
    {
        return;
    }

    //
    //  Create a bar segment stacked on top of each other
    //

    public virtual void GeneratePercentBarMarker(int dataPointOneBased, double seriesPercentage, double accumTotalPercent)
    {
        if (0.0 >= seriesPercentage){
            return;
        }

        try{
            System.Drawing.PointF barPt = new System.Drawing.PointF();
            System.Drawing.RectangleF barRect = new System.Drawing.RectangleF();

            //
            // for bar chart it will always be 0, since we need the bar to start at some value
            double yAxisZero = this.axisY.GetZeroValue();
            float yAxisOffset =  (float)this.axisY.TransformPoint(yAxisZero);
            System.Collections.ArrayList  markerLabelData = new System.Collections.ArrayList();    // marker labels

            //
            //calculate width and position
            float units = CalculateUsableGapWidth();
            // Stacked segments take the whole usable width, centred on the category, whatever
            // seriesNumber is.
            float xBarStart = -(units/2.0f); // we don't have to worry about position with a stacked bar
            barRect.Width = units; 
            //
            // find x pos position
            //
            barPt.X = (float)this.axisX.TransformPoint(dataPointOneBased);

            float  yTransformPercent  = (float)this.axisY.TransformPoint(seriesPercentage);
            CreateMarkerLabel(seriesPercentage, this.seriesDrawing, this.axisY, markerLabelData);

            float  yTransformTotalAccum  = (float)this.axisY.TransformPoint(accumTotalPercent);

            // 
            // find y position and bar height
            //
            float   barHeight =  yAxisOffset - yTransformPercent;

            float   deltaY = yAxisOffset - yTransformTotalAccum;
            barPt.Y = yAxisOffset - deltaY - barHeight;

            barRect.X = barPt.X + xBarStart;
            barRect.Y = barPt.Y;
            barRect.Height = barHeight;


            // Segment labels are centred, since a segment may have other segments directly above
            // and below it.
            TextPainter.LabelPosition   pos = TextPainter.LabelPosition.Center;
            Marker2DBar bar = new Marker2DBar(this.grid, this.seriesDrawing, this.axisX.GetSortedDataPoint(dataPointOneBased), barPt, barRect, pos, markerLabelData);
            this.markerList.Add(bar);
        }catch(System.Exception){
        }
        return;
    }
        
    //
    // this method will draw each marker object if it has
    // marker is not null
    /// <summary>
    /// this method is invoked by the framework; do not call it directly
    /// </summary>
    public override void  Paint(System.Windows.Forms.PaintEventArgs e)
    {
        try{
            base.Paint(e);
        }catch (System.Exception){
        }
    }
};



}
