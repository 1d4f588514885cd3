/*
 * Keeps the set of rehostable activations, built either from saved XML or by parsing local
 * activation files, and writes it back as a rehostlist element. Each Add first passes the entry
 * through the shared product name mapping. It then merges the entry with any existing one that has
 * the same serial and host id. The mapping is held in a static field, loaded from
 * ProductNameUpdates.xml beside the application when a list is constructed, and shared by all
 * lists.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Xml;
using System.IO;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTALicParser;
using TorvaZa.SolviTo.FTAParseHelper;

namespace TorvaZa.SolviTo.FTACore
{
    public class RehostList : List<RehostInfo>
    {

        /// <summary>
        /// Shared by all instances. It stays null if loading failed, and product names are then
        /// left as parsed.
        /// </summary>
        private static ProductNameUpdateList productNameUpdates = null;

        public RehostList()
            : base()
        {
            // Loading the mapping here puts it in place, when loading succeeds, before the first
            // Add.
            Model.VerifyCaller(Assembly.GetCallingAssembly());
            InitProductNameUpdateKnowledge();
        }

        /// <summary>
        /// The base copy constructor copies entries without the merging Add, so these entries are
        /// not remapped or deduplicated.
        /// </summary>
        public RehostList(RehostList rehostList)
            : base(rehostList)
        {
            Model.VerifyCaller(Assembly.GetCallingAssembly());
            InitProductNameUpdateKnowledge();
        }

        /// <summary>
        /// Takes only direct rehost children. Entries that CreateFromXml rejects are skipped, and
        /// duplicates merge through Add.
        /// </summary>
        internal static RehostList CreateFromXml(XmlElement element)
        {
            RehostList rehostList = new RehostList();
            foreach (XmlNode subNode in element.ChildNodes)
            {
                if (subNode.NodeType == XmlNodeType.Element && subNode.Name == "rehost")
                {
                    XmlElement subElement = subNode as XmlElement;
                    if (subElement != null)
                    {
                        RehostInfo rehost = RehostInfo.CreateFromXml(subElement);
                        if (rehost != null)
                        {
                            rehostList.Add(rehost);
                        }
                    }
                }
            }
            return rehostList;
        }

        public static RehostList CreateFromActivationFiles(List<string> localSearchPath)
        {
            RehostList rehostList = new RehostList();
            LicenseParser p = new LicenseParser();
            LicensePile activations = new LicensePile();

            // Translate the local search path into a form for the licparser library
            string[] searchPath = localSearchPath.ToArray();

            p.SetPaths(searchPath);
            // If parsing fails, the list comes back empty and no error is reported to the caller.
            bool parsed = p.ParseUpgraded(activations);
            if (parsed)
            {
                foreach (LicenseItem license in activations)
                {
                    // Lines parsed as having no serial are skipped, because serial and host id
                    // form each entry's identity.
                    if (LicenseItem.ParsedLineType.VAL__FORMAT_NO_SERIAL != license.LineType)
                    {
                        // Don't know the rehost code, so we pass empty string for it
                        RehostInfo rehost = new RehostInfo(
                            license.Serial,
                            license.HostID,
                            license.ProductName,
                            license.Quantity,
                            license.ExpiryDate,
                            license.Version,
                            string.Empty);
                        rehostList.Add(rehost);
                    }
                }
            }
            return rehostList;
        }

        /// <summary>
        /// The mapped product name is applied before the duplicate check, so on a merge Update
        /// carries the mapped name into the existing entry. A later duplicate overwrites the
        /// earlier entry's quantity, code, expiration and version. Like HostIDList.Add, this hides
        /// List.Add.
        /// </summary>
        public void Add(RehostInfo elementToAdd)
        {
            bool found = false;
            //New element may not have a product name - update the product name
            //if we have a known product name for this serial number
            UpdateProductName(elementToAdd);

            foreach (RehostInfo element in this)
            {
                if (elementToAdd.IsDuplicateOf(element))
                {
                    element.Update(elementToAdd);
                    found = true;
                    break;
                }
            }
            if (!found)
            {
                base.Add(elementToAdd);
            }
        }
        
        private void UpdateProductName(RehostInfo elementToAdd)
        {
            //If we have already parsed the ProductNameUpdate file then we check that information
            //to see if we have a more friendlier Product Name for this serial number
            if (productNameUpdates != null)
            {
                productNameUpdates.UpdateRehostInfo(elementToAdd);
            }
        }

        /// <summary>
        /// Adds the elements in order through the merging Add.
        /// </summary>
        public void Add(params RehostInfo[] elements)
        {
            foreach (RehostInfo element in elements)
            {
                Add(element);
            }
        }

        /// <summary>
        /// Entries are written in list order inside the rehostlist wrapper, each through
        /// RehostInfo.WriteXml.
        /// </summary>
        internal void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("rehostlist");

            foreach (RehostInfo element in this)
            {
                element.WriteXml(writer);
            }

            writer.WriteEndElement();
        }

        /// <summary>
        /// Loads the mapping once while the field is still null. A missing file gives an empty
        /// mapping and is not retried. An exception is traced and leaves the field null, so the
        /// next constructed list tries again.
        /// </summary>
        internal void InitProductNameUpdateKnowledge()
        {
            //make sure that the product name data file has been read
            if (productNameUpdates == null)
            {
                try
                {
                    string fileSpec = System.IO.Path.Combine(Application.StartupPath, "ProductNameUpdates.xml");
                    productNameUpdates = new ProductNameUpdateList(fileSpec);
                }
                catch (Exception e)
                {
                    //Sink all the exceptions
                    Tracer.TraceVerbose("Error reading ProductNameUpdates.xml: {0}", e.Message);
                }
            }
        }
    }
}
