/*
 * Reads license, support and version details for the product from the local machine registry once,
 * at construction, and exposes them as read-only properties. Init reads three subkeys of the same
 * versioned vendor key in a fixed order: support, then user info, then product versions. The
 * support pass must run first because its product ID feeds the serial number built in the user
 * info pass. Any value that is absent or cannot be read stays null.
 */
using System;
using Microsoft.Win32;
using System.IO;
using System.Security;

namespace ELDENIA
{
    public class ProductVersionInfo
    {
        public ProductVersionInfo()
        {
            // Every property is filled here, and the setters are private, so the values do not
            // change after construction.
            Init();
        }

        public string LicUser { get; private set; }
        public string LicCompany { get; private set; }
        public string LicSerialNumber { get; private set; }
        public string LicProductID { get; private set; }
        public string ProductVersion { get; private set; }
        public string PatchVersion { get; private set; }
        public string BuildVersion { get; private set; }

        public string BusinessPhone { get; private set; }
        public string SupportPhone { get; private set; }
        public string SupportUrl { get; private set; }
        public string SupportEmail { get; private set; }
        public string SupportFilePath { get; private set; }

        private void Init()
        {
            // The path is built from the Program Files folder and is not checked for existence, so
            // it is set even when the help file is absent.
            SupportFilePath = Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles), @"Fenlevio Software\RSCommon", "arenasupport.chm");
            // All three keys are paths under HKEY_LOCAL_MACHINE; Path.Combine joins them with
            // backslashes, which is also the registry path separator.
            string productKey = Path.Combine(@"Software\Fenlevio Software\Arena", "14.0");
            string userInfoKey = Path.Combine(@"Software\Fenlevio Software\Arena", "14.0", "UserInfo");
            string supportKey = Path.Combine(@"Software\Fenlevio Software\Arena", "14.0", "Support");

            // Carries the support key's ProductId from the first pass into the second; it stays
            // null if that key or value is missing, and the serial number is then left plain.
            string incKeyCommPart = null;

            // Each of the three passes has its own catch, so a failure in one leaves only its own
            // properties null and the later passes still run.
            try
            {
                object val;
                RegistryKey supportRK = Registry.LocalMachine.OpenSubKey(supportKey);
                if (supportRK != null)
                {
                    val = supportRK.GetValue("ProductId");
                    if (val != null)
                    {
                        incKeyCommPart = val.ToString();
                    }

                    val = supportRK.GetValue("VoiceLine1");
                    if (val != null)
                    {
                        BusinessPhone = val.ToString();
                    }

                    val = supportRK.GetValue("VoiceLine2");
                    if (val != null)
                    {
                        SupportPhone = val.ToString();
                    }

                    val = supportRK.GetValue("url");
                    if (val != null)
                    {
                        SupportUrl = val.ToString();
                    }

                    val = supportRK.GetValue("email");
                    if (val != null)
                    {
                        SupportEmail = val.ToString();
                    }
                }
            }
            catch (Exception)
            { 
            }

            try
            {
                object val;
                RegistryKey userInfoRK = Registry.LocalMachine.OpenSubKey(userInfoKey);
                if (userInfoRK != null)
                {
                    val = userInfoRK.GetValue("Name");
                    if (val != null)
                    {
                        LicUser = val.ToString();
                    }

                    val = userInfoRK.GetValue("Company");
                    if (val != null)
                    {
                        LicCompany = val.ToString();
                    }

                    val = userInfoRK.GetValue("SerialNum");
                    if (val != null)
                    {
                        string serialNo = val.ToString();
                        // Worked example: SerialNum ABCD1234 and ProductId XYZW99 give
                        // incKeyCommPart XYZW, LicProductID ABCD and LicSerialNumber
                        // ABCD1234-XYZW; a ProductId or serial of three or fewer characters is
                        // used whole.
                        if (incKeyCommPart != null && incKeyCommPart.Length > 3)
                            incKeyCommPart = incKeyCommPart.Substring(0, 4);
                        LicProductID = (serialNo.Length > 3) ? serialNo.Substring(0, 4) : serialNo;
                        LicSerialNumber = incKeyCommPart != null ? string.Format("{0}-{1}", serialNo, incKeyCommPart) : serialNo;
                    }
                }
            }
            catch (Exception)
            {               
            }

            try
            {
                object val;
                RegistryKey productRK = Registry.LocalMachine.OpenSubKey(productKey);
                if (productRK != null)
                {
                    // Takes the first subkey name, in the order the registry returns them, that
                    // starts with the version text; with several matches only that one is used.
                    string[] ssk = productRK.GetSubKeyNames();
                    if (ssk != null)
                    {
                        string prod = "14.0";
                        foreach (string s in ssk)
                        {
                            if (s.StartsWith(prod))
                            {
                                ProductVersion = s;
                                RegistryKey curVerRK = productRK.OpenSubKey(s);
                                // The build and patch numbers come from the same matched subkey;
                                // either may be missing, and that property then stays null.
                                val = curVerRK.GetValue("BuildNumber");
                                if (val != null)
                                {
                                    BuildVersion = val.ToString();
                                }
                                val = curVerRK.GetValue("PatchNumber");
                                if (val != null)
                                {
                                    PatchVersion = val.ToString();
                                }
                                break;
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {            
            }

        }
    }
}
