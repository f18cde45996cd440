Partial Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        pnlCenter = New DevComponents.DotNetBar.PanelEx()
        tabDataBase = New DevComponents.DotNetBar.SuperTabControl()
        SuperTabControlPanel6 = New DevComponents.DotNetBar.SuperTabControlPanel()
        lblBase = New DevComponents.DotNetBar.LabelX()
        txtPassword = New DevComponents.DotNetBar.Controls.TextBoxX()
        LabelX7 = New DevComponents.DotNetBar.LabelX()
        txtID = New DevComponents.DotNetBar.Controls.TextBoxX()
        LabelX8 = New DevComponents.DotNetBar.LabelX()
        txtDataBase = New DevComponents.DotNetBar.Controls.TextBoxX()
        LabelX6 = New DevComponents.DotNetBar.LabelX()
        txtServer = New DevComponents.DotNetBar.Controls.TextBoxX()
        LabelX1 = New DevComponents.DotNetBar.LabelX()
        SuperTabItem6 = New DevComponents.DotNetBar.SuperTabItem()
        GroupPanel2 = New DevComponents.DotNetBar.Controls.GroupPanel()
        optLongterm = New DevComponents.DotNetBar.Controls.CheckBoxX()
        optMedical = New DevComponents.DotNetBar.Controls.CheckBoxX()
        optLocal = New DevComponents.DotNetBar.Controls.CheckBoxX()
        tabConv = New DevComponents.DotNetBar.SuperTabControl()
        SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        cmdConv13 = New DevComponents.DotNetBar.ButtonX()
        cmdConv12 = New DevComponents.DotNetBar.ButtonX()
        cmdConv11 = New DevComponents.DotNetBar.ButtonX()
        cmdConv9 = New DevComponents.DotNetBar.ButtonX()
        cmdConv10 = New DevComponents.DotNetBar.ButtonX()
        cmdConv8 = New DevComponents.DotNetBar.ButtonX()
        cmdConv7 = New DevComponents.DotNetBar.ButtonX()
        cmdConv6 = New DevComponents.DotNetBar.ButtonX()
        cmdConv5 = New DevComponents.DotNetBar.ButtonX()
        cmdConv4 = New DevComponents.DotNetBar.ButtonX()
        cmdConv3 = New DevComponents.DotNetBar.ButtonX()
        cmdConv2 = New DevComponents.DotNetBar.ButtonX()
        cmdConv1 = New DevComponents.DotNetBar.ButtonX()
        SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        cmdIlyun = New DevComponents.DotNetBar.ButtonX()
        LabelX9 = New DevComponents.DotNetBar.LabelX()
        cmbYh = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        chkYewe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        grpWeibgu = New DevComponents.DotNetBar.Controls.GroupPanel()
        optAll = New DevComponents.DotNetBar.Controls.CheckBoxX()
        optWe = New DevComponents.DotNetBar.Controls.CheckBoxX()
        optIb = New DevComponents.DotNetBar.Controls.CheckBoxX()
        chkDel = New DevComponents.DotNetBar.Controls.CheckBoxX()
        chkNotAuto = New DevComponents.DotNetBar.Controls.CheckBoxX()
        cmdJinryoConv = New DevComponents.DotNetBar.ButtonX()
        dtpEymd = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        LabelX5 = New DevComponents.DotNetBar.LabelX()
        dtpSymd = New DevComponents.Editors.DateTimeAdv.DateTimeInput()
        LabelX4 = New DevComponents.DotNetBar.LabelX()
        LabelX3 = New DevComponents.DotNetBar.LabelX()
        LabelX2 = New DevComponents.DotNetBar.LabelX()
        cmbSaup = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        SuperTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        pnlTop = New DevComponents.DotNetBar.PanelEx()
        rlabelTitle = New DevComponents.DotNetBar.Controls.ReflectionLabel()
        pnlCenter.SuspendLayout()
        CType(tabDataBase, ComponentModel.ISupportInitialize).BeginInit()
        tabDataBase.SuspendLayout()
        SuperTabControlPanel6.SuspendLayout()
        GroupPanel2.SuspendLayout()
        CType(tabConv, ComponentModel.ISupportInitialize).BeginInit()
        tabConv.SuspendLayout()
        SuperTabControlPanel1.SuspendLayout()
        SuperTabControlPanel2.SuspendLayout()
        grpWeibgu.SuspendLayout()
        CType(dtpEymd, ComponentModel.ISupportInitialize).BeginInit()
        CType(dtpSymd, ComponentModel.ISupportInitialize).BeginInit()
        pnlTop.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlCenter
        ' 
        pnlCenter.CanvasColor = SystemColors.Control
        pnlCenter.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        pnlCenter.Controls.Add(tabDataBase)
        pnlCenter.Controls.Add(GroupPanel2)
        pnlCenter.Controls.Add(tabConv)
        pnlCenter.DisabledBackColor = Color.Empty
        pnlCenter.Dock = DockStyle.Fill
        pnlCenter.Location = New Point(0, 44)
        pnlCenter.Name = "pnlCenter"
        pnlCenter.Size = New Size(653, 492)
        pnlCenter.Style.Alignment = StringAlignment.Center
        pnlCenter.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        pnlCenter.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        pnlCenter.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        pnlCenter.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        pnlCenter.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        pnlCenter.Style.GradientAngle = 90
        pnlCenter.TabIndex = 7
        ' 
        ' tabDataBase
        ' 
        ' 
        ' 
        ' 
        ' 
        ' 
        ' 
        tabDataBase.ControlBox.CloseBox.Name = ""
        ' 
        ' 
        ' 
        tabDataBase.ControlBox.MenuBox.Name = ""
        tabDataBase.ControlBox.Name = ""
        tabDataBase.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {tabDataBase.ControlBox.MenuBox, tabDataBase.ControlBox.CloseBox})
        tabDataBase.Controls.Add(SuperTabControlPanel6)
        tabDataBase.Location = New Point(5, 6)
        tabDataBase.Name = "tabDataBase"
        tabDataBase.ReorderTabsEnabled = True
        tabDataBase.SelectedTabFont = New Font("굴림", 9F, FontStyle.Bold)
        tabDataBase.SelectedTabIndex = 0
        tabDataBase.Size = New Size(643, 98)
        tabDataBase.TabFont = New Font("굴림", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(129))
        tabDataBase.TabIndex = 7
        tabDataBase.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {SuperTabItem6})
        tabDataBase.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        tabDataBase.Text = "SuperTabControl1"
        ' 
        ' SuperTabControlPanel6
        ' 
        SuperTabControlPanel6.Controls.Add(lblBase)
        SuperTabControlPanel6.Controls.Add(txtPassword)
        SuperTabControlPanel6.Controls.Add(LabelX7)
        SuperTabControlPanel6.Controls.Add(txtID)
        SuperTabControlPanel6.Controls.Add(LabelX8)
        SuperTabControlPanel6.Controls.Add(txtDataBase)
        SuperTabControlPanel6.Controls.Add(LabelX6)
        SuperTabControlPanel6.Controls.Add(txtServer)
        SuperTabControlPanel6.Controls.Add(LabelX1)
        SuperTabControlPanel6.Dock = DockStyle.Fill
        SuperTabControlPanel6.Location = New Point(0, 24)
        SuperTabControlPanel6.Name = "SuperTabControlPanel6"
        SuperTabControlPanel6.Size = New Size(643, 74)
        SuperTabControlPanel6.TabIndex = 1
        SuperTabControlPanel6.TabItem = SuperTabItem6
        ' 
        ' lblBase
        ' 
        lblBase.BackColor = Color.LemonChiffon
        ' 
        ' 
        ' 
        lblBase.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        lblBase.Location = New Point(613, 10)
        lblBase.Name = "lblBase"
        lblBase.Size = New Size(23, 19)
        lblBase.TabIndex = 10
        ' 
        ' txtPassword
        ' 
        ' 
        ' 
        ' 
        txtPassword.Border.Class = "TextBoxBorder"
        txtPassword.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        txtPassword.Location = New Point(400, 37)
        txtPassword.Name = "txtPassword"
        txtPassword.PreventEnterBeep = True
        txtPassword.Size = New Size(110, 21)
        txtPassword.TabIndex = 9
        ' 
        ' LabelX7
        ' 
        ' 
        ' 
        ' 
        LabelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX7.Location = New Point(309, 35)
        LabelX7.Name = "LabelX7"
        LabelX7.Size = New Size(86, 23)
        LabelX7.TabIndex = 8
        LabelX7.Text = "Password"
        LabelX7.TextAlignment = StringAlignment.Far
        ' 
        ' txtID
        ' 
        ' 
        ' 
        ' 
        txtID.Border.Class = "TextBoxBorder"
        txtID.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        txtID.Location = New Point(400, 10)
        txtID.Name = "txtID"
        txtID.PreventEnterBeep = True
        txtID.Size = New Size(106, 21)
        txtID.TabIndex = 7
        ' 
        ' LabelX8
        ' 
        ' 
        ' 
        ' 
        LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX8.Location = New Point(309, 8)
        LabelX8.Name = "LabelX8"
        LabelX8.Size = New Size(86, 23)
        LabelX8.TabIndex = 6
        LabelX8.Text = "ID"
        LabelX8.TextAlignment = StringAlignment.Far
        ' 
        ' txtDataBase
        ' 
        ' 
        ' 
        ' 
        txtDataBase.Border.Class = "TextBoxBorder"
        txtDataBase.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        txtDataBase.Location = New Point(121, 39)
        txtDataBase.Name = "txtDataBase"
        txtDataBase.PreventEnterBeep = True
        txtDataBase.Size = New Size(110, 21)
        txtDataBase.TabIndex = 5
        ' 
        ' LabelX6
        ' 
        ' 
        ' 
        ' 
        LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX6.Location = New Point(30, 37)
        LabelX6.Name = "LabelX6"
        LabelX6.Size = New Size(86, 23)
        LabelX6.TabIndex = 4
        LabelX6.Text = "데이터베이스"
        LabelX6.TextAlignment = StringAlignment.Far
        ' 
        ' txtServer
        ' 
        ' 
        ' 
        ' 
        txtServer.Border.Class = "TextBoxBorder"
        txtServer.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        txtServer.Location = New Point(121, 12)
        txtServer.Name = "txtServer"
        txtServer.PreventEnterBeep = True
        txtServer.Size = New Size(176, 21)
        txtServer.TabIndex = 3
        ' 
        ' LabelX1
        ' 
        ' 
        ' 
        ' 
        LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX1.Location = New Point(30, 10)
        LabelX1.Name = "LabelX1"
        LabelX1.Size = New Size(86, 23)
        LabelX1.TabIndex = 2
        LabelX1.Text = "서버"
        LabelX1.TextAlignment = StringAlignment.Far
        ' 
        ' SuperTabItem6
        ' 
        SuperTabItem6.AttachedControl = SuperTabControlPanel6
        SuperTabItem6.GlobalItem = False
        SuperTabItem6.Name = "SuperTabItem6"
        SuperTabItem6.Text = "Oracle"
        ' 
        ' GroupPanel2
        ' 
        ' 
        ' 
        ' 
        GroupPanel2.CanvasColor = SystemColors.Control
        GroupPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        GroupPanel2.Controls.Add(optLongterm)
        GroupPanel2.Controls.Add(optMedical)
        GroupPanel2.Controls.Add(optLocal)
        GroupPanel2.DisabledBackColor = Color.Empty
        GroupPanel2.Location = New Point(405, 110)
        GroupPanel2.Name = "GroupPanel2"
        GroupPanel2.Size = New Size(198, 29)
        ' 
        ' 
        ' 
        GroupPanel2.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        GroupPanel2.Style.BackColorGradientAngle = 90
        GroupPanel2.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        GroupPanel2.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        GroupPanel2.Style.BorderBottomWidth = 1
        GroupPanel2.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        GroupPanel2.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        GroupPanel2.Style.BorderLeftWidth = 1
        GroupPanel2.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        GroupPanel2.Style.BorderRightWidth = 1
        GroupPanel2.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        GroupPanel2.Style.BorderTopWidth = 1
        GroupPanel2.Style.CornerDiameter = 4
        GroupPanel2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        GroupPanel2.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        GroupPanel2.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        GroupPanel2.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        ' 
        ' 
        ' 
        GroupPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        ' 
        ' 
        ' 
        GroupPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        GroupPanel2.TabIndex = 6
        ' 
        ' optLongterm
        ' 
        ' 
        ' 
        ' 
        optLongterm.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        optLongterm.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        optLongterm.Checked = True
        optLongterm.CheckState = CheckState.Checked
        optLongterm.CheckValue = "Y"
        optLongterm.Location = New Point(116, 3)
        optLongterm.Name = "optLongterm"
        optLongterm.Size = New Size(72, 16)
        optLongterm.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        optLongterm.TabIndex = 6
        optLongterm.Text = "요양병원"
        optLongterm.TextColor = Color.Black
        ' 
        ' optMedical
        ' 
        ' 
        ' 
        ' 
        optMedical.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        optMedical.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        optMedical.Location = New Point(63, 3)
        optMedical.Name = "optMedical"
        optMedical.Size = New Size(52, 16)
        optMedical.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        optMedical.TabIndex = 5
        optMedical.Text = "병원"
        optMedical.TextColor = Color.Black
        ' 
        ' optLocal
        ' 
        ' 
        ' 
        ' 
        optLocal.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        optLocal.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        optLocal.Location = New Point(7, 3)
        optLocal.Name = "optLocal"
        optLocal.Size = New Size(58, 16)
        optLocal.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        optLocal.TabIndex = 4
        optLocal.Text = "의원"
        optLocal.TextColor = Color.Black
        ' 
        ' tabConv
        ' 
        ' 
        ' 
        ' 
        ' 
        ' 
        ' 
        tabConv.ControlBox.CloseBox.Name = ""
        ' 
        ' 
        ' 
        tabConv.ControlBox.MenuBox.Name = ""
        tabConv.ControlBox.Name = ""
        tabConv.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {tabConv.ControlBox.MenuBox, tabConv.ControlBox.CloseBox})
        tabConv.Controls.Add(SuperTabControlPanel1)
        tabConv.Controls.Add(SuperTabControlPanel2)
        tabConv.Location = New Point(5, 148)
        tabConv.Name = "tabConv"
        tabConv.ReorderTabsEnabled = True
        tabConv.SelectedTabFont = New Font("굴림", 9F, FontStyle.Bold)
        tabConv.SelectedTabIndex = 0
        tabConv.Size = New Size(643, 339)
        tabConv.TabFont = New Font("굴림", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(129))
        tabConv.TabIndex = 5
        tabConv.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {SuperTabItem1, SuperTabItem2})
        tabConv.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        ' 
        ' SuperTabControlPanel1
        ' 
        SuperTabControlPanel1.Controls.Add(cmdConv13)
        SuperTabControlPanel1.Controls.Add(cmdConv12)
        SuperTabControlPanel1.Controls.Add(cmdConv11)
        SuperTabControlPanel1.Controls.Add(cmdConv9)
        SuperTabControlPanel1.Controls.Add(cmdConv10)
        SuperTabControlPanel1.Controls.Add(cmdConv8)
        SuperTabControlPanel1.Controls.Add(cmdConv7)
        SuperTabControlPanel1.Controls.Add(cmdConv6)
        SuperTabControlPanel1.Controls.Add(cmdConv5)
        SuperTabControlPanel1.Controls.Add(cmdConv4)
        SuperTabControlPanel1.Controls.Add(cmdConv3)
        SuperTabControlPanel1.Controls.Add(cmdConv2)
        SuperTabControlPanel1.Controls.Add(cmdConv1)
        SuperTabControlPanel1.Dock = DockStyle.Fill
        SuperTabControlPanel1.Location = New Point(0, 26)
        SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        SuperTabControlPanel1.Size = New Size(643, 313)
        SuperTabControlPanel1.TabIndex = 1
        SuperTabControlPanel1.TabItem = SuperTabItem1
        SuperTabControlPanel1.Tag = ""
        ' 
        ' cmdConv13
        ' 
        cmdConv13.AccessibleRole = AccessibleRole.PushButton
        cmdConv13.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv13.Location = New Point(309, 149)
        cmdConv13.Name = "cmdConv13"
        cmdConv13.Size = New Size(129, 39)
        cmdConv13.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv13.Symbol = ""
        cmdConv13.SymbolColor = Color.DodgerBlue
        cmdConv13.TabIndex = 18
        cmdConv13.Tag = "13"
        cmdConv13.Text = "한방묶음"
        cmdConv13.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv12
        ' 
        cmdConv12.AccessibleRole = AccessibleRole.PushButton
        cmdConv12.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv12.Location = New Point(309, 104)
        cmdConv12.Name = "cmdConv12"
        cmdConv12.Size = New Size(129, 39)
        cmdConv12.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv12.Symbol = ""
        cmdConv12.SymbolColor = Color.DodgerBlue
        cmdConv12.TabIndex = 17
        cmdConv12.Tag = "12"
        cmdConv12.Text = "한방약수가"
        cmdConv12.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv11
        ' 
        cmdConv11.AccessibleRole = AccessibleRole.PushButton
        cmdConv11.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv11.Location = New Point(309, 59)
        cmdConv11.Name = "cmdConv11"
        cmdConv11.Size = New Size(129, 39)
        cmdConv11.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv11.Symbol = ""
        cmdConv11.SymbolColor = Color.DodgerBlue
        cmdConv11.TabIndex = 16
        cmdConv11.Tag = "11"
        cmdConv11.Text = "묶음자료"
        cmdConv11.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv9
        ' 
        cmdConv9.AccessibleRole = AccessibleRole.PushButton
        cmdConv9.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv9.Location = New Point(161, 104)
        cmdConv9.Name = "cmdConv9"
        cmdConv9.Size = New Size(129, 39)
        cmdConv9.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv9.Symbol = ""
        cmdConv9.SymbolColor = Color.DodgerBlue
        cmdConv9.TabIndex = 15
        cmdConv9.Tag = "9"
        cmdConv9.Text = "폐렴,패혈증"
        cmdConv9.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv10
        ' 
        cmdConv10.AccessibleRole = AccessibleRole.PushButton
        cmdConv10.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv10.Location = New Point(309, 14)
        cmdConv10.Name = "cmdConv10"
        cmdConv10.Size = New Size(129, 39)
        cmdConv10.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv10.Symbol = ""
        cmdConv10.SymbolColor = Color.DodgerBlue
        cmdConv10.TabIndex = 14
        cmdConv10.Tag = "10"
        cmdConv10.Text = "약수가등록"
        cmdConv10.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv8
        ' 
        cmdConv8.AccessibleRole = AccessibleRole.PushButton
        cmdConv8.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv8.Location = New Point(161, 194)
        cmdConv8.Name = "cmdConv8"
        cmdConv8.Size = New Size(129, 39)
        cmdConv8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv8.Symbol = ""
        cmdConv8.SymbolColor = Color.DodgerBlue
        cmdConv8.TabIndex = 13
        cmdConv8.Tag = "8"
        cmdConv8.Text = "환자평가표"
        cmdConv8.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv7
        ' 
        cmdConv7.AccessibleRole = AccessibleRole.PushButton
        cmdConv7.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv7.Location = New Point(161, 149)
        cmdConv7.Name = "cmdConv7"
        cmdConv7.Size = New Size(129, 39)
        cmdConv7.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv7.Symbol = ""
        cmdConv7.SymbolColor = Color.DodgerBlue
        cmdConv7.TabIndex = 12
        cmdConv7.Tag = "7"
        cmdConv7.Text = "입퇴원협진분리"
        cmdConv7.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv6
        ' 
        cmdConv6.AccessibleRole = AccessibleRole.PushButton
        cmdConv6.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv6.Location = New Point(161, 59)
        cmdConv6.Name = "cmdConv6"
        cmdConv6.Size = New Size(129, 39)
        cmdConv6.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv6.Symbol = ""
        cmdConv6.SymbolColor = Color.DodgerBlue
        cmdConv6.TabIndex = 11
        cmdConv6.Tag = "6"
        cmdConv6.Text = "입퇴원"
        cmdConv6.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv5
        ' 
        cmdConv5.AccessibleRole = AccessibleRole.PushButton
        cmdConv5.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv5.Location = New Point(161, 14)
        cmdConv5.Name = "cmdConv5"
        cmdConv5.Size = New Size(129, 39)
        cmdConv5.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv5.Symbol = ""
        cmdConv5.SymbolColor = Color.DodgerBlue
        cmdConv5.TabIndex = 10
        cmdConv5.Tag = "5"
        cmdConv5.Text = "인적사항"
        cmdConv5.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv4
        ' 
        cmdConv4.AccessibleRole = AccessibleRole.PushButton
        cmdConv4.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv4.Location = New Point(15, 149)
        cmdConv4.Name = "cmdConv4"
        cmdConv4.Size = New Size(129, 39)
        cmdConv4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv4.Symbol = ""
        cmdConv4.SymbolColor = Color.DodgerBlue
        cmdConv4.TabIndex = 9
        cmdConv4.Tag = "4"
        cmdConv4.Text = "사업장기호"
        cmdConv4.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv3
        ' 
        cmdConv3.AccessibleRole = AccessibleRole.PushButton
        cmdConv3.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv3.Location = New Point(15, 104)
        cmdConv3.Name = "cmdConv3"
        cmdConv3.Size = New Size(129, 39)
        cmdConv3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv3.Symbol = ""
        cmdConv3.SymbolColor = Color.DodgerBlue
        cmdConv3.TabIndex = 8
        cmdConv3.Tag = "3"
        cmdConv3.Text = "병실정보"
        cmdConv3.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv2
        ' 
        cmdConv2.AccessibleRole = AccessibleRole.PushButton
        cmdConv2.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv2.Location = New Point(15, 59)
        cmdConv2.Name = "cmdConv2"
        cmdConv2.Size = New Size(129, 39)
        cmdConv2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv2.Symbol = ""
        cmdConv2.SymbolColor = Color.DodgerBlue
        cmdConv2.TabIndex = 7
        cmdConv2.Tag = "2"
        cmdConv2.Text = "의사정보"
        cmdConv2.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' cmdConv1
        ' 
        cmdConv1.AccessibleRole = AccessibleRole.PushButton
        cmdConv1.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdConv1.Location = New Point(15, 14)
        cmdConv1.Name = "cmdConv1"
        cmdConv1.Size = New Size(129, 39)
        cmdConv1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdConv1.Symbol = ""
        cmdConv1.SymbolColor = Color.DodgerBlue
        cmdConv1.TabIndex = 6
        cmdConv1.Tag = "1"
        cmdConv1.Text = "병원정보"
        cmdConv1.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' SuperTabItem1
        ' 
        SuperTabItem1.AttachedControl = SuperTabControlPanel1
        SuperTabItem1.GlobalItem = False
        SuperTabItem1.Name = "SuperTabItem1"
        SuperTabItem1.Text = "기초자료"
        ' 
        ' SuperTabControlPanel2
        ' 
        SuperTabControlPanel2.Controls.Add(cmdIlyun)
        SuperTabControlPanel2.Controls.Add(LabelX9)
        SuperTabControlPanel2.Controls.Add(cmbYh)
        SuperTabControlPanel2.Controls.Add(chkYewe)
        SuperTabControlPanel2.Controls.Add(grpWeibgu)
        SuperTabControlPanel2.Controls.Add(chkDel)
        SuperTabControlPanel2.Controls.Add(chkNotAuto)
        SuperTabControlPanel2.Controls.Add(cmdJinryoConv)
        SuperTabControlPanel2.Controls.Add(dtpEymd)
        SuperTabControlPanel2.Controls.Add(LabelX5)
        SuperTabControlPanel2.Controls.Add(dtpSymd)
        SuperTabControlPanel2.Controls.Add(LabelX4)
        SuperTabControlPanel2.Controls.Add(LabelX3)
        SuperTabControlPanel2.Controls.Add(LabelX2)
        SuperTabControlPanel2.Controls.Add(cmbSaup)
        SuperTabControlPanel2.Dock = DockStyle.Fill
        SuperTabControlPanel2.Location = New Point(0, 26)
        SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        SuperTabControlPanel2.Size = New Size(643, 313)
        SuperTabControlPanel2.TabIndex = 0
        SuperTabControlPanel2.TabItem = SuperTabItem2
        ' 
        ' cmdIlyun
        ' 
        cmdIlyun.AccessibleRole = AccessibleRole.PushButton
        cmdIlyun.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdIlyun.Location = New Point(277, 170)
        cmdIlyun.Name = "cmdIlyun"
        cmdIlyun.Size = New Size(119, 37)
        cmdIlyun.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdIlyun.Symbol = ""
        cmdIlyun.SymbolColor = Color.DodgerBlue
        cmdIlyun.TabIndex = 21
        cmdIlyun.Text = "청구일련변환"
        cmdIlyun.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        cmdIlyun.Visible = False
        ' 
        ' LabelX9
        ' 
        ' 
        ' 
        ' 
        LabelX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX9.Location = New Point(22, 23)
        LabelX9.Name = "LabelX9"
        LabelX9.Size = New Size(68, 23)
        LabelX9.TabIndex = 20
        LabelX9.Text = "양/한방"
        LabelX9.TextAlignment = StringAlignment.Far
        ' 
        ' cmbYh
        ' 
        cmbYh.DisplayMember = "Text"
        cmbYh.DrawMode = DrawMode.OwnerDrawFixed
        cmbYh.FormattingEnabled = True
        cmbYh.ItemHeight = 15
        cmbYh.Location = New Point(94, 23)
        cmbYh.Name = "cmbYh"
        cmbYh.Size = New Size(86, 21)
        cmbYh.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmbYh.TabIndex = 19
        ' 
        ' chkYewe
        ' 
        ' 
        ' 
        ' 
        chkYewe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        chkYewe.Font = New Font("굴림", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(129))
        chkYewe.Location = New Point(498, 16)
        chkYewe.Name = "chkYewe"
        chkYewe.Size = New Size(100, 16)
        chkYewe.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        chkYewe.TabIndex = 18
        chkYewe.Text = "예외지역"
        chkYewe.TextColor = Color.RoyalBlue
        chkYewe.Visible = False
        ' 
        ' grpWeibgu
        ' 
        ' 
        ' 
        ' 
        grpWeibgu.CanvasColor = SystemColors.Control
        grpWeibgu.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        grpWeibgu.Controls.Add(optAll)
        grpWeibgu.Controls.Add(optWe)
        grpWeibgu.Controls.Add(optIb)
        grpWeibgu.DisabledBackColor = Color.Empty
        grpWeibgu.Location = New Point(94, 72)
        grpWeibgu.Name = "grpWeibgu"
        grpWeibgu.Size = New Size(177, 29)
        ' 
        ' 
        ' 
        grpWeibgu.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        grpWeibgu.Style.BackColorGradientAngle = 90
        grpWeibgu.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        grpWeibgu.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        grpWeibgu.Style.BorderBottomWidth = 1
        grpWeibgu.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        grpWeibgu.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        grpWeibgu.Style.BorderLeftWidth = 1
        grpWeibgu.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        grpWeibgu.Style.BorderRightWidth = 1
        grpWeibgu.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        grpWeibgu.Style.BorderTopWidth = 1
        grpWeibgu.Style.CornerDiameter = 4
        grpWeibgu.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        grpWeibgu.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        grpWeibgu.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        grpWeibgu.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        ' 
        ' 
        ' 
        grpWeibgu.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        ' 
        ' 
        ' 
        grpWeibgu.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        grpWeibgu.TabIndex = 17
        ' 
        ' optAll
        ' 
        ' 
        ' 
        ' 
        optAll.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        optAll.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        optAll.Checked = True
        optAll.CheckState = CheckState.Checked
        optAll.CheckValue = "Y"
        optAll.Location = New Point(113, 3)
        optAll.Name = "optAll"
        optAll.Size = New Size(55, 16)
        optAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        optAll.TabIndex = 6
        optAll.Text = "전체"
        optAll.TextColor = Color.Black
        ' 
        ' optWe
        ' 
        ' 
        ' 
        ' 
        optWe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        optWe.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        optWe.Location = New Point(60, 3)
        optWe.Name = "optWe"
        optWe.Size = New Size(52, 16)
        optWe.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        optWe.TabIndex = 5
        optWe.Text = "외래"
        optWe.TextColor = Color.Black
        ' 
        ' optIb
        ' 
        ' 
        ' 
        ' 
        optIb.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        optIb.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        optIb.Location = New Point(4, 3)
        optIb.Name = "optIb"
        optIb.Size = New Size(58, 16)
        optIb.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        optIb.TabIndex = 4
        optIb.Text = "입원"
        optIb.TextColor = Color.Black
        ' 
        ' chkDel
        ' 
        ' 
        ' 
        ' 
        chkDel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        chkDel.Checked = True
        chkDel.CheckState = CheckState.Checked
        chkDel.CheckValue = "Y"
        chkDel.Font = New Font("굴림", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(129))
        chkDel.Location = New Point(324, 40)
        chkDel.Name = "chkDel"
        chkDel.Size = New Size(124, 16)
        chkDel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        chkDel.TabIndex = 16
        chkDel.Text = "기존자료삭제"
        chkDel.TextColor = Color.Crimson
        ' 
        ' chkNotAuto
        ' 
        ' 
        ' 
        ' 
        chkNotAuto.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        chkNotAuto.Checked = True
        chkNotAuto.CheckState = CheckState.Checked
        chkNotAuto.CheckValue = "Y"
        chkNotAuto.Font = New Font("굴림", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(129))
        chkNotAuto.Location = New Point(325, 16)
        chkNotAuto.Name = "chkNotAuto"
        chkNotAuto.Size = New Size(159, 16)
        chkNotAuto.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        chkNotAuto.TabIndex = 15
        chkNotAuto.Text = "자동산정수가 변환안함"
        chkNotAuto.TextColor = Color.RoyalBlue
        chkNotAuto.Visible = False
        ' 
        ' cmdJinryoConv
        ' 
        cmdJinryoConv.AccessibleRole = AccessibleRole.PushButton
        cmdJinryoConv.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        cmdJinryoConv.Location = New Point(152, 170)
        cmdJinryoConv.Name = "cmdJinryoConv"
        cmdJinryoConv.Size = New Size(119, 37)
        cmdJinryoConv.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmdJinryoConv.Symbol = ""
        cmdJinryoConv.SymbolColor = Color.DodgerBlue
        cmdJinryoConv.TabIndex = 14
        cmdJinryoConv.Text = "진료내역변환"
        cmdJinryoConv.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        ' 
        ' dtpEymd
        ' 
        ' 
        ' 
        ' 
        dtpEymd.BackgroundStyle.Class = "DateTimeInputBackground"
        dtpEymd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        ' 
        ' 
        ' 
        dtpEymd.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        dtpEymd.ButtonDropDown.Visible = True
        dtpEymd.IsPopupCalendarOpen = False
        dtpEymd.Location = New Point(325, 108)
        ' 
        ' 
        ' 
        dtpEymd.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        dtpEymd.MonthCalendar.CalendarDimensions = New Size(1, 1)
        dtpEymd.MonthCalendar.ClearButtonVisible = True
        ' 
        ' 
        ' 
        dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        dtpEymd.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        dtpEymd.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        dtpEymd.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        dtpEymd.MonthCalendar.DisplayMonth = New Date(2018, 10, 1, 0, 0, 0, 0)
        ' 
        ' 
        ' 
        dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        dtpEymd.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        dtpEymd.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        dtpEymd.MonthCalendar.TodayButtonVisible = True
        dtpEymd.Name = "dtpEymd"
        dtpEymd.Size = New Size(113, 21)
        dtpEymd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        dtpEymd.TabIndex = 12
        ' 
        ' LabelX5
        ' 
        ' 
        ' 
        ' 
        LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX5.Location = New Point(253, 108)
        LabelX5.Name = "LabelX5"
        LabelX5.Size = New Size(68, 23)
        LabelX5.TabIndex = 11
        LabelX5.Text = "종료일자"
        LabelX5.TextAlignment = StringAlignment.Far
        ' 
        ' dtpSymd
        ' 
        ' 
        ' 
        ' 
        dtpSymd.BackgroundStyle.Class = "DateTimeInputBackground"
        dtpSymd.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        ' 
        ' 
        ' 
        dtpSymd.ButtonDropDown.Shortcut = DevComponents.DotNetBar.eShortcut.AltDown
        dtpSymd.ButtonDropDown.Visible = True
        dtpSymd.IsPopupCalendarOpen = False
        dtpSymd.Location = New Point(94, 108)
        ' 
        ' 
        ' 
        dtpSymd.MonthCalendar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        dtpSymd.MonthCalendar.CalendarDimensions = New Size(1, 1)
        dtpSymd.MonthCalendar.ClearButtonVisible = True
        ' 
        ' 
        ' 
        dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColorGradientAngle = 90
        dtpSymd.MonthCalendar.CommandsBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        dtpSymd.MonthCalendar.CommandsBackgroundStyle.BorderTopWidth = 1
        dtpSymd.MonthCalendar.CommandsBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        dtpSymd.MonthCalendar.DisplayMonth = New Date(2018, 10, 1, 0, 0, 0, 0)
        ' 
        ' 
        ' 
        dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColorGradientAngle = 90
        dtpSymd.MonthCalendar.NavigationBackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        dtpSymd.MonthCalendar.NavigationBackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        dtpSymd.MonthCalendar.TodayButtonVisible = True
        dtpSymd.Name = "dtpSymd"
        dtpSymd.Size = New Size(113, 21)
        dtpSymd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        dtpSymd.TabIndex = 10
        ' 
        ' LabelX4
        ' 
        ' 
        ' 
        ' 
        LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX4.Location = New Point(22, 108)
        LabelX4.Name = "LabelX4"
        LabelX4.Size = New Size(68, 23)
        LabelX4.TabIndex = 9
        LabelX4.Text = "시작일자"
        LabelX4.TextAlignment = StringAlignment.Far
        ' 
        ' LabelX3
        ' 
        ' 
        ' 
        ' 
        LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX3.Location = New Point(22, 76)
        LabelX3.Name = "LabelX3"
        LabelX3.Size = New Size(68, 23)
        LabelX3.TabIndex = 8
        LabelX3.Text = "외래/입원"
        LabelX3.TextAlignment = StringAlignment.Far
        ' 
        ' LabelX2
        ' 
        ' 
        ' 
        ' 
        LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        LabelX2.Location = New Point(22, 48)
        LabelX2.Name = "LabelX2"
        LabelX2.Size = New Size(68, 23)
        LabelX2.TabIndex = 7
        LabelX2.Text = "사업자"
        LabelX2.TextAlignment = StringAlignment.Far
        ' 
        ' cmbSaup
        ' 
        cmbSaup.DisplayMember = "Text"
        cmbSaup.DrawMode = DrawMode.OwnerDrawFixed
        cmbSaup.FormattingEnabled = True
        cmbSaup.ItemHeight = 15
        cmbSaup.Location = New Point(94, 48)
        cmbSaup.Name = "cmbSaup"
        cmbSaup.Size = New Size(86, 21)
        cmbSaup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        cmbSaup.TabIndex = 6
        ' 
        ' SuperTabItem2
        ' 
        SuperTabItem2.AttachedControl = SuperTabControlPanel2
        SuperTabItem2.GlobalItem = False
        SuperTabItem2.Name = "SuperTabItem2"
        SuperTabItem2.Text = "진료자료"
        ' 
        ' pnlTop
        ' 
        pnlTop.CanvasColor = SystemColors.Control
        pnlTop.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        pnlTop.Controls.Add(rlabelTitle)
        pnlTop.DisabledBackColor = Color.Empty
        pnlTop.Dock = DockStyle.Top
        pnlTop.Location = New Point(0, 0)
        pnlTop.Name = "pnlTop"
        pnlTop.Size = New Size(653, 44)
        pnlTop.Style.Alignment = StringAlignment.Center
        pnlTop.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        pnlTop.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        pnlTop.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        pnlTop.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        pnlTop.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        pnlTop.Style.GradientAngle = 90
        pnlTop.TabIndex = 0
        ' 
        ' rlabelTitle
        ' 
        ' 
        ' 
        ' 
        rlabelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        rlabelTitle.Font = New Font("함초롬돋움", 8.999999F, FontStyle.Regular, GraphicsUnit.Point, CByte(129))
        rlabelTitle.Location = New Point(13, 1)
        rlabelTitle.Name = "rlabelTitle"
        rlabelTitle.Size = New Size(260, 41)
        rlabelTitle.TabIndex = 4
        rlabelTitle.Text = "<b><font size=""+6""><i>  프리포스   </i><font color=""#B02B2C"">  데이터변환  </f" &
    "ont></font></b>"
        ' 
        ' frmOtherType2
        ' 
        AutoScaleDimensions = New SizeF(7F, 12F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(653, 536)
        Controls.Add(pnlCenter)
        Controls.Add(pnlTop)
        Name = "frmOtherType2"
        pnlCenter.ResumeLayout(False)
        CType(tabDataBase, ComponentModel.ISupportInitialize).EndInit()
        tabDataBase.ResumeLayout(False)
        SuperTabControlPanel6.ResumeLayout(False)
        GroupPanel2.ResumeLayout(False)
        CType(tabConv, ComponentModel.ISupportInitialize).EndInit()
        tabConv.ResumeLayout(False)
        SuperTabControlPanel1.ResumeLayout(False)
        SuperTabControlPanel2.ResumeLayout(False)
        grpWeibgu.ResumeLayout(False)
        CType(dtpEymd, ComponentModel.ISupportInitialize).EndInit()
        CType(dtpSymd, ComponentModel.ISupportInitialize).EndInit()
        pnlTop.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

End Class
