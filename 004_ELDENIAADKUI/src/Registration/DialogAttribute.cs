/*
 * Marks a class as a dialog of a given DialogType and records it in the registry. Register reads
 * the decorated class from the attribute provider and derives an application-relative assembly
 * path and the full class name. It writes these into a DialogElement together with the dialog ID,
 * type name, icon ID, order and revision. Verify accepts every class.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Macros;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	#region Dialog Attribute
	/// <summary>
	/// Dialog Class
	/// Use this class to enable which class are handled by the registry system
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class DialogAttribute : System.Attribute, IRegisterable
	{
		#region Private Properties
		private string m_DialogID = null;
		private DialogType m_Type;
		private string m_IconID = null;
		private int m_Order;
		#endregion

		#region Constructor
		/// <summary>
		/// Without an icon and order, the icon ID stays null and the order is -1, which Register
		/// writes as the text "-1".
		/// </summary>
		public DialogAttribute( string dialogID, DialogType type )
		{
			m_DialogID	= dialogID;
			m_Type		= type;
			m_IconID	= null;
			m_Order		= -1;
		}

		public DialogAttribute( string dialogID, DialogType type, string iconID, int itemOrder )
		{
			m_DialogID	= dialogID;
			m_Type		= type;
			m_IconID	= iconID;
			m_Order		= itemOrder;
		}
		#endregion

		#region Properties
		public string ID
		{
			get{ return m_DialogID; }
		}

		public DialogType Type
		{
			get{ return m_Type; }
		}
		#endregion

		#region IRegisterable Implementation
		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			return true;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			// AttributeUsage allows only classes, so the provider is the decorated Type.
			Type classType = (Type) customAttributeProvider;
			
			string assemblyPath = RegistrationHelper.GetRelativeApplicationPath( classType.Assembly.Location );

			string className = classType.FullName;
			// m_Type.ToString() stores the enum member's name rather than its number.
			new DialogElement( registry, applicationPackageID, m_DialogID, m_Type.ToString(), assemblyPath, className, m_IconID, m_Order.ToString(), revision );
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
		}
		#endregion
	}
	#endregion
}
