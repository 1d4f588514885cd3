/*
 * Stores a box's min and max corner vectors and works out, once at construction, its extent and
 * midpoint along Y alone; X and Z never affect either value.
 */
using System;

namespace ELDENIA.Arena.Logic
{
    public class BoundingBox
    {
        private double m_width;
        private double m_offset;
        private ELDENIA.Arena3D.Design.Vector m_minEdge;
        private ELDENIA.Arena3D.Design.Vector m_maxEdge;

        public BoundingBox() : this(new ELDENIA.Arena3D.Design.Vector(), new ELDENIA.Arena3D.Design.Vector())
        {
        }

        public BoundingBox(ELDENIA.Arena3D.Design.Vector minEdge, ELDENIA.Arena3D.Design.Vector maxEdge)
        {
            m_minEdge = minEdge;
            m_maxEdge = maxEdge;
            // Abs keeps the width non-negative even when the two edges are passed in swapped
            // order, while the offset sum is unaffected by order.
            m_width = Math.Abs(m_maxEdge.Y - m_minEdge.Y);
            // With Y from -1 to 3, width is 4 and offset is (3 + -1)/2 = 1.
            m_offset = (m_maxEdge.Y + m_minEdge.Y)/2;
        }

        public double Width
        {
            get { return m_width; }
        }

        public double Offset
        {
            get { return m_offset; }
        }
    }
}
