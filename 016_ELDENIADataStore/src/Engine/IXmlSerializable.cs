using System.Xml;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// XML reading and writing of store objects; the mask selects which properties are written.
	/// </summary>
	public interface IXmlSerializable
	{
		void WriteXml(XmlWriter writer, int serializationMask);
		void ReadXml(XmlReader reader);
	}
}
