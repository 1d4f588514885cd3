/*
 * Distance is a stored design object whose values sit in a numbered Properties table. Slot 3 holds
 * a Name that must be unique within the subnet and can be generated. Slot 4 holds a
 * DistanceConnectors collection. The three name checks all go through IsOwnedObjectPropertyUnique
 * with the target type's property table. GetConnector searches the connectors for a directed pair
 * of stations.
 */
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    public class Distance : DSBase
    {
        public const string IdPrefix = "30";

        // Static list of supported properties
        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo { get { return m_TypeProperties; } }

        /// <summary>
        /// Runs once per type. It builds the property table from this class's attributes and
        /// IdPrefix. TypeProperties and TypePropertiesInfo then both return that same shared table.
        /// </summary>
        static Distance()
        {
            m_TypeProperties = GetTypeProperties(typeof(Distance), IdPrefix);
        }

        protected override TypePropertiesArray TypeProperties { get { return m_TypeProperties; } }

        protected override string ClassID { get { return IdPrefix; } }

        [Uniqueness(Scope.SUBNET, GenerateValue = true)]
        [DataProperty(3)]
        public override string Name
        {
            get { return (string)this.Properties[3]; }
            set { SetProperty(3, value); }
        }

        [ObjectProperty(4)]
        public DistanceConnectors Connectors
        {
            get
            {
                return (DistanceConnectors)Properties[4];
            }
        }

        /// <summary>
        /// The three checks differ only in the target and its type's property table. Each passes
        /// slot 4 and the property name "Name".
        /// </summary>
        public bool IsRouteNameUnique(Route target, string val)
        {
            return IsOwnedObjectPropertyUnique(target, Route.TypePropertiesInfo, 4, "Name", val);
        }

        public bool IsSegmentNameUnique(Segment target, string val)
        {
            return IsOwnedObjectPropertyUnique(target, Segment.TypePropertiesInfo, 4, "Name", val);
        }

        public bool IsNetworkLinkNameUnique(NetworkLink target, string val)
        {
            return IsOwnedObjectPropertyUnique(target, NetworkLink.TypePropertiesInfo, 4, "Name", val);
        }

        /// <summary>
        /// Scans the connectors in list order and returns the first whose From and To both match,
        /// compared with ==. Order matters: a connector from B to A does not match a request for A
        /// to B. The result is null when nothing matches, including when the collection is empty.
        /// </summary>
        public Connector GetConnector(Station fromStation, Station toStation)
        {
            Connector desiredConnector = null;

            for (int i = 0; i < Connectors.Count; i++)
            {
                // Each item is cast to DistanceConnector, so an item of any other type throws
                // here.
                if (((DistanceConnector)Connectors[i]).FromLocation == fromStation && ((DistanceConnector)Connectors[i]).ToLocation == toStation)
                {
                    desiredConnector = Connectors[i];
                    break;
                }
            }

            return desiredConnector;
        }
    }
}
