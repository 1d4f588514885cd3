/*
 * Registers a class as a macro command by ID. Verify uses ReflectionHelper to check that the
 * decorated class inherits the MacroCommand base class named in BASE_CLASS. If it does not, Verify
 * logs an error against the package and assembly and returns false. Register writes a
 * MacroCommandElement holding the ID, the application-relative assembly path, the full class name,
 * the package ID and the revision.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Macros;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	#region MacroCommand Attribute
	/// <summary>
	/// MacroCommand Class
	/// Use this class to enable which class are handled by the registry system
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class MacroCommandAttribute : System.Attribute, IRegisterable
	{
		#region Private Properties
		/// <summary>
		/// The base class is matched by its full name as a string, so renaming or moving
		/// MacroCommand means updating this constant.
		/// </summary>
		private const string BASE_CLASS = "ELDENIA.ADK.UI.Macros.MacroCommand";
		private string m_ID = null;
		#endregion

		#region Constructor
		public MacroCommandAttribute( string sID )
		{
			m_ID = sID;
		}
		#endregion

		#region Properties
		public string ID
		{
			get{ return m_ID; }
		}
		#endregion

		#region IRegisterable Implementation
		public bool Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			//validate that the assigned class inherits from MacroCommand
			Type classType = (Type) customAttributeProvider;
			if( ReflectionHelper.InheritsClass( classType, BASE_CLASS ) )
				return true;

			RegistrationHelper.LogErrorMessage( applicationPackageID, classType.Assembly.Location, "Registration of macro command " + classType.FullName + " class failed because it doesn't inherit from ELDENIA.ADK.UI.Macros.MacroCommand base class." );
			return false;
		}

		public void Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			// AttributeUsage allows only classes, so the provider is the decorated Type.
			Type classType = (Type) customAttributeProvider;
			
			string assemblyPath = RegistrationHelper.GetRelativeApplicationPath( classType.Assembly.Location );

			string className = classType.FullName;
			new MacroCommandElement( registry, m_ID, assemblyPath, className, applicationPackageID, revision );
		}

		public void Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
		}
		#endregion
	}
	#endregion
}
