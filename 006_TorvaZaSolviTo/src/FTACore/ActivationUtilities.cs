#define TRACE

using System;
using System.Diagnostics;
using Microsoft.Win32;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.ExceptionManagement;
using TorvaZa.SolviTo.FTALicParser;
using TorvaZa.SolviTo.FTActivationBoostClient;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// This class will be used to either or prevent actions to proceed.
    /// In this class, developer should define all interface access methods here for permission. Other programmer should 
    /// use this class to define these allowed/deny actions.
    /// </summary>
    /// 

    public sealed class Security : Singleton<Security>
    {
        #region Private constructors
        // Static constructor for the singleton - static to prevent multiple instantiations. 
        /// <summary>
        /// private instructor - to make sure it can't get instance out of the class
        /// </summary>
        private Security()
        {
            // nothing 
        }

        #endregion

        #region Public Properties
        public static Security Allows
        {
            get { return SharedInstance; }
        }

        public bool BorrowingActivations
        {
            get
            {
                return true;
            }
        }

        public bool ReturningActivations
        {
            get
            {
                // Returning is allowed exactly when borrowing is, so the two cannot be changed
                // separately.
                return this.BorrowingActivations;
            }
        }
        public bool DownloadingMultipleActivations
        {
            get
            {
                return true;
            }
        }

        public bool ModifyingSearchPath
        {
            get
            {
                return true;
            }
        }

        public bool SelectingSearchPathElements
        {
            get
            {
                // This is always true whatever ModifyingSearchPath returns, because of the "||
                // true".
                return (!this.ModifyingSearchPath || true);
            }
        }

        public bool ModifyingConnectionRetries
        {
            get
            {
                return true;
            }
        }

        public bool ModifyingRetryInterval
        {
            get
            {
                return true;
            }
        }

        public bool ModifyingTCPTimeout
        {
            get
            {
                return true;
            }
        }
       

        public bool ScriptAccess
        {
            get
            {
                return true;
            }
        }
        #endregion
    }

    /// <summary>
    /// This class will be used for reading/writing for HK Local Machine and HK Current User.
    /// It is a singlton design pattern. 
    /// </summary>

    sealed class RegistryOp : Singleton<RegistryOp>
    {
        //used to track that we need to use boost from now on everytime we get System.Security.SecurityException from API
        private bool useBoostFromNowOn;

        #region Private constructors

        private RegistryOp()
        {
            // nothing
        } 
        #endregion
        #region Private Methods

        /// <summary>
        /// Helper method for reading an object from Local Machine registry.
        /// If read operation fails it will try to use boost to read the registry value.
        /// </summary>
        /// <param name="hklmSubKey">Name and path of subkey to read from</param>
        /// <param name="valueName">Name of registry value</param>
        /// <param name="defaultValue">Default value to be returned it it cannot read value</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <returns></returns>
        private object PrimitiveGetHKLMValue(string hklmSubKey, string valueName, object defaultValue, bool publishExceptions)
        {
            bool res = false;
            object objValue = defaultValue;

            // Once any boost call has succeeded, this flag stays set for the life of the
            // singleton, so every later HKLM read, write and delete skips the direct registry call
            // and goes straight to the boost client.
            if (this.useBoostFromNowOn == false)
            {
                try
                {
                    RegistryKey hklmSubKeyObj = null;
                    #region Turn off cci formatting
                    // cci------------
                    using (hklmSubKeyObj = Registry.LocalMachine.OpenSubKey(hklmSubKey,
                        RegistryKeyPermissionCheck.ReadSubTree))
                    {
                        if (hklmSubKeyObj != null)
                        {
                            objValue = hklmSubKeyObj.GetValue(valueName, defaultValue);
                            res = true;
                        }
                    }

                    // cci------------
                    #endregion
                    if (hklmSubKeyObj == null)
                    {
                        // A missing subkey is treated as a normal answer: the caller gets the
                        // default and boost is not tried. Boost is reached only when opening or
                        // reading throws, or when the direct path was skipped.
                        return defaultValue;
                    }
                }
                catch (System.Exception e)
                {
                    ExceptionManager.SwallowException(e);
                }
            }

            if (res == false)
            {
                try
                {
                    ActivationBoostClient abc = new ActivationBoostClient();
                    string val = abc.ReadRegKey(hklmSubKey, valueName);
                    // The default decides how the boost result is converted, so a null default
                    // becomes an empty string and the boost value is returned as a string.
                    if (defaultValue == null)
                    {
                        defaultValue = "";
                    }

                   
                    if (defaultValue.GetType() == typeof(string))
                    {

                        objValue = val;
                    }
                    else
                    {
                        // Any non-string default makes the boost text go through Convert.ToInt32.
                        // Text that is not a valid integer throws here, is caught below, and the
                        // default is returned.
                        objValue = Convert.ToInt32(val);
                    }
                    res = true;
                
                    // This is reached only when the boost read did not throw, so switching to
                    // boost for good follows a working boost call, not merely a failed direct one.
                    useBoostFromNowOn = true;
                }
                catch (Exception exp)
                {
                    if (publishExceptions)
                    {
                        string msg = string.Format(CoreStrings.ErrorHKLMRegReadBoost, hklmSubKey, valueName);
                        ExceptionManager.Publish(msg, exp);
                    }
                    else
                    {
                        ExceptionManager.SwallowException(exp);
                    }
                }
            }
            return objValue;

        }
        #endregion

        #region Public Methods


        /// <summary>
        /// Method to get value from Local Machine registry - 
        /// default value is supplied for cases where read operation fails.
        /// </summary>
        /// <param name="hklmSubKey">Name and path of subkey to read from</param>
        /// <param name="valueName">Name of registry value</param>
        /// <param name="defaultValue">Default value to be returned it it cannot read value</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <returns></returns>
        public int GetHKLMValue(string hklmSubKey, string valueName, int defaultValue, bool publishExceptions)
        {
            int intValue = defaultValue;
            try
            {
                object objValue = this.PrimitiveGetHKLMValue(hklmSubKey, valueName, defaultValue, publishExceptions);
                // The unboxing cast needs an int. A registry value of another kind, such as a
                // string or a QWORD, throws InvalidCastException, and the caller gets
                // defaultValue.
                intValue = (int)objValue;
            }
            catch (InvalidCastException)
            {
                // do nothing
            }
            return intValue;

        }

        /// <summary>
        /// Method to get value from Local Machine registry - 
        /// default value is supplied for cases where read operation fails.
        /// </summary>
        /// <param name="hklmSubKey">Name and path of subkey to read from</param>
        /// <param name="valueName">Name of registry value</param>
        /// <param name="defaultValue">Default value to be returned it it cannot read value</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <returns></returns>
        public string GetHKLMValue(string hklmSubKey, string valueName, string defaultValue, bool publishExceptions)
        {
            string strValue = defaultValue;
            object objValue = this.PrimitiveGetHKLMValue(hklmSubKey, valueName, defaultValue, publishExceptions);
            // A non-string registry value, such as a DWORD, fails the 'as' cast and yields
            // defaultValue rather than being converted to text.
            string cast = objValue as string;
            if (cast != null)
            {
                strValue = cast;
            }
            return strValue;

        }
        /// <summary>
        /// Helper method for writing an object to Local Machine registry 
        /// </summary>
        /// <param name="hklmSubKey">Name and path of subkey to write to</param>
        /// <param name="valueName">Name of registry value</param>
        /// <param name="value">Value to be written</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <param name="forceBoost">Flag indicating weherer to use boost to write attempt value, regardles of <code>useBoostFromNowOn</code> flag</param>
        /// <returns>Flag indicating whether write was successfull</returns>
        private bool SetHKLMValue(string hklmSubKey, string valueName, object value, bool publishExceptions, bool forceBoost)
        {
            bool res = false;
            // forceBoost skips the direct write entirely. It does not depend on useBoostFromNowOn.
            if (forceBoost == false && this.useBoostFromNowOn == false)
            {
                try
                {
                    using (RegistryKey hklmSubKeyObj = Registry.LocalMachine.CreateSubKey(hklmSubKey, RegistryKeyPermissionCheck.ReadWriteSubTree))
                    {
                        if (hklmSubKeyObj != null)
                        {
                            hklmSubKeyObj.SetValue(valueName, value);
                            res = true;
                        }
                    }
                }
                catch (System.Exception e)
                {
                    ExceptionManager.SwallowException(e);
                }
            }
            // Boost runs when it is forced or when the direct write failed, so a forced call never
            // writes through the registry API.
            if (forceBoost || res == false)
            {
                try
                {
                    // Only two kinds are passed to boost: a string becomes REG_SZ, and everything
                    // else becomes REG_DWORD with its ToString() text. For example, 5 goes as
                    // "REG_DWORD","5". A null value throws here, the exception is caught below,
                    // and the method returns false.
                    string type = value.GetType() == typeof(string) ? "REG_SZ" : "REG_DWORD";
                    string val = value.ToString();
                    ActivationBoostClient abc = new ActivationBoostClient();
                    abc.WriteRegKey(hklmSubKey, valueName, type, val);
                    res = true;

                    // A forced boost write also sets the sticky flag, so after
                    // SetHKLMValueViaBoost succeeds, later calls go through boost as well.
                    useBoostFromNowOn = true;
                }
                catch (Exception exp)
                {
                    if (publishExceptions)
                    {
                        string msg = string.Format(CoreStrings.ErrorHKLMRegWriteBoost, hklmSubKey, valueName);
                        ExceptionManager.Publish(msg, exp);
                    }
                    else
                    {
                        ExceptionManager.SwallowException(exp);
                    }
                }
            }
            return res;
        }

        /// <summary>
        /// Helper method for writing an object to Local Machine registry 
        /// </summary>
        /// <param name="hklmSubKey">Name and path of subkey to write to</param>
        /// <param name="valueName">Name of registry value</param>
        /// <param name="value">Value to be written</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <returns>Flag indicating whether write was successfull</returns>
        public bool SetHKLMValue(string hklmSubKey, string valueName, object value, bool publishExceptions)
        {
            return this.SetHKLMValue(hklmSubKey, valueName, value, publishExceptions, false);
        }

        /// <summary>
        /// Helper method for writing an object to Local Machine registry 
        /// using FTActivationBoost
        /// </summary>
        /// <param name="hklmSubKey">Name and path of subkey to write to</param>
        /// <param name="valueName">Name of registry value</param>
        /// <param name="value">Value to be written</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <returns>Flag indicating whether write was successfull</returns>
        public bool SetHKLMValueViaBoost(string hklmSubKey, string valueName, object value, bool publishExceptions)
        {
            return this.SetHKLMValue(hklmSubKey, valueName, value, publishExceptions, true);
        }

        /// <summary>
        /// Helper method for deleting a key from Local Machine registry 
        /// </summary>
        /// <param name="hklmSubKey">Name and path of subkey to write to</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <returns>Flag indicating whether write was successfull</returns>
        public bool DeleteHKLMKey(string subkeyParent, string subkey, bool publishExceptions)
        {
            bool res = false;
            // Both names are checked before anything else, so a null argument throws to the caller
            // instead of being swallowed or passed to boost.
            if (subkey == null || subkeyParent == null)
            {
                throw new ArgumentNullException();
            }
            if (this.useBoostFromNowOn == false)
            {
                try
                {
                    using (RegistryKey hklmSubKeyObj = Registry.LocalMachine.OpenSubKey(subkeyParent, RegistryKeyPermissionCheck.ReadWriteSubTree))
                    {
                        // If subkeyParent does not exist, OpenSubKey returns null. The call on it
                        // then throws, which the general catch swallows, and the method falls
                        // through to boost.
                        hklmSubKeyObj.DeleteSubKeyTree(subkey);
                        res = true;
                    }
                }
                catch (ArgumentException)
                {
                    //throwed by DeleteSubKeyTree if subkey does not exist!
                    //need to swallow and continue
                    res = true;
                }
                catch (System.Exception e)
                {
                    ExceptionManager.SwallowException(e);
                }
            }

            if (res == false)
            {
                try
                {
                    ActivationBoostClient abc = new ActivationBoostClient();
                    // Boost takes one path, built by joining the parent and the child with a
                    // backslash. For example, "A\B" and "C" become "A\B\C".
                    abc.DeleteRegKey(string.Format(@"{0}\{1}", subkeyParent, subkey));
                    res = true;

                    this.useBoostFromNowOn = true;
                }
                catch (Exception exp)
                {
                    if (publishExceptions)
                    {
                        string msg = string.Format(CoreStrings.ErrorHKLMRegDeleteBoost, subkey);
                        ExceptionManager.Publish(msg, exp);
                    }
                    else
                    {
                        ExceptionManager.SwallowException(exp);
                    }
                }
            }
            return res;
        }

        /// <summary>
        /// Method to get value from HK Currnet User registry - Ther is no boost for this, only available 
        /// for non-admin users (HKLM can be accessed without boost for non-admin users)
        /// default value is supplied for cases where read operation fails.
        /// </summary>
        /// <param name="hkcuSubKey">Name and path of subkey to read from</param>
        /// <param name="valueName">Name of registry value</param>
        /// <param name="defaultValue">Default value to be returned it it cannot read value</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <returns></returns>
        public object GetHKCUValue(string hkcuSubKey, string valueName, object defaultValue, bool publishExceptions)
        {
            object objValue = defaultValue;
            try
            {
                RegistryKey hkcuSubKeyObj = null;
                #region Turn off cci formatting
                // cci----------
                using (hkcuSubKeyObj = Registry.CurrentUser.OpenSubKey(hkcuSubKey,
                RegistryKeyPermissionCheck.ReadSubTree))
                {
                    if (hkcuSubKeyObj != null)
                    {
                        objValue = hkcuSubKeyObj.GetValue(valueName, defaultValue);
                    }
                }
                // cci---------

                #endregion
                if (hkcuSubKeyObj == null)
                {
                    // A missing HKCU subkey returns the default without publishing anything. Only
                    // exceptions are reported.
                    return defaultValue;
                }
            }
            catch (System.Exception e)
            {
                // There is no boost for this, only available for non-admin
                // users (HKLM can be accessed without boost for non-admin users)
                if (publishExceptions)
                {
                    string msg = string.Format(CoreStrings.ErrorHKCURegRead, hkcuSubKey, valueName);
                    ExceptionManager.Publish(msg, e);
                }
                else
                {
                    ExceptionManager.SwallowException(e);
                }
            }
            return objValue;
        }

        /// <summary>
        /// Helper method for writing an object to HK Current User registry 
        /// </summary>
        /// <param name="hkcuSubKey">Name and path of subkey to write to</param>
        /// <param name="valueName">Name of registry value</param>
        /// <param name="value">Value to be written</param>
        /// <param name="publishExceptions">flag indicating whether exceptions should be published via FT Exception Manager</param>
        /// <returns>Flag indicating whether write was successfull</returns>
        public bool SetHKCUValue(string hkcuSubKey, string valueName, object value, bool publishExceptions)
        {
            bool res = false;
            try
            {
                // CreateSubKey opens the subkey if it exists and creates it otherwise. Any failure
                // is reported through the return value, except when publishExceptions makes it
                // published. HKCU has no boost fallback.
                using (RegistryKey hkcuSubKeyObj = Registry.CurrentUser.CreateSubKey(hkcuSubKey, RegistryKeyPermissionCheck.ReadWriteSubTree))
                {
                    if (hkcuSubKeyObj != null)
                    {
                        hkcuSubKeyObj.SetValue(valueName, value);
                        res = true;
                    }
                }
            }
            catch (System.Exception e)
            {
                if (publishExceptions)
                {
                    string msg = string.Format(CoreStrings.ErrorHKCURegWrite, hkcuSubKey, valueName);
                    ExceptionManager.Publish(msg, e);
                }
                else
                {
                    ExceptionManager.SwallowException(e);
                }
            }
            return res;

        } 
        #endregion
    }

    /// <summary>
    /// This class is used to implement trace.
    /// </summary>
    public static class Tracer
    {
        /// <summary>
        /// Verbose tracing, set  its level to 1000
        /// </summary>
        /// <param name="format">trace content</param>
        /// <param name="args">parameters for trace</param>       
        public static void TraceVerbose(string format, params object[] args)
        {
            // A larger level number marks more detailed output. Verbose is 1000 and critical is
            // 10. The level is only written into the message text, and nothing here filters by it.
            Trace(1000, format, args);
        }

        /// <summary>
        /// Critical tracing, set its level to 10
        /// </summary>
        /// <param name="format">trace content</param>
        /// <param name="args">parameters for trace</param>       
        public static void TraceCritical(string format, params object[] args)
        {
            Trace( 10, format, args);
        }

        private static void Trace(int level, string format, params object[] args)
        {
            // The format and args go through string.Format, so a literal brace in the message text
            // must be doubled, or FormatException is thrown to the caller.
            string message = string.Format(format, args);
            // The result looks like "[FTAManager:10] text". System.Diagnostics.Trace emits only
            // because TRACE is defined at the top of this file.
            string finalMessage = string.Format("[FTAManager:{0}] {1}", level, message);

            System.Diagnostics.Trace.WriteLine(finalMessage);
        }

    }
}
