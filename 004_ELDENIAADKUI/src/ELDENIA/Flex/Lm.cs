/*
 * Declares two native entry points in a library under bin for checking a named feature license out
 * and back in; CheckOut returns a status code and fills a job handle, serial number and license
 * type.
 */
namespace ELDENIA.Flex
{
  using System;
  using System.Runtime.InteropServices;

  internal class LM
  {
    private const string _FLEXFILE = @"bin\RSsim32.dll";

    [DllImport(_FLEXFILE, CharSet=CharSet.Ansi, EntryPoint="Flex_CheckOutLicenseNET")]
    public static extern int CheckOut (out IntPtr hJobs, string szFeature, string szFeatureVersion, out int SerialNumber, int nLockNew, FLEX_EXITCALL_CALLBACK_STD pFxn, out int LicenseType, int nSuppressFinder, int nSystemType);

    [DllImport(_FLEXFILE, CharSet=CharSet.Ansi, EntryPoint="Flex_CheckInLicense")]
    public static extern void CheckIn (IntPtr hJob, string szFeature, int fKeepConnection);
  }
}
