' Designer-managed partial form on the DotNetBar Office form that declares a spreadsheet sheet
' view, a file-open dialog, three buttons and a checkbox WithEvents, so Handles clauses can bind
' their events, plus two private record fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents sprExcel_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents fdlgConv As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmdNs As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv13 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkEncrytion As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdLDRG As DevComponents.DotNetBar.ButtonX

    Private selR As modOtherStructure.selectRecord
    Private tblR As tableRecord

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if releasing the components container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose, not during finalization, and
            ' the container can be Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
