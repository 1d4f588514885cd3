/*
 * Holds one path from a begin station to an end station with its type, plus a list of animations
 * attached to it. The stations and the type are fixed at construction.
 */
using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class Path : SmObject
    {
        private Station m_begStation;
        private Station m_endStation;
        private PathType m_type;
        private List<Animation> m_list;

        public Path(Station begSta, Station endSta, PathType type)
        {
            m_begStation = begSta;
            m_endStation = endSta;
            m_type = type;
            m_list = new List<Animation>();
        }

        public Station BeginStation
        {
            get { return m_begStation; }
        }

        public Station EndStation
        {
            get { return m_endStation; }
        }

        public PathType Type
        {
            get { return m_type; }
        }

        /// <summary>
        /// Returns the live list, so callers add or remove animations directly.
        /// </summary>
        public List<Animation> Animations
        {
            get { return m_list; }
        }
    }
}
