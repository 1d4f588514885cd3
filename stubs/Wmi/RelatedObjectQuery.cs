// Plain stand-in for System.Management.RelatedObjectQuery: no WMI here to run the query.
namespace System.Management
{
    public class RelatedObjectQuery
    {
        public RelatedObjectQuery(string queryOrSourceObject)
        {
        }
    }
}
