' Stand-in for FarPoint Spread for WinForms SheetView, Cell, SortInfo and the sheet's Columns: one
' worksheet's cells (value and Excel number format), read by row and column from zero.
Imports System.Globalization
Imports ExcelDataReader
Imports ExcelNumberFormat

Namespace FarPoint.Win.Spread

    ''' <summary>
    ''' Stores the cells as a list of rows, each an array as wide as the column count that Load took
    ''' from the worksheet. Cell reads and writes through GetCell and SetValue, and a read outside
    ''' the rows or columns gives an empty value instead of failing. The column count changes only
    ''' through Load and Reset, so unlike Spread's SheetView there is no public ColumnCount to set,
    ''' and the style properties have no effect.
    ''' </summary>
    Public Class SheetView
        Implements ISupportInitialize

        Private ReadOnly mRows As New List(Of CellData())
        Private mColumnCount As Integer

        Public Property SheetName As String = ""
        Public Property ReferenceStyle As Model.ReferenceStyle = Model.ReferenceStyle.A1

        Public ReadOnly Property DefaultStyle As New StyleInfo
        Public ReadOnly Property SheetCornerStyle As New StyleInfo
        Public ReadOnly Property ColumnFooterSheetCornerStyle As New StyleInfo
        Public ReadOnly Property FilterBarHeaderStyle As New StyleInfo
        Public ReadOnly Property ColumnHeader As New SheetArea
        Public ReadOnly Property ColumnFooter As New SheetArea
        Public ReadOnly Property RowHeader As New SheetArea
        Public ReadOnly Property FilterBar As New SheetArea

        Public ReadOnly Property Columns As Columns = New Columns(Me)

        Public ReadOnly Property Cells(row As Integer, column As Integer) As Cell
            Get
                Return New Cell(Me, row, column)
            End Get
        End Property

        ''' <summary>Rows past the count are dropped; new rows are empty.</summary>
        Public Property RowCount As Integer
            Get
                Return mRows.Count
            End Get
            Set(value As Integer)
                If value < mRows.Count Then mRows.RemoveRange(value, mRows.Count - value)
                Do While mRows.Count < value
                    mRows.Add(New CellData(mColumnCount - 1) {})
                Loop
            End Set
        End Property

        Friend ReadOnly Property ColumnCount As Integer
            Get
                Return mColumnCount
            End Get
        End Property

        ''' <summary>Index of the last row holding a value, -1 when the sheet holds none.</summary>
        Public Function GetLastNonEmptyRow(flags As NonEmptyItemFlag) As Integer
            ' The flags are not read, and only values count, as with the Data flag, the one member
            ' this enum has; Spread's other flags also count formatting and similar items.
            For r As Integer = mRows.Count - 1 To 0 Step -1
                If mRows(r).Any(Function(c) Not IsBlank(c.Value)) Then Return r
            Next
            Return -1
        End Function

        ''' <summary>Orders count rows from row by the keys in turn (a stable sort); blank cells go last.</summary>
        Public Sub SortRows(row As Integer, count As Integer, sortInfo As SortInfo())
            Dim sorted As List(Of CellData()) = mRows.GetRange(row, count).OrderBy(Function(r) r, New RowComparer(sortInfo)).ToList()
            mRows.RemoveRange(row, count)
            mRows.InsertRange(row, sorted)
        End Sub

        ''' <summary>Empties the sheet.</summary>
        Public Sub Reset()
            mRows.Clear()
            mColumnCount = 0
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Takes the reader's current worksheet: every row, each cell's value and number format.</summary>
        Friend Sub Load(reader As IExcelDataReader)
            Reset()
            mColumnCount = reader.FieldCount
            Do While reader.Read()
                Dim cells(mColumnCount - 1) As CellData
                For c As Integer = 0 To Math.Min(reader.FieldCount, mColumnCount) - 1
                    cells(c).Value = reader.GetValue(c)
                    cells(c).Format = reader.GetNumberFormatString(c)
                Next
                mRows.Add(cells)
            Loop
        End Sub

        Friend Function GetCell(row As Integer, column As Integer) As CellData
            If row < 0 OrElse row >= mRows.Count OrElse column < 0 OrElse column >= mColumnCount Then Return Nothing
            Return mRows(row)(column)
        End Function

        Friend Sub SetValue(row As Integer, column As Integer, value As Object)
            mRows(row)(column).Value = value
        End Sub

        Friend Shared Function IsBlank(value As Object) As Boolean
            Return value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "")
        End Function

        Private Class RowComparer
            Implements IComparer(Of CellData())

            Private ReadOnly mKeys As SortInfo()

            Public Sub New(keys As SortInfo())
                mKeys = keys
            End Sub

            Public Function Compare(x As CellData(), y As CellData()) As Integer Implements IComparer(Of CellData()).Compare
                For Each key As SortInfo In mKeys
                    Dim a As Object = If(key.Index < x.Length, x(key.Index).Value, Nothing)
                    Dim b As Object = If(key.Index < y.Length, y(key.Index).Value, Nothing)
                    Dim result As Integer
                    If IsBlank(a) OrElse IsBlank(b) Then
                        result = IsBlank(a).CompareTo(IsBlank(b))
                    Else
                        result = CompareValues(a, b)
                        If Not key.Ascending Then result = -result
                    End If
                    If result <> 0 Then Return result
                Next
                Return 0
            End Function

            ' Numbers (and dates) before text, numbers by size, text alphabetically without case.
            Private Shared Function CompareValues(a As Object, b As Object) As Integer
                Dim aNumber As Boolean = IsNumber(a), bNumber As Boolean = IsNumber(b)
                If aNumber AndAlso bNumber Then Return ToNumber(a).CompareTo(ToNumber(b))
                If aNumber <> bNumber Then Return If(aNumber, -1, 1)
                Return String.Compare(CStr(a), CStr(b), StringComparison.CurrentCultureIgnoreCase)
            End Function

            Private Shared Function IsNumber(value As Object) As Boolean
                Return TypeOf value Is DateTime OrElse (Not TypeOf value Is String AndAlso Not TypeOf value Is Boolean AndAlso IsNumeric(value))
            End Function

            Private Shared Function ToNumber(value As Object) As Double
                Return If(TypeOf value Is DateTime, CDate(value).ToOADate(), CDbl(value))
            End Function

        End Class

    End Class

    Friend Structure CellData
        Public Value As Object
        Public Format As String
    End Structure

    Public Class Cell

        Private ReadOnly mSheet As SheetView
        Private ReadOnly mRow As Integer
        Private ReadOnly mColumn As Integer

        Friend Sub New(sheet As SheetView, row As Integer, column As Integer)
            mSheet = sheet
            mRow = row
            mColumn = column
        End Sub

        ''' <summary>The value as read: String, Double, DateTime, Boolean, or Nothing for an empty cell.</summary>
        Public Property Value As Object
            Get
                Return mSheet.GetCell(mRow, mColumn).Value
            End Get
            Set(value As Object)
                mSheet.SetValue(mRow, mColumn, value)
            End Set
        End Property

        ''' <summary>The value as the sheet shows it, through the cell's Excel number format.</summary>
        Public ReadOnly Property Text As String
            Get
                Dim data As CellData = mSheet.GetCell(mRow, mColumn)
                If data.Value Is Nothing Then Return ""
                If TypeOf data.Value Is String Then Return CStr(data.Value)
                Dim format As New NumberFormat(If(data.Format, "General"))
                If Not format.IsValid Then Return Convert.ToString(data.Value, CultureInfo.CurrentCulture)
                Return format.Format(data.Value, CultureInfo.CurrentCulture, False)
            End Get
        End Property

    End Class

    Public Class Columns

        Private ReadOnly mSheet As SheetView

        Friend Sub New(sheet As SheetView)
            mSheet = sheet
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mSheet.ColumnCount
            End Get
        End Property

    End Class

    Public Class SortInfo

        Public Sub New(index As Integer, ascending As Boolean)
            Me.Index = index
            Me.Ascending = ascending
        End Sub

        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Ascending As Boolean

    End Class

    Public Enum NonEmptyItemFlag
        Data = 1
    End Enum

End Namespace
