using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;
using System.IO;
using System.Security.Cryptography;
using System.ComponentModel.Design;
using System.Reflection.Emit;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Provides support for design time and standalone run time license checking.
	/// </summary>
	class LANROREXLicenseProvider:LicFileLicenseProvider
	{
		/// <remarks>
		/// Constructor.
		/// </remarks>
		public LANROREXLicenseProvider()
		{}

		/// <remarks>
		/// Key validation routine.
		/// </remarks>
		protected override bool IsKeyValid(string key, Type type)
		{
			// A null key is rejected, for example when the .lic file is empty and ReadLine returns
			// null.
			if (key==null)
				return false;
			// A valid key must begin with "<full type name> is a licensed component."; any text
			// may follow it.
			return key.StartsWith(string.Format("{0} is a licensed component.",type.FullName));
		}

		/// <summary>
		/// Gets the License object for the chart which contains the license information
		/// on the chart. If this is a runtime based license (where adding a chart object to
		/// a form does not include a license entry in the .resx file for the object, then
		/// we prompt the user with an evaluation message box dialog.)
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type,
			object instance, bool allowExceptions)
		{
			LANROREXLicense license = null;
			try
			{
				if (context!=null)
				{
					// At run time any saved key, including none, yields a license object; the key
					// is checked only at design time.
					if (context.UsageMode == LicenseUsageMode.Runtime)
					{
						string key = context.GetSavedLicenseKey(type, null);
						license = new LANROREXLicense(this, key);
					}
					else if (context.UsageMode == LicenseUsageMode.Designtime)
					{
						// Prefers the assembly path reported by the designer's type-resolution
						// service, falling back to the module's own file.
						string path  = null;
						if (context != null)
						{
							ITypeResolutionService reference= (ITypeResolutionService)context.GetService(typeof(ITypeResolutionService));
							if (reference != null)
								path = reference.GetPathOfAssembly(type.Assembly.GetName());
						}
						if (path == null)
							path = type.Module.FullyQualifiedName;
						string directory = Path.GetDirectoryName(path);
						// The .lic file must sit in the assembly's folder and be named after the
						// full type name, as "<Namespace.Type>.lic".
						string licfile = directory + "\\" + type.FullName + ".lic";
						if (File.Exists(licfile))
						{
							Stream license_stream = new FileStream(licfile, FileMode.Open, FileAccess.Read, FileShare.Read);
							StreamReader license_streamReader = new StreamReader(license_stream);
							// Only the first line of the file is checked.
							string license_text = license_streamReader.ReadLine();
							license_streamReader.Close();
							if (IsKeyValid(license_text, type))
								license = new LANROREXLicense(this, license_text);
						}
						// Saving the key in the design-time context makes it available later as
						// the run-time saved key.
						if (license != null)
							context.SetSavedLicenseKey(type, license.LicenseKey);
					}
				}
			}
			catch (Exception)
			{}

			// Null is returned for a missing or invalid license and for any error, whatever
			// allowExceptions says.
			return license;
		}
	}
}
