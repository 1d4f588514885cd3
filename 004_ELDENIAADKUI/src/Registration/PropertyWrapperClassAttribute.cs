/*
 * Registers a class as the property editor for one or more data classes, with one attribute per
 * data class name. Verify uses ReflectionHelper to check that the class implements the
 * IPropertyEditor interface named in BASE_CLASS, and logs an error and returns false when it does
 * not. Register supplies the data class name, the editor's full class name, its relative assembly
 * path and the revision, leaving the other element fields null.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	#region PropertyWrapperClass Attribute
	/// <summary>
	/// PropertyWrapperClass Class
	/// Use this class to enable which class are handled by the registry system
	/// </summary>
	[AttributeUsage( AttributeTargets.Class, AllowMultiple = true )]
	public class PropertyWrapperClassAttribute : System.Attribute, IRegisterable
	{
		#region Private Properties
		/// <summary>
		/// Despite the name, this holds an interface name and is checked with ImplementsInterface,
		/// not InheritsClass.
		/// </summary>
		private const string BASE_CLASS = "ELDENIA.ADK.UI.BusinessClasses.IPropertyEditor";
		private string m_DataClassName = null;
		#endregion

		#region Constructor
		public PropertyWrapperClassAttribute( string dataClassName )
		{
			m_DataClassName = dataClassName;
		}
		#endregion

		#region Properties
		public string DataClassName
		{
			get{ return m_DataClassName; }
		}
		#endregion

		#region IRegisterable Implementation
		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			//validate that the assigned class implements IPropertyEditor interface
			Type classType = (Type) customAttributeProvider;
			if( ReflectionHelper.ImplementsInterface( classType, BASE_CLASS ) )
				return true;

			RegistrationHelper.LogErrorMessage( applicationPackageID, classType.Assembly.Location, "Registration of " + classType.FullName + " class failed because it doesn't implement ELDENIA.ADK.UI.BusinessClasses.IPropertyEditor interface." );
			return false;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			Type classType = (Type) customAttributeProvider;
			
			string assemblyPath = RegistrationHelper.GetRelativeApplicationPath( classType.Assembly.Location );

			string className = classType.FullName;

			// With two attributes on one class, say for data classes A and B, this runs twice and
			// writes two elements that point to the same editor.
			new DataClassElement( registry, applicationPackageID, m_DataClassName, null, null, className, assemblyPath, null, revision );
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
		}
		#endregion
	}
	#endregion
}
