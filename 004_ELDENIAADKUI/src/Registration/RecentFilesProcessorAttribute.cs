using System;
using System.Reflection;
using ELDENIA.ADK.UI.MenuItems;
using ELDENIA.ADK.UI.Registration.Elements;
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// RecentFilesProcessorAttribute class designates that class is recently used files processor.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class RecentFilesProcessorAttribute : Attribute, IRegisterable
	{



		/// <summary>
		/// Constructor
		/// </summary>
		public RecentFilesProcessorAttribute()
		{
		}

		#region IRegisterable Members

		/// <summary>
		/// Attribute verification method
		/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="packageID">PackageID</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		/// <returns>True if attribute is verified.</returns>
		bool IRegisterable.Verify(Registry registry, string packageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// Any class is accepted, with no base type or interface required.
			return true;
		}

		/// <summary>
		/// Attribute registration method
	/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="revision">Registration revision.</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			//registration in all cases whether default package or package
			Type t = (Type)customAttributeProvider;
			// The assembly path is stored relative to the application.
			string assembly = RegistrationHelper.GetRelativeApplicationPath(t.Assembly.Location);
			string className = t.FullName;
			// Revision is not passed on, unlike the other registrations.
			new RecentFilesProcessorElement(registry, assembly, className, applicationPackageID);
		}

		/// <summary>
		/// Attribute unregistration method
		/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="revision">Registration revision.</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		#endregion
	}
}
