' Converts patients and their hospital stays from the dasominjuk and dasomibwon tables into the
' program's own tables, and maps legacy nix codes to this program's codes. injukConv reads the
' source patients in chart order and builds a wjRecord for each. It writes that record, reads back
' its Auto key, and then writes a linked bhRecord. itConv reads the source stays in chart and
' admission-date order and passes each row that has an admission date to itConvOne. Both
' converters update motherForm's labels and barSub after each row and call Application.DoEvents,
' so the form stays responsive during a long run. With Option Strict Off, the numbers assigned to
' String results in the nix helpers become their text form, for example 1 becomes "1".
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' Converts every dasominjuk row into a patient record and an insurance record; the shared
    ''' myCon connection carries all reads and writes here.
    ''' </summary>
    Private Sub injukConv(msCon As SqlConnection)
        Dim mySql As String
        Dim myTable As DataTable
        Dim InjukRecord As wjRecord
        Dim myCount, loopCount As Integer
        Dim tmpChart As String
        Dim tmpDasomChart As String
        InjukRecord = New wjRecord
        With motherForm
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""

        End With

        ' 개인정보테이블
        TableExist(myCon, "", WSREC.DBDir, "wj", True)
        TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bh", True)
        TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        TableExist(myCon, "", WSREC.DBDir, "sw", True)
        TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        TableExist(myCon, "", WSREC.DBDir, "sjc", True)
        wjIndexAdd()
        mySql = " SELECT * FROM dasominjuk "
        mySql = mySql & " ORDER BY di_chart ASC "
        myTable = My_SELECT(myCon, mySql, "test")
        ' An empty source table ends the conversion with a message and writes nothing.
        If myTable.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information, "나 래 정 보 (주)")
            myTable = Nothing
            Exit Sub
        End If
        myCount = myTable.Rows.Count
        loopCount = 0
        For Each mRow As DataRow In myTable.Rows
            Application.DoEvents()
            loopCount = loopCount + 1
            tmpDasomChart = Trim(mRow("di_chart") & "")
            ' dasomChartSeek maps the source chart to this program's chart; rows whose result is
            ' not numeric produce no records at all, but they still count toward the progress
            ' figures.
            tmpChart = dasomChartSeek(tmpDasomChart, 0)
            If (IsNumeric(tmpChart) = True) Then

                InjukRecord.Initialize()
                InjukRecord.Auto = 0
                InjukRecord.Chart = tmpChart
                InjukRecord.Suname = GetStr(Trim(mRow("di_suname") & ""), 0)
                InjukRecord.cSuname = InjukRecord.Suname
                ' The resident number comes first from otherJuminSeek; only when that is blank is
                ' it rebuilt from the first seven characters of di_jumin plus six zeros, so
                ' "1234567..." becomes "1234567000000".
                InjukRecord.Jumin = otherJuminSeek(tmpDasomChart)
                If (Trim(InjukRecord.Jumin) = "") Then
                    InjukRecord.Jumin = (Microsoft.VisualBasic.Left(Trim(mRow("di_jumin") & ""), 7)) & "000000"
                End If
                InjukRecord.Tel = Trim(mRow("di_tel") & "")
                InjukRecord.Post = ""
                InjukRecord.Bunji = ""
                InjukRecord.Juso = SqlStr(Trim(Trim(mRow("di_juso") & "")), 0)
                InjukRecord.Gongje = ""
                InjukRecord.Fymd = Trim(mRow("di_fymd") & "")
                ' A blank first-visit date defaults to 19950101, and a blank last-visit date
                ' copies the first-visit date, so a row with neither gets 19950101 for both.
                If (Trim(InjukRecord.Fymd) = "") Then
                    InjukRecord.Fymd = "19950101"
                End If
                InjukRecord.Lymd = Trim(mRow("di_lymd") & "")
                If (Trim(InjukRecord.Lymd) = "") Then
                    InjukRecord.Lymd = InjukRecord.Fymd
                End If
                InjukRecord.Chamgo = SqlStr(Trim(mRow("di_chamgo") & ""), 0)
                InjukRecord.Rtf = ""
                InjukRecord.Jinchal = "01"
                InjukRecord.Kwamok = "03"
                ' Xray keeps the source chart number, which keeps a link from the converted
                ' patient back to its source row.
                InjukRecord.Xray = tmpDasomChart
                InjukRecord.ibDC = "000"
                InjukRecord.weDC = "000"
                InjukRecord.Mansung = "1"
                InjukRecord.USERNAME = ""

                InjukRecord.hpTel = GetStr(Trim(mRow("di_hptel") & ""), 0)
                InjukRecord.Email = SqlStr(Trim(mRow("di_email") & ""), 0)
                InjukRecord.Hanbang = ""
                InjukRecord.Etc1 = ""
                InjukRecord.Etc2 = ""
                InjukRecord.Etc3 = ""
                InjukRecord.Um = ""
                InjukRecord.Black = ""
                InjukRecord.Memo = ""
                InjukRecord.Wekuk = ""
                InjukRecord.Etc4 = ""
                InjukRecord.Etc5 = ""
                InjukRecord.Etc6 = ""
                InjukRecord.Etc7 = ""
                InjukRecord.Etc8 = ""
                InjukRecord.ptSeq = 0
                InjukRecord.Etc9 = ""
                InjukRecord.Etc10 = ""
                InjukRecord.Etc11 = ""
                InjukRecord.Etc12 = ""
                InjukRecord.Etc13 = ""
                InjukRecord.Etc14 = ""
                InjukRecord.Etc15 = ""
                InjukRecord.encType = WSREC.Setup237

                InjukRecord.Sex = ""
                InjukRecord.bigupChk = ""
                InjukRecord.Marry = ""
                InjukRecord.motherJumin = ""
                InjukRecord.motherName = ""
                InjukRecord.Pregnant = "0"
                ' Birthday and sex are derived after the resident-number fallback, so they are
                ' computed from the zero-padded value when the lookup found nothing.
                InjukRecord.birthDay = birthDaySeek(InjukRecord.Jumin)
                InjukRecord.Sex = sexSeek(InjukRecord.Jumin)
                motherForm.lblInfoSub.Text = "인적사항변환(" & CStr(loopCount) & "/" & CStr(myCount) & ") => 차트번호:" & InjukRecord.Chart & "  수진자명:" & InjukRecord.Suname
                ' 키값이 차트번호는 키값
                InjukRecord.Auto = wjAutoSeek(InjukRecord.Chart)

                wjTableInsert(InjukRecord)
                If (InjukRecord.Auto = 0) Then
                    InjukRecord.Auto = wjAutoSeek(InjukRecord.Chart)
                End If
                Dim bohumRecord As bhRecord
                bohumRecord = New bhRecord
                bohumRecord.Initialize()
                bohumRecord.Auto = 0
                bohumRecord.wjAuto = InjukRecord.Auto
                bohumRecord.Chart = InjukRecord.Chart
                ' The insurance record starts on the patient's first-visit date, and Chymd is also
                ' part of the key looked up before its insert.
                bohumRecord.Chymd = InjukRecord.Fymd
                bohumRecord.Pibojumin = ""
                bohumRecord.Piboname = GetStr(Trim(mRow("di_piboname") & ""), 0)
                ' A blank insured-person name falls back to the patient name, so the relationship
                ' code below becomes "1" in that case; differing names give "5".
                If (Trim(bohumRecord.Piboname) = "") Then
                    bohumRecord.Piboname = InjukRecord.Suname
                End If
                bohumRecord.saupKiho = ""
                bohumRecord.Kwange = "5"
                If (Trim(InjukRecord.Suname) = Trim(bohumRecord.Piboname)) Then
                    bohumRecord.Kwange = "1"
                End If
                bohumRecord.Jungno = ""
                Dim tmpDasomYuhyung As String
                tmpDasomYuhyung = Trim(mRow("di_yuhyung") & "")
                bohumRecord.Yuhyung = dasomYuhyungSeek(tmpDasomYuhyung, bohumRecord.saupKiho, bohumRecord.Jongbl, "")

                ' For type "05" only the Jongbl values 1, 2, 4, 7 and 9 are kept, and any other
                ' value, including blank, is replaced by 1.
                If (Trim(bohumRecord.Yuhyung) = "05") Then
                    Select Case Trim(bohumRecord.Jongbl)
                        Case "1", "2", "4", "7", "9"
                        Case Else
                            bohumRecord.Jongbl = 1
                    End Select
                End If

                bohumRecord.Upchemyung = ""
                bohumRecord.Sungkiho = ""
                bohumRecord.Sagoymd = ""
                bohumRecord.Okymd = ""
                bohumRecord.USERNAME = ""
                bohumRecord.acceptNO = ""
                bohumRecord.vouchNO = ""
                bohumRecord.Etc1 = ""
                bohumRecord.Etc2 = ""
                bohumRecord.Etc3 = ""
                bohumRecord.Etc4 = ""
                bohumRecord.Etc5 = ""
                bohumRecord.encType = WSREC.Setup237

                ' The existing insurance key is looked up by chart, start date and type before the
                ' insert.
                bohumRecord.Auto = bhAutoSeek(bohumRecord.Chart, bohumRecord.Chymd, bohumRecord.Yuhyung)
                bhTableInsert(bohumRecord)
                bohumRecord = Nothing
            End If
            InjukRecord = Nothing
            With motherForm.barSub
                ' Percent done uses CLng, which rounds halves to even, so row 1 of 8 shows 12 %
                ' (12.5) and row 3 of 8 shows 38 % (37.5).
                .Value = CLng(loopCount / myCount * 100)
                .Text = .Value & " %"
            End With

        Next
        myTable = Nothing
        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "나 래 정 보 (주)")
    End Sub
    ''' <summary>
    ''' Writes one consent row for a business code, resident number and date, with the
    ''' care-institution number and hospital name read from server setup keys 001 and 005. MySQL
    ''' REPLACE deletes any row with the same unique key before inserting, so a repeat call
    ''' overwrites the earlier row. The resident number goes through Encryptsql and is placed in the
    ''' statement without quotes; the other texts are escaped and quoted. pi_indate is the server
    ''' time as a 14-digit yyyymmddhhmmss string.
    ''' </summary>
    Private Sub piInformationAdd(Saup As String, Jumin As String, Ymd As String, Suname As String, Relationship As String)
        Dim tmpYoyangKiho, tmpHospital As String
        Dim mySql As String

        tmpYoyangKiho = ServerSetupRead(Saup, "001")
        tmpHospital = ServerSetupRead(Saup, "005")

        mySql = " REPLACE INTO piinformation "
        mySql = mySql & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        mySql = mySql & " VALUES ( "
        mySql = mySql & " '" & MySqlHelper.EscapeString(Saup & "") & "', '" & MySqlHelper.EscapeString(tmpYoyangKiho & "") & "', " & Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString(Ymd & "") & "', '" & MySqlHelper.EscapeString(Suname & "") & "', '" & MySqlHelper.EscapeString(Relationship & "") & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        mySql = mySql & " NULL, '" & MySqlHelper.EscapeString(tmpHospital & "") & "', '', '', '', '', '' ) "

        My_EXECUTE(myCon, mySql, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Maps a nix admission type to a target type code, and sets the ByRef extras for some codes: 6
    ''' and 7 set Gongsang to 1 with "04", 8 and 9 set Jongbl to "1" or "2" with "05", and any
    ''' unlisted code, including 0, sets saupKiho to "1" and returns "06".
    ''' </summary>
    Private Function nixIbwonYuhyungSeek(nxYuhyung As Integer, Optional ByRef saupKiho As String = "", Optional ByRef Jongbl As String = "", Optional ByRef Gongsang As String = "0") As String
        Dim returnYuhyung As String
        Select Case nxYuhyung
            Case 1
                returnYuhyung = "04"
            Case 2
                returnYuhyung = "07"
            Case 3
                returnYuhyung = "07"
            Case 4
                returnYuhyung = "08"
            Case 5
                returnYuhyung = "08"
            Case 6
                Gongsang = 1
                returnYuhyung = "04"
            Case 7
                Gongsang = 1
                returnYuhyung = "04"
            Case 8
                Jongbl = "1"
                returnYuhyung = "05"
            Case 9
                Jongbl = "2"
                returnYuhyung = "05"
            Case Else
                saupKiho = "1"
                returnYuhyung = "06"
        End Select
        nixIbwonYuhyungSeek = returnYuhyung
    End Function
    ''' <summary>
    ''' Maps a nix visit code to a first-or-return visit code; codes 24 to 31 also set examIndex in
    ''' pairs (for example 26 gives examIndex "2" and result "1"), and any unlisted code returns
    ''' "7".
    ''' </summary>
    Function nixChojaeSeek(nixChojae As Integer, Optional ByRef examIndex As String = "") As String
        Dim returnChojae As String
        Select Case nixChojae
            Case 1, 3
                returnChojae = 1
            Case 2
                returnChojae = 3
            Case 4, 6
                returnChojae = 2
            Case 5
                returnChojae = 4
            Case 7
                returnChojae = 1
            Case 8
                returnChojae = 1
            Case 9
                returnChojae = 2
            Case 10
                returnChojae = 2
            Case 11
                returnChojae = 3
            Case 12
                returnChojae = 4
            Case 13
                returnChojae = 1
            Case 14
                returnChojae = 2
            Case 15
                returnChojae = 1
            Case 16
                returnChojae = 2
            Case 17
                returnChojae = "A"
            Case 18
                returnChojae = 9
            Case 19
                returnChojae = 1
            Case 20
                returnChojae = 1
            Case 21
                returnChojae = 3
            Case 22
                returnChojae = 1
            Case 23
                returnChojae = "D"
            Case 24
                examIndex = 1
                returnChojae = 1
            Case 25
                examIndex = 1
                returnChojae = 2
            Case 26
                examIndex = 2
                returnChojae = 1
            Case 27
                examIndex = 2
                returnChojae = 2
            Case 28
                examIndex = 3
                returnChojae = 1
            Case 29
                examIndex = 3
                returnChojae = 2
            Case 30
                examIndex = 4
                returnChojae = 1
            Case 31
                examIndex = 4
                returnChojae = 2
            Case Else
                returnChojae = 7
        End Select
        nixChojaeSeek = returnChojae
    End Function
    ''' <summary>
    ''' Finds the visit code for a stay by looking up the key Ymd &amp; chart in a per-year table.
    ''' For Ymd "20190315" the table is nixpen2019..list2019, a database..table name on the SQL
    ''' Server connection.
    ''' </summary>
    Private Function nixIbwonChojaeSeek(msCon As SqlConnection, nixChart As String, Ymd As String) As String
        Dim myTable As DataTable
        Dim mySql, tableNamex, tmpKey As String
        Dim nxChojae As Integer

        tableNamex = "nixpen" & Microsoft.VisualBasic.Left(Ymd, 4) & "..list" & Microsoft.VisualBasic.Left(Ymd, 4)
        tmpKey = Ymd & nixChart
        ' Any error, such as a missing yearly table, jumps to NODATA and gives "7", the same
        ' result as finding no row.
        On Error GoTo NODATA
        mySql = " SELECT tn1 FROM " & tableNamex & " "
        mySql = mySql & " WHERE [key] = '" & Replace(tmpKey, "'", "''") & "' "
        myTable = MSSQL_SELECT(msCon, mySql, "")
        If myTable.Rows.Count < 1 Then
            nixIbwonChojaeSeek = 7
        Else
            ' DataRow column lookup ignores case here, so "Tn1" reads the selected tn1 column; the
            ' value is converted to Integer before it is mapped.
            nxChojae = myTable.Rows(0).Item("Tn1")
            nixIbwonChojaeSeek = nixChojaeSeek(nxChojae)
        End If
        myTable.Dispose()
        myTable = Nothing
        On Error GoTo 0
        Exit Function
NODATA:
        On Error GoTo 0
        nixIbwonChojaeSeek = 7
    End Function
    ''' <summary>
    ''' Builds a bed code from the first character of the room, then "00", then the room formatted
    ''' to four digits and the bed formatted to two; a blank room gives an empty string.
    ''' </summary>
    Private Function nixRoomSeek(Room As String, Bed As String) As String
        If Trim(Room) = "" Then
            nixRoomSeek = ""
        Else
            nixRoomSeek = Microsoft.VisualBasic.Left(Room, 1) & "00" & Format(Room, "0000") & Format(Bed, "00")
        End If
    End Function
    ''' <summary>
    ''' Converts every dasomibwon row through itConvOne. The rows are ordered by chart and then
    ''' admission date, so each patient's stays arrive oldest first.
    ''' </summary>
    Private Sub itConv(msCon As SqlConnection)
        Dim mySql As String
        Dim myTable As DataTable
        Dim myCount, loopCount As Integer
        Dim tmpIbYmd, tmpTeYmd As String
        With motherForm
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""

        End With

        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        mySql = " SELECT * FROM dasomibwon "
        mySql = mySql & " ORDER BY di_chart ASC, di_ibymd ASC "
        myTable = My_SELECT(myCon, mySql, "test")
        If myTable.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", MsgBoxStyle.Information, "나 래 정 보 (주)")
            myTable = Nothing
            Exit Sub
        End If
        myCount = myTable.Rows.Count
        loopCount = 0
        For Each mRow As DataRow In myTable.Rows
            Application.DoEvents()
            loopCount = loopCount + 1
            tmpIbYmd = Trim(mRow("di_ibymd") & "")
            tmpTeYmd = Trim(mRow("di_teymd") & "")
            ' Rows without an admission date are skipped but still counted, and the discharge date
            ' is passed even when it is blank.
            If (Trim(tmpIbYmd) <> "") Then
                itConvOne(msCon, mRow, tmpIbYmd, tmpTeYmd)
            End If
            ' Progress for stays is shown on lblInfoMain, while the patient conversion uses
            ' lblInfoSub.
            motherForm.lblInfoMain.Text = "입퇴원변환 => (" & loopCount & "/" & myCount & ")"
            With motherForm.barSub
                .Value = CLng(loopCount / myCount * 100)
                .Text = .Value & " %"
            End With
        Next
        myTable = Nothing
        MsgBox("입퇴원변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "나 래 정 보 (주)")
    End Sub
End Class
