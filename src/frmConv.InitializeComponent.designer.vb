Partial Class frmConv
    Inherits DevComponents.DotNetBar.OfficeForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim EnhancedFocusIndicatorRenderer3 As FarPoint.Win.Spread.EnhancedFocusIndicatorRenderer = New FarPoint.Win.Spread.EnhancedFocusIndicatorRenderer()
        Dim EnhancedScrollBarRenderer3 As FarPoint.Win.Spread.EnhancedScrollBarRenderer = New FarPoint.Win.Spread.EnhancedScrollBarRenderer()
        Dim CheckBoxCellType1 As FarPoint.Win.Spread.CellType.CheckBoxCellType = New FarPoint.Win.Spread.CellType.CheckBoxCellType()
        Dim TextCellType1 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType2 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim TextCellType3 As FarPoint.Win.Spread.CellType.TextCellType = New FarPoint.Win.Spread.CellType.TextCellType()
        Dim EnhancedScrollBarRenderer1 As FarPoint.Win.Spread.EnhancedScrollBarRenderer = New FarPoint.Win.Spread.EnhancedScrollBarRenderer()
        Dim EnhancedScrollBarRenderer2 As FarPoint.Win.Spread.EnhancedScrollBarRenderer = New FarPoint.Win.Spread.EnhancedScrollBarRenderer()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConv))
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.Bar = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.cmdConv = New DevComponents.DotNetBar.ButtonX()
        Me.cmdExit = New DevComponents.DotNetBar.ButtonX()
        Me.sTabConv = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.chkSusulConv = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnFormList = New DevComponents.DotNetBar.ButtonX()
        Me.sprFormList = New FarPoint.Win.Spread.FpSpread()
        Me.sprFormList_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.txtMrf = New System.Windows.Forms.TextBox()
        Me.btnMrf = New DevComponents.DotNetBar.ButtonX()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkConvJegoSetup = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkVersionConv = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCaptureConv = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dtiGumsaEymd = New System.Windows.Forms.DateTimePicker()
        Me.dtiGumsaSymd = New System.Windows.Forms.DateTimePicker()
        Me.chk신검사실변환 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chk신검사실변환완료 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.btnAuth = New DevComponents.DotNetBar.ButtonX()
        Me.btnProgram = New DevComponents.DotNetBar.ButtonX()
        Me.chkMrf = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkLtcConv = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSelfChart = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.chkCashYong = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkProgram = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkTblConv = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkAuth = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkBaseList = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkNt = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkPiInfo = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkMRForm = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.rtxtForm = New DevComponents.DotNetBar.Controls.RichTextBoxEx()
        Me.imgForm = New System.Windows.Forms.PictureBox()
        Me.sprAttribute = New FarPoint.Win.Spread.FpSpread()
        Me.sprAttribute_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.sprForm = New FarPoint.Win.Spread.FpSpread()
        Me.sprForm_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkAddConv = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCovidPCR = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCovidsinsok = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkyyRequest = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.txtSelChart = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.chkReConv = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkRecruit = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkAdopt = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkIlsuOrder = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkUrClient = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkRequest = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSasan = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkJangsu = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkEngBorn = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkBorn = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSusul = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkTongWhakin = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkJinWhakin = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkIbWhakin = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSo = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSigagSogoen = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkEye = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkHSogoen = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkJgSogoen = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkBSogoen = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSogoen = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkGnroJindan = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkJangJindan = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkHilban = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkJang = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSamang = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkByongsa = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkSanghei = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkEngJindan = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkIlban = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkTerm = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.grpTerm = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.EndDate = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.StartDate = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.SuperTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        Me.TTCapture = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel3.SuspendLayout()
        CType(Me.sTabConv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sTabConv.SuspendLayout()
        Me.SuperTabControlPanel1.SuspendLayout()
        CType(Me.sprFormList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprFormList_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.imgForm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprAttribute, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprAttribute_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprForm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprForm_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpTerm.SuspendLayout()
        CType(Me.EndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerColorTint = System.Drawing.Color.DarkSlateGray
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Windows7Blue
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(114, Byte), Integer), CType(CType(198, Byte), Integer)))
        '
        'Bar
        '
        Me.Bar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Bar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Bar.Location = New System.Drawing.Point(0, 498)
        Me.Bar.Name = "Bar"
        Me.Bar.Size = New System.Drawing.Size(831, 28)
        Me.Bar.TabIndex = 66
        Me.Bar.TextVisible = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cmdConv)
        Me.Panel3.Controls.Add(Me.cmdExit)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(831, 34)
        Me.Panel3.TabIndex = 67
        '
        'cmdConv
        '
        Me.cmdConv.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdConv.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.cmdConv.Location = New System.Drawing.Point(668, 3)
        Me.cmdConv.Name = "cmdConv"
        Me.cmdConv.Shape = New DevComponents.DotNetBar.RoundRectangleShapeDescriptor(8)
        Me.cmdConv.Size = New System.Drawing.Size(72, 26)
        Me.cmdConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.cmdConv.Symbol = ChrW(&HF019)
        Me.cmdConv.TabIndex = 97
        Me.cmdConv.Text = "변환"
        '
        'cmdExit
        '
        Me.cmdExit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.cmdExit.Location = New System.Drawing.Point(746, 3)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Shape = New DevComponents.DotNetBar.RoundRectangleShapeDescriptor(8)
        Me.cmdExit.Size = New System.Drawing.Size(72, 26)
        Me.cmdExit.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.cmdExit.Symbol = ChrW(&HF011)
        Me.cmdExit.SymbolColor = System.Drawing.Color.Red
        Me.cmdExit.TabIndex = 96
        Me.cmdExit.Text = "종료"
        '
        'sTabConv
        '
        Me.sTabConv.ControlBox.CloseBox.Name = ""
        Me.sTabConv.ControlBox.MenuBox.Name = ""
        Me.sTabConv.ControlBox.Name = ""
        Me.sTabConv.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.sTabConv.ControlBox.MenuBox, Me.sTabConv.ControlBox.CloseBox})
        Me.sTabConv.Controls.Add(Me.SuperTabControlPanel2)
        Me.sTabConv.Controls.Add(Me.SuperTabControlPanel1)
        Me.sTabConv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sTabConv.Location = New System.Drawing.Point(0, 34)
        Me.sTabConv.Name = "sTabConv"
        Me.sTabConv.ReorderTabsEnabled = True
        Me.sTabConv.SelectedTabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold)
        Me.sTabConv.SelectedTabIndex = 0
        Me.sTabConv.Size = New System.Drawing.Size(831, 464)
        Me.sTabConv.TabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.sTabConv.TabIndex = 69
        Me.sTabConv.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1, Me.SuperTabItem2})
        Me.sTabConv.Text = "SuperTabControl1"
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Controls.Add(Me.chkSusulConv)
        Me.SuperTabControlPanel1.Controls.Add(Me.btnFormList)
        Me.SuperTabControlPanel1.Controls.Add(Me.sprFormList)
        Me.SuperTabControlPanel1.Controls.Add(Me.txtMrf)
        Me.SuperTabControlPanel1.Controls.Add(Me.btnMrf)
        Me.SuperTabControlPanel1.Controls.Add(Me.Label1)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkConvJegoSetup)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkVersionConv)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkCaptureConv)
        Me.SuperTabControlPanel1.Controls.Add(Me.Panel2)
        Me.SuperTabControlPanel1.Controls.Add(Me.btnAuth)
        Me.SuperTabControlPanel1.Controls.Add(Me.btnProgram)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkMrf)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkLtcConv)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkSelfChart)
        Me.SuperTabControlPanel1.Controls.Add(Me.LabelX3)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkCashYong)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkProgram)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkTblConv)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkAuth)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkBaseList)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkNt)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkPiInfo)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkMRForm)
        Me.SuperTabControlPanel1.Controls.Add(Me.Button1)
        Me.SuperTabControlPanel1.Controls.Add(Me.rtxtForm)
        Me.SuperTabControlPanel1.Controls.Add(Me.imgForm)
        Me.SuperTabControlPanel1.Controls.Add(Me.sprAttribute)
        Me.SuperTabControlPanel1.Controls.Add(Me.sprForm)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 28)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(831, 423)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.SuperTabItem1
        '
        'chkSusulConv
        '
        Me.chkSusulConv.AutoSize = True
        Me.chkSusulConv.BackColor = System.Drawing.Color.Transparent
        Me.chkSusulConv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSusulConv.Location = New System.Drawing.Point(138, 394)
        Me.chkSusulConv.Name = "chkSusulConv"
        Me.chkSusulConv.Size = New System.Drawing.Size(134, 18)
        Me.chkSusulConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSusulConv.TabIndex = 30
        Me.chkSusulConv.Text = "수술실 데이터 변환"
        '
        'btnFormList
        '
        Me.btnFormList.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnFormList.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnFormList.Location = New System.Drawing.Point(731, 152)
        Me.btnFormList.Name = "btnFormList"
        Me.btnFormList.Size = New System.Drawing.Size(46, 23)
        Me.btnFormList.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnFormList.TabIndex = 29
        Me.btnFormList.Text = "조회"
        '
        'sprFormList
        '
        Me.sprFormList.AccessibleDescription = "sprFormList, Sheet1, Row 0, Column 0"
        Me.sprFormList.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.sprFormList.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentCell
        Me.sprFormList.FocusRenderer = EnhancedFocusIndicatorRenderer3
        Me.sprFormList.Font = New System.Drawing.Font("Segoe UI Symbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sprFormList.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.sprFormList.HorizontalScrollBar.Name = ""
        Me.sprFormList.HorizontalScrollBar.Renderer = EnhancedScrollBarRenderer3
        Me.sprFormList.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Always
        Me.sprFormList.Location = New System.Drawing.Point(357, 178)
        Me.sprFormList.Name = "sprFormList"
        Me.sprFormList.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprFormList_Sheet1})
        Me.sprFormList.Size = New System.Drawing.Size(470, 255)
        Me.sprFormList.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2007
        Me.sprFormList.TabIndex = 28
        '
        'sprFormList_Sheet1
        '
        Me.sprFormList_Sheet1.Reset()
        Me.sprFormList_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.sprFormList_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.sprFormList_Sheet1.ColumnCount = 4
        Me.sprFormList_Sheet1.RowCount = 55
        Me.sprFormList_Sheet1.ActiveSkin = FarPoint.Win.Spread.DefaultSkins.Default
        Me.sprFormList_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Segoe UI Symbol", 9.0!)
        Me.sprFormList_Sheet1.Cells.Get(0, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(1, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(1, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(1, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(2, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(2, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(2, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(3, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(3, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(3, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(4, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(4, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(4, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(5, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(5, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(5, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(6, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(6, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(6, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(7, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(7, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(7, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(8, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(8, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(8, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(9, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(9, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(9, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(10, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(10, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(10, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(11, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(11, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(11, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(12, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(12, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(12, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(13, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(13, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(13, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(14, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(14, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(14, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(15, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(15, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(15, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(16, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(16, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(16, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(17, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(17, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(17, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(18, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(18, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(18, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(19, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(19, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(19, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(20, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(20, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(20, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(21, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(21, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(21, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(22, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(22, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(22, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(23, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(23, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(23, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(24, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(24, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(24, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(25, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(25, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(25, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(26, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(26, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(26, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(27, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(27, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(27, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(28, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(28, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(28, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(29, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(29, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(29, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(30, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(30, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(30, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(31, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(31, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(31, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(32, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(32, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(32, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(33, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(33, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(33, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(34, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(34, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(34, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(35, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(35, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(35, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(36, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(36, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(36, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(37, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(37, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(37, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(38, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(38, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(38, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(39, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(39, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(39, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(40, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(40, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(40, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(41, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(41, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(41, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(42, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(42, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(42, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(43, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(43, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(43, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(44, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(44, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(44, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(45, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(45, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(45, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(46, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(46, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(46, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(47, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(47, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(47, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(48, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(48, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(48, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(49, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(49, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(49, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(50, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(50, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(50, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(51, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(51, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(51, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(52, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(52, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(52, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(53, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(53, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(53, 3).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(54, 1).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(54, 2).Value = ""
        Me.sprFormList_Sheet1.Cells.Get(54, 3).Value = ""
        Me.sprFormList_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprFormList_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.sprFormList_Sheet1.ColumnFooter.DefaultStyle.Parent = "ColumnFooterEnhanced"
        Me.sprFormList_Sheet1.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprFormList_Sheet1.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprFormList_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.sprFormList_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerEnhanced"
        Me.sprFormList_Sheet1.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprFormList_Sheet1.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Numbers
        Me.sprFormList_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "C"
        Me.sprFormList_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "서식코드"
        Me.sprFormList_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "서식명"
        Me.sprFormList_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "건수"
        Me.sprFormList_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprFormList_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.sprFormList_Sheet1.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderEnhanced"
        Me.sprFormList_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprFormList_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.Columns.Get(0).CellType = CheckBoxCellType1
        Me.sprFormList_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprFormList_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.sprFormList_Sheet1.Columns.Get(0).Label = "C"
        Me.sprFormList_Sheet1.Columns.Get(0).Tag = "C"
        Me.sprFormList_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprFormList_Sheet1.Columns.Get(0).Width = 28.0!
        Me.sprFormList_Sheet1.Columns.Get(1).CellType = TextCellType1
        Me.sprFormList_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprFormList_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.sprFormList_Sheet1.Columns.Get(1).Label = "서식코드"
        Me.sprFormList_Sheet1.Columns.Get(1).Locked = True
        Me.sprFormList_Sheet1.Columns.Get(1).Tag = "서식코드"
        Me.sprFormList_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprFormList_Sheet1.Columns.Get(1).Width = 81.0!
        Me.sprFormList_Sheet1.Columns.Get(2).CellType = TextCellType2
        Me.sprFormList_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprFormList_Sheet1.Columns.Get(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprFormList_Sheet1.Columns.Get(2).Label = "서식명"
        Me.sprFormList_Sheet1.Columns.Get(2).Locked = True
        Me.sprFormList_Sheet1.Columns.Get(2).Tag = "서식명"
        Me.sprFormList_Sheet1.Columns.Get(2).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprFormList_Sheet1.Columns.Get(2).Width = 249.0!
        Me.sprFormList_Sheet1.Columns.Get(3).CellType = TextCellType3
        Me.sprFormList_Sheet1.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
        Me.sprFormList_Sheet1.Columns.Get(3).Label = "건수"
        Me.sprFormList_Sheet1.Columns.Get(3).Locked = True
        Me.sprFormList_Sheet1.Columns.Get(3).Tag = "건수"
        Me.sprFormList_Sheet1.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprFormList_Sheet1.Columns.Get(3).Width = 67.0!
        Me.sprFormList_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.DefaultStyle.Locked = False
        Me.sprFormList_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.sprFormList_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprFormList_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.sprFormList_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.sprFormList_Sheet1.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprFormList_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.sprFormList_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.sprFormList_Sheet1.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.sprFormList_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.sprFormList_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.sprFormList_Sheet1.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprFormList_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.Protect = True
        Me.sprFormList_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.sprFormList_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.RowHeader.Columns.Get(0).Width = 24.0!
        Me.sprFormList_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprFormList_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.sprFormList_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderEnhanced"
        Me.sprFormList_Sheet1.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprFormList_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.SheetCornerStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprFormList_Sheet1.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprFormList_Sheet1.SheetCornerStyle.Locked = False
        Me.sprFormList_Sheet1.SheetCornerStyle.Parent = "CornerEnhanced"
        Me.sprFormList_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprFormList_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprFormList_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'txtMrf
        '
        Me.txtMrf.Location = New System.Drawing.Point(578, 151)
        Me.txtMrf.Name = "txtMrf"
        Me.txtMrf.Size = New System.Drawing.Size(122, 21)
        Me.txtMrf.TabIndex = 27
        Me.txtMrf.Visible = False
        '
        'btnMrf
        '
        Me.btnMrf.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnMrf.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnMrf.Location = New System.Drawing.Point(780, 152)
        Me.btnMrf.Name = "btnMrf"
        Me.btnMrf.Size = New System.Drawing.Size(46, 23)
        Me.btnMrf.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnMrf.TabIndex = 26
        Me.btnMrf.Text = "변환"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label1.Location = New System.Drawing.Point(357, 156)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(187, 12)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "EMR서식 압축변환 (선택변환)"
        '
        'chkConvJegoSetup
        '
        Me.chkConvJegoSetup.AutoSize = True
        Me.chkConvJegoSetup.BackColor = System.Drawing.Color.Transparent
        Me.chkConvJegoSetup.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkConvJegoSetup.Checked = True
        Me.chkConvJegoSetup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConvJegoSetup.CheckValue = "Y"
        Me.chkConvJegoSetup.Location = New System.Drawing.Point(11, 317)
        Me.chkConvJegoSetup.Name = "chkConvJegoSetup"
        Me.chkConvJegoSetup.Size = New System.Drawing.Size(344, 18)
        Me.chkConvJegoSetup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkConvJegoSetup.TabIndex = 24
        Me.chkConvJegoSetup.Text = "기존 약국 조제기록 사용안할 시 재고연동 안함 기본 설정"
        '
        'chkVersionConv
        '
        Me.chkVersionConv.AutoSize = True
        Me.chkVersionConv.BackColor = System.Drawing.Color.Transparent
        Me.chkVersionConv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkVersionConv.Location = New System.Drawing.Point(11, 101)
        Me.chkVersionConv.Name = "chkVersionConv"
        Me.chkVersionConv.Size = New System.Drawing.Size(109, 18)
        Me.chkVersionConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkVersionConv.TabIndex = 23
        Me.chkVersionConv.Text = "서버 버전 변환"
        '
        'chkCaptureConv
        '
        Me.chkCaptureConv.AutoSize = True
        Me.chkCaptureConv.BackColor = System.Drawing.Color.Transparent
        Me.chkCaptureConv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCaptureConv.Location = New System.Drawing.Point(11, 394)
        Me.chkCaptureConv.Name = "chkCaptureConv"
        Me.chkCaptureConv.Size = New System.Drawing.Size(121, 18)
        Me.chkCaptureConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCaptureConv.TabIndex = 22
        Me.chkCaptureConv.Text = "캡처 데이터 변환"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.dtiGumsaEymd)
        Me.Panel2.Controls.Add(Me.dtiGumsaSymd)
        Me.Panel2.Controls.Add(Me.chk신검사실변환)
        Me.Panel2.Controls.Add(Me.chk신검사실변환완료)
        Me.Panel2.Location = New System.Drawing.Point(10, 339)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(329, 49)
        Me.Panel2.TabIndex = 21
        '
        'dtiGumsaEymd
        '
        Me.dtiGumsaEymd.Location = New System.Drawing.Point(138, 23)
        Me.dtiGumsaEymd.Name = "dtiGumsaEymd"
        Me.dtiGumsaEymd.Size = New System.Drawing.Size(113, 21)
        Me.dtiGumsaEymd.TabIndex = 19
        '
        'dtiGumsaSymd
        '
        Me.dtiGumsaSymd.Location = New System.Drawing.Point(23, 23)
        Me.dtiGumsaSymd.Name = "dtiGumsaSymd"
        Me.dtiGumsaSymd.Size = New System.Drawing.Size(113, 21)
        Me.dtiGumsaSymd.TabIndex = 18
        '
        'chk신검사실변환
        '
        Me.chk신검사실변환.AutoSize = True
        Me.chk신검사실변환.BackColor = System.Drawing.Color.Transparent
        Me.chk신검사실변환.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chk신검사실변환.Location = New System.Drawing.Point(2, 3)
        Me.chk신검사실변환.Name = "chk신검사실변환"
        Me.chk신검사실변환.Size = New System.Drawing.Size(271, 18)
        Me.chk신검사실변환.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chk신검사실변환.TabIndex = 16
        Me.chk신검사실변환.Text = "신검사실변환(기존에 구검사실 사용한 곳만)"
        Me.chk신검사실변환.TextColor = System.Drawing.Color.Red
        '
        'chk신검사실변환완료
        '
        Me.chk신검사실변환완료.AutoSize = True
        Me.chk신검사실변환완료.BackColor = System.Drawing.Color.Transparent
        Me.chk신검사실변환완료.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chk신검사실변환완료.Location = New System.Drawing.Point(277, 3)
        Me.chk신검사실변환완료.Name = "chk신검사실변환완료"
        Me.chk신검사실변환완료.Size = New System.Drawing.Size(51, 18)
        Me.chk신검사실변환완료.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chk신검사실변환완료.TabIndex = 17
        Me.chk신검사실변환완료.Text = "완료"
        Me.chk신검사실변환완료.TextColor = System.Drawing.Color.Blue
        '
        'btnAuth
        '
        Me.btnAuth.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnAuth.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnAuth.Location = New System.Drawing.Point(142, 72)
        Me.btnAuth.Name = "btnAuth"
        Me.btnAuth.Size = New System.Drawing.Size(75, 23)
        Me.btnAuth.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnAuth.TabIndex = 20
        Me.btnAuth.Text = "재변환"
        '
        'btnProgram
        '
        Me.btnProgram.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnProgram.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnProgram.Location = New System.Drawing.Point(142, 48)
        Me.btnProgram.Name = "btnProgram"
        Me.btnProgram.Size = New System.Drawing.Size(75, 23)
        Me.btnProgram.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnProgram.TabIndex = 19
        Me.btnProgram.Text = "재변환"
        '
        'chkMrf
        '
        Me.chkMrf.AutoSize = True
        Me.chkMrf.BackColor = System.Drawing.Color.Transparent
        Me.chkMrf.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkMrf.Location = New System.Drawing.Point(95, 151)
        Me.chkMrf.Name = "chkMrf"
        Me.chkMrf.Size = New System.Drawing.Size(262, 18)
        Me.chkMrf.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkMrf.TabIndex = 18
        Me.chkMrf.Text = "차트별서식 압축변환(매우 많은 시간 소요)"
        Me.chkMrf.TextColor = System.Drawing.Color.Red
        '
        'chkLtcConv
        '
        Me.chkLtcConv.AutoSize = True
        Me.chkLtcConv.BackColor = System.Drawing.Color.Transparent
        Me.chkLtcConv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkLtcConv.Checked = True
        Me.chkLtcConv.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLtcConv.CheckValue = "Y"
        Me.chkLtcConv.Location = New System.Drawing.Point(11, 293)
        Me.chkLtcConv.Name = "chkLtcConv"
        Me.chkLtcConv.Size = New System.Drawing.Size(183, 18)
        Me.chkLtcConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkLtcConv.TabIndex = 15
        Me.chkLtcConv.Text = "폐렴, 패혈증, 체내출혈 변환"
        '
        'chkSelfChart
        '
        Me.chkSelfChart.AutoSize = True
        Me.chkSelfChart.BackColor = System.Drawing.Color.Transparent
        Me.chkSelfChart.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSelfChart.Checked = True
        Me.chkSelfChart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelfChart.CheckValue = "Y"
        Me.chkSelfChart.Location = New System.Drawing.Point(11, 269)
        Me.chkSelfChart.Name = "chkSelfChart"
        Me.chkSelfChart.Size = New System.Drawing.Size(190, 18)
        Me.chkSelfChart.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSelfChart.TabIndex = 14
        Me.chkSelfChart.Text = "셀프차트 Top, Left 숫자 변환"
        '
        'LabelX3
        '
        Me.LabelX3.AutoSize = True
        Me.LabelX3.BackColor = System.Drawing.Color.Transparent
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Font = New System.Drawing.Font("굴림", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.LabelX3.ForeColor = System.Drawing.Color.MediumBlue
        Me.LabelX3.Location = New System.Drawing.Point(11, 11)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(471, 21)
        Me.LabelX3.TabIndex = 2
        Me.LabelX3.Text = "변환전 Mysql 서비스의 패킷관련 설정을 32M로 변경하여 주십시요!"
        '
        'chkCashYong
        '
        Me.chkCashYong.AutoSize = True
        Me.chkCashYong.BackColor = System.Drawing.Color.Transparent
        Me.chkCashYong.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCashYong.Checked = True
        Me.chkCashYong.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCashYong.CheckValue = "Y"
        Me.chkCashYong.Location = New System.Drawing.Point(11, 245)
        Me.chkCashYong.Name = "chkCashYong"
        Me.chkCashYong.Size = New System.Drawing.Size(142, 18)
        Me.chkCashYong.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCashYong.TabIndex = 13
        Me.chkCashYong.Text = "현금영수증 설정변환"
        '
        'chkProgram
        '
        Me.chkProgram.BackColor = System.Drawing.Color.Transparent
        Me.chkProgram.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkProgram.Location = New System.Drawing.Point(11, 52)
        Me.chkProgram.Name = "chkProgram"
        Me.chkProgram.Size = New System.Drawing.Size(134, 19)
        Me.chkProgram.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkProgram.TabIndex = 0
        Me.chkProgram.Text = "프로그램 관리 변환"
        '
        'chkTblConv
        '
        Me.chkTblConv.AutoSize = True
        Me.chkTblConv.BackColor = System.Drawing.Color.Transparent
        Me.chkTblConv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkTblConv.Checked = True
        Me.chkTblConv.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTblConv.CheckValue = "Y"
        Me.chkTblConv.Location = New System.Drawing.Point(11, 197)
        Me.chkTblConv.Name = "chkTblConv"
        Me.chkTblConv.Size = New System.Drawing.Size(126, 18)
        Me.chkTblConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkTblConv.TabIndex = 12
        Me.chkTblConv.Text = "테이블 변환(일부)"
        '
        'chkAuth
        '
        Me.chkAuth.AutoSize = True
        Me.chkAuth.BackColor = System.Drawing.Color.Transparent
        Me.chkAuth.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAuth.Location = New System.Drawing.Point(11, 77)
        Me.chkAuth.Name = "chkAuth"
        Me.chkAuth.Size = New System.Drawing.Size(121, 18)
        Me.chkAuth.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkAuth.TabIndex = 1
        Me.chkAuth.Text = "사용자 권한 변환"
        '
        'chkBaseList
        '
        Me.chkBaseList.AutoSize = True
        Me.chkBaseList.BackColor = System.Drawing.Color.Transparent
        Me.chkBaseList.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkBaseList.Checked = True
        Me.chkBaseList.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBaseList.CheckValue = "Y"
        Me.chkBaseList.Location = New System.Drawing.Point(11, 221)
        Me.chkBaseList.Name = "chkBaseList"
        Me.chkBaseList.Size = New System.Drawing.Size(105, 18)
        Me.chkBaseList.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkBaseList.TabIndex = 11
        Me.chkBaseList.Text = "기본코드 생성"
        '
        'chkNt
        '
        Me.chkNt.AutoSize = True
        Me.chkNt.BackColor = System.Drawing.Color.Transparent
        Me.chkNt.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkNt.Location = New System.Drawing.Point(11, 125)
        Me.chkNt.Name = "chkNt"
        Me.chkNt.Size = New System.Drawing.Size(105, 18)
        Me.chkNt.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkNt.TabIndex = 3
        Me.chkNt.Text = "공지사항 변환"
        '
        'chkPiInfo
        '
        Me.chkPiInfo.AutoSize = True
        Me.chkPiInfo.BackColor = System.Drawing.Color.Transparent
        Me.chkPiInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkPiInfo.Location = New System.Drawing.Point(11, 173)
        Me.chkPiInfo.Name = "chkPiInfo"
        Me.chkPiInfo.Size = New System.Drawing.Size(134, 18)
        Me.chkPiInfo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkPiInfo.TabIndex = 10
        Me.chkPiInfo.Text = "개인정보 동의 변환"
        '
        'chkMRForm
        '
        Me.chkMRForm.AutoSize = True
        Me.chkMRForm.BackColor = System.Drawing.Color.Transparent
        Me.chkMRForm.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkMRForm.Location = New System.Drawing.Point(11, 149)
        Me.chkMRForm.Name = "chkMRForm"
        Me.chkMRForm.Size = New System.Drawing.Size(80, 18)
        Me.chkMRForm.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkMRForm.TabIndex = 4
        Me.chkMRForm.Text = "서식 변환"
        Me.chkMRForm.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(626, 9)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'rtxtForm
        '
        Me.rtxtForm.BackgroundStyle.Class = "RichTextBoxBorder"
        Me.rtxtForm.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rtxtForm.Location = New System.Drawing.Point(306, 39)
        Me.rtxtForm.Name = "rtxtForm"
        Me.rtxtForm.Rtf = "{\rtf1\ansi\ansicpg949\deff0\nouicompat\deflang1033\deflangfe1042{\fonttbl{\f0\fn" &
    "il\fcharset129 \'b1\'bc\'b8\'b2;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "{\*\generator Riched20 10.0.26100}\viewkind4\uc1 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\pard\f0\fs18\lang1042\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rtxtForm.Size = New System.Drawing.Size(52, 49)
        Me.rtxtForm.TabIndex = 5
        Me.rtxtForm.Visible = False
        '
        'imgForm
        '
        Me.imgForm.BackColor = System.Drawing.Color.Transparent
        Me.imgForm.Location = New System.Drawing.Point(240, 39)
        Me.imgForm.Name = "imgForm"
        Me.imgForm.Size = New System.Drawing.Size(60, 43)
        Me.imgForm.TabIndex = 8
        Me.imgForm.TabStop = False
        '
        'sprAttribute
        '
        Me.sprAttribute.AccessibleDescription = ""
        Me.sprAttribute.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.sprAttribute.FocusRenderer = EnhancedFocusIndicatorRenderer3
        Me.sprAttribute.Font = New System.Drawing.Font("돋움", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.sprAttribute.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.sprAttribute.HorizontalScrollBar.Name = ""
        Me.sprAttribute.HorizontalScrollBar.Renderer = EnhancedScrollBarRenderer1
        Me.sprAttribute.Location = New System.Drawing.Point(852, 9)
        Me.sprAttribute.Name = "sprAttribute"
        Me.sprAttribute.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprAttribute_Sheet1})
        Me.sprAttribute.Size = New System.Drawing.Size(217, 116)
        Me.sprAttribute.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2007
        Me.sprAttribute.TabIndex = 6
        Me.sprAttribute.Visible = False
        '
        'sprAttribute_Sheet1
        '
        Me.sprAttribute_Sheet1.Reset()
        Me.sprAttribute_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.sprAttribute_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.sprAttribute_Sheet1.ColumnCount = 8
        Me.sprAttribute_Sheet1.ActiveSkin = FarPoint.Win.Spread.DefaultSkins.Default
        Me.sprAttribute_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprAttribute_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.sprAttribute_Sheet1.ColumnFooter.DefaultStyle.Parent = "ColumnFooterEnhanced"
        Me.sprAttribute_Sheet1.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprAttribute_Sheet1.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprAttribute_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.sprAttribute_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerEnhanced"
        Me.sprAttribute_Sheet1.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprAttribute_Sheet1.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.ColumnHeader.Cells.Get(0, 0).Value = "항목"
        Me.sprAttribute_Sheet1.ColumnHeader.Cells.Get(0, 1).Value = "Type"
        Me.sprAttribute_Sheet1.ColumnHeader.Cells.Get(0, 2).Value = "Input Type"
        Me.sprAttribute_Sheet1.ColumnHeader.Cells.Get(0, 3).Value = "Row"
        Me.sprAttribute_Sheet1.ColumnHeader.Cells.Get(0, 4).Value = "Col"
        Me.sprAttribute_Sheet1.ColumnHeader.Cells.Get(0, 5).Value = "크기"
        Me.sprAttribute_Sheet1.ColumnHeader.Cells.Get(0, 6).Value = "코드"
        Me.sprAttribute_Sheet1.ColumnHeader.Cells.Get(0, 7).Value = "Items"
        Me.sprAttribute_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprAttribute_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.sprAttribute_Sheet1.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderEnhanced"
        Me.sprAttribute_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprAttribute_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("돋움", 9.0!)
        Me.sprAttribute_Sheet1.Columns.Get(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprAttribute_Sheet1.Columns.Get(0).Label = "항목"
        Me.sprAttribute_Sheet1.Columns.Get(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprAttribute_Sheet1.Columns.Get(0).Width = 100.0!
        Me.sprAttribute_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("돋움", 9.0!)
        Me.sprAttribute_Sheet1.Columns.Get(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprAttribute_Sheet1.Columns.Get(1).Label = "Type"
        Me.sprAttribute_Sheet1.Columns.Get(1).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprAttribute_Sheet1.Columns.Get(2).Label = "Input Type"
        Me.sprAttribute_Sheet1.Columns.Get(2).Width = 70.0!
        Me.sprAttribute_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("돋움", 9.0!)
        Me.sprAttribute_Sheet1.Columns.Get(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.sprAttribute_Sheet1.Columns.Get(3).Label = "Row"
        Me.sprAttribute_Sheet1.Columns.Get(3).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprAttribute_Sheet1.Columns.Get(3).Width = 35.0!
        Me.sprAttribute_Sheet1.Columns.Get(4).Font = New System.Drawing.Font("돋움", 9.0!)
        Me.sprAttribute_Sheet1.Columns.Get(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.sprAttribute_Sheet1.Columns.Get(4).Label = "Col"
        Me.sprAttribute_Sheet1.Columns.Get(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprAttribute_Sheet1.Columns.Get(4).Width = 35.0!
        Me.sprAttribute_Sheet1.Columns.Get(5).Font = New System.Drawing.Font("돋움", 9.0!)
        Me.sprAttribute_Sheet1.Columns.Get(5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprAttribute_Sheet1.Columns.Get(5).Label = "크기"
        Me.sprAttribute_Sheet1.Columns.Get(5).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprAttribute_Sheet1.Columns.Get(5).Width = 45.0!
        Me.sprAttribute_Sheet1.Columns.Get(6).Font = New System.Drawing.Font("돋움", 9.0!)
        Me.sprAttribute_Sheet1.Columns.Get(6).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprAttribute_Sheet1.Columns.Get(6).Label = "코드"
        Me.sprAttribute_Sheet1.Columns.Get(6).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprAttribute_Sheet1.Columns.Get(6).Width = 85.0!
        Me.sprAttribute_Sheet1.Columns.Get(7).Font = New System.Drawing.Font("돋움", 9.0!)
        Me.sprAttribute_Sheet1.Columns.Get(7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.sprAttribute_Sheet1.Columns.Get(7).Label = "Items"
        Me.sprAttribute_Sheet1.Columns.Get(7).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprAttribute_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.DefaultStyle.Locked = False
        Me.sprAttribute_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.sprAttribute_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprAttribute_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.sprAttribute_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.sprAttribute_Sheet1.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprAttribute_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.sprAttribute_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.sprAttribute_Sheet1.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.sprAttribute_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.sprAttribute_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.sprAttribute_Sheet1.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprAttribute_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ExtendedSelect
        Me.sprAttribute_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.sprAttribute_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprAttribute_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.sprAttribute_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderEnhanced"
        Me.sprAttribute_Sheet1.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprAttribute_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Me.sprAttribute_Sheet1.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Row
        Me.sprAttribute_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.SheetCornerStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprAttribute_Sheet1.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprAttribute_Sheet1.SheetCornerStyle.Locked = False
        Me.sprAttribute_Sheet1.SheetCornerStyle.Parent = "CornerEnhanced"
        Me.sprAttribute_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprAttribute_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprAttribute_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'sprForm
        '
        Me.sprForm.AccessibleDescription = ""
        Me.sprForm.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.sprForm.ButtonDrawMode = FarPoint.Win.Spread.ButtonDrawModes.CurrentCell
        Me.sprForm.FocusRenderer = EnhancedFocusIndicatorRenderer3
        Me.sprForm.Font = New System.Drawing.Font("Segoe UI Symbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sprForm.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.sprForm.HorizontalScrollBar.Name = ""
        Me.sprForm.HorizontalScrollBar.Renderer = EnhancedScrollBarRenderer2
        Me.sprForm.Location = New System.Drawing.Point(572, 0)
        Me.sprForm.Name = "sprForm"
        Me.sprForm.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprForm_Sheet1})
        Me.sprForm.Size = New System.Drawing.Size(255, 148)
        Me.sprForm.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2007
        Me.sprForm.TabIndex = 7
        '
        'sprForm_Sheet1
        '
        Me.sprForm_Sheet1.Reset()
        Me.sprForm_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.sprForm_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.sprForm_Sheet1.ColumnCount = 50
        Me.sprForm_Sheet1.RowCount = 55
        Me.sprForm_Sheet1.ActiveSkin = FarPoint.Win.Spread.DefaultSkins.Default
        Me.sprForm_Sheet1.Cells.Get(0, 0).Font = New System.Drawing.Font("Segoe UI Symbol", 9.0!)
        Me.sprForm_Sheet1.ColumnFooter.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.ColumnFooter.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.ColumnFooter.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.ColumnFooter.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprForm_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.sprForm_Sheet1.ColumnFooter.DefaultStyle.Parent = "ColumnFooterEnhanced"
        Me.sprForm_Sheet1.ColumnFooter.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprForm_Sheet1.ColumnFooter.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.ColumnFooter.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.ColumnFooterSheetCornerStyle.BackColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.ColumnFooterSheetCornerStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprForm_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.sprForm_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerEnhanced"
        Me.sprForm_Sheet1.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprForm_Sheet1.ColumnFooterSheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Numbers
        Me.sprForm_Sheet1.ColumnHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprForm_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.sprForm_Sheet1.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderEnhanced"
        Me.sprForm_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprForm_Sheet1.ColumnHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.ColumnHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.Columns.Get(0).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(0).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(1).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(1).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(2).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(2).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(3).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(3).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(4).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(4).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(5).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(5).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(6).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(6).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(7).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(7).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(8).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(8).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(9).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(9).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(10).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(10).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(11).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(11).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(12).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(12).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(13).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(13).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(14).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(14).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(15).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(15).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(16).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(16).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(17).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(17).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(18).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(18).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(19).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(19).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(20).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(20).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(21).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(21).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(22).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(22).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(23).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(23).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(24).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(24).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(25).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(25).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(26).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(26).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(27).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(27).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(28).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(28).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(29).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(29).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(30).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(30).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(31).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(31).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(32).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(32).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(33).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(33).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(34).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(34).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(35).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(35).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(36).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(36).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(37).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(37).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(38).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(38).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(39).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(39).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(40).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(40).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(41).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(41).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(42).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(42).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(43).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(43).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(44).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(44).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(45).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(45).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(46).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(46).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(47).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(47).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(48).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(48).Width = 20.0!
        Me.sprForm_Sheet1.Columns.Get(49).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.sprForm_Sheet1.Columns.Get(49).Width = 20.0!
        Me.sprForm_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.DefaultStyle.Locked = False
        Me.sprForm_Sheet1.DefaultStyle.Parent = "DataAreaDefault"
        Me.sprForm_Sheet1.FilterBar.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.FilterBar.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.FilterBar.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprForm_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.sprForm_Sheet1.FilterBar.DefaultStyle.Parent = "FilterBarEnhanced"
        Me.sprForm_Sheet1.FilterBar.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprForm_Sheet1.FilterBar.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.FilterBarHeaderStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.sprForm_Sheet1.FilterBarHeaderStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.sprForm_Sheet1.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.sprForm_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.sprForm_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderEnhanced"
        Me.sprForm_Sheet1.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.sprForm_Sheet1.FilterBarHeaderStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.RowHeader.Columns.Default.Resizable = False
        Me.sprForm_Sheet1.RowHeader.Columns.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.RowHeader.Columns.Get(0).Width = 24.0!
        Me.sprForm_Sheet1.RowHeader.DefaultStyle.BackColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.RowHeader.DefaultStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.RowHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprForm_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.sprForm_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderEnhanced"
        Me.sprForm_Sheet1.RowHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprForm_Sheet1.RowHeader.DefaultStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.RowHeader.Rows.Default.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.SheetCornerStyle.BackColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.SheetCornerStyle.ForeColor = System.Drawing.Color.Empty
        Me.sprForm_Sheet1.SheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprForm_Sheet1.SheetCornerStyle.Locked = False
        Me.sprForm_Sheet1.SheetCornerStyle.Parent = "CornerEnhanced"
        Me.sprForm_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprForm_Sheet1.SheetCornerStyle.VisualStyles = FarPoint.Win.VisualStyles.Auto
        Me.sprForm_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'SuperTabItem1
        '
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel1
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Name = "SuperTabItem1"
        Me.SuperTabItem1.Text = "기본"
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.Controls.Add(Me.LabelX4)
        Me.SuperTabControlPanel2.Controls.Add(Me.Panel1)
        Me.SuperTabControlPanel2.Controls.Add(Me.chkTerm)
        Me.SuperTabControlPanel2.Controls.Add(Me.grpTerm)
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(0, 28)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(831, 436)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.SuperTabItem2
        '
        'LabelX4
        '
        Me.LabelX4.AutoSize = True
        Me.LabelX4.BackColor = System.Drawing.Color.Transparent
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Font = New System.Drawing.Font("굴림", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.LabelX4.ForeColor = System.Drawing.Color.MediumBlue
        Me.LabelX4.Location = New System.Drawing.Point(3, 395)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(460, 38)
        Me.LabelX4.TabIndex = 41
        Me.LabelX4.Text = "재변환 : 변환을 진행했던 데이터를 재변환합니다" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "추가변환 : 변환을 진행하지 않았던 데이터들만 추가로 변환합니다"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkAddConv)
        Me.Panel1.Controls.Add(Me.chkCovidPCR)
        Me.Panel1.Controls.Add(Me.chkCovidsinsok)
        Me.Panel1.Controls.Add(Me.chkyyRequest)
        Me.Panel1.Controls.Add(Me.txtSelChart)
        Me.Panel1.Controls.Add(Me.chkReConv)
        Me.Panel1.Controls.Add(Me.chkRecruit)
        Me.Panel1.Controls.Add(Me.chkAdopt)
        Me.Panel1.Controls.Add(Me.chkIlsuOrder)
        Me.Panel1.Controls.Add(Me.chkUrClient)
        Me.Panel1.Controls.Add(Me.chkRequest)
        Me.Panel1.Controls.Add(Me.chkSasan)
        Me.Panel1.Controls.Add(Me.chkJangsu)
        Me.Panel1.Controls.Add(Me.chkEngBorn)
        Me.Panel1.Controls.Add(Me.chkBorn)
        Me.Panel1.Controls.Add(Me.chkSusul)
        Me.Panel1.Controls.Add(Me.chkTongWhakin)
        Me.Panel1.Controls.Add(Me.chkJinWhakin)
        Me.Panel1.Controls.Add(Me.chkIbWhakin)
        Me.Panel1.Controls.Add(Me.chkSo)
        Me.Panel1.Controls.Add(Me.chkSigagSogoen)
        Me.Panel1.Controls.Add(Me.chkEye)
        Me.Panel1.Controls.Add(Me.chkHSogoen)
        Me.Panel1.Controls.Add(Me.chkJgSogoen)
        Me.Panel1.Controls.Add(Me.chkBSogoen)
        Me.Panel1.Controls.Add(Me.chkSogoen)
        Me.Panel1.Controls.Add(Me.chkGnroJindan)
        Me.Panel1.Controls.Add(Me.chkJangJindan)
        Me.Panel1.Controls.Add(Me.chkHilban)
        Me.Panel1.Controls.Add(Me.chkJang)
        Me.Panel1.Controls.Add(Me.chkSamang)
        Me.Panel1.Controls.Add(Me.chkByongsa)
        Me.Panel1.Controls.Add(Me.chkSanghei)
        Me.Panel1.Controls.Add(Me.chkEngJindan)
        Me.Panel1.Controls.Add(Me.chkIlban)
        Me.Panel1.Controls.Add(Me.chkAll)
        Me.Panel1.Location = New System.Drawing.Point(3, 64)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(607, 327)
        Me.Panel1.TabIndex = 39
        '
        'chkAddConv
        '
        Me.chkAddConv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAddConv.Location = New System.Drawing.Point(507, 5)
        Me.chkAddConv.Name = "chkAddConv"
        Me.chkAddConv.Size = New System.Drawing.Size(84, 23)
        Me.chkAddConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkAddConv.TabIndex = 121
        Me.chkAddConv.Text = "추가변환"
        Me.chkAddConv.TextColor = System.Drawing.Color.Red
        '
        'chkCovidPCR
        '
        Me.chkCovidPCR.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCovidPCR.Location = New System.Drawing.Point(463, 261)
        Me.chkCovidPCR.Name = "chkCovidPCR"
        Me.chkCovidPCR.Size = New System.Drawing.Size(128, 34)
        Me.chkCovidPCR.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCovidPCR.TabIndex = 119
        Me.chkCovidPCR.Text = "코로나19" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "PCR검사확인서"
        '
        'chkCovidsinsok
        '
        Me.chkCovidsinsok.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCovidsinsok.Location = New System.Drawing.Point(463, 224)
        Me.chkCovidsinsok.Name = "chkCovidsinsok"
        Me.chkCovidsinsok.Size = New System.Drawing.Size(128, 31)
        Me.chkCovidsinsok.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCovidsinsok.TabIndex = 118
        Me.chkCovidsinsok.Text = "코로나19신속항원" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "검사확인서"
        '
        'chkyyRequest
        '
        Me.chkyyRequest.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkyyRequest.Location = New System.Drawing.Point(463, 80)
        Me.chkyyRequest.Name = "chkyyRequest"
        Me.chkyyRequest.Size = New System.Drawing.Size(110, 25)
        Me.chkyyRequest.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkyyRequest.TabIndex = 117
        Me.chkyyRequest.Text = "요양급여의뢰서"
        '
        'txtSelChart
        '
        Me.txtSelChart.Border.Class = "TextBoxBorder"
        Me.txtSelChart.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtSelChart.Location = New System.Drawing.Point(336, 7)
        Me.txtSelChart.Name = "txtSelChart"
        Me.txtSelChart.PreventEnterBeep = True
        Me.txtSelChart.Size = New System.Drawing.Size(102, 21)
        Me.txtSelChart.TabIndex = 116
        Me.txtSelChart.WatermarkText = "특정차트재변환"
        '
        'chkReConv
        '
        Me.chkReConv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkReConv.Location = New System.Drawing.Point(444, 5)
        Me.chkReConv.Name = "chkReConv"
        Me.chkReConv.Size = New System.Drawing.Size(70, 23)
        Me.chkReConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkReConv.TabIndex = 115
        Me.chkReConv.Text = "재변환"
        Me.chkReConv.TextColor = System.Drawing.Color.Red
        '
        'chkRecruit
        '
        Me.chkRecruit.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkRecruit.Location = New System.Drawing.Point(463, 193)
        Me.chkRecruit.Name = "chkRecruit"
        Me.chkRecruit.Size = New System.Drawing.Size(112, 25)
        Me.chkRecruit.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkRecruit.TabIndex = 114
        Me.chkRecruit.Text = "일반채용신검"
        '
        'chkAdopt
        '
        Me.chkAdopt.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAdopt.Location = New System.Drawing.Point(463, 170)
        Me.chkAdopt.Name = "chkAdopt"
        Me.chkAdopt.Size = New System.Drawing.Size(112, 25)
        Me.chkAdopt.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkAdopt.TabIndex = 113
        Me.chkAdopt.Text = "공무원채용신검"
        '
        'chkIlsuOrder
        '
        Me.chkIlsuOrder.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkIlsuOrder.Location = New System.Drawing.Point(463, 147)
        Me.chkIlsuOrder.Name = "chkIlsuOrder"
        Me.chkIlsuOrder.Size = New System.Drawing.Size(112, 25)
        Me.chkIlsuOrder.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkIlsuOrder.TabIndex = 112
        Me.chkIlsuOrder.Text = "의급연장신청서"
        '
        'chkUrClient
        '
        Me.chkUrClient.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkUrClient.Location = New System.Drawing.Point(463, 57)
        Me.chkUrClient.Name = "chkUrClient"
        Me.chkUrClient.Size = New System.Drawing.Size(110, 25)
        Me.chkUrClient.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkUrClient.TabIndex = 111
        Me.chkUrClient.Text = "의료급여의뢰서"
        '
        'chkRequest
        '
        Me.chkRequest.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkRequest.Location = New System.Drawing.Point(463, 34)
        Me.chkRequest.Name = "chkRequest"
        Me.chkRequest.Size = New System.Drawing.Size(110, 25)
        Me.chkRequest.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkRequest.TabIndex = 110
        Me.chkRequest.Text = "진료의뢰서"
        '
        'chkSasan
        '
        Me.chkSasan.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSasan.Location = New System.Drawing.Point(302, 216)
        Me.chkSasan.Name = "chkSasan"
        Me.chkSasan.Size = New System.Drawing.Size(135, 25)
        Me.chkSasan.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSasan.TabIndex = 109
        Me.chkSasan.Text = "사산(사태)증명서"
        '
        'chkJangsu
        '
        Me.chkJangsu.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkJangsu.Location = New System.Drawing.Point(302, 193)
        Me.chkJangsu.Name = "chkJangsu"
        Me.chkJangsu.Size = New System.Drawing.Size(135, 25)
        Me.chkJangsu.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkJangsu.TabIndex = 108
        Me.chkJangsu.Text = "장애인증명서"
        '
        'chkEngBorn
        '
        Me.chkEngBorn.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkEngBorn.Location = New System.Drawing.Point(302, 170)
        Me.chkEngBorn.Name = "chkEngBorn"
        Me.chkEngBorn.Size = New System.Drawing.Size(135, 25)
        Me.chkEngBorn.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkEngBorn.TabIndex = 107
        Me.chkEngBorn.Text = "영문출생증명서"
        '
        'chkBorn
        '
        Me.chkBorn.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkBorn.Location = New System.Drawing.Point(302, 147)
        Me.chkBorn.Name = "chkBorn"
        Me.chkBorn.Size = New System.Drawing.Size(135, 25)
        Me.chkBorn.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkBorn.TabIndex = 106
        Me.chkBorn.Text = "출생증명서"
        '
        'chkSusul
        '
        Me.chkSusul.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSusul.Location = New System.Drawing.Point(302, 103)
        Me.chkSusul.Name = "chkSusul"
        Me.chkSusul.Size = New System.Drawing.Size(135, 25)
        Me.chkSusul.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSusul.TabIndex = 105
        Me.chkSusul.Text = "수술확인서"
        '
        'chkTongWhakin
        '
        Me.chkTongWhakin.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkTongWhakin.Location = New System.Drawing.Point(302, 80)
        Me.chkTongWhakin.Name = "chkTongWhakin"
        Me.chkTongWhakin.Size = New System.Drawing.Size(135, 25)
        Me.chkTongWhakin.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkTongWhakin.TabIndex = 104
        Me.chkTongWhakin.Text = "통원확인서"
        '
        'chkJinWhakin
        '
        Me.chkJinWhakin.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkJinWhakin.Location = New System.Drawing.Point(302, 57)
        Me.chkJinWhakin.Name = "chkJinWhakin"
        Me.chkJinWhakin.Size = New System.Drawing.Size(135, 25)
        Me.chkJinWhakin.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkJinWhakin.TabIndex = 103
        Me.chkJinWhakin.Text = "진료확인서"
        '
        'chkIbWhakin
        '
        Me.chkIbWhakin.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkIbWhakin.Location = New System.Drawing.Point(302, 34)
        Me.chkIbWhakin.Name = "chkIbWhakin"
        Me.chkIbWhakin.Size = New System.Drawing.Size(135, 25)
        Me.chkIbWhakin.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkIbWhakin.TabIndex = 102
        Me.chkIbWhakin.Text = "입원확인서"
        '
        'chkSo
        '
        Me.chkSo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSo.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkSo.Location = New System.Drawing.Point(150, 5)
        Me.chkSo.Name = "chkSo"
        Me.chkSo.Size = New System.Drawing.Size(135, 25)
        Me.chkSo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSo.TabIndex = 101
        Me.chkSo.Text = "약속코드"
        '
        'chkSigagSogoen
        '
        Me.chkSigagSogoen.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSigagSogoen.Location = New System.Drawing.Point(150, 147)
        Me.chkSigagSogoen.Name = "chkSigagSogoen"
        Me.chkSigagSogoen.Size = New System.Drawing.Size(135, 25)
        Me.chkSigagSogoen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSigagSogoen.TabIndex = 100
        Me.chkSigagSogoen.Text = "시각장애소견서"
        '
        'chkEye
        '
        Me.chkEye.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkEye.Location = New System.Drawing.Point(150, 126)
        Me.chkEye.Name = "chkEye"
        Me.chkEye.Size = New System.Drawing.Size(135, 25)
        Me.chkEye.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkEye.TabIndex = 99
        Me.chkEye.Text = "안저소견서"
        '
        'chkHSogoen
        '
        Me.chkHSogoen.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkHSogoen.Location = New System.Drawing.Point(150, 103)
        Me.chkHSogoen.Name = "chkHSogoen"
        Me.chkHSogoen.Size = New System.Drawing.Size(135, 25)
        Me.chkHSogoen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkHSogoen.TabIndex = 98
        Me.chkHSogoen.Text = "비급여(첩약)소견서"
        '
        'chkJgSogoen
        '
        Me.chkJgSogoen.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkJgSogoen.Location = New System.Drawing.Point(150, 80)
        Me.chkJgSogoen.Name = "chkJgSogoen"
        Me.chkJgSogoen.Size = New System.Drawing.Size(135, 25)
        Me.chkJgSogoen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkJgSogoen.TabIndex = 97
        Me.chkJgSogoen.Text = "장기요양소견서"
        '
        'chkBSogoen
        '
        Me.chkBSogoen.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkBSogoen.Location = New System.Drawing.Point(150, 57)
        Me.chkBSogoen.Name = "chkBSogoen"
        Me.chkBSogoen.Size = New System.Drawing.Size(135, 25)
        Me.chkBSogoen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkBSogoen.TabIndex = 96
        Me.chkBSogoen.Text = "방사선소견서"
        '
        'chkSogoen
        '
        Me.chkSogoen.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSogoen.Location = New System.Drawing.Point(150, 34)
        Me.chkSogoen.Name = "chkSogoen"
        Me.chkSogoen.Size = New System.Drawing.Size(135, 25)
        Me.chkSogoen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSogoen.TabIndex = 95
        Me.chkSogoen.Text = "진료소견서"
        '
        'chkGnroJindan
        '
        Me.chkGnroJindan.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkGnroJindan.Location = New System.Drawing.Point(10, 216)
        Me.chkGnroJindan.Name = "chkGnroJindan"
        Me.chkGnroJindan.Size = New System.Drawing.Size(135, 25)
        Me.chkGnroJindan.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkGnroJindan.TabIndex = 83
        Me.chkGnroJindan.Text = "근로능력평가진단서"
        '
        'chkJangJindan
        '
        Me.chkJangJindan.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkJangJindan.Location = New System.Drawing.Point(10, 193)
        Me.chkJangJindan.Name = "chkJangJindan"
        Me.chkJangJindan.Size = New System.Drawing.Size(135, 25)
        Me.chkJangJindan.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkJangJindan.TabIndex = 82
        Me.chkJangJindan.Text = "장애진단서"
        '
        'chkHilban
        '
        Me.chkHilban.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkHilban.Location = New System.Drawing.Point(10, 170)
        Me.chkHilban.Name = "chkHilban"
        Me.chkHilban.Size = New System.Drawing.Size(135, 25)
        Me.chkHilban.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkHilban.TabIndex = 81
        Me.chkHilban.Text = "건강진단서"
        '
        'chkJang
        '
        Me.chkJang.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkJang.Location = New System.Drawing.Point(10, 147)
        Me.chkJang.Name = "chkJang"
        Me.chkJang.Size = New System.Drawing.Size(135, 25)
        Me.chkJang.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkJang.TabIndex = 80
        Me.chkJang.Text = "후유장애진단서"
        '
        'chkSamang
        '
        Me.chkSamang.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSamang.Location = New System.Drawing.Point(10, 126)
        Me.chkSamang.Name = "chkSamang"
        Me.chkSamang.Size = New System.Drawing.Size(135, 25)
        Me.chkSamang.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSamang.TabIndex = 79
        Me.chkSamang.Text = "사망진단서"
        '
        'chkByongsa
        '
        Me.chkByongsa.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkByongsa.Location = New System.Drawing.Point(10, 103)
        Me.chkByongsa.Name = "chkByongsa"
        Me.chkByongsa.Size = New System.Drawing.Size(135, 25)
        Me.chkByongsa.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkByongsa.TabIndex = 78
        Me.chkByongsa.Text = "병사용진단서"
        '
        'chkSanghei
        '
        Me.chkSanghei.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkSanghei.Location = New System.Drawing.Point(10, 80)
        Me.chkSanghei.Name = "chkSanghei"
        Me.chkSanghei.Size = New System.Drawing.Size(135, 25)
        Me.chkSanghei.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkSanghei.TabIndex = 77
        Me.chkSanghei.Text = "상해진단서"
        '
        'chkEngJindan
        '
        Me.chkEngJindan.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkEngJindan.Location = New System.Drawing.Point(10, 57)
        Me.chkEngJindan.Name = "chkEngJindan"
        Me.chkEngJindan.Size = New System.Drawing.Size(135, 25)
        Me.chkEngJindan.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkEngJindan.TabIndex = 76
        Me.chkEngJindan.Text = "영문진단서"
        '
        'chkIlban
        '
        Me.chkIlban.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkIlban.Location = New System.Drawing.Point(10, 34)
        Me.chkIlban.Name = "chkIlban"
        Me.chkIlban.Size = New System.Drawing.Size(135, 25)
        Me.chkIlban.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkIlban.TabIndex = 75
        Me.chkIlban.Text = "일반진단서"
        '
        'chkAll
        '
        Me.chkAll.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAll.Checked = True
        Me.chkAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAll.CheckValue = "Y"
        Me.chkAll.Font = New System.Drawing.Font("굴림", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkAll.Location = New System.Drawing.Point(10, 5)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(100, 23)
        Me.chkAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkAll.TabIndex = 74
        Me.chkAll.Text = "전 체"
        '
        'chkTerm
        '
        Me.chkTerm.BackColor = System.Drawing.Color.Transparent
        Me.chkTerm.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkTerm.Location = New System.Drawing.Point(20, 5)
        Me.chkTerm.Name = "chkTerm"
        Me.chkTerm.Size = New System.Drawing.Size(75, 23)
        Me.chkTerm.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkTerm.TabIndex = 38
        Me.chkTerm.Text = "기간 체크"
        '
        'grpTerm
        '
        Me.grpTerm.CanvasColor = System.Drawing.SystemColors.Control
        Me.grpTerm.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.grpTerm.Controls.Add(Me.LabelX2)
        Me.grpTerm.Controls.Add(Me.EndDate)
        Me.grpTerm.Controls.Add(Me.LabelX1)
        Me.grpTerm.Controls.Add(Me.StartDate)
        Me.grpTerm.DisabledBackColor = System.Drawing.Color.Empty
        Me.grpTerm.Enabled = False
        Me.grpTerm.Location = New System.Drawing.Point(5, 16)
        Me.grpTerm.Name = "grpTerm"
        Me.grpTerm.Size = New System.Drawing.Size(605, 42)
        Me.grpTerm.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.grpTerm.Style.BackColorGradientAngle = 90
        Me.grpTerm.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.grpTerm.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpTerm.Style.BorderBottomWidth = 1
        Me.grpTerm.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.grpTerm.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpTerm.Style.BorderLeftWidth = 1
        Me.grpTerm.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpTerm.Style.BorderRightWidth = 1
        Me.grpTerm.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpTerm.Style.BorderTopWidth = 1
        Me.grpTerm.Style.CornerDiameter = 4
        Me.grpTerm.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.grpTerm.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.grpTerm.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.grpTerm.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.grpTerm.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpTerm.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpTerm.TabIndex = 36
        '
        'LabelX2
        '
        Me.LabelX2.BackColor = System.Drawing.Color.Transparent
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Font = New System.Drawing.Font("돋움", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.LabelX2.Location = New System.Drawing.Point(377, 3)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(75, 22)
        Me.LabelX2.TabIndex = 3
        Me.LabelX2.Text = "종료일자"
        Me.LabelX2.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'EndDate
        '
        Me.EndDate.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.EndDate.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EndDate.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        Me.EndDate.ButtonDropDown.Visible = True
        Me.EndDate.Font = New System.Drawing.Font("돋움", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.EndDate.IsPopupCalendarOpen = False
        Me.EndDate.Location = New System.Drawing.Point(458, 3)
        Me.EndDate.MaxDate = New Date(9999, 12, 31, 0, 0, 0, 0)
        Me.EndDate.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EndDate.MonthCalendar.CalendarDimensions = New System.Drawing.Size(1, 1)
        Me.EndDate.MonthCalendar.ClearButtonVisible = True
        Me.EndDate.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.EndDate.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.EndDate.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.EndDate.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.EndDate.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.EndDate.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.EndDate.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EndDate.MonthCalendar.DisplayMonth = New Date(2016, 10, 1, 0, 0, 0, 0)
        Me.EndDate.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.EndDate.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.EndDate.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.EndDate.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EndDate.MonthCalendar.TodayButtonVisible = True
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(128, 22)
        Me.EndDate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EndDate.TabIndex = 2
        Me.EndDate.Value = New Date(2016, 10, 10, 16, 18, 3, 0)
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Font = New System.Drawing.Font("돋움", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.LabelX1.Location = New System.Drawing.Point(115, 3)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(75, 22)
        Me.LabelX1.TabIndex = 1
        Me.LabelX1.Text = "시작일자"
        Me.LabelX1.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'StartDate
        '
        Me.StartDate.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.StartDate.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartDate.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        Me.StartDate.ButtonDropDown.Visible = True
        Me.StartDate.Font = New System.Drawing.Font("돋움", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.StartDate.IsPopupCalendarOpen = False
        Me.StartDate.Location = New System.Drawing.Point(196, 3)
        Me.StartDate.MaxDate = New Date(9999, 12, 31, 0, 0, 0, 0)
        Me.StartDate.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartDate.MonthCalendar.CalendarDimensions = New System.Drawing.Size(1, 1)
        Me.StartDate.MonthCalendar.ClearButtonVisible = True
        Me.StartDate.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.StartDate.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.StartDate.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.StartDate.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StartDate.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.StartDate.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.StartDate.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartDate.MonthCalendar.DisplayMonth = New Date(2016, 10, 1, 0, 0, 0, 0)
        Me.StartDate.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.StartDate.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.StartDate.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.StartDate.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartDate.MonthCalendar.TodayButtonVisible = True
        Me.StartDate.Name = "StartDate"
        Me.StartDate.Size = New System.Drawing.Size(128, 22)
        Me.StartDate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.StartDate.TabIndex = 0
        Me.StartDate.Value = New Date(2016, 10, 10, 16, 18, 3, 0)
        '
        'SuperTabItem2
        '
        Me.SuperTabItem2.AttachedControl = Me.SuperTabControlPanel2
        Me.SuperTabItem2.GlobalItem = False
        Me.SuperTabItem2.Name = "SuperTabItem2"
        Me.SuperTabItem2.Text = "제증명"
        '
        'frmConv
        '
        Me.ClientSize = New System.Drawing.Size(831, 526)
        Me.Controls.Add(Me.sTabConv)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Bar)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(2500, 1500)
        Me.Name = "frmConv"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "talneTro 기본변환"
        Me.Panel3.ResumeLayout(False)
        CType(Me.sTabConv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sTabConv.ResumeLayout(False)
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.SuperTabControlPanel1.PerformLayout()
        CType(Me.sprFormList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprFormList_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.imgForm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprAttribute, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprAttribute_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprForm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprForm_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel2.ResumeLayout(False)
        Me.SuperTabControlPanel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.grpTerm.ResumeLayout(False)
        CType(Me.EndDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StartDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
