' Declares the controls and disposal logic of a DotNetBar office-style form with conversion
' buttons, option check boxes, a folder picker with its path box, and two date inputs. The
' constructor only calls InitializeComponent, and Dispose frees the components container before
' the base form cleans up.
Option Strict Off
Option Explicit On

Imports FarPoint.Win

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdConv15 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkOnlyJinryo As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdConv16 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents chkIlyun As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdConv17 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv18 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SuperTabControlPanel3 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem3 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents cmdIDir As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtIDir As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents fbdlgConv As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cmdCapture As DevComponents.DotNetBar.ButtonX
    Friend WithEvents dtpCEymd As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents LabelX10 As DevComponents.DotNetBar.LabelX
    Friend WithEvents dtpCSymd As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents LabelX11 As DevComponents.DotNetBar.LabelX

    ''' <summary>
    ''' Typed as Object, so members used on it are resolved at run time, which Option Strict Off
    ''' permits.
    ''' </summary>
    Public motherForm As Object
    Private selR As modOtherStructure.selectRecord

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures MyBase.Dispose runs even if disposing the container throws.
        Try
            ' Skips managed cleanup when called with disposing False or when no container was
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
