' Declares the designer-generated part of a DotNetBar Office-style form that holds group panels,
' check boxes, text boxes paired with buttons, labels and a FarPoint spreadsheet; the constructor
' builds these controls, and Dispose releases the designer's component container before the base
' form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in this partial class attach to these controls through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents grpWeibgu As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents grpCopy As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents chkCharChart As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkYewe As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkMcDelete As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents txtChar As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents chkChartNotReConv As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents btnFormConv As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnFormCopy As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdIDir As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtIDir As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdExFile As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtExFile As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdNhicConv As DevComponents.DotNetBar.ButtonX
    ''' <summary>
    ''' The spreadsheet control and its sheet view are kept as separate fields.
    ''' </summary>
    Friend WithEvents sprExcel As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprExcel_Sheet1 As FarPoint.Win.Spread.SheetView

    ''' <summary>
    ''' Public and typed as Object, so any caller can set it to any form or value.
    ''' </summary>
    Public motherForm As Object
    ''' <summary>
    ''' A class-level Dim is Private.
    ''' </summary>
    Dim selR As modOtherStructure.selectRecord

    ''' <summary>
    ''' InitializeComponent must run before any control field is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 오버라이드하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose, not during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block still disposes the base form if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
