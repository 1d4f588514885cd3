using System;
using System.Linq;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using System.Resources;
using System.Reflection;
using System.IO;
using System.Security;

namespace ELDENIA.ADK.UI.ToolWindows
{
    /// <summary>
    /// Resource manager that merges the embedded .resources files declared by
    /// PGWResourceFileAttribute on a type and its base types into one resource set, with lookups
    /// ignoring case.
    /// </summary>
    public class PGWResourceManager: ResourceManager
    {
        /// <summary>
        /// ".resources" string constant, used in GetResourceFileName()
        /// </summary>
        protected const string RESOURCE_FILE_EXTENSION = ".resources";
        /// <summary>
        /// en
        /// </summary>
        protected const string NEUTRAL_CULTURE_LANGUAGUE = "en";

        private ResourceSet CurrentResourceSet;

        public PGWResourceManager(Type type, CultureInfo culture)
        {
            if (null == type)
                throw new ArgumentNullException("type");

            if (culture == null)
                culture = CultureInfo.CurrentUICulture;

            this.CurrentCultureInfo = culture;

            this.SourceType = type;
            this.IgnoreCase = true;

            // The merged set is built once here and reused by every GetString call until a
            // different culture is requested.
            CurrentResourceSet = InternalGetResourceSet(CurrentCultureInfo, true, true);
        }

        public CultureInfo CurrentCultureInfo { get; private set; }
        private Type SourceType { get; set; }

        [System.Runtime.TargetedPatchingOptOut("Performance critical to inline this type of method across NGen image boundaries")]
        public override string GetString(string name)
        {
            if (string.IsNullOrEmpty(name))
            {
                throw new ArgumentNullException("name");
            }

            // Lookup goes only to the merged set, never through the base ResourceManager's culture
            // fallback.
            return this.CurrentResourceSet.GetString(name, this.IgnoreCase);
        }

        [SecuritySafeCritical]
        public override string GetString(string name, CultureInfo culture)
        {
            // A null culture or the current culture reuses the cached set; any other culture
            // rebuilds it and becomes the new current culture for later calls.
            if ((null != culture) && (culture != CurrentCultureInfo))
            {
                this.CurrentCultureInfo = culture;
                CurrentResourceSet = InternalGetResourceSet(this.CurrentCultureInfo, true, true);
            }

            return this.GetString(name);
        }

        /// <summary>
        /// starting from type that has been sent to constructor - go through own resource files and parents
        /// </summary>
        /// <param name="culture"></param>
        /// <param name="createIfNotExists"></param>
        /// <param name="tryParents"></param>
        /// <returns>PGWResourceSet - which has all resources seamed, </returns>
        protected override ResourceSet InternalGetResourceSet(CultureInfo culture, bool createIfNotExists, bool tryParents)
        {
            // The culture argument is not used; file names are built from CurrentCultureInfo, so
            // callers must set that property first.
            ResourceSet currentRS = null;

            // Get all of the embedded resources
            List<Stream> manifestResourceStreams = new List<Stream>();

            Type texyType = this.SourceType;
            // Resources are read only from the assembly of the starting type, even for base types
            // declared in other assemblies.
            Assembly assembly = texyType.Assembly;

            // The walk stops before PGWBase, so attributes on PGWBase itself and its ancestors are
            // never read. Streams are added derived-first.
            do
            {
                // Get the custom attributes for the resource file.
                PGWResourceFileAttribute[] pgwResourceAttr =
                    (texyType.GetCustomAttributes(typeof(PGWResourceFileAttribute), false) as PGWResourceFileAttribute[]);

                // If the attribute is found, the try to get the assembly resource itself
                if ((null != pgwResourceAttr) && (pgwResourceAttr.Length > 0))
                {
                    try
                    {
                        // Get the full name of the resoure given the base file name as specified in
                        //   the attribute and the given culture
                        string resourceFileName = this.GetResourceFileName(pgwResourceAttr[0].ResourceFile, this.CurrentCultureInfo);

                        // Get the resource stream from the "Resources" manifest
                        Stream resStream = assembly.GetManifestResourceStream(resourceFileName);

                        // Falls back to the neutral file name when no culture-specific file is
                        // embedded, e.g. "Foo.de.resources" missing falls back to "Foo.resources".
                        if (resStream == null)
                        {
                            resourceFileName = this.GetResourceFileName(pgwResourceAttr[0].ResourceFile, null);
                            resStream = assembly.GetManifestResourceStream(resourceFileName);
                        }

                        if (resStream != null)
                        {
                            manifestResourceStreams.Add(resStream);
                        }
                    }
                    catch (Exception e)
                    {
                        // A failure on one type is reported and the walk continues with the base
                        // type.
                        CReports.ReportError(e);
                    }
                }

                // Move up the object tree to the next base type
                texyType = texyType.BaseType;

            } while ((null != texyType) && (texyType != typeof(PGWBase)));

            // Create a PGWResourceSet based on the embedded resource streams
            if (manifestResourceStreams.Count > 0)
            {
                currentRS = new PGWResourceSet(manifestResourceStreams.ToArray());
            }

            // With createIfNotExists, callers get an empty set instead of null, so GetString never
            // hits a null set.
            if ((null == currentRS) && createIfNotExists)
            {
                //... just to escape NULL checking, if nothing were found - return empty PGWResourceSet
                return new PGWResourceSet();
            }

            return currentRS;
        }

        /// <summary>
        /// Controls the naming conventions when looking for the resources
        /// </summary>
        /// <param name="baseResFileName"></param>
        /// <param name="culture"></param>
        /// <returns></returns>
        protected virtual string GetResourceFileName(string baseResFileName, CultureInfo culture)
        {
            StringBuilder sb = new StringBuilder(255);
            sb.Append(baseResFileName);

            // Builds "<base>.<two-letter language>.resources", e.g. "Trace" with German gives
            // "Trace.de.resources". English and a null culture give "Trace.resources".
            if (culture != null && culture.TwoLetterISOLanguageName != NEUTRAL_CULTURE_LANGUAGUE)
            {
                sb.Append('.');
                sb.Append(culture.TwoLetterISOLanguageName);
            }
            sb.Append(RESOURCE_FILE_EXTENSION);
            return sb.ToString();
        }
    }
}
