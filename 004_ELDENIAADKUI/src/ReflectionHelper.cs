/*
 * Finds types by name in assemblies located by name or path, checks their base classes, creates
 * instances and reads or writes members by name. File-based lookups pass through ProbeAssembly,
 * which tries assembly-name loading and then several file paths, before
 * GetTypeFromAssembly(Assembly, ...) resolves the class. These lookups report failure by throwing:
 * FileNotFoundException for a missing assembly, NotImplementedException for an unknown class,
 * NotSupportedException for a wrong base type. Only the search over already-loaded assemblies
 * returns null instead.
 */
using System;
using System.Reflection;
using System.Collections;
using System.Collections.Generic;

using Directory = System.IO.Directory;
using File = System.IO.File;
using FileNotFoundException = System.IO.FileNotFoundException;

namespace ELDENIA.ADK.UI
{
    public class ReflectionHelper
    {
        // assemblyString is the name of the assembly, not its path
        // (the name of the assembly without the file extension .dll or .exe) 
        // e.g.: "assemblyString" - NOT "ADK.assemblyString.dll" 
        public static Type GetTypeFromAssemblyString(string assemblyString, string NamespaceClassName)
        {
            return GetTypeFromAssemblyString(assemblyString, null, NamespaceClassName);
        }
        /// <summary>
        /// BaseType is a full type name matched against the class's ancestors; passing null skips
        /// that check.
        /// </summary>
        public static Type GetTypeFromAssemblyString(string assemblyString, string BaseType, string NamespaceClassName) 
        {
            Assembly assembly = Assembly.Load(assemblyString);
            if (assembly == null) 
            {
                throw new FileNotFoundException("Could not find the file specified. Assembly string'" + assemblyString + "'.");
            }

            Type t = null;
            try
            {
                // Assembly.GetType returns null for an unknown name, and any exception it throws
                // is swallowed, so both cases end in the NotImplementedException below.
                t = assembly.GetType(NamespaceClassName);
            }
            catch { }

            if (t == null) 
            {
                throw new NotImplementedException("Unknown namespace or classname: " + NamespaceClassName);
            }
            // The whole base chain is compared here, as in the overload taking an Assembly.
            if (BaseType != null &&
                !InheritsClass(t, BaseType))
            {
                throw new NotSupportedException("Class not supported. Assembly: " + assemblyString);
            }
            return t;
        }
        /// <summary>
        /// Unlike the other overloads, this one searches every loaded assembly and returns null,
        /// not an exception, when none contains the type.
        /// </summary>
        public static Type GetTypeFromAssembly(string NamespaceClassName)
        {
            return GetTypeFromLoadedAssemblies(NamespaceClassName);
        }
        public static Type GetTypeFromAssembly(string FileName, string NamespaceClassName)
        {
            return GetTypeFromAssembly(FileName, null, NamespaceClassName);
        }
        public static Type GetTypeFromAssembly(string FileName, string BaseType, string NamespaceClassName)
        {
            Assembly assembly = ProbeAssembly(FileName);
            if (assembly == null)
            {
                throw new FileNotFoundException("Could not find the file specified. Assembly '" + FileName + "'.");
            }

            return GetTypeFromAssembly(assembly, BaseType, NamespaceClassName);
        }

