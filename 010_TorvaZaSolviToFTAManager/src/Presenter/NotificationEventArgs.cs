/*
 * Holds an optional set of named values sent along with a notification, creating the dictionary
 * only on the first write.
 */
using System;
using System.Collections.Generic;

namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    internal class NotificationEventArgs : EventArgs
    {
        #region private members
        private Dictionary<string, object> userData;
        #endregion
        #region properties
        /// <summary>
        /// A missing key, or no data at all, reads as null, so an absent key looks the same as a
        /// stored null; setting a key overwrites it.
        /// </summary>
        public object this[string key] 
        {
            get
            {
                if (userData == null)
                {
                    return null;
                }

                if (userData.ContainsKey(key))
                {
                    return userData[key];
                }

                return null;
            }
            set
            {
                if (userData == null)
                {
                    userData = new Dictionary<string, object>();
                }

                userData[key] = value;
            }
        }
        #endregion
    }
}
