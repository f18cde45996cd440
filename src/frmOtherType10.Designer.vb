<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlCenter = New DevComponents.DotNetBar.PanelEx()
        Me.tabDataBase = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel6 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.sprExcel = New FarPoint.Win.Spread.FpSpread()
        Me.sprExcel_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.lblBase = New DevComponents.DotNetBar.LabelX()
        Me.txtPassword = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX()
        Me.txtID = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.txtServer = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.SuperTabItem6 = New DevComponents.DotNetBar.SuperTabItem()
        Me.GroupPanel2 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.optHanbang = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optLongterm = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optMedical = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optLocal = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.tabConv = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.cmdConv16 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv15 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv14 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv13 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv5 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv12 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv11 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv10 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv9 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv8 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv7 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv6 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv4 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv3 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv2 = New DevComponents.DotNetBar.ButtonX()
        Me.cmdConv1 = New DevComponents.DotNetBar.ButtonX()
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.chkOnlyJinryo = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cmdLDRG = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX9 = New DevComponents.DotNetBar.LabelX()
        Me.cmbYh = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.chkYewe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.grpWeibgu = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.optAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optWe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.optIb = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkDel = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.chkNotAuto = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.cmdJinryoConv = New DevComponents.DotNetBar.ButtonX()
        Me.dtpEymd = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.dtpSymd = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.cmbSaup = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.SuperTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        Me.pnlTop = New DevComponents.DotNetBar.PanelEx()
        Me.rlabelTitle = New DevComponents.DotNetBar.Controls.ReflectionLabel()
        Me.fdlgConv = New System.Windows.Forms.OpenFileDialog()
        Me.cmdProgress = New DevComponents.DotNetBar.ButtonX()
        Me.pnlCenter.SuspendLayout()
        CType(Me.tabDataBase, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabDataBase.SuspendLayout()
        Me.SuperTabControlPanel6.SuspendLayout()
        CType(Me.sprExcel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sprExcel_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'pnlCenter
        Me.pnlCenter.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlCenter.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlCenter.Controls.Add(Me.tabDataBase)
        Me.pnlCenter.Controls.Add(Me.GroupPanel2)
        Me.pnlCenter.Controls.Add(Me.tabConv)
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
        'tabDataBase
        Me.tabDataBase.ControlBox.CloseBox.Name = ""
        Me.tabDataBase.ControlBox.MenuBox.Name = ""
        Me.tabDataBase.ControlBox.Name = ""
        Me.tabDataBase.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabDataBase.ControlBox.MenuBox, Me.tabDataBase.ControlBox.CloseBox})
        Me.tabDataBase.Controls.Add(Me.SuperTabControlPanel6)
        Me.tabDataBase.Location = New System.Drawing.Point(5, 6)
        Me.tabDataBase.Name = "tabDataBase"
        Me.tabDataBase.ReorderTabsEnabled = True
        Me.tabDataBase.SelectedTabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tabDataBase.SelectedTabIndex = 0
        Me.tabDataBase.Size = New System.Drawing.Size(643, 97)
        Me.tabDataBase.TabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.tabDataBase.TabIndex = 7
        Me.tabDataBase.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem6})
        Me.tabDataBase.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Me.tabDataBase.Text = "SuperTabControl1"
        'SuperTabControlPanel6
        Me.SuperTabControlPanel6.Controls.Add(Me.sprExcel)
        Me.SuperTabControlPanel6.Controls.Add(Me.lblBase)
        Me.SuperTabControlPanel6.Controls.Add(Me.txtPassword)
        Me.SuperTabControlPanel6.Controls.Add(Me.LabelX7)
        Me.SuperTabControlPanel6.Controls.Add(Me.txtID)
        Me.SuperTabControlPanel6.Controls.Add(Me.LabelX8)
        Me.SuperTabControlPanel6.Controls.Add(Me.txtServer)
        Me.SuperTabControlPanel6.Controls.Add(Me.LabelX1)
        Me.SuperTabControlPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel6.Location = New System.Drawing.Point(0, 24)
        Me.SuperTabControlPanel6.Name = "SuperTabControlPanel6"
        Me.SuperTabControlPanel6.Size = New System.Drawing.Size(643, 73)
        Me.SuperTabControlPanel6.TabIndex = 1
        Me.SuperTabControlPanel6.TabItem = Me.SuperTabItem6
        'sprExcel
        Me.sprExcel.AccessibleDescription = ""
        Me.sprExcel.Location = New System.Drawing.Point(547, 37)
        Me.sprExcel.Name = "sprExcel"
        Me.sprExcel.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sprExcel_Sheet1})
        Me.sprExcel.Size = New System.Drawing.Size(89, 33)
        Me.sprExcel.TabIndex = 11
        Me.sprExcel.Visible = False
        'sprExcel_Sheet1
        Me.sprExcel_Sheet1.Reset()
        Me.sprExcel_Sheet1.SheetName = "Sheet1"
        'lblBase
        Me.lblBase.BackColor = System.Drawing.Color.LemonChiffon
        Me.lblBase.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblBase.Location = New System.Drawing.Point(613, 10)
        Me.lblBase.Name = "lblBase"
        Me.lblBase.Size = New System.Drawing.Size(23, 19)
        Me.lblBase.TabIndex = 10
        'txtPassword
        Me.txtPassword.Border.Class = "TextBoxBorder"
        Me.txtPassword.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtPassword.Location = New System.Drawing.Point(400, 37)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PreventEnterBeep = True
        Me.txtPassword.Size = New System.Drawing.Size(110, 21)
        Me.txtPassword.TabIndex = 9
        'LabelX7
        Me.LabelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX7.Location = New System.Drawing.Point(309, 35)
        Me.LabelX7.Name = "LabelX7"
        Me.LabelX7.Size = New System.Drawing.Size(86, 23)
        Me.LabelX7.TabIndex = 8
        Me.LabelX7.Text = "Password"
        Me.LabelX7.TextAlignment = System.Drawing.StringAlignment.Far
        'txtID
        Me.txtID.Border.Class = "TextBoxBorder"
        Me.txtID.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtID.Location = New System.Drawing.Point(400, 10)
        Me.txtID.Name = "txtID"
        Me.txtID.PreventEnterBeep = True
        Me.txtID.Size = New System.Drawing.Size(106, 21)
        Me.txtID.TabIndex = 7
        'LabelX8
        Me.LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX8.Location = New System.Drawing.Point(309, 8)
        Me.LabelX8.Name = "LabelX8"
        Me.LabelX8.Size = New System.Drawing.Size(86, 23)
        Me.LabelX8.TabIndex = 6
        Me.LabelX8.Text = "ID"
        Me.LabelX8.TextAlignment = System.Drawing.StringAlignment.Far
        'txtServer
        Me.txtServer.Border.Class = "TextBoxBorder"
        Me.txtServer.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtServer.Location = New System.Drawing.Point(121, 12)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.PreventEnterBeep = True
        Me.txtServer.Size = New System.Drawing.Size(176, 21)
        Me.txtServer.TabIndex = 3
        'LabelX1
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(30, 10)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(86, 23)
        Me.LabelX1.TabIndex = 2
        Me.LabelX1.Text = "서버"
        Me.LabelX1.TextAlignment = System.Drawing.StringAlignment.Far
        'SuperTabItem6
        Me.SuperTabItem6.AttachedControl = Me.SuperTabControlPanel6
        Me.SuperTabItem6.GlobalItem = False
        Me.SuperTabItem6.Name = "SuperTabItem6"
        Me.SuperTabItem6.Text = "MsSql"
        'GroupPanel2
        Me.GroupPanel2.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel2.Controls.Add(Me.optHanbang)
        Me.GroupPanel2.Controls.Add(Me.optLongterm)
        Me.GroupPanel2.Controls.Add(Me.optMedical)
        Me.GroupPanel2.Controls.Add(Me.optLocal)
        Me.GroupPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.GroupPanel2.Location = New System.Drawing.Point(393, 111)
        Me.GroupPanel2.Name = "GroupPanel2"
        Me.GroupPanel2.Size = New System.Drawing.Size(252, 29)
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
        'optHanbang
        Me.optHanbang.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optHanbang.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optHanbang.Location = New System.Drawing.Point(175, 3)
        Me.optHanbang.Name = "optHanbang"
        Me.optHanbang.Size = New System.Drawing.Size(72, 16)
        Me.optHanbang.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optHanbang.TabIndex = 7
        Me.optHanbang.Text = "한방병원"
        Me.optHanbang.TextColor = System.Drawing.Color.Black
        'optLongterm
        Me.optLongterm.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optLongterm.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optLongterm.Checked = True
        Me.optLongterm.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optLongterm.CheckValue = "Y"
        Me.optLongterm.Location = New System.Drawing.Point(101, 3)
        Me.optLongterm.Name = "optLongterm"
        Me.optLongterm.Size = New System.Drawing.Size(72, 16)
        Me.optLongterm.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optLongterm.TabIndex = 6
        Me.optLongterm.Text = "요양병원"
        Me.optLongterm.TextColor = System.Drawing.Color.Black
        'optMedical
        Me.optMedical.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optMedical.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optMedical.Location = New System.Drawing.Point(51, 3)
        Me.optMedical.Name = "optMedical"
        Me.optMedical.Size = New System.Drawing.Size(47, 16)
        Me.optMedical.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optMedical.TabIndex = 5
        Me.optMedical.Text = "병원"
        Me.optMedical.TextColor = System.Drawing.Color.Black
        'optLocal
        Me.optLocal.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.optLocal.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optLocal.Location = New System.Drawing.Point(2, 3)
        Me.optLocal.Name = "optLocal"
        Me.optLocal.Size = New System.Drawing.Size(49, 16)
        Me.optLocal.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.optLocal.TabIndex = 4
        Me.optLocal.Text = "의원"
        Me.optLocal.TextColor = System.Drawing.Color.Black
        'tabConv
        Me.tabConv.ControlBox.CloseBox.Name = ""
        Me.tabConv.ControlBox.MenuBox.Name = ""
        Me.tabConv.ControlBox.Name = ""
        Me.tabConv.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabConv.ControlBox.MenuBox, Me.tabConv.ControlBox.CloseBox})
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel2)
        Me.tabConv.Controls.Add(Me.SuperTabControlPanel1)
        Me.tabConv.Location = New System.Drawing.Point(5, 148)
        Me.tabConv.Name = "tabConv"
        Me.tabConv.ReorderTabsEnabled = True
        Me.tabConv.SelectedTabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold)
        Me.tabConv.SelectedTabIndex = 0
        Me.tabConv.Size = New System.Drawing.Size(643, 339)
        Me.tabConv.TabFont = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.tabConv.TabIndex = 5
        Me.tabConv.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1, Me.SuperTabItem2})
        Me.tabConv.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        'SuperTabControlPanel1
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv16)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv15)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv14)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv13)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv5)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv12)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv11)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv10)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv9)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv8)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv7)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv6)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv4)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv3)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv2)
        Me.SuperTabControlPanel1.Controls.Add(Me.cmdConv1)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(643, 313)
        Me.SuperTabControlPanel1.TabIndex = 1
        Me.SuperTabControlPanel1.TabItem = Me.SuperTabItem1
        Me.SuperTabControlPanel1.Tag = ""
        'cmdConv16
        Me.cmdConv16.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv16.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv16.Location = New System.Drawing.Point(458, 14)
        Me.cmdConv16.Name = "cmdConv16"
        Me.cmdConv16.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv16.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv16.Symbol = ChrW(&HF01D)
        Me.cmdConv16.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv16.TabIndex = 23
        Me.cmdConv16.Tag = "16"
        Me.cmdConv16.Text = "간호묶음"
        Me.cmdConv16.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv15
        Me.cmdConv15.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv15.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv15.Location = New System.Drawing.Point(161, 149)
        Me.cmdConv15.Name = "cmdConv15"
        Me.cmdConv15.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv15.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv15.Symbol = ChrW(&HF01D)
        Me.cmdConv15.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv15.TabIndex = 22
        Me.cmdConv15.Tag = "15"
        Me.cmdConv15.Text = "기초검사"
        Me.cmdConv15.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv14
        Me.cmdConv14.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv14.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv14.Location = New System.Drawing.Point(161, 194)
        Me.cmdConv14.Name = "cmdConv14"
        Me.cmdConv14.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv14.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv14.Symbol = ChrW(&HF01D)
        Me.cmdConv14.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv14.TabIndex = 21
        Me.cmdConv14.Tag = "14"
        Me.cmdConv14.Text = "주요증상"
        Me.cmdConv14.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        Me.cmdConv14.Visible = False
        'cmdConv13
        Me.cmdConv13.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv13.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv13.Location = New System.Drawing.Point(458, 194)
        Me.cmdConv13.Name = "cmdConv13"
        Me.cmdConv13.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv13.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv13.Symbol = ChrW(&HF01D)
        Me.cmdConv13.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv13.TabIndex = 20
        Me.cmdConv13.Tag = "13"
        Me.cmdConv13.Text = "치매검사결과"
        Me.cmdConv13.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        Me.cmdConv13.Visible = False
        'cmdConv5
        Me.cmdConv5.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv5.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv5.Location = New System.Drawing.Point(161, 14)
        Me.cmdConv5.Name = "cmdConv5"
        Me.cmdConv5.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv5.Symbol = ChrW(&HF01D)
        Me.cmdConv5.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv5.TabIndex = 19
        Me.cmdConv5.Tag = "5"
        Me.cmdConv5.Text = "인적사항(엑셀업로드)"
        Me.cmdConv5.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv12
        Me.cmdConv12.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv12.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv12.Location = New System.Drawing.Point(309, 194)
        Me.cmdConv12.Name = "cmdConv12"
        Me.cmdConv12.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv12.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv12.Symbol = ChrW(&HF01D)
        Me.cmdConv12.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv12.TabIndex = 18
        Me.cmdConv12.Tag = "12"
        Me.cmdConv12.Text = "한방약수가"
        Me.cmdConv12.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        Me.cmdConv12.Visible = False
        'cmdConv11
        Me.cmdConv11.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv11.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv11.Location = New System.Drawing.Point(309, 149)
        Me.cmdConv11.Name = "cmdConv11"
        Me.cmdConv11.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv11.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv11.Symbol = ChrW(&HF01D)
        Me.cmdConv11.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv11.TabIndex = 17
        Me.cmdConv11.Tag = "11"
        Me.cmdConv11.Text = "용법변환"
        Me.cmdConv11.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv10
        Me.cmdConv10.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv10.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv10.Location = New System.Drawing.Point(309, 104)
        Me.cmdConv10.Name = "cmdConv10"
        Me.cmdConv10.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv10.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv10.Symbol = ChrW(&HF01D)
        Me.cmdConv10.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv10.TabIndex = 16
        Me.cmdConv10.Tag = "10"
        Me.cmdConv10.Text = "묶음자료"
        Me.cmdConv10.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv9
        Me.cmdConv9.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv9.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv9.Location = New System.Drawing.Point(309, 59)
        Me.cmdConv9.Name = "cmdConv9"
        Me.cmdConv9.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv9.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv9.Symbol = ChrW(&HF01D)
        Me.cmdConv9.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv9.TabIndex = 14
        Me.cmdConv9.Tag = "9"
        Me.cmdConv9.Text = "약수가등록"
        Me.cmdConv9.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv8
        Me.cmdConv8.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv8.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv8.Location = New System.Drawing.Point(309, 14)
        Me.cmdConv8.Name = "cmdConv8"
        Me.cmdConv8.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv8.Symbol = ChrW(&HF01D)
        Me.cmdConv8.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv8.TabIndex = 12
        Me.cmdConv8.Tag = "8"
        Me.cmdConv8.Text = "의뢰기관정보"
        Me.cmdConv8.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv7
        Me.cmdConv7.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv7.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv7.Location = New System.Drawing.Point(161, 104)
        Me.cmdConv7.Name = "cmdConv7"
        Me.cmdConv7.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv7.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv7.Symbol = ChrW(&HF01D)
        Me.cmdConv7.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv7.TabIndex = 11
        Me.cmdConv7.Tag = "7"
        Me.cmdConv7.Text = "입퇴원"
        Me.cmdConv7.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv6
        Me.cmdConv6.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv6.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv6.Location = New System.Drawing.Point(161, 59)
        Me.cmdConv6.Name = "cmdConv6"
        Me.cmdConv6.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv6.Symbol = ChrW(&HF01D)
        Me.cmdConv6.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv6.TabIndex = 10
        Me.cmdConv6.Tag = "6"
        Me.cmdConv6.Text = "인적사항"
        Me.cmdConv6.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv4
        Me.cmdConv4.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv4.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv4.Location = New System.Drawing.Point(15, 149)
        Me.cmdConv4.Name = "cmdConv4"
        Me.cmdConv4.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv4.Symbol = ChrW(&HF01D)
        Me.cmdConv4.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv4.TabIndex = 9
        Me.cmdConv4.Tag = "4"
        Me.cmdConv4.Text = "사업장기호"
        Me.cmdConv4.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv3
        Me.cmdConv3.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv3.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv3.Location = New System.Drawing.Point(15, 104)
        Me.cmdConv3.Name = "cmdConv3"
        Me.cmdConv3.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv3.Symbol = ChrW(&HF01D)
        Me.cmdConv3.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv3.TabIndex = 8
        Me.cmdConv3.Tag = "3"
        Me.cmdConv3.Text = "병실정보"
        Me.cmdConv3.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv2
        Me.cmdConv2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv2.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv2.Location = New System.Drawing.Point(15, 59)
        Me.cmdConv2.Name = "cmdConv2"
        Me.cmdConv2.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv2.Symbol = ChrW(&HF01D)
        Me.cmdConv2.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv2.TabIndex = 7
        Me.cmdConv2.Tag = "2"
        Me.cmdConv2.Text = "의사정보"
        Me.cmdConv2.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'cmdConv1
        Me.cmdConv1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdConv1.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdConv1.Location = New System.Drawing.Point(15, 14)
        Me.cmdConv1.Name = "cmdConv1"
        Me.cmdConv1.Size = New System.Drawing.Size(129, 39)
        Me.cmdConv1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdConv1.Symbol = ChrW(&HF01D)
        Me.cmdConv1.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdConv1.TabIndex = 6
        Me.cmdConv1.Tag = "1"
        Me.cmdConv1.Text = "병원정보"
        Me.cmdConv1.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'SuperTabItem1
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel1
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Name = "SuperTabItem1"
        Me.SuperTabItem1.Text = "기초자료"
        'SuperTabControlPanel2
        Me.SuperTabControlPanel2.Controls.Add(Me.cmdProgress)
        Me.SuperTabControlPanel2.Controls.Add(Me.chkOnlyJinryo)
        Me.SuperTabControlPanel2.Controls.Add(Me.cmdLDRG)
        Me.SuperTabControlPanel2.Controls.Add(Me.LabelX9)
        Me.SuperTabControlPanel2.Controls.Add(Me.cmbYh)
        Me.SuperTabControlPanel2.Controls.Add(Me.chkYewe)
        Me.SuperTabControlPanel2.Controls.Add(Me.grpWeibgu)
        Me.SuperTabControlPanel2.Controls.Add(Me.chkDel)
        Me.SuperTabControlPanel2.Controls.Add(Me.chkNotAuto)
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
        Me.SuperTabControlPanel2.Size = New System.Drawing.Size(643, 313)
        Me.SuperTabControlPanel2.TabIndex = 0
        Me.SuperTabControlPanel2.TabItem = Me.SuperTabItem2
        'chkOnlyJinryo
        Me.chkOnlyJinryo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkOnlyJinryo.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkOnlyJinryo.Location = New System.Drawing.Point(325, 62)
        Me.chkOnlyJinryo.Name = "chkOnlyJinryo"
        Me.chkOnlyJinryo.Size = New System.Drawing.Size(153, 16)
        Me.chkOnlyJinryo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkOnlyJinryo.TabIndex = 23
        Me.chkOnlyJinryo.Text = "진료기록만 변환"
        Me.chkOnlyJinryo.TextColor = System.Drawing.Color.Blue
        'cmdLDRG
        Me.cmdLDRG.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdLDRG.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdLDRG.Location = New System.Drawing.Point(255, 170)
        Me.cmdLDRG.Name = "cmdLDRG"
        Me.cmdLDRG.Size = New System.Drawing.Size(119, 37)
        Me.cmdLDRG.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdLDRG.Symbol = ChrW(&HF01D)
        Me.cmdLDRG.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdLDRG.TabIndex = 22
        Me.cmdLDRG.Text = "환자평가표"
        Me.cmdLDRG.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'LabelX9
        Me.LabelX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX9.Location = New System.Drawing.Point(22, 23)
        Me.LabelX9.Name = "LabelX9"
        Me.LabelX9.Size = New System.Drawing.Size(68, 23)
        Me.LabelX9.TabIndex = 20
        Me.LabelX9.Text = "양/한방"
        Me.LabelX9.TextAlignment = System.Drawing.StringAlignment.Far
        Me.LabelX9.Visible = False
        'cmbYh
        Me.cmbYh.DisplayMember = "Text"
        Me.cmbYh.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbYh.FormattingEnabled = True
        Me.cmbYh.ItemHeight = 15
        Me.cmbYh.Location = New System.Drawing.Point(94, 23)
        Me.cmbYh.Name = "cmbYh"
        Me.cmbYh.Size = New System.Drawing.Size(86, 21)
        Me.cmbYh.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmbYh.TabIndex = 19
        Me.cmbYh.Visible = False
        'chkYewe
        Me.chkYewe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkYewe.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.chkYewe.Location = New System.Drawing.Point(498, 38)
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
        Me.grpWeibgu.Location = New System.Drawing.Point(94, 72)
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
        Me.chkDel.Location = New System.Drawing.Point(325, 38)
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
        Me.chkNotAuto.Size = New System.Drawing.Size(159, 16)
        Me.chkNotAuto.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.chkNotAuto.TabIndex = 15
        Me.chkNotAuto.Text = "자동산정수가 변환안함"
        Me.chkNotAuto.TextColor = System.Drawing.Color.RoyalBlue
        Me.chkNotAuto.Visible = False
        'cmdJinryoConv
        Me.cmdJinryoConv.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdJinryoConv.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdJinryoConv.Location = New System.Drawing.Point(131, 170)
        Me.cmdJinryoConv.Name = "cmdJinryoConv"
        Me.cmdJinryoConv.Size = New System.Drawing.Size(119, 37)
        Me.cmdJinryoConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdJinryoConv.Symbol = ChrW(&HF01D)
        Me.cmdJinryoConv.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdJinryoConv.TabIndex = 14
        Me.cmdJinryoConv.Text = "진료내역변환"
        Me.cmdJinryoConv.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'dtpEymd
        Me.dtpEymd.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtpEymd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpEymd.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDownArrow
        Me.dtpEymd.ButtonDropDown.Visible = True
        Me.dtpEymd.IsPopupCalendarOpen = False
        Me.dtpEymd.Location = New System.Drawing.Point(325, 108)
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
        Me.LabelX5.Location = New System.Drawing.Point(253, 108)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(68, 23)
        Me.LabelX5.TabIndex = 11
        Me.LabelX5.Text = "종료일자"
        Me.LabelX5.TextAlignment = System.Drawing.StringAlignment.Far
        'dtpSymd
        Me.dtpSymd.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.dtpSymd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.dtpSymd.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDownArrow
        Me.dtpSymd.ButtonDropDown.Visible = True
        Me.dtpSymd.IsPopupCalendarOpen = False
        Me.dtpSymd.Location = New System.Drawing.Point(94, 108)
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
        Me.LabelX4.Location = New System.Drawing.Point(22, 108)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(68, 23)
        Me.LabelX4.TabIndex = 9
        Me.LabelX4.Text = "시작일자"
        Me.LabelX4.TextAlignment = System.Drawing.StringAlignment.Far
        'LabelX3
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(22, 76)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(68, 23)
        Me.LabelX3.TabIndex = 8
        Me.LabelX3.Text = "외래/입원"
        Me.LabelX3.TextAlignment = System.Drawing.StringAlignment.Far
        'LabelX2
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(22, 48)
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
        Me.cmbSaup.Location = New System.Drawing.Point(94, 48)
        Me.cmbSaup.Name = "cmbSaup"
        Me.cmbSaup.Size = New System.Drawing.Size(86, 21)
        Me.cmbSaup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmbSaup.TabIndex = 6
        'SuperTabItem2
        Me.SuperTabItem2.AttachedControl = Me.SuperTabControlPanel2
        Me.SuperTabItem2.GlobalItem = False
        Me.SuperTabItem2.Name = "SuperTabItem2"
        Me.SuperTabItem2.Text = "진료자료"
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
        Me.rlabelTitle.Size = New System.Drawing.Size(399, 41)
        Me.rlabelTitle.TabIndex = 4
        Me.rlabelTitle.Text = "<b><font size=""+6""><i>  KCom(아이차트)   </i><font color=""#B02B2C"">  데이터변환 " &
    " </font></font></b>"
        'fdlgConv
        Me.fdlgConv.FileName = "OpenFileDialog1"
        'cmdProgress
        Me.cmdProgress.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdProgress.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdProgress.Location = New System.Drawing.Point(379, 170)
        Me.cmdProgress.Name = "cmdProgress"
        Me.cmdProgress.Size = New System.Drawing.Size(119, 37)
        Me.cmdProgress.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdProgress.Symbol = ChrW(&HF01D)
        Me.cmdProgress.SymbolColor = System.Drawing.Color.DodgerBlue
        Me.cmdProgress.TabIndex = 24
        Me.cmdProgress.Text = "경과기록"
        Me.cmdProgress.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        'frmOtherType10
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(653, 536)
        Me.Controls.Add(Me.pnlCenter)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "frmOtherType10"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlCenter.ResumeLayout(False)
        CType(Me.tabDataBase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabDataBase.ResumeLayout(False)
        Me.SuperTabControlPanel6.ResumeLayout(False)
        CType(Me.sprExcel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sprExcel_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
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
