' Partial form class that holds a spread grid with its sheet, a file-open dialog, an untyped
' public form reference and two record fields, and disposes its component container when the form
' is disposed.
Imports System.Data.SqlClient
Imports pelnodexModCommon.CommonVar
Imports pelnodexModCommon.CommonConst
Imports pelnodexModCommon.CommonFunction
Imports pelnodexModCommon.DbConnect
Imports pelnodexModCommon.SQLFunc
Imports pelnodexModComRecord
Imports FarPoint.Win
Imports FarPoint.Win.Spread


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents sprExcel As FarPoint.Win.Spread.FpSpread
    Friend WithEvents sprExcel_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents fdlgConv As System.Windows.Forms.OpenFileDialog

    Public motherForm As Object

    Private selR As modOtherStructure.selectRecord
    Private tblR As tableRecord

    ''' <summary>
    ''' The constructor does nothing but call InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
