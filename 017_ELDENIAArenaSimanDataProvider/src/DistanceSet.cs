/*
 * Builds a named set of Distance-type paths from one distance-set table item. There is one path
 * per station pair the item lists, and each station is looked up by number.
 */
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The distances between station pairs over which free-path transporters move.
    /// </summary>
    public class DistanceSet : SmObject
    {
        private string _name;
        private Paths _paths;

        public DistanceSet(DistanceSetTableItem item, Dictionary<int, Station> stations)
        {
            _name = item.Name;
            _paths = new Paths();
            // A station number that is missing from the dictionary throws KeyNotFoundException, so
            // the stations must be built first.
            foreach (DistanceSetStationInfo info in item.Distances)
            {
                _paths.Add(new Path(stations[info.BegStation], stations[info.EndStation], PathType.Distance));
            }
        }

        public string Name
        {
            get { return _name; }
        }

        public Paths Paths
        {
            get { return _paths; }
        }
    }
}
