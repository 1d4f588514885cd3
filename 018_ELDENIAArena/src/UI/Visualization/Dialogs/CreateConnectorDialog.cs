/*
 * Lets the user choose, for a pair of scene locations, between creating a new route and binding to
 * one of the simulation model's distance or network-link connectors, and hands that choice back as
 * a Result. The constructor stores the scene and both ends. FillTreeView then lists candidate
 * connector names in the tree, greys those already bound in the scene, and decides which radio
 * buttons and whether the tree stay usable. The Load handler picks the starting radio button.
 * After that, every tree click, tree selection or radio change goes through ValidateResult, which
 * enables OK and writes m_result for GetResult to return.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena3D.Design.Extensions;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization.Dialogs
{
    public partial class CreateConnectorDialog : Form
    {
        /// <summary>
        /// Connector kind and name chosen by the user; the name is written only when a selectable
        /// tree leaf is picked, so a route choice keeps whatever name was stored last, which is
        /// null if no leaf was ever chosen.
        /// </summary>
        public struct Result
        {
            public ConnectorType connectorType;
            public string connectorName;

            public Result(ConnectorType cType, string cName)
            {
                connectorType = cType;
                connectorName = cName;
            }
        }

        private Location m_source = null;
        private Location m_target = null;
        private Scene m_scene = null;
        private Result m_result = new Result();

        public CreateConnectorDialog(Scene scene, Location source, Location target)
        {
            m_scene = scene;
            m_source = source;
            m_target = target;

            // InitializeComponent must run before FillTreeView, which looks up the root nodes the
            // designer creates by their names.
            InitializeComponent();
            FillTreeView();
            radioBtRoute.Checked = true;
        }

        private void FillTreeView()
        {
            TreeNode segRoot;
            // Stays true only while no unbound candidate connector has been found; the first
            // unbound candidate turns it false, which keeps the tree and the bind option usable.
            bool demonRouteCreateEnable = true;

            segRoot = treeView.Nodes.Find("SegmentRoot", true)[0];
            treeView.SelectedNode = segRoot;
            // An existing route between the two location names disables the route option and names
            // that route in its label.
            Route route = m_scene.GetRouteByLocations(m_source.Name, m_target.Name);
            if (route != null)
            {
                radioBtRoute.Text = "Create Route (\"" + route.Name + "\" route already exist)";
                radioBtRoute.Enabled = false;
            }

            // Routes are not offered when either end is an intersection.
            if (m_source is Intersection || m_target is Intersection)
            {
                radioBtRoute.Enabled = false;
            }

            if (m_source is Station)
            {
                // Candidate distance names come from the simulation model, and each becomes a
                // child node of the Distances root.
                List<string> connectorList = BCDistance.GetDistanceConnectorNameList(m_source.Name, m_target.Name);

                TreeNode disRoot = treeView.Nodes.Find("DistanceRoot", true)[0];

                foreach (string n in connectorList)
                {
                    TreeNode node = new TreeNode();
                    node.Text = n;
                    node.Name = n;

                    Distance disntance = m_scene.Distances.GetByArenaName<Distance>(n);
                    if (disntance != null)
                    {
                        // A distance that is in the scene and already has a connector between
                        // these two stations is greyed, and ValidateResult refuses greyed nodes;
                        // an unbound distance, or a name not found in the scene, becomes the
                        // selected node instead.
                        if (disntance.GetConnector(m_source as Station, m_target as Station) != null)
                        {
                            node.BackColor = System.Drawing.Color.LightGray;
                        }
                        else
                        {
                            demonRouteCreateEnable = false;
                            treeView.SelectedNode = node;
                        }
                    }
                    else
                    {
                        demonRouteCreateEnable = false;
                        treeView.SelectedNode = node;
                    }

                    if (disRoot != null)
                    {
                        disRoot.Nodes.Add(node);
                    }
                } // foreach (string n in connectorList)
            } // if (m_source is Station)

            if (m_source is Intersection)
            {
                // Network links are checked by name only: any link already present in the scene is
                // greyed, and the rest stay selectable.
                List<String> connectorList = GetNetworkLinkNameList(m_source.Name, m_target.Name);
                TreeNode networkRoot = treeView.Nodes.Find("NetworkLinkRoot", true)[0];

                foreach (string n in connectorList)
                {
                    TreeNode node = new TreeNode();
                    node.Text = n;
                    node.Name = n;

                    NetworkLink nLink = m_scene.NetworkLinks.GetByArenaName<NetworkLink>(n);
                    if (nLink != null)
                    {
                        node.BackColor = System.Drawing.Color.LightGray;
                    }
                    else
                    {
                        demonRouteCreateEnable = false;
                        treeView.SelectedNode = node;
                    }

                    if (networkRoot != null)
                    {
                        networkRoot.Nodes.Add(node);
                    }
                } // foreach (string n in connectorList)
            } // if (m_source is Intersection)

            treeView.ExpandAll();
            // With nothing left to bind, only the route option remains usable, and the tree and
            // bind option are switched off.
            if (demonRouteCreateEnable)
            {
                radioBtRoute.Checked = false;
                radioBtOther.Enabled = false;
                treeView.Enabled = false;
            }
            else
            {
                radioBtRoute.Checked = true;
            }
        }

        /// <summary>
        /// Matching is directional and exact, so a link from B to A is not returned for A to B;
        /// when nothing matches, the result is an empty list.
        /// </summary>
        private  List<string> GetNetworkLinkNameList(
                                                        string fromIntersection,
                                                        string toIntersection
                                                    )
        {
            List<String> nameList = new List<string>();
            foreach (BCNetwork.NetworkLink n in BCNetwork.GetNetworkLinks().Values)
            {
                if (n.BeginIntersection == fromIntersection && n.EndIntersection == toIntersection)
                {
                    nameList.Add(n.Name);
                }
            }
            return nameList;
        }


        #region Event_Handlers

        /// <summary>
        /// Maps a node to a connector kind through the name of its parent root, so only leaves one
        /// level below a root give a non-route kind; for example, a child of DistanceRoot yields
        /// distance. A root node or an unknown parent falls back to route.
        /// </summary>
        private ConnectorType GetConnectorType(TreeNode node)
        {
            if (radioBtRoute.Checked)
                return ConnectorType.route;

            if (node.Parent == null)
            {
                return ConnectorType.route;
            }

            switch (node.Parent.Name)
            {
                case "RouteRoot": return ConnectorType.route;
                case "SegmentRoot": return ConnectorType.segment;
                case "DistanceRoot": return ConnectorType.distance;
                case "NetworkLinkRoot": return ConnectorType.network;
            }
            return ConnectorType.route;
        }

        /// <summary>
        /// Any interaction with the tree switches to the bind option before validating.
        /// </summary>
        private void treeView_Click(object sender, EventArgs e)
        {
            radioBtOther.Checked = true;
            radioBtRoute.Checked = false;
            ValidateResult();
        }

        private void treeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            radioBtOther.Checked = true;
            radioBtRoute.Checked = false;
            ValidateResult();
        }

        /// <summary>
        /// Keeps the OK button and m_result in step with the current choice. When the route option
        /// is both checked and enabled, OK is enabled at once and m_result is left alone. Otherwise
        /// a root node or a greyed, already bound connector disables OK, and only a selectable leaf
        /// stores its name and kind.
        /// </summary>
        private void ValidateResult()
        {
            TreeNode node = treeView.SelectedNode;
            if (radioBtRoute.Checked && radioBtRoute.Enabled)
            {
                btnOK.Enabled = true;
                return;
            }
            if (node.BackColor == System.Drawing.Color.LightGray || node.Level == 0)
            {
                btnOK.Enabled = false;
            }
            else
            {
                m_result.connectorName = node.Name;
                m_result.connectorType = GetConnectorType(node);
                btnOK.Enabled = true;
            }
        }

        public Result GetResult()
        {
            return m_result;
        }

        #endregion

        private void radioBtOther_CheckedChanged(object sender, EventArgs e)
        {
            if (radioBtOther.Checked)
            {
                ValidateResult();
            }
        }

        private void radioBtRoute_CheckedChanged(object sender, EventArgs e)
        {
            if (radioBtRoute.Checked)
            {
                // The kind is set here because ValidateResult returns before writing m_result on
                // the route path.
                m_result.connectorType = ConnectorType.route;
                ValidateResult();
            }
        }

        /// <summary>
        /// Runs after the constructor, so it overrides the route choice FillTreeView made: whenever
        /// the bind option is still enabled, it becomes the starting choice.
        /// </summary>
        private void CreateConnectorDialog_Load(object sender, EventArgs e)
        {
            if (this.radioBtOther.Enabled)
                this.radioBtOther.Checked = true;
            else if (this.radioBtRoute.Enabled)
                this.radioBtRoute.Checked = true;
            else
                this.radioBtRoute.Checked = false;
        }

    }
}
