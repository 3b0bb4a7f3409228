/*
 * Shows a tree of licensed features and their client sessions, read from a licence server whose
 * address is stored in the registry or typed by the user. On load or refresh, SntlQuery gets a
 * context for that server. LicencedFeatureList then walks the server's features twice: the first
 * pass collects entitlement IDs and the second keeps the features that share them. PopulateTree
 * adds one node per feature and calls GetClients to add one child per session. Clicking a node
 * fills one of two group boxes from the CloudFeature in the node's Tag or from the Client held in
 * activeSessions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using com.sntl.licensing;
using Microsoft.Win32;

namespace CalsaVex
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Features kept by the last LicencedFeatureList call; PopulateTree enumerates it, so it
        /// must be assigned first.
        /// </summary>
        public List<CloudFeature> licencedFeatures;
        /// <summary>
        /// Maps each session node's Name to its Client, so a click on that node can find the
        /// session again.
        /// </summary>
        public Dictionary<string, Client> activeSessions;

        public frmMain()
        {
            // Builds the controls and wires every event handler used below.
            InitializeComponent();
        }


        private void frmMain_Load(object sender, EventArgs e)
        {
            // An empty value leaves the tree empty until the user types a server and presses
            // refresh.
            txtContactServer.Text = GetContactServer();
            if (!string.IsNullOrEmpty(txtContactServer.Text))
            {
                SntlQuery.CreateContext(txtContactServer.Text);
                licencedFeatures = LicencedFeatureList();
                PopulateTree();
                // Matches the sizing that frmMain_Resize applies later.
                treeViewLicence.Height = this.Height - 80;
            }
        }

        private string GetContactServer()
        {
            // CreateSubKey opens the key under the current user, creating it if absent, so a first
            // run gets an empty string rather than a null key.
            using (RegistryKey reg = Registry.CurrentUser.CreateSubKey(@"Software\RenleDor\Licence"))
            {
                return reg.GetValue("RMSContactServer", string.Empty).ToString();
            }
        }

        private void PopulateTree()
        {
            try
            {
                // Both boxes stay hidden until a node is clicked.
                gbFeatureInfo.Visible = false;
                gbUserInfo.Visible = false;
                
                // Image 1 is the computer icon. Later code reaches this root as Nodes[0], which
                // holds only while it is the tree's single top-level node.
                treeViewLicence.Nodes.Add("root", "Licence Server", 1, 1);
               
                foreach (CloudFeature cloudFeature in licencedFeatures.OrderBy(x => x.DisplayOrder))
                {
                    // Version "1" is left out of the label. For example, name Viewer with version
                    // 2 gives "Viewer 2", but with version 1 it gives "Viewer".
                    string nodeName = cloudFeature.Version == "1" ? cloudFeature.Name : string.Format("{0} {1}", cloudFeature.Name, cloudFeature.Version);
                    // The node keeps its feature, as a name may itself hold spaces.
                    treeViewLicence.Nodes[0].Nodes.Add(nodeName, nodeName, 0, 0).Tag = cloudFeature;
                }
                
                activeSessions = new Dictionary<string, Client>();
                // Runs only after every feature node exists, because it walks those nodes.
                GetClients();
                treeViewLicence.ExpandAll();
                // The root's placeholder text is swapped for the context description once the tree
                // is built.
                treeViewLicence.Nodes[0].Text = SntlQuery.AppContextInformation();

            }
            catch (Exception ex)
            {
                // Any failure during the build, including from GetClients, stops the build and
                // leaves a partial tree.
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Returns the entitlement IDs of every feature named "MainRenleDor". LicencedFeatureList
        /// then walks the list a second time and keeps each feature that shares one of these IDs.
        /// </summary>
        private List<string> GetEntitlementIds()
        {
            List<string> entitlementIds = new List<string>();
            int err = 0;
            int index = 0;

            // Each lookup error sets err to its status code, and any nonzero code ends the walk.
            // Code 210010 ends it quietly, 210003 shows the server-not-found message, and any
            // other code shows the generic message.
            while (err == 0)
            {
                try
                {
                    CloudFeature cloudFeature = SntlQuery.GetFeatureInfo(index++);

                    if (cloudFeature.Name == "MainRenleDor")
                    {
                        entitlementIds.Add(cloudFeature.EntitlementId);
                    }
                }
                catch (LicensingException ex)
                {
                    err = ex.getStatusCode();
                    if (err == 210003)
                    {
                        MessageBox.Show(string.Format("Failed to find the specified Licence Manager.{0}Leave licence server blank to search for a licence manager.", Environment.NewLine), "Renledor Softlock Licence Viewer", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else if (err != 210010)
                    {
                        MessageBox.Show(string.Format("Unable to continue.{0}Send the following information to help@support.example{0}{1}{2}", Environment.NewLine, ex.getStatusCode(), ex.getMessage()), "Renledor Softlock Licence Viewer", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
            }

            return entitlementIds;
        }

        private List<CloudFeature> LicencedFeatureList()
        {
            List<string> entitlementIds = GetEntitlementIds();
            List<CloudFeature> features = new List<CloudFeature>();

            // With no matching IDs the second walk over the server's features is skipped.
            if (entitlementIds.Count == 0)
            {
                return features;
            }

            int err = 0;
            int index = 0;

            while (err == 0)
            {
                try
                {
                    CloudFeature cloudFeature = SntlQuery.GetFeatureInfo(index++);

                    // A feature is kept if its entitlement ID was collected by the first pass,
                    // whatever its own name.
                    if (entitlementIds.Contains(cloudFeature.EntitlementId))
                    {
                        features.Add(cloudFeature);
                    }
                }
                catch (LicensingException ex)
                {
                    err = ex.getStatusCode();
                    if (err == 210003)
                    {
                        MessageBox.Show(string.Format("Failed to find the specified Licence Manager.{0}Leave licence server blank to search for a licence manager.", Environment.NewLine), "Renledor Softlock Licence Viewer", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else if (err != 210010)
                    {
                        MessageBox.Show(string.Format("Unable to continue.{0}Send the following information to help@support.example{0}{1}{2}", Environment.NewLine, ex.getStatusCode(), ex.getMessage()), "Renledor Softlock Licence Viewer", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
            }

            return features;
        }

        private void treeViewLicence_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {

            // Level 0 is the server root, level 1 a feature and level 2 a client session.
            if (e.Node.Level == 1)
            {
                gbFeatureInfo.Visible = true;
                gbUserInfo.Visible = false;

                gbFeatureInfo.BringToFront();
                // The box is placed 20 pixels right of the tree, with tops aligned. With the
                // designer layout (tree at X 12, width 288), it lands at X 320, Y 48.
                gbFeatureInfo.Location = new System.Drawing.Point(treeViewLicence.Location.X + treeViewLicence.Width + 20, treeViewLicence.Location.Y);

                // The node keeps the feature that PopulateTree made it for.
                var cloudFeature = (CloudFeature)e.Node.Tag;

                lblSeats.Text = cloudFeature.TotalSeats;
                lblSeatsInUse.Text = cloudFeature.SeatsInUse;
                lblEntitlementId.Text = cloudFeature.EntitlementId;
                lblFeatureActivationDate.Text = epochToDate(cloudFeature.FeatureActivationDate);
                lblFeatureExpiryDate.Text = ExpiryString(epochToDate(cloudFeature.FeatureExpiryDate));
                lblLeaseExpiryDate.Text = epochToDate(cloudFeature.LeaseExpiryDate);
                lblSeatsCheckedOut.Text = cloudFeature.SeatsCheckedOut;
            }
            else if (e.Node.Level == 2)
            {
                gbUserInfo.Visible = true;
                gbFeatureInfo.Visible = false;

                gbUserInfo.BringToFront();
                gbUserInfo.Location = new System.Drawing.Point(treeViewLicence.Location.X + treeViewLicence.Width + 20, treeViewLicence.Location.Y);

                // This is the key GetClients built, which is different from the displayed user
                // name.
                string clientId = e.Node.Name;

                Client client = activeSessions.ContainsKey(clientId) ? activeSessions[clientId] : null;

                if (client != null)
                {
                    lblUserName.Text = client.UserName;
                    lblHostName.Text = client.Hostname;
                    // Any value other than "0" counts as checked out.
                    lblFeatureCheckedOut.Text = client.FeatureCheckedOut == "0" ? "No" : "Yes";

                    if (lblFeatureCheckedOut.Text == "No")
                    {
                        lblEndTimeLabel.Hide();
                        lblEndTime.Hide();
                    }

                    if (lblFeatureCheckedOut.Text == "Yes")
                    {
                        lblEndTimeLabel.Show();
                        lblEndTime.Show();
                        lblEndTime.Text = epochToDate(client.EndTime);
                    }
                }
            }
            else if (e.Node.Level == 0)
            {
                gbUserInfo.Visible = false;
                gbFeatureInfo.Visible = false;
            }
        }

        private string epochToDate(string epoch)
        {
            DateTime dtDateTime = new DateTime(1970, 1, 1, 0, 0, 0, 0, System.DateTimeKind.Utc);

            // The text is read as whole seconds after midnight 1 January 1970 UTC. For example,
            // "86400" gives 2 January 1970 00:00 UTC, which is then shown in local time using the
            // current culture's format. Text that is not a number makes Convert throw.
            dtDateTime = dtDateTime.AddSeconds(Convert.ToInt64(epoch));

            return dtDateTime.ToLocalTime().ToString();
        }


        private string ExpiryString(string endDate)
        {
            // The check looks at the formatted date text, so any date whose text contains either
            // substring is shown as never expiring.
            if (endDate.Contains("2500") || endDate.Contains("2133"))
            {
                return "Never Expires";
            }
            return endDate;
        }

        private void GetClients()
        {
            // Sessions are fetched per feature, using the name and version kept in each node's
            // Tag.
            foreach (TreeNode node in treeViewLicence.Nodes[0].Nodes)
            {
                CloudFeature feature = (CloudFeature)node.Tag;
                string featureName = feature.Name;
                string featureVersion = feature.Version;
                int err = 0;
                int index = 0;
                // Unlike the feature walks, every error code here ends the loop without a message.
                while (err == 0)
                {
                    try
                    {
                        Client client = SntlQuery.GetClientInfo(featureName, featureVersion, index++);
                        
                        // index has already been incremented, so the first session gets 1. For
                        // example, feature node "Viewer 2" with user "user" gives key "Viewer
                        // 2user1". The index keeps keys distinct within one feature.
                        string nodeName = node.Text + client.UserName + index;
                        node.Nodes.Add(nodeName, client.UserName, 2, 2);
                        activeSessions.Add(nodeName, client);
                    }
                    catch (LicensingException ex)
                    {
                        err = ex.getStatusCode();
                    }
                }
            }
        }

        private void expandAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            treeViewLicence.ExpandAll();
        }

        private void collapseAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            treeViewLicence.CollapseAll();
        }

        private void refreshToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Uses the existing SntlQuery context. Only the refresh button recreates it from the
            // text box.
            RefreshTree();
        }

        private void RefreshTree()
        {
            // Both collections are emptied before the rebuild; PopulateTree later replaces
            // activeSessions with a new dictionary.
            if (licencedFeatures != null)
                licencedFeatures.Clear();
            if (activeSessions != null)
                activeSessions.Clear();

            // The old root must be gone before PopulateTree adds a new one, because later code
            // addresses the root as Nodes[0].
            foreach (TreeNode node in treeViewLicence.Nodes)
                node.Remove();

            licencedFeatures = LicencedFeatureList();
            PopulateTree();
        }

        private void lblSeatsLabel_MouseHover(object sender, EventArgs e)
        {
            // One tooltip serves every hover handler, so each handler sets its own title before
            // setting its text.
            toolTipInfo.ToolTipTitle = "Seats";
            toolTipInfo.SetToolTip(lblSeatsLabel, "Total seats licenced.");
        }

        private void lblLeaseExpiryDateLabel_MouseHover(object sender, EventArgs e)
        {
            toolTipInfo.ToolTipTitle = "Lease Expiry Date";
            toolTipInfo.SetToolTip(lblLeaseExpiryDateLabel, string.Format("The date the licence will stop working if it does not get renewed automatically by the licence server.{0}If the licence server is connected to the internet this date should usually be one month away.", Environment.NewLine));
        }

        private void frmMain_Resize(object sender, EventArgs e)
        {
            // Keeps the tree 80 pixels shorter than the form. For example, a form 560 pixels high
            // gets a 480-pixel tree.
            treeViewLicence.Height = this.Height - 80;
        }

        private void btnRefesh_MouseHover(object sender, EventArgs e)
        {
            toolTipInfo.ToolTipTitle = "Refresh";
            toolTipInfo.SetToolTip(btnRefesh, string.Format("Re-populate licence list using specified licence server.{0}If not specified, the software will attempt to find one.", Environment.NewLine));
        }

        private void btnRefesh_Click(object sender, EventArgs e)
        {
            // With an empty box, nothing is refreshed.
            if (!string.IsNullOrEmpty(txtContactServer.Text))
            {
                // The typed address replaces the context before the tree is rebuilt.
                SntlQuery.CreateContext(txtContactServer.Text);
                RefreshTree();
            }
        }

        private void txtContactServer_MouseHover(object sender, EventArgs e)
        {
            toolTipInfo.ToolTipTitle = "LicenceServer";
            toolTipInfo.SetToolTip(txtContactServer, "Leave blank to search for a licence server");
        }
    }
}
