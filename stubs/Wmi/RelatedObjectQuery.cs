// Plain stand-in for System.Management.RelatedObjectQuery: holds the query text.
namespace System.Management
{
    public class RelatedObjectQuery
    {
        public RelatedObjectQuery(string queryOrSourceObject)
        {
            QueryString = queryOrSourceObject;
        }

        public string QueryString { get; private set; }
    }
}
