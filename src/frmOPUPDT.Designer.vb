<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOPUPDT
    Inherits VirtualDataForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOPUPDT))
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.TeltanorPanel1 = New TELTANORSystem.GUI.Controls.TELTANORPanel()
        Me.grpSite = New System.Windows.Forms.GroupBox()
        Me.cboProgName = New TELTANORSystem.GUI.Controls.TELTANORComboBox()
        Me.TeltanorTextBox2 = New TELTANORSystem.GUI.Controls.TELTANORTextBox()
        Me.TeltanorTextBox1 = New TELTANORSystem.GUI.Controls.TELTANORTextBox()
        Me.lblParmData = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.qtxtParmData = New TELTANORSystem.GUI.Controls.TELTANORTextBox()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSaveClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorClearMenu = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmPrintForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbSaveClose = New System.Windows.Forms.ToolStripButton()
        Me.tsbClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbClear = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbPrintForm = New System.Windows.Forms.ToolStripButton()
        Me.TeltanorPanel1.SuspendLayout()
        Me.grpSite.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(10, 80)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(616, 26)
        Me.lblStatus.TabIndex = 53
        Me.lblStatus.Text = "Label1"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TeltanorPanel1
        '
        Me.TeltanorPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TeltanorPanel1.BackColor = System.Drawing.Color.Silver
        Me.TeltanorPanel1.BorderColor = System.Drawing.Color.Black
        Me.TeltanorPanel1.Controls.Add(Me.grpSite)
        Me.TeltanorPanel1.Curvature = 10
        Me.TeltanorPanel1.Location = New System.Drawing.Point(59, 118)
        Me.TeltanorPanel1.Name = "TeltanorPanel1"
        Me.TeltanorPanel1.Padding = New System.Windows.Forms.Padding(10)
        Me.TeltanorPanel1.Size = New System.Drawing.Size(522, 164)
        Me.TeltanorPanel1.TabIndex = 54
        '
        'grpSite
        '
        Me.grpSite.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSite.BackColor = System.Drawing.Color.Transparent
        Me.grpSite.Controls.Add(Me.cboProgName)
        Me.grpSite.Controls.Add(Me.TeltanorTextBox2)
        Me.grpSite.Controls.Add(Me.TeltanorTextBox1)
        Me.grpSite.Controls.Add(Me.lblParmData)
        Me.grpSite.Controls.Add(Me.lblName)
        Me.grpSite.Controls.Add(Me.qtxtParmData)
        Me.grpSite.Location = New System.Drawing.Point(13, 15)
        Me.grpSite.Name = "grpSite"
        Me.grpSite.Size = New System.Drawing.Size(493, 135)
        Me.grpSite.TabIndex = 9
        Me.grpSite.TabStop = False
        '
        'cboProgName
        '
        Me.cboProgName.AssociateLabel = Nothing
        Me.cboProgName.AssociateLabelAutoSize = False
        Me.cboProgName.AssociateLabelHighlightOnFocus = False
        Me.cboProgName.AssociateLabelPadding = 0
        Me.cboProgName.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.None
        Me.cboProgName.AssociateLabelText = Nothing
        Me.cboProgName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboProgName.BackColor = System.Drawing.Color.White
        Me.cboProgName.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.cboProgName.Editable = True
        Me.cboProgName.FormattingEnabled = True
        Me.cboProgName.GrowOnGotFocus = False
        Me.cboProgName.GrowToFit = CType(0, TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORControlGrowToFitSpecs)
        Me.cboProgName.HasAssociateLabel = False
        Me.cboProgName.IsMasterFile = False
        Me.cboProgName.Items.AddRange(New Object() {"$GROUP", "$USER"})
        Me.cboProgName.Location = New System.Drawing.Point(216, 23)
        Me.cboProgName.MaxLength = 8
        Me.cboProgName.Name = "cboProgName"
        Me.cboProgName.Size = New System.Drawing.Size(87, 21)
        Me.cboProgName.Sorted = True
        Me.cboProgName.TabIndex = 1
        '
        'TeltanorTextBox2
        '
        Me.TeltanorTextBox2.AcceptsTab = True
        Me.TeltanorTextBox2.AllowNegativeNumbers = False
        Me.TeltanorTextBox2.AssociateLabel = Nothing
        Me.TeltanorTextBox2.AssociateLabelAutoSize = False
        Me.TeltanorTextBox2.AssociateLabelHighlightOnFocus = False
        Me.TeltanorTextBox2.AssociateLabelPadding = 0
        Me.TeltanorTextBox2.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.None
        Me.TeltanorTextBox2.AssociateLabelText = Nothing
        Me.TeltanorTextBox2.BackColor = System.Drawing.Color.Silver
        Me.TeltanorTextBox2.BackColorOnFocus = System.Drawing.Color.Silver
        Me.TeltanorTextBox2.BackColorOnUnEditable = System.Drawing.Color.Silver
        Me.TeltanorTextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TeltanorTextBox2.ChangeBackColorOnFocus = True
        Me.TeltanorTextBox2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TeltanorTextBox2.ContentSpec = CType(0, TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORTextSpec)
        Me.TeltanorTextBox2.Editable = False
        Me.TeltanorTextBox2.EnforceLowerCase = False
        Me.TeltanorTextBox2.EnforceNormalCase = False
        Me.TeltanorTextBox2.EnforceUpperCase = True
        Me.TeltanorTextBox2.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TeltanorTextBox2.HasAssociateLabel = False
        Me.TeltanorTextBox2.Location = New System.Drawing.Point(100, 92)
        Me.TeltanorTextBox2.MaxLength = 50
        Me.TeltanorTextBox2.MoneyPrecision = 2
        Me.TeltanorTextBox2.Name = "TeltanorTextBox2"
        Me.TeltanorTextBox2.ReadOnly = True
        Me.TeltanorTextBox2.Size = New System.Drawing.Size(359, 14)
        Me.TeltanorTextBox2.TabIndex = 104
        Me.TeltanorTextBox2.TabStop = False
        Me.TeltanorTextBox2.Text = "12345678901234567890123456789012345678901234567890"
        Me.TeltanorTextBox2.WordWrap = False
        '
        'TeltanorTextBox1
        '
        Me.TeltanorTextBox1.AcceptsTab = True
        Me.TeltanorTextBox1.AllowNegativeNumbers = False
        Me.TeltanorTextBox1.AssociateLabel = Nothing
        Me.TeltanorTextBox1.AssociateLabelAutoSize = False
        Me.TeltanorTextBox1.AssociateLabelHighlightOnFocus = False
        Me.TeltanorTextBox1.AssociateLabelPadding = 0
        Me.TeltanorTextBox1.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.None
        Me.TeltanorTextBox1.AssociateLabelText = Nothing
        Me.TeltanorTextBox1.BackColor = System.Drawing.Color.Silver
        Me.TeltanorTextBox1.BackColorOnFocus = System.Drawing.Color.Silver
        Me.TeltanorTextBox1.BackColorOnUnEditable = System.Drawing.Color.Silver
        Me.TeltanorTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TeltanorTextBox1.ChangeBackColorOnFocus = True
        Me.TeltanorTextBox1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TeltanorTextBox1.ContentSpec = CType(0, TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORTextSpec)
        Me.TeltanorTextBox1.Editable = False
        Me.TeltanorTextBox1.EnforceLowerCase = False
        Me.TeltanorTextBox1.EnforceNormalCase = False
        Me.TeltanorTextBox1.EnforceUpperCase = True
        Me.TeltanorTextBox1.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TeltanorTextBox1.HasAssociateLabel = False
        Me.TeltanorTextBox1.Location = New System.Drawing.Point(100, 79)
        Me.TeltanorTextBox1.MaxLength = 50
        Me.TeltanorTextBox1.MoneyPrecision = 2
        Me.TeltanorTextBox1.Name = "TeltanorTextBox1"
        Me.TeltanorTextBox1.ReadOnly = True
        Me.TeltanorTextBox1.Size = New System.Drawing.Size(359, 14)
        Me.TeltanorTextBox1.TabIndex = 103
        Me.TeltanorTextBox1.TabStop = False
        Me.TeltanorTextBox1.Text = "0...^....1....^....2....^....3....^.....4...^....5"
        Me.TeltanorTextBox1.WordWrap = False
        '
        'lblParmData
        '
        Me.lblParmData.AutoSize = True
        Me.lblParmData.Location = New System.Drawing.Point(31, 62)
        Me.lblParmData.Name = "lblParmData"
        Me.lblParmData.Size = New System.Drawing.Size(60, 13)
        Me.lblParmData.TabIndex = 98
        Me.lblParmData.Text = "Parm-Data:"
        Me.lblParmData.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(172, 26)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(38, 13)
        Me.lblName.TabIndex = 97
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'qtxtParmData
        '
        Me.qtxtParmData.AcceptsTab = True
        Me.qtxtParmData.AllowNegativeNumbers = False
        Me.qtxtParmData.AssociateLabel = Nothing
        Me.qtxtParmData.AssociateLabelAutoSize = False
        Me.qtxtParmData.AssociateLabelHighlightOnFocus = False
        Me.qtxtParmData.AssociateLabelPadding = 0
        Me.qtxtParmData.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.None
        Me.qtxtParmData.AssociateLabelText = Nothing
        Me.qtxtParmData.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.qtxtParmData.BackColorOnFocus = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.qtxtParmData.BackColorOnUnEditable = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.qtxtParmData.ChangeBackColorOnFocus = True
        Me.qtxtParmData.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.qtxtParmData.ContentSpec = CType(0, TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORTextSpec)
        Me.qtxtParmData.Editable = True
        Me.qtxtParmData.EnforceLowerCase = False
        Me.qtxtParmData.EnforceNormalCase = False
        Me.qtxtParmData.EnforceUpperCase = True
        Me.qtxtParmData.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.qtxtParmData.HasAssociateLabel = False
        Me.qtxtParmData.Location = New System.Drawing.Point(97, 58)
        Me.qtxtParmData.MaxLength = 50
        Me.qtxtParmData.MoneyPrecision = 2
        Me.qtxtParmData.Name = "qtxtParmData"
        Me.qtxtParmData.Size = New System.Drawing.Size(359, 21)
        Me.qtxtParmData.TabIndex = 2
        Me.qtxtParmData.Text = "12345678901234567890123456789012345678901234567890"
        Me.qtxtParmData.WordWrap = False
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem3})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(638, 24)
        Me.mnuMain.TabIndex = 57
        Me.mnuMain.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmSave, Me.tsmClose, Me.tsmSaveClose})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(35, 20)
        Me.ToolStripMenuItem1.Text = "&File"
        '
        'tsmSave
        '
        Me.tsmSave.Enabled = False
        Me.tsmSave.Name = "tsmSave"
        Me.tsmSave.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.tsmSave.Size = New System.Drawing.Size(203, 22)
        Me.tsmSave.Text = "Save"
        Me.tsmSave.ToolTipText = "Save this Form"
        '
        'tsmClose
        '
        Me.tsmClose.Name = "tsmClose"
        Me.tsmClose.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.tsmClose.Size = New System.Drawing.Size(203, 22)
        Me.tsmClose.Text = "Close"
        Me.tsmClose.ToolTipText = "Close this Form"
        '
        'tsmSaveClose
        '
        Me.tsmSaveClose.Enabled = False
        Me.tsmSaveClose.Name = "tsmSaveClose"
        Me.tsmSaveClose.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F9), System.Windows.Forms.Keys)
        Me.tsmSaveClose.Size = New System.Drawing.Size(203, 22)
        Me.tsmSaveClose.Text = "Save and Close"
        Me.tsmSaveClose.ToolTipText = "Save and Close this Form"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmClear, Me.tsmDelete, Me.ToolStripSeparatorClearMenu, Me.tsmPrintForm})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(56, 20)
        Me.ToolStripMenuItem3.Text = "&Options"
        '
        'tsmClear
        '
        Me.tsmClear.Enabled = False
        Me.tsmClear.Name = "tsmClear"
        Me.tsmClear.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.tsmClear.Size = New System.Drawing.Size(167, 22)
        Me.tsmClear.Text = "Clear"
        '
        'tsmDelete
        '
        Me.tsmDelete.Enabled = False
        Me.tsmDelete.Name = "tsmDelete"
        Me.tsmDelete.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F8), System.Windows.Forms.Keys)
        Me.tsmDelete.Size = New System.Drawing.Size(167, 22)
        Me.tsmDelete.Text = "Delete"
        '
        'ToolStripSeparatorClearMenu
        '
        Me.ToolStripSeparatorClearMenu.Name = "ToolStripSeparatorClearMenu"
        Me.ToolStripSeparatorClearMenu.Size = New System.Drawing.Size(164, 6)
        Me.ToolStripSeparatorClearMenu.Visible = False
        '
        'tsmPrintForm
        '
        Me.tsmPrintForm.Name = "tsmPrintForm"
        Me.tsmPrintForm.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.tsmPrintForm.Size = New System.Drawing.Size(167, 22)
        Me.tsmPrintForm.Text = "Print s&creen"
        '
        'tsMain
        '
        Me.tsMain.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSave, Me.tsbSaveClose, Me.tsbClose, Me.ToolStripSeparator13, Me.tsbDelete, Me.ToolStripSeparator1, Me.tsbClear, Me.ToolStripSeparator11, Me.tsbPrintForm})
        Me.tsMain.Location = New System.Drawing.Point(0, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(638, 31)
        Me.tsMain.TabIndex = 58
        Me.tsMain.Text = "ToolStrip2"
        '
        'tsbSave
        '
        Me.tsbSave.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.tsbSave.Enabled = False
        Me.tsbSave.Image = CType(resources.GetObject("tsbSave.Image"), System.Drawing.Image)
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(59, 28)
        Me.tsbSave.Text = "Save"
        Me.tsbSave.ToolTipText = "Close this Form"
        '
        'tsbSaveClose
        '
        Me.tsbSaveClose.Enabled = False
        Me.tsbSaveClose.Image = CType(resources.GetObject("tsbSaveClose.Image"), System.Drawing.Image)
        Me.tsbSaveClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveClose.Name = "tsbSaveClose"
        Me.tsbSaveClose.Size = New System.Drawing.Size(109, 28)
        Me.tsbSaveClose.Text = "Save and Close"
        '
        'tsbClose
        '
        Me.tsbClose.Image = CType(resources.GetObject("tsbClose.Image"), System.Drawing.Image)
        Me.tsbClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClose.Name = "tsbClose"
        Me.tsbClose.Size = New System.Drawing.Size(61, 28)
        Me.tsbClose.Text = "Close"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 31)
        '
        'tsbDelete
        '
        Me.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDelete.Enabled = False
        Me.tsbDelete.Image = CType(resources.GetObject("tsbDelete.Image"), System.Drawing.Image)
        Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDelete.Name = "tsbDelete"
        Me.tsbDelete.Size = New System.Drawing.Size(28, 28)
        Me.tsbDelete.Text = "Delete [Ctrl+F8]"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'tsbClear
        '
        Me.tsbClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbClear.Enabled = False
        Me.tsbClear.Image = CType(resources.GetObject("tsbClear.Image"), System.Drawing.Image)
        Me.tsbClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClear.Name = "tsbClear"
        Me.tsbClear.Size = New System.Drawing.Size(28, 28)
        Me.tsbClear.Text = "ToolStripButton3"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 31)
        '
        'tsbPrintForm
        '
        Me.tsbPrintForm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPrintForm.Image = CType(resources.GetObject("tsbPrintForm.Image"), System.Drawing.Image)
        Me.tsbPrintForm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrintForm.Name = "tsbPrintForm"
        Me.tsbPrintForm.Size = New System.Drawing.Size(28, 28)
        Me.tsbPrintForm.Text = "ToolStripButton6"
        '
        'frmOPUPDT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(638, 333)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.mnuMain)
        Me.Controls.Add(Me.TeltanorPanel1)
        Me.Controls.Add(Me.lblStatus)
        Me.Name = "frmOPUPDT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "HR Utilities                                                                                              TELTANOR/OASIS"
        Me.TeltanorPanel1.ResumeLayout(False)
        Me.grpSite.ResumeLayout(False)
        Me.grpSite.PerformLayout()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents TeltanorPanel1 As TELTANORSystem.GUI.Controls.TELTANORPanel
    Friend WithEvents grpSite As System.Windows.Forms.GroupBox
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSaveClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPrintForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSaveClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbPrintForm As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblParmData As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents qtxtParmData As TELTANORSystem.GUI.Controls.TELTANORTextBox
    Friend WithEvents TeltanorTextBox2 As TELTANORSystem.GUI.Controls.TELTANORTextBox
    Friend WithEvents TeltanorTextBox1 As TELTANORSystem.GUI.Controls.TELTANORTextBox
    Friend WithEvents cboProgName As TELTANORSystem.GUI.Controls.TELTANORComboBox
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorClearMenu As System.Windows.Forms.ToolStripSeparator

End Class
