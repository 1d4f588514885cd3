/*
 * Registers a class as a state, optionally paired with a custom editor. Verify uses
 * ReflectionHelper to check that the decorated class inherits StateBase, and otherwise logs an
 * error and returns false. Register writes a StateElement named after the class's simple name,
 * together with the editor's assembly path and class name. Both of these are null when no editor
 * was given.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// State Class
	/// Use this class to enabled many possible states a DOD may experience.
	/// </summary>
	[AttributeUsage( AttributeTargets.Class)]
	public class StateAttribute : System.Attribute, IRegisterable
	{
		#region Private Properties
		private const string BASE_CLASS = "ELDENIA.ADK.UI.States.StateBase";
		private Type m_CustomEditor = null;
		private string m_CustomEditorClass = null;
		private string m_CustomEditorAssembly = null;
		#endregion

		#region Constructor
		public StateAttribute()
		{
			m_CustomEditor = null;
			m_CustomEditorClass = null;
			m_CustomEditorAssembly = null;
		}

		/// <summary>
		/// The editor's relative assembly path and full class name are computed here, when the
		/// attribute is constructed, not in Register. A null Type leaves both null, as the
		/// parameterless constructor does.
		/// </summary>
		public StateAttribute( Type CustomEditor )
		{
			m_CustomEditor = CustomEditor;
			if (m_CustomEditor != null)
			{
				m_CustomEditorAssembly = RegistrationHelper.GetRelativeApplicationPath(m_CustomEditor.Assembly.Location);
				m_CustomEditorClass = m_CustomEditor.FullName;
			}
		}

		/// <summary>
		/// The editor class and assembly are stored exactly as given, with no conversion to a
		/// relative path, and CustomEditor stays null.
		/// </summary>
		public StateAttribute( string customEditorClass, string customEditorAssembly )
		{
			m_CustomEditor = null;
			m_CustomEditorClass = customEditorClass;
			m_CustomEditorAssembly = customEditorAssembly;
		}
		#endregion

		#region Properties
		public Type CustomEditor
		{
			get{ return m_CustomEditor; }
		}
		public string CustomEditorClass
		{
			get{ return m_CustomEditorClass; }
		}
		public string CustomEditorAssembly
		{
			get{ return m_CustomEditorAssembly; }
		}
		#endregion

		#region IRegisterable Implementation
		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			//validate that the assigned class inherits from StateBase
			Type classType = (Type) customAttributeProvider;
			if( ReflectionHelper.InheritsClass( classType, BASE_CLASS ) )
				return true;

			RegistrationHelper.LogErrorMessage( applicationPackageID, classType.Assembly.Location, "Registration of " + classType.FullName + " class failed because it doesn't inherit from ELDENIA.ADK.UI.States.StateBase base class." );
			return false;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			Type classType = (Type) customAttributeProvider;

			// Name omits the namespace, so a class Foo.States.Idle is registered as "Idle". Two
			// states with the same simple name therefore get the same name.
			string name = classType.Name;

			new StateElement( registry, applicationPackageID, name, m_CustomEditorAssembly, m_CustomEditorClass, null, revision );
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
		}
		#endregion
	}
}
