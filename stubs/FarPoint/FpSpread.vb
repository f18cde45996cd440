' Stand-in for FarPoint Spread for WinForms FpSpread, the grid control the screens keep hidden and use
' to read an Excel file: OpenExcel and Open load every worksheet of an .xls, .xlsx (or .csv) file
' into Sheets through ExcelDataReader.
Imports System.IO
Imports System.Text
Imports ExcelDataReader

Namespace FarPoint.Win.Spread

    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property Sheets As New SheetViewCollection

        ' The program never changes the active sheet, so it stays the first one.
        Public ReadOnly Property ActiveSheet As SheetView
            Get
                Return Sheets(0)
            End Get
        End Property

        ''' <summary>Loads the workbook's worksheets in place of the sheets; False when the file is not a workbook.</summary>
        Public Function OpenExcel(fileName As String) As Boolean
            Dim loaded As New List(Of SheetView)
            Using stream As Stream = File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Try
                    ' Text that states no code page (a .csv, an old .xls) is read in the Korean one, as the screens read their text exports.
                    Dim config As New ExcelReaderConfiguration With {.FallbackEncoding = Encoding.GetEncoding(949)}
                    Using reader As IExcelDataReader = If(Path.GetExtension(fileName).ToLowerInvariant() = ".csv",
                                                          ExcelReaderFactory.CreateCsvReader(stream, config),
                                                          ExcelReaderFactory.CreateReader(stream, config))
                        Do
                            Dim sheet As New SheetView With {.SheetName = reader.Name}
                            sheet.Load(reader)
                            loaded.Add(sheet)
                        Loop While reader.NextResult()
                    End Using
                Catch ex As Exceptions.HeaderException
                    Return False
                End Try
            End Using
            Sheets.Clear()
            Sheets.AddRange(loaded.ToArray())
            Return True
        End Function

        ''' <summary>Spread's Open reads its own file kinds; the program hands it an .xlsx or .xls, read as OpenExcel does.</summary>
        Public Sub Open(fileName As String)
            OpenExcel(fileName)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

    Public Class SheetViewCollection
        Inherits ObjectModel.Collection(Of SheetView)

        Public Sub AddRange(sheets As SheetView())
            For Each sheet As SheetView In sheets
                Add(sheet)
            Next
        End Sub

    End Class

End Namespace
