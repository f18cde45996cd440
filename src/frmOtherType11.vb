<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdConv14 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv15 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkOnlyJinryo As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdConv16 As DevComponents.DotNetBar.ButtonX

    '이 폼을 부른 상위폼 - 변환폼에서 사용한다.
    Public motherForm As Object

    '선택여부에 관한 정보
    Dim selR As modOtherStructure.selectRecord

    ''' <summary>
    ''' Every control field below is Nothing until InitializeComponent has run, so nothing may touch
    ''' a control before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form still releases its handle and child controls even
        ' if disposing the component container throws.
        Try
            ' components stays Nothing when the designer added no non-visual components. When
            ' disposing is False the call comes from the finalizer, and other managed objects must
            ' not be touched then.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs on both paths, so the base Dispose is always reached exactly once for each call
            ' here.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
