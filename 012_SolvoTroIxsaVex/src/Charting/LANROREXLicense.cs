using System.ComponentModel;
using System.Windows.Forms;
using System.Security.Cryptography;
using System.ComponentModel.Design;
using System.Reflection.Emit;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// LANROREXLicense derives from License class and manages licensed and unlicensed states
	/// for run time use of the chart.
	/// </summary>
	class LANROREXLicense:License
	{
		/// <summary>
		/// Starts false; GetLicense in LANROREXLicenseProvider never changes it.
		/// </summary>
		protected bool propIsDemoMode = false;

		/// <summary>
		/// Specifies if the license is in demo mode or not.
		/// </summary>
		[DefaultValue(false),Browsable(false)] 
		public bool IsDemoMode
		{
			get
			{
				return propIsDemoMode;
			}
			set
			{
				propIsDemoMode = value;
			}
		}
	
		protected LANROREXLicenseProvider licenseProvider;
		/// <summary>
		/// At run time this is whatever key the context saved, which can be null when none was
		/// saved. Code reading LicenseKey has to handle null.
		/// </summary>
		protected string licenseKey;

		/// <remarks>
		/// Constructs the LANROREXLicense object.
		/// </remarks>
		public LANROREXLicense(LANROREXLicenseProvider owner, string key)
		{
			licenseProvider = owner;
			licenseKey = key;
		}

		/// <summary>
		/// The license key; hidden system use internal only.
		/// </summary>
		public override string LicenseKey 
		{
			get 
			{
				return licenseKey;
			}
		}
    
		/// <remarks>
		/// Dispose.
		/// </remarks>
		public override void Dispose() 
		{
		}
	}
}
