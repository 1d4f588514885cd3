/*
 * Static trace helpers that format a caller description plus messages and send them to Trace. The
 * #define TRACE keeps the Trace.WriteLine calls in this file compiled. Every public WriteLine is
 * marked Conditional("LOG"), so the compiler drops calls to them from any calling code that does
 * not define LOG. Extra messages are appended in order, each preceded by ": ".
 */
#define TRACE
using System;
using System.Diagnostics;
using System.Reflection;

namespace ELDENIA.ADK.UI.Logging
{
    public class Log
    {
        public Log()
        {
        }

        /// <summary>
        /// Example: WriteLine(this, "Load", true, "a") from class Foo writes "Foo.Load:  - Start:
        /// a", with two spaces because the format already puts a space before the " - Start" text.
        /// </summary>
        [Conditional("LOG")]
        public static void WriteLine(object obj, string method, bool isStarting, params string[] messages)
        {
            string text = string.Format("{0}.{1}: {2}", obj.GetType().Name, method, isStarting ? " - Start" : " - Finish");
            if (messages != null)
            {
                foreach (string message in messages)
                    text = text + ": " + message;
            }
            Trace.WriteLine(text);
        }

        /// <summary>
        /// Example: WriteLine(this, "Load", "a", "b") from class Foo writes "Foo.Load: a: b".
        /// </summary>
        [Conditional("LOG")]
        public static void WriteLine(object obj, string method, params string[] messages)
        {
            string text = string.Format("{0}.{1}", obj.GetType().Name, method);
            if (messages != null)
            {
                foreach (string message in messages)
                    text = text + ": " + message;
            }
            Trace.WriteLine(text);
        }

        // Prefixes the messages with the method found at the given position of the call stack
        [Conditional("LOG")]
        public static void WriteLine(int stackPos, params string[] messages)
        {
            string text = "";
            // Passing true captures file information so GetFileLineNumber can report a line; it
            // reports 0 when no symbol data is available.
            StackTrace trace = new StackTrace(true);
            // Frame 0 is this method itself, so stackPos 1 names its direct caller; this check
            // keeps GetFrame within the captured frames, and otherwise only the messages are
            // written.
            if (trace.FrameCount >= stackPos + 1)
            {
                StackFrame frame = trace.GetFrame(stackPos);
                if (frame != null)
                {
                    MethodBase method = frame.GetMethod();
                    if (method != null)
                    {
                        Type declaringType = method.DeclaringType;
                        if (declaringType != null)
                        {
                            // Produces text such as "NS.Foo.Bar(String, Int32)", listing parameter
                            // type names without namespaces.
                            text = declaringType.FullName + "." + method.Name + "(";
                            bool first = true;
                            foreach (ParameterInfo parameter in method.GetParameters())
                            {
                                if (!first)
                                    text += ", ";
                                else
                                    first = false;

                                text += parameter.ParameterType.Name;
                            }
                            text += ")";
                        }
                    }
                    // The "(lineN)" suffix is appended whenever a frame exists, even when its
                    // method or declaring type could not be named.
                    text += string.Format("(line{0})", frame.GetFileLineNumber());
                }
            }
            if (messages != null)
            {
                foreach (string message in messages)
                    text = text + ": " + message;
            }
            Trace.WriteLine(text);
        }

        [Conditional("LOG")]
        public static void WriteLine(params string[] messages)
        {
        }

        [Conditional("LOG")]
        public static void WriteLine(Exception exceptionObject)
        {
            // Trace.WriteLine(object) writes the exception's ToString, which includes its message
            // and stack trace.
            Trace.WriteLine(exceptionObject);
        }
    }
}
