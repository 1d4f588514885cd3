using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	#region Menu Resource Attribute
	/// <summary>
	/// MenuResource Class
	/// Use this class to enable which menu resource will be handled by the registry system
	/// </summary>
	[AttributeUsage(AttributeTargets.Assembly)]
	public class MenuResourceAttribute: System.Attribute, IRegisterable
	{
		private string m_TableName = null;

		/// <param name="tableName">Menu table name. (ie: Laser2D, Default, Image, etc)</param>

		public MenuResourceAttribute( string tableName )
		{
			m_TableName = tableName;
		}

		/// <summary>
		/// Menu table name. (ie: Laser2D, Default, Image, etc)
		/// </summary>
		public string TableName
		{
			get{ return m_TableName; }
		}

		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			return true;
		}

		/// <summary>
		/// The provider is the assembly, and its relative location is stored together with the
		/// table name.
		/// </summary>
		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			Assembly assembly = (Assembly) customAttributeProvider;

			string assemblyPath = RegistrationHelper.GetRelativeApplicationPath( assembly.Location );

			new MenuResourceElement( registry, applicationPackageID, assemblyPath, m_TableName, revision );
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
		}
	}
	#endregion
}