        /// <summary>
        /// The base check walks BaseType only, so interfaces never match and the class itself does
        /// not count: for Foo : Bar, "NS.Bar" passes but "NS.Foo" throws.
        /// </summary>
        public static Type GetTypeFromAssembly(Assembly assembly, string BaseType, string NamespaceClassName)
        {
            Type t = null;
            try
            {
                t = assembly.GetType(NamespaceClassName);
            }
            catch { }
            
            if (t == null)
            {
                throw new NotImplementedException("Unknown namespace or classname: " + NamespaceClassName);
            }
            if (BaseType != null &&
                !InheritsClass(t, BaseType))
            {
                throw new NotSupportedException("Class not supported. Assembly: " + assembly.Location);
            }
            return t;
        }
        /// <summary>
        /// A name not ending in .dll or .exe is first tried as an assembly name, then matched
        /// against loaded assemblies by simple name; failures there are swallowed. Paths follow:
        /// BaseDirectory + FileName, then FileName relative to the current directory, then each
        /// RelativeSearchPath entry. For "P.dll", base "C:\app\" and search path "bin;lib" the
        /// order is C:\app\P.dll, P.dll, C:\app\bin\P.dll, C:\app\lib\P.dll.
        /// </summary>
        public static Assembly ProbeAssembly(string FileName)
        {
            if (ShouldBeAssemblyPartialName(FileName))
            {
                try
                {
                    return Assembly.Load(new AssemblyName(FileName));
                }
                catch (Exception) { /*suppressed*/}

                try
                {
                    return GetLoadedAssemblyFromPartialName(FileName);
                }
                catch (Exception) { /*suppressed*/ }
            }

            // In a console application, initialized with a new AppDomain, 
            // this value may be on the path to the app (AppDomain.CurrentDomain.BaseDirectory   + AppDomain.CurrentDomain.RelativeSearchPath).
            string dir = AppDomain.CurrentDomain.BaseDirectory;

            List<string> probeList =
            new List<string>(new string[] { dir + FileName, // just in case...
                                          FileName // then use the pwd for any other relative paths
                                         });
            Assembly ret = TryLoadAssembly(probeList);
            if (ret != null) { return ret; }

            string rsp = AppDomain.CurrentDomain.RelativeSearchPath;

            if (rsp != null && rsp != "")
            {
                probeList.Clear();
                // Search-path entries are separated by ';', '/' is normalised to '\', and empty
                // entries are skipped.
                rsp = rsp.Replace("/", "\\");

                foreach (string path in rsp.Split(';'))
                    if (path != "")
                        probeList.Add(dir + path + "\\" + FileName);
            }

            ret = TryLoadAssembly(probeList);
            if (ret != null) { return ret; }

            throw new FileNotFoundException("Could not find the file specified. Assembly '" + FileName + "'.");
        }
        /// <summary>
        /// The extension test ignores case; any other name, including dotted ones like "Foo.Bar",
        /// is treated as an assembly name.
        /// </summary>
        static bool ShouldBeAssemblyPartialName(string name)
        {

            if (!name.ToLower().EndsWith(".exe") &&
                !name.ToLower().EndsWith(".dll"))
                return true;
            else
                return false;
        }
        /// <summary>
        /// Returns the first path that Assembly.LoadFrom accepts; failing paths are skipped
        /// silently, and null means none loaded.
        /// </summary>
        static Assembly TryLoadAssembly(IEnumerable<string> probeList)
        {
            Assembly ret;

            foreach (string s in probeList)
                try
                {
                    ret = Assembly.LoadFrom(s);
                    return ret;
                }
                catch (Exception)
                {
                    // suppressed...
                }
            return null;
        }
        /// <summary>
        /// AssemblyName reduces a display name such as "Foo, Version=..." to its simple name, which
        /// is compared ignoring case; no match throws FileNotFoundException.
        /// </summary>
        static Assembly GetLoadedAssemblyFromPartialName(string partialName)
        {
            string sAssemblyName = new AssemblyName(partialName).Name;

            foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
                if (String.Compare(a.GetName().Name, sAssemblyName, true) == 0)

                    return a;

            throw new FileNotFoundException(partialName);
        }
        /// <summary>
        /// Matches by the file-name part of each loaded assembly's Location, ignoring case and
        /// directory.
        /// </summary>
        static Assembly GetLoadedAssemblyFromFileName(string fileName)
        {
            string filename = System.IO.Path.GetFileName(fileName);

            foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
                if (String.Compare(System.IO.Path.GetFileName(a.Location), filename, true) == 0)
                    return a;

            throw new FileNotFoundException(fileName);
        }
        /// <summary>
        /// Chooses the match by simple name or by file name using the same extension test as
        /// ProbeAssembly.
        /// </summary>
        static Assembly GetLoadedAssembly(string name)
        {
            if (ShouldBeAssemblyPartialName(name))
                return GetLoadedAssemblyFromPartialName(name);
            else
                return GetLoadedAssemblyFromFileName(name);
        }

