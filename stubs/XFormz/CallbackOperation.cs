// Stand-in for XFormz's CallbackOperation: an XPath and the method a SimpleVisitor calls with the nodes it selects.
using System.Xml;

namespace XFormz
{
	public delegate void CallbackMethod(SimpleVisitor visitor, XmlNodeList nodes);

	public class CallbackOperation
	{
		internal readonly string XPath;
		internal readonly CallbackMethod Callback;

		public CallbackOperation(string xpath, CallbackMethod callback)
		{
			XPath = xpath;
			Callback = callback;
		}
	}
}
