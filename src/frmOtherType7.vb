' Declares the designer half of a partial form class: Friend WithEvents fields for the form's
' panels, tabs, buttons, check boxes, date inputs, combo box, dialogs and a BackgroundWorker, plus
' a components container, a Public motherForm reference and a selection record. The constructor
' runs InitializeComponent before anything else, so the control fields are set before other code
' uses them. Dispose releases the components container and then always calls the base class
' cleanup.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure.modCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports pelnodexModCommon.modPelnodex
Imports milaVia.modOtherStructure

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in other parts of this partial class bind to these controls' events
    ''' with Handles clauses, and Friend makes each field visible to all code in the same assembly.
    ''' </summary>
    Friend WithEvents pnlCenter As DevComponents.DotNetBar.PanelEx
    Friend WithEvents cmdDir As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtDataDir As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents pnlTop As DevComponents.DotNetBar.PanelEx
    Friend WithEvents rlabelTitle As DevComponents.DotNetBar.Controls.ReflectionLabel
    ''' <summary>
    ''' The two dialog fields are held by the form, so the same dialog object can be reused across
    ''' calls.
    ''' </summary>
    Friend WithEvents fbdlgConv As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents tabConv As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents optLongterm As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optMedical As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optLocal As DevComponents.DotNetBar.Controls.CheckBoxX
    ''' <summary>
    ''' Being declared WithEvents, the worker's events can be handled by methods in this class
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents cmdConv11 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv10 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv9 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv8 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv6 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv5 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv2 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SuperTabControlPanel3 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem3 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem2 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel5 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem5 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel4 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem4 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents optAll As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optWe As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optIb As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents dtpEymd As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents dtpSymd As DevComponents.Editors.DateTimeAdv.DateTimeInput
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmbSaup As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents chkDel As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdJinryoConv As DevComponents.DotNetBar.ButtonX
    Friend WithEvents GroupPanel2 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents grpWeibgu As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents cmdConv3 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv7 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv4 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdExcelDir As DevComponents.DotNetBar.ButtonX
    Friend WithEvents txtExcel As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' Typed as Object, so any member access on it must be late-bound or go through a cast; being
    ''' Public, code outside the form can assign it.
    ''' </summary>
    Public motherForm As Object

    ''' <summary>選択レコード選択</summary>
    Dim selR As modOtherStructure.selectRecord

    ''' <summary>
    ''' InitializeComponent must run first, because until it does the control fields above are
    ''' Nothing.
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

    End Sub

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs if disposing the container
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so managed objects are
            ' left alone; the Nothing check covers the case where no container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passes the same flag up the chain so the base form's own cleanup runs for both the
            ' explicit and the finalizer path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
