using System;
using System.IO;
using System.Xml.Serialization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Reads the thumb info that a thumbnail drag carries as XML.
    /// </summary>
    public static class Thumbnails
    {

        private static readonly XmlSerializer s_serializer = new XmlSerializer(typeof(ThumbInfo));

        public static ThumbInfo GetThumbInfo(string xmlThumbInfo)
        {
            using (StringReader reader = new StringReader(xmlThumbInfo))
            {
                return (ThumbInfo)s_serializer.Deserialize(reader);
            }
        }
    }
}
