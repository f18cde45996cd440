' Designer-generated partial part of a DotNetBar Office-style form that declares its buttons,
' database text box, label and check boxes, plus a public reference to another form and a
' selection record; construction runs InitializeComponent, and Dispose releases the components
' container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdConv13 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv14 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtDataBase As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents chkMcDelete As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents chkNotEat As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdNs As DevComponents.DotNetBar.ButtonX

    Public motherForm As Object
    Dim selR As modOtherStructure.selectRecord

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only on explicit disposal, and only if one was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Being in Finally, base disposal still runs if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
