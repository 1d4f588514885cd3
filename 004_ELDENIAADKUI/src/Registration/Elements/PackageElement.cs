using System;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    /// <summary>
    /// One package entry under applicationPackages, matched by id.
    /// </summary>
    public class PackageElement : ApplicationPackagesElement
    {
        //constants
        private const string NODE_NAME = "package";

        //local members
        string m_PackageID;
        string m_PackagePrefix;
        VersionNumber m_Version;

        //The default ADK for the package. If user does not specify an value/path in the constructor
        //this .ADK filename will be used instead. 
        private string m_DefaultPath;

		/// <summary>
		///  Initializez an instance of PackageElement class
		/// </summary>
		/// <param name="oRegistry">Registry Document</param>
		/// <param name="sID">ID attr for package (ex: O3.ConnectedVLab)</param>
		/// <param name="sPrefix">string to be pre-appended to all 'strings' loaded for this package (ex: O3_)</param>
		/// <param name="sDefaultPath">path to include when loading the ADKs for this package. (full path)</param>
		/// <param name="sVersion">The version number of this package. This can be used by other packages to check 
		///  for compatibility issues. NOTE: This is no way related to the 'revision' number property of a package.
		///  Revision numbers are used to detmine when a specific ADK overrides a registry info from a different ADK. 
		///  VERSION numbers (this), are used to determine functionality within a package.
		///  For instance, O3 s 1.5.x.x. A port event managment pacakge may determine the presense of O3 and then check for version
		///  number 'Greater than or equal to' '1.5.x.x', determining if the functionality to add a 'port event parameter'
		///  exist (the packge was sure to set it's packge version number so the developer knows what ADKs are available in the O3 
		///  pacakge</param>
        public PackageElement(Registry oRegistry, string sID, string sPrefix,string sDefaultPath, VersionNumber sVersion)
            : base(oRegistry)
        {
            m_PackageID = sID;
            m_PackagePrefix = sPrefix;
            m_DefaultPath = sDefaultPath;
            m_Version = sVersion;
            m_NodeName = NODE_NAME;
            // Package attributes are not cleared here, unlike RestoreNode, so an existing entry
            // keeps its prefix and defaultPath.
            RestoreNode2("package[@id='" + sID + "']");
        }

        /// <summary>
        /// A version of -1.-1.-1.-1 serves as "no version", so an existing stored version is left
        /// as is.
        /// </summary>
        public PackageElement(Registry oRegistry, string sID) :
            this(oRegistry, sID, null, null, new VersionNumber(-1, -1, -1, -1))
        {
        }

        /// <summary>
        /// Returns -1.-1.-1.-1 when no package with that id exists.
        /// </summary>
        public static VersionNumber CurrentVersion(Registry oRegistry, string sPackageID)
        {
            if (oRegistry == null)
            {
                CReports.ReportError(new System.Exception("Null reference to registry document."));
            }

            VersionNumber ver;
            CRegistryNode packageNode;
            packageNode = oRegistry.SelectSingleNode("//package[@id='" + sPackageID + "']");
            
            if (packageNode == null)
            {
                ver = new VersionNumber(-1, -1, -1, -1);
            }
            else 
            {
                ver = new VersionNumber(packageNode.Attributes["version"]);            
            }
            return ver;
        }
        /// <summary>
        /// Creates the package node with the given attributes, or selects the existing one and only
        /// updates its version.
        /// </summary>
        protected void RestoreNode2(string sXPath)
        {
            CRegistryNode oNode;                        

            oNode = m_Node.SelectSingleNode(sXPath);
            if (oNode == null)
            {
                m_Node = m_Node.AddRegistryNode(NodeName);

                m_Node.Attributes.AddAttribute("id", this.m_PackageID);                 
                if (m_PackagePrefix != null)
                {
                    m_Node.Attributes.AddAttribute("prefix", this.m_PackagePrefix);
                }
                if (m_DefaultPath != null)
                {
                    m_Node.Attributes.AddAttribute("defaultPath", this.m_DefaultPath);
                }
                // ValidDigit of 0 means no usable version, and no version attribute is written.
                if (m_Version.ValidDigit != 0)
                {
                    m_Node.Attributes.AddAttribute("version", this.m_Version.ToString());
                }
            }
            else
            {                
                this.m_Node = oNode;                

                VersionNumber oVersionNode = new VersionNumber(m_Node.Attributes["version"]);
                // The stored version is replaced only when it is absent or has fewer valid digits
                // than the new one; numeric size is not compared.
                if (oVersionNode.ValidDigit == 0 || oVersionNode.ValidDigit < m_Version.ValidDigit)
                {
                    if(m_Version.ValidDigit != 0) 
                    {
                        m_Node.Attributes.AddAttribute("version", this.m_Version.ToString());
                    }
                }

            }
        }
        /// <summary>
        /// Detaches this node from its parent and keeps the node returned by RemoveRegistryNode as
        /// m_Node.
        /// </summary>
        public virtual void Remove()
        { 
            CRegistryNode oNode = m_Node.ParentNode;
            m_Node = oNode.RemoveRegistryNode(m_Node);
        }
    }
}
