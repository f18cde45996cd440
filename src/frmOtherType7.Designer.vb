Partial Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlCenter = New DevComponents.DotNetBar.PanelEx()
        Me.cmdExcelDir = New DevComponents.DotNetBar.ButtonX()
        Me.txtExcel = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.GroupPanel2 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.optLongterm = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optMedical = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optLocal = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.tabConv = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.cmdConv4 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv7 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv3 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv11 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv10 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv9 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv8 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv6 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv5 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv2 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv1 = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel5 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem5 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.grpWeibgu = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.optAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optWe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optIb = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkDel = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cmdJinryoConv = New DevComponents.DotNetBar.ButtonX()
        Me.dtpEymd = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.dtpSymd = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.cmbSaup = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.SuperTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel4 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem4 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel3 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SuperTabItem3 = New DevComponents.DotNetBar.SuperTabItem()
        Me.cmdDir = New DevComponents.DotNetBar.ButtonX()
        Me.txtDataDir = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.pnlTop = New DevComponents.DotNetBar.PanelEx()
        Me.rlabelTitle = New DevComponents.DotNetBar.Controls.ReflectionLabel()
        Me.fbdlgConv = New System.Windows.Forms.FolderBrowserDialog()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.pnlCenter.SuspendLayout()
        Me.GroupPanel2.SuspendLayout()
        CType(Me.tabConv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabConv.SuspendLayout()
        Me.SuperTabControlPanel1.SuspendLayout()
        Me.SuperTabControlPanel2.SuspendLayout()
        Me.grpWeibgu.SuspendLayout()
        CType(Me.dtpEymd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpSymd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCenter
        '
        Me.pnlCenter.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlCenter.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlCenter.Controls.Add(Me.cmdExcelDir)
        Me.pnlCenter.Controls.Add(Me.txtExcel)
        Me.pnlCenter.Controls.Add(Me.LabelX6)
        Me.pnlCenter.Controls.Add(Me.GroupPanel2)
        Me.pnlCenter.Controls.Add(Me.tabConv)
        Me.pnlCenter.Controls.Add(Me.cmdDir)
        Me.pnlCenter.Controls.Add(Me.txtDataDir)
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
        '
        'cmdExcelDir
        '
        Me.cmdExcelDir.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdExcelDir.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdExcelDir.Location = New System.Drawing.Point(558, 38)
        Me.cmdExcelDir.Name = "cmdExcelDir"
        Me.cmdExcelDir.Size = New System.Drawing.Size(31, 19)
        Me.cmdExcelDir.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdExcelDir.Symbol = ChrW(&HF07C)
        Me.cmdExcelDir.SymbolSize = 11.0!
        Me.cmdExcelDir.TabIndex = 9
        '
        'txtExcel
        '
        '
        '
        '
        Me.txtExcel.Border.Class = "TextBoxBorder"
        Me.txtExcel.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtExcel.Location = New System.Drawing.Point(134, 38)
        Me.txtExcel.Name = "txtExcel"
        Me.txtExcel.PreventEnterBeep = True
        Me.txtExcel.Size = New System.Drawing.Size(418, 21)
        Me.txtExcel.TabIndex = 8
        '
        'LabelX6
        '
        '
        '
        '
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX6.Location = New System.Drawing.Point(33, 36)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(95, 23)
        Me.LabelX6.TabIndex = 7
        Me.LabelX6.Text = "엑셀 경로"
        '
        'GroupPanel2
        '
        Me.GroupPanel2.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel2.Controls.Add(Me.optLongterm)
        Me.GroupPanel2.Controls.Add(Me.optMedical)
        Me.GroupPanel2.Controls.Add(Me.optLocal)
        Me.GroupPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel2.Location = New System.Drawing.Point(449, 65)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Size = New System.Drawing.Size(198, 29)
        '
        '
        '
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
        '
        '
        '
        Me.GroupPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel2.TabIndex = 6
        '
        'optLongterm
        '
        '
        '
        '
        Me.optLongterm.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optLongterm.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optLongterm.Location = New System.Drawing.Point(116, 3)
        Me.optLongterm.Name = "optLongterm"
        Me.optLongterm.Size = New System.Drawing.Size(72, 16)
        Me.optLongterm.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optLongterm.TabIndex = 6
        Me.optLongterm.Text = "요양병원"
        Me.optLongterm.TextColor = System.Drawing.Color.Black
        '
        'optMedical
        '
        '
        '
        '
        Me.optMedical.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optMedical.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optMedical.Location = New System.Drawing.Point(63, 3)
        Me.optMedical.Name = "optMedical"
        Me.optMedical.Size = New System.Drawing.Size(52, 16)
        Me.optMedical.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optMedical.TabIndex = 5
        Me.optMedical.Text = "병원"
        Me.optMedical.TextColor = System.Drawing.Color.Black
        '
        'optLocal
        '
        '
        '
        '
        Me.optLocal.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optLocal.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optLocal.Checked = True
        Me.optLocal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optLocal.CheckValue = "Y"
        Me.optLocal.Location = New System.Drawing.Point(7, 3)
        Me.optLocal.Name = "optLocal"
        Me.optLocal.Size = New System.Drawing.Size(58, 16)
        Me.optLocal.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optLocal.TabIndex = 4
        Me.optLocal.Text = "의원"
        Me.optLocal.TextColor = System.Drawing.Color.Black
        '
        'tabConv
        '
        '
        '
        '
        '
        '
        '
        Me.tabConv.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.tabConv.ControlBox.MenuBox.Name = ""
        Me.tabConv.ControlBox.Name = ""
        Me.tabConv.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabConv.ControlBox.MenuBox, Me.tabConv.ControlBox.CloseBox})
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel2)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel1)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel5)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel4)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel3)
        Me.tabConv.Location = New System.Drawing.Point(5, 100)
        Me.tabConv.Name = "tabConv"
        Me.tabConv.ReorderTabsEnabled = True
        Me.tabConv.SelectedTabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tabConv.SelectedTabIndex = 0
        Me.tabConv.Size = New System.Drawing.Size(643, 388)
        Me.tabConv.TabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.tabConv.TabIndex = 5
        Me.tabConv.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1, Me.SuperTabItem2, Me.SuperTabItem3, Me.SuperTabItem4, Me.SuperTabItem5})
        Me.tabConv.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv4)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv7)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv3)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv11)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv10)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv9)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv8)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv6)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv5)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv2)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv1)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(643, 362)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.SuperTabItem1
        '
        'cmdConv4
        '
        Me.cmdConv4.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv4.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv4.Location = New System.Drawing.Point(185, 12)
        Me.cmdConv4.Name = "cmdConv4"
        Me.cmdConv4.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv4.Symbol = ChrW(&HF01D)
        Me.cmdConv4.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv4.TabIndex = 18
        Me.cmdConv4.Tag = "4"
        Me.cmdConv4.Text = "인적사항복사"
        Me.cmdConv4.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv7
        '
        Me.cmdConv7.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv7.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv7.Location = New System.Drawing.Point(352, 13)
        Me.cmdConv7.Name = "cmdConv7"
        Me.cmdConv7.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv7.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv7.Symbol = ChrW(&HF01D)
        Me.cmdConv7.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv7.TabIndex = 17
        Me.cmdConv7.Tag = "7"
        Me.cmdConv7.Text = "위탁기관정보"
        Me.cmdConv7.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv3
        '
        Me.cmdConv3.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv3.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv3.Location = New System.Drawing.Point(28, 133)
        Me.cmdConv3.Name = "cmdConv3"
        Me.cmdConv3.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv3.Symbol = ChrW(&HF01D)
        Me.cmdConv3.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv3.TabIndex = 16
        Me.cmdConv3.Tag = "3"
        Me.cmdConv3.Text = "사업장기호"
        Me.cmdConv3.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv11
        '
        Me.cmdConv11.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv11.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv11.Enabled = False
        Me.cmdConv11.Location = New System.Drawing.Point(502, 70)
        Me.cmdConv11.Name = "cmdConv11"
        Me.cmdConv11.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv11.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv11.Symbol = ChrW(&HF01D)
        Me.cmdConv11.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv11.TabIndex = 15
        Me.cmdConv11.Tag = "11"
        Me.cmdConv11.Text = "주요증상"
        Me.cmdConv11.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv10
        '
        Me.cmdConv10.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv10.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv10.Location = New System.Drawing.Point(502, 12)
        Me.cmdConv10.Name = "cmdConv10"
        Me.cmdConv10.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv10.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv10.Symbol = ChrW(&HF01D)
        Me.cmdConv10.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv10.TabIndex = 13
        Me.cmdConv10.Tag = "10"
        Me.cmdConv10.Text = "기초검사"
        Me.cmdConv10.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv9
        '
        Me.cmdConv9.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv9.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv9.Location = New System.Drawing.Point(347, 128)
        Me.cmdConv9.Name = "cmdConv9"
        Me.cmdConv9.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv9.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv9.Symbol = ChrW(&HF01D)
        Me.cmdConv9.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv9.TabIndex = 12
        Me.cmdConv9.Tag = "9"
        Me.cmdConv9.Text = "묶음자료"
        Me.cmdConv9.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv8
        '
        Me.cmdConv8.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv8.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv8.Location = New System.Drawing.Point(347, 70)
        Me.cmdConv8.Name = "cmdConv8"
        Me.cmdConv8.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv8.Symbol = ChrW(&HF01D)
        Me.cmdConv8.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv8.TabIndex = 11
        Me.cmdConv8.Tag = "8"
        Me.cmdConv8.Text = "약수가"
        Me.cmdConv8.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv6
        '
        Me.cmdConv6.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv6.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv6.Enabled = False
        Me.cmdConv6.Location = New System.Drawing.Point(185, 128)
        Me.cmdConv6.Name = "cmdConv6"
        Me.cmdConv6.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv6.Symbol = ChrW(&HF01D)
        Me.cmdConv6.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv6.TabIndex = 10
        Me.cmdConv6.Tag = "6"
        Me.cmdConv6.Text = "입퇴원"
        Me.cmdConv6.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv5
        '
        Me.cmdConv5.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv5.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv5.Location = New System.Drawing.Point(185, 70)
        Me.cmdConv5.Name = "cmdConv5"
        Me.cmdConv5.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv5.Symbol = ChrW(&HF01D)
        Me.cmdConv5.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv5.TabIndex = 8
        Me.cmdConv5.Tag = "5"
        Me.cmdConv5.Text = "인적사항"
        Me.cmdConv5.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv2
        '
        Me.cmdConv2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv2.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv2.Location = New System.Drawing.Point(28, 70)
        Me.cmdConv2.Name = "cmdConv2"
        Me.cmdConv2.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv2.Symbol = ChrW(&HF01D)
        Me.cmdConv2.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv2.TabIndex = 7
        Me.cmdConv2.Tag = "2"
        Me.cmdConv2.Text = "의사정보"
        Me.cmdConv2.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'cmdConv1
        '
        Me.cmdConv1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv1.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv1.Location = New System.Drawing.Point(28, 12)
        Me.cmdConv1.Name = "cmdConv1"
        Me.cmdConv1.Size = New System.Drawing.Size(134, 40)
        Me.cmdConv1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv1.Symbol = ChrW(&HF01D)
        Me.cmdConv1.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv1.TabIndex = 6
        Me.cmdConv1.Tag = "1"
        Me.cmdConv1.Text = "병원정보"
        Me.cmdConv1.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'SuperTabItem1
        '
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel1
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Name = "SuperTabItem1"
        Me.SuperTabItem1.Text = "기초자료"
        '
        'SuperTabControlPanel5
        '
        Me.SuperTabControlPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel5.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel5.Name = "SuperTabControlPanel5"
        Me.SuperTabControlPanel5.Size = New System.Drawing.Size(643, 362)
        Me.SuperTabControlPanel5.TabIndex = 0
        Me.SuperTabControlPanel5.TabItem = Me.SuperTabItem5
        '
        'SuperTabItem5
        '
        Me.SuperTabItem5.AttachedControl = Me.SuperTabControlPanel5
        Me.SuperTabItem5.GlobalItem = False
        Me.SuperTabItem5.Name = "SuperTabItem5"
        Me.SuperTabItem5.Text = "진료확인번호"
        Me.SuperTabItem5.Visible = False
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.Controls.Add(Me.grpWeibgu)
        Me.SuperTabControlPanel2.Controls.Add(Me.chkDel)
        Me.SuperTabControlPanel2.Controls.Add(Me.cmdJinryoConv)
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
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(643, 362)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.SuperTabItem2
        '
        'grpWeibgu
        '
        Me.grpWeibgu.CanvasColor = System.Drawing.SystemColors.Control
        Me.grpWeibgu.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.grpWeibgu.Controls.Add(Me.optAll)
        Me.grpWeibgu.Controls.Add(Me.optWe)
        Me.grpWeibgu.Controls.Add(Me.optIb)
        Me.grpWeibgu.DisabledBackColor = System.Drawing.Color.Empty
        Me.grpWeibgu.Location = New System.Drawing.Point(94, 40)
        Me.grpWeibgu.Name = "grpWeibgu"
        Me.grpWeibgu.Size = New System.Drawing.Size(177, 29)
        '
        '
        '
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
        '
        '
        '
        Me.grpWeibgu.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.grpWeibgu.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.grpWeibgu.TabIndex = 17
        '
        'optAll
        '
        '
        '
        '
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
        '
        'optWe
        '
        '
        '
        '
        Me.optWe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optWe.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optWe.Location = New System.Drawing.Point(60, 3)
        Me.optWe.Name = "optWe"
        Me.optWe.Size = New System.Drawing.Size(52, 16)
        Me.optWe.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optWe.TabIndex = 5
        Me.optWe.Text = "외래"
        Me.optWe.TextColor = System.Drawing.Color.Black
        '
        'optIb
        '
        '
        '
        '
        Me.optIb.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optIb.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optIb.Enabled = False
        Me.optIb.Location = New System.Drawing.Point(4, 3)
        Me.optIb.Name = "optIb"
        Me.optIb.Size = New System.Drawing.Size(58, 16)
        Me.optIb.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optIb.TabIndex = 4
        Me.optIb.Text = "입원"
        Me.optIb.TextColor = System.Drawing.Color.Black
        '
        'chkDel
        '
        '
        '
        '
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
        '
        'cmdJinryoConv
        '
        Me.cmdJinryoConv.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdJinryoConv.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdJinryoConv.Location = New System.Drawing.Point(275, 134)
        Me.cmdJinryoConv.Name = "cmdJinryoConv"
        Me.cmdJinryoConv.Size = New System.Drawing.Size(119, 37)
        Me.cmdJinryoConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdJinryoConv.Symbol = ChrW(&HF01D)
        Me.cmdJinryoConv.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdJinryoConv.TabIndex = 14
        Me.cmdJinryoConv.Text = "진료내역변환"
        Me.cmdJinryoConv.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'dtpEymd
        '
        '
        '
        '
        Me.dtpEymd.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtpEymd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.dtpEymd.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        Me.dtpEymd.ButtonDropDown.Visible = True
        Me.dtpEymd.IsPopupCalendarOpen = False
        Me.dtpEymd.Location = New System.Drawing.Point(325, 76)
        '
        '
        '
        '
        '
        '
        Me.dtpEymd.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpEymd.MonthCalendar.CalendarDimensions = New System.Drawing.Size(1, 1)
        Me.dtpEymd.MonthCalendar.ClearButtonVisible = True
        '
        '
        '
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBackground2
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBackground
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.dtpEymd.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpEymd.MonthCalendar.DisplayMonth = New Date(2018, 10, 1, 0, 0, 0, 0)
        '
        '
        '
        Me.dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.dtpEymd.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpEymd.MonthCalendar.TodayButtonVisible = True
        Me.dtpEymd.Name = "dtpEymd"
        Me.dtpEymd.Size = New System.Drawing.Size(113, 21)
        Me.dtpEymd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.dtpEymd.TabIndex = 12
        '
        'LabelX5
        '
        '
        '
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(253, 76)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(68, 23)
        Me.LabelX5.TabIndex = 11
        Me.LabelX5.Text = "종료일자"
        Me.LabelX5.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'dtpSymd
        '
        '
        '
        '
        Me.dtpSymd.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtpSymd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.dtpSymd.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        Me.dtpSymd.ButtonDropDown.Visible = True
        Me.dtpSymd.IsPopupCalendarOpen = False
        Me.dtpSymd.Location = New System.Drawing.Point(94, 76)
        '
        '
        '
        '
        '
        '
        Me.dtpSymd.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpSymd.MonthCalendar.CalendarDimensions = New System.Drawing.Size(1, 1)
        Me.dtpSymd.MonthCalendar.ClearButtonVisible = True
        '
        '
        '
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBackground2
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemBackground
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        Me.dtpSymd.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpSymd.MonthCalendar.DisplayMonth = New Date(2018, 10, 1, 0, 0, 0, 0)
        '
        '
        '
        Me.dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        Me.dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.dtpSymd.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpSymd.MonthCalendar.TodayButtonVisible = True
        Me.dtpSymd.Name = "dtpSymd"
        Me.dtpSymd.Size = New System.Drawing.Size(113, 21)
        Me.dtpSymd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.dtpSymd.TabIndex = 10
        '
        'LabelX4
        '
        '
        '
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(22, 76)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(68, 23)
        Me.LabelX4.TabIndex = 9
        Me.LabelX4.Text = "시작일자"
        Me.LabelX4.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'LabelX3
        '
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(22, 44)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(68, 23)
        Me.LabelX3.TabIndex = 8
        Me.LabelX3.Text = "외래/입원"
        Me.LabelX3.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'LabelX2
        '
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(22, 16)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(68, 23)
        Me.LabelX2.TabIndex = 7
        Me.LabelX2.Text = "사업자"
        Me.LabelX2.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'cmbSaup
        '
        Me.cmbSaup.DisplayMember = "Text"
        Me.cmbSaup.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbSaup.FormattingEnabled = True
        Me.cmbSaup.ItemHeight = 15
        Me.cmbSaup.Location = New System.Drawing.Point(94, 16)
        Me.cmbSaup.Name = "cmbSaup"
        Me.cmbSaup.Size = New System.Drawing.Size(86, 21)
        Me.cmbSaup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmbSaup.TabIndex = 6
        '
        'SuperTabItem2
        '
        Me.SuperTabItem2.AttachedControl = Me.SuperTabControlPanel2
        Me.SuperTabItem2.GlobalItem = False
        Me.SuperTabItem2.Name = "SuperTabItem2"
        Me.SuperTabItem2.Text = "진료자료"
        '
        'SuperTabControlPanel4
        '
        Me.SuperTabControlPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel4.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel4.Name = "SuperTabControlPanel4"
        Me.SuperTabControlPanel4.Size = New System.Drawing.Size(643, 390)
        Me.SuperTabControlPanel4.TabIndex = 0
        Me.SuperTabControlPanel4.TabItem = Me.SuperTabItem4
        '
        'SuperTabItem4
        '
        Me.SuperTabItem4.AttachedControl = Me.SuperTabControlPanel4
        Me.SuperTabItem4.GlobalItem = False
        Me.SuperTabItem4.Name = "SuperTabItem4"
        Me.SuperTabItem4.Text = "소득공제"
        Me.SuperTabItem4.Visible = False
        '
        'SuperTabControlPanel3
        '
        Me.SuperTabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel3.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel3.Name = "SuperTabControlPanel3"
        Me.SuperTabControlPanel3.Size = New System.Drawing.Size(643, 390)
        Me.SuperTabControlPanel3.TabIndex = 0
        Me.SuperTabControlPanel3.TabItem = Me.SuperTabItem3
        '
        'SuperTabItem3
        '
        Me.SuperTabItem3.AttachedControl = Me.SuperTabControlPanel3
        Me.SuperTabItem3.GlobalItem = False
        Me.SuperTabItem3.Name = "SuperTabItem3"
        Me.SuperTabItem3.Text = "캡쳐"
        Me.SuperTabItem3.Visible = False
        '
        'cmdDir
        '
        Me.cmdDir.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdDir.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdDir.Location = New System.Drawing.Point(558, 10)
        Me.cmdDir.Name = "cmdDir"
        Me.cmdDir.Size = New System.Drawing.Size(31, 19)
        Me.cmdDir.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdDir.Symbol = ChrW(&HF07C)
        Me.cmdDir.SymbolSize = 11.0!
        Me.cmdDir.TabIndex = 2
        '
        'txtDataDir
        '
        '
        '
        '
        Me.txtDataDir.Border.Class = "TextBoxBorder"
        Me.txtDataDir.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtDataDir.Location = New System.Drawing.Point(134, 10)
        Me.txtDataDir.Name = "txtDataDir"
        Me.txtDataDir.PreventEnterBeep = True
        Me.txtDataDir.Size = New System.Drawing.Size(418, 21)
        Me.txtDataDir.TabIndex = 1
        '
        'LabelX1
        '
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(33, 8)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(95, 23)
        Me.LabelX1.TabIndex = 0
        Me.LabelX1.Text = "데이터디렉토리"
        '
        'pnlTop
        '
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
        '
        'rlabelTitle
        '
        '
        '
        '
        Me.rlabelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.rlabelTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.rlabelTitle.Location = New System.Drawing.Point(13, 1)
        Me.rlabelTitle.Name = "rlabelTitle"
        Me.rlabelTitle.Size = New System.Drawing.Size(260, 41)
        Me.rlabelTitle.TabIndex = 4
        Me.rlabelTitle.Text = "<b><font size=""+6""><i>  새솔   </i><font color=""#B02B2C"">  데이터변환  </font></f" &
    "ont></b>"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmOtherType7
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(653, 536)
        Me.Controls.Add(Me.pnlCenter)
        Me.Controls.Add(Me.pnlTop)
        Me.DoubleBuffered = True
        Me.Name = "frmOtherType7"
        Me.pnlCenter.ResumeLayout(False)
        Me.GroupPanel2.ResumeLayout(False)
        CType(Me.tabConv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabConv.ResumeLayout(False)
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.SuperTabControlPanel2.ResumeLayout(False)
        Me.grpWeibgu.ResumeLayout(False)
        CType(Me.dtpEymd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpSymd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


End Class
