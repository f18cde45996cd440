' Designer-side partial of an OfficeForm that declares two buttons, a public reference to another
' form, a selection record, the constructor and the disposal of designer-created components.
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports GrapeCity.Documents.Excel
Imports GrapeCity.Documents.Excel.BarCodes
Imports GrapeCity.Documents.Excel.Drawing
Imports pelnodexModCommon.ModADO
Imports pelnodexModCommon.ModCommons
Imports pelnodexModComRecord.ModConvRecord
Imports pelnodexModComRecord.ModHanbangRecord
Imports pelnodexModCommon.Collection
Imports MySql.Data.MySqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdConv14 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdConv15 As DevComponents.DotNetBar.ButtonX

    Public motherForm As Object
    Dim selR As modOtherStructure.selectRecord

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before any other code uses
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose call and only when the designer
            ' created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base form dispose even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
