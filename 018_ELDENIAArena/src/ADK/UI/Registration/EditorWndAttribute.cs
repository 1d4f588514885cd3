using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Registers an editor window class as the editor of a data class: the editor window service opens
	/// it for that data class. enableState is the expression that allows opening it; shared tells
	/// whether one window serves several objects; defaultRestrictions names the modes in which it is
	/// the default editor.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class EditorWndAttribute : System.Attribute, IRegisterable
	{
		private string m_ID;
		private string m_DataClass;
		private string m_EnableState;
		private bool m_Shared;
		private string[] m_DefaultRestrictions;

		public EditorWndAttribute(string id, string dataClass, string enableState, bool shared)
			: this(id, dataClass, enableState, shared, null)
		{
		}

		public EditorWndAttribute(string id, string dataClass, string enableState, bool shared, string[] defaultRestrictions)
		{
			m_ID = id;
			m_DataClass = dataClass;
			m_EnableState = enableState;
			m_Shared = shared;
			m_DefaultRestrictions = defaultRestrictions;
		}

		public string ID
		{
			get { return m_ID; }
		}

		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			return true;
		}

		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			Type classType = (Type)customAttributeProvider;
			string assemblyPath = RegistrationHelper.GetRelativeApplicationPath(classType.Assembly.Location);
			string restrictions = m_DefaultRestrictions == null ? null : string.Join(";", m_DefaultRestrictions);
			new EditorWindowElement(registry, applicationPackageID, m_ID, classType.FullName, assemblyPath, m_DataClass,
				m_EnableState, bool.TrueString, m_Shared.ToString(), restrictions, revision);
		}

		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}
	}
}
