/*
 * Plain result records for an activation: ActivateOutError holds one failed request,
 * ActivateOutLicense holds one produced license, and ActivateOutData pairs the arrays of both.
 * Values are set only through the constructors and exposed read-only. Arrays keep the same
 * references the caller passed, so later changes to those arrays show through.
 */
using System;
using TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// One activation request that failed, holding the hosts, servers, serial, key and install
    /// count that were requested, plus the error message.
    /// </summary>
    class ActivateOutError
    {
        private string[] hostIDArray;
        private string[] serverNameArray;
        private string serialNumber;
        private string productKey;
        private int recordID;

        private int installsRequested;
        private string errorMsg;

        public ActivateOutError(int recordID, string[] hostIDArray, string[] serverNameArray, string serialNumber, string productKey, int installsRequested, string errorMsg)
        {
            this.hostIDArray = hostIDArray;
            this.serverNameArray = serverNameArray;
            this.serialNumber = serialNumber;
            this.productKey = productKey;
            this.installsRequested = installsRequested;
            this.errorMsg = errorMsg;
            this.recordID = recordID;
        }

        public string[] HostIDArray { get { return hostIDArray; } }
        public string[] ServerNameArray { get { return serverNameArray; } }
        public string SerialNumber { get { return serialNumber; } }
        public string ProductKey { get { return productKey; } }
        public int InstallsRequested { get { return installsRequested; } }
        public string ErrorMsg { get { return errorMsg; } }
    }

    /// <summary>
    /// One generated license ready to save: the host it belongs to, its type, its file name and its
    /// full text.
    /// </summary>
    class ActivateOutLicense
    {
        private string hostID;
        private eLicenseType licenseType;
        private string fileName;
        private string licenseText;

        public ActivateOutLicense(string hostID, ehLicLicenseTypes ehLicenseType, string fileName, string licenseText)
        {
            this.hostID = hostID;
            this.fileName = fileName;
            this.licenseText = licenseText;

            // Convert the continuum webservice license type into an eLicenseType.  These should always be matched up.
            switch (ehLicenseType)
            {
                case ehLicLicenseTypes.NodeLocked:
                    this.licenseType = eLicenseType.NodeLocked;
                    break;

                case ehLicLicenseTypes.Concurrent:
                    this.licenseType = eLicenseType.Concurrent;
                    break;

                // Any service type other than NodeLocked or Concurrent becomes Unknown instead of
                // throwing, so an unexpected value still builds a record.
                default:
                    this.licenseType = eLicenseType.Unknown;
                    break;
            }


        }

        public string HostID { get { return hostID; } }
        public eLicenseType LicenseType { get { return licenseType; } }
        public string FileName { get { return fileName; } }

        public string LicenseText { get { return licenseText; } }
    }

    /// <summary>
    /// Holds the error and license arrays from one activation call; nothing here checks either
    /// array for null or emptiness.
    /// </summary>
    class ActivateOutData
    {
        private ActivateOutError[] errorArray;
        private ActivateOutLicense[] licenseArray;

        public ActivateOutData(ActivateOutError[] errorArray, ActivateOutLicense[] licenseArray)
        {
            this.errorArray = errorArray;
            this.licenseArray = licenseArray;
        }

        public ActivateOutError[] ErrorArray { get { return errorArray; } }
        public ActivateOutLicense[] LicenseArray { get { return licenseArray; } }
    }
}