        /// <summary>
        /// Returns the first loaded assembly, in AppDomain order, that contains the type;
        /// per-assembly failures are swallowed, so null means no match.
        /// </summary>
        static Type GetTypeFromLoadedAssemblies(string type)
        {
            Type t = null;
            try
            {
                foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
                {

                    try
                    {
                        t = GetTypeFromAssembly(a, null, type);
                        break;
                    }
                    catch { /* suppressed! */ }

                }
            }
            catch
            {
                // suppressed!
            }
            return t;
        }
        public static object CreateInstance(Type type, object[] args)
        {
            // Activator binds args to a public constructor by count and argument types.
            return Activator.CreateInstance(type, args);
        }

        // This version allows for various bindingFlags to be set 
        public static object CreateInstance(Type type, BindingFlags bindingFlags, object[] args)
        {
            // The null binder and culture arguments select the default binder and the current
            // culture.
            return Activator.CreateInstance(type, bindingFlags, null, args, null);
        }

        /// <summary>
        /// Compares full names of ancestors only: the type itself and its interfaces are never
        /// matched, and System.Object matches any class.
        /// </summary>
        public static bool InheritsClass(Type type, string baseClass)
        {
            Type b = type.BaseType;
            while (b != null)
            {
                if (b.FullName == baseClass)
                    return true;

                b = b.BaseType;
            }
            return false;
        }

        public static bool InheritsClass(Type classType, Type baseType)
        {
            // IsSubclassOf is also false when both types are the same.
            return classType.IsSubclassOf(baseType);
        }

        public static bool ImplementsInterface(Type type, string interfaceName)
        {
            Type i = type.GetInterface(interfaceName);
            if (i != null)
                return true;

            return false;
        }


        /// <summary>
        /// Only instance fields are searched; private fields declared on a base class are not
        /// returned, so classImplementationType should be the declaring type.
        /// </summary>
        static FieldInfo GetFieldInfo(string fieldName, Type classType)
        {
            FieldInfo i = classType.GetField(fieldName,
                                             BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.GetField);

            return i;
        }

        static PropertyInfo GetPropertyInfo(string propertyName, Type classType)
        {
            // Same lookup rules as GetFieldInfo, applied to instance properties.
            PropertyInfo p = classType.GetProperty(propertyName,
                                                   BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.GetProperty | BindingFlags.SetProperty);
            return p;
        }

        /// <summary>
        /// Returns null both when the field does not exist and when its value is null.
        /// </summary>
        public static object GetFieldValue(string fieldName, object objectInstance, Type classImplementationType)
        {
            object retVal = null;
            FieldInfo i = GetFieldInfo(fieldName, classImplementationType);
            if (i != null)
                retVal = i.GetValue(objectInstance);

            return retVal;
        }

        /// <summary>
        /// Does nothing when no such field exists.
        /// </summary>
        public static void SetFieldValue(string fieldName, object objectInstance, Type classImplementationType, object newValue)
        {
            FieldInfo i = GetFieldInfo(fieldName, classImplementationType);
            if (i != null)
                i.SetValue(objectInstance, newValue);
        }

        public static object GetPropertyValue(string propertyName, object objectInstance, Type classImplementationType)
        {
            object retVal = null;
            PropertyInfo p = GetPropertyInfo(propertyName, classImplementationType);
            if (p != null)
                retVal = p.GetValue(objectInstance, null);

            return retVal;
        }

        /// <summary>
        /// Does nothing when no such property exists.
        /// </summary>
        public static void SetPropertyValue(string propertyName, object objectInstance, Type classImplementationType, object newValue)
        {
            PropertyInfo p = GetPropertyInfo(propertyName, classImplementationType);
            if (p != null)
                p.SetValue(objectInstance, newValue, null);
        }

    }
}
