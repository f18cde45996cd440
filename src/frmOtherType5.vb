' Declares the fields, construction and disposal for a DotNetBar OfficeForm that holds two tabbed
' pages of check boxes, buttons, date pickers, a combo box and text boxes, plus an open-file
' dialog. The constructor builds the controls through InitializeComponent, and Dispose releases
' the components container before handing off to the base form. Option Strict Off permits late
' binding and implicit narrowing conversions, so members can be called on the Object-typed
' motherForm field without casts.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

#Region " Windows Form 디자이너에 의해 생성된 코드 "

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is WithEvents, so Handles clauses can bind to it. Each stays Nothing
    ''' until InitializeComponent assigns it, and reassigning one moves its event wiring to the new
    ''' instance.
    ''' </summary>
    Friend WithEvents pnlCenter As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlTop As DevComponents.DotNetBar.PanelEx
    Friend WithEvents rlabelTitle As DevComponents.DotNetBar.Controls.ReflectionLabel
    Friend WithEvents tabConv As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    ''' <summary>
    ''' These CheckBoxX controls are separate objects, and nothing shown here makes them exclusive;
    ''' any grouping or radio behaviour depends on their properties as set by the designer.
    ''' </summary>
    Friend WithEvents optLongterm As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optMedical As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optLocal As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdConv22 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv21 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv13 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv12 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv4 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv3 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv2 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem2 As DevComponents.DotNetBar.SuperTabItem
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
    ''' <summary>
    ''' The second SuperTabControl holds the text boxes for server, ID, password, database and a
    ''' numeric-looking limit, all read as plain strings from TextBoxX.
    ''' </summary>
    Friend WithEvents tabDataBase As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel6 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem6 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents txtPassword As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtID As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtServer As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdConv23 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lblBase As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdIlyun As DevComponents.DotNetBar.ButtonX
    Friend WithEvents optHanbang As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents txtChar As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdConv11 As DevComponents.DotNetBar.ButtonX
    ''' <summary>
    ''' A standard OpenFileDialog; it shows only when ShowDialog is called and returns the chosen
    ''' path through FileName.
    ''' </summary>
    Friend WithEvents fdlgConv As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtDatabase As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX10 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtMaxChart As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX11 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdConv32 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv31 As DevComponents.DotNetBar.ButtonX

    ''' <summary>
    ''' InitializeComponent must run first, before any code touches the control fields declared
    ''' above.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose even if disposing the container throws.
        Try
            ' Disposing is False on the finalizer path, where managed objects must not be touched.
            ' The components container can also be Nothing when no designer component needed it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Typed as Object, so calls made on it are resolved at run time, and a missing member fails
    ''' only when the call runs.
    ''' </summary>
    Public motherForm As Object
    ''' <summary>
    ''' Private per-instance storage of a modOtherStructure.selectRecord value, kept outside the
    ''' designer region so it is not regenerated.
    ''' </summary>
    Private selR As modOtherStructure.selectRecord

End Class
