/*
 * Describes an animated object that holds an expression string in property slot 11, read and
 * written through Expression. Name overrides the base only to add a module-scoped uniqueness rule
 * that can generate a value.
 */
using System.Reflection;
using System.Xml.Schema;
using System.Xml.Serialization;
using ELDENIA.DataStore.Engine;


namespace ELDENIA.Arena3D.Design
{
	public class GlobalVariable : AnimatedObject
	{
		public const string IdPrefix = "3C";
		private static readonly TypePropertiesArray m_TypeProperties;

		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}
		
		/// <summary>
		/// The runtime runs this once per type, before the first instance or TypePropertiesInfo
		/// access, so every instance shares one property table.
		/// </summary>
		static GlobalVariable()
		{
			m_TypeProperties = GetTypeProperties(typeof(GlobalVariable), IdPrefix);	
		}
		
		protected override TypePropertiesArray TypeProperties
		{
			get
			{
				return m_TypeProperties;
			}
		}

		protected override string ClassID
		{
			get
			{
				return IdPrefix;
			}
		}

		public override string SubClass
		{
			get
			{
				return "GlobalVariable";
			}
		}

		[DataProperty(11)]
		public string Expression
		{
			get
			{
				return (string)((object[])this.Properties)[11];
			}
			set
			{
				this.SetProperty(11, value);
			}
		}		
		
		[Uniqueness(Scope.Module, GenerateValue=true)]
		public override string Name { get { return base.Name; } set { base.Name = value; } }
	}
}
