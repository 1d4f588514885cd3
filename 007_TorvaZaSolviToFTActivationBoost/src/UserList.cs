using System;
using System.Collections.Generic;
using Microsoft.Win32;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    // Provides a list of all users on the box
    internal class UserList : IUserList
    {
        // Returns a list of all users except a given user name
        public List<string> AllExcept( string skipUser )
        {
            // Each subkey of HKEY_USERS is named for a loaded user profile, plus the .DEFAULT
            // profile and the "_Classes" keys paired with users.
            string[] subKeyNames = Microsoft.Win32.Registry.Users.GetSubKeyNames();
            List<string> result = new List<string>( subKeyNames.Length );

            foreach (string user in subKeyNames)
            {
                // Names are compared and returned in upper case, so callers get upper-case names
                // and matching ignores case.
                string userUpper = user.ToUpper();

                // Add the user unless it's .DEFAULT or one of the class keys.
                if (!(userUpper == ".DEFAULT") &&
                    !userUpper.EndsWith( "_CLASSES" ))
                {
                    // Add the user to the list unless it's the one to skip...
                    if ((null == skipUser) ||
                        (userUpper != skipUser.ToUpper()))
                    {
                        result.Add( userUpper );
                    }
                }
            }

            return result;
        }

        // Returns a list of all users.
        public List<string> All()
        {
            return AllExcept( null );
        }
    }
}
