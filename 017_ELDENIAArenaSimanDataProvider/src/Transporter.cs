using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// A transporter of the model and its units (keyed 1 to NumUnits). A free-path transporter
    /// (map type 0) moves over a distance set, a guided one (map type 1) over a network; map id 0
    /// names none.
    /// </summary>
    public class Transporter : SmObject, ITransportProvider
    {
        private string _name;
        private TransporterType _type;
        private DistanceSet _distanceSet;
        private Network _network;
        private Dictionary<int, TransporterUnit> _units;

        public Transporter(TransporterTableItem item, Dictionary<int, DistanceSet> distanceSets, Dictionary<int, Network> networks)
        {
            _name = item.Name;
            _type = (TransporterType)item.MapType;
            if (_type == TransporterType.Guided)
                networks.TryGetValue(item.MapId, out _network);
            else
                distanceSets.TryGetValue(item.MapId, out _distanceSet);

            _units = new Dictionary<int, TransporterUnit>();
            for (int i = 1; i <= item.NumUnits; i++)
                _units.Add(i, new TransporterUnit(this, i));
        }

        public string Name
        {
            get { return _name; }
        }

        public TransporterType Type
        {
            get { return _type; }
        }

        public DistanceSet DistanceSet
        {
            get { return _distanceSet; }
        }

        public Network Network
        {
            get { return _network; }
        }

        public Dictionary<int, TransporterUnit> Units
        {
            get { return _units; }
        }
    }
}
