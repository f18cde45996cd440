' Keeps several MySQL tables in step with incoming data and copies code rows from a SQL Server
' source. nMsgDisSave cuts a fixed-width string into fields and then closes, updates or splits a
' dated period row in nmsgdis. bhUpdate and injukUpdate adjust wj, bh and sw rows for a jumin
' value or chart by comparing yyyymmdd strings. ccConv walks a SQL Server result set, hands each
' row to ccTableInsert and drives the progress display on motherForm. MySQL work goes through
' My_SELECT and My_EXECUTE on the shared myCon connection with WSREC.DBDir, and most text values
' pass through EscText before being spliced into the SQL.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' Records one nmsgdis period for ndisIndex and ndisJumin. With a blank disRegPrson it can only
    ''' close an open period at Inymd. Otherwise it cuts fields from disRegPrson at positions that
    ''' depend on ndisIndex. If a period starting at Symd exists, that period is updated. If another
    ''' period covers Symd, that one is ended at Symd and a new row is added. If nothing matches, a
    ''' new row is added.
    ''' </summary>
    Private Sub nMsgDisSave(ndisIndex As String, ndisJumin As String, ndisSuname As String, disRegPrson As String, Inymd As String, Ymd As String, Optional Yuhyung As String = "")
        Dim DbArr(5) As String
        Dim DbCodeArr(14) As String
        Dim SqlStr As String
        Dim SpecialKiho As String
        Dim Gongsang As String
        Dim JongblKiho As String
        Dim Number As String
        Dim Symd As String
        Dim Eymd As String
        Dim tuRec As DataTable
        Dim III As Integer
        Dim kiho1 As String
        ' A blank string means nothing is registered. Inymd must still read as a date after Val
        ' and Format "0000-00-00" turn yyyymmdd into yyyy-mm-dd, or nothing happens.
        If Trim(disRegPrson) = "" Then
            If Not IsDate(Format(Val(Inymd), "0000-00-00")) Then Exit Sub

            ' Errors from here on are ignored, so a failed UPDATE leaves the table unchanged
            ' without reaching the caller.
            On Error Resume Next
            Dim TmpStr As String = UCase(ndisIndex)
            ' Only indexes 1 and 3 are closed this way, and not when Yuhyung is "04". The period
            ' whose range holds Inymd (symd <= Inymd < eymd) gets its eymd set to Inymd.
            If TmpStr = "1" Or TmpStr = "3" Then
                If Trim(Yuhyung) = "04" Then Exit Sub
                SqlStr = " UPDATE nmsgdis SET "
                SqlStr = SqlStr & " ndis_eymd = '" & EscText(Inymd) & "' "
                SqlStr = SqlStr & " WHERE ndis_index = '" & EscText(ndisIndex) & "' "
                SqlStr = SqlStr & " AND " & Decryptsql("ndis_jumin") & " = '" & EscText(ndisJumin) & "' "
                SqlStr = SqlStr & " AND ndis_symd <= '" & EscText(Inymd) & "' "
                SqlStr = SqlStr & " AND ndis_eymd > '" & EscText(Inymd) & "' "
                Call My_EXECUTE(myCon, SqlStr, WSREC.DBDir)
            End If
            On Error GoTo 0
            Exit Sub
        End If

        ' Both arrays are used from index 1, and slot 0 is never read. They are cleared so that
        ' cases which do not fill DbArr insert empty codes.
        For III = 1 To 5
            DbArr(III) = ""
        Next III
        For III = 1 To 14
            DbCodeArr(III) = ""
        Next III
        SpecialKiho = ""
        Gongsang = "0"
        JongblKiho = ""
        Number = ""
        JongblKiho = ""
        ' Mid returns an empty string when the start lies past the end of disRegPrson, so a short
        ' string leaves trailing fields empty. For cases 1, 3, 4 and 5 an empty Eymd then becomes
        ' "99991231", an open end, while cases 2 and 7 keep a blank Eymd.
        Select Case UCase(ndisIndex)
            Case "1" '형
                Gongsang = UCase(Mid(disRegPrson, 1, 1))
                ' Layout for index 1: character 1 is Gongsang, characters 5–12 are the start,
                ' 13–20 are the end, and five 5-character codes follow at 21, 26, 31, 36 and 41.
                Symd = Mid(disRegPrson, 5, 8)
                Eymd = Mid(disRegPrson, 13, 8)
                If Trim(Eymd) = "" Then
                    Eymd = "99991231"
                End If
                For III = 1 To 5
                    DbArr(III) = Mid(disRegPrson, 21 + ((III - 1) * 5), 5)
                Next III
            Case "2" '원호대상자
                ' Layout shared by indexes 2, 4 and 5: characters 1–4, then a 15-character Number
                ' at 5–19, the start at 20–27 and the end at 28–35. Indexes 4 and 5 then read five
                ' codes at 36, 41, 46, 51 and 56.
                SpecialKiho = Mid(disRegPrson, 1, 4)
                Number = Mid(disRegPrson, 5, 15)
                Symd = Mid(disRegPrson, 20, 8)
                Eymd = Mid(disRegPrson, 28, 8)
            Case "3" '독립운동
                Gongsang = UCase(Mid(disRegPrson, 1, 1))
                Symd = Mid(disRegPrson, 5, 8)
                Eymd = Mid(disRegPrson, 13, 8)
                If Trim(Eymd) = "" Then
                    Eymd = "99991231"
                End If
                ' Same as index 1, except that character 21 holds the single Jongbl character and
                ' no codes are read.
                JongblKiho = Mid(disRegPrson, 21, 1)
            Case "4" '5.18
                SpecialKiho = Mid(disRegPrson, 1, 4)
                Number = Mid(disRegPrson, 5, 15)
                Symd = Mid(disRegPrson, 20, 8)
                Eymd = Mid(disRegPrson, 28, 8)
                If Trim(Eymd) = "" Then
                    Eymd = "99991231"
                End If
                For III = 1 To 5
                    DbArr(III) = Mid(disRegPrson, 36 + ((III - 1) * 5), 5)
                Next III
            Case "5" '특수직무수행자
                SpecialKiho = Mid(disRegPrson, 1, 4)
                Number = Mid(disRegPrson, 5, 15)
                Symd = Mid(disRegPrson, 20, 8)
                Eymd = Mid(disRegPrson, 28, 8)
                If Trim(Eymd) = "" Then
                    Eymd = "99991231"
                End If
                For III = 1 To 5
                    DbArr(III) = Mid(disRegPrson, 36 + ((III - 1) * 5), 5)
                Next III
            Case "6" '고엽제대상자
                ' Indexes 6, 7 and 8 carry only dates. The first eight characters are the start,
                ' and only index 7 reads an end (characters 9–16).
                Symd = Microsoft.VisualBasic.Left(disRegPrson, 8)
                Eymd = "99991231"
            Case "7" '무공수훈자
                Symd = Microsoft.VisualBasic.Left(disRegPrson, 8)
                Eymd = Mid(disRegPrson, 9, 8)
            Case "8" '참전유공자
                Symd = Microsoft.VisualBasic.Left(disRegPrson, 8)
                Eymd = "99991231"
            ' Any other index writes nothing.
            Case Else
                Exit Sub
        End Select

        ' An exact match on index, jumin and start date means the period already exists and is
        ' updated in place.
        SqlStr = " SELECT * FROM nmsgdis "
        SqlStr = SqlStr & " WHERE ndis_index = '" & EscText(ndisIndex) & "' "
        ' ndis_jumin is compared through the expression Decryptsql builds, while ndisJumin is
        ' escaped as a plain literal.
        SqlStr = SqlStr & " AND " & Decryptsql("ndis_jumin") & " = '" & EscText(ndisJumin) & "' "
        SqlStr = SqlStr & " AND ndis_symd = '" & EscText(Symd) & "' "
        tuRec = My_SELECT(myCon, SqlStr, WSREC.DBDir)
        If tuRec.Rows.Count < 1 Then
            tuRec.Dispose()
            tuRec = Nothing
            '변경전에 데이타가 있나 확인한다.
            SqlStr = " SELECT * FROM nmsgdis "
            SqlStr = SqlStr & " WHERE ndis_index = '" & EscText(ndisIndex) & "' "
            SqlStr = SqlStr & " AND " & Decryptsql("ndis_jumin") & " = '" & EscText(ndisJumin) & "' "
            SqlStr = SqlStr & " AND ndis_symd <= '" & EscText(Symd) & "' "
            SqlStr = SqlStr & " AND ndis_eymd > '" & EscText(Symd) & "' "
            tuRec = My_SELECT(myCon, SqlStr, WSREC.DBDir)
            If tuRec.Rows.Count < 1 Then
                '데이타가 없으면 변경된 것으로 간주한다.
                SqlStr = " REPLACE INTO nmsgdis "
                SqlStr = SqlStr & " ( ndis_index, ndis_jumin, ndis_symd, ndis_eymd, ndis_suname, ndis_specialkiho, ndis_gongsang, ndis_jongbl, ndis_number, ndis_skcode1, ndis_skcode2, ndis_skcode3, "
                SqlStr = SqlStr & " ndis_skcode4, ndis_skcode5, ndis_jymd01, ndis_jymd02, ndis_jymd03, ndis_jymd04, ndis_jymd05, ndis_jymd06, ndis_jymd07, ndis_jymd08, ndis_jymd09, ndis_jymd10, "
                SqlStr = SqlStr & " ndis_jymd11, ndis_jymd12, ndis_jymd13, ndis_jymd14, ndis_etc1, ndis_etc2, ndis_etc3, ndis_etc4, ndis_etc5 )  "
                SqlStr = SqlStr & " VALUES ( "
                SqlStr = SqlStr & " '" & EscText(ndisIndex) & "', " & Encryptsql(ndisJumin) & ", '" & EscText(Symd) & "', '" & EscText(Eymd) & "', '" & EscText(ndisSuname) & "', "
                SqlStr = SqlStr & " '" & EscText(SpecialKiho) & "', '" & EscText(Gongsang) & "', '" & EscText(JongblKiho) & "', '" & EscText(Number) & "', '" & EscText(DbArr(1)) & "', '" & EscText(DbArr(2)) & "', '" & EscText(DbArr(3)) & "', "
                SqlStr = SqlStr & " '" & EscText(DbArr(4)) & "', '" & EscText(DbArr(5)) & "', '" & EscText(DbCodeArr(1)) & "', '" & EscText(DbCodeArr(2)) & "', '" & EscText(DbCodeArr(3)) & "', '" & EscText(DbCodeArr(4)) & "', '" & EscText(DbCodeArr(5)) & "', '" & EscText(DbCodeArr(6)) & "', "
                SqlStr = SqlStr & " '" & EscText(DbCodeArr(7)) & "', '" & EscText(DbCodeArr(8)) & "', '" & EscText(DbCodeArr(9)) & "', '" & EscText(DbCodeArr(10)) & "', '" & EscText(DbCodeArr(11)) & "', '" & EscText(DbCodeArr(12)) & "', '" & EscText(DbCodeArr(13)) & "', '" & EscText(DbCodeArr(14)) & "', "
                SqlStr = SqlStr & " '', '', '', '', '' ) "
                Call My_EXECUTE(myCon, SqlStr, WSREC.DBDir)
            Else
                On Error Resume Next
                ' Only the first covering row is split. Its start date is kept in kiho1 so the
                ' UPDATE hits exactly that row.
                kiho1 = Trim(tuRec.Rows(0).Item("ndis_symd") & "")

                SqlStr = " UPDATE nmsgdis SET "
                ' Ending the old period at Symd, the new row's start, makes the two ranges meet
                ' without overlap, because the lookups treat eymd as exclusive.
                SqlStr = SqlStr & " ndis_eymd = '" & EscText(Symd) & "', "
                SqlStr = SqlStr & " ndis_suname = '" & EscText(ndisSuname) & "' "
                SqlStr = SqlStr & " WHERE ndis_index = '" & EscText(ndisIndex) & "' "
                SqlStr = SqlStr & " AND " & Decryptsql("ndis_jumin") & " = '" & EscText(ndisJumin) & "' "
                SqlStr = SqlStr & " AND ndis_symd = '" & EscText(kiho1) & "' "
                Call My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

                ' Same insert as above, now for the period that starts at Symd.
                SqlStr = " REPLACE INTO nmsgdis "
                SqlStr = SqlStr & " ( ndis_index, ndis_jumin, ndis_symd, ndis_eymd, ndis_suname, ndis_specialkiho, ndis_gongsang, ndis_jongbl, ndis_number, ndis_skcode1, ndis_skcode2, ndis_skcode3, "
                SqlStr = SqlStr & " ndis_skcode4, ndis_skcode5, ndis_jymd01, ndis_jymd02, ndis_jymd03, ndis_jymd04, ndis_jymd05, ndis_jymd06, ndis_jymd07, ndis_jymd08, ndis_jymd09, ndis_jymd10, "
                SqlStr = SqlStr & " ndis_jymd11, ndis_jymd12, ndis_jymd13, ndis_jymd14, ndis_etc1, ndis_etc2, ndis_etc3, ndis_etc4, ndis_etc5 )  "
                SqlStr = SqlStr & " VALUES ( "
                SqlStr = SqlStr & " '" & EscText(ndisIndex) & "', " & Encryptsql(ndisJumin) & ", '" & EscText(Symd) & "', '" & EscText(Eymd) & "', '" & EscText(ndisSuname) & "', "
                SqlStr = SqlStr & " '" & EscText(SpecialKiho) & "', '" & EscText(Gongsang) & "', '" & EscText(JongblKiho) & "', '" & EscText(Number) & "', '" & EscText(DbArr(1)) & "', '" & EscText(DbArr(2)) & "', '" & EscText(DbArr(3)) & "', "
                SqlStr = SqlStr & " '" & EscText(DbArr(4)) & "', '" & EscText(DbArr(5)) & "', '" & EscText(DbCodeArr(1)) & "', '" & EscText(DbCodeArr(2)) & "', '" & EscText(DbCodeArr(3)) & "', '" & EscText(DbCodeArr(4)) & "', '" & EscText(DbCodeArr(5)) & "', '" & EscText(DbCodeArr(6)) & "', "
                SqlStr = SqlStr & " '" & EscText(DbCodeArr(7)) & "', '" & EscText(DbCodeArr(8)) & "', '" & EscText(DbCodeArr(9)) & "', '" & EscText(DbCodeArr(10)) & "', '" & EscText(DbCodeArr(11)) & "', '" & EscText(DbCodeArr(12)) & "', '" & EscText(DbCodeArr(13)) & "', '" & EscText(DbCodeArr(14)) & "', "
                SqlStr = SqlStr & " '', '', '', '', '' ) "
                Call My_EXECUTE(myCon, SqlStr, WSREC.DBDir)
                On Error GoTo 0
            End If
        Else
            On Error Resume Next
            ' The skcode and jymd columns are not touched here, so codes stored earlier stay as
            ' they were.
            SqlStr = " UPDATE nmsgdis SET "
            SqlStr = SqlStr & " ndis_specialkiho = '" & EscText(SpecialKiho) & "', "
            SqlStr = SqlStr & " ndis_gongsang = '" & EscText(Gongsang) & "', "
            SqlStr = SqlStr & " ndis_jongbl = '" & EscText(JongblKiho) & "', "
            SqlStr = SqlStr & " ndis_number = '" & EscText(Number) & "', "
            SqlStr = SqlStr & " ndis_eymd = '" & EscText(Eymd) & "', "
            SqlStr = SqlStr & " ndis_suname = '" & EscText(ndisSuname) & "' "
            SqlStr = SqlStr & " WHERE ndis_index = '" & EscText(ndisIndex) & "' "
            SqlStr = SqlStr & " AND " & Decryptsql("ndis_jumin") & " = '" & EscText(ndisJumin) & "' "
            SqlStr = SqlStr & " AND ndis_symd = '" & EscText(Symd) & "' "
            Call My_EXECUTE(myCon, SqlStr, WSREC.DBDir)
            On Error GoTo 0
        End If
        ' tuRec holds the result of the last SELECT run, whichever branch was taken.
        tuRec.Dispose()
        tuRec = Nothing
    End Sub

    ''' <summary>
    ''' Escapes characters that would break a MySQL string literal. Concatenating "" first turns
    ''' Nothing into an empty string.
    ''' </summary>
    Private Shared Function EscText(value As String) As String
        Return MySqlHelper.EscapeString(value & "")
    End Function

    ''' <summary>
    ''' Sets bh_jongbl on one bh row per chart whose wj_jumin matches Jumin: the yuhyung "05" row
    ''' with the latest bh_chymd before Ymd. Example: a chart with "05" rows dated A &lt; B &lt; Ymd
    ''' updates only the row at B. If no chart qualifies, nothing is written.
    ''' </summary>
    Private Sub bhUpdate(Jumin As String, Ymd As String, Jongbl As String)
        Dim tuRec As DataTable
        Dim SqlStr As String
        Dim UpdateSql As String
        Dim Chart As String
        Dim BhAuto As Double
        Dim TmpChart As String = ""

        SqlStr = " SELECT wj_chart, bh_auto FROM wj, bh "
        SqlStr = SqlStr & " WHERE wj_chart = bh_chart "
        SqlStr = SqlStr & " AND " & Decryptsql("wj_jumin") & " = '" & EscText(Jumin) & "' "
        SqlStr = SqlStr & " AND bh_yuhyung = '05' "
        ' The subquery picks one date per chart with LIMIT 1, but more than one bh row can carry
        ' that date, which is why charts are checked below.
        SqlStr = SqlStr & " AND bh_chymd = ( SELECT bh_chymd FROM bh WHERE bh_chart = wj_chart AND bh_yuhyung = '05' AND bh_chymd < '" & EscText(Ymd) & "' ORDER BY bh_chymd DESC LIMIT 1 ) "
        SqlStr = SqlStr & " ORDER BY wj_chart ASC, bh_chymd DESC "
        tuRec = My_SELECT(myCon, SqlStr, WSREC.DBDir)
        If tuRec.Rows.Count < 1 Then
            tuRec.Dispose()
            tuRec = Nothing
            Exit Sub
        End If

        For Each tuR As DataRow In tuRec.Rows
            Chart = Trim(tuR("wj_chart") & "")
            BhAuto = CDbl(tuR("bh_auto"))
            ' Rows arrive sorted by chart, so comparing with the previous chart updates only the
            ' first row of each chart, addressed by its bh_auto key.
            If Trim(TmpChart) <> Trim(Chart) Then
                UpdateSql = " UPDATE bh SET "
                UpdateSql = UpdateSql & " bh_jongbl = '" & EscText(Jongbl) & "' "
                UpdateSql = UpdateSql & " WHERE bh_auto = " & BhAuto & " "
                Call My_EXECUTE(myCon, UpdateSql, WSREC.DBDir)
                TmpChart = Trim(Chart)
            End If
        Next

        tuRec.Dispose()
        tuRec = Nothing
    End Sub

    ''' <summary>
    ''' Copies the SQL Server select_pre rows into local records through ccTableInsert, one row at a
    ''' time, and shows progress on motherForm.
    ''' </summary>
    Private Sub ccConv(msCon As SqlConnection)
        Dim SelectSql As String
        Dim msRec As DataTable
        Dim allRec As Integer
        Dim nowRec As Integer
        Dim D123 As ccRecord
        D123 = New ccRecord

        motherForm.barsub.value = 0
        motherForm.lblinfomain.text = ""
        motherForm.lblinfosub.text = ""
        ' TableExist is called for "sjc" before any row is read, and its result is not used.
        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        SelectSql = " SELECT * FROM select_pre "
        msRec = MSSQL_SELECT(msCon, SelectSql, "")
        ' An empty source stops with a message and writes nothing.
        If msRec.Rows.Count < 1 Then
            MsgBox("주요증상 자료가 없습니다.!!", MsgBoxStyle.Information, "새 봄 시 스 템 (주)")
            msRec = Nothing
            Exit Sub
        End If

        allRec = msRec.Rows.Count
        nowRec = 0
        For Each msR As DataRow In msRec.Rows
            ' DoEvents lets the form repaint the labels and the bar between rows, which also lets
            ' other UI events run during the loop.
            System.Windows.Forms.Application.DoEvents()
            nowRec += 1
            '증상그룹(01:주요증상그룹 02:소유증상그룹)
            '증상코드
            '증상분류코드
            '증상명칭(주요증상명칭 소유증상명칭)


            D123.Initialize()
            ' Each row is stored in group "01" with an empty Bunryu, and its name is passed
            ' through SqlStr with 0 first. D123 is one object reused for every row.
            D123.Gubun = "01"
            D123.Code = Trim(msR("code") & "")
            D123.Bunryu = ""
            D123.Myung = SqlStr(Trim(msR("nm") & ""), 0)

            motherForm.lblinfosub.text = "증상 변환 (" & nowRec & "/" & allRec & ") "
            Call ccTableInsert(D123)

            With motherForm.barsub
                ' Percent done: 3 of 8 rows gives 37.5, which CLng rounds to the even 38. The last
                ' row gives 100.
                .value = CLng(nowRec / allRec * 100)
                .text = .value & " %"
            End With
        Next
        msRec = Nothing

        MsgBox("증상 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "새 봄 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Applies one jrRecord to the wj, sw and bh rows of its chart so that first and last dates
    ''' stay correct. Each UPDATE fires only when the stored date is a placeholder, empty, or on the
    ''' wrong side of jrR.Ymd. Errors in any statement are ignored and the next statement still
    ''' runs.
    ''' </summary>
    Private Sub injukUpdate(ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        On Error Resume Next
        Dim SelectSql As String
        SelectSql = " UPDATE wj SET "
        SelectSql = SelectSql & " wj_fymd = '" & EscText(jrR.Ymd) & "' "
        SelectSql = SelectSql & " WHERE wj_chart = '" & EscText(jrR.Chart) & "' "
        ' Moves the first date back to Ymd when the stored one is later or still the "19990101"
        ' placeholder. yyyymmdd strings of equal length compare like dates.
        SelectSql = SelectSql & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & EscText(jrR.Ymd) & "' ) "
        Call My_EXECUTE(myCon, SelectSql, WSREC.DBDir)

        SelectSql = " UPDATE wj SET "
        SelectSql = SelectSql & " wj_jinchal = '" & EscText(jrR.Jinchal) & "', "
        SelectSql = SelectSql & " wj_kwamok = '" & EscText(jrR.Kwamok) & "', "
        SelectSql = SelectSql & " wj_lymd = '" & EscText(jrR.Ymd) & "' "
        SelectSql = SelectSql & " WHERE wj_chart = '" & EscText(jrR.Chart) & "' "
        ' Advances the last date, together with jinchal and kwamok, only when Ymd is newer or no
        ' date is set, so an older record cannot overwrite newer values.
        SelectSql = SelectSql & " AND ( wj_lymd = '' OR wj_lymd < '" & EscText(jrR.Ymd) & "' ) "
        Call My_EXECUTE(myCon, SelectSql, WSREC.DBDir)

        SelectSql = " UPDATE wj SET "
        SelectSql = SelectSql & " wj_lymd = '" & EscText(jrR.Ymd) & "' "
        SelectSql = SelectSql & " WHERE wj_chart = '" & EscText(jrR.Chart) & "' "
        SelectSql = SelectSql & " AND ( wj_lymd < '" & EscText(jrR.Ymd) & "' OR wj_lymd = '') "
        Call My_EXECUTE(myCon, SelectSql, WSREC.DBDir)

        ' sw takes the record's yuhyung, jongbl and piboname under the same newer-date rule.
        SelectSql = " UPDATE sw SET "
        SelectSql = SelectSql & " bh_yuhyung = '" & EscText(jrR.Yuhyung) & "', "
        SelectSql = SelectSql & " bh_jongbl = '" & EscText(jrR.Jongbl) & "', "
        SelectSql = SelectSql & " bh_piboname = '" & EscText(jrR.Piboname) & "', "
        SelectSql = SelectSql & " wj_lymd = '" & EscText(jrR.Ymd) & "' "
        SelectSql = SelectSql & " WHERE wj_chart = '" & EscText(jrR.Chart) & "' "
        SelectSql = SelectSql & " AND ( wj_lymd < '" & EscText(jrR.Ymd) & "' OR wj_lymd = '' ) "
        Call My_EXECUTE(myCon, SelectSql, WSREC.DBDir)

        ' For the matching yuhyung, moves bh_chymd back to Ymd when the stored date is later or
        ' the placeholder, keeping the earliest date.
        SelectSql = " UPDATE bh SET "
        SelectSql = SelectSql & " bh_chymd = '" & EscText(jrR.Ymd) & "' "
        SelectSql = SelectSql & " WHERE bh_chart = '" & EscText(jrR.Chart) & "' "
        SelectSql = SelectSql & " AND bh_yuhyung = '" & EscText(jrR.Yuhyung) & "' "
        SelectSql = SelectSql & " AND ( bh_chymd > '" & EscText(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        Call My_EXECUTE(myCon, SelectSql, WSREC.DBDir)
        On Error GoTo 0
    End Sub

End Class
