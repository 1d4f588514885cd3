/*
 * Assembly-level attribute, repeatable, that declares a mode by id and display name and can mark
 * it as the default mode. Verify accepts every use, and Register writes one mode entry per
 * attribute, with the default flag written as text.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	[AttributeUsage( (AttributeTargets.Assembly), AllowMultiple=true )]
	public class ModeAttribute : System.Attribute, IRegisterable
	{
		/// <summary>
		/// Modes declared without a flag are not the default.
		/// </summary>
		public ModeAttribute( string id, string name)
		{
			m_IsDefault	= false;
			m_ID		= id;
			m_Name		= name;
		}
		public ModeAttribute( string id, string name, bool isDefault)
		{
			m_IsDefault	= isDefault;
			m_ID		= id;
			m_Name		= name;
		}

		#region Public Properties

		public bool IsDefault
		{
			get { return m_IsDefault; }
		}

		public string ID
		{
			get { return m_ID; }
		}

		public string Name
		{
			get { return m_Name; }
		}

		#endregion

		#region IRegisterable Member

		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			return true;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// The flag is written as bool.ToString(), so it is stored as "True" or "False".
			ModeElement modeElement = new ModeElement(registry, applicationPackageID, m_ID, m_Name, m_IsDefault.ToString(), revision);
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{ }

		#endregion

		#region Data Members

		private bool m_IsDefault;
		private string m_ID;
		private string m_Name;

		#endregion
	}
}
