/*
 * Draws the thick outer cage that wraps an inner chart rect, plus the major tick marks on its
 * front and right exterior edges. The constructor wraps the given inner rect in a Rect3DHugger of
 * the given thickness and keeps the inner rect so tick positions can be measured from its faces.
 * Faces are filled from the matching cage wall backgrounds and outlined with the cage outline, and
 * the ticks are drawn with that outline too. GetStepRules supplies at most one tick rule for a
 * given surface, side and edge, and ProcessStep draws each step as a two-point line.
 */
using System.Drawing;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
    public class Marker3DCageHugger : Marker3DBar, IStep
    {
        private ChartGenerationContext ctx;
        /// <summary>
        /// The rect the hugger wraps. Tick rules start on its faces rather than on the hugger's
        /// own.
        /// </summary>
        private Rect3D rect3DInner = null;

        // **************************************************************
        // Constructor
        // **************************************************************
        public Marker3DCageHugger(ref ChartGenerationContext ctx, 
            Rect3D rect3DInner, float thickness, 
            ref Pt3D ptScale) : base()
        {
            this.ctx = ctx;
            this.rect3DInner = rect3DInner;
            // ptScale is passed on by ref, so the Rect3DHugger constructor can read or change the
            // caller's value.
            this.rect3D = new Rect3DHugger(this, rect3DInner, thickness, ref ptScale);
        }

        // **************************************************************
        // GetHuggerRect3D
        // **************************************************************
        public Rect3DHugger GetRect3DHugger()
        {
            // The cast matches the type the constructor stores in rect3D.
            return (Rect3DHugger) rect3D;
        }

        // **************************************************************
        // Add
        // **************************************************************
        public void Add(Fig3D child)
        {
            ((Rect3DHugger) rect3D).Add(child);
        }

        // **************************************************************
        // Render Surface Fill
        // **************************************************************
        public override void RenderSurfaceFill(Graphics g,
                                    PointF[] points, Surface surface, Side side)
        {
            // Side chooses between the wall's exterior and interior backgrounds for this surface.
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
            // Ticks drawn by ProcessStep also go through here, so they share the cage outline's
            // style.
            ctx.Grid.Cage.Outline.PaintPolygon(g, points);
        }

        // **************************************************************
        // GetStepRules
        // **************************************************************
        public StepRules[] GetStepRules(Surface surface, Side side, int idEdge)
        {
            // Stays null unless one of three exact surface, side and edge combinations matches and
            // that axis has major ticks turned on.
            StepRules[] stepRules = null;

            // Edge 2 of the front exterior carries X ticks, edge 7 carries Y ticks, and edge 1 of
            // the right exterior carries Z ticks. Any other edge id gets no ticks.
            if (surface == Surface.Front && side == Side.Exterior && idEdge == 2)
            {
                // Handle X-axis major ticks
                AxisDecorRules decorYTicks = ctx.GetDecorRules(AxisTypes.X3D,
                    DecorType.MajorTick);

                if (decorYTicks.DoDecor) 
                {
                    stepRules = new StepRules[1];
                    stepRules[0].AxisOrientationStep = AxisOrientation.xAxis;
                    stepRules[0].ValFirst = decorYTicks.FirstDataPoint;
                    // X ticks start at the inner rect's origin Y on its front plane, which is
                    // origin Z plus depth, and step along X from First to Cutoff.
                    stepRules[0].FirstPoint = new Pt3D((float) (decorYTicks.First),
                                                rect3DInner.GetOrigin().Y, 
                                                rect3DInner.GetOrigin().Z + rect3DInner.GetDepth());

                    Pt3D ptCutoff = new Pt3D(stepRules[0].FirstPoint);
                    ptCutoff.X = (float) decorYTicks.Cutoff;

                    stepRules[0].CutoffPoint = ptCutoff;

                    Pt3D ptThickness;
                    ((Rect3DHugger) rect3D).GetThickness(out ptThickness);

                    stepRules[0].Interval = (float) decorYTicks.Interval;
                    stepRules[0].AxisOrientationParallel = AxisOrientation.yAxis;
                    // The negative thickness sends each tick across the hugger wall toward lower
                    // Y. With a Y thickness of 6, a tick at x runs from origin Y to origin Y minus
                    // 6.
                    stepRules[0].ParallelOffset = -ptThickness.Y;
                }
            }
            else if (surface == Surface.Front && side == Side.Exterior && idEdge == 7)
            {
                // Handle Y-axis major ticks
                AxisDecorRules decorXTicks = ctx.GetDecorRules(AxisTypes.Y3D,
                    DecorType.MajorTick);

                if (decorXTicks.DoDecor) 
                {
                    stepRules = new StepRules[1];
                    stepRules[0].AxisOrientationStep = AxisOrientation.yAxis;
                    stepRules[0].ValFirst = decorXTicks.FirstDataPoint;
                    // Y ticks sit on the same front plane at the inner rect's origin X and step
                    // along Y.
                    stepRules[0].FirstPoint = new Pt3D(rect3DInner.GetOrigin().X,
                                                (float) (decorXTicks.First),
                                                rect3DInner.GetOrigin().Z + rect3DInner.GetDepth());

                    Pt3D ptCutoff = new Pt3D(stepRules[0].FirstPoint);
                    ptCutoff.Y = (float) decorXTicks.Cutoff;

                    stepRules[0].CutoffPoint = ptCutoff;

                    Pt3D ptThickness;
                    ((Rect3DHugger) rect3D).GetThickness(out ptThickness);

                    stepRules[0].Interval = (float) decorXTicks.Interval;
                    stepRules[0].AxisOrientationParallel = AxisOrientation.xAxis;
                    // The offset is the negative X thickness, so each Y tick spans the hugger wall
                    // along X.
                    stepRules[0].ParallelOffset = -ptThickness.X;
                }
            }
            else if (surface == Surface.Right && side == Side.Exterior && idEdge == 1)
            {
                // Handle Z-axis major ticks
                AxisDecorRules decorZTicks = ctx.GetDecorRules(AxisTypes.Z3D,
                    DecorType.MajorTick);

                if (decorZTicks.DoDecor) 
                {
                    stepRules = new StepRules[1];
                    stepRules[0].AxisOrientationStep = AxisOrientation.zAxis;
                    stepRules[0].ValFirst = decorZTicks.FirstDataPoint;
                    // Z ticks sit on the inner rect's far X side (origin plus width) at its origin
                    // Y, step along Z, and span the negative Y thickness like the X ticks.
                    stepRules[0].FirstPoint = new Pt3D(rect3DInner.GetOrigin().X
                                                            + rect3DInner.GetWidth(),
                                                rect3DInner.GetOrigin().Y,
                                                (float) (decorZTicks.First));

                    Pt3D ptCutoff = new Pt3D(stepRules[0].FirstPoint);
                    ptCutoff.Z = (float) decorZTicks.Cutoff;

                    stepRules[0].CutoffPoint = ptCutoff;

                    Pt3D ptThickness;
                    ((Rect3DHugger) rect3D).GetThickness(out ptThickness);

                    stepRules[0].Interval = (float) decorZTicks.Interval;
                    stepRules[0].AxisOrientationParallel = AxisOrientation.yAxis;
                    stepRules[0].ParallelOffset = -ptThickness.Y;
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
            PointF[] points = new PointF[2];
            points[0] = (PointF)  ptStep;
            points[1] = (PointF)  ptStepParallel;

            // Each tick is drawn with the cage outline rather than an axis grid line.
            RenderSurfaceLines(g, points, surface, side);
        }
    }
}
