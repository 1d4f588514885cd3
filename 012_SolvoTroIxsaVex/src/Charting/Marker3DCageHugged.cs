/*
 * Draws the inner cage of a 3D chart and the grid lines on its inner walls. The marker wraps a
 * Rect3DHugged sized by the constructor and reads wall backgrounds, outline, grid lines and axis
 * decoration rules from the ChartGenerationContext kept in ctx. Walls are filled from the cage
 * wall that matches each surface and outlined with the cage outline. For grid lines, GetStepRules
 * gives the rules for a surface and side, and ProcessStep then receives each step's projected
 * start and parallel end points and joins them with that axis's grid line. SetHugger links the
 * rect to the outer cage that wraps it.
 */
using System.Drawing;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// Also implements IStep, so the grid stepping code can ask it for rules and hand each step
    /// back to be drawn.
    /// </summary>
    public class Marker3DCageHugged : Marker3DSingleFile, IStep
    {
        /// <summary>
        /// Holds the value ctx had at construction; reassigning the caller's ref variable later
        /// does not change this field.
        /// </summary>
        private ChartGenerationContext ctx = null;

        // **************************************************************
        // Constructor
        // **************************************************************
        public Marker3DCageHugged(Pt3D originPoint, float width, float height,
                float depth, AxisOrientation axisOrient,
                ref ChartGenerationContext ctx) : 
                    base()
        {
            // This chains to the parameterless base, so unlike the public Marker3DSingleFile
            // constructors no surfaces are excluded here. The rect must be a Rect3DHugged because
            // SetHugger casts to it directly.
            rect3D = new Rect3DHugged(this, originPoint, width, height, depth,
                                        axisOrient);

            // Set attributes 
            this.ctx = ctx;
        }

        // **************************************************************
        // Render Surface Fill
        // **************************************************************
        public override void RenderSurfaceFill(Graphics g,
                                    PointF[] points, Surface surface, Side side)
        {
            // The wall is looked up per surface, so each face can have its own backgrounds, and
            // Side picks which of the wall's two backgrounds paints this polygon.
            CageWall cw = ctx.Grid.Cage.GetCageWall(surface);

            if (side == Side.Exterior)
            {
                cw.ExteriorBackground.FillPolygon(g, points, false);
            }
            else
            {
                cw.InteriorBackground.FillPolygon(g, points, false);
            }
         }

        // **************************************************************
        // Render Surface Lines
        // **************************************************************
        public override void RenderSurfaceLines(Graphics g,
            PointF[] points, Surface surface, Side side) 
        {
            // Render the outline of the wall
            ctx.Grid.Cage.Outline.PaintPolygon(g, points);
        }

        // **************************************************************
        // Render Surface Lines
        // **************************************************************
        protected void RenderSurfaceGridLines(Graphics g, 
            PointF[] points, Surface surface, Side side, Line line) 
        {
            // Draws the two-point polygon built in ProcessStep with the grid line chosen for the
            // stepping axis, so each axis keeps its own line style.
            line.PaintPolygon(g, points);
        }

        // **************************************************************
        // GetStepRules
        // **************************************************************
        public StepRules[] GetStepRules(Surface surface, Side side, int idEdge)
        {
            // Stays null for every exterior side and for interior Top, Front and Right, which
            // means no grid lines are drawn there.
            StepRules[] stepRules = null;

            if (side == Side.Interior)
            {
                if (surface == Surface.Bottom || surface == Surface.Back ||
                    surface == Surface.Left)
                {
                    // Enabled axes are counted first so the array can be sized exactly. Each of
                    // the three surfaces drops one axis: Left keeps Y and Z, Bottom keeps X and Z,
                    // and Back keeps X and Y, so a surface gets at most two rules.
                    int nNumDecor = 0;
                    AxisDecorRules decorX = ctx.GetDecorRules(AxisTypes.X3D,
                        DecorType.GridLine);

                    if (surface == Surface.Left)
                    {
                        // ignore X line on Left surface
                        decorX.DoDecor = false;
                    }

                    if (decorX.DoDecor)
                        ++nNumDecor;

                    AxisDecorRules decorY = ctx.GetDecorRules(AxisTypes.Y3D,
                        DecorType.GridLine);

                    if (surface == Surface.Bottom)
                    {
                        // ignore Y line on Bottom surface
                        decorY.DoDecor = false;
                    }

                    if (decorY.DoDecor)
                        ++nNumDecor;

                    AxisDecorRules decorZ = ctx.GetDecorRules(AxisTypes.Z3D,
                        DecorType.GridLine);

                    if (surface == Surface.Back)
                    {
                        // ignore Z line on Back surface
                        decorZ.DoDecor = false;
                    }

                    if (decorZ.DoDecor)
                        ++nNumDecor;

                    // If no axis is enabled this is an empty array rather than null. nth fills the
                    // slots in X, Y, Z order and ends equal to nNumDecor.
                    stepRules = new StepRules[nNumDecor];

                    int nth = 0;
                    if (decorX.DoDecor)
                    {
                        stepRules[nth].AxisOrientationStep = AxisOrientation.xAxis;
                        stepRules[nth].ValFirst = decorX.FirstDataPoint;
                        // A rule starts at the decor's First value on the stepping axis, with the
                        // other two coordinates at the rect origin. The cutoff point differs from
                        // it only on that axis.
                        stepRules[nth].FirstPoint = new Pt3D((float) (decorX.First),
                                                    rect3D.GetOrigin().Y, 
                                                    rect3D.GetOrigin().Z);

                        Pt3D ptCutoff = new Pt3D(stepRules[nth].FirstPoint);
                        ptCutoff.X = (float) decorX.Cutoff;

                        stepRules[nth].CutoffPoint = ptCutoff;

                        stepRules[nth].Interval = (float) decorX.Interval;

                        // On Bottom an X grid line runs along Z across the full depth, and on Back
                        // it runs along Y across the full height. With depth 40, an X rule on
                        // Bottom pairs each step point with one 40 units further along Z.
                        stepRules[nth].AxisOrientationParallel = (surface == Surface.Bottom) ? 
                            AxisOrientation.zAxis : AxisOrientation.yAxis;

                        stepRules[nth++].ParallelOffset = (surface == Surface.Bottom) ?
                            rect3D.GetDepth() : rect3D.GetHeight();
                    }

                    if (decorY.DoDecor)
                    {
                        stepRules[nth].AxisOrientationStep = AxisOrientation.yAxis;
                        stepRules[nth].ValFirst = decorY.FirstDataPoint;
                        stepRules[nth].FirstPoint = new Pt3D(rect3D.GetOrigin().X,
                                                    (float) decorY.First,
                                                    rect3D.GetOrigin().Z);

                        Pt3D ptCutoff = new Pt3D(stepRules[nth].FirstPoint);
                        ptCutoff.Y = (float) decorY.Cutoff;

                        stepRules[nth].CutoffPoint = ptCutoff;
                        stepRules[nth].Interval = (float) decorY.Interval;

                        // Y lines run along Z over the depth on Left, and along X over the width
                        // on Back, the only other surface that keeps them.
                        stepRules[nth].AxisOrientationParallel =
                            (surface == Surface.Left) ? AxisOrientation.zAxis :
                                AxisOrientation.xAxis;

                        stepRules[nth++].ParallelOffset = (surface == Surface.Left) ?
                            rect3D.GetDepth() : rect3D.GetWidth();

                    }

                    if (decorZ.DoDecor)
                    {
                        stepRules[nth].AxisOrientationStep = AxisOrientation.zAxis;
                        stepRules[nth].ValFirst = decorZ.FirstDataPoint;
                        stepRules[nth].FirstPoint = new Pt3D(rect3D.GetOrigin().X,
                                                    rect3D.GetOrigin().Y,
                                                    (float) decorZ.First);

                        Pt3D ptCutoff = new Pt3D(stepRules[nth].FirstPoint);
                        ptCutoff.Z = (float) decorZ.Cutoff;

                        stepRules[nth].CutoffPoint = ptCutoff;
                        stepRules[nth].Interval = (float) decorZ.Interval;

                        // Z lines run along Y over the height on Left, and along X over the width
                        // on Bottom.
                        stepRules[nth].AxisOrientationParallel =
                            (surface == Surface.Left) ? AxisOrientation.yAxis :
                            AxisOrientation.xAxis;

                        stepRules[nth++].ParallelOffset = (surface == Surface.Left) ?
                            rect3D.GetHeight() : rect3D.GetWidth();
                    }
                }
            }

            return stepRules;
        }

        // **************************************************************
        // Process Step
        // **************************************************************
        public void ProcessStep(Graphics g, Surface surface, Side side,
            AxisOrientation axisOrientationStep, double valStep,
            ref PointF ptStep, ref PointF ptStepParallel)
        {
            // Both points arrive already projected to 2D, so the grid line is drawn straight
            // between them.
            PointF[] points = new PointF[2];
            points[0] = (PointF)  ptStep;
            points[1] = (PointF)  ptStepParallel;

            Line line = null;

            // The line style comes from the stepping axis, which matches the AxisOrientationStep
            // set in GetStepRules.
            switch(axisOrientationStep)
            {
                case AxisOrientation.xAxis:
                    line = ctx.GetAxisGridLine(AxisTypes.X3D);
                    break;
                case AxisOrientation.yAxis:
                    line = ctx.GetAxisGridLine(AxisTypes.Y3D);
                    break;
                case AxisOrientation.zAxis:
                    line = ctx.GetAxisGridLine(AxisTypes.Z3D);
                    break;
                default:
                    break;
            }

            RenderSurfaceGridLines(g, points, surface, side, line);
        }

        // **************************************************************
        // Set Hugger Marker (grid)
        // **************************************************************
        public void SetHugger(Rect3DHugger rectHugger)
        {
            ((Rect3DHugged) rect3D).SetHugger(rectHugger);
        }
    }
}
