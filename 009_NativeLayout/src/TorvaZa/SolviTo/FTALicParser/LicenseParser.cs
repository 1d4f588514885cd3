/*
 * Copies the results of a native license parse into managed objects. GetParseExceptionList follows
 * the exception chain held by m_pUParser and appends one LicenseParseError per record. CopyUPile
 * follows the item chain in m_pUPile and rebuilds a LicensePile with one LicenseItem per item.
 * Both loops start from a Module1 head call and step with a Module1 next call until it returns
 * null, turning each native string into a managed one through Module1.atg. Dispose runs
 * ReleaseNative only on the explicit disposing path.
 */
using System;
using NativeLayout;
using TorvaZa.SolviTo.FTAParseHelper;
using System.Collections.Generic;
using Microsoft.VisualC;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace TorvaZa.SolviTo.FTALicParser
{
    public partial class LicenseParser : IDisposable
    {
        /// <summary>
        /// Native parser handle; GetParseExceptionList reads its exception chain from here.
        /// </summary>
        private unsafe CLicenseParser* m_pUParser;
        /// <summary>
        /// Native pile handle; CopyUPile walks its items from this field.
        /// </summary>
        private unsafe CLicensePile* m_pUPile;
        private readonly LicensePile _pile;

        /// <summary>
        /// Appends one LicenseParseError per native exception record to list; U1 marshals the bool
        /// result as a single byte when it crosses to native code.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public unsafe bool GetParseExceptionList(List<LicenseParseError> list)
        {
            CLicenseParserException* exc;
            LicenseParseError licErr = null;
            String lineText = null;
            String fileName = null;

            // Starts at the head of the native exception chain; a null head means no errors, and
            // the list is left untouched.
            exc = Module1.ame(m_pUParser);

            // Walks until Module1.amd returns null; the caller's list is appended to and never
            // cleared, so earlier entries remain.
            while (exc != null)
            {
                licErr = new LicenseParseError();
                licErr.Error = Module1.apr(exc);
                // The native line number is narrowed to int by an unchecked cast.
                licErr.LineNum = (int)Module1.apq(exc);

                // get Filename
                fileName = new string(Module1.atg((NativeChar*)Module1.app(exc)));
                licErr.Filename = fileName;

                // get Line
                lineText = new string(Module1.atg((NativeChar*)Module1.apo(exc)));
                licErr.Line = lineText;

                // A null list throws here, and only once at least one record exists.
                list.Add(licErr);
                exc = Module1.amd(exc);
            }

            // Returns false in every case; the errors themselves are the output.
            return false;
        }

        /// <summary>
        /// Refills mPile from the native pile in m_pUPile, one LicenseItem per native item, and
        /// returns 0.
        /// </summary>
        private unsafe int CopyUPile(CLicensePile* pUPile, LicensePile mPile)
        {
            LicenseItem licenseItem = null;
            CLicenseItem* ptr;

            string Serial;
            string Feature;
            string ExpiryDate;
            string Version;
            string HostID;
            string VendorDaemon;
            string Options;
            string ProductName;
            string FilePath;
            string UpgradedVersion;
            string GetRawLine;
            string Server1;
            string Server2;
            string Server3;
            string HostID1;
            string HostID2;
            string HostID3;
            string Port1;
            string Port2;
            string Port3;
            string Issuer;
            string UniqueID;
            string Components;
            string StartDate;

            // All twenty-four string locals start null, and each is reassigned for every item
            // before it is stored.
            Serial = null;
            Feature = null;
            ExpiryDate = null;
            Version = null;
            HostID = null;
            VendorDaemon = null;
            Options = null;
            ProductName = null;
            FilePath = null;
            UpgradedVersion = null;
            GetRawLine = null;
            Server1 = null;
            Server2 = null;
            Server3 = null;
            HostID1 = null;
            HostID2 = null;
            HostID3 = null;
            Port1 = null;
            Port2 = null;
            Port3 = null;
            Issuer = null; 
            UniqueID = null; 
            Components = null; 
            StartDate = null;

            // Clearing first makes each call a full replacement: a pile holding items from an
            // earlier call ends up with only the current native items.
            mPile.Clear();
            ptr = null;
            // Module1.akn yields the first native item; null means an empty native pile and leaves
            // mPile empty.
            ptr = (CLicenseItem*)Module1.akn(this.m_pUPile);

            while (ptr != null)
            {
                licenseItem = new LicenseItem();

                // Each string property is copied through Module1.atg into a fresh managed string,
                // one native accessor per field, in a fixed order.
                Serial = new string(Module1.atg((NativeChar*)Module1.aiz(ptr)));
                licenseItem.Serial = Serial;
                Feature = new string(Module1.atg((NativeChar*)Module1.amb(ptr)));
                licenseItem.Feature = Feature;
                ExpiryDate = new string(Module1.atg((NativeChar*)Module1.apm(ptr)));
                licenseItem.ExpiryDate = ExpiryDate;
                Version = new string(Module1.atg((NativeChar*)Module1.ama(ptr)));
                licenseItem.Version = Version;
                HostID = new string(Module1.atg((NativeChar*)Module1.ail(ptr)));
                licenseItem.HostID = HostID;
                VendorDaemon = new string(Module1.atg((NativeChar*)Module1.apl(ptr)));
                licenseItem.VendorDaemon = VendorDaemon;
                Options = new string(Module1.atg((NativeChar*)Module1.apk(ptr)));
                licenseItem.Options = Options;
                ProductName = new string(Module1.atg((NativeChar*)Module1.anh(ptr)));
                licenseItem.ProductName = ProductName;
                FilePath = new string(Module1.atg((NativeChar*)Module1.aks(ptr)));
                licenseItem.FilePath = FilePath;
                UpgradedVersion = new string(Module1.atg((NativeChar*)Module1.alz(ptr)));
                licenseItem.UpgradedVersion = UpgradedVersion;
                GetRawLine = new string(Module1.atg((NativeChar*)Module1.apj(ptr)));
                licenseItem.GetRawLine = GetRawLine;
                Server1 = new string(Module1.atg((NativeChar*)Module1.api(ptr)));
                licenseItem.Server1 = Server1;
                Server2 = new string(Module1.atg((NativeChar*)Module1.aph(ptr)));
                licenseItem.Server2 = Server2;
                Server3 = new string(Module1.atg((NativeChar*)Module1.apf(ptr)));
                licenseItem.Server3 = Server3;
                HostID1 = new string(Module1.atg((NativeChar*)Module1.ang(ptr)));
                licenseItem.HostID1 = HostID1;
                HostID2 = new string(Module1.atg((NativeChar*)Module1.apd(ptr)));
                licenseItem.HostID2 = HostID2;
                HostID3 = new string(Module1.atg((NativeChar*)Module1.apb(ptr)));
                licenseItem.HostID3 = HostID3;
                Port1 = new string(Module1.atg((NativeChar*)Module1.aoz(ptr)));
                licenseItem.Port1 = Port1;
                Port2 = new string(Module1.atg((NativeChar*)Module1.aox(ptr)));
                licenseItem.Port2 = Port2;
                Port3 = new string(Module1.atg((NativeChar*)Module1.aov(ptr)));
                licenseItem.Port3 = Port3;
                Issuer = new string(Module1.atg((NativeChar*)Module1.aot(ptr)));
                licenseItem.Issuer = Issuer;
                UniqueID = new string(Module1.atg((NativeChar*)Module1.aos(ptr)));
                licenseItem.UniqueID = UniqueID;
                Components = new string(Module1.atg((NativeChar*)Module1.aor(ptr)));
                licenseItem.Components = Components;
                StartDate = new string(Module1.atg((NativeChar*)Module1.aoq(ptr)));
                licenseItem.StartDate = StartDate;

                // The four non-string values are assigned directly; Quantity is narrowed to int
                // with an unchecked cast.
                licenseItem.BorrowHours = Module1.aop(ptr);
                licenseItem.IsBorrowOk = Module1.aoo(ptr);
                licenseItem.Quantity = (int)Module1.ani(ptr);
                licenseItem.IsTerminalServerOk = Module1.aon(ptr);

                eLINETYPE lineTypeEnum;
                lineTypeEnum = Module1.amc(ptr);
                // Maps the native line kind to the managed enum; any value the switch does not
                // name falls to default and yields Unknown rather than throwing.
                switch (lineTypeEnum)
                {
                    case eLINETYPE.eInvalidLine:
                        licenseItem.LineType = LicenseItem.ParsedLineType.Invalid;
                        break;
                    case eLINETYPE.eCommentLine:
                        licenseItem.LineType = LicenseItem.ParsedLineType.Comment;
                        break;
                    case eLINETYPE.eWhitespaceLine:
                        licenseItem.LineType = LicenseItem.ParsedLineType.WhiteSpace;
                        break;
                    case eLINETYPE.eFlexlmLine:
                        licenseItem.LineType = LicenseItem.ParsedLineType.Flexnet;
                        break;
                    default:
                        licenseItem.LineType = LicenseItem.ParsedLineType.Unknown;
                        break;
                }

                // The item is added only after every field is set, so mPile never holds a
                // half-filled item.
                mPile.Add(licenseItem);
                // Module1.amy takes both the pile and the current item to return the next one, or
                // null after the last.
                ptr = Module1.amy(this.m_pUPile, ptr);
            }

            // The result is 0 whatever the number of items copied.
            return 0;
        }

        /// <summary>
        /// With disposing true ReleaseNative runs; with false nothing is done here.
        /// </summary>
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                ReleaseNative();
            }
        }

        public void Dispose()
        {
            Dispose(disposing: true);
            // Tells the GC not to finalize this object, since the release path has already run.
            GC.SuppressFinalize(this);
        }
    }
}
