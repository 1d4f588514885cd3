/*
 * Names, at assembly level, the resource that holds a default layout and records it in the
 * registry. Register treats the attribute provider as the Assembly it decorates and turns its file
 * location into an application-relative path through RegistrationHelper. It then writes a
 * DefaultLayoutResourceElement with that path, the resource ID and the revision.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	#region DefaultLayoutResource Attribute
	/// <summary>
	/// DefaultLayoutResource Class
	/// Use this class to enable which resource class will be handled by the registry system
	/// </summary>
	[AttributeUsage( AttributeTargets.Assembly )]
	public class DefaultLayoutResourceAttribute: System.Attribute, IRegisterable
	{
		private string m_ResourceID = null;

		public DefaultLayoutResourceAttribute( string resourceID )
		{
			m_ResourceID = resourceID;
		}

		public string ResourceID
		{
			get
			{
				return m_ResourceID;
			}
		}

		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			return true;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			// The cast relies on AttributeUsage limiting this attribute to assemblies; any other
			// provider type would throw InvalidCastException here.
			Assembly assembly = (Assembly) customAttributeProvider;

			string assemblyPath = RegistrationHelper.GetRelativeApplicationPath( assembly.Location );

			new DefaultLayoutResourceElement( registry, applicationPackageID, assemblyPath, m_ResourceID, revision );
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
		}
	}
	#endregion
}
