Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixSignatureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApplyPPFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreatePPFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BSPViewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblTagNum = New System.Windows.Forms.Label()
        Me.lblMetaSize = New System.Windows.Forms.Label()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cmbTagClass = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.cbxRecursive = New System.Windows.Forms.CheckBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtTagOffset = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtIdentifier = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblBuildString = New System.Windows.Forms.Label()
        Me.lblSig = New System.Windows.Forms.Label()
        Me.lblNumOfTags = New System.Windows.Forms.Label()
        Me.lblIndexOffset = New System.Windows.Forms.Label()
        Me.lblDecompressedSize = New System.Windows.Forms.Label()
        Me.lblInternalName = New System.Windows.Forms.Label()
        Me.lblPrimaryMagic = New System.Windows.Forms.Label()
        Me.lblSecondaryMagic = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.treTagInfo = New System.Windows.Forms.TreeView()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabMetaEditor = New System.Windows.Forms.TabPage()
        Me.pnlMetaEditor = New System.Windows.Forms.Panel()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TabDependencies = New System.Windows.Forms.TabPage()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.cmbSwapTagClass = New System.Windows.Forms.ComboBox()
        Me.butSwapDependency = New System.Windows.Forms.Button()
        Me.cmbSwapDependency = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.RadLoneIDs = New System.Windows.Forms.RadioButton()
        Me.RadReflexives = New System.Windows.Forms.RadioButton()
        Me.RadDependencies = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lstDependencies = New System.Windows.Forms.ListView()
        Me.DependencyContx = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GotoTagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NullOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.pnlHexEditor = New System.Windows.Forms.Panel()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.rtbHex = New System.Windows.Forms.RichTextBox()
        Me.rtbUnicode = New System.Windows.Forms.RichTextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.lblOffsetInMap = New System.Windows.Forms.Label()
        Me.lblOffsetInMeta = New System.Windows.Forms.Label()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabMetaEditor.SuspendLayout()
        Me.pnlMetaEditor.SuspendLayout()
        Me.TabDependencies.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.DependencyContx.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.pnlHexEditor.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 669)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(1012, 22)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(42, 17)
        Me.StatusLabel.Text = "Status:"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.ViewToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1012, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenMapToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripSeparator1, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenMapToolStripMenuItem
        '
        Me.OpenMapToolStripMenuItem.Name = "OpenMapToolStripMenuItem"
        Me.OpenMapToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.OpenMapToolStripMenuItem.Text = "Open Map"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(134, 22)
        Me.ToolStripMenuItem1.Text = "Close Map"
        Me.ToolStripMenuItem1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(131, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FixSignatureToolStripMenuItem, Me.ApplyPPFToolStripMenuItem, Me.CreatePPFToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'FixSignatureToolStripMenuItem
        '
        Me.FixSignatureToolStripMenuItem.Name = "FixSignatureToolStripMenuItem"
        Me.FixSignatureToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.FixSignatureToolStripMenuItem.Text = "Fix Signature"
        '
        'ApplyPPFToolStripMenuItem
        '
        Me.ApplyPPFToolStripMenuItem.Name = "ApplyPPFToolStripMenuItem"
        Me.ApplyPPFToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.ApplyPPFToolStripMenuItem.Text = "Apply PPF"
        '
        'CreatePPFToolStripMenuItem
        '
        Me.CreatePPFToolStripMenuItem.Name = "CreatePPFToolStripMenuItem"
        Me.CreatePPFToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.CreatePPFToolStripMenuItem.Text = "Create PPF"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BSPViewerToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'BSPViewerToolStripMenuItem
        '
        Me.BSPViewerToolStripMenuItem.Name = "BSPViewerToolStripMenuItem"
        Me.BSPViewerToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.BSPViewerToolStripMenuItem.Text = "BSP Viewer"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1012, 645)
        Me.SplitContainer1.SplitterDistance = 250
        Me.SplitContainer1.TabIndex = 2
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer3.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.treTagInfo)
        Me.SplitContainer3.Size = New System.Drawing.Size(250, 645)
        Me.SplitContainer3.SplitterDistance = 323
        Me.SplitContainer3.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblTagNum)
        Me.GroupBox2.Controls.Add(Me.lblMetaSize)
        Me.GroupBox2.Controls.Add(Me.txtFilePath)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.cmbTagClass)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.cbxRecursive)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.txtTagOffset)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.txtIdentifier)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Location = New System.Drawing.Point(2, 139)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(247, 181)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tag Information"
        '
        'lblTagNum
        '
        Me.lblTagNum.AutoSize = True
        Me.lblTagNum.Location = New System.Drawing.Point(78, 45)
        Me.lblTagNum.Name = "lblTagNum"
        Me.lblTagNum.Size = New System.Drawing.Size(37, 13)
        Me.lblTagNum.TabIndex = 15
        Me.lblTagNum.Text = "          "
        '
        'lblMetaSize
        '
        Me.lblMetaSize.AutoSize = True
        Me.lblMetaSize.Location = New System.Drawing.Point(66, 58)
        Me.lblMetaSize.Name = "lblMetaSize"
        Me.lblMetaSize.Size = New System.Drawing.Size(37, 13)
        Me.lblMetaSize.TabIndex = 14
        Me.lblMetaSize.Text = "          "
        '
        'txtFilePath
        '
        Me.txtFilePath.Location = New System.Drawing.Point(60, 153)
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.Size = New System.Drawing.Size(181, 20)
        Me.txtFilePath.TabIndex = 13
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 156)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(48, 13)
        Me.Label18.TabIndex = 12
        Me.Label18.Text = "File Path"
        '
        'cmbTagClass
        '
        Me.cmbTagClass.FormattingEnabled = True
        Me.cmbTagClass.Location = New System.Drawing.Point(63, 126)
        Me.cmbTagClass.Name = "cmbTagClass"
        Me.cmbTagClass.Size = New System.Drawing.Size(58, 21)
        Me.cmbTagClass.TabIndex = 11
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 129)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(54, 13)
        Me.Label19.TabIndex = 10
        Me.Label19.Text = "Tag Class"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.Gainsboro
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Location = New System.Drawing.Point(94, 19)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(59, 23)
        Me.Button5.TabIndex = 9
        Me.Button5.Text = "Save"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'cbxRecursive
        '
        Me.cbxRecursive.AutoSize = True
        Me.cbxRecursive.Location = New System.Drawing.Point(167, 48)
        Me.cbxRecursive.Name = "cbxRecursive"
        Me.cbxRecursive.Size = New System.Drawing.Size(74, 17)
        Me.cbxRecursive.TabIndex = 8
        Me.cbxRecursive.Text = "Recursive"
        Me.cbxRecursive.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.Gainsboro
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Location = New System.Drawing.Point(159, 19)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(82, 23)
        Me.Button6.TabIndex = 7
        Me.Button6.Text = "Inject Meta"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.Gainsboro
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Location = New System.Drawing.Point(6, 19)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(82, 23)
        Me.Button7.TabIndex = 6
        Me.Button7.Text = "Extract Meta"
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(3, 103)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(62, 13)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "Meta Offset"
        '
        'txtTagOffset
        '
        Me.txtTagOffset.Location = New System.Drawing.Point(74, 100)
        Me.txtTagOffset.Name = "txtTagOffset"
        Me.txtTagOffset.Size = New System.Drawing.Size(167, 20)
        Me.txtTagOffset.TabIndex = 5
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(3, 77)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(47, 13)
        Me.Label21.TabIndex = 3
        Me.Label21.Text = "Identifier"
        '
        'txtIdentifier
        '
        Me.txtIdentifier.Location = New System.Drawing.Point(56, 74)
        Me.txtIdentifier.Name = "txtIdentifier"
        Me.txtIdentifier.Size = New System.Drawing.Size(185, 20)
        Me.txtIdentifier.TabIndex = 2
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(3, 58)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(57, 13)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "Meta Size:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(3, 45)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(69, 13)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Tag Number:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblBuildString)
        Me.GroupBox1.Controls.Add(Me.lblSig)
        Me.GroupBox1.Controls.Add(Me.lblNumOfTags)
        Me.GroupBox1.Controls.Add(Me.lblIndexOffset)
        Me.GroupBox1.Controls.Add(Me.lblDecompressedSize)
        Me.GroupBox1.Controls.Add(Me.lblInternalName)
        Me.GroupBox1.Controls.Add(Me.lblPrimaryMagic)
        Me.GroupBox1.Controls.Add(Me.lblSecondaryMagic)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.Label26)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.Label28)
        Me.GroupBox1.Controls.Add(Me.Label29)
        Me.GroupBox1.Controls.Add(Me.Label30)
        Me.GroupBox1.Controls.Add(Me.Label31)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(247, 127)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Map Information"
        '
        'lblBuildString
        '
        Me.lblBuildString.AutoSize = True
        Me.lblBuildString.Location = New System.Drawing.Point(108, 29)
        Me.lblBuildString.Name = "lblBuildString"
        Me.lblBuildString.Size = New System.Drawing.Size(37, 13)
        Me.lblBuildString.TabIndex = 13
        Me.lblBuildString.Text = "          "
        '
        'lblSig
        '
        Me.lblSig.AutoSize = True
        Me.lblSig.Location = New System.Drawing.Point(116, 107)
        Me.lblSig.Name = "lblSig"
        Me.lblSig.Size = New System.Drawing.Size(37, 13)
        Me.lblSig.TabIndex = 12
        Me.lblSig.Text = "          "
        '
        'lblNumOfTags
        '
        Me.lblNumOfTags.AutoSize = True
        Me.lblNumOfTags.Location = New System.Drawing.Point(116, 94)
        Me.lblNumOfTags.Name = "lblNumOfTags"
        Me.lblNumOfTags.Size = New System.Drawing.Size(37, 13)
        Me.lblNumOfTags.TabIndex = 11
        Me.lblNumOfTags.Text = "          "
        '
        'lblIndexOffset
        '
        Me.lblIndexOffset.AutoSize = True
        Me.lblIndexOffset.Location = New System.Drawing.Point(116, 81)
        Me.lblIndexOffset.Name = "lblIndexOffset"
        Me.lblIndexOffset.Size = New System.Drawing.Size(37, 13)
        Me.lblIndexOffset.TabIndex = 10
        Me.lblIndexOffset.Text = "          "
        '
        'lblDecompressedSize
        '
        Me.lblDecompressedSize.AutoSize = True
        Me.lblDecompressedSize.Location = New System.Drawing.Point(116, 42)
        Me.lblDecompressedSize.Name = "lblDecompressedSize"
        Me.lblDecompressedSize.Size = New System.Drawing.Size(37, 13)
        Me.lblDecompressedSize.TabIndex = 7
        Me.lblDecompressedSize.Text = "          "
        '
        'lblInternalName
        '
        Me.lblInternalName.AutoSize = True
        Me.lblInternalName.Location = New System.Drawing.Point(108, 16)
        Me.lblInternalName.Name = "lblInternalName"
        Me.lblInternalName.Size = New System.Drawing.Size(37, 13)
        Me.lblInternalName.TabIndex = 9
        Me.lblInternalName.Text = "          "
        '
        'lblPrimaryMagic
        '
        Me.lblPrimaryMagic.AutoSize = True
        Me.lblPrimaryMagic.Location = New System.Drawing.Point(116, 55)
        Me.lblPrimaryMagic.Name = "lblPrimaryMagic"
        Me.lblPrimaryMagic.Size = New System.Drawing.Size(37, 13)
        Me.lblPrimaryMagic.TabIndex = 8
        Me.lblPrimaryMagic.Text = "          "
        '
        'lblSecondaryMagic
        '
        Me.lblSecondaryMagic.AutoSize = True
        Me.lblSecondaryMagic.Location = New System.Drawing.Point(116, 68)
        Me.lblSecondaryMagic.Name = "lblSecondaryMagic"
        Me.lblSecondaryMagic.Size = New System.Drawing.Size(37, 13)
        Me.lblSecondaryMagic.TabIndex = 3
        Me.lblSecondaryMagic.Text = "          "
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(6, 107)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(55, 13)
        Me.Label24.TabIndex = 7
        Me.Label24.Text = "Signature:"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(6, 94)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(86, 13)
        Me.Label25.TabIndex = 6
        Me.Label25.Text = "Number of Tags:"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(6, 81)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(67, 13)
        Me.Label26.TabIndex = 5
        Me.Label26.Text = "Index Offset:"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(6, 68)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(93, 13)
        Me.Label27.TabIndex = 4
        Me.Label27.Text = "Secondary Magic:"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 55)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(76, 13)
        Me.Label28.TabIndex = 3
        Me.Label28.Text = "Primary Magic:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(6, 42)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(104, 13)
        Me.Label29.TabIndex = 2
        Me.Label29.Text = "Decompressed Size:"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(6, 29)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(63, 13)
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "Build String:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(6, 16)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(76, 13)
        Me.Label31.TabIndex = 0
        Me.Label31.Text = "Internal Name:"
        '
        'treTagInfo
        '
        Me.treTagInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treTagInfo.HideSelection = False
        Me.treTagInfo.Location = New System.Drawing.Point(0, 0)
        Me.treTagInfo.Name = "treTagInfo"
        Me.treTagInfo.Size = New System.Drawing.Size(250, 318)
        Me.treTagInfo.TabIndex = 6
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabMetaEditor)
        Me.TabControl1.Controls.Add(Me.TabDependencies)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(758, 645)
        Me.TabControl1.TabIndex = 3
        '
        'TabMetaEditor
        '
        Me.TabMetaEditor.BackColor = System.Drawing.Color.White
        Me.TabMetaEditor.Controls.Add(Me.pnlMetaEditor)
        Me.TabMetaEditor.Location = New System.Drawing.Point(4, 22)
        Me.TabMetaEditor.Name = "TabMetaEditor"
        Me.TabMetaEditor.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMetaEditor.Size = New System.Drawing.Size(750, 619)
        Me.TabMetaEditor.TabIndex = 0
        Me.TabMetaEditor.Text = "Meta Editor"
        '
        'pnlMetaEditor
        '
        Me.pnlMetaEditor.AutoScroll = True
        Me.pnlMetaEditor.BackColor = System.Drawing.Color.White
        Me.pnlMetaEditor.Controls.Add(Me.Label34)
        Me.pnlMetaEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMetaEditor.Location = New System.Drawing.Point(3, 3)
        Me.pnlMetaEditor.Name = "pnlMetaEditor"
        Me.pnlMetaEditor.Size = New System.Drawing.Size(744, 613)
        Me.pnlMetaEditor.TabIndex = 0
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(3, 10)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(116, 13)
        Me.Label34.TabIndex = 1
        Me.Label34.Text = "No Tag Currently Open"
        '
        'TabDependencies
        '
        Me.TabDependencies.Controls.Add(Me.SplitContainer2)
        Me.TabDependencies.Location = New System.Drawing.Point(4, 22)
        Me.TabDependencies.Name = "TabDependencies"
        Me.TabDependencies.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDependencies.Size = New System.Drawing.Size(750, 619)
        Me.TabDependencies.TabIndex = 1
        Me.TabDependencies.Text = "Dependencies"
        Me.TabDependencies.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmbSwapTagClass)
        Me.SplitContainer2.Panel1.Controls.Add(Me.butSwapDependency)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmbSwapDependency)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label17)
        Me.SplitContainer2.Panel1.Controls.Add(Me.RadLoneIDs)
        Me.SplitContainer2.Panel1.Controls.Add(Me.RadReflexives)
        Me.SplitContainer2.Panel1.Controls.Add(Me.RadDependencies)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label16)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label15)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.lstDependencies)
        Me.SplitContainer2.Size = New System.Drawing.Size(744, 613)
        Me.SplitContainer2.SplitterDistance = 88
        Me.SplitContainer2.TabIndex = 0
        '
        'cmbSwapTagClass
        '
        Me.cmbSwapTagClass.FormattingEnabled = True
        Me.cmbSwapTagClass.Location = New System.Drawing.Point(66, 21)
        Me.cmbSwapTagClass.Name = "cmbSwapTagClass"
        Me.cmbSwapTagClass.Size = New System.Drawing.Size(58, 21)
        Me.cmbSwapTagClass.TabIndex = 27
        '
        'butSwapDependency
        '
        Me.butSwapDependency.BackColor = System.Drawing.Color.Gainsboro
        Me.butSwapDependency.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butSwapDependency.Location = New System.Drawing.Point(664, 10)
        Me.butSwapDependency.Name = "butSwapDependency"
        Me.butSwapDependency.Size = New System.Drawing.Size(75, 23)
        Me.butSwapDependency.TabIndex = 26
        Me.butSwapDependency.Text = "Swap"
        Me.butSwapDependency.UseVisualStyleBackColor = False
        '
        'cmbSwapDependency
        '
        Me.cmbSwapDependency.FormattingEnabled = True
        Me.cmbSwapDependency.Location = New System.Drawing.Point(122, 48)
        Me.cmbSwapDependency.Name = "cmbSwapDependency"
        Me.cmbSwapDependency.Size = New System.Drawing.Size(617, 21)
        Me.cmbSwapDependency.TabIndex = 25
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 51)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(114, 13)
        Me.Label17.TabIndex = 24
        Me.Label17.Text = "Dependency/Lone ID:"
        '
        'RadLoneIDs
        '
        Me.RadLoneIDs.AutoSize = True
        Me.RadLoneIDs.Location = New System.Drawing.Point(142, 4)
        Me.RadLoneIDs.Name = "RadLoneIDs"
        Me.RadLoneIDs.Size = New System.Drawing.Size(68, 17)
        Me.RadLoneIDs.TabIndex = 23
        Me.RadLoneIDs.Text = "Lone IDs"
        Me.RadLoneIDs.UseVisualStyleBackColor = True
        '
        'RadReflexives
        '
        Me.RadReflexives.AutoSize = True
        Me.RadReflexives.Location = New System.Drawing.Point(216, 4)
        Me.RadReflexives.Name = "RadReflexives"
        Me.RadReflexives.Size = New System.Drawing.Size(74, 17)
        Me.RadReflexives.TabIndex = 22
        Me.RadReflexives.Text = "Reflexives"
        Me.RadReflexives.UseVisualStyleBackColor = True
        '
        'RadDependencies
        '
        Me.RadDependencies.AutoSize = True
        Me.RadDependencies.Checked = True
        Me.RadDependencies.Location = New System.Drawing.Point(42, 4)
        Me.RadDependencies.Name = "RadDependencies"
        Me.RadDependencies.Size = New System.Drawing.Size(94, 17)
        Me.RadDependencies.TabIndex = 21
        Me.RadDependencies.TabStop = True
        Me.RadDependencies.Text = "Dependencies"
        Me.RadDependencies.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(33, 13)
        Me.Label16.TabIndex = 20
        Me.Label16.Text = "View:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(57, 13)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "Tag Class:"
        '
        'lstDependencies
        '
        Me.lstDependencies.ContextMenuStrip = Me.DependencyContx
        Me.lstDependencies.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstDependencies.HideSelection = False
        Me.lstDependencies.Location = New System.Drawing.Point(0, 0)
        Me.lstDependencies.Name = "lstDependencies"
        Me.lstDependencies.Size = New System.Drawing.Size(744, 521)
        Me.lstDependencies.TabIndex = 0
        Me.lstDependencies.UseCompatibleStateImageBehavior = False
        Me.lstDependencies.View = System.Windows.Forms.View.List
        '
        'DependencyContx
        '
        Me.DependencyContx.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GotoTagToolStripMenuItem, Me.NullOutToolStripMenuItem})
        Me.DependencyContx.Name = "DependencyContx"
        Me.DependencyContx.Size = New System.Drawing.Size(130, 48)
        '
        'GotoTagToolStripMenuItem
        '
        Me.GotoTagToolStripMenuItem.Name = "GotoTagToolStripMenuItem"
        Me.GotoTagToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.GotoTagToolStripMenuItem.Text = "Goto Tag"
        '
        'NullOutToolStripMenuItem
        '
        Me.NullOutToolStripMenuItem.Name = "NullOutToolStripMenuItem"
        Me.NullOutToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.NullOutToolStripMenuItem.Text = "Null Out"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.White
        Me.TabPage3.Controls.Add(Me.pnlHexEditor)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(750, 619)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Hex"
        '
        'pnlHexEditor
        '
        Me.pnlHexEditor.AutoScroll = True
        Me.pnlHexEditor.Controls.Add(Me.SplitContainer4)
        Me.pnlHexEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHexEditor.Location = New System.Drawing.Point(3, 3)
        Me.pnlHexEditor.Name = "pnlHexEditor"
        Me.pnlHexEditor.Size = New System.Drawing.Size(744, 613)
        Me.pnlHexEditor.TabIndex = 0
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.lblOffsetInMeta)
        Me.SplitContainer4.Panel1.Controls.Add(Me.lblOffsetInMap)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label33)
        Me.SplitContainer4.Panel1.Controls.Add(Me.Label32)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.AutoScroll = True
        Me.SplitContainer4.Panel2.Controls.Add(Me.SplitContainer5)
        Me.SplitContainer4.Size = New System.Drawing.Size(744, 613)
        Me.SplitContainer4.SplitterDistance = 31
        Me.SplitContainer4.TabIndex = 0
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.AutoScroll = True
        Me.SplitContainer5.Panel1.Controls.Add(Me.rtbHex)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.rtbUnicode)
        Me.SplitContainer5.Size = New System.Drawing.Size(744, 578)
        Me.SplitContainer5.SplitterDistance = 484
        Me.SplitContainer5.TabIndex = 0
        '
        'rtbHex
        '
        Me.rtbHex.BackColor = System.Drawing.Color.White
        Me.rtbHex.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbHex.Location = New System.Drawing.Point(0, 0)
        Me.rtbHex.Name = "rtbHex"
        Me.rtbHex.Size = New System.Drawing.Size(484, 578)
        Me.rtbHex.TabIndex = 2
        Me.rtbHex.Text = ""
        '
        'rtbUnicode
        '
        Me.rtbUnicode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbUnicode.Location = New System.Drawing.Point(0, 0)
        Me.rtbUnicode.Name = "rtbUnicode"
        Me.rtbUnicode.Size = New System.Drawing.Size(256, 578)
        Me.rtbUnicode.TabIndex = 3
        Me.rtbUnicode.Text = ""
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.White
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(750, 619)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Bitmaps"
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.White
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(750, 619)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Models"
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.White
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(750, 619)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Sounds"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(60, 153)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(181, 20)
        Me.TextBox3.TabIndex = 13
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 156)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(48, 13)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "File Path"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(63, 126)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(58, 21)
        Me.ComboBox1.TabIndex = 11
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 129)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(54, 13)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Tag Class"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.Gainsboro
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Location = New System.Drawing.Point(94, 19)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(59, 23)
        Me.Button3.TabIndex = 9
        Me.Button3.Text = "Save"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(167, 48)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(74, 17)
        Me.CheckBox1.TabIndex = 8
        Me.CheckBox1.Text = "Recursive"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Gainsboro
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(159, 19)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(82, 23)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "Inject Meta"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Gainsboro
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(6, 19)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(82, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Extract Meta"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 103)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(62, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Meta Offset"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(74, 100)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(167, 20)
        Me.TextBox2.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 77)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(47, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Identifier"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(56, 74)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(185, 20)
        Me.TextBox1.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 58)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Meta Size:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 45)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(69, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Tag Number:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 107)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(55, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Signature:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 94)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Number of Tags:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 81)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Index Offset:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(93, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Secondary Magic:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Primary Magic:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Decompressed Size:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Build String:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Internal Name:"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(3, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(73, 13)
        Me.Label32.TabIndex = 0
        Me.Label32.Text = "Offset in Map:"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(3, 13)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(76, 13)
        Me.Label33.TabIndex = 1
        Me.Label33.Text = "Offset in Meta:"
        '
        'lblOffsetInMap
        '
        Me.lblOffsetInMap.AutoSize = True
        Me.lblOffsetInMap.Location = New System.Drawing.Point(82, 0)
        Me.lblOffsetInMap.Name = "lblOffsetInMap"
        Me.lblOffsetInMap.Size = New System.Drawing.Size(37, 13)
        Me.lblOffsetInMap.TabIndex = 2
        Me.lblOffsetInMap.Text = "          "
        '
        'lblOffsetInMeta
        '
        Me.lblOffsetInMeta.AutoSize = True
        Me.lblOffsetInMeta.Location = New System.Drawing.Point(82, 13)
        Me.lblOffsetInMeta.Name = "lblOffsetInMeta"
        Me.lblOffsetInMeta.Size = New System.Drawing.Size(37, 13)
        Me.lblOffsetInMeta.TabIndex = 3
        Me.lblOffsetInMeta.Text = "          "
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1012, 691)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainForm"
        Me.Text = "Project X - v0.3b0.2 - SampleAuthor"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabMetaEditor.ResumeLayout(False)
        Me.pnlMetaEditor.ResumeLayout(False)
        Me.pnlMetaEditor.PerformLayout()
        Me.TabDependencies.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.DependencyContx.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.pnlHexEditor.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
