' Stand-in for FarPoint Spread for WinForms: the style objects and enumerations that the designer files
' set on the hidden sheets. They only hold the values; nothing draws the grid.
Namespace FarPoint.Win.Spread

    Public Class StyleInfo
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property Locked As Boolean
        Public Property NoteIndicatorColor As Color
        Public Property Parent As String
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
    End Class

    ' Spread's ColumnHeader, ColumnFooter, RowHeader and FilterBar: the designers set only their DefaultStyle.
    Public Class SheetArea
        Public ReadOnly Property DefaultStyle As New StyleInfo
    End Class

    Public Enum CellHorizontalAlignment
        General
    End Enum

    Public Enum CellVerticalAlignment
        General
        Center
    End Enum

End Namespace

Namespace FarPoint.Win.Spread.Model

    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum

End Namespace
