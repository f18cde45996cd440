' Converts patient personal records into the local wj and bh tables, with a separate path that
' loads chart numbers, ID numbers and names from an Excel sheet into a chart table. The upload
' path opens the chosen workbook in sprExcel, calls injukTableCreate and then calls
' otherChartTableInsert once per usable row. The conversion path reads every bs_basicpat row
' through msCon. For each patient it builds a wj record, taking first and last dates from
' bs_medicalcom and bs_lastdate, and inserts it. It then tries three insurance conversions and
' adds a default bh row when none succeeds. Both paths report progress on motherForm's barSub and
' its two labels.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports VB = Microsoft.VisualBasic
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Maps a trimmed source type code to a two-digit type code, so " 2" behaves like "2" and a
    ''' blank code gives "04". Codes "2" and "3" also write Jongbl as "1" or "2" and clear Jungno.
    ''' Any code not listed gives "06", sets saupKiho to "1" and clears Jungno. A ByRef argument
    ''' that a case does not touch keeps the value the caller passed in.
    ''' </summary>
    Private Function kcomYuhyungSeek(ByVal kcomYuhyung As String, Optional ByRef saupKiho As String = "", _
                                     Optional ByRef Jongbl As String = "", Optional ByRef Jungno As String = "") As String
        Select Case Trim(kcomYuhyung)
            Case "0", "1"               '일반지원금
                kcomYuhyungSeek = "04"
            Case "2"                    '의료보호(1종)
                kcomYuhyungSeek = "05"
                Jongbl = "1"
                Jungno = ""
            Case "3"
                kcomYuhyungSeek = "05"
                Jongbl = "2"
                Jungno = ""
            Case "7"                    '산재
                kcomYuhyungSeek = "07"
            Case "8"                    '자동차
                kcomYuhyungSeek = "08"
            Case "9"                    '공무원
                kcomYuhyungSeek = "04"
            Case ""                     '자보
                kcomYuhyungSeek = "04"
            Case Else
                kcomYuhyungSeek = "06"
                saupKiho = "1"
                Jungno = ""
        End Select
    End Function

    ''' <summary>
    ''' Each sheet row is expected to hold the chart number in column 0, the ID number in column 1
    ''' and the name in column 2. Dashes are stripped from the chart number and the ID number.
    ''' </summary>
    Private Sub injukFileUpload()
        Dim sFileName As String = ""
        Dim W_Row As Integer = 0
        Dim jRow As Integer = 0
        Dim tRow As Integer = 0
        Dim kChart As String = ""
        Dim kName As String = ""
        Dim kJumin As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        With fdlgConv
            If .ShowDialog() = DialogResult.OK Then
                sFileName = .FileName
            End If
        End With
        ' A cancelled dialog leaves sFileName empty, so the upload stops here.
        If Not System.IO.File.Exists(sFileName) Then
            Call Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If
        sprExcel.OpenExcel(sFileName)
        Call injukTableCreate()
        W_Row = 0

        With sprExcel
            With .Sheets(0)

                ' The loop starts at row 1, so sheet row 0 is never read and acts as a header.
                W_Row = .GetLastNonEmptyRow(NonEmptyItemFlag.Data)

                For tRow = 1 To W_Row
                    ' jRow counts every scanned row, skipped ones included, so the progress bar
                    ' follows position in the sheet rather than the number of inserts.
                    jRow = jRow + 1
                    kChart = Replace(.Cells(tRow, 0).Text, "-", "")

                    ' A row is inserted only when both the chart number and the ID number are
                    ' non-blank.
                    If Trim(kChart) <> "" Then
                        kName = Trim(.Cells(tRow, 2).Text)
                        kJumin = Replace(.Cells(tRow, 1).Text, "-", "")
                        If Trim(kJumin) <> "" Then
                            ' A numeric chart number goes through Val, which drops leading zeros:
                            ' "00012" is stored as "12". A non-numeric chart number is kept as
                            ' text.
                            If IsNumeric(kChart) = True Then
                                kChart = Val(kChart)
                            End If

                            Call otherChartTableInsert(kChart, kName, kJumin)
                            With motherForm.barSub
                                ' Dividing by W_Row + 1 keeps the bar below 100 inside the loop.
                                ' With W_Row = 9, row 9 shows 90 %.
                                .Value = CLng((jRow / (W_Row + 1)) * 100)
                                .Text = .Value & " %"
                            End With
                        End If
                    End If
                Next
            End With
        End With
        MsgBox("인적사항파일 업로드가 완료되었습니다.!!", MsgBoxStyle.Information, "한 빛 정 보 (주)")
    End Sub
    ''' <summary>
    ''' Builds an eight-digit chart number from a two-digit and a six-digit part. Example: 3 and 45
    ''' give "03" &amp; "000045" = "03000045", Val gives 3000045, and the final format restores
    ''' "03000045". A first part wider than two digits is not cut, so 123 and 45 give nine digits.
    ''' </summary>
    Private Function kcomChartMake(ByVal kChart1 As Integer, ByVal kChart2 As Integer) As String
        kcomChartMake = VB.Format(Val(VB.Format(kChart1, "00") & VB.Format(kChart2, "000000")), "00000000")
    End Function
    ''' <summary>
    ''' The 7th character of the ID selects the century that is prefixed to the first six
    ''' characters. 3, 4, 7 or 8 gives "20", 0 or 9 gives "18", and any other character gives "19".
    ''' Example: "900101" followed by "1" gives "19900101". A blank ID returns "", and injukConv
    ''' then falls back to birthDaySeek.
    ''' </summary>
    Private Function kcomBirthdaySeek(ByVal socialID As String) As String
        Dim kTemp As String

        If Trim(socialID) = "" Then
            kcomBirthdaySeek = ""
            Exit Function
        End If
        kTemp = Mid(socialID, 7, 1)
        If kTemp = "3" Or kTemp = "4" Or kTemp = "7" Or kTemp = "8" Then
            kcomBirthdaySeek = "20" & VB.Left(socialID, 6)
        ElseIf kTemp = "0" Or kTemp = "9" Then
            kcomBirthdaySeek = "18" & VB.Left(socialID, 6)
        Else
            kcomBirthdaySeek = "19" & VB.Left(socialID, 6)
        End If
    End Function

    ''' <summary>
    ''' Reads comdate ascending, so row 0 is the earliest visit for the chart pair. The result is
    ''' the earlier of that date and Fymd, compared as trimmed strings, which orders correctly only
    ''' for equal-width yyyymmdd values. Example: Fymd "20100101" and earliest "20080305" give
    ''' "20080305". With no rows the result is "" even when Fymd was set.
    ''' </summary>
    Private Function firstDateSeek(ByVal msCon As SqlConnection, ByVal kChart1 As Integer, ByVal kChart2 As Integer, ByVal Fymd As String) As String
        Dim SQL As String
        Dim myRecord As DataTable
        SQL = " SELECT comdate FROM bs_medicalcom "
        SQL = SQL & " WHERE chartno1 = " & kChart1 & " "
        SQL = SQL & " AND chartno2 = " & kChart2 & " "
        SQL = SQL & " ORDER BY comdate ASC "
        myRecord = MSSQL_SELECT(msCon, SQL, "")
        If myRecord.Rows.Count < 1 Then
            firstDateSeek = ""
        Else
            If Trim(Fymd) = "" Then
                firstDateSeek = Trim(myRecord.Rows(0).Item("comdate") & "")
            ElseIf Trim(Fymd) > Trim(myRecord.Rows(0).Item("comdate") & "") Then
                firstDateSeek = Trim(myRecord.Rows(0).Item("comdate") & "")
            Else
                firstDateSeek = Fymd
            End If
        End If
    End Function
    ''' <summary>
    ''' Works like firstDateSeek, but it takes the table name from the caller, sorts treatdate
    ''' descending and keeps the later of the stored latest date and Lymd. With no rows it returns
    ''' "".
    ''' </summary>
    Private Function lastDateSeek(ByVal msCon As SqlConnection, ByVal tblName As String, ByVal kChart1 As Integer, ByVal kChart2 As Integer, ByVal Lymd As String) As String
        Dim SQL As String
        Dim mydRecord As DataTable
        SQL = " SELECT treatdate FROM " & tblName & " "
        SQL = SQL & " WHERE chartno1 = " & kChart1 & " "
        SQL = SQL & " AND chartno2 = " & kChart2 & " "
        SQL = SQL & " ORDER BY treatdate DESC "
        mydRecord = MSSQL_SELECT(msCon, SQL, "")
        If mydRecord.Rows.Count < 1 Then
            lastDateSeek = ""
        Else
            If Trim(Lymd) = "" Then
                lastDateSeek = Trim(mydRecord.Rows(0).Item("treatDate") & "")
            ElseIf Trim(Lymd) < Trim(mydRecord.Rows(0).Item("treatDate") & "") Then
                lastDateSeek = Trim(mydRecord.Rows(0).Item("treatDate") & "")
                Exit Function
            Else
                lastDateSeek = Lymd
                Exit Function
            End If
            mydRecord.Dispose()
            mydRecord = Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns True when bh already has any row for the chart. The chart goes through Val, so
    ''' "00012" matches chart 12.
    ''' </summary>
    Private Function bhSeek(ByVal Chart As String) As Boolean
        Dim SQL As String
        Dim mydRecord As DataTable
        SQL = " SELECT * FROM bh "
        SQL = SQL & " WHERE bh_chart = " & Val(Chart) & " "
        mydRecord = My_SELECT(myCon, SQL, WSREC.DBDir)
        If mydRecord.Rows.Count < 1 Then
            bhSeek = False
        Else
            bhSeek = True
        End If
        mydRecord.Dispose()
    End Function
    Private Sub injukConv(ByVal msCon As SqlConnection)
        Dim kbhTmp As pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        Dim wjTmp As pelnodexCalculateStructure.clsCalculateStructure.wjRecord
        Dim SQL As String
        Dim mydRecord As DataTable
        Dim RecNum As Integer
        Dim RecCNT As Integer
        Dim kChart1 As Integer = 0
        Dim kChart2 As Integer = 0
        Dim kChart As String
        Dim kJumin As String = ""
        Dim bohumCount As Boolean = False

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        ' TableExist runs for every target table before the first record is read, so later inserts
        ' and seeks find their tables.
        Call TableExist(myCon, "", WSREC.DBDir, "wj", True)
        Call TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "sw", True)
        Call TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        ' Sorting by both chart parts processes patients in chart order, which is also the order
        ' shown in the progress label.
        SQL = " SELECT * FROM bs_basicpat "
        SQL = SQL & " ORDER BY chartno1 ASC, chartno2 ASC "
        mydRecord = MSSQL_SELECT(msCon, SQL, "")
        If mydRecord.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information, "한 빛 정 보 (주)")
            mydRecord = Nothing
            Exit Sub
        End If
        RecNum = mydRecord.Rows.Count
        RecCNT = 0
        For Each DRow As DataRow In mydRecord.Rows
            ' DoEvents lets the form repaint the label and bar during a long loop.
            Application.DoEvents()
            RecCNT = RecCNT + 1
            kChart1 = DRow.Item("ChartNO1")
            kChart2 = DRow.Item("ChartNO2")
            kJumin = Trim(DRow.Item("socialid") & "")
            kChart = kcomChartMake(kChart1, kChart2)

            If IsNumeric(kChart) = True Then
                wjTmp.Initialize()
                wjTmp.Auto = 0
                wjTmp.Chart = kChart
                wjTmp.Suname = GetStr(Trim(DRow.Item("himname") & ""), 0)
                wjTmp.cSuname = wjTmp.Suname
                wjTmp.birthDay = kcomBirthdaySeek(kJumin)
                ' A jumin found by chart number takes precedence. Otherwise six zeros are appended
                ' to the source ID.
                wjTmp.Jumin = otherJuminSeek(kChart)
                If Trim(wjTmp.Jumin) = "" Then
                    wjTmp.Jumin = kJumin & "000000"
                End If

                wjTmp.Tel = Trim(DRow.Item("himtelno") & "")
                wjTmp.Post = Replace(Trim(DRow.Item("himzipcode") & ""), "-", "")
                wjTmp.Bunji = Trim(GetStr(Trim(DRow.Item("himstreet") & ""), 0))
                wjTmp.Juso = Trim(GetStr(Trim(DRow.Item("himaddrnew") & ""), 0)) & " " & wjTmp.Bunji

                wjTmp.Gongje = ""
                ' When the patient has no bs_medicalcom rows, the first date falls back to
                ' 19950101. The last date then falls back to the first date, so neither date is
                ' left blank.
                wjTmp.Fymd = firstDateSeek(msCon, kChart1, kChart2, wjTmp.Fymd)
                If Trim(wjTmp.Fymd) = "" Then
                    wjTmp.Fymd = "19950101"
                End If
                wjTmp.Lymd = lastDateSeek(msCon, "bs_lastdate", kChart1, kChart2, wjTmp.Lymd)
                If Trim(wjTmp.Lymd) = "" Then
                    wjTmp.Lymd = wjTmp.Fymd
                End If
                wjTmp.Chamgo = GetStr(Trim(DRow.Item("himbigo") & ""), 0)
                wjTmp.Rtf = ""
                wjTmp.Jinchal = "01"
                wjTmp.Xray = ""

                wjTmp.ibDC = "000"
                wjTmp.weDC = "000"
                wjTmp.Mansung = "1"
                wjTmp.USERNAME = ""

                wjTmp.hpTel = Trim(DRow.Item("himhpno") & "")
                wjTmp.Email = Trim(DRow.Item("himemail") & "")
                wjTmp.Hanbang = ""

                wjTmp.Etc1 = ""
                wjTmp.Etc2 = ""
                wjTmp.Etc3 = ""
                wjTmp.Um = ""
                wjTmp.Black = ""
                wjTmp.Memo = ""
                wjTmp.Wekuk = ""
                wjTmp.Etc4 = ""
                wjTmp.Etc5 = ""
                wjTmp.Etc6 = ""
                wjTmp.Etc7 = ""
                wjTmp.Etc8 = ""
                wjTmp.ptSeq = 0
                wjTmp.Etc9 = ""
                wjTmp.Etc10 = ""
                wjTmp.Etc11 = ""
                wjTmp.Etc12 = ""
                wjTmp.Etc13 = ""
                wjTmp.Etc14 = ""
                wjTmp.Etc15 = ""
                wjTmp.encType = WSREC.Setup237
                wjTmp.Sex = ""
                wjTmp.bigupChk = ""
                wjTmp.Marry = ""

                wjTmp.motherJumin = ""
                wjTmp.motherName = ""
                wjTmp.Pregnant = "0"

                ' The century rule only fills the birthday when the source ID produced one; sex is
                ' always derived from the final Jumin, so it matches whichever jumin was chosen.
                If Trim(wjTmp.birthDay) = "" Then
                    wjTmp.birthDay = birthDaySeek(wjTmp.Jumin)
                End If
                wjTmp.Sex = sexSeek(wjTmp.Jumin)

                motherForm.lblInfoSub.Text = "인적사항변환(" & RecCNT & "/" & RecNum & ") => 차트번호:" & wjTmp.Chart & "  수진자명:" & wjTmp.Suname

                ' The key is looked up before the insert. If it is 0, it is looked up again after
                ' the insert, so the bh conversions below receive the key of the wj row just
                ' written.
                wjTmp.Auto = wjAutoSeek(wjTmp.Chart)
                Call wjTableInsert(wjTmp)
                If wjTmp.Auto = 0 Then
                    wjTmp.Auto = wjAutoSeek(wjTmp.Chart)
                End If
                '------------------------------------기타보험===은 BH테이블에 만들어준다.
                bohumCount = False
                ' All three conversions run for every patient with no short-circuit; any one
                ' returning True marks the patient as insured.
                If bhBohumConv(msCon, wjTmp, kChart1, kChart2) = True Then
                    bohumCount = True
                End If
                If bhJaboConv(msCon, wjTmp, kChart1, kChart2) = True Then
                    bohumCount = True
                End If
                If bhSanjaeConv(msCon, wjTmp, kChart1, kChart2) = True Then
                    bohumCount = True
                End If
                ' A default bh row is added only when no conversion succeeded and bh has no row
                ' for the chart, so rerunning the conversion does not duplicate it.
                If bohumCount = False And bhSeek(wjTmp.Chart) = False Then
                    kbhTmp = Nothing
                    kbhTmp.Initialize()
                    kbhTmp.Auto = 0
                    kbhTmp.wjAuto = wjTmp.Auto
                    kbhTmp.Chart = wjTmp.Chart
                    ' The default row is dated from the patient's first visit, and it uses type
                    ' "06", the same code kcomYuhyungSeek gives for an unknown code.
                    kbhTmp.Chymd = wjTmp.Fymd
                    kbhTmp.Pibojumin = ""
                    kbhTmp.Piboname = wjTmp.Suname

                    kbhTmp.saupKiho = "1"
                    kbhTmp.Kwange = "1"
                    kbhTmp.Jungno = ""
                    kbhTmp.Jongbl = ""
                    kbhTmp.Yuhyung = "06"
                    kbhTmp.Upchemyung = ""
                    kbhTmp.Sungkiho = ""
                    kbhTmp.Sagoymd = ""
                    kbhTmp.Okymd = ""
                    kbhTmp.USERNAME = ""
                    kbhTmp.acceptNO = ""
                    kbhTmp.vouchNO = ""
                    kbhTmp.Etc1 = ""
                    kbhTmp.Etc2 = ""
                    kbhTmp.Etc3 = ""
                    kbhTmp.Etc4 = ""
                    kbhTmp.Etc5 = ""
                    kbhTmp.encType = WSREC.Setup237
                    ' The key is looked up by chart, date and type before the insert, so it
                    ' matches an existing row with the same three values.
                    kbhTmp.Auto = bhAutoSeek(kbhTmp.Chart, kbhTmp.Chymd, kbhTmp.Yuhyung)
                    Call bhTableInsert(kbhTmp)
                End If

            End If
            ' wjTmp is reset for every source row, including rows that skipped conversion, so no
            ' fields carry over to the next patient.
            wjTmp = Nothing

            With motherForm.barSub
                ' Unlike the upload bar, this one reaches 100 on the last row. For example, with
                ' RecNum = 4, rows 1 to 4 show 25, 50, 75 and 100.
                .Value = CLng((RecCNT / RecNum) * 100)
                .Text = .Value & " %"
            End With

        Next
        mydRecord = Nothing

        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "한 빛 정 보 (주)")

    End Sub

End Class
