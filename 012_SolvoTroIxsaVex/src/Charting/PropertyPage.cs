/*
 * Property page identifiers, numbered from About at 0 through ThreeD at 9, ten in all.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum PropertyPage
    {
        About = 0,
        Annotation,
        Axis,
        Gallery,
        Legend,
        QuickLayout,
        Series,
        System,
        Title,
        ThreeD
    }
}
