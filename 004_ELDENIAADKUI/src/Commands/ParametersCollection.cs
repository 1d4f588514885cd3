/*
 * Holds command parameters in an ArrayList that callers fill with Add or AddRange and read by
 * enumeration, by text match or by fixed position. The integer indexer does not index the list: it
 * returns the first parameter whose FixedPosition equals the argument. So this[2] can return the
 * first item added, and IndexOf and this[] answer different questions.
 */
using System;
using System.Collections;

namespace ELDENIA.ADK.UI.Commands
{
    /// <summary>
    /// Collection of command parameters.
    /// </summary>
    public class ParametersCollection : System.Collections.IEnumerable
    {
        protected System.Collections.ArrayList m_list;

        public ParametersCollection()
        {
            m_list = new ArrayList();
        }

        public ParametersCollection(System.Collections.ICollection c)
        {
            m_list = new ArrayList(c);
        }

        public IEnumerator GetEnumerator()
        {
            return m_list.GetEnumerator();
           
        }

        public int Count
        {
            get
            {
                return m_list.Count;
            }
        }

        /// <summary>
        /// Scans in insertion order and returns the first parameter whose ParameterValue equals
        /// prmName after both are lowercased, or null when none matches; with duplicates, only the
        /// earliest added is found.
        /// </summary>
        public CommandParameter GetParameterByName(string prmName)
        {
            foreach (CommandParameter param in m_list)
            {
                if (param.ParameterValue.ToLower() == prmName.ToLower())
                {
                    return param;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns null rather than throwing when no parameter has that FixedPosition; duplicate
        /// positions resolve to the earliest added.
        /// </summary>
        public CommandParameter GetParameterByPosition(int pos)
        {
            foreach (CommandParameter param in m_list)
            {
                if (param.FixedPosition == pos )
                {
                    return param;
                }
            }

            return null;
        }

        public int IndexOf(CommandParameter prm)
        {
            return m_list.IndexOf(prm);
        }

        public bool Contains(CommandParameter prm)
        {
            return m_list.Contains(prm);
        }

        /// <summary>
        /// Allows to retrieve a command parameter by position.
        /// </summary>
        public CommandParameter this[int index]
        {
            get
            {
                return GetParameterByPosition(index);
            }
        }

        public void Clear()
        {
            m_list.Clear();
        }

        /// <summary>
        /// Returns the zero-based list index of the new item; duplicates are not rejected.
        /// </summary>
        public int Add(CommandParameter prm)
        {
            return m_list.Add(prm);
        }

        public void AddRange(CommandParameter[] prms)
        {
            foreach (CommandParameter param in prms)
            {
                Add(param);
            }
        }

        public void Remove(CommandParameter prm)
        {
            m_list.Remove(prm);
        }

    }
}
