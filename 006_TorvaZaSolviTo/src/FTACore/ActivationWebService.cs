/*
 * Wraps a licensing web service proxy in a session protocol. Challenge encrypts 32 random bytes
 * under the server's RSA key, expects the same bytes back encrypted under the client's key, and
 * keeps the decrypted session GUID. Callers queue query or activation records with the Begin and
 * Append methods and send them with CompleteQuery or CompleteActivate, while Rehost sends a whole
 * list in one call. Each of these three challenges first when no session exists, and retries once
 * after a new challenge if the service reports the session invalid or inactive. PrepareHeader runs
 * before every service call, and CompleteActivate stores the acknowledgement GUID that Acknowledge
 * later sends back.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using System.IO;
using System.Reflection;
using System.Collections;
using System.Collections.Specialized;

using TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws;
using TorvaZa.SolviTo.ExceptionManagement;

//--------------------------------------------------------------------

namespace TorvaZa.SolviTo.FTACore
{
    //----------------------------------------------------------------
	/// <summary>
	///	Calls the Licensing web service.
	///
	///	Works the following way:
	///	 1.	Challenge()	is called to challenge the license web server, get
	///		a sessionGUID that will be passed to subsequent web service messages,
	///		and establish if the client is authorized to call the web service at all.
	///
	///	 2.	Next, bulk calls to the web service can be made via sequences of appended
	///		licenses and a commitment function, CompleteActivate().  In this mode of 
	///		operation, multiple sessions with the web service in succession are supported.
	///
	///	 3. Finally, you must call Acknowledge() to close the web service session 
	///		with the license server.
	/// </summary>

	internal class ActivationWebService
	{
        /// <summary>
        /// Class-wide switch that GetSoapTraceUrl checks together with the user preference; both
        /// must be true before the service URL is redirected.
        /// </summary>
        private static bool _soapTrace = true;

        /// <summary>
        /// Sent in every request header by PrepareHeader. Challenge treats a
        /// CommsVersionUpdateRecommended reply as success plus an advisory, while
        /// CommsVersionUpdateRequired is thrown as an error.
        /// </summary>
        private const string commsVersion = "00.00.04";

        /*
         * Cryptographic keys.
         *
         * serverPublicKey - An RSA public key that is used by the client to encrypt data that will
         *		be decrypted by the license server.
         *
         * clientPublicKey - The public part of the client RSA key pair.
		 */

        private const string serverPublicKey = "<RSAKeyValue><Modulus>3LWsu+m915yYHu+Vex8l63"
			+"ivPgi9KVOEq+LKGcfMU+iiVg1nqTwSZYsJRqFk8PafL4pQR2/Q/3rHyp/gjI+f6bsuFSt2c0"
			+"A5mwJUfLNAsWmAnGpfoImdvQPwSaInoXmRlU2CO4TkatzbyR+0vuhcXw+VVktPINM1ZtbCyx"
			+"1egus=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>";

        private const string clientPublicKey = "<RSAKeyValue><Modulus>wVoDnVqN7eAiDzsV5Ks5MQ0lCS"
			+"wyZhhg+hzln4z6fsDO4wT4jVX3IlO4T+CMk5QtC5H3mYVITJBbHdAnHxHnPs48b8aiOaS5YP+WytCTVGu2mc"
			+"DkFAIJGfF4ZuuT7r5gsDEn0lC6QhiG9tzZgZtNjA1m4OFQby7HYPmPcpXDocE=</Modulus>"
			+"<Exponent>AQAB</Exponent></RSAKeyValue>";

		/// <summary>
		/// Generated service proxy, created once in the constructor and used for every call in this
		/// class.
		/// </summary>
		private TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws.LicensingWebService ws;

		/// <summary>
		/// The one header instance shared by all calls. PrepareHeader overwrites its fields and
		/// reattaches it to the proxy before each request, so every request carries a fresh
		/// timestamp and password MAC.
		/// </summary>
		private clsRequestHeader hdr;

        /// <summary>
        /// Messages that do not stop a call, for example the comms-version update advice, kept for
        /// the caller to read after a session.
        /// </summary>
        private StringCollection advisories;
        /// <summary>
        /// Returns the live collection itself, so advisories added by later calls show up in a
        /// reference the caller already holds.
        /// </summary>
        public StringCollection Advisories
		{
			get { return advisories; }
		}

        private void AddAdvisory(string advisory)
		{
			// Deduplicates by exact string equality, so repeated challenges that give the same
			// advice record and trace it only once.
			if (!advisories.Contains(advisory))
			{
                Tracer.TraceCritical("Advisory: {0}", advisory);
				advisories.Add(advisory);
			}
		}

		/// <summary>
		/// Five parts that RecreateClientPublicPrivateKey decodes with BuildKeyPart and joins in
		/// order (1 to 5) into the client RSA key XML used to decrypt the server's replies.
		/// </summary>
		private int[] clientPPKey1 = new int[] { /* placeholder */ };

		private int[] clientPPKey2 = new int[] { /* placeholder */ };

		private int[] clientPPKey3 = new int[] { /* placeholder */ };

		private int[] clientPPKey4 = new int[] { /* placeholder */ };

		private int[] clientPPKey5 = new int[] { /* placeholder */ };

		/// <summary>
		/// Two parts that RecreatePassword decodes and joins into the password text that
		/// HashedPassword MACs for every request header.
		/// </summary>
		private int[] clientPwd1 = new int[] { /* placeholder */ };

		private int[] clientPwd2 = new int[] { /* placeholder */ };

        // This is the XOR key that is used to decrypt the above keys.

		private int[] XORKey = new int[] { /* placeholder */ };

		#region Construction and Helpers

		/// <summary>
		/// Leaves sessionGUID null so that the first CompleteQuery, CompleteActivate or Rehost runs
		/// Challenge before talking to the service.
		/// </summary>
		public ActivationWebService(string addr)
		{
			ws = new LicensingWebService();
            ws.Url = addr;
            // Applied after the plain address is set so that, with tracing on, only the path of
            // the given address is kept.
            ws.Url = GetSoapTraceUrl(ws.Url);
			hdr = new clsRequestHeader();
			advisories = new StringCollection();
            sessionGUID = null;
		}

        /// <summary>
        /// When both _soapTrace and the UseSoapTrace preference are on, replaces scheme, host and
        /// port with a fixed local HTTP endpoint and keeps Uri.AbsolutePath. For example, a path of
        /// /svc/Licensing.asmx is kept unchanged; any query string is dropped because AbsolutePath
        /// excludes it. Otherwise the address is returned as given.
        /// </summary>
        private string GetSoapTraceUrl(string addr)
        {
            if(_soapTrace && Singleton<AppPreference>.SharedInstance.UseSoapTrace )
            {
                Uri uri = new Uri(addr);
                string soapTraceUri = "http://localhost:8080" + uri.AbsolutePath;
                return soapTraceUri;
            }

            return addr;
        }

		/// <summary>
		/// Every read makes new random bytes, so Challenge reads it once into a local and compares
		/// the server's echo against that same value.
		/// </summary>
		private string RandomData
		{
			get
			{
				// 32 bytes give a 44-character Base64 string (11 groups of 3 bytes, the last one
				// padded, at 4 characters each).
				byte[] rnd = new byte[32];
				RNGCryptoServiceProvider prng = new RNGCryptoServiceProvider();
				prng.GetBytes(rnd);
				return Convert.ToBase64String(rnd);			
			}
		}

		/// <summary>
		/// Input must be Base64. It is decoded back to raw bytes, encrypted with serverPublicKey
		/// using PKCS#1 v1.5 padding (fOAEP is false), and re-encoded as Base64 for the SOAP
		/// message.
		/// </summary>
		private string EncryptClientData(string data)
		{
			byte[] input = Convert.FromBase64String(data);
			RSACryptoServiceProvider rsa = new RSACryptoServiceProvider();
			rsa.FromXmlString(serverPublicKey);
			return Convert.ToBase64String(rsa.Encrypt(input, false));
		}

		/// <summary>
		/// Reverses EncryptClientData's direction with the client key pair. The decrypted bytes are
		/// re-encoded as Base64, so identical bytes give a string equal to the original RandomData
		/// value. Decrypt throws a CryptographicException when the data does not match the key.
		/// </summary>
		private string DecryptClientData(string data)
		{
			RSACryptoServiceProvider rsa = new RSACryptoServiceProvider();
			string sKey = RecreateClientPublicPrivateKey();
			rsa.FromXmlString(sKey);
			byte[] decrypted = rsa.Decrypt(Convert.FromBase64String(data), false);
			return Convert.ToBase64String(decrypted);
		}

		/// <summary>
		/// Uses the same key and padding as DecryptClientData, but reads the plaintext as ASCII
		/// text.
		/// </summary>
		private string DecryptSessionGUID(string data)
		{
			RSACryptoServiceProvider rsa = new RSACryptoServiceProvider();
			string sKey = RecreateClientPublicPrivateKey();
			rsa.FromXmlString(sKey);
			byte[] decrypted = rsa.Decrypt(Convert.FromBase64String(data), false);
            ASCIIEncoding encoding = new ASCIIEncoding();
            // Upper-casing gives the stored GUID one fixed case whatever case the server sent, and
            // it is passed back in that form on every later call.
            return encoding.GetString(decrypted).ToUpper();
		}

		/// <summary>
		/// Builds the password field of a request header: a Triple DES MAC of the decoded client
		/// password, keyed by digits taken from the timestamp's tick count. The 8-byte MAC comes
		/// back as a 12-character Base64 string.
		/// </summary>
		internal string HashedPassword(DateTime date)
		{
			ASCIIEncoding temp = new ASCIIEncoding();
			// Takes 16 digits starting at index 2, which needs a tick string of at least 18
			// digits. For example, 638400000012345678 gives "8400000012345678", and its 16 ASCII
			// bytes form a two-key Triple DES key.
			string sDateString = date.Ticks.ToString().Substring(2,16);
			byte[] BytesToMac = temp.GetBytes(sDateString);
			string sPassword = RecreatePassword();
			byte[] BytesToHash = temp.GetBytes(sPassword);
			MACTripleDES tripleDES = new MACTripleDES(BytesToMac); 
			byte[] result = tripleDES.ComputeHash(BytesToHash);
			string encoded = Convert.ToBase64String(result);
			return encoded;
		}

		/// <summary>
		/// Must run before each service call: it takes the time once and uses that same value for
		/// both dTimeStamp and the MAC key, so the two fields in one header always match.
		/// </summary>
		private void PrepareHeader()
		{
			hdr.sCommsVersion = commsVersion;
			hdr.dTimeStamp = System.DateTime.Now;
			hdr.sPassword = HashedPassword(hdr.dTimeStamp);
			ws.clsRequestHeaderValue = hdr;
			DumpHeader();
		}

		private void DumpHeader()
		{
		}

		private void DumpChallengeResponse(strChallengeResponse r)
		{
		}

		private void DumpQueryResponse(strActQueryResponse r)
		{
		}

		#endregion

		#region High Level API Methods

        //----------------------------------------------------------------
		/// <summary>
		/// Create an authenticated session for use in acquiring Licenses. Challenge()
		/// must be called before any transactions are computed using the OnlineActivation Server. 
		/// A "sessionGUID" is returned and stored in this class for internal use.
		/// </summary>

		private void Challenge()
		{
			// Read once, because each read of RandomData yields different bytes and the echo check
			// below needs this exact value.
			string rndData = RandomData;

			PrepareHeader();
			// The header is prepared before the request, so the challenge already carries the
			// version, timestamp and password MAC.
			strChallengeResponse resp = ws.Challenge(EncryptClientData(rndData));

			#region Examine status and data returned by the web service.

			DumpChallengeResponse(resp);

            // Only Success and CommsVersionUpdateRecommended continue. Any other code is turned
            // into a message by StringForChallengeError and thrown before the response data is
            // read.
            if((ehChallengeStatusCodes.Success != resp.hStatusCode) &&
                (ehChallengeStatusCodes.CommsVersionUpdateRecommended != resp.hStatusCode))
			{
				throw ExceptionManager.CreateException(StringForChallengeError(resp.hStatusCode), typeof(System.IO.InvalidDataException));
			}

            if (ehChallengeStatusCodes.CommsVersionUpdateRecommended == resp.hStatusCode)
			{
				AddAdvisory(CoreStrings.MSG_COMMSUPDATEADVISORY);
			}

			// Both null checks run before any decryption, so a missing field is reported as an
			// invalid response and not as a crypto error.
			if (resp.sClientRndData == null)
			{
				string msg = string.Format(CoreStrings.MSG_INVALIDRESPONSE,
					"Client challenge data block was null");

                throw ExceptionManager.CreateException(msg, typeof(System.IO.InvalidDataException));
            }

			if (resp.sSessionGUID == null )
			{
				string msg = string.Format(CoreStrings.MSG_INVALIDRESPONSE,
					"Session ID was null");

                throw ExceptionManager.CreateException(msg, typeof(System.IO.InvalidDataException));
			}
			
			// The server proves it holds the server private key by returning the same random bytes
			// encrypted to the client key. Any mismatch is an authentication failure, and
			// sessionGUID stays unchanged.
			if (DecryptClientData(resp.sClientRndData) != rndData)
            {
                throw ExceptionManager.CreateException(CoreStrings.MSG_AUTHENTICATEFAILURE, typeof(System.IO.InvalidDataException));
            }

			// Set last, only after every check above has passed, so a failed challenge never
			// leaves a half-validated session.
			sessionGUID = DecryptSessionGUID(resp.sSessionGUID);

			#endregion

        }

        //Throws exceptions if status code is anything but Success(0)
		public void Acknowledge(bool successFlag)
		{
            // Uses the session and the ackGUID left by the last CompleteActivate. This method
            // makes a single service call with no re-challenge, and any status except Success is
            // thrown with its mapped message.
            PrepareHeader();

            ehClientStatusCodes eFlag = (successFlag ? ehClientStatusCodes.Success : ehClientStatusCodes.Failure);
            ehActAcknowledgeStatusCodes wsStatus = ws.ActAcknowledge(sessionGUID, ackGUID, eFlag);

            // Now interpret the result.

            if (ehActAcknowledgeStatusCodes.Success != wsStatus)
            {
                throw new Exception(StringForAcknowledgeError(wsStatus));
            }
        }

        /// <summary>
        /// Must be called before AppendQuery, which inserts into this list. Calling it again
        /// discards any queued records.
        /// </summary>
        public void BeginQuery() 
        {
            queryInputArray = new ArrayList();
        }

        /// <summary>
        /// Queues one serial number and product key pair for the next CompleteQuery.
        /// </summary>
        public void AppendQuery(int recordID, string serialNumber, string productKey)
        {
            //Insert serialNum and prodKey into the list at position recordID
            strSerialNumProdKeyRecord newRecord = new strSerialNumProdKeyRecord();

            // The id is narrowed to a short for the service record.
            newRecord.hRecordId = (short)recordID;
            newRecord.sSerialNumber = serialNumber;
            newRecord.sProductKey = productKey;

            // ArrayList.Insert requires recordID to be no greater than the current count.
            // Appending ids 0, 1, 2 in order puts each record at the end, so the list position
            // equals the id.
            queryInputArray.Insert(recordID, newRecord);
        }

        /// <summary>
        /// Sends every queued query record in one call and returns one QueryOutRecord per detail
        /// entry in the response. Only general failures are thrown; each record's own outcome is
        /// carried in its status code.
        /// </summary>
        internal QueryOutRecord[] CompleteQuery()
        {
            if (sessionGUID == null)
            {
                Challenge();
            }

            // Converted once so that the retry below sends exactly the same records.
            strSerialNumProdKeyRecord[] inputArray = (strSerialNumProdKeyRecord[])queryInputArray.ToArray(typeof(strSerialNumProdKeyRecord));

            PrepareHeader();
            strActQueryResponse wsResponse = ws.ActQuery(sessionGUID, inputArray);

            DumpQueryResponse(wsResponse);

            // An expired or unknown session gets one new challenge and one resend. A second
            // failure of any kind falls through to the general status check and is thrown.
            if ((wsResponse.hGeneralStatusCode == ehActQueryStatusCodes.SessionGuidInvalid) ||
               (wsResponse.hGeneralStatusCode == ehActQueryStatusCodes.SessionGuidNotActive))
            {
                //Sessiontimed out
                Tracer.TraceCritical("ActivationWebService.CompleteQuery failed: Status={0}, retrying Challenge...", wsResponse.hGeneralStatusCode);

                Challenge();
                PrepareHeader();
                wsResponse = ws.ActQuery(sessionGUID, inputArray);

                DumpQueryResponse(wsResponse);
            }

            //Query's GeneralStatusCode only indicates success or general failures.
            //Specific failures need to be found within Data and Status codes of array results of the query.
            if (wsResponse.hGeneralStatusCode != ehActQueryStatusCodes.Success)
            {
                throw new Exception(StringForQueryError(wsResponse.hGeneralStatusCode));
            }

            // The i-th response detail is paired with the i-th queued input by position, so the
            // output keeps the caller's ids, serial numbers and keys next to the service's data.
            QueryOutRecord[] outputArray = new QueryOutRecord[wsResponse.aSerialNumLicCfgVerDetail.Length];
            for (int i = 0; i < wsResponse.aSerialNumLicCfgVerDetail.Length; ++i)
            {
                strSerialNumProdKeyRecord currentKeys = (strSerialNumProdKeyRecord)queryInputArray[i];
                QueryOutRecord newQueryRecord = new QueryOutRecord(currentKeys.hRecordId, currentKeys.sSerialNumber, 
                    currentKeys.sProductKey, wsResponse.aSerialNumLicCfgVerDetail[i].hStatusCode);

                newQueryRecord.ProductDesc = wsResponse.aSerialNumLicCfgVerDetail[i].sProductDesc;
                newQueryRecord.Revision = wsResponse.aSerialNumLicCfgVerDetail[i].sRevision;
                newQueryRecord.SetLicenseType(wsResponse.aSerialNumLicCfgVerDetail[i].sLicenseType);
                newQueryRecord.TotalInstalls = wsResponse.aSerialNumLicCfgVerDetail[i].hTotalInstalls;
                newQueryRecord.UsedInstalls = wsResponse.aSerialNumLicCfgVerDetail[i].hUsedLicCfgVerInstalls;
                newQueryRecord.AvailableInstalls = wsResponse.aSerialNumLicCfgVerDetail[i].hAvailableLicCfgVerInstalls;

                outputArray[i] = newQueryRecord;
            }

            return outputArray;
        }

        /// <summary>
        /// Must be called before AppendActivate. It replaces any records queued earlier.
        /// </summary>
        public void BeginActivate()
        {
            //Set up the list to store records in
            activateInputArray = new ArrayList();
        }

        /// <summary>
        /// Queues one activation request. hostIDArray and serverNameArray are stored as references,
        /// not copied.
        /// </summary>
        public void AppendActivate(int recordID, string[] hostIDArray, string[] serverNameArray, string serialNumber,
            string productKey, int installsRequested) 
        {
            //Insert hostID and serverName arrays, serialNum, prodKey, requestedInstalls into the list
            //at position recordID
            strActivationRecord newRecord = new strActivationRecord();
            newRecord.hRecordId = (short)recordID;
            newRecord.sHostId = hostIDArray;
            newRecord.sServerName = serverNameArray;
            newRecord.sSerialNumber = serialNumber;
            newRecord.sProductKey = productKey;
            // Requests above the short range are clamped, so 40000 becomes 32767. Values at or
            // below 32767, including negative ones, are cast unchanged.
            if (installsRequested > short.MaxValue)
            {
                newRecord.hRequestedInstalls = short.MaxValue;
            }
            else
            {
                newRecord.hRequestedInstalls = (short)installsRequested;
            }

            // Same insert rule as AppendQuery. CompleteActivate later looks records up by the id
            // the service returns, so ids should match list positions.
            activateInputArray.Insert(recordID, newRecord);
        }

        /// <summary>
        /// Sends the queued activations, stores the acknowledgement GUID, and returns two parts:
        /// the input records whose status is not Success, each with a message, and the license
        /// texts the service returned.
        /// </summary>
        internal ActivateOutData CompleteActivate()
        {
            if (sessionGUID == null)
            {
                Challenge();
            }

            // Passed by ref because the proxy call may write back into it. The error mapping below
            // reads activateInputArray, not this array.
            strActivationRecord[] inputArray = (strActivationRecord[])activateInputArray.ToArray(typeof(strActivationRecord));

            PrepareHeader();
            strActActivationResponse wsResponse = ws.ActActivation(sessionGUID, ref inputArray);
            
            // Same single re-challenge and resend as CompleteQuery, sending the same inputArray
            // again.
            if ((wsResponse.hGeneralStatusCode == ehActActivationStatusCodes.SessionGuidInvalid) ||
               (wsResponse.hGeneralStatusCode == ehActActivationStatusCodes.SessionGuidNotActive))
            {
                Challenge();
                PrepareHeader();
                wsResponse = ws.ActActivation(sessionGUID, ref inputArray);
            }

            if (wsResponse.hGeneralStatusCode != ehActActivationStatusCodes.Success)
            {
                throw new Exception(StringForActivateError(wsResponse.hGeneralStatusCode));
            }

            // Kept for Acknowledge, which must follow to close the activation with the client's
            // success or failure.
            this.ackGUID = wsResponse.sAckGUID;


            //Create the data structures to return to the client
            int failedLicensesIndex = 0;
            // The first pass counts the failures so the error array can be sized exactly; the
            // second pass fills it.
            foreach (strLicenseStatusInfo status in wsResponse.aLicenseStatusInfo)
            {
                if ((int)(status.hStatusCode) != (int)ehDataCodes.Success) 
                {
                    failedLicensesIndex++;
                }
            }

            // For example, three statuses of which one failed give an array of length 1. When none
            // fail, the array is empty, not null.
            ActivateOutError[] returnArray = new ActivateOutError[failedLicensesIndex];

            failedLicensesIndex = 0;
            foreach (strLicenseStatusInfo status in wsResponse.aLicenseStatusInfo)
            {
                if ((int)(status.hStatusCode) != (int)ehDataCodes.Success) 
                {
                    //Use recordID from status to find the corresponding input record
                    strActivationRecord inputValue = (strActivationRecord)activateInputArray[(int)status.hRecordId];

                    // The service's record id is used as a list index, which relies on ids having
                    // been appended in position order.
                    returnArray[failedLicensesIndex] = new ActivateOutError(inputValue.hRecordId, inputValue.sHostId,
                        inputValue.sServerName, inputValue.sSerialNumber, inputValue.sProductKey,
                        inputValue.hRequestedInstalls, StringForDataError(status.hStatusCode));
                    failedLicensesIndex++;
                }
            }

            ActivateOutLicense[] licensesArray = null;
            // A missing license array becomes an empty array, so callers receive a non-null array.
            if (wsResponse.aLicenseTextInfo != null)
            {
                licensesArray = new ActivateOutLicense[wsResponse.aLicenseTextInfo.Length];

                for (int i = 0; i < wsResponse.aLicenseTextInfo.Length; ++i)
                {
                    licensesArray[i] = new ActivateOutLicense(wsResponse.aLicenseTextInfo[i].sHostId, 
                        wsResponse.aLicenseTextInfo[i].hLicenseType,
                        wsResponse.aLicenseTextInfo[i].sLicenseFileName,
                        wsResponse.aLicenseTextInfo[i].sLicenseText);
                }
            }
            else
            {
                licensesArray = new ActivateOutLicense[0];
            }
            ActivateOutData result = new ActivateOutData(returnArray, licensesArray);
            
            return result;
        }

        #region Rehost

        /// <summary>
        /// Sends every rehost entry in one call and writes each entry's outcome into its Error
        /// property. It does not return per-record results; on a general failure it sets every
        /// Error to the same message and throws.
        /// </summary>
        public void Rehost(RehostList rehostList) 
        {
            if (sessionGUID == null)
            {
                Challenge();
            }

            // Now call the service.

            short recordId = 0;

            // Record ids are 0 to Count-1 in enumeration order, and localInfoArray maps each id
            // back to its RehostInfo.
            strRehostRecord[] inputArray = new strRehostRecord[rehostList.Count];
            RehostInfo[] localInfoArray = new RehostInfo[rehostList.Count];

            foreach (RehostInfo info in rehostList)
            {
                localInfoArray[recordId] = info;

                // Preset so that any entry the response does not mention keeps the "no status
                // returned" message, not a stale one.
                info.Error = CoreStrings.MSG_NOREHOSTSTATUSRETURNED;

                inputArray[recordId] = new strRehostRecord();
                inputArray[recordId].hRecordId = recordId;
                inputArray[recordId].sHostID = info.HostID;
                inputArray[recordId].sRehostCode = info.RehostCode;
                inputArray[recordId].sSerialNumber = info.SerialNumber;
                ++recordId;
            }

            PrepareHeader();
            strRhstRehostResponse response = ws.RhstRehost(
                sessionGUID, ref inputArray);

            // Rehost status codes are compared with the query enum and mapped by
            // StringForQueryError. As in the other calls, there is one re-challenge and resend.
            if ((response.hGeneralStatusCode == ehActQueryStatusCodes.SessionGuidInvalid) ||
               (response.hGeneralStatusCode == ehActQueryStatusCodes.SessionGuidNotActive))
            {
                Challenge();
                PrepareHeader();
                response = ws.RhstRehost(
                    sessionGUID, ref inputArray);
            }

            if (response.hGeneralStatusCode != ehActQueryStatusCodes.Success)
            {
                string reason = StringForQueryError(response.hGeneralStatusCode);

                foreach (RehostInfo info in rehostList)
                {
                    info.Error = reason;
                }

                throw new Exception(reason);
            }

            // Record ids outside 0 to Count-1 are ignored. A Success code clears Error to null,
            // and any other code gets the data-error message.
            foreach (strRehostStatusCode statusCode in response.aRehostStatus)
            {
                if ((statusCode.hRecordId >= 0) && (statusCode.hRecordId < rehostList.Count))
                {
                    RehostInfo info = localInfoArray[statusCode.hRecordId];

                    if (statusCode.hRehostStatusCode == ehDataCodes.Success)
                    {
                        info.Error = null;
                    }
                    else
                    {
                        info.Error = StringForDataError(statusCode.hRehostStatusCode);
                    }
                }
            }
        }

        #endregion

		#endregion

		#region Error Interpretation

		/// <summary>
		/// Turns a challenge status into the message thrown by Challenge. Codes not listed,
		/// including Success and CommsVersionUpdateRecommended, fall to the unknown-error text.
		/// </summary>
		private static string StringForChallengeError(ehChallengeStatusCodes code)
		{
            switch (code)
            {
                case ehChallengeStatusCodes.NoWebServiceResponse:            return CoreStrings.MSG_NOWEBSERVICERESPONSE;
                case ehChallengeStatusCodes.SystemException:                 return CoreStrings.MSG_SYSTEMEXCEPTION;
                case ehChallengeStatusCodes.CommsVersionUpdateRequired:      return CoreStrings.MSG_COMMSUPDATEREQUIRED;
                case ehChallengeStatusCodes.CommsVersionInvalidFormat:       return CoreStrings.MSG_COMMSVERSIONINVALIDFORMAT;
                case ehChallengeStatusCodes.PasswordInvalid:                 return CoreStrings.MSG_PASSWORDINVALID;
                case ehChallengeStatusCodes.TimeStampInvalid:                return CoreStrings.MSG_TIMESTAMPINVALID;
                case ehChallengeStatusCodes.BackEndDatabaseUnavailable:      return CoreStrings.MSG_BACKENDDATABASEUNAVAILABLE;
                case ehChallengeStatusCodes.InvalidClientRndData:            return CoreStrings.MSG_INVALIDCLIENTRNDDATA;
                default:
                    {
                        // The numeric value is included so that codes added to the service later
                        // stay identifiable.
                        string unknown = string.Format(CoreStrings.MSG_UNKNOWNERROR2, (int)code);
                        return unknown;
                    }
            }
		}

        /// <summary>
        /// Mapping used only by Acknowledge. It adds the acknowledgement GUID and client status
        /// cases that the other mappings lack.
        /// </summary>
        private static string StringForAcknowledgeError(ehActAcknowledgeStatusCodes code)
        {
            switch (code)
            {
                case ehActAcknowledgeStatusCodes.BackEndDatabaseUnavailable:    return CoreStrings.MSG_BACKENDDATABASEUNAVAILABLE;
                case ehActAcknowledgeStatusCodes.CommsVersionInvalidFormat:     return CoreStrings.MSG_COMMSVERSIONINVALIDFORMAT;
                case ehActAcknowledgeStatusCodes.NoWebServiceResponse:          return CoreStrings.MSG_NOWEBSERVICERESPONSE;
                case ehActAcknowledgeStatusCodes.PasswordInvalid:               return CoreStrings.MSG_PASSWORDINVALID;
                case ehActAcknowledgeStatusCodes.SessionGuidInvalid:            return CoreStrings.MSG_SESSIONGUIDINVALID;
                case ehActAcknowledgeStatusCodes.SessionGuidNotActive:          return CoreStrings.MSG_SESSIONGUIDNOTACTIVE;
                case ehActAcknowledgeStatusCodes.SystemException:               return CoreStrings.MSG_SYSTEMEXCEPTION;
                case ehActAcknowledgeStatusCodes.TimeStampInvalid:              return CoreStrings.MSG_TIMESTAMPINVALID;
                case ehActAcknowledgeStatusCodes.AckGuidInvalid:                return CoreStrings.MSG_ACKGUIDINVALID;
                case ehActAcknowledgeStatusCodes.AckGuidNotActive:              return CoreStrings.MSG_ACKGUIDNOTACTIVE;
                case ehActAcknowledgeStatusCodes.ClientStatusCodeInvalid:       return CoreStrings.MSG_CLIENTSTATUSCODEINVALID;
                default:
                    {
                        string unknown = string.Format(CoreStrings.MSG_UNKNOWNERROR2, (int)code);
                        return unknown;
                    }
            }
        }

        /// <summary>
        /// Used for the general status of both CompleteQuery and Rehost.
        /// </summary>
        private static string StringForQueryError(ehActQueryStatusCodes code)
        {
            switch (code)
            {
                case ehActQueryStatusCodes.BackEndDatabaseUnavailable:  return CoreStrings.MSG_BACKENDDATABASEUNAVAILABLE;
                case ehActQueryStatusCodes.CommsVersionInvalidFormat:   return CoreStrings.MSG_COMMSVERSIONINVALIDFORMAT;
                case ehActQueryStatusCodes.NoWebServiceResponse:        return CoreStrings.MSG_NOWEBSERVICERESPONSE;
                case ehActQueryStatusCodes.PasswordInvalid:             return CoreStrings.MSG_PASSWORDINVALID;
                case ehActQueryStatusCodes.SessionGuidInvalid:          return CoreStrings.MSG_SESSIONGUIDINVALID;
                case ehActQueryStatusCodes.SessionGuidNotActive:        return CoreStrings.MSG_SESSIONGUIDNOTACTIVE;
                case ehActQueryStatusCodes.SystemException:             return CoreStrings.MSG_SYSTEMEXCEPTION;
                case ehActQueryStatusCodes.TimeStampInvalid:            return CoreStrings.MSG_TIMESTAMPINVALID;                                
                default:
                    {
                        string unknown = string.Format(CoreStrings.MSG_UNKNOWNERROR2, (int)code);
                        return unknown;
                    }
            }           
        }

        /// <summary>
        /// Mapping for CompleteActivate's general status. Per-record failures go through
        /// StringForDataError instead.
        /// </summary>
        private static string StringForActivateError(ehActActivationStatusCodes code)
        {
            switch (code)
            {
                case ehActActivationStatusCodes.BackEndDatabaseUnavailable: return CoreStrings.MSG_BACKENDDATABASEUNAVAILABLE;
                case ehActActivationStatusCodes.CommsVersionInvalidFormat:  return CoreStrings.MSG_COMMSVERSIONINVALIDFORMAT;
                case ehActActivationStatusCodes.NoWebServiceResponse:       return CoreStrings.MSG_NOWEBSERVICERESPONSE;
                case ehActActivationStatusCodes.PasswordInvalid:            return CoreStrings.MSG_PASSWORDINVALID;
                case ehActActivationStatusCodes.SessionGuidInvalid:         return CoreStrings.MSG_SESSIONGUIDINVALID;
                case ehActActivationStatusCodes.SessionGuidNotActive:       return CoreStrings.MSG_SESSIONGUIDNOTACTIVE;
                case ehActActivationStatusCodes.SystemException:            return CoreStrings.MSG_SYSTEMEXCEPTION;
                case ehActActivationStatusCodes.TimeStampInvalid:           return CoreStrings.MSG_TIMESTAMPINVALID;
                default:
                    {
                        string unknown = string.Format(CoreStrings.MSG_UNKNOWNERROR2, (int)code);
                        return unknown;
                    }
            }
        }

        /// <summary>
        /// Public because per-record codes also reach callers. Success maps to its own message, and
        /// three different not-in-database codes share MSG_DATA_NOTINDATABASE.
        /// </summary>
        public static string StringForDataError(ehDataCodes code)
        {
            switch (code)
            {
                case ehDataCodes.Success:                                       return CoreStrings.MSG_DATA_SUCCESS;
                case ehDataCodes.ExceedsSelfServiceRehostCount:                 return CoreStrings.MSG_DATA_EXCEEDSSELFSERVICEREHOSTCOUNT;
                case ehDataCodes.FeaturesAreExpired:                            return CoreStrings.MSG_DATA_FEATUREEXPIRED;
                case ehDataCodes.HostIdInvalid:                                 return CoreStrings.MSG_DATA_HOSTIDINVALID;
                case ehDataCodes.HostIdLengthTooLong:                           return CoreStrings.MSG_DATA_HOSTIDLENGTHTOOLONG;
                case ehDataCodes.HostIdLengthTooShort:                          return CoreStrings.MSG_DATA_HOSTIDLENGTHTOOSHORT;
                case ehDataCodes.InsufficientInstallsLeftForLicenseConfig:      return CoreStrings.MSG_DATA_INSUFFICIENTINSTALLSFORCONFIG;
                case ehDataCodes.InsufficientInstallsLeftForUseOnNewHost:       return CoreStrings.MSG_DATA_INSUFFICIENTINSTALLSFORNEWHOST;
                case ehDataCodes.InsufficientUpgradeInstallsAvailable:          return CoreStrings.MSG_DATA_INSUFFICIENTUPGRADEINSTALLS;
                case ehDataCodes.InvalidLicenseConfigInfo:                      return CoreStrings.MSG_DATA_INVALIDLICENSECONFIGINFO;
                case ehDataCodes.InvalidRehostCode:                             return CoreStrings.MSG_DATA_INVALIDREHOSTCODE;
                case ehDataCodes.LicenseBuildingError:                          return CoreStrings.MSG_DATA_LICENSEBUILDINGERROR;
                case ehDataCodes.NoAddedRecordsToProcess:                       return CoreStrings.MSG_DATA_NOADDEDRECORDSTOPROCESS;
                case ehDataCodes.NodeLockedLicenseAlreadyOnHost:                return CoreStrings.MSG_DATA_NODELOCKEDALREADYONHOST;
                case ehDataCodes.NodeLockedLicenseAlreadyRequested:             return CoreStrings.MSG_DATA_NODELOCKEDALREADYREQUESTED;                
                case ehDataCodes.NoRehostForDemoSerialNum:                      return CoreStrings.MSG_DATA_NOREHOSTFORDEMOSERIALNUM;
                case ehDataCodes.ProductKeyInvalidCharacter:                    return CoreStrings.MSG_DATA_PRODUCTKEYINVALIDCHAR;
                case ehDataCodes.ProductKeyInvalidCheckDigit:                   return CoreStrings.MSG_DATA_INVALIDCHECKDIGIT;
                case ehDataCodes.ProductKeyLengthTooLong:                       return CoreStrings.MSG_DATA_PRODUCTKEYTOOLONG;
                case ehDataCodes.ProductKeyLengthTooShort:                      return CoreStrings.MSG_DATA_PRODUCTKEYTOOSHORT;
                case ehDataCodes.RequestInstallsLessThanOne:                    return CoreStrings.MSG_DATA_REQUESTINSTALLSLESSTHANONE;
                case ehDataCodes.RequestNodeLockedInstallsGreaterThanOne:       return CoreStrings.MSG_DATA_REQUESTNODELOCKEDINSTALLSGREATERTHANONE;
                case ehDataCodes.SerialNumAndOrProdKeyNotInDB:                  return CoreStrings.MSG_DATA_NOTINDATABASE;
                case ehDataCodes.SerialNumberInvalid:                           return CoreStrings.MSG_DATA_SERIALNUMBERINVALID;
                case ehDataCodes.SerialNumberLengthTooLong:                     return CoreStrings.MSG_DATA_SERIALNUMBERTOOLONG;
                case ehDataCodes.SerialNumberLengthTooShort:                    return CoreStrings.MSG_DATA_SERIALNUMBERTOOSHORT;
                case ehDataCodes.SerialNumberNotFoundInDB:                      return CoreStrings.MSG_DATA_NOTINDATABASE;
                case ehDataCodes.SerialNumHostIdCombinationNotFoundInDB:        return CoreStrings.MSG_DATA_SERIALNUMHOSTIDCOMBINATIONNOTFOUNDINDB;
                case ehDataCodes.SerialNumProdKeyCombinationNotFoundInDB:       return CoreStrings.MSG_DATA_NOTINDATABASE;
                case ehDataCodes.SerialNumRetired:                              return CoreStrings.MSG_DATA_SERIALNUMBERRETIRED;
                case ehDataCodes.SerialNumReverted:                             return CoreStrings.MSG_DATA_SERIALNUMBERREVERTED;
                case ehDataCodes.SystemException:                               return CoreStrings.MSG_DATA_SYSTEMEXCEPTION;
                default:
                        string unknown = string.Format(CoreStrings.MSG_DATA_UNKNOWNERROR2, (int)code);
                        return unknown;
            }
        }

        #endregion

		private unsafe nint GetCryptKey(RSACryptoServiceProvider rsa)
		{
			nint hKey = (IntPtr)0;

			PropertyInfo pi = null;
			FieldInfo fi = null;
			Type t = typeof(RSACryptoServiceProvider);
			pi = t.GetProperty("hKey", BindingFlags.NonPublic | BindingFlags.Instance);

			if (pi == null)
			{
				fi = t.GetField("_hKey", BindingFlags.NonPublic | BindingFlags.Instance);

				if (fi == null)
				{
					throw new Exception(CoreStrings.MSG_BADCLRVERSION);
				}
			}

			if (pi != null)
			{
				hKey = (nint)pi.GetValue(rsa, null);
			}
			else
			{
				hKey = (nint)fi.GetValue(rsa);
			}				

			return hKey;
		}

		/// <summary>
		/// Decodes the five parts in order and joins them into the client RSA key XML. A part that
		/// fails to decode adds an empty string.
		/// </summary>
		private string RecreateClientPublicPrivateKey()
		{
			string s = BuildKeyPart(clientPPKey1) + BuildKeyPart(clientPPKey2) + BuildKeyPart(clientPPKey3) + BuildKeyPart(clientPPKey4) + BuildKeyPart(clientPPKey5);
			return s;
		}

		/// <summary>
		/// Joins the two decoded password parts in order.
		/// </summary>
		private string RecreatePassword()
		{
			return BuildKeyPart(clientPwd1) + BuildKeyPart(clientPwd2);
		}

        // This is the XOR decoder that decrypts the above encoded
        // array of integers to get the actual encoded keys
		private string BuildKeyPart(int[] nKeyPartArray)
		{
			// Works on a copy, so the field arrays stay encoded after every call.
			int[] nKeyPart = new int[nKeyPartArray.Length];
			for (int i = 0; i < nKeyPartArray.Length; i++)
	        {
				nKeyPart[i] = nKeyPartArray[i];
	        }

			int nLength = nKeyPart.Length;
			string s = new string(' ', nLength);
			char[] sKeyPart = s.ToCharArray();
							
			try
			{      
				for (int i = 0; i < nLength; i++) 
				{
					// XORKey is reused every 20 elements (indices 0 to 19), and only its low 16
					// bits are used. For a part of 20 or more elements, XORKey needs at least 20
					// entries.
					int Block = i % 20;
					nKeyPart[i] = (int)nKeyPart[i] ^ (ushort)XORKey[Block];
				}

				for (int i = 0; i < nLength; i++) 
				{
					sKeyPart[i] = (char)nKeyPart[i];
				}

				// Reverses the characters in place, using three XORs to swap each pair from the
				// ends inward. For example, "abc" becomes "cba"; an odd length leaves its middle
				// character in place.
				for (int f = nLength - 1, i = 0; i < f; i++, f--) 
				{
					sKeyPart[i] = (char)(sKeyPart[i] ^ sKeyPart[f]);
					sKeyPart[f] = (char)(sKeyPart[f] ^ sKeyPart[i]);
					sKeyPart[i] = (char)(sKeyPart[i] ^ sKeyPart[f]);
				}

				string sOut = new string(sKeyPart);
				return sOut;
			}
			catch (Exception ex)
			{
			    // Any failure inside the decode is swallowed and gives an empty part, and the
			    // caller joins it without checking.
			    ExceptionManager.SwallowException(ex);
				return "";
			}					
		}

		#region Data Members



		/// <summary>
		/// Null until BeginQuery. CompleteQuery reads it by position to rebuild its output records.
		/// </summary>
		private ArrayList queryInputArray;//Store items for bulkQuery in order to search for them later

		/// <summary>
		/// Null until BeginActivate. CompleteActivate indexes it with the record ids returned by
		/// the service.
		/// </summary>
		private ArrayList activateInputArray;//Store items for bulkActivate in order to search for them later

		/// <summary>
		/// Null means no session. It is set only by a fully validated Challenge and reused by later
		/// calls until the service rejects it.
		/// </summary>
		private string sessionGUID;
        /// <summary>
        /// Set by each successful CompleteActivate and sent by Acknowledge. A later activation
        /// overwrites it.
        /// </summary>
        private string ackGUID;

		#endregion

	}
}
