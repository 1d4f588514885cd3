/*
 * Keeps an ordered list of paths and finds a path by its station pair.
 */
using System.Collections.Generic;
using System.Collections;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class Paths : IEnumerable<Path>
    {
        private List<Path> m_list;
        
        public Paths()
        {
            m_list = new List<Path>();
        }

        public int Count
        {
            get { return m_list.Count; }
        }

        /// <summary>
        /// Throws ArgumentOutOfRangeException for an index outside 0..Count-1.
        /// </summary>
        public Path this[int index]
        {
            get { return m_list[index]; }
        }

        public void Add(Path path)
        {
            m_list.Add(path);
        }

        public void Remove(Path path)
        {
            m_list.Remove(path);
        }

        public void Clear()
        {
            m_list.Clear();
        }

        /// <summary>
        /// Linear scan that compares both stations with ==. It returns the earliest-added path for
        /// that pair, so a duplicate pair added later is never found; if nothing matches, it
        /// returns null.
        /// </summary>
        public Path GetPath(Station begStation, Station endStation)
        {
            foreach (Path p in m_list)
            {
                if (p.BeginStation == begStation && p.EndStation == endStation)
                {
                    return p;
                }
            }
            return null;
        }

        #region IEnumerable<Path> Members

        public IEnumerator<Path> GetEnumerator()
        {
            return m_list.GetEnumerator();
        }

        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            return m_list.GetEnumerator();
        }

        #endregion
    }
}
