<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPBCOPY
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPBCOPY))
        Me.QssPanel2 = New TELTANORSystem.GUI.Controls.TELTANORPanel()
        Me.cboToFY = New TELTANORSystem.GUI.Controls.TELTANORComboBox()
        Me.cboFromFY = New TELTANORSystem.GUI.Controls.TELTANORComboBox()
        Me.QssLabel2 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.btnRemoveAll = New System.Windows.Forms.Button()
        Me.btnAddAll = New System.Windows.Forms.Button()
        Me.btnRemoveRange = New System.Windows.Forms.Button()
        Me.btnAddRange = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtTo = New TELTANORSystem.GUI.Controls.TELTANORTextBox()
        Me.txtFrom = New TELTANORSystem.GUI.Controls.TELTANORTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnRemoveSingle = New System.Windows.Forms.Button()
        Me.btnAddSingle = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboDistrict = New TELTANORSystem.GUI.Controls.TELTANORComboBox()
        Me.QssLabel1 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grdMain = New TELTANORSystem.GUI.Controls.TELTANORGridNET()
        Me.tsGrid = New System.Windows.Forms.ToolStrip()
        Me.tsbMergeAll = New System.Windows.Forms.ToolStripButton()
        Me.tsbOverwriteAll = New System.Windows.Forms.ToolStripButton()
        Me.tsbReplaceAll = New System.Windows.Forms.ToolStripButton()
        Me.tsbClearOption = New System.Windows.Forms.ToolStripButton()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbSaveClose = New System.Windows.Forms.ToolStripButton()
        Me.tsbClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbGridOutput = New System.Windows.Forms.ToolStripButton()
        Me.tsbPrintForm = New System.Windows.Forms.ToolStripButton()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSaveClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmMergeAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOverwriteAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmReplaceAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmClearOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmGridOutput = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPrintForm = New System.Windows.Forms.ToolStripMenuItem()
        Me._GridBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.QssPanel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsGrid.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        CType(Me._GridBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'QssPanel2
        '
        Me.QssPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QssPanel2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.QssPanel2.BorderColor = System.Drawing.Color.DimGray
        Me.QssPanel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.QssPanel2.Controls.Add(Me.cboToFY)
        Me.QssPanel2.Controls.Add(Me.cboFromFY)
        Me.QssPanel2.Controls.Add(Me.QssLabel2)
        Me.QssPanel2.Controls.Add(Me.btnRemoveAll)
        Me.QssPanel2.Controls.Add(Me.btnAddAll)
        Me.QssPanel2.Controls.Add(Me.btnRemoveRange)
        Me.QssPanel2.Controls.Add(Me.btnAddRange)
        Me.QssPanel2.Controls.Add(Me.Label3)
        Me.QssPanel2.Controls.Add(Me.txtTo)
        Me.QssPanel2.Controls.Add(Me.txtFrom)
        Me.QssPanel2.Controls.Add(Me.Label2)
        Me.QssPanel2.Controls.Add(Me.btnRemoveSingle)
        Me.QssPanel2.Controls.Add(Me.btnAddSingle)
        Me.QssPanel2.Controls.Add(Me.Label1)
        Me.QssPanel2.Controls.Add(Me.cboDistrict)
        Me.QssPanel2.Controls.Add(Me.QssLabel1)
        Me.QssPanel2.Curvature = 5
        Me.QssPanel2.CurveMode = TELTANORSystem.GUI.Controls.CornerCurveMode.CurveComplete
        Me.QssPanel2.GradientMode = TELTANORSystem.GUI.Controls.LinearGradientMode.Horizontal
        Me.QssPanel2.Location = New System.Drawing.Point(12, 82)
        Me.QssPanel2.Name = "QssPanel2"
        Me.QssPanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.QssPanel2.Size = New System.Drawing.Size(1077, 128)
        Me.QssPanel2.TabIndex = 6
        '
        'cboToFY
        '
        Me.cboToFY.AssociateLabel = Nothing
        Me.cboToFY.AssociateLabelAutoSize = False
        Me.cboToFY.AssociateLabelHighlightOnFocus = False
        Me.cboToFY.AssociateLabelPadding = 0
        Me.cboToFY.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.cboToFY.AssociateLabelText = Nothing
        Me.cboToFY.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboToFY.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboToFY.BackColor = System.Drawing.Color.White
        Me.cboToFY.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.cboToFY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboToFY.DropDownWidth = 50
        Me.cboToFY.Editable = True
        Me.cboToFY.FormattingEnabled = True
        Me.cboToFY.GrowOnGotFocus = False
        Me.cboToFY.GrowToFit = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORControlGrowToFitSpecs.None
        Me.cboToFY.HasAssociateLabel = False
        Me.cboToFY.IntegralHeight = False
        Me.cboToFY.IsMasterFile = False
        Me.cboToFY.Location = New System.Drawing.Point(264, 54)
        Me.cboToFY.Name = "cboToFY"
        Me.cboToFY.Size = New System.Drawing.Size(50, 21)
        Me.cboToFY.TabIndex = 1
        '
        'cboFromFY
        '
        Me.cboFromFY.AssociateLabel = Nothing
        Me.cboFromFY.AssociateLabelAutoSize = False
        Me.cboFromFY.AssociateLabelHighlightOnFocus = False
        Me.cboFromFY.AssociateLabelPadding = 0
        Me.cboFromFY.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.cboFromFY.AssociateLabelText = Nothing
        Me.cboFromFY.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboFromFY.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboFromFY.BackColor = System.Drawing.Color.White
        Me.cboFromFY.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.cboFromFY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFromFY.DropDownWidth = 50
        Me.cboFromFY.Editable = True
        Me.cboFromFY.FormattingEnabled = True
        Me.cboFromFY.GrowOnGotFocus = False
        Me.cboFromFY.GrowToFit = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORControlGrowToFitSpecs.None
        Me.cboFromFY.HasAssociateLabel = False
        Me.cboFromFY.IntegralHeight = False
        Me.cboFromFY.IsMasterFile = False
        Me.cboFromFY.Location = New System.Drawing.Point(264, 27)
        Me.cboFromFY.Name = "cboFromFY"
        Me.cboFromFY.Size = New System.Drawing.Size(50, 21)
        Me.cboFromFY.TabIndex = 0
        '
        'QssLabel2
        '
        Me.QssLabel2.AutoSize = True
        Me.QssLabel2.BorderColor = System.Drawing.Color.Blue
        Me.QssLabel2.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.QssLabel2.BorderWidth = 1.3!
        Me.QssLabel2.Location = New System.Drawing.Point(219, 57)
        Me.QssLabel2.Name = "QssLabel2"
        Me.QssLabel2.OnFocusForeColor = System.Drawing.Color.Blue
        Me.QssLabel2.Size = New System.Drawing.Size(39, 13)
        Me.QssLabel2.TabIndex = 276
        Me.QssLabel2.Text = "To FY:"
        Me.QssLabel2.WillDrawBorder = True
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Location = New System.Drawing.Point(693, 81)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(75, 23)
        Me.btnRemoveAll.TabIndex = 10
        Me.btnRemoveAll.Text = "Remove All"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'btnAddAll
        '
        Me.btnAddAll.Location = New System.Drawing.Point(611, 81)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(75, 23)
        Me.btnAddAll.TabIndex = 9
        Me.btnAddAll.Text = "Add All"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'btnRemoveRange
        '
        Me.btnRemoveRange.Location = New System.Drawing.Point(791, 54)
        Me.btnRemoveRange.Name = "btnRemoveRange"
        Me.btnRemoveRange.Size = New System.Drawing.Size(75, 23)
        Me.btnRemoveRange.TabIndex = 8
        Me.btnRemoveRange.Text = "Remove"
        Me.btnRemoveRange.UseVisualStyleBackColor = True
        '
        'btnAddRange
        '
        Me.btnAddRange.Location = New System.Drawing.Point(710, 54)
        Me.btnAddRange.Name = "btnAddRange"
        Me.btnAddRange.Size = New System.Drawing.Size(75, 23)
        Me.btnAddRange.TabIndex = 7
        Me.btnAddRange.Text = "Add"
        Me.btnAddRange.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(648, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(10, 13)
        Me.Label3.TabIndex = 269
        Me.Label3.Text = "-"
        '
        'txtTo
        '
        Me.txtTo.AllowNegativeNumbers = False
        Me.txtTo.AssociateLabel = Nothing
        Me.txtTo.AssociateLabelAutoSize = False
        Me.txtTo.AssociateLabelHighlightOnFocus = False
        Me.txtTo.AssociateLabelPadding = 0
        Me.txtTo.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.txtTo.AssociateLabelText = Nothing
        Me.txtTo.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtTo.BackColorOnFocus = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtTo.BackColorOnUnEditable = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.txtTo.ChangeBackColorOnFocus = True
        Me.txtTo.ContentSpec = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORTextSpec.GeneralText
        Me.txtTo.Editable = True
        Me.txtTo.EnforceLowerCase = False
        Me.txtTo.EnforceNormalCase = False
        Me.txtTo.EnforceUpperCase = False
        Me.txtTo.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTo.HasAssociateLabel = False
        Me.txtTo.Location = New System.Drawing.Point(664, 55)
        Me.txtTo.MaxLength = 2
        Me.txtTo.MoneyPrecision = 2
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(30, 21)
        Me.txtTo.TabIndex = 6
        Me.txtTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtFrom
        '
        Me.txtFrom.AllowNegativeNumbers = False
        Me.txtFrom.AssociateLabel = Nothing
        Me.txtFrom.AssociateLabelAutoSize = False
        Me.txtFrom.AssociateLabelHighlightOnFocus = False
        Me.txtFrom.AssociateLabelPadding = 0
        Me.txtFrom.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.txtFrom.AssociateLabelText = Nothing
        Me.txtFrom.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtFrom.BackColorOnFocus = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtFrom.BackColorOnUnEditable = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.txtFrom.ChangeBackColorOnFocus = True
        Me.txtFrom.ContentSpec = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORTextSpec.GeneralText
        Me.txtFrom.Editable = True
        Me.txtFrom.EnforceLowerCase = False
        Me.txtFrom.EnforceNormalCase = False
        Me.txtFrom.EnforceUpperCase = False
        Me.txtFrom.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFrom.HasAssociateLabel = False
        Me.txtFrom.Location = New System.Drawing.Point(612, 54)
        Me.txtFrom.MaxLength = 2
        Me.txtFrom.MoneyPrecision = 2
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(30, 21)
        Me.txtFrom.TabIndex = 5
        Me.txtFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(526, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 265
        Me.Label2.Text = "District Range :"
        '
        'btnRemoveSingle
        '
        Me.btnRemoveSingle.Location = New System.Drawing.Point(744, 27)
        Me.btnRemoveSingle.Name = "btnRemoveSingle"
        Me.btnRemoveSingle.Size = New System.Drawing.Size(75, 23)
        Me.btnRemoveSingle.TabIndex = 4
        Me.btnRemoveSingle.Text = "Remove"
        Me.btnRemoveSingle.UseVisualStyleBackColor = True
        '
        'btnAddSingle
        '
        Me.btnAddSingle.Location = New System.Drawing.Point(663, 27)
        Me.btnAddSingle.Name = "btnAddSingle"
        Me.btnAddSingle.Size = New System.Drawing.Size(75, 23)
        Me.btnAddSingle.TabIndex = 3
        Me.btnAddSingle.Text = "Add"
        Me.btnAddSingle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(528, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 261
        Me.Label1.Text = "Single District :"
        '
        'cboDistrict
        '
        Me.cboDistrict.AssociateLabel = Nothing
        Me.cboDistrict.AssociateLabelAutoSize = False
        Me.cboDistrict.AssociateLabelHighlightOnFocus = False
        Me.cboDistrict.AssociateLabelPadding = 0
        Me.cboDistrict.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.cboDistrict.AssociateLabelText = Nothing
        Me.cboDistrict.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.cboDistrict.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboDistrict.BackColor = System.Drawing.Color.White
        Me.cboDistrict.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.cboDistrict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDistrict.DropDownWidth = 300
        Me.cboDistrict.Editable = True
        Me.cboDistrict.FormattingEnabled = True
        Me.cboDistrict.GrowOnGotFocus = False
        Me.cboDistrict.GrowToFit = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORControlGrowToFitSpecs.None
        Me.cboDistrict.HasAssociateLabel = False
        Me.cboDistrict.IsMasterFile = False
        Me.cboDistrict.Location = New System.Drawing.Point(611, 27)
        Me.cboDistrict.Name = "cboDistrict"
        Me.cboDistrict.Size = New System.Drawing.Size(36, 21)
        Me.cboDistrict.TabIndex = 2
        '
        'QssLabel1
        '
        Me.QssLabel1.AutoSize = True
        Me.QssLabel1.BorderColor = System.Drawing.Color.Blue
        Me.QssLabel1.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.QssLabel1.BorderWidth = 1.3!
        Me.QssLabel1.Location = New System.Drawing.Point(209, 32)
        Me.QssLabel1.Name = "QssLabel1"
        Me.QssLabel1.OnFocusForeColor = System.Drawing.Color.Blue
        Me.QssLabel1.Size = New System.Drawing.Size(49, 13)
        Me.QssLabel1.TabIndex = 4
        Me.QssLabel1.Text = "From FY:"
        Me.QssLabel1.WillDrawBorder = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.grdMain)
        Me.GroupBox2.Controls.Add(Me.tsGrid)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 205)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(1077, 375)
        Me.GroupBox2.TabIndex = 59
        Me.GroupBox2.TabStop = False
        '
        'grdMain
        '
        Me.grdMain.AllowAddNew = False
        Me.grdMain.AllowUserToAddRows = False
        Me.grdMain.AllowUserToDeleteRows = False
        Me.grdMain.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.grdMain.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMain.AutoTabInReadOnlyCell = False
        Me.grdMain.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdMain.ChangeCellOnRightClick = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMain.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMain.ColumnType = TELTANORSystem.GUI.Controls.TELTANORGridNET.GridColumnType.Regular
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMain.DefaultCellStyle = DataGridViewCellStyle3
        Me.grdMain.Editable = True
        Me.grdMain.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.grdMain.FileSaveLocation = Nothing
        Me.grdMain.GlobalGLDSYSDistrict = Nothing
        Me.grdMain.GridBold = False
        Me.grdMain.GridFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdMain.GrowingCombo = False
        Me.grdMain.HeaderBold = False
        Me.grdMain.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdMain.ImportAllowFixedLengthFile = False
        Me.grdMain.ImportAppendData = True
        Me.grdMain.ImportBypassRowsWithDuplicateData = False
        Me.grdMain.ImportColumns = 0
        Me.grdMain.ImportFileLocation = Nothing
        Me.grdMain.ImportFixedLengthFileFilter = ""
        Me.grdMain.ImportFixedLengthFileFilterCol = -1
        Me.grdMain.ImportMaximumRows = 10000
        Me.grdMain.ImportProcessEveryAcctLine = False
        Me.grdMain.ImportRemoveHeader = True
        Me.grdMain.ImportReturnFixedLengthFileRow = False
        Me.grdMain.InterceptTabs = True
        Me.grdMain.JustCalculateNoOfPages = False
        Me.grdMain.Location = New System.Drawing.Point(6, 44)
        Me.grdMain.MultiSelect = False
        Me.grdMain.Name = "grdMain"
        Me.grdMain.Persistence = False
        Me.grdMain.PresetNewAccountClassColumnWithWildCards = False
        Me.grdMain.ProcessBackTabKeyPressed = False
        Me.grdMain.RowHeight = 22
        Me.grdMain.Size = New System.Drawing.Size(1065, 325)
        Me.grdMain.SmartCombo = False
        Me.grdMain.TabIndex = 60
        Me.grdMain.WordWrap = True
        '
        'tsGrid
        '
        Me.tsGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbMergeAll, Me.tsbOverwriteAll, Me.tsbReplaceAll, Me.tsbClearOption})
        Me.tsGrid.Location = New System.Drawing.Point(3, 16)
        Me.tsGrid.Name = "tsGrid"
        Me.tsGrid.Padding = New System.Windows.Forms.Padding(0)
        Me.tsGrid.Size = New System.Drawing.Size(1071, 25)
        Me.tsGrid.TabIndex = 66
        Me.tsGrid.Text = "ToolStrip1"
        '
        'tsbMergeAll
        '
        Me.tsbMergeAll.Image = CType(resources.GetObject("tsbMergeAll.Image"), System.Drawing.Image)
        Me.tsbMergeAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMergeAll.Name = "tsbMergeAll"
        Me.tsbMergeAll.Size = New System.Drawing.Size(230, 22)
        Me.tsbMergeAll.Text = "Merge data, don’t overwrite duplicates"
        '
        'tsbOverwriteAll
        '
        Me.tsbOverwriteAll.Image = CType(resources.GetObject("tsbOverwriteAll.Image"), System.Drawing.Image)
        Me.tsbOverwriteAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOverwriteAll.Name = "tsbOverwriteAll"
        Me.tsbOverwriteAll.Size = New System.Drawing.Size(199, 22)
        Me.tsbOverwriteAll.Text = "Merge data, overwrite duplicates"
        '
        'tsbReplaceAll
        '
        Me.tsbReplaceAll.Image = CType(resources.GetObject("tsbReplaceAll.Image"), System.Drawing.Image)
        Me.tsbReplaceAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbReplaceAll.Name = "tsbReplaceAll"
        Me.tsbReplaceAll.Size = New System.Drawing.Size(85, 22)
        Me.tsbReplaceAll.Text = "Replace All"
        '
        'tsbClearOption
        '
        Me.tsbClearOption.Image = CType(resources.GetObject("tsbClearOption.Image"), System.Drawing.Image)
        Me.tsbClearOption.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClearOption.Name = "tsbClearOption"
        Me.tsbClearOption.Size = New System.Drawing.Size(94, 22)
        Me.tsbClearOption.Text = "Clear Option"
        '
        'tsMain
        '
        Me.tsMain.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSave, Me.tsbSaveClose, Me.tsbClose, Me.ToolStripSeparator13, Me.tsbGridOutput, Me.tsbPrintForm})
        Me.tsMain.Location = New System.Drawing.Point(0, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(1101, 31)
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
        Me.tsbSaveClose.Size = New System.Drawing.Size(114, 28)
        Me.tsbSaveClose.Text = "Save and Close"
        '
        'tsbClose
        '
        Me.tsbClose.Image = CType(resources.GetObject("tsbClose.Image"), System.Drawing.Image)
        Me.tsbClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClose.Name = "tsbClose"
        Me.tsbClose.Size = New System.Drawing.Size(64, 28)
        Me.tsbClose.Text = "Close"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(6, 31)
        '
        'tsbGridOutput
        '
        Me.tsbGridOutput.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbGridOutput.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGridOutput.Name = "tsbGridOutput"
        Me.tsbGridOutput.Size = New System.Drawing.Size(23, 28)
        Me.tsbGridOutput.ToolTipText = "Print Screen [F11]"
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
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem3})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(1101, 24)
        Me.mnuMain.TabIndex = 57
        Me.mnuMain.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmSave, Me.tsmClose, Me.tsmSaveClose})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.ToolStripMenuItem1.Text = "&File"
        '
        'tsmSave
        '
        Me.tsmSave.Enabled = False
        Me.tsmSave.Name = "tsmSave"
        Me.tsmSave.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.tsmSave.Size = New System.Drawing.Size(199, 22)
        Me.tsmSave.Text = "Save"
        Me.tsmSave.ToolTipText = "Save this Form"
        '
        'tsmClose
        '
        Me.tsmClose.Name = "tsmClose"
        Me.tsmClose.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.tsmClose.Size = New System.Drawing.Size(199, 22)
        Me.tsmClose.Text = "Close"
        Me.tsmClose.ToolTipText = "Close this Form"
        '
        'tsmSaveClose
        '
        Me.tsmSaveClose.Enabled = False
        Me.tsmSaveClose.Name = "tsmSaveClose"
        Me.tsmSaveClose.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F9), System.Windows.Forms.Keys)
        Me.tsmSaveClose.Size = New System.Drawing.Size(199, 22)
        Me.tsmSaveClose.Text = "Save and Close"
        Me.tsmSaveClose.ToolTipText = "Save and Close this Form"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmMergeAll, Me.tsmOverwriteAll, Me.tsmReplaceAll, Me.tsmClearOption, Me.ToolStripSeparator1, Me.tsmGridOutput, Me.tsmPrintForm})
        Me.ToolStripMenuItem3.Enabled = False
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(61, 20)
        Me.ToolStripMenuItem3.Text = "&Options"
        '
        'tsmMergeAll
        '
        Me.tsmMergeAll.Name = "tsmMergeAll"
        Me.tsmMergeAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F6), System.Windows.Forms.Keys)
        Me.tsmMergeAll.Size = New System.Drawing.Size(194, 22)
        Me.tsmMergeAll.Text = "Merge All"
        Me.tsmMergeAll.ToolTipText = "Close this Form"
        '
        'tsmOverwriteAll
        '
        Me.tsmOverwriteAll.Name = "tsmOverwriteAll"
        Me.tsmOverwriteAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F7), System.Windows.Forms.Keys)
        Me.tsmOverwriteAll.Size = New System.Drawing.Size(194, 22)
        Me.tsmOverwriteAll.Text = "Overwrite All"
        Me.tsmOverwriteAll.ToolTipText = "Close this Form"
        '
        'tsmReplaceAll
        '
        Me.tsmReplaceAll.Name = "tsmReplaceAll"
        Me.tsmReplaceAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F8), System.Windows.Forms.Keys)
        Me.tsmReplaceAll.Size = New System.Drawing.Size(194, 22)
        Me.tsmReplaceAll.Text = "Replace All"
        Me.tsmReplaceAll.ToolTipText = "Close this Form"
        '
        'tsmClearOption
        '
        Me.tsmClearOption.Name = "tsmClearOption"
        Me.tsmClearOption.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.tsmClearOption.Size = New System.Drawing.Size(194, 22)
        Me.tsmClearOption.Text = "Clear Option"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(191, 6)
        '
        'tsmGridOutput
        '
        Me.tsmGridOutput.Name = "tsmGridOutput"
        Me.tsmGridOutput.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F11), System.Windows.Forms.Keys)
        Me.tsmGridOutput.Size = New System.Drawing.Size(194, 22)
        Me.tsmGridOutput.Text = "Grid Output"
        '
        'tsmPrintForm
        '
        Me.tsmPrintForm.Name = "tsmPrintForm"
        Me.tsmPrintForm.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.tsmPrintForm.Size = New System.Drawing.Size(194, 22)
        Me.tsmPrintForm.Text = "Print s&creen"
        '
        'frmPBCOPY
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1101, 611)
        Me.Controls.Add(Me.QssPanel2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.mnuMain)
        Me.Name = "frmPBCOPY"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = resources.GetString("$this.Text")
        Me.QssPanel2.ResumeLayout(False)
        Me.QssPanel2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.grdMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsGrid.ResumeLayout(False)
        Me.tsGrid.PerformLayout()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        CType(Me._GridBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSaveClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSaveClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbPrintForm As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents QssPanel2 As TELTANORSystem.GUI.Controls.TELTANORPanel
    Friend WithEvents QssLabel1 As TELTANORSystem.GUI.Controls.TELTANORLabel
    Friend WithEvents tsGrid As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbMergeAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents grdMain As TELTANORSystem.GUI.Controls.TELTANORGridNET
    Friend WithEvents tsbOverwriteAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbReplaceAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmOverwriteAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmPrintForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmMergeAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmReplaceAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmGridOutput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbGridOutput As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbClearOption As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmClearOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnRemoveSingle As System.Windows.Forms.Button
    Friend WithEvents btnAddSingle As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDistrict As TELTANORSystem.GUI.Controls.TELTANORComboBox
    Friend WithEvents _GridBindingSource As BindingSource
    Friend WithEvents txtFrom As TELTANORSystem.GUI.Controls.TELTANORTextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtTo As TELTANORSystem.GUI.Controls.TELTANORTextBox
    Friend WithEvents btnRemoveRange As Button
    Friend WithEvents btnAddRange As Button
    Friend WithEvents btnRemoveAll As Button
    Friend WithEvents btnAddAll As Button
    Friend WithEvents cboToFY As TELTANORSystem.GUI.Controls.TELTANORComboBox
    Friend WithEvents cboFromFY As TELTANORSystem.GUI.Controls.TELTANORComboBox
    Friend WithEvents QssLabel2 As TELTANORSystem.GUI.Controls.TELTANORLabel
End Class
