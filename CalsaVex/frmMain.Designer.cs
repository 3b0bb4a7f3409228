namespace CalsaVex
{
    partial class frmMain
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.treeViewLicence = new System.Windows.Forms.TreeView();
            this.contextMenuTreeView = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.expandAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.collapseAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.refreshToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.imageListCloudLicence = new System.Windows.Forms.ImageList(this.components);
            this.lblEntitlementIdLabel = new System.Windows.Forms.Label();
            this.lblSeatsLabel = new System.Windows.Forms.Label();
            this.lblFeatureActivationDateLabel = new System.Windows.Forms.Label();
            this.lblFeatureExpiryDateLabel = new System.Windows.Forms.Label();
            this.lblEntitlementId = new System.Windows.Forms.Label();
            this.lblSeats = new System.Windows.Forms.Label();
            this.lblFeatureActivationDate = new System.Windows.Forms.Label();
            this.lblFeatureExpiryDate = new System.Windows.Forms.Label();
            this.lblLeaseExpiryDateLabel = new System.Windows.Forms.Label();
            this.lblLeaseExpiryDate = new System.Windows.Forms.Label();
            this.lblSeatsCheckedOutLabel = new System.Windows.Forms.Label();
            this.lblSeatsCheckedOut = new System.Windows.Forms.Label();
            this.gbFeatureInfo = new System.Windows.Forms.GroupBox();
            this.lblSeatsInUseLabel = new System.Windows.Forms.Label();
            this.lblSeatsInUse = new System.Windows.Forms.Label();
            this.gbUserInfo = new System.Windows.Forms.GroupBox();
            this.lblUserName = new System.Windows.Forms.Label();
            this.lblHostName = new System.Windows.Forms.Label();
            this.lblFeatureCheckedOut = new System.Windows.Forms.Label();
            this.lblEndTime = new System.Windows.Forms.Label();
            this.lblEndTimeLabel = new System.Windows.Forms.Label();
            this.lblFeatureCheckedOutlabel = new System.Windows.Forms.Label();
            this.lblHostNameLabel = new System.Windows.Forms.Label();
            this.lbluserNameLabel = new System.Windows.Forms.Label();
            this.toolTipInfo = new System.Windows.Forms.ToolTip(this.components);
            this.lblContactServer = new System.Windows.Forms.Label();
            this.txtContactServer = new System.Windows.Forms.TextBox();
            this.btnRefesh = new System.Windows.Forms.Button();
            this.contextMenuTreeView.SuspendLayout();
            this.gbFeatureInfo.SuspendLayout();
            this.gbUserInfo.SuspendLayout();
            this.SuspendLayout();
            // 
            // treeViewLicence
            // 
            this.treeViewLicence.ContextMenuStrip = this.contextMenuTreeView;
            this.treeViewLicence.ImageIndex = 0;
            this.treeViewLicence.ImageList = this.imageListCloudLicence;
            this.treeViewLicence.Location = new System.Drawing.Point(12, 48);
            this.treeViewLicence.Name = "treeViewLicence";
            this.treeViewLicence.SelectedImageIndex = 0;
            this.treeViewLicence.Size = new System.Drawing.Size(288, 449);
            this.treeViewLicence.TabIndex = 0;
            this.treeViewLicence.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.treeViewLicence_NodeMouseClick);
            // 
            // contextMenuTreeView
            // 
            this.contextMenuTreeView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.expandAllToolStripMenuItem,
            this.collapseAllToolStripMenuItem,
            this.refreshToolStripMenuItem});
            this.contextMenuTreeView.Name = "contextMenuTreeView";
            this.contextMenuTreeView.Size = new System.Drawing.Size(137, 70);
            // 
            // expandAllToolStripMenuItem
            // 
            this.expandAllToolStripMenuItem.Name = "expandAllToolStripMenuItem";
            this.expandAllToolStripMenuItem.Size = new System.Drawing.Size(136, 22);
            this.expandAllToolStripMenuItem.Text = "Expand All";
            this.expandAllToolStripMenuItem.Click += new System.EventHandler(this.expandAllToolStripMenuItem_Click);
            // 
            // collapseAllToolStripMenuItem
            // 
            this.collapseAllToolStripMenuItem.Name = "collapseAllToolStripMenuItem";
            this.collapseAllToolStripMenuItem.Size = new System.Drawing.Size(136, 22);
            this.collapseAllToolStripMenuItem.Text = "Collapse All";
            this.collapseAllToolStripMenuItem.Click += new System.EventHandler(this.collapseAllToolStripMenuItem_Click);
            // 
            // refreshToolStripMenuItem
            // 
            this.refreshToolStripMenuItem.Name = "refreshToolStripMenuItem";
            this.refreshToolStripMenuItem.Size = new System.Drawing.Size(136, 22);
            this.refreshToolStripMenuItem.Text = "Refresh";
            this.refreshToolStripMenuItem.Click += new System.EventHandler(this.refreshToolStripMenuItem_Click);
            // 
            // imageListCloudLicence
            // 
            this.imageListCloudLicence.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListCloudLicence.ImageStream")));
            this.imageListCloudLicence.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListCloudLicence.Images.SetKeyName(0, "LicenceKey.png");
            this.imageListCloudLicence.Images.SetKeyName(1, "computer.png");
            this.imageListCloudLicence.Images.SetKeyName(2, "person.png");
            // 
            // lblEntitlementIdLabel
            // 
            this.lblEntitlementIdLabel.AutoSize = true;
            this.lblEntitlementIdLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEntitlementIdLabel.Location = new System.Drawing.Point(16, 36);
            this.lblEntitlementIdLabel.Name = "lblEntitlementIdLabel";
            this.lblEntitlementIdLabel.Size = new System.Drawing.Size(97, 17);
            this.lblEntitlementIdLabel.TabIndex = 2;
            this.lblEntitlementIdLabel.Text = "Entitlement Id:";
            // 
            // lblSeatsLabel
            // 
            this.lblSeatsLabel.AutoSize = true;
            this.lblSeatsLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSeatsLabel.Location = new System.Drawing.Point(16, 77);
            this.lblSeatsLabel.Name = "lblSeatsLabel";
            this.lblSeatsLabel.Size = new System.Drawing.Size(43, 17);
            this.lblSeatsLabel.TabIndex = 3;
            this.lblSeatsLabel.Text = "Seats:";
            this.lblSeatsLabel.MouseHover += new System.EventHandler(this.lblSeatsLabel_MouseHover);
            // 
            // lblFeatureActivationDateLabel
            // 
            this.lblFeatureActivationDateLabel.AutoSize = true;
            this.lblFeatureActivationDateLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFeatureActivationDateLabel.Location = new System.Drawing.Point(16, 148);
            this.lblFeatureActivationDateLabel.Name = "lblFeatureActivationDateLabel";
            this.lblFeatureActivationDateLabel.Size = new System.Drawing.Size(118, 17);
            this.lblFeatureActivationDateLabel.TabIndex = 4;
            this.lblFeatureActivationDateLabel.Text = "Feature Activated:";
            // 
            // lblFeatureExpiryDateLabel
            // 
            this.lblFeatureExpiryDateLabel.AutoSize = true;
            this.lblFeatureExpiryDateLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFeatureExpiryDateLabel.Location = new System.Drawing.Point(16, 168);
            this.lblFeatureExpiryDateLabel.Name = "lblFeatureExpiryDateLabel";
            this.lblFeatureExpiryDateLabel.Size = new System.Drawing.Size(131, 17);
            this.lblFeatureExpiryDateLabel.TabIndex = 5;
            this.lblFeatureExpiryDateLabel.Text = "Feature Expiry Date:";
            // 
            // lblEntitlementId
            // 
            this.lblEntitlementId.AutoSize = true;
            this.lblEntitlementId.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEntitlementId.Location = new System.Drawing.Point(177, 36);
            this.lblEntitlementId.Name = "lblEntitlementId";
            this.lblEntitlementId.Size = new System.Drawing.Size(0, 17);
            this.lblEntitlementId.TabIndex = 6;
            // 
            // lblSeats
            // 
            this.lblSeats.AutoSize = true;
            this.lblSeats.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSeats.Location = new System.Drawing.Point(177, 75);
            this.lblSeats.Name = "lblSeats";
            this.lblSeats.Size = new System.Drawing.Size(0, 17);
            this.lblSeats.TabIndex = 7;
            // 
            // lblFeatureActivationDate
            // 
            this.lblFeatureActivationDate.AutoSize = true;
            this.lblFeatureActivationDate.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFeatureActivationDate.Location = new System.Drawing.Point(177, 148);
            this.lblFeatureActivationDate.Name = "lblFeatureActivationDate";
            this.lblFeatureActivationDate.Size = new System.Drawing.Size(0, 17);
            this.lblFeatureActivationDate.TabIndex = 8;
            // 
            // lblFeatureExpiryDate
            // 
            this.lblFeatureExpiryDate.AutoSize = true;
            this.lblFeatureExpiryDate.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFeatureExpiryDate.Location = new System.Drawing.Point(177, 168);
            this.lblFeatureExpiryDate.Name = "lblFeatureExpiryDate";
            this.lblFeatureExpiryDate.Size = new System.Drawing.Size(0, 17);
            this.lblFeatureExpiryDate.TabIndex = 9;
            // 
            // lblLeaseExpiryDateLabel
            // 
            this.lblLeaseExpiryDateLabel.AutoSize = true;
            this.lblLeaseExpiryDateLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblLeaseExpiryDateLabel.Location = new System.Drawing.Point(16, 216);
            this.lblLeaseExpiryDateLabel.Name = "lblLeaseExpiryDateLabel";
            this.lblLeaseExpiryDateLabel.Size = new System.Drawing.Size(118, 17);
            this.lblLeaseExpiryDateLabel.TabIndex = 11;
            this.lblLeaseExpiryDateLabel.Text = "Lease Expiry Date:";
            this.lblLeaseExpiryDateLabel.MouseHover += new System.EventHandler(this.lblLeaseExpiryDateLabel_MouseHover);
            // 
            // lblLeaseExpiryDate
            // 
            this.lblLeaseExpiryDate.AutoSize = true;
            this.lblLeaseExpiryDate.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblLeaseExpiryDate.Location = new System.Drawing.Point(177, 216);
            this.lblLeaseExpiryDate.Name = "lblLeaseExpiryDate";
            this.lblLeaseExpiryDate.Size = new System.Drawing.Size(0, 17);
            this.lblLeaseExpiryDate.TabIndex = 13;
            // 
            // lblSeatsCheckedOutLabel
            // 
            this.lblSeatsCheckedOutLabel.AutoSize = true;
            this.lblSeatsCheckedOutLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSeatsCheckedOutLabel.Location = new System.Drawing.Point(16, 117);
            this.lblSeatsCheckedOutLabel.Name = "lblSeatsCheckedOutLabel";
            this.lblSeatsCheckedOutLabel.Size = new System.Drawing.Size(125, 17);
            this.lblSeatsCheckedOutLabel.TabIndex = 14;
            this.lblSeatsCheckedOutLabel.Text = "Seats Checked Out:";
            // 
            // lblSeatsCheckedOut
            // 
            this.lblSeatsCheckedOut.AutoSize = true;
            this.lblSeatsCheckedOut.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSeatsCheckedOut.Location = new System.Drawing.Point(177, 117);
            this.lblSeatsCheckedOut.Name = "lblSeatsCheckedOut";
            this.lblSeatsCheckedOut.Size = new System.Drawing.Size(0, 17);
            this.lblSeatsCheckedOut.TabIndex = 15;
            // 
            // gbFeatureInfo
            // 
            this.gbFeatureInfo.Controls.Add(this.lblSeatsInUseLabel);
            this.gbFeatureInfo.Controls.Add(this.lblSeatsInUse);
            this.gbFeatureInfo.Controls.Add(this.lblEntitlementIdLabel);
            this.gbFeatureInfo.Controls.Add(this.lblSeatsCheckedOut);
            this.gbFeatureInfo.Controls.Add(this.lblSeatsLabel);
            this.gbFeatureInfo.Controls.Add(this.lblSeatsCheckedOutLabel);
            this.gbFeatureInfo.Controls.Add(this.lblFeatureActivationDateLabel);
            this.gbFeatureInfo.Controls.Add(this.lblLeaseExpiryDate);
            this.gbFeatureInfo.Controls.Add(this.lblFeatureExpiryDateLabel);
            this.gbFeatureInfo.Controls.Add(this.lblLeaseExpiryDateLabel);
            this.gbFeatureInfo.Controls.Add(this.lblEntitlementId);
            this.gbFeatureInfo.Controls.Add(this.lblFeatureExpiryDate);
            this.gbFeatureInfo.Controls.Add(this.lblSeats);
            this.gbFeatureInfo.Controls.Add(this.lblFeatureActivationDate);
            this.gbFeatureInfo.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gbFeatureInfo.Location = new System.Drawing.Point(338, 203);
            this.gbFeatureInfo.Name = "gbFeatureInfo";
            this.gbFeatureInfo.Size = new System.Drawing.Size(451, 263);
            this.gbFeatureInfo.TabIndex = 16;
            this.gbFeatureInfo.TabStop = false;
            this.gbFeatureInfo.Text = "Feature Information";
            // 
            // lblSeatsInUseLabel
            // 
            this.lblSeatsInUseLabel.AutoSize = true;
            this.lblSeatsInUseLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSeatsInUseLabel.Location = new System.Drawing.Point(16, 97);
            this.lblSeatsInUseLabel.Name = "lblSeatsInUseLabel";
            this.lblSeatsInUseLabel.Size = new System.Drawing.Size(81, 17);
            this.lblSeatsInUseLabel.TabIndex = 19;
            this.lblSeatsInUseLabel.Text = "Seats In use";
            // 
            // lblSeatsInUse
            // 
            this.lblSeatsInUse.AutoSize = true;
            this.lblSeatsInUse.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSeatsInUse.Location = new System.Drawing.Point(177, 97);
            this.lblSeatsInUse.Name = "lblSeatsInUse";
            this.lblSeatsInUse.Size = new System.Drawing.Size(0, 17);
            this.lblSeatsInUse.TabIndex = 20;
            // 
            // gbUserInfo
            // 
            this.gbUserInfo.Controls.Add(this.lblUserName);
            this.gbUserInfo.Controls.Add(this.lblHostName);
            this.gbUserInfo.Controls.Add(this.lblFeatureCheckedOut);
            this.gbUserInfo.Controls.Add(this.lblEndTime);
            this.gbUserInfo.Controls.Add(this.lblEndTimeLabel);
            this.gbUserInfo.Controls.Add(this.lblFeatureCheckedOutlabel);
            this.gbUserInfo.Controls.Add(this.lblHostNameLabel);
            this.gbUserInfo.Controls.Add(this.lbluserNameLabel);
            this.gbUserInfo.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gbUserInfo.Location = new System.Drawing.Point(338, 48);
            this.gbUserInfo.Name = "gbUserInfo";
            this.gbUserInfo.Size = new System.Drawing.Size(451, 142);
            this.gbUserInfo.TabIndex = 17;
            this.gbUserInfo.TabStop = false;
            this.gbUserInfo.Text = "User Information";
            // 
            // lblUserName
            // 
            this.lblUserName.AutoSize = true;
            this.lblUserName.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblUserName.Location = new System.Drawing.Point(160, 36);
            this.lblUserName.Name = "lblUserName";
            this.lblUserName.Size = new System.Drawing.Size(0, 17);
            this.lblUserName.TabIndex = 9;
            // 
            // lblHostName
            // 
            this.lblHostName.AutoSize = true;
            this.lblHostName.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHostName.Location = new System.Drawing.Point(160, 57);
            this.lblHostName.Name = "lblHostName";
            this.lblHostName.Size = new System.Drawing.Size(0, 17);
            this.lblHostName.TabIndex = 8;
            // 
            // lblFeatureCheckedOut
            // 
            this.lblFeatureCheckedOut.AutoSize = true;
            this.lblFeatureCheckedOut.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFeatureCheckedOut.Location = new System.Drawing.Point(160, 78);
            this.lblFeatureCheckedOut.Name = "lblFeatureCheckedOut";
            this.lblFeatureCheckedOut.Size = new System.Drawing.Size(0, 17);
            this.lblFeatureCheckedOut.TabIndex = 7;
            // 
            // lblEndTime
            // 
            this.lblEndTime.AutoSize = true;
            this.lblEndTime.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEndTime.Location = new System.Drawing.Point(160, 99);
            this.lblEndTime.Name = "lblEndTime";
            this.lblEndTime.Size = new System.Drawing.Size(0, 17);
            this.lblEndTime.TabIndex = 6;
            // 
            // lblEndTimeLabel
            // 
            this.lblEndTimeLabel.AutoSize = true;
            this.lblEndTimeLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEndTimeLabel.Location = new System.Drawing.Point(13, 101);
            this.lblEndTimeLabel.Name = "lblEndTimeLabel";
            this.lblEndTimeLabel.Size = new System.Drawing.Size(118, 17);
            this.lblEndTimeLabel.TabIndex = 3;
            this.lblEndTimeLabel.Text = "Checked out until:";
            // 
            // lblFeatureCheckedOutlabel
            // 
            this.lblFeatureCheckedOutlabel.AutoSize = true;
            this.lblFeatureCheckedOutlabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblFeatureCheckedOutlabel.Location = new System.Drawing.Point(13, 80);
            this.lblFeatureCheckedOutlabel.Name = "lblFeatureCheckedOutlabel";
            this.lblFeatureCheckedOutlabel.Size = new System.Drawing.Size(139, 17);
            this.lblFeatureCheckedOutlabel.TabIndex = 2;
            this.lblFeatureCheckedOutlabel.Text = "Feature Checked Out:";
            // 
            // lblHostNameLabel
            // 
            this.lblHostNameLabel.AutoSize = true;
            this.lblHostNameLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHostNameLabel.Location = new System.Drawing.Point(13, 59);
            this.lblHostNameLabel.Name = "lblHostNameLabel";
            this.lblHostNameLabel.Size = new System.Drawing.Size(80, 17);
            this.lblHostNameLabel.TabIndex = 1;
            this.lblHostNameLabel.Text = "Host Name:";
            // 
            // lbluserNameLabel
            // 
            this.lbluserNameLabel.AutoSize = true;
            this.lbluserNameLabel.Font = new System.Drawing.Font("Segoe UI Semibold", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbluserNameLabel.Location = new System.Drawing.Point(13, 38);
            this.lbluserNameLabel.Name = "lbluserNameLabel";
            this.lbluserNameLabel.Size = new System.Drawing.Size(78, 17);
            this.lbluserNameLabel.TabIndex = 0;
            this.lbluserNameLabel.Text = "User Name:";
            // 
            // toolTipInfo
            // 
            this.toolTipInfo.IsBalloon = true;
            this.toolTipInfo.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info;
            this.toolTipInfo.ToolTipTitle = "Info";
            // 
            // lblContactServer
            // 
            this.lblContactServer.AutoSize = true;
            this.lblContactServer.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblContactServer.Location = new System.Drawing.Point(12, 15);
            this.lblContactServer.Name = "lblContactServer";
            this.lblContactServer.Size = new System.Drawing.Size(101, 17);
            this.lblContactServer.TabIndex = 18;
            this.lblContactServer.Text = "Licence Server:";
            // 
            // txtContactServer
            // 
            this.txtContactServer.Location = new System.Drawing.Point(117, 12);
            this.txtContactServer.Name = "txtContactServer";
            this.txtContactServer.Size = new System.Drawing.Size(150, 25);
            this.txtContactServer.TabIndex = 19;
            this.txtContactServer.MouseHover += new System.EventHandler(this.txtContactServer_MouseHover);
            // 
            // btnRefesh
            // 
            this.btnRefesh.FlatAppearance.BorderSize = 0;
            this.btnRefesh.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnRefesh.Image = ((System.Drawing.Image)(resources.GetObject("btnRefesh.Image")));
            this.btnRefesh.Location = new System.Drawing.Point(268, 8);
            this.btnRefesh.Name = "btnRefesh";
            this.btnRefesh.Size = new System.Drawing.Size(32, 32);
            this.btnRefesh.TabIndex = 20;
            this.btnRefesh.UseVisualStyleBackColor = true;
            this.btnRefesh.Click += new System.EventHandler(this.btnRefesh_Click);
            this.btnRefesh.MouseHover += new System.EventHandler(this.btnRefesh_MouseHover);
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 17F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.ClientSize = new System.Drawing.Size(821, 509);
            this.Controls.Add(this.btnRefesh);
            this.Controls.Add(this.txtContactServer);
            this.Controls.Add(this.lblContactServer);
            this.Controls.Add(this.gbUserInfo);
            this.Controls.Add(this.gbFeatureInfo);
            this.Controls.Add(this.treeViewLicence);
            this.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.Name = "frmMain";
            this.Text = "CalsaVex";
            this.Load += new System.EventHandler(this.frmMain_Load);
            this.Resize += new System.EventHandler(this.frmMain_Resize);
            this.contextMenuTreeView.ResumeLayout(false);
            this.gbFeatureInfo.ResumeLayout(false);
            this.gbFeatureInfo.PerformLayout();
            this.gbUserInfo.ResumeLayout(false);
            this.gbUserInfo.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.TreeView treeViewLicence;
        private System.Windows.Forms.Label lblEntitlementIdLabel;
        private System.Windows.Forms.Label lblSeatsLabel;
        private System.Windows.Forms.Label lblFeatureActivationDateLabel;
        private System.Windows.Forms.Label lblFeatureExpiryDateLabel;
        private System.Windows.Forms.Label lblEntitlementId;
        private System.Windows.Forms.Label lblSeats;
        private System.Windows.Forms.Label lblFeatureActivationDate;
        private System.Windows.Forms.Label lblFeatureExpiryDate;
        private System.Windows.Forms.Label lblLeaseExpiryDateLabel;
        private System.Windows.Forms.Label lblLeaseExpiryDate;
        private System.Windows.Forms.Label lblSeatsCheckedOutLabel;
        private System.Windows.Forms.Label lblSeatsCheckedOut;
        private System.Windows.Forms.GroupBox gbFeatureInfo;
        private System.Windows.Forms.GroupBox gbUserInfo;
        private System.Windows.Forms.Label lblHostNameLabel;
        private System.Windows.Forms.Label lbluserNameLabel;
        private System.Windows.Forms.Label lblUserName;
        private System.Windows.Forms.Label lblHostName;
        private System.Windows.Forms.Label lblFeatureCheckedOut;
        private System.Windows.Forms.Label lblEndTime;
        private System.Windows.Forms.Label lblEndTimeLabel;
        private System.Windows.Forms.Label lblFeatureCheckedOutlabel;
        private System.Windows.Forms.ContextMenuStrip contextMenuTreeView;
        private System.Windows.Forms.ToolStripMenuItem expandAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem collapseAllToolStripMenuItem;
        private System.Windows.Forms.Label lblSeatsInUseLabel;
        private System.Windows.Forms.Label lblSeatsInUse;
        private System.Windows.Forms.ToolStripMenuItem refreshToolStripMenuItem;
        private System.Windows.Forms.ToolTip toolTipInfo;
        private System.Windows.Forms.ImageList imageListCloudLicence;
        private System.Windows.Forms.Label lblContactServer;
        private System.Windows.Forms.TextBox txtContactServer;
        private System.Windows.Forms.Button btnRefesh;
    }
}
