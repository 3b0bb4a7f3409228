/*
 * Drives the licence viewer form through reflection helpers that read private fields, call private
 * handlers and return the texts of any message boxes raised. Each test first writes or removes the
 * contact server in the current user's registry, because frmMain_Load reads it and decides from it
 * whether to ask a server at all. One test fills licencedFeatures and activeSessions by hand so
 * that the tree, its menu and the detail boxes can be checked without a licence manager. The last
 * test checks the ranking that orders features for display.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using CalsaVex;
using Microsoft.Win32;
using Xunit;
using static RenleDor.Tests.FormDriver;

namespace RenleDor.Tests
{
    /// <summary>The licence viewer against the licensing stand-in, which never finds a licence manager.</summary>
    public class CalsaVexTests
    {
        /// <summary>
        /// The key lives in the real registry and outlasts a test, so every test sets it before
        /// making a form; DeleteValue with false does not throw when the value is already absent.
        /// </summary>
        static void SetContactServer(string server)
        {
            RegistryKey key = Registry.CurrentUser.CreateSubKey(@"Software\RenleDor\Licence");
            if (server == null) key.DeleteValue("RMSContactServer", false);
            else key.SetValue("RMSContactServer", server);
        }

        /// <summary>
        /// The tree is a private field of the form, reached through the reflection helper.
        /// </summary>
        static TreeView Tree(frmMain form)
        {
            return Field<TreeView>(form, "treeViewLicence");
        }

        [Fact]
        public void OpenWithNoServerLeavesTheTreeEmpty()
        {
            // With no server value the load must not try any server: no message appears, the tree
            // stays empty and licencedFeatures stays null.
            SetContactServer(null);
            using (var form = new frmMain())
            {
                var messages = AnsweringMessageBoxes(() => Call(form, "frmMain_Load", form, EventArgs.Empty));
                Assert.Empty(messages);
                Assert.Empty(Tree(form).Nodes);
                Assert.Null(form.licencedFeatures);
            }
        }

        [Fact]
        public void TheRefusingServerLeavesOnlyTheServerNode()
        {
            // With a server named, the load makes one attempt, reports the failure in a single
            // box, and leaves only the server's root node with no features under it.
            SetContactServer("localhost");
            using (var form = new frmMain())
            {
                var messages = AnsweringMessageBoxes(() => Call(form, "frmMain_Load", form, EventArgs.Empty));
                Assert.Contains("Failed to find the specified Licence Manager", Assert.Single(messages));
                Assert.Single(Tree(form).Nodes);
                Assert.Empty(Tree(form).Nodes[0].Nodes);

                // Refresh takes the server from the text box; even though it fails, it leaves
                // licencedFeatures as an empty list rather than null.
                Field<TextBox>(form, "txtContactServer").Text = "localhost";
                messages = AnsweringMessageBoxes(() => Call(form, "btnRefesh_Click", form, EventArgs.Empty));
                Assert.Contains("Failed to find the specified Licence Manager", Assert.Single(messages));
                Assert.Single(Tree(form).Nodes);
                Assert.Empty(form.licencedFeatures);
            }
        }

        [Fact]
        public void TreeMenuAndNodesDriveTheDetailBoxes()
        {
            SetContactServer(null);
            using (var form = new frmMain())
            {
                form.Show();
                var tree = Tree(form);
                // A feature name may hold a space.
                form.licencedFeatures = new List<CloudFeature>
                {
                    new CloudFeature("Power Pad", "plus", "E-7")
                    {
                        // The dates are seconds since 1 January 1970 UTC: 86400 is one day later,
                        // so activation shows 2 January 1970 in local time, while this expiry
                        // value is one the form shows as Never Expires.
                        TotalSeats = "5", SeatsInUse = "2", SeatsCheckedOut = "1",
                        FeatureActivationDate = "86400", FeatureExpiryDate = "16725225600", LeaseExpiryDate = "0"
                    }
                };
                // PopulateTree gives a root node with one child per feature, titled with the name
                // and version joined by a space, so "Power Pad" and "plus" give "Power Pad plus".
                Assert.Empty(AnsweringMessageBoxes(() => Call(form, "PopulateTree")));
                var root = tree.Nodes[0];
                var featureNode = root.Nodes[0];
                Assert.Equal("Power Pad plus", featureNode.Text);
                // The client node's key is the feature text, the user name and the checked-out
                // count run together, and activeSessions uses that same key so that clicking the
                // node finds the session.
                var clientNode = featureNode.Nodes.Add("Power Pad plusann1", "ann", 2, 2);
                form.activeSessions = new Dictionary<string, Client>
                {
                    { "Power Pad plusann1", new Client { UserName = "ann", Hostname = "bench", FeatureCheckedOut = "1", EndTime = "3600" } }
                };

                Call(form, "expandAllToolStripMenuItem_Click", form, EventArgs.Empty);
                Assert.True(featureNode.IsExpanded);
                Call(form, "collapseAllToolStripMenuItem_Click", form, EventArgs.Empty);
                Assert.False(root.IsExpanded);

                // A feature node shows the feature box, filled from the matching CloudFeature.
                Click(form, featureNode);
                Assert.True(Field<GroupBox>(form, "gbFeatureInfo").Visible);
                Assert.Equal("E-7", Field<Label>(form, "lblEntitlementId").Text);
                Assert.Equal("2", Field<Label>(form, "lblSeatsInUse").Text);
                Assert.Equal(new DateTime(1970, 1, 2, 0, 0, 0, DateTimeKind.Utc).ToLocalTime().ToString(), Field<Label>(form, "lblFeatureActivationDate").Text);
                Assert.Equal("Never Expires", Field<Label>(form, "lblFeatureExpiryDate").Text);

                // A client node hides the feature box and shows the user box; a checked-out count
                // of "1" reads as Yes, and EndTime 3600 is 01:00 on 1 January 1970 UTC, shown in
                // local time.
                Click(form, clientNode);
                Assert.False(Field<GroupBox>(form, "gbFeatureInfo").Visible);
                Assert.True(Field<GroupBox>(form, "gbUserInfo").Visible);
                Assert.Equal("bench", Field<Label>(form, "lblHostName").Text);
                Assert.Equal("Yes", Field<Label>(form, "lblFeatureCheckedOut").Text);
                Assert.Equal(new DateTime(1970, 1, 1, 1, 0, 0, DateTimeKind.Utc).ToLocalTime().ToString(), Field<Label>(form, "lblEndTime").Text);

                // The root node matches neither a feature nor a session, so both boxes are hidden.
                Click(form, root);
                Assert.False(Field<GroupBox>(form, "gbFeatureInfo").Visible);
                Assert.False(Field<GroupBox>(form, "gbUserInfo").Visible);

                // The menu's Refresh asks again through the context already made.
                var messages = AnsweringMessageBoxes(() => Call(form, "refreshToolStripMenuItem_Click", form, EventArgs.Empty));
                // The failed refresh also drops the hand-made features, leaving only the root.
                Assert.Contains("Failed to find the specified Licence Manager", Assert.Single(messages));
                Assert.Single(tree.Nodes);
                Assert.Empty(tree.Nodes[0].Nodes);
            }
        }

        /// <summary>
        /// Calls the click handler directly with a single left click, so no mouse input or
        /// hit-testing is needed.
        /// </summary>
        static void Click(frmMain form, TreeNode node)
        {
            Call(form, "treeViewLicence_NodeMouseClick", form, new TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0));
        }

        [Fact]
        public void FeatureDisplayOrderListsNamesThenPlusThenUnknown()
        {
            // Known names rank by their place in the list, a "plus" version ranks after the
            // numbered one, and anything unknown gets 99, which puts it last.
            Assert.Equal(1, FeatureDisplayOrder.DisplayOrder("MainRenleDor", "1"));
            Assert.Equal(2, FeatureDisplayOrder.DisplayOrder("PowerPad", "2"));
            Assert.Equal(3, FeatureDisplayOrder.DisplayOrder("PowerPad", "plus"));
            Assert.Equal(99, FeatureDisplayOrder.DisplayOrder("Unheard", "1"));
        }
    }
}
