Partial Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlCenter = New DevComponents.DotNetBar.PanelEx()
        Me.txtChar = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.chkCharChart = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.GroupPanel2 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.optLongterm = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optMedical = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optLocal = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.tabConv = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel5 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.sprExcel = New FarPoint.Win.Spread.FpSpread()
        Me.sprExcel_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.cmdNhicConv = New DevComponents.DotNetBar.ButtonX()
        Me.cmdExFile = New DevComponents.DotNetBar.ButtonX()
        Me.txtExFile = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.SuperTabItem5 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.chkChartNotReConv = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkMcDelete = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.grpCopy = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.chkCopy9 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCopy1 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCopy8 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCopy2 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCopy7 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCopy3 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCopy6 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCopy4 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkCopy5 = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cmdConv9 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv10 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv8 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv7 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv6 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv5 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv4 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv3 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv2 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv1 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdCopy = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.cmdIDir = New DevComponents.DotNetBar.ButtonX()
        Me.txtIDir = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX()
        Me.btnFormConv = New DevComponents.DotNetBar.ButtonX()
        Me.btnFormCopy = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTabItem3 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel4 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem4 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.chkYewe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.grpWeibgu = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.optAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optWe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optIb = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkDel = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkNotAuto = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cmdJinryoConv = New DevComponents.DotNetBar.ButtonX()
        Me.cmdJinryoCopy = New DevComponents.DotNetBar.ButtonX()
        Me.dtpEymd = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.dtpSymd = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.cmbSaup = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.SuperTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        Me.chkIlyun = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cmdUDir = New DevComponents.DotNetBar.ButtonX()
        Me.txtUDir = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.pnlTop = New DevComponents.DotNetBar.PanelEx()
        Me.rlabelTitle = New DevComponents.DotNetBar.Controls.ReflectionLabel()
        Me.fbdlgConv = New System.Windows.Forms.FolderBrowserDialog()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.pnlCenter.SuspendLayout()
        Me.GroupPanel2.SuspendLayout()
        CType(Me.tabConv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabConv.SuspendLayout()
        Me.SuperTabControlPanel5.SuspendLayout()
        CType(Me.sprExcel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprExcel_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel1.SuspendLayout()
        Me.grpCopy.SuspendLayout()
        Me.SuperTabControlPanel3.SuspendLayout()
        Me.SuperTabControlPanel2.SuspendLayout()
        Me.grpWeibgu.SuspendLayout()
        CType(Me.dtpEymd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpSymd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        'pnlCenter
        Me.pnlCenter.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlCenter.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlCenter.Controls.Add(Me.txtChar)
        Me.pnlCenter.Controls.Add(Me.LabelX6)
        Me.pnlCenter.Controls.Add(Me.chkCharChart)
        Me.pnlCenter.Controls.Add(Me.GroupPanel2)
        Me.pnlCenter.Controls.Add(Me.tabConv)
        Me.pnlCenter.Controls.Add(Me.chkIlyun)
        Me.pnlCenter.Controls.Add(Me.cmdUDir)
        Me.pnlCenter.Controls.Add(Me.txtUDir)
        Me.pnlCenter.Controls.Add(Me.LabelX1)
        Me.pnlCenter.DisabledBackColor = System.Drawing.Color.Empty
        Me.pnlCenter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCenter.Location = New System.Drawing.Point(0, 44)
        Me.pnlCenter.Name = "pnlCenter"
        Me.pnlCenter.Size = New System.Drawing.Size(653, 492)
        Me.pnlCenter.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlCenter.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlCenter.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlCenter.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlCenter.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlCenter.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlCenter.Style.GradientAngle = 90
        Me.pnlCenter.TabIndex = 7
        'txtChar
        Me.txtChar.Border.Class = "TextBoxBorder"
        Me.txtChar.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtChar.ForeColor = System.Drawing.Color.Red
        Me.txtChar.Location = New System.Drawing.Point(377, 41)
        Me.txtChar.MaxLength = 1
        Me.txtChar.Name = "txtChar"
        Me.txtChar.PreventEnterBeep = True
        Me.txtChar.Size = New System.Drawing.Size(20, 21)
        Me.txtChar.TabIndex = 14
        Me.txtChar.Text = "/"
        'LabelX6
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX6.ForeColor = System.Drawing.Color.Red
        Me.LabelX6.Location = New System.Drawing.Point(307, 43)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(68, 15)
        Me.LabelX6.TabIndex = 13
        Me.LabelX6.Text = "치환할문자"
        Me.LabelX6.TextAlignment = System.Drawing.StringAlignment.Far
        'chkCharChart
        Me.chkCharChart.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCharChart.Location = New System.Drawing.Point(19, 44)
        Me.chkCharChart.Name = "chkCharChart"
        Me.chkCharChart.Size = New System.Drawing.Size(102, 16)
        Me.chkCharChart.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCharChart.TabIndex = 7
        Me.chkCharChart.Text = "문자차트번호"
        Me.chkCharChart.TextColor = System.Drawing.Color.RoyalBlue
        Me.chkCharChart.Visible = False
        'GroupPanel2
        Me.GroupPanel2.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel2.Controls.Add(Me.optLongterm)
        Me.GroupPanel2.Controls.Add(Me.optMedical)
        Me.GroupPanel2.Controls.Add(Me.optLocal)
        Me.GroupPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel2.Location = New System.Drawing.Point(441, 37)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Size = New System.Drawing.Size(198, 29)
        Me.GroupPanel2.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.GroupPanel2.Style.BackColorGradientAngle = 90
        Me.GroupPanel2.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.GroupPanel2.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderBottomWidth = 1
        Me.GroupPanel2.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel2.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderLeftWidth = 1
        Me.GroupPanel2.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderRightWidth = 1
        Me.GroupPanel2.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel2.Style.BorderTopWidth = 1
        Me.GroupPanel2.Style.CornerDiameter = 4
        Me.GroupPanel2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel2.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.GroupPanel2.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel2.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.GroupPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel2.TabIndex = 6
        'optLongterm
        Me.optLongterm.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optLongterm.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optLongterm.Location = New System.Drawing.Point(116, 3)
        Me.optLongterm.Name = "optLongterm"
        Me.optLongterm.Size = New System.Drawing.Size(72, 16)
        Me.optLongterm.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optLongterm.TabIndex = 6
        Me.optLongterm.Text = "요양병원"
        Me.optLongterm.TextColor = System.Drawing.Color.Black
        'optMedical
        Me.optMedical.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optMedical.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optMedical.Checked = True
        Me.optMedical.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optMedical.CheckValue = "Y"
        Me.optMedical.Location = New System.Drawing.Point(63, 3)
        Me.optMedical.Name = "optMedical"
        Me.optMedical.Size = New System.Drawing.Size(52, 16)
        Me.optMedical.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optMedical.TabIndex = 5
        Me.optMedical.Text = "병원"
        Me.optMedical.TextColor = System.Drawing.Color.Black
        'optLocal
        Me.optLocal.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optLocal.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optLocal.Location = New System.Drawing.Point(7, 3)
        Me.optLocal.Name = "optLocal"
        Me.optLocal.Size = New System.Drawing.Size(58, 16)
        Me.optLocal.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optLocal.TabIndex = 4
        Me.optLocal.Text = "의원"
        Me.optLocal.TextColor = System.Drawing.Color.Black
        'tabConv
        Me.tabConv.ControlBox.CloseBox.Name = ""
        Me.tabConv.ControlBox.MenuBox.Name = ""
        Me.tabConv.ControlBox.Name = ""
        Me.tabConv.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabConv.ControlBox.MenuBox, Me.tabConv.ControlBox.CloseBox})
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel5)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel1)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel4)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel3)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel2)
        Me.tabConv.Location = New System.Drawing.Point(5, 72)
        Me.tabConv.Name = "tabConv"
        Me.tabConv.ReorderTabsEnabled = True
        Me.tabConv.SelectedTabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tabConv.SelectedTabIndex = 0
        Me.tabConv.Size = New System.Drawing.Size(643, 416)
        Me.tabConv.TabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.tabConv.TabIndex = 5
        Me.tabConv.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1, Me.SuperTabItem2, Me.SuperTabItem3, Me.SuperTabItem4, Me.SuperTabItem5})
        Me.tabConv.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        'SuperTabControlPanel5
        Me.SuperTabControlPanel5.Controls.Add(Me.sprExcel)
        Me.SuperTabControlPanel5.Controls.Add(Me.cmdNhicConv)
        Me.SuperTabControlPanel5.Controls.Add(Me.cmdExFile)
        Me.SuperTabControlPanel5.Controls.Add(Me.txtExFile)
        Me.SuperTabControlPanel5.Controls.Add(Me.LabelX8)
        Me.SuperTabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel5.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel5.Name = "SuperTabControlPanel5"
        Me.SuperTabControlPanel5.Size = New System.Drawing.Size(643, 390)
        Me.SuperTabControlPanel5.TabIndex = 0
        Me.SuperTabControlPanel5.TabItem = Me.SuperTabItem5
        'sprExcel
        Me.sprExcel.AccessibleDescription = ""
        Me.sprExcel.Location = New System.Drawing.Point(28, 156)
        Me.sprExcel.Name = "sprExcel"
        Me.sprExcel.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprExcel_Sheet1})
        Me.sprExcel.Size = New System.Drawing.Size(597, 204)
        Me.sprExcel.TabIndex = 24
        Me.sprExcel.Visible = False
        'sprExcel_Sheet1
        Me.sprExcel_Sheet1.Reset()
        Me.sprExcel_Sheet1.SheetName = "Sheet1"
        Me.sprExcel_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.sprExcel_Sheet1.ColumnFooterSheetCornerStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprExcel_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.sprExcel_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerFooterDefaultEnhanced"
        Me.sprExcel_Sheet1.ColumnFooterSheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprExcel_Sheet1.FilterBarHeaderStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
        Me.sprExcel_Sheet1.FilterBarHeaderStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.sprExcel_Sheet1.FilterBarHeaderStyle.Parent = "RowHeaderDefaultEnhanced"
        Me.sprExcel_Sheet1.FilterBarHeaderStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
        Me.sprExcel_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        'cmdNhicConv
        Me.cmdNhicConv.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdNhicConv.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdNhicConv.Location = New System.Drawing.Point(254, 102)
        Me.cmdNhicConv.Name = "cmdNhicConv"
        Me.cmdNhicConv.Size = New System.Drawing.Size(145, 37)
        Me.cmdNhicConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdNhicConv.Symbol = ChrW(&HF01D)
        Me.cmdNhicConv.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdNhicConv.TabIndex = 23
        Me.cmdNhicConv.Text = "진료확인번호변환"
        Me.cmdNhicConv.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdExFile
        Me.cmdExFile.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdExFile.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdExFile.Location = New System.Drawing.Point(575, 55)
        Me.cmdExFile.Name = "cmdExFile"
        Me.cmdExFile.Size = New System.Drawing.Size(31, 19)
        Me.cmdExFile.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdExFile.Symbol = ChrW(&HF016)
        Me.cmdExFile.SymbolSize = 11.0!
        Me.cmdExFile.TabIndex = 22
        'txtExFile
        Me.txtExFile.Border.Class = "TextBoxBorder"
        Me.txtExFile.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtExFile.Location = New System.Drawing.Point(153, 53)
        Me.txtExFile.Name = "txtExFile"
        Me.txtExFile.PreventEnterBeep = True
        Me.txtExFile.Size = New System.Drawing.Size(418, 21)
        Me.txtExFile.TabIndex = 21
        'LabelX8
        Me.LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX8.Location = New System.Drawing.Point(29, 51)
        Me.LabelX8.Name = "LabelX8"
        Me.LabelX8.Size = New System.Drawing.Size(121, 23)
        Me.LabelX8.TabIndex = 20
        Me.LabelX8.Text = "파일명"
        Me.LabelX8.TextAlignment = System.Drawing.StringAlignment.Far
        'SuperTabItem5
        Me.SuperTabItem5.AttachedControl = Me.SuperTabControlPanel5
        Me.SuperTabItem5.GlobalItem = False
        Me.SuperTabItem5.Name = "SuperTabItem5"
        Me.SuperTabItem5.Text = "진료확인번호"
        'SuperTabControlPanel1
        Me.SuperTabControlPanel1.Controls.Add(Me.chkChartNotReConv)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkMcDelete)
        Me.SuperTabControlPanel1.Controls.Add(Me.chkAll)
        Me.SuperTabControlPanel1.Controls.Add(Me.grpCopy)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv9)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv10)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv8)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv7)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv6)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv5)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv4)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv3)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv2)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv1)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdCopy)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(643, 390)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.SuperTabItem1
        'chkChartNotReConv
        Me.chkChartNotReConv.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkChartNotReConv.Font = New System.Drawing.Font("굴림", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkChartNotReConv.Location = New System.Drawing.Point(229, 135)
        Me.chkChartNotReConv.Name = "chkChartNotReConv"
        Me.chkChartNotReConv.Size = New System.Drawing.Size(98, 31)
        Me.chkChartNotReConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkChartNotReConv.TabIndex = 18
        Me.chkChartNotReConv.Text = "차트번호존재시재변환안함"
        Me.chkChartNotReConv.TextColor = System.Drawing.Color.Crimson
        'chkMcDelete
        Me.chkMcDelete.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkMcDelete.Font = New System.Drawing.Font("굴림", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkMcDelete.Location = New System.Drawing.Point(440, 173)
        Me.chkMcDelete.Name = "chkMcDelete"
        Me.chkMcDelete.Size = New System.Drawing.Size(80, 30)
        Me.chkMcDelete.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkMcDelete.TabIndex = 17
        Me.chkMcDelete.Text = "묶은삭제후 변환"
        Me.chkMcDelete.TextColor = System.Drawing.Color.Crimson
        'chkAll
        Me.chkAll.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkAll.Checked = True
        Me.chkAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAll.CheckValue = "Y"
        Me.chkAll.Location = New System.Drawing.Point(125, 12)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(51, 18)
        Me.chkAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkAll.TabIndex = 4
        Me.chkAll.Text = "전체"
        Me.chkAll.TextColor = System.Drawing.Color.RoyalBlue
        'grpCopy
        Me.grpCopy.CanvasColor = System.Drawing.SystemColors.Control
        Me.grpCopy.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.grpCopy.Controls.Add(Me.chkCopy9)
        Me.grpCopy.Controls.Add(Me.chkCopy1)
        Me.grpCopy.Controls.Add(Me.chkCopy8)
        Me.grpCopy.Controls.Add(Me.chkCopy2)
        Me.grpCopy.Controls.Add(Me.chkCopy7)
        Me.grpCopy.Controls.Add(Me.chkCopy3)
        Me.grpCopy.Controls.Add(Me.chkCopy6)
        Me.grpCopy.Controls.Add(Me.chkCopy4)
        Me.grpCopy.Controls.Add(Me.chkCopy5)
        Me.grpCopy.DisabledBackColor = System.Drawing.Color.Empty
        Me.grpCopy.Location = New System.Drawing.Point(121, 21)
        Me.grpCopy.Name = "grpCopy"
        Me.grpCopy.Size = New System.Drawing.Size(334, 101)
        Me.grpCopy.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.grpCopy.Style.BackColorGradientAngle = 90
        Me.grpCopy.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.grpCopy.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpCopy.Style.BorderBottomWidth = 1
        Me.grpCopy.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.grpCopy.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpCopy.Style.BorderLeftWidth = 1
        Me.grpCopy.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpCopy.Style.BorderRightWidth = 1
        Me.grpCopy.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpCopy.Style.BorderTopWidth = 1
        Me.grpCopy.Style.CornerDiameter = 4
        Me.grpCopy.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.grpCopy.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.grpCopy.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.grpCopy.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.grpCopy.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpCopy.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpCopy.TabIndex = 16
        'chkCopy9
        Me.chkCopy9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy9.Location = New System.Drawing.Point(13, 73)
        Me.chkCopy9.Name = "chkCopy9"
        Me.chkCopy9.Size = New System.Drawing.Size(89, 18)
        Me.chkCopy9.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy9.TabIndex = 13
        Me.chkCopy9.Text = "환자평가표"
        Me.chkCopy9.TextColor = System.Drawing.Color.RoyalBlue
        'chkCopy1
        Me.chkCopy1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy1.Location = New System.Drawing.Point(13, 11)
        Me.chkCopy1.Name = "chkCopy1"
        Me.chkCopy1.Size = New System.Drawing.Size(85, 18)
        Me.chkCopy1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy1.TabIndex = 5
        Me.chkCopy1.Text = "병원정보"
        Me.chkCopy1.TextColor = System.Drawing.Color.RoyalBlue
        'chkCopy8
        Me.chkCopy8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy8.Location = New System.Drawing.Point(239, 53)
        Me.chkCopy8.Name = "chkCopy8"
        Me.chkCopy8.Size = New System.Drawing.Size(78, 18)
        Me.chkCopy8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy8.TabIndex = 12
        Me.chkCopy8.Text = "용법"
        Me.chkCopy8.TextColor = System.Drawing.Color.RoyalBlue
        'chkCopy2
        Me.chkCopy2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy2.Location = New System.Drawing.Point(109, 11)
        Me.chkCopy2.Name = "chkCopy2"
        Me.chkCopy2.Size = New System.Drawing.Size(124, 18)
        Me.chkCopy2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy2.TabIndex = 6
        Me.chkCopy2.Text = "의사정보"
        Me.chkCopy2.TextColor = System.Drawing.Color.RoyalBlue
        'chkCopy7
        Me.chkCopy7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy7.Location = New System.Drawing.Point(109, 53)
        Me.chkCopy7.Name = "chkCopy7"
        Me.chkCopy7.Size = New System.Drawing.Size(124, 18)
        Me.chkCopy7.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy7.TabIndex = 11
        Me.chkCopy7.Text = "묶음자료"
        Me.chkCopy7.TextColor = System.Drawing.Color.RoyalBlue
        'chkCopy3
        Me.chkCopy3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy3.Location = New System.Drawing.Point(13, 32)
        Me.chkCopy3.Name = "chkCopy3"
        Me.chkCopy3.Size = New System.Drawing.Size(86, 18)
        Me.chkCopy3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy3.TabIndex = 7
        Me.chkCopy3.Text = "인적사항"
        Me.chkCopy3.TextColor = System.Drawing.Color.RoyalBlue
        'chkCopy6
        Me.chkCopy6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy6.Location = New System.Drawing.Point(13, 53)
        Me.chkCopy6.Name = "chkCopy6"
        Me.chkCopy6.Size = New System.Drawing.Size(87, 18)
        Me.chkCopy6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy6.TabIndex = 10
        Me.chkCopy6.Text = "약수가"
        Me.chkCopy6.TextColor = System.Drawing.Color.RoyalBlue
        'chkCopy4
        Me.chkCopy4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy4.Location = New System.Drawing.Point(109, 32)
        Me.chkCopy4.Name = "chkCopy4"
        Me.chkCopy4.Size = New System.Drawing.Size(124, 18)
        Me.chkCopy4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy4.TabIndex = 8
        Me.chkCopy4.Text = "인적사항(복호화)"
        Me.chkCopy4.TextColor = System.Drawing.Color.RoyalBlue
        'chkCopy5
        Me.chkCopy5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkCopy5.Location = New System.Drawing.Point(239, 32)
        Me.chkCopy5.Name = "chkCopy5"
        Me.chkCopy5.Size = New System.Drawing.Size(78, 18)
        Me.chkCopy5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkCopy5.TabIndex = 9
        Me.chkCopy5.Text = "입퇴원"
        Me.chkCopy5.TextColor = System.Drawing.Color.RoyalBlue
        'cmdConv9
        Me.cmdConv9.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv9.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv9.Enabled = False
        Me.cmdConv9.Location = New System.Drawing.Point(529, 135)
        Me.cmdConv9.Name = "cmdConv9"
        Me.cmdConv9.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv9.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv9.Symbol = ChrW(&HF01D)
        Me.cmdConv9.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv9.TabIndex = 15
        Me.cmdConv9.Tag = "9"
        Me.cmdConv9.Text = "환자평가표"
        Me.cmdConv9.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv10
        Me.cmdConv10.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv10.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv10.Enabled = False
        Me.cmdConv10.Location = New System.Drawing.Point(529, 173)
        Me.cmdConv10.Name = "cmdConv10"
        Me.cmdConv10.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv10.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv10.Symbol = ChrW(&HF01D)
        Me.cmdConv10.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv10.TabIndex = 14
        Me.cmdConv10.Tag = "10"
        Me.cmdConv10.Text = "병실정보"
        Me.cmdConv10.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv8
        Me.cmdConv8.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv8.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv8.Location = New System.Drawing.Point(332, 211)
        Me.cmdConv8.Name = "cmdConv8"
        Me.cmdConv8.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv8.Symbol = ChrW(&HF01D)
        Me.cmdConv8.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv8.TabIndex = 13
        Me.cmdConv8.Tag = "8"
        Me.cmdConv8.Text = "용법"
        Me.cmdConv8.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv7
        Me.cmdConv7.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv7.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv7.Location = New System.Drawing.Point(333, 173)
        Me.cmdConv7.Name = "cmdConv7"
        Me.cmdConv7.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv7.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv7.Symbol = ChrW(&HF01D)
        Me.cmdConv7.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv7.TabIndex = 12
        Me.cmdConv7.Tag = "7"
        Me.cmdConv7.Text = "묶음자료"
        Me.cmdConv7.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv6
        Me.cmdConv6.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv6.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv6.Location = New System.Drawing.Point(333, 135)
        Me.cmdConv6.Name = "cmdConv6"
        Me.cmdConv6.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv6.Symbol = ChrW(&HF01D)
        Me.cmdConv6.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv6.TabIndex = 11
        Me.cmdConv6.Tag = "6"
        Me.cmdConv6.Text = "약수가"
        Me.cmdConv6.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv5
        Me.cmdConv5.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv5.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv5.Location = New System.Drawing.Point(121, 211)
        Me.cmdConv5.Name = "cmdConv5"
        Me.cmdConv5.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv5.Symbol = ChrW(&HF01D)
        Me.cmdConv5.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv5.TabIndex = 10
        Me.cmdConv5.Tag = "5"
        Me.cmdConv5.Text = "입퇴원"
        Me.cmdConv5.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv4
        Me.cmdConv4.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv4.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv4.Enabled = False
        Me.cmdConv4.Location = New System.Drawing.Point(122, 173)
        Me.cmdConv4.Name = "cmdConv4"
        Me.cmdConv4.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv4.Symbol = ChrW(&HF01D)
        Me.cmdConv4.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv4.TabIndex = 9
        Me.cmdConv4.Tag = "4"
        Me.cmdConv4.Text = "인적참고"
        Me.cmdConv4.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv3
        Me.cmdConv3.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv3.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv3.Location = New System.Drawing.Point(122, 135)
        Me.cmdConv3.Name = "cmdConv3"
        Me.cmdConv3.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv3.Symbol = ChrW(&HF01D)
        Me.cmdConv3.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv3.TabIndex = 8
        Me.cmdConv3.Tag = "3"
        Me.cmdConv3.Text = "인적사항"
        Me.cmdConv3.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv2
        Me.cmdConv2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv2.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv2.Location = New System.Drawing.Point(14, 173)
        Me.cmdConv2.Name = "cmdConv2"
        Me.cmdConv2.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv2.Symbol = ChrW(&HF01D)
        Me.cmdConv2.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv2.TabIndex = 7
        Me.cmdConv2.Tag = "2"
        Me.cmdConv2.Text = "의사정보"
        Me.cmdConv2.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv1
        Me.cmdConv1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv1.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdConv1.Location = New System.Drawing.Point(14, 135)
        Me.cmdConv1.Name = "cmdConv1"
        Me.cmdConv1.Size = New System.Drawing.Size(104, 33)
        Me.cmdConv1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv1.Symbol = ChrW(&HF01D)
        Me.cmdConv1.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv1.TabIndex = 6
        Me.cmdConv1.Tag = "1"
        Me.cmdConv1.Text = "병원정보"
        Me.cmdConv1.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdCopy
        Me.cmdCopy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdCopy.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdCopy.Location = New System.Drawing.Point(14, 21)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(84, 33)
        Me.cmdCopy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdCopy.Symbol = ChrW(&HF019)
        Me.cmdCopy.TabIndex = 5
        Me.cmdCopy.Text = "복사"
        Me.cmdCopy.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'SuperTabItem1
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel1
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Name = "SuperTabItem1"
        Me.SuperTabItem1.Text = "기초자료"
        'SuperTabControlPanel3
        Me.SuperTabControlPanel3.Controls.Add(Me.cmdIDir)
        Me.SuperTabControlPanel3.Controls.Add(Me.txtIDir)
        Me.SuperTabControlPanel3.Controls.Add(Me.LabelX7)
        Me.SuperTabControlPanel3.Controls.Add(Me.btnFormConv)
        Me.SuperTabControlPanel3.Controls.Add(Me.btnFormCopy)
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(643, 390)
        Me.SuperTabControlPanel3.TabIndex = 0
        Me.SuperTabControlPanel3.TabItem = Me.SuperTabItem3
        'cmdIDir
        Me.cmdIDir.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdIDir.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdIDir.Location = New System.Drawing.Point(553, 32)
        Me.cmdIDir.Name = "cmdIDir"
        Me.cmdIDir.Size = New System.Drawing.Size(31, 19)
        Me.cmdIDir.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdIDir.Symbol = ChrW(&HF07C)
        Me.cmdIDir.SymbolSize = 11.0!
        Me.cmdIDir.TabIndex = 19
        'txtIDir
        Me.txtIDir.Border.Class = "TextBoxBorder"
        Me.txtIDir.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtIDir.Location = New System.Drawing.Point(131, 30)
        Me.txtIDir.Name = "txtIDir"
        Me.txtIDir.PreventEnterBeep = True
        Me.txtIDir.Size = New System.Drawing.Size(418, 21)
        Me.txtIDir.TabIndex = 18
        'LabelX7
        Me.LabelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX7.Location = New System.Drawing.Point(7, 28)
        Me.LabelX7.Name = "LabelX7"
        Me.LabelX7.Size = New System.Drawing.Size(121, 23)
        Me.LabelX7.TabIndex = 17
        Me.LabelX7.Text = "의사랑 이미지 폴더"
        'btnFormConv
        Me.btnFormConv.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnFormConv.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnFormConv.Location = New System.Drawing.Point(315, 75)
        Me.btnFormConv.Name = "btnFormConv"
        Me.btnFormConv.Size = New System.Drawing.Size(96, 37)
        Me.btnFormConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnFormConv.Symbol = ChrW(&HF01D)
        Me.btnFormConv.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.btnFormConv.TabIndex = 16
        Me.btnFormConv.Text = "서식변환"
        Me.btnFormConv.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'btnFormCopy
        Me.btnFormCopy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnFormCopy.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnFormCopy.Location = New System.Drawing.Point(190, 75)
        Me.btnFormCopy.Name = "btnFormCopy"
        Me.btnFormCopy.Size = New System.Drawing.Size(96, 37)
        Me.btnFormCopy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnFormCopy.Symbol = ChrW(&HF019)
        Me.btnFormCopy.TabIndex = 15
        Me.btnFormCopy.Text = "서식복사"
        Me.btnFormCopy.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'SuperTabItem3
        Me.SuperTabItem3.AttachedControl = Me.SuperTabControlPanel3
        Me.SuperTabItem3.GlobalItem = False
        Me.SuperTabItem3.Name = "SuperTabItem3"
        Me.SuperTabItem3.Text = "서식"
        'SuperTabControlPanel4
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(643, 390)
        Me.SuperTabControlPanel4.TabIndex = 0
        Me.SuperTabControlPanel4.TabItem = Me.SuperTabItem4
        'SuperTabItem4
        Me.SuperTabItem4.AttachedControl = Me.SuperTabControlPanel4
        Me.SuperTabItem4.GlobalItem = False
        Me.SuperTabItem4.Name = "SuperTabItem4"
        Me.SuperTabItem4.Text = "소득공제"
        Me.SuperTabItem4.Visible = False
        'SuperTabControlPanel2
        Me.SuperTabControlPanel2.Controls.Add(Me.chkYewe)
        Me.SuperTabControlPanel2.Controls.Add(Me.grpWeibgu)
        Me.SuperTabControlPanel2.Controls.Add(Me.chkDel)
        Me.SuperTabControlPanel2.Controls.Add(Me.chkNotAuto)
        Me.SuperTabControlPanel2.Controls.Add(Me.cmdJinryoConv)
        Me.SuperTabControlPanel2.Controls.Add(Me.cmdJinryoCopy)
        Me.SuperTabControlPanel2.Controls.Add(Me.dtpEymd)
        Me.SuperTabControlPanel2.Controls.Add(Me.LabelX5)
        Me.SuperTabControlPanel2.Controls.Add(Me.dtpSymd)
        Me.SuperTabControlPanel2.Controls.Add(Me.LabelX4)
        Me.SuperTabControlPanel2.Controls.Add(Me.LabelX3)
        Me.SuperTabControlPanel2.Controls.Add(Me.LabelX2)
        Me.SuperTabControlPanel2.Controls.Add(Me.cmbSaup)
        Me.SuperTabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel2.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(643, 390)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.SuperTabItem2
        'chkYewe
        Me.chkYewe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkYewe.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkYewe.Location = New System.Drawing.Point(498, 16)
        Me.chkYewe.Name = "chkYewe"
        Me.chkYewe.Size = New System.Drawing.Size(100, 16)
        Me.chkYewe.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkYewe.TabIndex = 18
        Me.chkYewe.Text = "예외지역"
        Me.chkYewe.TextColor = System.Drawing.Color.RoyalBlue
        'grpWeibgu
        Me.grpWeibgu.CanvasColor = System.Drawing.SystemColors.Control
        Me.grpWeibgu.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.grpWeibgu.Controls.Add(Me.optAll)
        Me.grpWeibgu.Controls.Add(Me.optWe)
        Me.grpWeibgu.Controls.Add(Me.optIb)
        Me.grpWeibgu.DisabledBackColor = System.Drawing.Color.Empty
        Me.grpWeibgu.Location = New System.Drawing.Point(94, 40)
        Me.grpWeibgu.Name = "grpWeibgu"
        Me.grpWeibgu.Size = New System.Drawing.Size(177, 29)
        Me.grpWeibgu.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.grpWeibgu.Style.BackColorGradientAngle = 90
        Me.grpWeibgu.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.grpWeibgu.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpWeibgu.Style.BorderBottomWidth = 1
        Me.grpWeibgu.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.grpWeibgu.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpWeibgu.Style.BorderLeftWidth = 1
        Me.grpWeibgu.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpWeibgu.Style.BorderRightWidth = 1
        Me.grpWeibgu.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.grpWeibgu.Style.BorderTopWidth = 1
        Me.grpWeibgu.Style.CornerDiameter = 4
        Me.grpWeibgu.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.grpWeibgu.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.grpWeibgu.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.grpWeibgu.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.grpWeibgu.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpWeibgu.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpWeibgu.TabIndex = 17
        'optAll
        Me.optAll.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optAll.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optAll.Checked = True
        Me.optAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optAll.CheckValue = "Y"
        Me.optAll.Location = New System.Drawing.Point(113, 3)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(55, 16)
        Me.optAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optAll.TabIndex = 6
        Me.optAll.Text = "전체"
        Me.optAll.TextColor = System.Drawing.Color.Black
        'optWe
        Me.optWe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optWe.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optWe.Location = New System.Drawing.Point(60, 3)
        Me.optWe.Name = "optWe"
        Me.optWe.Size = New System.Drawing.Size(52, 16)
        Me.optWe.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optWe.TabIndex = 5
        Me.optWe.Text = "외래"
        Me.optWe.TextColor = System.Drawing.Color.Black
        'optIb
        Me.optIb.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optIb.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optIb.Location = New System.Drawing.Point(4, 3)
        Me.optIb.Name = "optIb"
        Me.optIb.Size = New System.Drawing.Size(58, 16)
        Me.optIb.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optIb.TabIndex = 4
        Me.optIb.Text = "입원"
        Me.optIb.TextColor = System.Drawing.Color.Black
        'chkDel
        Me.chkDel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkDel.Checked = True
        Me.chkDel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDel.CheckValue = "Y"
        Me.chkDel.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkDel.Location = New System.Drawing.Point(324, 40)
        Me.chkDel.Name = "chkDel"
        Me.chkDel.Size = New System.Drawing.Size(124, 16)
        Me.chkDel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkDel.TabIndex = 16
        Me.chkDel.Text = "기존자료삭제"
        Me.chkDel.TextColor = System.Drawing.Color.Crimson
        'chkNotAuto
        Me.chkNotAuto.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkNotAuto.Checked = True
        Me.chkNotAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNotAuto.CheckValue = "Y"
        Me.chkNotAuto.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkNotAuto.Location = New System.Drawing.Point(325, 16)
        Me.chkNotAuto.Name = "chkNotAuto"
        Me.chkNotAuto.Size = New System.Drawing.Size(180, 16)
        Me.chkNotAuto.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkNotAuto.TabIndex = 15
        Me.chkNotAuto.Text = "자동산정수가 변환안함"
        Me.chkNotAuto.TextColor = System.Drawing.Color.RoyalBlue
        'cmdJinryoConv
        Me.cmdJinryoConv.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdJinryoConv.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdJinryoConv.Location = New System.Drawing.Point(266, 140)
        Me.cmdJinryoConv.Name = "cmdJinryoConv"
        Me.cmdJinryoConv.Size = New System.Drawing.Size(119, 37)
        Me.cmdJinryoConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdJinryoConv.Symbol = ChrW(&HF01D)
        Me.cmdJinryoConv.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdJinryoConv.TabIndex = 14
        Me.cmdJinryoConv.Text = "진료내역변환"
        Me.cmdJinryoConv.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdJinryoCopy
        Me.cmdJinryoCopy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdJinryoCopy.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdJinryoCopy.Location = New System.Drawing.Point(141, 140)
        Me.cmdJinryoCopy.Name = "cmdJinryoCopy"
        Me.cmdJinryoCopy.Size = New System.Drawing.Size(119, 37)
        Me.cmdJinryoCopy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdJinryoCopy.Symbol = ChrW(&HF019)
        Me.cmdJinryoCopy.TabIndex = 13
        Me.cmdJinryoCopy.Text = "진료내역복사"
        Me.cmdJinryoCopy.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'dtpEymd
        Me.dtpEymd.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtpEymd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpEymd.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        Me.dtpEymd.ButtonDropDown.Visible = True
        Me.dtpEymd.IsPopupCalendarOpen = False
        Me.dtpEymd.Location = New System.Drawing.Point(325, 76)
        Me.dtpEymd.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpEymd.MonthCalendar.CalendarDimensions = New System.Drawing.Size(1, 1)
        Me.dtpEymd.MonthCalendar.ClearButtonVisible = True
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpEymd.MonthCalendar.DisplayMonth = New Date(2018, 10, 1, 0, 0, 0, 0)
        Me.dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.dtpEymd.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpEymd.MonthCalendar.TodayButtonVisible = True
        Me.dtpEymd.Name = "dtpEymd"
        Me.dtpEymd.Size = New System.Drawing.Size(113, 21)
        Me.dtpEymd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.dtpEymd.TabIndex = 12
        'LabelX5
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(253, 76)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(68, 23)
        Me.LabelX5.TabIndex = 11
        Me.LabelX5.Text = "종료일자"
        Me.LabelX5.TextAlignment = System.Drawing.StringAlignment.Far
        'dtpSymd
        Me.dtpSymd.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtpSymd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpSymd.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        Me.dtpSymd.ButtonDropDown.Visible = True
        Me.dtpSymd.IsPopupCalendarOpen = False
        Me.dtpSymd.Location = New System.Drawing.Point(94, 76)
        Me.dtpSymd.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpSymd.MonthCalendar.CalendarDimensions = New System.Drawing.Size(1, 1)
        Me.dtpSymd.MonthCalendar.ClearButtonVisible = True
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpSymd.MonthCalendar.DisplayMonth = New Date(2018, 10, 1, 0, 0, 0, 0)
        Me.dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.dtpSymd.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpSymd.MonthCalendar.TodayButtonVisible = True
        Me.dtpSymd.Name = "dtpSymd"
        Me.dtpSymd.Size = New System.Drawing.Size(113, 21)
        Me.dtpSymd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.dtpSymd.TabIndex = 10
        'LabelX4
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(22, 76)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(68, 23)
        Me.LabelX4.TabIndex = 9
        Me.LabelX4.Text = "시작일자"
        Me.LabelX4.TextAlignment = System.Drawing.StringAlignment.Far
        'LabelX3
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(22, 44)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(68, 23)
        Me.LabelX3.TabIndex = 8
        Me.LabelX3.Text = "외래/입원"
        Me.LabelX3.TextAlignment = System.Drawing.StringAlignment.Far
        'LabelX2
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(22, 16)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(68, 23)
        Me.LabelX2.TabIndex = 7
        Me.LabelX2.Text = "사업자"
        Me.LabelX2.TextAlignment = System.Drawing.StringAlignment.Far
        'cmbSaup
        Me.cmbSaup.DisplayMember = "Text"
        Me.cmbSaup.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbSaup.FormattingEnabled = True
        Me.cmbSaup.ItemHeight = 15
        Me.cmbSaup.Location = New System.Drawing.Point(94, 16)
        Me.cmbSaup.Name = "cmbSaup"
        Me.cmbSaup.Size = New System.Drawing.Size(86, 21)
        Me.cmbSaup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmbSaup.TabIndex = 6
        'SuperTabItem2
        Me.SuperTabItem2.AttachedControl = Me.SuperTabControlPanel2
        Me.SuperTabItem2.GlobalItem = False
        Me.SuperTabItem2.Name = "SuperTabItem2"
        Me.SuperTabItem2.Text = "진료자료"
        'chkIlyun
        Me.chkIlyun.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkIlyun.Location = New System.Drawing.Point(134, 43)
        Me.chkIlyun.Name = "chkIlyun"
        Me.chkIlyun.Size = New System.Drawing.Size(180, 16)
        Me.chkIlyun.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkIlyun.TabIndex = 3
        Me.chkIlyun.Text = "차트번호 일련번호로 부여"
        Me.chkIlyun.TextColor = System.Drawing.Color.RoyalBlue
        'cmdUDir
        Me.cmdUDir.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdUDir.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.cmdUDir.Location = New System.Drawing.Point(558, 12)
        Me.cmdUDir.Name = "cmdUDir"
        Me.cmdUDir.Size = New System.Drawing.Size(31, 19)
        Me.cmdUDir.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdUDir.Symbol = ChrW(&HF07C)
        Me.cmdUDir.SymbolSize = 11.0!
        Me.cmdUDir.TabIndex = 2
        'txtUDir
        Me.txtUDir.Border.Class = "TextBoxBorder"
        Me.txtUDir.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtUDir.Location = New System.Drawing.Point(134, 10)
        Me.txtUDir.Name = "txtUDir"
        Me.txtUDir.PreventEnterBeep = True
        Me.txtUDir.Size = New System.Drawing.Size(418, 21)
        Me.txtUDir.TabIndex = 1
        'LabelX1
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(33, 8)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(95, 23)
        Me.LabelX1.TabIndex = 0
        Me.LabelX1.Text = "데이터디렉토리"
        'pnlTop
        Me.pnlTop.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlTop.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlTop.Controls.Add(Me.rlabelTitle)
        Me.pnlTop.DisabledBackColor = System.Drawing.Color.Empty
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(653, 44)
        Me.pnlTop.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlTop.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlTop.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.pnlTop.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlTop.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlTop.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlTop.Style.GradientAngle = 90
        Me.pnlTop.TabIndex = 0
        'rlabelTitle
        Me.rlabelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rlabelTitle.Font = New System.Drawing.Font("함초롬돋움", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.rlabelTitle.Location = New System.Drawing.Point(13, 1)
        Me.rlabelTitle.Name = "rlabelTitle"
        Me.rlabelTitle.Size = New System.Drawing.Size(260, 41)
        Me.rlabelTitle.TabIndex = 4
        Me.rlabelTitle.Text = "<b><font size=""+6""><i>  의사랑   </i><font color=""#B02B2C"">  데이터변환  </font></fon" &
    "t></b>"
        'frmOtherType1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(653, 536)
        Me.Controls.Add(Me.pnlCenter)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "frmOtherType1"
        Me.pnlCenter.ResumeLayout(False)
        Me.GroupPanel2.ResumeLayout(False)
        CType(Me.tabConv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabConv.ResumeLayout(False)
        Me.SuperTabControlPanel5.ResumeLayout(False)
        CType(Me.sprExcel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprExcel_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.grpCopy.ResumeLayout(False)
        Me.SuperTabControlPanel3.ResumeLayout(False)
        Me.SuperTabControlPanel2.ResumeLayout(False)
        Me.grpWeibgu.ResumeLayout(False)
        CType(Me.dtpEymd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpSymd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
