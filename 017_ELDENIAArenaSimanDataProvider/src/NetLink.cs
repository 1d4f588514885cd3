using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// A link of a guided-transporter network between two intersections; it holds the units that
    /// are on it. Both intersections must already be in the dictionary.
    /// </summary>
    public class NetLink : SmObject, IAnimationContainer
    {
        private string _name;
        private Intersection _begIntersection;
        private Intersection _endIntersection;
        private List<Animation> _anims;

        public NetLink(NetworkLinkTableItem item, Dictionary<int, Intersection> intersections)
        {
            _name = item.Name;
            _begIntersection = intersections[item.BegIntx];
            _endIntersection = intersections[item.EndIntx];
            _anims = new List<Animation>();
        }

        public string Name
        {
            get { return _name; }
        }

        public Intersection BeginIntersection
        {
            get { return _begIntersection; }
        }

        public Intersection EndIntersection
        {
            get { return _endIntersection; }
        }

        /// <summary>
        /// Length in the network's units, as last told by the simulation.
        /// </summary>
        public int Length { get; set; }

        public List<Animation> Animations
        {
            get { return _anims; }
        }

        #region IAnimationContainer Members

        public void Add(Animation item)
        {
            _anims.Add(item);
        }

        public bool Remove(Animation item)
        {
            return _anims.Remove(item);
        }

        #endregion
    }
}
