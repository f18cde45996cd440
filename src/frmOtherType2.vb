' Declares the controls and two extra fields of a DotNetBar OfficeForm, and supplies its
' constructor and disposal. The controls sit on two SuperTabControl hosts: option check boxes,
' numbered buttons, a pair of date inputs, combo boxes and text boxes. Each control is declared
' WithEvents, so Handles clauses in the class can bind to it. The constructor must run
' InitializeComponent before any of these fields are used, because nothing here assigns them.
' Dispose releases the components container first and the base form last.
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.modCalculateStructure
Imports System
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Windows.Forms
Imports System.ComponentModel
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because each control field is WithEvents, assigning a new object to it moves its
    ''' Handles-bound handlers from the old control to the new one. Setting the field to Nothing
    ''' detaches them.
    ''' </summary>
    Friend WithEvents pnlCenter As DevComponents.DotNetBar.PanelEx
    Friend WithEvents pnlTop As DevComponents.DotNetBar.PanelEx
    Friend WithEvents rlabelTitle As DevComponents.DotNetBar.Controls.ReflectionLabel
    Friend WithEvents tabConv As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents optLongterm As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optMedical As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents optLocal As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdConv9 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv10 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv8 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv7 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv6 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv5 As DevComponents.DotNetBar.ButtonX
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
    Friend WithEvents chkNotAuto As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents cmdJinryoConv As DevComponents.DotNetBar.ButtonX
    Friend WithEvents GroupPanel2 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents grpWeibgu As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents chkYewe As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents tabDataBase As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel6 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem6 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents txtPassword As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtID As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtDataBase As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents txtServer As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX9 As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmbYh As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents cmdConv13 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv12 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv11 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lblBase As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdIlyun As DevComponents.DotNetBar.ButtonX

    ''' <summary>
    ''' Typed as Object, so every member used on it is bound late at run time. A misspelled member,
    ''' or an object that lacks the member, fails only when that line executes, not at compile time.
    ''' </summary>
    Public motherForm As Object
    ''' <summary>
    ''' Dim at class level makes this field Private, so each open instance of the form keeps its own
    ''' copy, reachable only from within this class.
    ''' </summary>
    Dim selR As modOtherStructure.selectRecord

    ''' <summary>
    ''' The constructor does nothing besides calling InitializeComponent. Any code added before that
    ''' call would see the control fields above still set to Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components container
        ' throws, so the form itself is still released.
        Try
            ' The container is released only on an explicit Dispose (disposing True), never on the
            ' finalizer path. The Nothing check covers a container that was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
