/*
 * Holds the result of querying one serial number and product key: the status code from the web
 * service plus product and install details. The detail property setters take effect only when the
 * status is Success, so a failed record keeps empty strings and zero counts whatever the caller
 * assigns. StatusMessage turns the code into text through ActivationWebService.
 */
using System;
using TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws;
using TorvaZa.SolviTo.ExceptionManagement;

namespace TorvaZa.SolviTo.FTACore
{
    class QueryOutRecord
    {
        private string serialNumber;
        private string productKey;
        private ehDataCodes statusCode;
        private string productDesc;
        private string revision;
        private eLicenseType licenseType;
        private int totalInstalls;
        private int usedInstalls;
        private int availableInstalls;
        private int recordID;

        /// <summary>
        /// Every detail starts empty, zero or Unknown, which is what a failed record reports.
        /// </summary>
        public QueryOutRecord(int recordID, string serialNumber, string productKey, ehDataCodes statusCode)
        {
            this.serialNumber = serialNumber;
            this.productKey = productKey;
            this.statusCode = statusCode;
            this.recordID = recordID;

            this.productDesc = string.Empty;
            this.revision = string.Empty;
            this.licenseType = eLicenseType.Unknown;
            this.totalInstalls = 0;
            this.usedInstalls = 0;
            this.availableInstalls = 0;
        }

        public string SerialNumber { get { return serialNumber; } }
        public string ProductKey { get { return productKey; } }
        public int RecordID { get { return recordID; } }

        public string ProductDesc
        {
            get { return productDesc; }
            set
            {
                // Silently ignored unless Success; the status comes only from the constructor, so
                // a failed record can never be filled in later.
                if (this.Success)
                    this.productDesc = value;
            }
        }

        public string Revision
        {
            get { return revision; }
            set
            {
                if (this.Success)
                    this.revision = value;
            }
        }

        public int TotalInstalls
        {
            get { return totalInstalls; }
            set
            {
                if (this.Success)
                    this.totalInstalls = value;
            }
        }

        public int UsedInstalls
        {
            get { return usedInstalls; }
            set
            {
                if (this.Success)
                    this.usedInstalls = value;
            }
        }

        public int AvailableInstalls
        {
            get { return availableInstalls; }
            set
            {
                if (this.Success)
                    this.availableInstalls = value;
            }
        }

        /// <summary>
        /// Matches NODELOCKED, NODE-LOCKED or CONCURRENT in any case; null or any other text leaves
        /// Unknown. Unlike the property setters, this works whatever the status.
        /// </summary>
        public void SetLicenseType(string lt)
        {
            this.licenseType = eLicenseType.Unknown;
            try
            {
                if (lt != null)
                {
                    if (lt.ToUpper().CompareTo("NODELOCKED") == 0)
                        this.licenseType = eLicenseType.NodeLocked;

                    else if (lt.ToUpper().CompareTo("NODE-LOCKED") == 0)
                        this.licenseType = eLicenseType.NodeLocked;

                    else if (lt.ToUpper().CompareTo("CONCURRENT") == 0)
                        this.licenseType = eLicenseType.Concurrent;
                }
            }
            catch(Exception t)
            {
                // Any exception is handed to ExceptionManager.SwallowException instead of
                // propagating, and the type stays Unknown.
                ExceptionManager.SwallowException(t);
            }
        }

        public string StatusMessage { get { return ActivationWebService.StringForDataError(this.statusCode); } }
        public eLicenseType LicenseType { get { return licenseType; } }

        public bool Success { get { return ehDataCodes.Success == this.statusCode; } }
    }
}
