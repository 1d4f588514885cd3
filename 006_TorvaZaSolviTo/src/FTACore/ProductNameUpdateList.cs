/*
 * Loads prefix-to-product-name mappings from an XML file and applies them to RehostInfo entries.
 * The constructor reads the file at once. RehostList keeps one shared instance and calls
 * UpdateRehostInfo for each entry it adds. A read or parse problem surfaces as
 * ProductNameFileException.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;

namespace TorvaZa.SolviTo.FTACore
{
    internal class ProductNameUpdateList : List<ProductNameUpdateInfo>
    {
        public class ProductNameFileException : Exception
        {
            public ProductNameFileException(string message,Exception innerException)
                : base(message, innerException)
            {
            }
        }

        public ProductNameUpdateList(string fileSpec)
        {
            Read(fileSpec);
        }

        void Read(string fileSpec)
        {
            try
            {
                // A missing file is not an error; the list is simply left empty.
                if (!File.Exists(fileSpec))
                {
                    this.Clear();
                    return;
                }
                XmlDocument document = new XmlDocument();
                // With no resolver, external resources referenced by the document are not fetched
                // during loading.
                document.XmlResolver = null;
                document.Load(fileSpec);
                XmlElement element = document.DocumentElement;
                // A document whose root is not fta gives an empty list and raises no error.
                if (element.Name != "fta")
                {
                    return;
                }
                // Both tag searches cover the whole document, and the nth Prefix pairs with the
                // nth ProductName by position. The counts must therefore match, or the file is
                // rejected.
                XmlNodeList prefixNodes = document.GetElementsByTagName("Prefix");
                XmlNodeList productNameNodes = document.GetElementsByTagName("ProductName");
                if(prefixNodes.Count != productNameNodes.Count)
                {
                    throw new ProductNameFileException(CoreStrings.ProductNameGeneralException, null);
                }

                int i = 0;
                foreach (XmlNode prefixNode in prefixNodes)
                {
                    //make sure nether property is an empty string
                    if (!IsEmptyString(prefixNode.InnerText) && !IsEmptyString(productNameNodes[i].InnerText))
                    {
                        ProductNameUpdateInfo productName = new ProductNameUpdateInfo(prefixNode.InnerText, productNameNodes[i].InnerText);
                        // List.Add is used directly, so every copy of a repeated prefix is kept,
                        // and the lookup below finds the first one.
                        this.Add(productName);
                    }
                    // The index advances even when a pair is skipped, which keeps the positional
                    // pairing aligned.
                    i++;
                }
            }
            catch (ProductNameFileException e)
            {
                throw e;            
            }
            catch (Exception e)
            {
                // Any other exception, such as malformed XML or an unreadable file, is wrapped
                // with the general message and kept as the inner exception.
                throw new ProductNameFileException(CoreStrings.ProductNameGeneralException, e); 
            }
        }

        private bool IsEmptyString(string p)
        {
            // Null, empty and whitespace-only text all count as empty.
            if(p == null || p.Trim().Length == 0)
            {
                return true;
            }
            return false;
        }

        internal void UpdateRehostInfo(RehostInfo elementToAdd)
		{
            // The prefix match here is exact and case-sensitive. With no match, the rehost entry
            // keeps its own product name.
            ProductNameUpdateInfo node = this.Find(item => ((ProductNameUpdateInfo)item).Prefix == elementToAdd.Prefix);

            if (node!=null)
			{
                elementToAdd.ProductName = node.ProductName;
			}
		}
    }
}
