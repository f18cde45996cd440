' Reads imported spreadsheet rows on the form's active sheet and passes each valid, non-cancelled
' row to nhicJcInsert. spreadColSetValue must run first, because nhicConv sorts on the flag it
' writes into column 16. nhicConv converts each sorted row with spreadToStructureNhic. It prepares
' the month's jr/jc tables in a per-Saup directory before inserting, and reports progress on
' motherForm.barSub. The structures hold table names, a row record and unit prices as plain value
' records.
Imports GrapeCity.Spreadsheet
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports MySql.Data.MySqlClient
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon
Imports cspModComRecord.modComRecord

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Value record of per-month table names and day bounds; Initialize empties every field except
    ''' jinryoDbName, which keeps its value.
    ''' </summary>
    Private Structure monthSelectRecord
        Public Ym As String
        Public Fymd As String
        Public Lymd As String
        Public jrTable As String
        Public jcTable As String
        Public jnTable As String
        Public jsTable As String
        Public jyTable As String
        Public kbTable As String
        Public jinryoDbName As String
        Public syTable As String
        Public jsiTable As String
        Public disiTable As String
        Public triTable As String
        Public jsoTable As String
        Public disoTable As String
        Public troTable As String
        Public Sub Initialize()
            Ym = ""
            Fymd = ""
            Lymd = ""
            jrTable = ""
            jcTable = ""
            jnTable = ""
            jsTable = ""
            jyTable = ""
            kbTable = ""
            syTable = ""
            jsiTable = ""
            disiTable = ""
            triTable = ""
            jsoTable = ""
            disoTable = ""
            troTable = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Flags every row whose column 0 is numeric once dashes are removed, writing "1" or "0" into
    ''' column 16. Rows failing that test are left unflagged.
    ''' </summary>
    Private Sub spreadColSetValue()
        With sprExcel.ActiveSheet
            Dim i As Integer
            Dim j As String = ""

            For i = 0 To .GetLastNonEmptyRow(NonEmptyItemFlag.Data)
                If IsNumeric(Replace(Trim(.Cells(i, 0).Value), "-", "")) Then
                    j = Trim(.Cells(i, 13).Value)
                    ' Values shorter than four characters become "0" plus their first character,
                    ' so "930" gives "09" and flag "0", while "8530" gives "85" and flag "1"; the
                    ' comparison with "80" is a string comparison.
                    If Len(j) < 4 Then
                        j = "0" & Strings.Left(j, 1)
                    Else
                        j = Strings.Left(j, 2)
                    End If
                    .Cells(i, 16).Value = If(Trim(j) >= "80", "1", "0")

                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Runs the whole conversion. Sorting, table preparation and insertion depend on the column 16
    ''' flag being set first.
    ''' </summary>
    Private Sub nhicConv()
        Dim nCnt As Integer = 0
        Dim tCnt As Integer = 0
        Dim mCnt As Integer = 0
        Dim nhicRec As nhicExcelRecord = Nothing
        Dim tempYmd As String = ""
        Dim tempJinryo As String = ""
        Dim oldGunmu As String = ""
        Dim saup As String = ""
        Dim nhicDir As String = ""
        Dim jinryoTable As String = ""
        Dim sJr As String = ""
        Dim sJc As String = ""

        spreadColSetValue()

        With sprExcel.ActiveSheet
            ' Sorts all rows ascending by the column 16 flag, then by column 0, so rows flagged
            ' "0" are processed before rows flagged "1".
            Dim sInfo(1) As SortInfo
            sInfo(0) = New SortInfo(16, True)
            sInfo(1) = New SortInfo(0, True)
            .SortRows(0, .RowCount, sInfo)

            ' The progress denominator is the sheet's full RowCount, while the loop stops at the
            ' last non-empty data row.
            tCnt = .RowCount
            For nCnt = 0 To .GetLastNonEmptyRow(NonEmptyItemFlag.Data)
                mCnt += 1
                With nhicRec
                    nhicRec = spreadToStructureNhic(nCnt)
                End With
                ' Val drops non-digits and the format inserts dashes after the fourth and sixth
                ' digits, so only eight-digit values forming a real date pass.
                If IsDate(Format(Val(nhicRec.Ymd), "0000-00-00")) Then
                    If Trim(nhicRec.canDate) = "" Then
                        tempYmd = Strings.Left(nhicRec.Ymd, 6)
                        tempJinryo = nhicRec.Hanbang & tempYmd
                        ' Table names and the directory are recomputed whenever oldGunmu differs
                        ' from the row's six-character month prefix; oldGunmu is then set to
                        ' Hanbang followed by that prefix.
                        If Trim(oldGunmu) <> Strings.Left(nhicRec.Ymd, 6) Then
                            sJr = "jr" & Strings.Left(nhicRec.Ymd, 6)
                            sJc = "jc" & Strings.Left(nhicRec.Ymd, 6)
                            ' A Hanbang of "1" selects saupSeek(1), MisDir and hjinryo; any other
                            ' value selects saupSeek(0), JinryoDir and jinryo.
                            saup = saupSeek(If(Trim(nhicRec.Hanbang) <> "1", 0, 1))
                            nhicDir = If(Trim(nhicRec.Hanbang) = "1", WSREC.MisDir & saup, WSREC.JinryoDir & saup)
                            jinryoTable = If(Trim(nhicRec.Hanbang) = "1", "hjinryo", "jinryo")
                            Call TableExist(myCon, jinryoTable, nhicDir, sJr, True)
                            Call TableExist(myCon, jinryoTable, nhicDir, sJc, True)
                            oldGunmu = Trim(tempJinryo)
                        End If
                        ' Saup is copied onto each record before insertion, so records reuse the
                        ' value from the last recompute.
                        nhicRec.Saup = saup
                        nhicJcInsert(nhicRec, nhicDir, sJr, sJc, False)

                        With motherForm.barSub
                            ' mCnt also counts skipped rows, so 25 rows of 200 gives 12.5, which
                            ' CLng rounds to 12.
                            .Value = CLng(mCnt / tCnt * 100)
                            .Text = .Value & " %"
                        End With
                    End If
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Value record whose Initialize zeroes the numeric fields and empties the string fields.
    ''' </summary>
    Private Structure usrJinryoRecord
        Public uNumber As Integer
        Public iNumber As Integer
        Public uChart As String     '차트번호
        Public uDate As String
        Public yIlsu As Integer     '투약일수
        Public Simya As String
        Public uGyobu As String     '교부구분
        Public uGigan As Integer
        Public uChongto As Integer
        Public Chart As String
        Public Yuhyung As String
        Public Jinchal As String
        Public Kwamok As String
        Public Jongbl As String
        Public Sub Initialize()
            uNumber = 0
            iNumber = 0
            uChart = ""
            uDate = ""
            yIlsu = 0
            Simya = ""
            uGyobu = ""
            uGigan = 0
            uChongto = 0
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Kwamok = ""
            Jongbl = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Holds a day and three unit prices; Initialize resets them to an empty string and zeros.
    ''' </summary>
    Private Structure usrDangaRecord
        Public Ymd As String          '일자
        Public boDanga As Double          '보험단가
        Public jbDanga As Double
        Public ilDanga As Double
        Public Sub Initialize()
            Ymd = ""
            boDanga = 0
            jbDanga = 0
            ilDanga = 0
        End Sub
    End Structure
End Class
