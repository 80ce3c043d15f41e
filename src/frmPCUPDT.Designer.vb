Imports TELTANORSystem

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPCUPDT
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPCUPDT))
        Me.TeltanorPanel2 = New TELTANORSystem.GUI.Controls.TELTANORPanel()
        Me.btnDefaults = New TELTANORSystem.GUI.Controls.TELTANORCommandButton()
        Me.btnFiscalUp = New System.Windows.Forms.Button()
        Me.btnFiscalDown = New System.Windows.Forms.Button()
        Me.TeltanorLabel1 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.TeltanorLabel6 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.dtpDate2 = New TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2()
        Me.chkClear3 = New TELTANORSystem.GUI.Controls.TELTANORCheckBox()
        Me.cboDefault2 = New TELTANORSystem.GUI.Controls.TELTANORComboBox()
        Me.dtpDate3 = New TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2()
        Me.txtFY = New TELTANORSystem.GUI.Controls.TELTANORTextBox()
        Me.TeltanorLabel4 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.chkClear2 = New TELTANORSystem.GUI.Controls.TELTANORCheckBox()
        Me.dtpDate1 = New TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2()
        Me.TeltanorLabel7 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.cboDefault3 = New TELTANORSystem.GUI.Controls.TELTANORComboBox()
        Me.TeltanorLabel3 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.chkClear1 = New TELTANORSystem.GUI.Controls.TELTANORCheckBox()
        Me.cboDefault1 = New TELTANORSystem.GUI.Controls.TELTANORComboBox()
        Me.TeltanorLabel5 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.TeltanorLabel2 = New TELTANORSystem.GUI.Controls.TELTANORLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.grdMain = New TELTANORSystem.GUI.Controls.TELTANORGridNET()
        Me.tsGrid = New System.Windows.Forms.ToolStrip()
        Me.tsbAddRow = New System.Windows.Forms.ToolStripButton()
        Me.tsbDeleteRow = New System.Windows.Forms.ToolStripButton()
        Me.tsbInitAll = New System.Windows.Forms.ToolStripButton()
        Me.tsbRefresh = New System.Windows.Forms.ToolStripButton()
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
        Me.tsmAddRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDeleteRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmInitAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmGridOutput = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmPrintForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.TeltanorPanel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.grdMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsGrid.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TeltanorPanel2
        '
        Me.TeltanorPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TeltanorPanel2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TeltanorPanel2.BorderColor = System.Drawing.Color.DimGray
        Me.TeltanorPanel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TeltanorPanel2.Controls.Add(Me.btnDefaults)
        Me.TeltanorPanel2.Controls.Add(Me.btnFiscalUp)
        Me.TeltanorPanel2.Controls.Add(Me.btnFiscalDown)
        Me.TeltanorPanel2.Controls.Add(Me.TeltanorLabel1)
        Me.TeltanorPanel2.Controls.Add(Me.TeltanorLabel6)
        Me.TeltanorPanel2.Controls.Add(Me.dtpDate2)
        Me.TeltanorPanel2.Controls.Add(Me.chkClear3)
        Me.TeltanorPanel2.Controls.Add(Me.cboDefault2)
        Me.TeltanorPanel2.Controls.Add(Me.dtpDate3)
        Me.TeltanorPanel2.Controls.Add(Me.txtFY)
        Me.TeltanorPanel2.Controls.Add(Me.TeltanorLabel4)
        Me.TeltanorPanel2.Controls.Add(Me.chkClear2)
        Me.TeltanorPanel2.Controls.Add(Me.dtpDate1)
        Me.TeltanorPanel2.Controls.Add(Me.TeltanorLabel7)
        Me.TeltanorPanel2.Controls.Add(Me.cboDefault3)
        Me.TeltanorPanel2.Controls.Add(Me.TeltanorLabel3)
        Me.TeltanorPanel2.Controls.Add(Me.chkClear1)
        Me.TeltanorPanel2.Controls.Add(Me.cboDefault1)
        Me.TeltanorPanel2.Controls.Add(Me.TeltanorLabel5)
        Me.TeltanorPanel2.Controls.Add(Me.TeltanorLabel2)
        Me.TeltanorPanel2.Curvature = 5
        Me.TeltanorPanel2.CurveMode = TELTANORSystem.GUI.Controls.CornerCurveMode.DiagonalUp
        Me.TeltanorPanel2.GradientMode = TELTANORSystem.GUI.Controls.LinearGradientMode.ForwardDiagonal
        Me.TeltanorPanel2.Location = New System.Drawing.Point(12, 82)
        Me.TeltanorPanel2.Name = "TeltanorPanel2"
        Me.TeltanorPanel2.Padding = New System.Windows.Forms.Padding(10)
        Me.TeltanorPanel2.Size = New System.Drawing.Size(859, 128)
        Me.TeltanorPanel2.TabIndex = 6
        '
        'btnDefaults
        '
        Me.btnDefaults.DisabledImage = Nothing
        Me.btnDefaults.DisabledImageFileName = Nothing
        Me.btnDefaults.EnabledImage = Nothing
        Me.btnDefaults.EnabledImageFileName = Nothing
        Me.btnDefaults.HighlightColor = System.Drawing.Color.Blue
        Me.btnDefaults.HighlightOnMouseHover = True
        Me.btnDefaults.HighlightPattern = System.Drawing.Drawing2D.DashStyle.DashDotDot
        Me.btnDefaults.HighlightRectOffset = 5
        Me.btnDefaults.HighlightWidth = CType(1, Single)
        Me.btnDefaults.Location = New System.Drawing.Point(680, 49)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(97, 28)
        Me.btnDefaults.TabIndex = 12
        Me.btnDefaults.Text = "Set Defaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'btnFiscalUp
        '
        Me.btnFiscalUp.Location = New System.Drawing.Point(91, 23)
        Me.btnFiscalUp.Name = "btnFiscalUp"
        Me.btnFiscalUp.Size = New System.Drawing.Size(20, 22)
        Me.btnFiscalUp.TabIndex = 2
        Me.btnFiscalUp.TabStop = False
        Me.btnFiscalUp.UseVisualStyleBackColor = True
        '
        'btnFiscalDown
        '
        Me.btnFiscalDown.Location = New System.Drawing.Point(39, 23)
        Me.btnFiscalDown.Name = "btnFiscalDown"
        Me.btnFiscalDown.Size = New System.Drawing.Size(20, 22)
        Me.btnFiscalDown.TabIndex = 0
        Me.btnFiscalDown.TabStop = False
        Me.btnFiscalDown.UseVisualStyleBackColor = True
        '
        'TeltanorLabel1
        '
        Me.TeltanorLabel1.AutoSize = True
        Me.TeltanorLabel1.BorderColor = System.Drawing.Color.Blue
        Me.TeltanorLabel1.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.TeltanorLabel1.BorderWidth = 1.3!
        Me.TeltanorLabel1.Location = New System.Drawing.Point(17, 28)
        Me.TeltanorLabel1.Name = "TeltanorLabel1"
        Me.TeltanorLabel1.OnFocusForeColor = System.Drawing.Color.Blue
        Me.TeltanorLabel1.Size = New System.Drawing.Size(23, 13)
        Me.TeltanorLabel1.TabIndex = 4
        Me.TeltanorLabel1.Text = "FY:"
        Me.TeltanorLabel1.WillDrawBorder = True
        '
        'TeltanorLabel6
        '
        Me.TeltanorLabel6.AutoSize = True
        Me.TeltanorLabel6.BorderColor = System.Drawing.Color.Blue
        Me.TeltanorLabel6.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.TeltanorLabel6.BorderWidth = 1.3!
        Me.TeltanorLabel6.Location = New System.Drawing.Point(402, 86)
        Me.TeltanorLabel6.Name = "TeltanorLabel6"
        Me.TeltanorLabel6.OnFocusForeColor = System.Drawing.Color.Blue
        Me.TeltanorLabel6.Size = New System.Drawing.Size(33, 13)
        Me.TeltanorLabel6.TabIndex = 22
        Me.TeltanorLabel6.Text = "Date:"
        Me.TeltanorLabel6.WillDrawBorder = True
        '
        'dtpDate2
        '
        Me.dtpDate2.AssociateLabel = Nothing
        Me.dtpDate2.AssociateLabelAutoSize = False
        Me.dtpDate2.AssociateLabelHighlightOnFocus = False
        Me.dtpDate2.AssociateLabelPadding = 0
        Me.dtpDate2.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.dtpDate2.AssociateLabelText = Nothing
        Me.dtpDate2.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.dtpDate2.ChangeBackColorOnFocus = True
        Me.dtpDate2.CustomFormat = "MM/dd/yyyy"
        Me.dtpDate2.DateOnError = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDateOnErrorSpecs.Leave_Unchanged
        Me.dtpDate2.DateTimeFormat = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDateTimeFormat.AmericanDay
        Me.dtpDate2.Editable = True
        Me.dtpDate2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate2.HasAssociateLabel = False
        Me.dtpDate2.Location = New System.Drawing.Point(441, 53)
        Me.dtpDate2.Name = "dtpDate2"
        Me.dtpDate2.Size = New System.Drawing.Size(89, 20)
        Me.dtpDate2.Style = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDatePickerStyle.One_Textbox
        Me.dtpDate2.TabIndex = 7
        Me.dtpDate2.TabStop = False
        Me.dtpDate2.Value = New Date(2009, 10, 13, 0, 0, 0, 0)
        '
        'chkClear3
        '
        Me.chkClear3.AutoSize = True
        Me.chkClear3.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkClear3.Editable = True
        Me.chkClear3.Location = New System.Drawing.Point(536, 85)
        Me.chkClear3.Name = "chkClear3"
        Me.chkClear3.Size = New System.Drawing.Size(53, 17)
        Me.chkClear3.TabIndex = 11
        Me.chkClear3.Text = "Clear:"
        Me.chkClear3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkClear3.UseVisualStyleBackColor = True
        '
        'cboDefault2
        '
        Me.cboDefault2.AssociateLabel = Nothing
        Me.cboDefault2.AssociateLabelAutoSize = False
        Me.cboDefault2.AssociateLabelHighlightOnFocus = False
        Me.cboDefault2.AssociateLabelPadding = 0
        Me.cboDefault2.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.cboDefault2.AssociateLabelText = Nothing
        Me.cboDefault2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboDefault2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboDefault2.BackColor = System.Drawing.Color.White
        Me.cboDefault2.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.cboDefault2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefault2.DropDownWidth = 70
        Me.cboDefault2.Editable = True
        Me.cboDefault2.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDefault2.FormattingEnabled = True
        Me.cboDefault2.GrowOnGotFocus = False
        Me.cboDefault2.GrowToFit = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORControlGrowToFitSpecs.None
        Me.cboDefault2.HasAssociateLabel = False
        Me.cboDefault2.IsMasterFile = False
        Me.cboDefault2.Location = New System.Drawing.Point(330, 53)
        Me.cboDefault2.Name = "cboDefault2"
        Me.cboDefault2.Size = New System.Drawing.Size(66, 23)
        Me.cboDefault2.TabIndex = 6
        '
        'dtpDate3
        '
        Me.dtpDate3.AssociateLabel = Nothing
        Me.dtpDate3.AssociateLabelAutoSize = False
        Me.dtpDate3.AssociateLabelHighlightOnFocus = False
        Me.dtpDate3.AssociateLabelPadding = 0
        Me.dtpDate3.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.dtpDate3.AssociateLabelText = Nothing
        Me.dtpDate3.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.dtpDate3.ChangeBackColorOnFocus = True
        Me.dtpDate3.CustomFormat = "MM/dd/yyyy"
        Me.dtpDate3.DateOnError = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDateOnErrorSpecs.Leave_Unchanged
        Me.dtpDate3.DateTimeFormat = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDateTimeFormat.AmericanDay
        Me.dtpDate3.Editable = True
        Me.dtpDate3.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate3.HasAssociateLabel = False
        Me.dtpDate3.Location = New System.Drawing.Point(441, 82)
        Me.dtpDate3.Name = "dtpDate3"
        Me.dtpDate3.Size = New System.Drawing.Size(89, 20)
        Me.dtpDate3.Style = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDatePickerStyle.One_Textbox
        Me.dtpDate3.TabIndex = 10
        Me.dtpDate3.TabStop = False
        Me.dtpDate3.Value = New Date(2009, 10, 13, 0, 0, 0, 0)
        '
        'txtFY
        '
        Me.txtFY.AllowNegativeNumbers = False
        Me.txtFY.AssociateLabel = Nothing
        Me.txtFY.AssociateLabelAutoSize = False
        Me.txtFY.AssociateLabelHighlightOnFocus = False
        Me.txtFY.AssociateLabelPadding = 0
        Me.txtFY.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.txtFY.AssociateLabelText = Nothing
        Me.txtFY.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtFY.BackColorOnFocus = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtFY.BackColorOnUnEditable = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.txtFY.ChangeBackColorOnFocus = True
        Me.txtFY.ContentSpec = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORTextSpec.Integer_Only
        Me.txtFY.Editable = True
        Me.txtFY.EnforceLowerCase = False
        Me.txtFY.EnforceNormalCase = False
        Me.txtFY.EnforceUpperCase = False
        Me.txtFY.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFY.HasAssociateLabel = False
        Me.txtFY.Location = New System.Drawing.Point(60, 24)
        Me.txtFY.MaxLength = 2
        Me.txtFY.MoneyPrecision = CType(2, Byte)
        Me.txtFY.Name = "txtFY"
        Me.txtFY.Size = New System.Drawing.Size(30, 21)
        Me.txtFY.TabIndex = 1
        Me.txtFY.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TeltanorLabel4
        '
        Me.TeltanorLabel4.AutoSize = True
        Me.TeltanorLabel4.BorderColor = System.Drawing.Color.Blue
        Me.TeltanorLabel4.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.TeltanorLabel4.BorderWidth = 1.3!
        Me.TeltanorLabel4.Location = New System.Drawing.Point(402, 57)
        Me.TeltanorLabel4.Name = "TeltanorLabel4"
        Me.TeltanorLabel4.OnFocusForeColor = System.Drawing.Color.Blue
        Me.TeltanorLabel4.Size = New System.Drawing.Size(33, 13)
        Me.TeltanorLabel4.TabIndex = 17
        Me.TeltanorLabel4.Text = "Date:"
        Me.TeltanorLabel4.WillDrawBorder = True
        '
        'chkClear2
        '
        Me.chkClear2.AutoSize = True
        Me.chkClear2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkClear2.Editable = True
        Me.chkClear2.Location = New System.Drawing.Point(536, 56)
        Me.chkClear2.Name = "chkClear2"
        Me.chkClear2.Size = New System.Drawing.Size(53, 17)
        Me.chkClear2.TabIndex = 8
        Me.chkClear2.Text = "Clear:"
        Me.chkClear2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkClear2.UseVisualStyleBackColor = True
        '
        'dtpDate1
        '
        Me.dtpDate1.AssociateLabel = Nothing
        Me.dtpDate1.AssociateLabelAutoSize = False
        Me.dtpDate1.AssociateLabelHighlightOnFocus = False
        Me.dtpDate1.AssociateLabelPadding = 0
        Me.dtpDate1.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.dtpDate1.AssociateLabelText = Nothing
        Me.dtpDate1.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.dtpDate1.ChangeBackColorOnFocus = True
        Me.dtpDate1.CustomFormat = "MM/dd/yyyy"
        Me.dtpDate1.DateOnError = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDateOnErrorSpecs.Leave_Unchanged
        Me.dtpDate1.DateTimeFormat = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDateTimeFormat.AmericanDay
        Me.dtpDate1.Editable = True
        Me.dtpDate1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate1.HasAssociateLabel = False
        Me.dtpDate1.Location = New System.Drawing.Point(441, 24)
        Me.dtpDate1.Name = "dtpDate1"
        Me.dtpDate1.Size = New System.Drawing.Size(89, 20)
        Me.dtpDate1.Style = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORDatePickerStyle.One_Textbox
        Me.dtpDate1.TabIndex = 4
        Me.dtpDate1.TabStop = False
        Me.dtpDate1.Value = New Date(2009, 10, 13, 0, 0, 0, 0)
        '
        'TeltanorLabel7
        '
        Me.TeltanorLabel7.AutoSize = True
        Me.TeltanorLabel7.BorderColor = System.Drawing.Color.Blue
        Me.TeltanorLabel7.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.TeltanorLabel7.BorderWidth = 1.3!
        Me.TeltanorLabel7.Location = New System.Drawing.Point(219, 86)
        Me.TeltanorLabel7.Name = "TeltanorLabel7"
        Me.TeltanorLabel7.OnFocusForeColor = System.Drawing.Color.Blue
        Me.TeltanorLabel7.Size = New System.Drawing.Size(105, 13)
        Me.TeltanorLabel7.TabIndex = 21
        Me.TeltanorLabel7.Text = "Default 3 Pay Name:"
        Me.TeltanorLabel7.WillDrawBorder = True
        '
        'cboDefault3
        '
        Me.cboDefault3.AssociateLabel = Nothing
        Me.cboDefault3.AssociateLabelAutoSize = False
        Me.cboDefault3.AssociateLabelHighlightOnFocus = False
        Me.cboDefault3.AssociateLabelPadding = 0
        Me.cboDefault3.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.cboDefault3.AssociateLabelText = Nothing
        Me.cboDefault3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboDefault3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboDefault3.BackColor = System.Drawing.Color.White
        Me.cboDefault3.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.cboDefault3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefault3.DropDownWidth = 70
        Me.cboDefault3.Editable = True
        Me.cboDefault3.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDefault3.FormattingEnabled = True
        Me.cboDefault3.GrowOnGotFocus = False
        Me.cboDefault3.GrowToFit = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORControlGrowToFitSpecs.None
        Me.cboDefault3.HasAssociateLabel = False
        Me.cboDefault3.IsMasterFile = False
        Me.cboDefault3.Location = New System.Drawing.Point(330, 82)
        Me.cboDefault3.Name = "cboDefault3"
        Me.cboDefault3.Size = New System.Drawing.Size(66, 23)
        Me.cboDefault3.TabIndex = 9
        '
        'TeltanorLabel3
        '
        Me.TeltanorLabel3.AutoSize = True
        Me.TeltanorLabel3.BorderColor = System.Drawing.Color.Blue
        Me.TeltanorLabel3.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.TeltanorLabel3.BorderWidth = 1.3!
        Me.TeltanorLabel3.Location = New System.Drawing.Point(402, 28)
        Me.TeltanorLabel3.Name = "TeltanorLabel3"
        Me.TeltanorLabel3.OnFocusForeColor = System.Drawing.Color.Blue
        Me.TeltanorLabel3.Size = New System.Drawing.Size(33, 13)
        Me.TeltanorLabel3.TabIndex = 11
        Me.TeltanorLabel3.Text = "Date:"
        Me.TeltanorLabel3.WillDrawBorder = True
        '
        'chkClear1
        '
        Me.chkClear1.AutoSize = True
        Me.chkClear1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkClear1.Editable = True
        Me.chkClear1.Location = New System.Drawing.Point(536, 27)
        Me.chkClear1.Name = "chkClear1"
        Me.chkClear1.Size = New System.Drawing.Size(53, 17)
        Me.chkClear1.TabIndex = 5
        Me.chkClear1.Text = "Clear:"
        Me.chkClear1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkClear1.UseVisualStyleBackColor = True
        '
        'cboDefault1
        '
        Me.cboDefault1.AssociateLabel = Nothing
        Me.cboDefault1.AssociateLabelAutoSize = False
        Me.cboDefault1.AssociateLabelHighlightOnFocus = False
        Me.cboDefault1.AssociateLabelPadding = 0
        Me.cboDefault1.AssociateLabelPosition = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORCaptionlabelPosition.Left
        Me.cboDefault1.AssociateLabelText = Nothing
        Me.cboDefault1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboDefault1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboDefault1.BackColor = System.Drawing.Color.White
        Me.cboDefault1.BackColorOnUnEditable = System.Drawing.Color.LemonChiffon
        Me.cboDefault1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefault1.DropDownWidth = 70
        Me.cboDefault1.Editable = True
        Me.cboDefault1.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDefault1.FormattingEnabled = True
        Me.cboDefault1.GrowOnGotFocus = False
        Me.cboDefault1.GrowToFit = TELTANORSystem.ConstantsAndStructures.TELTANOREnumerations.TELTANORControlGrowToFitSpecs.None
        Me.cboDefault1.HasAssociateLabel = False
        Me.cboDefault1.IsMasterFile = False
        Me.cboDefault1.Location = New System.Drawing.Point(330, 24)
        Me.cboDefault1.Name = "cboDefault1"
        Me.cboDefault1.Size = New System.Drawing.Size(66, 23)
        Me.cboDefault1.TabIndex = 3
        '
        'TeltanorLabel5
        '
        Me.TeltanorLabel5.AutoSize = True
        Me.TeltanorLabel5.BorderColor = System.Drawing.Color.Blue
        Me.TeltanorLabel5.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.TeltanorLabel5.BorderWidth = 1.3!
        Me.TeltanorLabel5.Location = New System.Drawing.Point(219, 57)
        Me.TeltanorLabel5.Name = "TeltanorLabel5"
        Me.TeltanorLabel5.OnFocusForeColor = System.Drawing.Color.Blue
        Me.TeltanorLabel5.Size = New System.Drawing.Size(105, 13)
        Me.TeltanorLabel5.TabIndex = 16
        Me.TeltanorLabel5.Text = "Default 2 Pay Name:"
        Me.TeltanorLabel5.WillDrawBorder = True
        '
        'TeltanorLabel2
        '
        Me.TeltanorLabel2.AutoSize = True
        Me.TeltanorLabel2.BorderColor = System.Drawing.Color.Blue
        Me.TeltanorLabel2.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.TeltanorLabel2.BorderWidth = 1.3!
        Me.TeltanorLabel2.Location = New System.Drawing.Point(219, 28)
        Me.TeltanorLabel2.Name = "TeltanorLabel2"
        Me.TeltanorLabel2.OnFocusForeColor = System.Drawing.Color.Blue
        Me.TeltanorLabel2.Size = New System.Drawing.Size(105, 13)
        Me.TeltanorLabel2.TabIndex = 10
        Me.TeltanorLabel2.Text = "Default 1 Pay Name:"
        Me.TeltanorLabel2.WillDrawBorder = True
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
        Me.GroupBox2.Size = New System.Drawing.Size(859, 320)
        Me.GroupBox2.TabIndex = 59
        Me.GroupBox2.TabStop = False
        '
        'grdMain
        '
        Me.grdMain.AllowAddNew = False
        Me.grdMain.AllowUserToAddRows = False
        Me.grdMain.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.grdMain.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMain.AutoTabInReadOnlyCell = False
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
        Me.grdMain.ColumnType = TELTANORSystem.GUI.Controls.TELTANORGridNET.GridColumnType.Textbox
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMain.DefaultCellStyle = DataGridViewCellStyle3
        Me.grdMain.Editable = True
        Me.grdMain.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdMain.FileSaveLocation = Nothing
        Me.grdMain.GlobalGLDSYSDistrict = Nothing
        Me.grdMain.GridBold = False
        Me.grdMain.GridFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdMain.GrowingCombo = False
        Me.grdMain.HeaderBold = False
        Me.grdMain.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdMain.ImportAppendData = True
        Me.grdMain.ImportBypassRowsWithDuplicateData = False
        Me.grdMain.ImportColumns = 0
        Me.grdMain.ImportFileLocation = Nothing
        Me.grdMain.ImportMaximumRows = 10000
        Me.grdMain.ImportProcessEveryAcctLine = False
        Me.grdMain.ImportRemoveHeader = True
        Me.grdMain.InterceptTabs = True
        Me.grdMain.JustCalculateNoOfPages = False
        Me.grdMain.Location = New System.Drawing.Point(6, 44)
        Me.grdMain.Name = "grdMain"
        Me.grdMain.Persistence = False
        Me.grdMain.PresetNewAccountClassColumnWithWildCards = False
        Me.grdMain.ProcessBackTabKeyPressed = False
        Me.grdMain.RowHeight = 22
        Me.grdMain.Size = New System.Drawing.Size(847, 270)
        Me.grdMain.SmartCombo = False
        Me.grdMain.TabIndex = 60
        Me.grdMain.WordWrap = True
        '
        'tsGrid
        '
        Me.tsGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAddRow, Me.tsbDeleteRow, Me.tsbInitAll, Me.tsbRefresh})
        Me.tsGrid.Location = New System.Drawing.Point(3, 16)
        Me.tsGrid.Name = "tsGrid"
        Me.tsGrid.Padding = New System.Windows.Forms.Padding(0)
        Me.tsGrid.Size = New System.Drawing.Size(853, 25)
        Me.tsGrid.TabIndex = 66
        Me.tsGrid.Text = "ToolStrip1"
        '
        'tsbAddRow
        '
        Me.tsbAddRow.Image = CType(resources.GetObject("tsbAddRow.Image"), System.Drawing.Image)
        Me.tsbAddRow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAddRow.Name = "tsbAddRow"
        Me.tsbAddRow.Size = New System.Drawing.Size(89, 22)
        Me.tsbAddRow.Text = "Add District"
        '
        'tsbDeleteRow
        '
        Me.tsbDeleteRow.Image = CType(resources.GetObject("tsbDeleteRow.Image"), System.Drawing.Image)
        Me.tsbDeleteRow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDeleteRow.Name = "tsbDeleteRow"
        Me.tsbDeleteRow.Size = New System.Drawing.Size(147, 22)
        Me.tsbDeleteRow.Text = "Delete Selected District"
        '
        'tsbInitAll
        '
        Me.tsbInitAll.Image = CType(resources.GetObject("tsbInitAll.Image"), System.Drawing.Image)
        Me.tsbInitAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbInitAll.Name = "tsbInitAll"
        Me.tsbInitAll.Size = New System.Drawing.Size(132, 22)
        Me.tsbInitAll.Text = "Initialize All Districts"
        '
        'tsbRefresh
        '
        Me.tsbRefresh.Image = CType(resources.GetObject("tsbRefresh.Image"), System.Drawing.Image)
        Me.tsbRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRefresh.Name = "tsbRefresh"
        Me.tsbRefresh.Size = New System.Drawing.Size(66, 22)
        Me.tsbRefresh.Text = "Refresh"
        '
        'tsMain
        '
        Me.tsMain.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSave, Me.tsbSaveClose, Me.tsbClose, Me.ToolStripSeparator13, Me.tsbGridOutput, Me.tsbPrintForm})
        Me.tsMain.Location = New System.Drawing.Point(0, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(883, 31)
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
        Me.mnuMain.Size = New System.Drawing.Size(883, 24)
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
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmAddRow, Me.tsmDeleteRow, Me.tsmInitAll, Me.tsmRefresh, Me.ToolStripSeparator1, Me.tsmGridOutput, Me.tsmPrintForm})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(61, 20)
        Me.ToolStripMenuItem3.Text = "&Options"
        '
        'tsmAddRow
        '
        Me.tsmAddRow.Name = "tsmAddRow"
        Me.tsmAddRow.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F6), System.Windows.Forms.Keys)
        Me.tsmAddRow.Size = New System.Drawing.Size(240, 22)
        Me.tsmAddRow.Text = "Add District"
        Me.tsmAddRow.ToolTipText = "Close this Form"
        '
        'tsmDeleteRow
        '
        Me.tsmDeleteRow.Name = "tsmDeleteRow"
        Me.tsmDeleteRow.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F7), System.Windows.Forms.Keys)
        Me.tsmDeleteRow.Size = New System.Drawing.Size(240, 22)
        Me.tsmDeleteRow.Text = "Delete Selected District"
        Me.tsmDeleteRow.ToolTipText = "Close this Form"
        '
        'tsmInitAll
        '
        Me.tsmInitAll.Name = "tsmInitAll"
        Me.tsmInitAll.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F8), System.Windows.Forms.Keys)
        Me.tsmInitAll.Size = New System.Drawing.Size(240, 22)
        Me.tsmInitAll.Text = "Initialize All Districts"
        Me.tsmInitAll.ToolTipText = "Close this Form"
        '
        'tsmRefresh
        '
        Me.tsmRefresh.Name = "tsmRefresh"
        Me.tsmRefresh.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.tsmRefresh.Size = New System.Drawing.Size(240, 22)
        Me.tsmRefresh.Text = "Refresh"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(237, 6)
        '
        'tsmGridOutput
        '
        Me.tsmGridOutput.Name = "tsmGridOutput"
        Me.tsmGridOutput.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F11), System.Windows.Forms.Keys)
        Me.tsmGridOutput.Size = New System.Drawing.Size(240, 22)
        Me.tsmGridOutput.Text = "Grid Output"
        '
        'tsmPrintForm
        '
        Me.tsmPrintForm.Name = "tsmPrintForm"
        Me.tsmPrintForm.ShortcutKeys = System.Windows.Forms.Keys.F11
        Me.tsmPrintForm.Size = New System.Drawing.Size(240, 22)
        Me.tsmPrintForm.Text = "Print s&creen"
        '
        'frmPCUPDT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(883, 556)
        Me.Controls.Add(Me.TeltanorPanel2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.mnuMain)
        Me.Name = "frmPCUPDT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "HR Utilities                                                                 " & _
            "                                                                              " & _
            "         TELTANOR/OASIS"
        Me.TeltanorPanel2.ResumeLayout(False)
        Me.TeltanorPanel2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.grdMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsGrid.ResumeLayout(False)
        Me.tsGrid.PerformLayout()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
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
    Friend WithEvents TeltanorPanel2 As TELTANORSystem.GUI.Controls.TELTANORPanel
    Friend WithEvents btnFiscalUp As System.Windows.Forms.Button
    Friend WithEvents btnFiscalDown As System.Windows.Forms.Button
    Friend WithEvents TeltanorLabel1 As TELTANORSystem.GUI.Controls.TELTANORLabel
    Friend WithEvents txtFY As TELTANORSystem.GUI.Controls.TELTANORTextBox
    Friend WithEvents tsGrid As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAddRow As System.Windows.Forms.ToolStripButton
    Friend WithEvents grdMain As TELTANORSystem.GUI.Controls.TELTANORGridNET
    Friend WithEvents tsbDeleteRow As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbInitAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmDeleteRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmPrintForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmAddRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmInitAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TeltanorLabel6 As TELTANORSystem.GUI.Controls.TELTANORLabel
    Friend WithEvents chkClear3 As TELTANORSystem.GUI.Controls.TELTANORCheckBox
    Friend WithEvents dtpDate3 As TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2
    Friend WithEvents TeltanorLabel7 As TELTANORSystem.GUI.Controls.TELTANORLabel
    Friend WithEvents cboDefault3 As TELTANORSystem.GUI.Controls.TELTANORComboBox
    Friend WithEvents TeltanorLabel4 As TELTANORSystem.GUI.Controls.TELTANORLabel
    Friend WithEvents chkClear2 As TELTANORSystem.GUI.Controls.TELTANORCheckBox
    Friend WithEvents dtpDate2 As TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2
    Friend WithEvents TeltanorLabel5 As TELTANORSystem.GUI.Controls.TELTANORLabel
    Friend WithEvents cboDefault2 As TELTANORSystem.GUI.Controls.TELTANORComboBox
    Friend WithEvents TeltanorLabel3 As TELTANORSystem.GUI.Controls.TELTANORLabel
    Friend WithEvents chkClear1 As TELTANORSystem.GUI.Controls.TELTANORCheckBox
    Friend WithEvents dtpDate1 As TELTANORSystem.GUI.Controls.TELTANORDateTimePicker2
    Friend WithEvents TeltanorLabel2 As TELTANORSystem.GUI.Controls.TELTANORLabel
    Friend WithEvents cboDefault1 As TELTANORSystem.GUI.Controls.TELTANORComboBox
    Friend WithEvents btnDefaults As TELTANORSystem.GUI.Controls.TELTANORCommandButton
    Friend WithEvents tsmGridOutput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbGridOutput As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmRefresh As System.Windows.Forms.ToolStripMenuItem
End Class
