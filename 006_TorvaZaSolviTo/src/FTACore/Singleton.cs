/*
 * Lazily creates one instance of T, with a separate static per closed type. It takes a lock and
 * checks again inside so that only one instance is built. A type with any public constructor
 * triggers InvalidOperationException; otherwise the non-public constructor is invoked through
 * Activator.CreateInstance(type, true).
 */
using System;
using System.Reflection;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// Lazily creates one shared instance of a type that has no public constructors.
    /// </summary>
    public class Singleton<T> where T : class
    {
        private static T sharedInstance = default(T);
        private static object initLock = new object();

        public static T SharedInstance
        {
            get
            {
                if (sharedInstance == null)
                    CreateInstance();
                return sharedInstance;
            }
        }

        private static void CreateInstance()
        {
            lock (initLock)
            {
                if (sharedInstance == null)
                {
                    Type type = typeof(T);
                    ConstructorInfo[] publicConstructors = type.GetConstructors();
                    if (publicConstructors.Length > 0)
                        throw new InvalidOperationException();
                    sharedInstance = (T)Activator.CreateInstance(type, true);
                }
            }
        }
    }
}
