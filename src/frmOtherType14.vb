' Designer-side part of an OfficeForm that declares two buttons, a checkbox, a loosely typed
' parent-form reference and a selection record, and releases its designer components when
' disposed.
Imports FarPoint.Win
Imports FarPoint.Win.Spread

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdConv15 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkOnlyJinryo As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdConv16 As DevComponents.DotNetBar.ButtonX

    Public motherForm As Object
    Dim selR As modOtherStructure.selectRecord

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal, and only if the designer
            ' container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Being in Finally, base-class disposal still runs if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
