/*
 * Represents one licensed activation, identified by serial number and host id, and carries out its
 * rehost. That means removing its lines from local activation files, producing a short rehost code
 * and auditing the result. Instances come either from parsed activation files, with no rehost code
 * yet, or from saved rehost XML, where a code is required. RehostList merges them through
 * IsDuplicateOf and Update. Errors from each step are stored in Error rather than thrown. Once an
 * error is set, GenerateRehostCode returns null and LogAuditSuccess does nothing.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Reflection;
using System.Security.Cryptography;
using System.Xml;
using TorvaZa.SolviTo.FTAParseHelper;
using TorvaZa.SolviTo.FTALicParser;

namespace TorvaZa.SolviTo.FTACore
{
	public class RehostInfo : IUnique<RehostInfo>
	{
		string serialNumber;
		string hostID;
		string productName;
		int quantity;
		string error;
		string version;
		bool isDeleted;

		string prefix = string.Empty;
		string rehostCode = string.Empty;
		DateTime? expiration = null;

		RehostInfo()
		{
		}

		public RehostInfo(
			string serialNumber,
			string hostID,
			string productName,
			int quantity,
            string expirationAsString,
			string version,
			string rehostCode)
		{
			Model.VerifyCaller(Assembly.GetCallingAssembly());

			// serialNumber, hostID and productName must be non-null because they are trimmed
			// without a check. version and rehostCode may be null and become empty.
			this.serialNumber = serialNumber.Trim();
			this.hostID = hostID.Trim();
			this.productName = productName.Trim();
			this.quantity = quantity;

			// The prefix is the first four characters of the serial argument as passed, and
			// serials shorter than four keep the empty prefix. It is the key for the product name
			// lookup.
			if (serialNumber.Length >= 4)
			{
				prefix = serialNumber.Substring(0, 4);
			}
			// Empty expiration text means no expiry; text that cannot be parsed also ends up null
			// through DateFromFLEXDate.
			if (string.IsNullOrEmpty(expirationAsString))
			{
				expiration = null;
			}
			else
			{
				expiration = DateFromFLEXDate(expirationAsString);
			}
			if (version == null)
			{
				version = string.Empty;
			}
			this.version = version.Trim();
			if (rehostCode == null)
			{
				rehostCode = string.Empty;
			}
			this.rehostCode = rehostCode.Trim();
			// A supplied rehost code marks the activation as already removed from the activation
			// files, so DeleteFromActivationFiles skips it. Entries read from activation files
			// pass an empty code and start undeleted.
			isDeleted = !string.IsNullOrEmpty(rehostCode);
		}

		/// <summary>
		/// Returns empty rather than null when the named child is missing, so callers only need to
		/// check for empty.
		/// </summary>
		private static string TextFromElement(XmlElement parentElement, string name)
		{
			XmlElement child = parentElement[name];
			if (child == null)
			{
				return string.Empty;
			}
			return child.InnerText.ToString();
		}

		/// <summary>
		/// Formats the date as day-month-year with an unpadded day and a lowercase three-letter
		/// month. For example, day 7, month 3 and year 2031 give 7-mar-2031. Null gives empty text.
		/// </summary>
		private static string FLEXDateFromDate(DateTime? nullableDateTime)
		{
			if (!nullableDateTime.HasValue)
			{
				return string.Empty;
			}
			DateTime dateTime = nullableDateTime.Value;

			// Generate month number from month name
			List<string> months = new List<string> { "---", "jan", "feb", "mar", "apr", "may", "jun", "jul", "aug", "sep", "oct", "nov", "dec" };
			// Index 0 is a placeholder, so the month number indexes the list directly.
			string monthAsString = months[dateTime.Month];

			return string.Format("{0}-{1}-{2}", dateTime.Day, monthAsString, dateTime.Year);
		}

		private static DateTime? DateFromFLEXDate(string flexDate)
		{
			DateTime? dateTimeStorage;

			if (flexDate == null)
			{
				return null;
			}
			if (flexDate.Length == 0)
			{
				return null;
			}
			// These two spellings are treated as no expiration rather than as a real date.
			if (flexDate.ToLower() == "1-jan-00")
			{
				return null;
			}
			if (flexDate.ToLower() == "1-jan-0")
			{
				return null;
			}
			dateTimeStorage = null;
			try
			{
				// The text must split into exactly three dash-separated parts; anything else
				// yields null.
				string[] split = flexDate.Split('-');
				if (split.Length != 3)
				{
					return dateTimeStorage;
				}
				List<string> months = new List<string> { "---", "jan", "feb", "mar", "apr", "may", "jun", "jul", "aug", "sep", "oct", "nov", "dec" };
				// The month lookup is case-sensitive against the lowercase names, so Mar returns
				// -1 and the result is null. The placeholder at index 0 is rejected by the check
				// below.
				int month = months.FindIndex(split[1].Equals);
				if (month < 1)
				{
					return dateTimeStorage;
				}
				// For 15-mar-2031 this builds year 2031, month 3, day 15. A non-numeric part or an
				// impossible day throws, and the catch turns that into null.
				dateTimeStorage = new DateTime(
					Convert.ToInt32(split[2]),
					month,
					Convert.ToInt32(split[0]));
			}
			catch
			{
				dateTimeStorage = null;
			}
			return dateTimeStorage;
		}

		/// <summary>
		/// Serial, host id and rehost code are all required, and an element lacking any of them
		/// returns null, which RehostList.CreateFromXml drops. Since a non-empty code always
		/// reaches the constructor here, every instance built this way reports HasBeenDeleted.
		/// </summary>
		public static RehostInfo CreateFromXml(XmlElement element)
		{
			string serial = TextFromElement(element, "serialno");
			if (string.IsNullOrEmpty(serial))
			{
				return null;
			}
			string hostId = TextFromElement(element, "hostid");
			if (string.IsNullOrEmpty(hostId))
			{
				return null;
			}
			string code = TextFromElement(element, "rehostcode");
			if (string.IsNullOrEmpty(code))
			{
				return null;
			}
			string pname = TextFromElement(element, "productname");
			if (pname == null)
			{
				pname = string.Empty;
			}
			int qty = 0;

			// A missing or non-numeric quantity becomes 0, which LogAuditRehost treats as
			// node-locked.
			string qtyAsString = TextFromElement(element, "quantity");
			if (string.IsNullOrEmpty(qtyAsString))
			{
				qty = 0;
			}
			else
			{
				try
				{
					qty = Convert.ToInt32(qtyAsString);
				}
				catch
				{
					qty = 0;
				}
			}
			string version = TextFromElement(element, "version");
			if (version == null)
			{
				version = string.Empty;
			}
			string expiration = TextFromElement(element, "expiration");
			if (expiration == null)
			{
				expiration = string.Empty;
			}
			return new RehostInfo(serial, hostId, pname, qty, expiration, version, code);
		}

		/// <summary>
		/// Uses the element names that CreateFromXml reads. Expiration is left out when it is null,
		/// and reading it back then gives no expiry.
		/// </summary>
		internal void WriteXml(XmlWriter writer)
		{
			writer.WriteStartElement("rehost");

			writer.WriteElementString("serialno", SerialNumber);
			writer.WriteElementString("version", Version);
			writer.WriteElementString("hostid", HostID);
			writer.WriteElementString("rehostcode", RehostCode);
			writer.WriteElementString("productname", productName);
			writer.WriteElementString("quantity", quantity.ToString());
			if (expiration.HasValue)
			{
				writer.WriteElementString("expiration", FLEXDateFromDate(expiration));
			}
			writer.WriteEndElement();
		}

		/// <summary>
		/// Identity is serial number plus host id, both compared ignoring case.
		/// </summary>
		public bool IsDuplicateOf(RehostInfo other)
		{
			return other.SerialNumber.ToUpper() == this.SerialNumber.ToUpper() &&
				   other.HostID.ToUpper() == this.HostID.ToUpper();
		}

		/// <summary>
		/// Refuses an entry with a different identity. Copies every field except serial, host id,
		/// prefix, error and the deleted flag.
		/// </summary>
		public void Update(RehostInfo other)
		{
			if (!IsDuplicateOf(other))
			{
				throw new ArgumentException();
			}

			this.productName = other.productName;

			this.quantity = other.quantity;
			this.rehostCode = other.rehostCode;
			this.expiration = other.expiration;
			this.version = other.version;
		}

		public string Error
		{
			get
			{
				return error;
			}
			set
			{
				error = value;
			}
		}

		/// <summary>
		/// Setting the cancel message as the error blocks GenerateRehostCode and LogAuditSuccess.
		/// </summary>
		public void UserCancel()
		{
			error = CoreStrings.OperationCanceledByUser;
		}

		public string SerialNumber
		{
			get { return serialNumber; }
		}

		public string Prefix
		{
			get { return prefix; }
		}
		public string Version
		{
			get { return version; }
		}

		public string HostID
		{
			get { return hostID; }
		}

		public string RehostCode
		{
			get { return rehostCode; }
		}

		public bool HasBeenDeleted
		{
			get { return isDeleted; }
		}

		public DateTime? Expiration
		{
			get { return expiration; }
			set { expiration = value; }
		}

		/// <summary>
		/// Returns null when an error is recorded, and the stored code when one exists. Otherwise
		/// it takes the MD5 hash of the UTF-16 text formed by the uppercased host id followed by
		/// the uppercased serial. It writes the 16 bytes as 32 uppercase hex digits and keeps the
		/// characters at positions 0, 7, 12, 19, 24 and 31 as a six-character code. The code is
		/// stored, so later calls return it unchanged; HasBeenDeleted is not affected.
		/// </summary>
		public string GenerateRehostCode()
		{
			if (!string.IsNullOrEmpty(error))
			{
				return null;
			}
			if (!string.IsNullOrEmpty(this.RehostCode))
			{
				return this.RehostCode;
			}

			// Uppercasing both parts makes the code independent of letter case, in line with
			// IsDuplicateOf.
			string encoding = this.HostID.ToUpper() + this.SerialNumber.ToUpper();
			using (MD5 md5 = MD5.Create())
			{
				byte[] bytes = md5.ComputeHash(System.Text.Encoding.Unicode.GetBytes(encoding));
				StringBuilder builder = new StringBuilder(32);
				for (int i = 0; i < bytes.Length; i++)
				{
					builder.Append(bytes[i].ToString("X2"));
				}
				rehostCode = string.Format("{0}{1}{2}{3}{4}{5}",
					builder[0],
					builder[7],
					builder[12],
					builder[19],
					builder[24],
					builder[31]);

				return this.RehostCode;
			}
		}

		/// <summary>
		/// Only the file name part of the path goes into messages. NoError maps to null, and any
		/// unlisted value maps to the generic unknown text.
		/// </summary>
		private string StringForManglerError(MANGLERERROR manglerError, System.String filename)
		{
			if (!string.IsNullOrEmpty(filename))
			{
				filename = System.IO.Path.GetFileName(filename);
			}
			switch (manglerError)
			{
				case MANGLERERROR.NoError:
					return null;
				case MANGLERERROR.LicenseOpenError:
					return string.Format(CoreStrings.ManglerErrorLicenseOpen, filename);
				case MANGLERERROR.TempOpenError:
					return string.Format(CoreStrings.ManglerErrorTempCreate, filename);
				case MANGLERERROR.NoItemsError:
					return CoreStrings.ManglerErrorNoItems;
				case MANGLERERROR.PrematureEOFError:
					return string.Format(CoreStrings.ManglerErrorPrematureEOF, filename);
				case MANGLERERROR.WriteError:
					return string.Format(CoreStrings.ManglerErrorWriteFile, filename);
				case MANGLERERROR.ReadError:
					return string.Format(CoreStrings.ManglerErrorReadFile, filename);
				case MANGLERERROR.RenameError:
					return CoreStrings.ManglerErrorRenameDisaster;
				case MANGLERERROR.CloseError:
					return string.Format(CoreStrings.ManglerErrorCloseFile, filename);
				case MANGLERERROR.ParserError:
					return CoreStrings.ManglerErrorParserAbort;
				default:
					return CoreStrings.ManglerErrorUnknown;
			}
		}

		/// <summary>
		/// Does nothing when the activation is already deleted. Otherwise it parses the search path
		/// for lines with this serial and host id, deletes them with the same parser, and only then
		/// calls DeleteDeadFiles. isDeleted is set only when both parse and delete succeed, and
		/// failures are stored in Error.
		/// </summary>
		public void DeleteFromActivationFiles(List<string> localSearchPath)
		{
			if (this.HasBeenDeleted)
			{
				return;
			}

			LicenseParser p = new LicenseParser();
			LicensePile activations = new LicensePile();

			// Translate the local search path into a form for the licparser library
			string[] searchPath = localSearchPath.ToArray();
			p.SetPaths(searchPath);

			// Parse the license files
			bool parsed = p.ParseForSerialAndHostID(activations, this.SerialNumber, this.HostID);
			if (!parsed)
			{
				this.error = CoreStrings.ParseErrorGeneralSerial;
			}
			else
			{
				LicenseManglerError error = p.DeleteLines();
				if (error != null)
				{
					this.error = StringForManglerError(error.Error, error.Filename);
				}
				else
				{
					this.isDeleted = true;
					p.DeleteDeadFiles(searchPath);
				}
			}
		}

		/// <summary>
		/// Audits only when no error is recorded, so a failed or cancelled rehost leaves no audit
		/// entry.
		/// </summary>
		public void LogAuditSuccess()
		{
			if (string.IsNullOrEmpty(error))
			{
				FTDiagnostics.SharedInstance.LogAuditRehost(this);
			}
		}

		public string ProductName
		{
			get
			{
				return productName;
			}
			set
			{
				productName = value;
			}
		}

		public int Quantity
		{
			get
			{
				return quantity;
			}
			set
			{
				quantity = value;
			}
		}

	}
}
