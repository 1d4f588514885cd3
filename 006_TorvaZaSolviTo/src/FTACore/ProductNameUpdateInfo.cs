/*
 * Pairs a serial-number prefix with a product name; the prefix alone identifies an entry.
 */
using System;

namespace TorvaZa.SolviTo.FTACore
{
    internal class ProductNameUpdateInfo : IUnique<ProductNameUpdateInfo>
    {

        private string prefix = string.Empty;
        private string productName = string.Empty;

       public ProductNameUpdateInfo(string prefix, string productName)
	    {
            this.prefix = prefix;
            this.productName = productName;
	    }


        public string Prefix
        {
            get { return prefix; }
        }
        public string ProductName
        {
            get { return productName; }
        }

        public bool IsDuplicateOf(ProductNameUpdateInfo other)
        {
            // Prefixes match ignoring case, so ab12 and AB12 count as duplicates. Both prefixes
            // must be non-null.
            return other.prefix.ToUpper() == this.prefix.ToUpper();
        }

        public void Update(ProductNameUpdateInfo other)
        {
            // Merging entries with different prefixes is refused with ArgumentException; only the
            // product name is copied.
            if (!IsDuplicateOf(other))
            {
                throw new ArgumentException();
            }

            this.productName = other.productName;
        }
    }
}
