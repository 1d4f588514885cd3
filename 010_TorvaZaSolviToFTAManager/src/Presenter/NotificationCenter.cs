/*
 * Keeps one process-wide map from a notification name to a combined handler delegate, so senders
 * and observers only need to share the name string. AddObserver chains handlers onto that
 * delegate. RemoveObserver takes off the handlers of a given object and drops the name once none
 * are left. PostNotification calls the combined delegate on the caller's thread. Every read or
 * write of the map locks the dictionary itself, but handlers run outside that lock.
 */
using System;
using System.Collections.Generic;

namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    internal static class NotificationCenter
    {
        #region public methods
        public static void AddObserver(NotificationHandler observer, string notificationName)
        {
            lock (notificationDictionary)
            {
                if (!notificationDictionary.ContainsKey(notificationName))
                {
                    notificationDictionary.Add(notificationName, observer);
                }
                else
                {
                    // Delegate combination appends, so adding the same handler twice makes it run
                    // twice per post.
                    notificationDictionary[notificationName] += observer;
                }
            }
        }
        
        /// <summary>
        /// Matches on the handler's target object, not on the handler, so every method of that
        /// object observing this name is removed; static handlers have a null target.
        /// </summary>
        public static void RemoveObserver(object target, string notificationName)
        {
            lock (notificationDictionary)
            {
                if (notificationDictionary.ContainsKey(notificationName))
                {
                    // Matches are gathered first because each subtraction below replaces the
                    // stored delegate.
                    List<NotificationHandler> removeList = new List<NotificationHandler>();
                    Delegate[] list = notificationDictionary[notificationName].GetInvocationList();

                    foreach (Delegate del in list)
                    {
                        NotificationHandler h = (NotificationHandler)del;
                        if (h.Target == target)
                        {
                            removeList.Add(h);
                        }
                    }

                    foreach (NotificationHandler h in removeList)
                    {
                        notificationDictionary[notificationName] -= h;
                    }

                    // Subtracting the last handler leaves null; dropping the key keeps a missing
                    // entry as the only "no observers" state.
                    if (notificationDictionary[notificationName] == null)
                    {
                        notificationDictionary.Remove(notificationName);
                    }
                }
            }
        }

        public static void RemoveObserver(object target)
        {
            // Monitor locks are re-entrant, so the nested RemoveObserver can take this lock again;
            // keys are copied because that call may remove entries mid-loop.
            lock (notificationDictionary)
            {
                List<string> keyList = new List<string>(notificationDictionary.Keys);
                foreach (string key in keyList)
                {
                    RemoveObserver(target, key);
                }
            }    
        }
        
        public static void PostNotification(object sender, string notificationName, NotificationEventArgs args)
        {
            NotificationHandler handler;
            // Only the lookup is locked; delegates are immutable, so the fetched handler is a
            // snapshot that handlers may change subscriptions against without deadlocking.
            lock (notificationDictionary)
            {
                notificationDictionary.TryGetValue(notificationName, out handler);
            }
            if (handler != null)
            {
                handler(sender, args);
            }
            else
            {
                FTACore.Tracer.TraceVerbose("{0} sent unobserved notification \"{1}\"", sender.ToString(), notificationName);
            }
        }
        
        public static void PostNotification(object sender, string notificationName)
        {
            // Handlers always get an args object, never null, so they can index it directly.
            PostNotification(sender, notificationName, new NotificationEventArgs());
        }
        #endregion        

        #region private members
        private static Dictionary<string, NotificationHandler> notificationDictionary = new Dictionary<string, NotificationHandler>();
        #endregion        
    }
}
