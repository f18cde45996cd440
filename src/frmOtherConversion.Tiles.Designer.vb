<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOtherConversion
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOtherConversion))
        Me.pnlTop = New DevComponents.DotNetBar.PanelEx()
        Me.pnlRight = New DevComponents.DotNetBar.PanelEx()
        Me.pnlLeft = New DevComponents.DotNetBar.PanelEx()
        Me.metroTilePanel1 = New DevComponents.DotNetBar.Metro.MetroTilePanel()
        Me.mtileType1 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType2 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType3 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType4 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType5 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType11 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType6 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType7 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType8 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType9 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType10 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType12 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType13 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType14 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.mtileType15 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItem1 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.MetroTileItem3 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.pnlBottom = New DevComponents.DotNetBar.PanelEx()
        Me.lblInfoMain = New DevComponents.DotNetBar.LabelX()
        Me.lblInfoSub = New DevComponents.DotNetBar.LabelX()
        Me.barMain = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.barSub = New DevComponents.DotNetBar.Controls.ProgressBarX()
        Me.MetroTileItem2 = New DevComponents.DotNetBar.Metro.MetroTileItem()
        Me.pnlTop.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        'pnlTop
        Me.pnlTop.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlTop.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlTop.Controls.Add(Me.pnlRight)
        Me.pnlTop.Controls.Add(Me.pnlLeft)
        Me.pnlTop.DisabledBackColor = System.Drawing.Color.Empty
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(821, 538)
        Me.pnlTop.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlTop.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlTop.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlTop.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlTop.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlTop.Style.GradientAngle = 90
        Me.pnlTop.TabIndex = 0
        'pnlRight
        Me.pnlRight.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlRight.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlRight.DisabledBackColor = System.Drawing.Color.Empty
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(171, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(650, 538)
        Me.pnlRight.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlRight.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlRight.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlRight.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlRight.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlRight.Style.GradientAngle = 90
        Me.pnlRight.TabIndex = 15
        'pnlLeft
        Me.pnlLeft.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlLeft.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlLeft.Controls.Add(Me.metroTilePanel1)
        Me.pnlLeft.DisabledBackColor = System.Drawing.Color.Empty
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(171, 538)
        Me.pnlLeft.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlLeft.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlLeft.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlLeft.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlLeft.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlLeft.Style.GradientAngle = 90
        Me.pnlLeft.TabIndex = 11
        'metroTilePanel1
        Me.metroTilePanel1.BackgroundStyle.Class = "MetroTilePanel"
        Me.metroTilePanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.metroTilePanel1.ContainerControlProcessDialogKey = True
        Me.metroTilePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.metroTilePanel1.DragDropSupport = True
        Me.metroTilePanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.mtileType1, Me.mtileType2, Me.mtileType3, Me.mtileType4, Me.mtileType5, Me.mtileType11, Me.mtileType6, Me.mtileType7, Me.mtileType8, Me.mtileType9, Me.mtileType10, Me.mtileType12, Me.mtileType13, Me.mtileType14, Me.mtileType15})
        Me.metroTilePanel1.ItemSpacing = 8
        Me.metroTilePanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.metroTilePanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.metroTilePanel1.Location = New System.Drawing.Point(0, 0)
        Me.metroTilePanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.metroTilePanel1.Name = "metroTilePanel1"
        Me.metroTilePanel1.Size = New System.Drawing.Size(171, 538)
        Me.metroTilePanel1.TabIndex = 1
        Me.metroTilePanel1.Text = "metroTilePanel1"
        'mtileType1
        Me.mtileType1.ImageIndent = New System.Drawing.Point(2, 6)
        Me.mtileType1.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType1.Name = "mtileType1"
        Me.mtileType1.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType1.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType1.SymbolSize = 26.0!
        Me.mtileType1.TileColor = CType(21, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType1.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType1.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType1.TitleText = "의사랑"
        Me.mtileType1.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType2
        Me.mtileType2.ImageIndent = New System.Drawing.Point(2, 6)
        Me.mtileType2.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType2.Name = "mtileType2"
        Me.mtileType2.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType2.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType2.SymbolSize = 26.0!
        Me.mtileType2.TileColor = CType(22, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType2.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType2.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType2.TitleText = "프리포스"
        Me.mtileType2.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType3
        Me.mtileType3.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType3.Name = "mtileType3"
        Me.mtileType3.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType3.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType3.SymbolSize = 26.0!
        Me.mtileType3.TileColor = CType(6, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType3.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType3.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType3.TitleText = "브레인(ASP)"
        Me.mtileType3.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType4
        Me.mtileType4.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType4.Name = "mtileType4"
        Me.mtileType4.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType4.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType4.SymbolSize = 26.0!
        Me.mtileType4.TileColor = CType(4, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType4.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType4.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType4.TitleText = "브레인변환"
        Me.mtileType4.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType5
        Me.mtileType5.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType5.Name = "mtileType5"
        Me.mtileType5.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType5.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType5.SymbolSize = 26.0!
        Me.mtileType5.TileColor = CType(8, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType5.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType5.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType5.TitleText = "전능(Welvavik)"
        Me.mtileType5.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType11
        Me.mtileType11.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType11.Name = "mtileType11"
        Me.mtileType11.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType11.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType11.SymbolSize = 26.0!
        Me.mtileType11.TileColor = CType(19, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType11.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType11.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType11.TitleText = "전능(스마트NC)"
        Me.mtileType11.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType6
        Me.mtileType6.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType6.Name = "mtileType6"
        Me.mtileType6.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType6.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType6.SymbolSize = 26.0!
        Me.mtileType6.TileColor = CType(10, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType6.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType6.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType6.TitleText = "동의보감"
        Me.mtileType6.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType7
        Me.mtileType7.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType7.Name = "mtileType7"
        Me.mtileType7.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType7.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType7.SymbolSize = 26.0!
        Me.mtileType7.TileColor = CType(12, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType7.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType7.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType7.TitleText = "병컴"
        Me.mtileType7.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType8
        Me.mtileType8.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType8.Name = "mtileType8"
        Me.mtileType8.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType8.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType8.SymbolSize = 26.0!
        Me.mtileType8.TileColor = CType(5, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType8.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType8.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType8.TitleText = "네오(SENSE)"
        Me.mtileType8.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType9
        Me.mtileType9.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType9.Name = "mtileType9"
        Me.mtileType9.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType9.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType9.SymbolSize = 26.0!
        Me.mtileType9.TileColor = CType(7, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType9.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType9.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType9.TitleText = "EMR LAB"
        Me.mtileType9.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType10
        Me.mtileType10.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType10.Name = "mtileType10"
        Me.mtileType10.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType10.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType10.SymbolSize = 26.0!
        Me.mtileType10.TileColor = CType(16, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType10.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType10.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType10.TitleText = "KCom"
        Me.mtileType10.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType12
        Me.mtileType12.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType12.Name = "mtileType12"
        Me.mtileType12.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType12.SymbolColor = System.Drawing.Color.Empty
        Me.mtileType12.SymbolSize = 26.0!
        Me.mtileType12.TileColor = CType(20, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType12.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType12.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType12.TitleText = "닉스"
        Me.mtileType12.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType13
        Me.mtileType13.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType13.Name = "mtileType13"
        Me.mtileType13.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType13.SymbolColor = System.Drawing.Color.White
        Me.mtileType13.SymbolSize = 26.0!
        Me.mtileType13.TileColor = CType(9, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType13.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType13.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType13.TitleText = "다솜"
        Me.mtileType13.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType14
        Me.mtileType14.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType14.Name = "mtileType14"
        Me.mtileType14.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType14.SymbolColor = System.Drawing.Color.White
        Me.mtileType14.SymbolSize = 26.0!
        Me.mtileType14.TileColor = CType(13, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType14.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType14.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType14.TitleText = "명의_보령제약"
        Me.mtileType14.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'mtileType15
        Me.mtileType15.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.mtileType15.Name = "mtileType15"
        Me.mtileType15.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.mtileType15.SymbolColor = System.Drawing.Color.White
        Me.mtileType15.SymbolSize = 26.0!
        Me.mtileType15.TileColor = CType(14, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.mtileType15.TileSize = New System.Drawing.Size(110, 60)
        Me.mtileType15.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.mtileType15.TitleText = "지누스"
        Me.mtileType15.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'MetroTileItem1
        Me.MetroTileItem1.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItem1.Name = "MetroTileItem1"
        Me.MetroTileItem1.Symbol = Global.Microsoft.VisualBasic.ChrW(61451)
        Me.MetroTileItem1.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItem1.SymbolSize = 26.0!
        Me.MetroTileItem1.TileColor = CType(6, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.MetroTileItem1.TileSize = New System.Drawing.Size(120, 70)
        Me.MetroTileItem1.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItem1.TitleText = "브레인변환(ASP)"
        Me.MetroTileItem1.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'MetroTileItem3
        Me.MetroTileItem3.Name = "MetroTileItem3"
        Me.MetroTileItem3.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItem3.TileColor = CType(4, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.MetroTileItem3.TileSize = New System.Drawing.Size(120, 70)
        Me.MetroTileItem3.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        'pnlBottom
        Me.pnlBottom.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlBottom.Controls.Add(Me.lblInfoMain)
        Me.pnlBottom.Controls.Add(Me.lblInfoSub)
        Me.pnlBottom.Controls.Add(Me.barMain)
        Me.pnlBottom.Controls.Add(Me.barSub)
        Me.pnlBottom.DisabledBackColor = System.Drawing.Color.Empty
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 538)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(821, 122)
        Me.pnlBottom.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlBottom.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.pnlBottom.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlBottom.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlBottom.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.pnlBottom.Style.GradientAngle = 90
        Me.pnlBottom.TabIndex = 11
        'lblInfoMain
        Me.lblInfoMain.BackColor = System.Drawing.Color.Transparent
        Me.lblInfoMain.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblInfoMain.Location = New System.Drawing.Point(4, 70)
        Me.lblInfoMain.Name = "lblInfoMain"
        Me.lblInfoMain.Size = New System.Drawing.Size(815, 27)
        Me.lblInfoMain.TabIndex = 3
        Me.lblInfoMain.TextLineAlignment = System.Drawing.StringAlignment.Near
        'lblInfoSub
        Me.lblInfoSub.BackColor = System.Drawing.Color.Transparent
        Me.lblInfoSub.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblInfoSub.Location = New System.Drawing.Point(4, 21)
        Me.lblInfoSub.Name = "lblInfoSub"
        Me.lblInfoSub.Size = New System.Drawing.Size(815, 43)
        Me.lblInfoSub.TabIndex = 2
        Me.lblInfoSub.TextLineAlignment = System.Drawing.StringAlignment.Near
        'barMain
        Me.barMain.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.barMain.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barMain.Location = New System.Drawing.Point(0, 101)
        Me.barMain.Name = "barMain"
        Me.barMain.Size = New System.Drawing.Size(821, 21)
        Me.barMain.TabIndex = 1
        Me.barMain.TextVisible = True
        'barSub
        Me.barSub.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.barSub.Dock = System.Windows.Forms.DockStyle.Top
        Me.barSub.Location = New System.Drawing.Point(0, 0)
        Me.barSub.Name = "barSub"
        Me.barSub.Size = New System.Drawing.Size(821, 21)
        Me.barSub.TabIndex = 0
        Me.barSub.TextVisible = True
        'MetroTileItem2
        Me.MetroTileItem2.ImageTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.MetroTileItem2.Name = "MetroTileItem2"
        Me.MetroTileItem2.Symbol = Global.Microsoft.VisualBasic.ChrW(61449)
        Me.MetroTileItem2.SymbolColor = System.Drawing.Color.Empty
        Me.MetroTileItem2.SymbolSize = 26.0!
        Me.MetroTileItem2.TileColor = CType(5, DevComponents.DotNetBar.Metro.eMetroTileColor)
        Me.MetroTileItem2.TileSize = New System.Drawing.Size(110, 60)
        Me.MetroTileItem2.TileStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTileItem2.TitleText = "네오(SENSE)"
        Me.MetroTileItem2.TitleTextAlignment = System.Drawing.ContentAlignment.BottomCenter
        'frmOtherConversion
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(821, 660)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOtherConversion"
        Me.Text = "타사데이터변환"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlTop As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlRight As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlLeft As DevComponents.DotNetBar.PanelEx
    Private WithEvents metroTilePanel1 As DevComponents.DotNetBar.Metro.MetroTilePanel
    Private WithEvents mtileType1 As DevComponents.DotNetBar.Metro.MetroTileItem
    Private WithEvents mtileType2 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType3 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItem1 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType4 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType5 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItem3 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents pnlBottom As DevComponents.DotNetBar.PanelEx
    Public WithEvents lblInfoMain As DevComponents.DotNetBar.LabelX
    Public WithEvents lblInfoSub As DevComponents.DotNetBar.LabelX
    Public WithEvents barMain As DevComponents.DotNetBar.Controls.ProgressBarX
    Public WithEvents barSub As DevComponents.DotNetBar.Controls.ProgressBarX
    Friend WithEvents mtileType6 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType7 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType8 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType9 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents MetroTileItem2 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType10 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType11 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType12 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType13 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType14 As DevComponents.DotNetBar.Metro.MetroTileItem
    Friend WithEvents mtileType15 As DevComponents.DotNetBar.Metro.MetroTileItem
End Class
