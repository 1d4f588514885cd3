/*
 * Holds one activation request, keyed by serial, product key and host id, along with fields for
 * the result of that request. ActRequestList finds requests by matching all three keys without
 * regard to case. A 10-character product key gets a hyphen after its fifth character, both when a
 * request is built and when one is searched for. So "ABCDEFGHIJ" and "ABCDE-FGHIJ" match.
 */
using System;
using System.Collections.Generic;

namespace TorvaZa.SolviTo.FTACore
{
    public class ActRequest
    {
        public string serial = "";
        public string productKey = "";
        private string hostIDString; // This stores the string provided by the client by the calling code calling the HV3 later SDK
        /// <summary>
        /// If a HostIDInfo has been set, its HostID takes precedence over the raw string. After the
        /// parameterless constructor, both are null, so this returns null.
        /// </summary>
        public string hostid
        {
            get
            {
                if (hostIDInfo == null)
                    return hostIDString;
                else
                    return hostIDInfo.HostID;
            }
        }
        private HostIDInfo hostIDInfo; // This stores an HostIDInfo object, which contains the newer string with all HostIDs as well as the preferred HostID (for displaying to the customer)
        public HostIDInfo HostID
        {
            get
            {
                return hostIDInfo;
            }
            set
            {
                hostIDInfo = value;
            }
        }
        
        public int numberRequest = 1;
        public int numberAvail;
        public int numberUsed;
        public eLicenseType type = eLicenseType.Unknown;
        public string licenseText = "";
        public string filename = "";
        public string productDesc;
        public string queryErrorMessage;
        public eActReqSuccess success = eActReqSuccess.NotAttempted;

        public ActRequest()
        {
            serial = "";
            productKey = "";
            numberRequest = 1;
            type = eLicenseType.Unknown;
            licenseText = "";
            filename = "";
            success = eActReqSuccess.NotAttempted;
        }
        /// <summary>
        /// Normalises a 10-character key, for example "ABCDEFGHIJ" becomes "ABCDE-FGHIJ". Keys of
        /// any other length are kept as given. A null _productKey throws NullReferenceException at
        /// the Length check.
        /// </summary>
        public ActRequest(string _serial, string _productKey, string hostIDString)
        {
            serial = _serial;

            if (_productKey.Length == 10)
                productKey = _productKey.Insert(5, "-");
            else
                productKey = _productKey;

            this.hostIDString = hostIDString;
           
            numberRequest = 1;
            type = eLicenseType.Unknown;
            licenseText = "";
            filename = "";
            success = eActReqSuccess.NotAttempted;
        }
        /// <summary>
        /// The chained call reads hostIDInfo.HostID before this body runs, so hostIDInfo must not
        /// be null. Once the object is stored, hostid reads from it instead of the copied string.
        /// </summary>
        public ActRequest(string serial, string productKey, HostIDInfo hostIDInfo) : this(serial, productKey, hostIDInfo.HostID)
        {
            this.HostID = hostIDInfo;
        }

        public string TypeAsLocalizedString
        {
            get
            {
                // Only Concurrent and NodeLocked have their own text; Unknown and any other value
                // share the fallback string.
                switch (type)
                {
                    case eLicenseType.Concurrent: return CoreStrings.ActTypeConcurrent;
                    case eLicenseType.NodeLocked: return CoreStrings.ActTypeNodeLocked;
                    default: return CoreStrings.ActTypeUnknown;
                }
            }
        }
    }

    public class ActRequestList : List<ActRequest>
    {
        public ActRequest Find(ActRequest value)
        {
            // A null request yields null instead of throwing.
            if (value == null) return null;
            return Find(value.serial, value.productKey, value.hostid);
        }
        /// <summary>
        /// Returns the first stored request whose serial, product key and host id all equal the
        /// arguments after ToLower, or null if none does. An empty list returns null without
        /// touching the arguments. Otherwise, every argument and every stored request's three keys
        /// must be non-null.
        /// </summary>
        public ActRequest Find(string serial, string productKey, string hostid)
        {
            // Parameter validation omitted. Call by FTAppManager (and others) is in
            // the body of a foreach statement iterating over a non-empty collection. 

            foreach (ActRequest req in this) 
            {
                string myProductKey;
                // Normalises the search key the same way the constructor does, so a 10-character
                // key matches a stored hyphenated one. The result is the same on every pass.
                if (productKey.Length == 10)
                    myProductKey = productKey.Insert(5, "-");
                else
                    myProductKey = productKey;

                if (req.serial.ToLower() == serial.ToLower() &&
                    req.productKey.ToLower() == myProductKey.ToLower() &&
                    req.hostid.ToLower() == hostid.ToLower())
                    return req;
            }
            return null;
        }
    }
}
