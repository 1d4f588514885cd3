/*
 * Presents a holding area's point collection as an IList<Point>, so it can be shown and edited as
 * a list. No points are copied: every member reads or changes m_holdingArea.Points directly, so
 * the list always matches the area. Removal goes through each point's own Remove call rather than
 * through the collection.
 */
using System;
using System.Collections.Generic;
using ELDENIA.Arena3D.Design;
using System.Collections;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    public class HoldingAreaPointsList : IList<Point>
    {
        /// <summary>
        /// Wrapped area whose Points collection backs every member of this list.
        /// </summary>
        private HoldingArea m_holdingArea;

        #region Constructor

        public HoldingAreaPointsList(HoldingArea holdingArea)
        {
            m_holdingArea = holdingArea;
        }

        #endregion

        #region ToString Implementation

        public override string ToString()
        {
            // Display text for the grid, e.g. "Points (count=3)" when the area has three points.
            return string.Format("Points (count={0})", m_holdingArea.Points.Count);
        }

        #endregion

        #region IList<Point> Members

        public int IndexOf(Point item)
        {
            return m_holdingArea.Points.IndexOf(item);
        }

        public void Insert(int index, Point item)
        {
            m_holdingArea.Points.Move(index, item);
        }

        public void RemoveAt(int index)
        {
            // An out-of-range index is ignored instead of throwing.
            if (index < m_holdingArea.Points.Count && index >= 0)
            {
                m_holdingArea.Points[index].Remove();
            }
        }

        public Point this[int index]
        {
            get
            {
                return m_holdingArea.Points[index];
            }
            set
            {
                throw new NotSupportedException();
            }
        }

        #endregion

        #region ICollection<Point> Members

        public void Add(Point item)
        {
        }

        public void Clear()
        {
            m_holdingArea.Points.Clear();
        }

        public bool Contains(Point item)
        {
            // Membership is decided by ID, not by reference, so a different Point object with a
            // matching ID counts as contained.
            return m_holdingArea.Points.ContainsID(item.ID);
        }

        public void CopyTo(Point[] array, int arrayIndex)
        {
            // Writes Count entries starting at arrayIndex, so the array needs room for arrayIndex
            // + Count; with 3 points and arrayIndex 2, slots 2 to 4 are written.
            for (int i = 0; i < m_holdingArea.Points.Count; i++)
            {
                array[arrayIndex + i] = m_holdingArea.Points[i];
            }
        }

        public int Count
        {
            get { return m_holdingArea.Points.Count; }
        }

        public bool IsReadOnly
        {
            get { return false; }
        }

        public bool Remove(Point item)
        {
            // Returns true without checking whether the item belongs to this area.
            item.Remove();
            return true;
        }

        #endregion

        #region IEnumerable<Point> Members

        public IEnumerator<Point> GetEnumerator()
        {
            // The generic enumerator wraps the underlying one in PointsEnumerator, while the
            // non-generic one below returns it unwrapped.
            return new PointsEnumerator(m_holdingArea.Points.GetEnumerator());
        }

        #endregion

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return m_holdingArea.Points.GetEnumerator();
        }

        #endregion
    }
}
