using System.Xml.XPath;
using System.Collections.Generic;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Selects registry nodes by XPath from a navigator.
	/// </summary>
	internal class XPathHelper
	{
        /// <summary>
        /// Creates a helper.
        /// </summary>
        public XPathHelper() {
        }

        /// <summary>
        /// Returns the first node that matches the XPath expression.
        /// </summary>
        /// <param name="navi">Navigator to select from.</param>
        /// <param name="XPath">The XPath expression to select.</param>
        /// <returns>The first matching node or null.</returns>
        public static CRegistryNode SelectSingleNode(XPathNavigator navi, string XPath) {
            // nodes.Count runs the whole query to count it before the first node is taken.
            XPathNodeIterator nodes = navi.Select(XPath);
            if (nodes == null || nodes.Count == 0 || !nodes.MoveNext())
                return null;
            // The node is cloned so that it keeps its position after the iterator moves on.
            return new XPathRegistryNode(nodes.Current.Clone());
        }

        /// <summary>
        /// Returns all nodes that match the XPath expression.
        /// </summary>
        /// <param name="navi">Navigator to select from.</param>
        /// <param name="XPath">The XPath expression to select.</param>
        /// <returns>IEnumerable&lt;CRegistryNode&gt; list of nodes.</returns>
        public static IEnumerable<CRegistryNode> SelectNodes(XPathNavigator navi, string XPath) {
            // A null navigator yields an empty sequence instead of throwing.
            if (navi != null) {
                XPathNodeIterator nodes = navi.Select(XPath);
                if (nodes != null && nodes.Count > 0) {
                    while (nodes.MoveNext()) {
                        // Each result is cloned because the iterator reuses its Current navigator.
                        yield return new XPathRegistryNode(nodes.Current.Clone());
                    }
                }
            }
        }
	}
}
