using System;
using System.Diagnostics;
using System.Reflection;

namespace TorvaZa.SolviTo.ExceptionManagement
{
    /// <summary>
    /// Publishes exceptions to the trace listeners, records swallowed ones, and builds exceptions
    /// of a given type with a message for the user.
    /// </summary>
    public static class ExceptionManager
    {
        public static void Publish(Exception e)
        {
            Trace.TraceError("Exception published: {0}", e);
        }

        public static void Publish(string message, Exception e)
        {
            Trace.TraceError("{0}\n{1}", message, e);
        }

        /// <summary>
        /// For exceptions that are expected and handled where they are caught.
        /// </summary>
        public static void SwallowException(Exception e)
        {
            Trace.TraceWarning("Exception swallowed: {0}", e.Message);
        }

        public static void SwallowException(Exception e, string message)
        {
            Trace.TraceWarning("Exception swallowed: {0} {1}", message, e.Message);
        }

        /// <summary>
        /// An exception of the given type carrying the message.
        /// </summary>
        public static Exception CreateException(string message, Type exceptionType)
        {
            return (Exception)Activator.CreateInstance(exceptionType, message);
        }

        /// <summary>
        /// An exception of the same type as the original with the new message and the original as
        /// inner exception; a plain Exception when the type can't be built that way.
        /// </summary>
        public static Exception CloneException(string message, Exception original)
        {
            Type type = original.GetType();
            ConstructorInfo withInner = type.GetConstructor(new Type[] { typeof(string), typeof(Exception) });
            if (withInner != null)
            {
                return (Exception)withInner.Invoke(new object[] { message, original });
            }
            return new Exception(message, original);
        }
    }
}
