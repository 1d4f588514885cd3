namespace SolvoTro.IxsaVex.Charting
{
    #region Using Directives

    using System;
    using System.Collections;
    using System.Drawing;
    using System.Xml.Schema;

    using SolvoTro.IxsaVex;
    using SolvoTro.IxsaVex.Charting;
    using SolvoTro.IxsaVex.Engine3D;
    using SolvoTro.IxsaVex.SeriesData;

    using SolvoTro;

    #endregion

    /// <summary>
    /// A helper class that holds the essential data needed across everyone involved in manufacturing of a chart.
    /// </summary>
    public class ChartGenerationContext
    {
        private Grid propGrid;
        public Grid Grid
        {
            get { return propGrid; }
        }

        private SeriesDrawingCollection propSeriesDrawingList;
        public SeriesDrawingCollection SeriesDrawingList
        {
            get { return propSeriesDrawingList; }
        }

        private Hashtable propAxisMap;
        public Hashtable AxisMap
        {
            get { return propAxisMap; }
        }

        private int propStartDataPoint;
        public int StartDataPoint
        {
            get { return propStartDataPoint; }
        }

        private int propEndDataPoint;
        public int EndDataPoint
        {
            get { return propEndDataPoint; }
        }

        #region 3D Axis

        // Most 3D charts need them.
        private Axis3DX propXAxis3D;
        public Axis3DX XAxis3D
        {
            get { return propXAxis3D; }
        }

        private Axis3DY propYAxis3D;
        public Axis3DY YAxis3D
        {
            get { return propYAxis3D; }
        }

        private Axis3DZ propZAxis3D;
        public Axis3DZ ZAxis3D
        {
            get { return propZAxis3D; }
        }

        #endregion 3D Axis

        #region Commonly needed axis info (2D and 3D)

        // All of these are needed for QA work. It could have been a collection, but why pay for the overhead during drawing?

        private float propXExtent;
        private float propXExtentMin;
        private float propXExtentMax;

        public float XExtent
        {
            get { return propXExtent; }
        }

        public float XExtentMin
        {
            get { return propXExtentMin; }
        }

        public float XExtentMax
        {
            get { return propXExtentMax; }
        }

        private float propYExtent;
        private float propYExtentMin;
        private float propYExtentMax;

        public float YExtent
        {
            get { return propYExtent; }
        }

        public float YExtentMin
        {
            get { return propYExtentMin; }
        }

        public float YExtentMax
        {
            get { return propYExtentMax; }
        }

        private float propZExtent;
        private float propZExtentMin;
        private float propZExtentMax;

        public float ZExtent
        {
            get { return propZExtent; }
        }

        public float ZExtentMin
        {
            get { return propZExtentMin; }
        }

        public float ZExtentMax
        {
            get { return propZExtentMax; }
        }

        #endregion Commonly needed axis info (2D and 3D)

        #region Commonly Needed Series Info

        private int propReconciledSeriesCount;
        public int ReconciledSeriesCount
        {
            get { return propReconciledSeriesCount; }
        }

        #endregion Commonly Needed Series Info

        private bool propIsFlipXYWithXDown = false;
        public bool IsFlipXYWithXDown
        {
            get { return propIsFlipXYWithXDown; }
            set { propIsFlipXYWithXDown = value; }
        }

        private SolvoTro.IxsaVex.Engine3D.Transform3D propTransformer = null;
        public SolvoTro.IxsaVex.Engine3D.Transform3D Transformer
        {
            get { return propTransformer; }
        }

        public ChartGenerationContext(Grid grid,
            SeriesDrawingCollection seriesDrawingList,
            Hashtable axisMap,
            int startDataPoint, int endDataPoint)
        {
            propGrid = grid;
            propSeriesDrawingList = seriesDrawingList;
            propAxisMap = axisMap;
            propStartDataPoint = startDataPoint;
            propEndDataPoint = endDataPoint;

            #region X-Axes Info

            // Precondition: the axis map must hold X3D, Y3D and Z3D entries of the cast types; a
            // missing entry gives null and the next call throws, and a wrong type fails the cast.
            propXAxis3D = (Axis3DX)axisMap[AxisTypes.X3D];

            // Active is a concept employed when scroll bars are on, showing and hiding axis tick marks and labels
            propXExtentMin = (float)propXAxis3D.GetActiveMinValue();
            propXExtentMax = (float)propXAxis3D.GetActiveMaxValue();
            propXExtent = propXExtentMax - propXExtentMin;

            #endregion X-Axes Info

            #region Y-Axes Info

            propYAxis3D = (Axis3DY)axisMap[AxisTypes.Y3D];

            // Active is a concept employed when scroll bars are on, showing and hiding axis tick marks and labels
            propYExtentMin = (float)propYAxis3D.GetActiveMinValue();
            propYExtentMax = (float)propYAxis3D.GetActiveMaxValue();
            propYExtent = propYExtentMax - propYExtentMin;

            #endregion Y-Axes Info

            #region Z-Axes Info

            propZAxis3D = (Axis3DZ)axisMap[AxisTypes.Z3D];

            // Active is a concept employed when scroll bars are on, showing and hiding axis tick marks and labels
            propZExtentMin = (float)propZAxis3D.GetActiveMinValue();
            propZExtentMax = (float)propZAxis3D.GetActiveMaxValue();
            propZExtent = propZExtentMax - propZExtentMin;
            #endregion Z-Axes Info

            // If an axis has zero width (all data equal, or a single point), its max is bumped by
            // one so the extent is 1; later divisions by the extent never see zero. Example: min
            // 5, max 5 gives max 6 and extent 1.
            if (propXExtentMin == propXExtentMax)
            {
                propXExtentMax++;
                propXExtent = propXExtentMax - propXExtentMin;
            }
            if (propYExtentMin == propYExtentMax)
            {
                propYExtentMax++;
                propYExtent = propYExtentMax - propYExtentMin;
            }
            if (propZExtentMin == propZExtentMax)
            {
                propZExtentMax++;
                propZExtent = propZExtentMax - propZExtentMin;
            }

            // Computed once at construction, so series reconciled after this point are not
            // reflected in the count.
            propReconciledSeriesCount = propSeriesDrawingList.GetReconciledSeriesCount();
            propIsFlipXYWithXDown = false;
        }

        internal void SetTransformer(SolvoTro.IxsaVex.Engine3D.Transform3D transformer)
        {
            this.propTransformer = transformer;
        }

        /// <summary>
        /// Adapts the decor rule as per the chart type. At some point will need to remove this logic from here and cleanly push back to chart type classes.
        /// </summary>
        /// <param name="axisType"></param>
        /// <param name="decorType"></param>
        /// <returns></returns>
        internal AxisDecorRules GetDecorRules(AxisTypes axisType, DecorType decorType)
        {
            AxisTypes applicableAxisType = axisType;

            // When the chart is laid on its side, X and Y swap roles, so requests for one axis are
            // answered from the other's rules.
            if (this.IsFlipXYWithXDown)
            {
                if (AxisTypes.X3D == axisType)
                {
                    applicableAxisType = AxisTypes.Y3D;
                }
                else if (AxisTypes.Y3D == axisType)
                {
                    applicableAxisType = AxisTypes.X3D;
                }
            }

            AxisDecorRules rules = ((AxisLinear)AxisMap[applicableAxisType]).GetDecorRules(decorType);

            // Only the Y request under the flip is reversed, and only when decoration is on; other
            // requests return the axis rules as they are.
            if (this.IsFlipXYWithXDown && AxisTypes.Y3D == axisType && rules.DoDecor)
            {
                // Need to do manual adjustment to rules for 3D Bar Chart since they're roatated on their side.

                // Get to the very beginning of the axis to count ticks
                double pos = rules.First;
                // Walks forward to the last tick that does not pass the cutoff. Example: first 0,
                // interval 2, cutoff 7 stops at 6.
                while (pos + rules.Interval <= rules.Cutoff)
                {
                    pos += rules.Interval;
                }

                // Swap values of first and cutoff and neg/pos interval as drawing is actually bottom-up.
                rules.Cutoff = rules.First;
                rules.First = pos;
                rules.Interval = -rules.Interval;
                // With a single tick, first and cutoff would be equal; pulling the cutoff back by
                // half a step lets the backward loop still include that one tick.
                if (rules.Cutoff == rules.First)
                {
                    rules.Cutoff -= 0.5;
                }
            }

            return rules;
        }

        internal Line GetAxisGridLine(AxisTypes axisType)
        {
            AxisTypes applicableAxisType = axisType;

            // Same X/Y swap as in the decor rules, so grid lines follow the axis they visually lie
            // along.
            if (this.IsFlipXYWithXDown)
            {
                if (AxisTypes.X3D == axisType)
                {
                    applicableAxisType = AxisTypes.Y3D;
                }
                else if (AxisTypes.Y3D == axisType)
                {
                    applicableAxisType = AxisTypes.X3D;
                }
            }

            Line properties = ((AxisLinear)AxisMap[applicableAxisType]).GridLineProperties;

            return properties;
        }

        /// <summary>
        /// Warning: Only calculates within the first two quadrants.
        /// </summary>
        /// <param name="ptStart3D"></param>
        /// <param name="ptEnd2d"></param>
        /// <returns></returns>
        internal float GetAngleBetweenProjectedPoints(ref SolvoTro.IxsaVex.Engine3D.Pt3D ptStart3D, ref PointF ptEnd2d)
        {
            // Needs the transformer to have been set first; it is null until SetTransformer is
            // called.
            PointF ptStart2d;
            this.Transformer.TransformWC3DToVRC2d(ref ptStart3D, out ptStart2d);
            float angleDegrees = this.GetAngleBetweenPoints(ref ptStart2d, ref ptEnd2d);
            return angleDegrees;
        }

        /// <summary>
        /// Warning: Only calculates within the first two quadrants.
        /// </summary>
        /// <param name="ptStart2d"></param>
        /// <param name="ptEnd3D"></param>
        /// <returns></returns>
        internal float GetAngleBetweenProjectedPoints(ref PointF ptStart2d, ref SolvoTro.IxsaVex.Engine3D.Pt3D ptEnd3D)
        {
            PointF ptEnd2d;
            this.Transformer.TransformWC3DToVRC2d(ref ptEnd3D, out ptEnd2d);
            float angleDegrees = this.GetAngleBetweenPoints(ref ptStart2d, ref ptEnd2d);
            return angleDegrees;
        }

        /// <summary>
        /// Warning: Only calculates within the first two quadrants.
        /// </summary>
        /// <param name="ptStart3D"></param>
        /// <param name="ptEnd3D"></param>
        /// <returns></returns>
        internal float GetAngleBetweenProjectedPoints(ref SolvoTro.IxsaVex.Engine3D.Pt3D ptStart3D, ref SolvoTro.IxsaVex.Engine3D.Pt3D ptEnd3D)
        {
            PointF ptStart2d;
            this.Transformer.TransformWC3DToVRC2d(ref ptStart3D, out ptStart2d);

            PointF ptEnd2d;
            this.Transformer.TransformWC3DToVRC2d(ref ptEnd3D, out ptEnd2d);

            float angleDegrees = this.GetAngleBetweenPoints(ref ptStart2d, ref ptEnd2d);
            return angleDegrees;
        }

        /// <summary>
        /// Warning: Only calculates within the first two quadrants.
        /// 
        /// Result 0-360.
        /// </summary>
        /// <param name="ptStart2d"></param>
        /// <param name="ptEnd2d"></param>
        /// <returns></returns>
        internal float GetAngleBetweenPoints(ref PointF ptStart2d, ref PointF ptEnd2d)
        {
            float deltaX = ptEnd2d.X - ptStart2d.X;
            // Screen Y grows downward, so it is negated to get a conventional upward angle.
            float deltaY = -(ptEnd2d.Y - ptStart2d.Y);    // Has to be Y-Down no matter what ChartContext::IsYDownBiased says.
            float angleDegrees = float.NaN;

            // Vertical case handled apart to avoid dividing by zero; a zero-length pair also lands
            // here and yields 270.
            if (deltaX == 0.0f)
            {
                // Apply corner case.
                if (deltaY > 0.0)
                {
                    angleDegrees = 90.0f;
                }
                else
                {
                    angleDegrees = 270.0f;
                }
            }
            else
            {
                // Atan only covers -90 to 90, so the sign of deltaX and deltaY is used below to
                // move the result into the right quadrant, giving 0 to 360. Example: deltaX -1,
                // deltaY -1 gives atan 45, then 225.
                angleDegrees = (float)(Math.Atan(deltaY / deltaX) * 180.0 / Math.PI);
                // Critical code to keep angle within 360 degrees.
                if (angleDegrees > 0.0)
                {
                    // In first quadrant Tan(x)>0 when x=0-90 degrees
                    // In third quadrant Tan(x)>0 when x=180-270 degrees
                    //First Quadrant != Second Quadrant
                    //Third Quadrant != Fourth Quadrant
                    if (deltaY < 0)
                    {
                        angleDegrees += 180.0f;
                    }
                }
                else if (angleDegrees <= 0.0 && deltaX < 0)
                {
                    angleDegrees += 180.0f;
                }
                // Fourth quadrant: example deltaX 1, deltaY -1 gives -45, then 315.
                if (angleDegrees < 0)
                {
                    angleDegrees += 360f;
                }
            }

            return angleDegrees;
        }

        internal float GetSlopeBetweenProjectedPoints(ref SolvoTro.IxsaVex.Engine3D.Pt3D ptStart3D, ref SolvoTro.IxsaVex.Engine3D.Pt3D ptEnd3D)
        {
            PointF ptStart2d;
            this.Transformer.TransformWC3DToVRC2d(ref ptStart3D, out ptStart2d);

            PointF ptEnd2d;
            this.Transformer.TransformWC3DToVRC2d(ref ptEnd3D, out ptEnd2d);

            // Unlike the angle methods, Y is not negated here, so this slope is in screen
            // orientation.
            float deltaY = ptEnd2d.Y - ptStart2d.Y;
            float deltaX = ptEnd2d.X - ptStart2d.X;
            float slope = 0;

            if (deltaX == 0.0f)
            {
                // A vertical line gets the largest float as its slope so callers comparing against
                // 1 treat it as vertical.
                slope = Single.MaxValue;
            }
            else
            {
                slope = deltaY / deltaX;
            }

            return slope;
        }

        /// <summary>
        /// Warning: Only calculates within the first two quadrants.
        /// </summary>
        /// <param name="angleDegrees"> Starting from Y+ in clockwise direction.</param>
        /// <returns></returns>
        internal TextPainter.LabelPosition GetAlignmentForPerimeterText(float angleDegrees)
        {
            TextPainter.LabelPosition alignment;

            // Quarters centred on the axes; exact boundary values 45, 135, 225 and 315 fall into
            // the lower band.
            if (angleDegrees > 315.0)
            {
                alignment = TextPainter.LabelPosition.Right;
            }
            else if (angleDegrees > 225.0)
            {
                alignment = TextPainter.LabelPosition.Bottom;
            }
            else if (angleDegrees > 135.0)
            {
                alignment = TextPainter.LabelPosition.Left;
            }
            else if (angleDegrees > 45.0)
            {
                alignment = TextPainter.LabelPosition.Top;
            }
            else
            {
                alignment = TextPainter.LabelPosition.Right;
            }

            return alignment;
        }

        /// <summary>
        /// Warning: Only calculates within the first two quadrants.
        /// </summary>
        /// <param name="slopeHost"></param>
        /// <param name="angleDegrees"></param>
        /// <returns></returns>
        internal TextPainter.LabelPosition GetAlignmentForPerimeterText(float slopeHost, float angleDegrees)
        {
            TextPainter.LabelPosition alignment;

            // A slope steeper than 1 is treated as vertical, so labels go left or right; flatter
            // slopes put labels above or below.
            if (Math.Abs(slopeHost) > 1.0)
            {
                // Slope is primary vertical.
                if (90.0 <= angleDegrees && angleDegrees < 270.0)
                {
                    alignment = TextPainter.LabelPosition.Left;
                }
                else
                {
                    alignment = TextPainter.LabelPosition.Right;
                }
            }
            else
            {
                // Slope is primary horizontal.
                if (0.0 <= angleDegrees && angleDegrees < 180.0)
                {
                    alignment = TextPainter.LabelPosition.Top;
                }
                else
                {
                    alignment = TextPainter.LabelPosition.Bottom;
                }
            }

            return alignment;
        }
    }
}
