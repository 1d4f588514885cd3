using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// A network of links: each tuple of the table names a run of link numbers, first to last.
    /// </summary>
    public class Network : SmObject
    {
        private string _name;
        private List<NetLink> _links;

        public Network(NetworkTableItem item, Dictionary<int, NetLink> links)
        {
            _name = item.Name;
            _links = new List<NetLink>();
            foreach (NetworkLinkTuple tuple in item.LinkTuples)
            {
                for (int i = tuple.FirstLinkNum; i <= tuple.LastLinkNum; i++)
                    _links.Add(links[i]);
            }
        }

        public string Name
        {
            get { return _name; }
        }

        public List<NetLink> Links
        {
            get { return _links; }
        }
    }
}
