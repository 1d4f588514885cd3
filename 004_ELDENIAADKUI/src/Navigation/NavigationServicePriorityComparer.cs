using System.Collections;

namespace ELDENIA.ADK.UI.Navigation {

    /// <summary>
    /// Compares the navigation service priority order.
    /// </summary>
    public class NavigationServicePriorityComparer : IComparer {

        /// <summary>
        /// Creates a NavigationServicePriorityComparer.
        /// </summary>
        public NavigationServicePriorityComparer() {
        }

        #region IComparer Members

        ///<summary>
        /// Compares two objects and returns a value indicating whether one is less than, equal to, or greater than the other.
        ///</summary>
        ///<param name="x">The first object to compare.</param>
        ///<param name="y">The second object to compare.</param>
        public int Compare(object x, object y) {

            // Objects that are not navigation services count as priority -1, so they sort after
            // any service with priority zero or more.
            INavigationService a = x as INavigationService;
            INavigationService b = y as INavigationService;

            int aProp = -1;
            int bProp = -1;

            if (a != null)
                aProp = (int)(a.Priority);

            if (b != null)
                bProp = (int)(b.Priority);

            // Descending order: a priority of 5 against 2 gives -3, so the priority-5 service
            // comes first.
            int result = bProp - aProp;

            return result;

        }

        #endregion
    }
}
