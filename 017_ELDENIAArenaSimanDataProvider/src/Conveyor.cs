/*
 * Builds the conveyor object graph from table rows. A Conveyor picks its SegmentSet by number and
 * sets that set's Parent back-reference. Each SegmentSet turns its segment items into SegmentLinks
 * numbered from 1, and each link resolves its begin and end stations by number. Stations must
 * therefore exist before segment sets are built, and segment sets before conveyors. Each
 * SegmentLink also keeps a list of animations that can be enumerated.
 */
using System;
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class Conveyor : SmObject
    {
        private string _name;
        private SegmentSet _segment;

        public Conveyor(ConveyorTableItem item, Dictionary<int, SegmentSet> segments)
        {
            _name = item.Name;
            // If two conveyors name the same segment set, the later one overwrites Parent.
            _segment = segments[item.SegmentSetNum];
            _segment.Parent = this;
        }

        public string Name 
        {
            get { return _name; } 
        }

        public SegmentSet Segment 
        { 
            get { return _segment; } 
        }
    }

    public class SegmentSet
    {
        private Dictionary<int, SegmentLink> _links;
        private string _name;
        private bool _cyclic;

        public SegmentSet(SegmentSetTableItem ssti, Dictionary<int, Station> stations)
        {
            _links = new Dictionary<int, SegmentLink>();
            _name = ssti.Name;
            _cyclic = ssti.Cyclic != 0;
            // Keys start at 1, so three segment items become links 1, 2 and 3.
            int i = 1;
            foreach(SegmentLinkItem item in ssti.Segments)
                Links.Add(i++, new SegmentLink(this, item, stations));
        }

        /// <summary>
        /// Stays null until a Conveyor is constructed with this set.
        /// </summary>
        public Conveyor Parent { get; internal set; }

        public string Name { get { return _name; } }

        public bool Cyclic { get { return _cyclic; } }

        public Dictionary<int, SegmentLink> Links { get { return _links; } }
    }

    
    public class SegmentLink : IAnimationContainer, IEnumerable<Animation>, System.Collections.IEnumerable
    {
        private List<Animation> _anims;
        private bool _moving;
        private SegmentSet _parent;
        private Station _begStation;
        private Station _endStation;
        private int _length;
    
        /// <summary>
        /// Raised only through OnChanged. Setting Moving, Add and Remove do not raise it.
        /// </summary>
        public event EventHandler Changed;

        public SegmentLink(SegmentSet parent, SegmentLinkItem sli, Dictionary<int, Station> stations)
        {
            _parent = parent;
            // Station numbers are looked up directly, so an unknown number throws
            // KeyNotFoundException.
            _begStation = stations[sli.BegStation];
            _endStation = stations[sli.EndStation];
            _length = sli.Length;
            _anims = new List<Animation>();
        }

        public Station BeginStation { get { return _begStation; } }

        public Station EndStation { get { return _endStation; } } 

        public int Length { get { return _length; } }

        public bool Moving
        {
            get { return _moving; }
            set { _moving = value; }
        }

        public SegmentSet Parent { get { return _parent; } }

        protected virtual void OnChanged()
        {
            // The null check skips raising the event when nothing has subscribed.
            if (Changed != null)
                Changed(this, EventArgs.Empty);
        }

        #region IAnimationContainer Members

        public void Add(Animation item)
        {
            // Duplicates are not checked, so the same animation can appear twice.
            _anims.Add(item);
        }

        public bool Remove(Animation item)
        {
            // Removes only the first occurrence and returns false if the item is absent.
            return _anims.Remove(item);
        }

        #endregion

        #region IEnumerable<Animation> Members

        public System.Collections.Generic.IEnumerator<Animation> GetEnumerator()
        {
            // Enumerates the live list, so calling Add or Remove during enumeration makes the
            // enumerator throw InvalidOperationException.
            return _anims.GetEnumerator();
        }

        #endregion

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return _anims.GetEnumerator();
        }

        #endregion
    }
}
