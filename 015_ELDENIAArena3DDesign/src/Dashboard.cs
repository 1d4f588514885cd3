/*
 * Defines a stored object with a start flag, a name kept unique among siblings, and one owned
 * Panel layout. Each value sits in a numbered slot of the base class's Properties, read by cast
 * and written through SetProperty.
 */
namespace ELDENIA.Arena3D.Design
{
   using ELDENIA.DataStore.Engine;

	public class Dashboard : DSBase
	{		
      private static TypePropertiesArray m_TypeProperties;
      public static TypePropertiesArray TypePropertiesInfo{get{return m_TypeProperties;}}
		static Dashboard()
		{
         // Built once per type in the static constructor under prefix "25", so every instance
         // shares the same descriptor set.
         m_TypeProperties = SerializableObject.GetTypeProperties(typeof(Dashboard), IdPrefix);
		}
      protected override TypePropertiesArray TypeProperties{get{return m_TypeProperties;}}
      protected override string ClassID{get{return IdPrefix;}}

      public const string IdPrefix = "25";
      [DataProperty(3), DefaultValue(true)]
      public bool AutoStart{get{return (bool)Properties[3]; }set{SetProperty(3, value);}}
		[DataProperty(4), Uniqueness(Scope.Parent, GenerateValue = true)]
      public override string Name{get{return (string)Properties[4]; }set{SetProperty(4, value);}}
      [ObjectProperty(5), AltType(typeof(Panel)), SingleOwnerProperty]
      public ELDENIA.Arena3D.Design.Panel Layout{get{return (ELDENIA.Arena3D.Design.Panel)Properties[5]; }}
   }
}
