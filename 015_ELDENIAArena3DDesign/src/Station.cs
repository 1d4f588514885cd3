/*
 * Concrete Location registered under prefix "05". It adds no properties of its own, only type
 * descriptors, a class ID and a subclass name.
 */
namespace ELDENIA.Arena3D.Design
{
	using ELDENIA.DataStore.Xml;
	using ELDENIA.DataStore.Engine;

	public class Station : Location
	{		
		private static TypePropertiesArray m_TypeProperties;
		public static TypePropertiesArray TypePropertiesInfo{get{return m_TypeProperties;}}
		static Station()
		{
			// Built eagerly here, unlike the lazily built descriptors of Location.
			m_TypeProperties = SerializableObject.GetTypeProperties(typeof(Station), IdPrefix);
		}
		protected override TypePropertiesArray TypeProperties{get{return m_TypeProperties;}}
		protected override string ClassID{get{return IdPrefix;}}

		public const string IdPrefix = "05";
		public override string SubClass{get{return "Station";}}
	}
}
