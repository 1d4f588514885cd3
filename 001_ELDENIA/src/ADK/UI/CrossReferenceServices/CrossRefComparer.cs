using System;
using System.Collections;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	/**
	 * @class CrossRefComparer
	 * @brief An implementation of an IComparer for use in sorting cross-references for display
	 */
	public class CrossRefComparer : IComparer
	{ 
		private IComparer _scComparer;

		/**
		 * @constructor public CrossRefComparer()
		 * @brief 
		 *   Nullary constructor which ignores all references for predominant Text comparison.
		 */
		public CrossRefComparer() 
		{  
            _scComparer = null;
		}

		/**
		 * @constructor public CrossRefComparer(IComparer scComparer)
		 * @brief 
		 *   Unary constructor which compares references first, using the given comparer
		 * @param scComparer used to compare references' data objects.
		 */
		public CrossRefComparer(IComparer scComparer) 
		{  
			_scComparer = scComparer;
		}

        /**
         * @method public int Compare(object x, object y)
         * @brief  Granting the IComparer interface.  
         * @see CrossRefComparer
         */
		public int Compare(object x, object y)
		{
			// Same reference, including both null, compares equal.
			if (x == y) 
				return 0;

			XRefTreeNode a = x as XRefTreeNode;
			XRefTreeNode b = y as XRefTreeNode;

			// Any item that is not an XRefTreeNode compares equal to everything, so such items get
			// no defined order.
			if (a != null && b != null)
			{
				// The supplied comparer applies only when both nodes have data objects. Otherwise
				// ordering is by culture-sensitive Text, which must not be null for the first
				// node.
				if (_scComparer != null 
                    && a.XRefDataObject != null 
                    && b.XRefDataObject != null
					&& a.XRefDataObject.SCDataObject != null
                    && b.XRefDataObject.SCDataObject != null)
				{
					return _scComparer.Compare(a.XRefDataObject.SCDataObject, b.XRefDataObject.SCDataObject);
				}
				else
					return a.Text.CompareTo(b.Text);

			}

			return 0;
		}
    }	
}
