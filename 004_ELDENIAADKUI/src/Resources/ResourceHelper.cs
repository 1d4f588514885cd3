using System;
using System.IO;
using System.Reflection;
using System.Collections;

namespace ELDENIA.ADK.UI.Resources
{
	/// <summary>
	/// This class contains helper functions related to using
	/// embedded resources in an assembly.
	/// </summary>
	public class ResourceHelper
	{
		protected ResourceHelper()
		{
		}

		/// <summary>
		/// Provides a stream to the contents of an embedded resource
		/// using calling assembly default namespace.
		/// </summary>
		/// <param name="partialResourceName">The partial name of the 
		/// resource to load. Partial resource name indicates that part of the resource 
		/// name is not known.</param>
		public static Stream GetManifestResourceStream(string partialResourceName)
		{
			// GetCallingAssembly resolves to whoever called this overload, so wrapping the call in
			// another helper changes which assembly is searched.
			return GetManifestResourceStream(Assembly.GetCallingAssembly(), partialResourceName);
		}


		/// <summary>
		/// Provides a stream to the contents of an embedded resource.
		/// </summary>
		/// <param name="assembly">Assemlby, which contains requered resources</param>
		/// <param name="partialResourceName">The partial name of the 
		/// resource to load. Partial resource name indicates that part of the resource 
		/// name is not known.</param>
		public static Stream GetManifestResourceStream(Assembly assembly, string partialResourceName)
		{
			Stream s = null;
			// When the attribute is absent, the name is used exactly as given.
			string defaultNamespace = GetAssemblyDefaultNamespace(assembly);
			string resourceName;

			if (defaultNamespace != null)
			{
				resourceName = defaultNamespace + "." + partialResourceName;
			}
			else
			{
				resourceName = partialResourceName;
			}
			// An exact-name lookup is tried first. The suffix search below is slower and can pick
			// a different resource.
			s = assembly.GetManifestResourceStream(resourceName);

			// If the call to GetManifestResourceStream fails using the default assembly
			// namespace, we search for the first resource file whose name ends with
			// the resource name given.
			if (s == null)
			{
				// The fallback matches on the partial name alone and ignores the default
				// namespace.
				resourceName = SearchAssemblyResourceFile(assembly, partialResourceName);
				if (resourceName != null)
				{
					s = assembly.GetManifestResourceStream(resourceName);
				}
			}

			return s;
		}

		/// <summary>
		/// Provides a value indicating the assembly's default namespace where resource files are embedded.
		/// </summary>
		public static string GetAssemblyDefaultNamespace()
		{
			return GetAssemblyDefaultNamespace(Assembly.GetCallingAssembly());
		}

		/// <summary>
		/// Provides a value indicating the assembly's default namespace where resource files are embedded.
		/// </summary>
		/// <param name="assembly">The assembly.</param>
		public static string GetAssemblyDefaultNamespace(Assembly assembly)
		{
			string defaultNamespace = null;

			// With AllowMultiple=false there can be at most one attribute, so taking index zero is
			// sufficient.
			AssemblyDefaultNamespaceAttribute[] attributes =
				(AssemblyDefaultNamespaceAttribute[])
				assembly.GetCustomAttributes
				(typeof(AssemblyDefaultNamespaceAttribute), true);

			// We only consider the first one we find.
			if (attributes != null && attributes.Length > 0)
			{
				defaultNamespace = attributes[0].DefaultNamespace;
			}

			return defaultNamespace;
		}


		/// <summary>
		/// Attempts to find an embedded resource whose name ends with ".resources".
		/// </summary>
		/// <remarks>
		/// Will only look for assemblies with default resource name [ASSEMBLY_NAME].resources for the
		/// name of the embedded assembly.
		/// </remarks>
		/// <param name="assembly">Add-In assembly</param>
		/// <returns>Resource name, which has been found or <see langword="null"/> if no 
		/// resource was found.</returns>
		public static string SearchAssemblyResourceFile(Assembly assembly)
		{
			// The default suffix is "<assembly simple name>.resources".
			return SearchAssemblyResourceFile(assembly, assembly.GetName().Name + ".resources");
		}

		/// <summary>
		/// Attempts to find an embedded resource whose name ends with <paramref name="partialResourceName"/>.
		/// </summary>
		/// <param name="assembly">Assembly</param>
		/// <param name="partialResourceName">Partial (for examle <c>.resources</c>) name of the resource,
		/// which must be found in the resouce file.</param>
		/// <returns>Found resource or <see langword="null"/> if no resource was found</returns>
		public static string SearchAssemblyResourceFile
			(Assembly assembly, string partialResourceName)
		{
			string matchFound = null;
			//type of the resource if resource deals with some resource file.
			string resourceType = partialResourceName;

			//first searching for all avaliable resources
			ArrayList matches = new ArrayList();
			// The names are copied into a list so that non-matches can be removed while iterating.
			matches.AddRange(assembly.GetManifestResourceNames());

			//keeping only resources whose name ends with the required name
			for (int i = matches.Count - 1; i >= 0; i--)
			{
				string arg = (string)matches[i];

				// EndsWith uses culture-sensitive comparison and is case-sensitive.
				if (!arg.EndsWith(resourceType))
					matches.Remove(arg);
			}

			//If there are any matches we take the first resource file.
			//If there is more than one match such as due to multiple widgets
			//implemented in a single assembly then we take the least namespace deep
			//match. That should be the actual place where we embedded resources.
			if (matches.Count > 0)
			{
				if (matches.Count > 1)
				{
					int leastDepthMatchIndex = 0;
					int leastDepth = 5000; //set high so any reasonable namespace will have fewer levels
					int depth;
					foreach (string matched in matches)
					{
						// Depth is counted as dot-separated segments. "A.B.res.resources" gives 4.
						depth = matched.Split('.').Length;
						// The strict < keeps the earliest name among equal depths, so the order of
						// GetManifestResourceNames decides ties.
						if (depth < leastDepth)
						{
							leastDepthMatchIndex = matches.IndexOf(matched);
							leastDepth = depth;
						}
					}

					matchFound = (string)matches[leastDepthMatchIndex];
				}
				else
				{
					matchFound = (string)matches[0];
				}
			}

			return matchFound;
		}
	}
}
