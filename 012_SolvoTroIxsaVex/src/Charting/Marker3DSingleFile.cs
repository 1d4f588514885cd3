/*
 * Wraps a Rect3DSingleFile built along an axis orientation and forwards child additions, relative
 * and encompassing additions, XY flips and image-map writing to it. Both public constructors build
 * that rect and exclude all six surfaces. CreateSubordindateSection asks the rect for the nth of
 * totalSections sections and wraps the result in a fresh marker with the same surface exclusions.
 * The second overload also passes a strata count and returns a Marker3DSingleFileStratumCoop.
 * SetHugger has an effect only when rect3D holds a Rect3DHugged.
 */
using System;
using System.Drawing;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
    public class Marker3DSingleFile : Marker3DBar, IRect3DSingleFile
    {
        // **************************************************************
        // Constructor
        // **************************************************************

        public Marker3DSingleFile(Pt3D originPoint, float width, float height,
                                    float depth, AxisOrientation axisOrient) : base()
        {
            // Every forwarding method below casts rect3D to Rect3DSingleFile, so it must hold that
            // type or a subclass of it.
            rect3D = new Rect3DSingleFile(this, originPoint, width, height, depth,
                                        axisOrient);

            // Set attributes 
            IncludeSurface(Surface.Right, false);
            IncludeSurface(Surface.Front, false);
            IncludeSurface(Surface.Back, false);
            IncludeSurface(Surface.Bottom, false);
            IncludeSurface(Surface.Left, false);
            IncludeSurface(Surface.Top, false);
        }

        // **************************************************************
        // Constructor 2: axisOrient
        // **************************************************************
        public Marker3DSingleFile(AxisOrientation axisOrient) : base()
        {
            // Builds the rect from the orientation alone, so its position and size are whatever
            // that Rect3DSingleFile constructor sets.
            rect3D = new Rect3DSingleFile(this, axisOrient);

            // Set attributes 
            IncludeSurface(Surface.Right, false);
            IncludeSurface(Surface.Front, false);
            IncludeSurface(Surface.Back, false);
            IncludeSurface(Surface.Bottom, false);
            IncludeSurface(Surface.Left, false);
            IncludeSurface(Surface.Top, false);
        }

        // **************************************************************
        // Protected Constructor: none
        // **************************************************************
        protected Marker3DSingleFile() : base()
        {

        }

        // **************************************************************
        // Set Hugger (the outer cage whose thick edges the hugged inner cage draws)
        // **************************************************************
        public void SetHugger(Rect3DHugger rectHugger)
        {
            // The as-cast turns this into a no-op for a plain Rect3DSingleFile. Only a
            // Rect3DHugged, such as the one Marker3DCageHugged builds, receives the hugger.
            Rect3DHugged hugged = rect3D as Rect3DHugged;
            if (hugged != null)
            {
                hugged.SetHugger(rectHugger);
            }
        }

        // **************************************************************
        // Create a Subordinate Section
        // **************************************************************
        public Marker3DSingleFile CreateSubordindateSection(int nthSection, int totalSections, 
                                                    AxisOrientation axisOrient)
        {
            // Uses the protected constructor so no rect is built here; rect3D is filled in on the
            // next line.
            Marker3DSingleFile mk = new Marker3DSingleFile();
            // The section is computed from this marker's own rect, with null as the first
            // argument. The result is cast back to Rect3DSingleFile, so the rect's factory must
            // return that type. The surface exclusions that follow repeat the public constructors'
            // because the protected constructor sets none.
            mk.rect3D = (Rect3DSingleFile) ((Rect3DSingleFile)  rect3D).CreateSubordindateSection(null, 
                                            nthSection, totalSections, axisOrient); 

            // Set attributes 
            mk.IncludeSurface(Surface.Right, false);
            mk.IncludeSurface(Surface.Front, false);
            mk.IncludeSurface(Surface.Back, false);
            mk.IncludeSurface(Surface.Bottom, false);
            mk.IncludeSurface(Surface.Left, false);
            mk.IncludeSurface(Surface.Top, false);

            // The caller gets a new marker; this marker's rect3D is not replaced.
            return mk;
        }
        // **************************************************************
        // Create a Subordinate Section StratumCoop
        // **************************************************************
        public Marker3DSingleFileStratumCoop CreateSubordindateSection(int nthSection, 
                                        int totalSections, AxisOrientation axisOrient,
                                        int iTotalStrata)
        {
            // Works like the overload above but builds a Marker3DSingleFileStratumCoop and also
            // passes iTotalStrata to the rect's section factory.
            Marker3DSingleFileStratumCoop mk = new Marker3DSingleFileStratumCoop();
            // The rect returned for the section must still be a Rect3DSingleFile for this cast to
            // succeed.
            mk.rect3D = (Rect3DSingleFile) ((Rect3DSingleFile)  rect3D).CreateSubordindateSection(null, 
                                            nthSection, totalSections, axisOrient, iTotalStrata); 

            // Set attributes 
            mk.IncludeSurface(Surface.Right, false);
            mk.IncludeSurface(Surface.Front, false);
            mk.IncludeSurface(Surface.Back, false);
            mk.IncludeSurface(Surface.Bottom, false);
            mk.IncludeSurface(Surface.Left, false);
            mk.IncludeSurface(Surface.Top, false);

            // As with the other overload, the surfaces are excluded on the new marker before it is
            // returned.
            return mk;
        }

        // **************************************************************
        // Add
        // **************************************************************
        public void Add(Rect3D child)
        {
            ((Rect3DSingleFile) rect3D).Add(child);
        }

        // **************************************************************
        // Add Marker3DBar
        // **************************************************************
        public void Add(Marker3DBar child)
        {
            ((Rect3DSingleFile) rect3D).Add(child);
        }

        // **************************************************************
        // Add Marker3DStackedStratum 
        // **************************************************************
        public void Add(Marker3DStackedStratum child)
        {
            ((Rect3DSingleFile) rect3D).Add(child);
        }

        // **************************************************************
        // Add Relative
        // **************************************************************
        public void AddRelative(Rect3D child, AxisOrientation axisIgnore)
        {
            ((Rect3DSingleFile) rect3D).AddRelative(child, axisIgnore);
        }

        // **************************************************************
        // Add Relative for Marker3DBar
        // **************************************************************
        public void AddRelative(Marker3DBar child, AxisOrientation axisIgnore)
        {
            ((Rect3DSingleFile) rect3D).AddRelative(child, axisIgnore);
        }

        // **************************************************************
        // Add Encompass (bigger)
        // **************************************************************
        public void AddEncompass(Rect3D child)
        {
            ((Rect3DSingleFile) rect3D).AddEncompass(child);
        }

        // **************************************************************
        // Flip XY
        // **************************************************************
        public override void FlipXY()
        {
            ((Rect3DSingleFile) rect3D).FlipXY();
        }

        // **************************************************************
        // Flip XY
        // **************************************************************
        public override void FlipXYWithXDown(float xExtentAdj)
        {
            ((Rect3DSingleFile) rect3D).FlipXYWithXDown(xExtentAdj);
        }

        // **************************************************************
        // Write Image Map
        // **************************************************************
        public void WriteImageMap(Object appContext)
        {
            ((Rect3DSingleFile) rect3D).WriteImageMap(appContext);
        }
    }
}
