using System;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// The dashboards of a visualization.
    /// </summary>
    public static class BCDashboards
    {
        /// <summary>
        /// Adds a dashboard named "Dashboard", "Dashboard 1", ... (the first free name).
        /// </summary>
        public static BCDashboard AddDashboard(ELDENIA.Arena3D.Design.Visualization visualization)
        {
            string name = "Dashboard";
            for (int i = 1; !visualization.IsDashboardNameUnique(null, name); i++)
                name = string.Format("Dashboard {0}", i);
            Dashboard dashboard = visualization.Dashboards.Add(name);
            return new BCDashboard(dashboard);
        }
    }
}
