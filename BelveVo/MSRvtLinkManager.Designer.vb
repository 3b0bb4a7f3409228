<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSRvtLinkManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MSRvtLinkManager))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.miniToolStrip = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ExptStandAlone = New System.Windows.Forms.Button()
        Me.ImportExchFileToNewModel = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ConnectExistLink = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ChooseSel = New System.Windows.Forms.Button()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.SaveLink = New System.Windows.Forms.Button()
        Me.RemoveLink = New System.Windows.Forms.Button()
        Me.NewLink = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SubmitChanges = New System.Windows.Forms.Button()
        Me.UpdateModel = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        CType(Me.miniToolStrip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Advanced.png")
        Me.ImageList1.Images.SetKeyName(1, "ApplyTo.png")
        Me.ImageList1.Images.SetKeyName(2, "A_.png")
        Me.ImageList1.Images.SetKeyName(3, "ArrowBlueUp.png")
        '
        'miniToolStrip
        '
        Me.miniToolStrip.AddNewItem = Nothing
        Me.miniToolStrip.AutoSize = False
        Me.miniToolStrip.CanOverflow = False
        Me.miniToolStrip.CountItem = Nothing
        Me.miniToolStrip.DeleteItem = Nothing
        Me.miniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.miniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.miniToolStrip.Location = New System.Drawing.Point(275, 3)
        Me.miniToolStrip.MoveFirstItem = Nothing
        Me.miniToolStrip.MoveLastItem = Nothing
        Me.miniToolStrip.MoveNextItem = Nothing
        Me.miniToolStrip.MovePreviousItem = Nothing
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.PositionItem = Nothing
        Me.miniToolStrip.Size = New System.Drawing.Size(278, 25)
        Me.miniToolStrip.TabIndex = 9
        '
        'TabPage2
        '
        Me.TabPage2.AutoScroll = True
        Me.TabPage2.Controls.Add(Me.ExptStandAlone)
        Me.TabPage2.Controls.Add(Me.ImportExchFileToNewModel)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(460, 344)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Uni-Directional Exchange"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ExptStandAlone
        '
        Me.ExptStandAlone.Location = New System.Drawing.Point(40, 37)
        Me.ExptStandAlone.Name = "ExptStandAlone"
        Me.ExptStandAlone.Size = New System.Drawing.Size(179, 42)
        Me.ExptStandAlone.TabIndex = 6
        Me.ExptStandAlone.Text = "Export to Stand Alone Exchange file"
        Me.ExptStandAlone.UseVisualStyleBackColor = True
        '
        'ImportExchFileToNewModel
        '
        Me.ImportExchFileToNewModel.Location = New System.Drawing.Point(236, 37)
        Me.ImportExchFileToNewModel.Name = "ImportExchFileToNewModel"
        Me.ImportExchFileToNewModel.Size = New System.Drawing.Size(188, 42)
        Me.ImportExchFileToNewModel.TabIndex = 7
        Me.ImportExchFileToNewModel.Text = "Create New Model From Stand Alone Exchange file"
        Me.ImportExchFileToNewModel.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(460, 344)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Bi-Directional Link"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 174)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(446, 79)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Link Status"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(6, 16)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(434, 57)
        Me.TextBox1.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ConnectExistLink)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.SaveLink)
        Me.GroupBox1.Controls.Add(Me.RemoveLink)
        Me.GroupBox1.Controls.Add(Me.NewLink)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(448, 160)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Link Settings"
        '
        'ConnectExistLink
        '
        Me.ConnectExistLink.Location = New System.Drawing.Point(157, 19)
        Me.ConnectExistLink.Name = "ConnectExistLink"
        Me.ConnectExistLink.Size = New System.Drawing.Size(138, 42)
        Me.ConnectExistLink.TabIndex = 6
        Me.ConnectExistLink.Text = "Connect to Existing Link"
        Me.ConnectExistLink.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ChooseSel)
        Me.Panel1.Controls.Add(Me.RadioButton2)
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Location = New System.Drawing.Point(1, 67)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(254, 84)
        Me.Panel1.TabIndex = 8
        '
        'ChooseSel
        '
        Me.ChooseSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChooseSel.AutoSize = True
        Me.ChooseSel.Enabled = False
        Me.ChooseSel.Location = New System.Drawing.Point(23, 52)
        Me.ChooseSel.Name = "ChooseSel"
        Me.ChooseSel.Size = New System.Drawing.Size(120, 23)
        Me.ChooseSel.TabIndex = 5
        Me.ChooseSel.Text = "Change Selection"
        Me.ChooseSel.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(7, 29)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(136, 17)
        Me.RadioButton2.TabIndex = 4
        Me.RadioButton2.Text = "Link Selected Elements"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(7, 6)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(96, 17)
        Me.RadioButton1.TabIndex = 3
        Me.RadioButton1.Text = "Link Full Model"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'SaveLink
        '
        Me.SaveLink.Location = New System.Drawing.Point(301, 109)
        Me.SaveLink.Name = "SaveLink"
        Me.SaveLink.Size = New System.Drawing.Size(141, 42)
        Me.SaveLink.TabIndex = 7
        Me.SaveLink.Text = "Save Link Settings"
        Me.SaveLink.UseVisualStyleBackColor = True
        '
        'RemoveLink
        '
        Me.RemoveLink.Enabled = False
        Me.RemoveLink.Location = New System.Drawing.Point(301, 19)
        Me.RemoveLink.Name = "RemoveLink"
        Me.RemoveLink.Size = New System.Drawing.Size(141, 42)
        Me.RemoveLink.TabIndex = 2
        Me.RemoveLink.Text = "Remove Existing Link"
        Me.RemoveLink.UseVisualStyleBackColor = True
        '
        'NewLink
        '
        Me.NewLink.Location = New System.Drawing.Point(6, 19)
        Me.NewLink.Name = "NewLink"
        Me.NewLink.Size = New System.Drawing.Size(145, 42)
        Me.NewLink.TabIndex = 1
        Me.NewLink.Text = "Create New Link"
        Me.NewLink.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.SubmitChanges)
        Me.GroupBox2.Controls.Add(Me.UpdateModel)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 259)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(448, 78)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Exchange Data With Link"
        '
        'SubmitChanges
        '
        Me.SubmitChanges.Location = New System.Drawing.Point(55, 19)
        Me.SubmitChanges.Name = "SubmitChanges"
        Me.SubmitChanges.Size = New System.Drawing.Size(153, 42)
        Me.SubmitChanges.TabIndex = 3
        Me.SubmitChanges.Text = "Submit Changes to Link"
        Me.SubmitChanges.UseVisualStyleBackColor = True
        '
        'UpdateModel
        '
        Me.UpdateModel.Location = New System.Drawing.Point(236, 19)
        Me.UpdateModel.Name = "UpdateModel"
        Me.UpdateModel.Size = New System.Drawing.Size(153, 42)
        Me.UpdateModel.TabIndex = 4
        Me.UpdateModel.Text = "Update Model From Link"
        Me.UpdateModel.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(468, 370)
        Me.TabControl1.TabIndex = 8
        Me.TabControl1.Tag = ""
        '
        'MSRvtLinkManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 396)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "MSRvtLinkManager"
        Me.Text = "RenleDor Revit Structure Link Management Centre"
        CType(Me.miniToolStrip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents miniToolStrip As System.Windows.Forms.BindingNavigator
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ExptStandAlone As System.Windows.Forms.Button
    Friend WithEvents ImportExchFileToNewModel As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectExistLink As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents ChooseSel As System.Windows.Forms.Button
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents SaveLink As System.Windows.Forms.Button
    Friend WithEvents RemoveLink As System.Windows.Forms.Button
    Friend WithEvents NewLink As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SubmitChanges As System.Windows.Forms.Button
    Friend WithEvents UpdateModel As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
End Class
