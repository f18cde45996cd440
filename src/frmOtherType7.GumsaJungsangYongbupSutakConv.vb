' Copies data from another system's Access files and from one MySQL table into this program's
' MySQL tables: vital signs go to kc, history text to sjc, usage codes to br, and outside test
' institutions to dp. Each conversion reads its whole source into a DataTable and calls TableExist
' for its target table. It then walks the rows, calling DoEvents and updating motherForm's
' progress bar and label, and ends with a completion message. All of them share the MySQL
' connection myCon and the source folder in txtDataDir. The kc and sjc conversions map old chart
' numbers to wj_chart through ByungComChartSeek and skip patients not yet in wj, so wj needs the
' patients first.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports pelnodexCalculateStructure.modCalculateStructure
Imports milaVia.modOtherInclude
Imports milaVia.modOtherStructure
Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    '------------------------------------------------------------------------------------
    '기초검사을 변환
    '------------------------------------------------------------------------------------
    Private Sub kichoGumsaConv()

        Dim Connection As OleDb.OleDbConnection
        Dim Rs As DataTable

        Dim vSql As String
        Dim AllCount As Long
        Dim RowCount As Long

        Dim OldJindalPath As String

        Dim ConvJindalDate As String
        Dim ConvChart As String
        Dim ConvJumin As String
        Dim ConvUpso As String
        Dim ConvUpsoOld As String
        Dim ConvChartOld As String

        Dim KcTime As String
        Dim Temperature As String
        Dim BloodAP As String
        Dim Weight As String


        ' The source is the index file in the 진료자료 subfolder of the chosen data folder. Connection
        ' is closed both on the empty-result path and after the loop.
        OldJindalPath = Trim(txtDataDir.Text) & "\진료자료\진료색인.mdb"

        mbLoad(Connection, OldJindalPath)

        '바 초기화
        motherForm.barSub.Value = 0

        'DB선택
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "kc", True)

        '진료자료에서 자료를 가져와서 변환
        vSql = " SELECT * FROM 진료색인 "
        ' Only visits from 2000-01-01 on that were not cancelled and have at least one vital sign
        ' above zero are read. Ordering by chart and then date keeps each patient's visits
        ' together and in time order.
        vSql = vSql & " WHERE 진료일자 >= '2000-01-01' "
        vSql = vSql & " AND 접수취소 = 0 "
        vSql = vSql & " AND ( 체온 > 0 OR 체중 > 0 OR 혈압1 > 0 OR 혈압2 > 0 ) "
        vSql = vSql & " ORDER BY 챠트번호 ASC, 진료일자 ASC "

        Rs = mbSelect(Connection, vSql)
        ' An empty result closes the Access connection and returns without the completion message.
        If Rs.Rows.Count <= 0 Then
            Rs = Nothing
            Connection.Close()
            Connection = Nothing
            Exit Sub
        End If

        AllCount = Rs.Rows.Count
        RowCount = 0

        For Each row As DataRow In Rs.Rows
            Application.DoEvents()

            RowCount = RowCount + 1

            '변환용 변수
            ConvJindalDate = Replace(Trim(row.Item("진료일자") & ""), "-", "")

            ConvChartOld = Trim(row.Item("챠트번호") & "")

            ConvJumin = Trim(row.Item("수진자명") & "")

            ' The old chart is matched against wj_xray. For an unmatched chart, the result is the
            ' next free chart number, not a stored one.
            ConvChart = ByungComChartSeek(ConvChartOld, "") '환자 고유번호 설정
            ' A chart not yet in wj is skipped, so patients missing there do not share one new chart.
            If wjAutoSeek(ConvChart) = 0 Then Continue For

            ConvUpsoOld = Trim(row.Item("조합구분") & "")
            ConvUpso = byungcomYuhyungSeek(ConvUpsoOld, "", "", "", "", "", "", "")

            ' Colons are removed from the time, e.g. "09:30" becomes "0930".
            KcTime = Replace(Trim(row.Item("접수시간") & ""), ":", "")
            ' Each vital sign is kept only when above zero, and CDbl then CStr normalizes it, e.g.
            ' "36.50" becomes "36.5". Zero or blank gives an empty string.
            Temperature = If(Val(Trim(row.Item("체온") & "")) > 0, CStr(CDbl(Trim(row.Item("체온") & ""))), "")
            ' Blood pressure is written as two whole numbers joined by a slash whenever either
            ' reading is positive, e.g. 120 and 0 give "120/0". CInt rounds any fractional
            ' reading.
            BloodAP = If(Val(Trim(row.Item("혈압1") & "")) > 0 Or Val(Trim(row.Item("혈압2") & "")) > 0, CInt(Val(Trim(row.Item("혈압1") & ""))) & "/" & CInt(Val(Trim(row.Item("혈압2") & ""))), "")
            Weight = If(Val(Trim(row.Item("체중") & "")) > 0, CStr(CDbl(Trim(row.Item("체중") & ""))), "")

            '기초검사색인 테이블에 추가
            '이경우에는 REPLACE INTO를 사용해서 INSERT나 UPDATE를 결정한다.
            vSql = " REPLACE INTO kc " &
                " ( kc_chart, kc_yuhyung, kc_ymd, kc_kctime, kc_1, kc_2, kc_3, kc_4, kc_5, kc_6, kc_7, kc_8, kc_9, kc_10, kc_username ) " &
                " VALUES ( "
            ' MySQL REPLACE INTO deletes any row that collides on a primary or unique key before
            ' inserting. A rerun therefore overwrites rows with the same key instead of adding
            ' duplicates.
            vSql = vSql & " '" & MySqlHelper.EscapeString(ConvChart & "") & "', '" & MySqlHelper.EscapeString(ConvUpso & "") & "', '" & MySqlHelper.EscapeString(ConvJindalDate & "") & "', '" & MySqlHelper.EscapeString(KcTime & "") & "', "
            ' Weight fills kc_1, temperature kc_2 and blood pressure kc_3. kc_4 through kc_10 and
            ' kc_username each receive a single space.
            vSql = vSql & " '" & Weight & "', '" & Temperature & "', '" & BloodAP & "', ' ', ' ', ' ', ' ', ' ', "
            vSql = vSql & " ' ', ' ', ' ' ) "

            Call My_EXECUTE(myCon, vSql, "")

            ' The eight digit placeholders spread the date over the pattern, e.g. 20050823 shows
            ' as "2005년 08월 23일".
            motherForm.lblInfoSub.Text = ConvChart & "-" & ConvUpso & " " & Format(Val(ConvJindalDate), "0000년 00월 00일")

            With motherForm.barSub
                ' CLng rounds halves to even, e.g. 3 of 8 rows gives 37.5 and shows 38.
                .Value = CLng((RowCount / AllCount) * 100)
                .Text = .Value & " %"
            End With

        Next

        Rs = Nothing

        Connection.Close()

        Connection = Nothing
        MsgBox("기초검사 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "가 나 다 정 보 (주)")

    End Sub

    '=============================================================================
    '주요증상 변환
    '=============================================================================
    Private Sub JuyoJungsangConv()

        Dim Connection As OleDb.OleDbConnection
        Dim Rs As DataTable

        Dim vSql As String
        Dim AllCount As Long
        Dim RowCount As Long

        Dim InsSql As String

        Dim OldJuyoJungsangPath As String

        Dim ConvChartOld As String
        Dim ConvChart As String

        Dim OldChart As String = ""
        Dim NewJuyoJungsang As String = ""

        ' History lines come from 과거력.mdb and are joined into one sjc text per patient.
        OldJuyoJungsangPath = Trim(txtDataDir.Text) & "\진료자료\과거력.mdb"

        mbLoad(Connection, OldJuyoJungsangPath)

        '바 초기화
        motherForm.barSub.Value = 0

        'DB선택
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        motherForm.lblInfoSub.Text = "주요증상 변환 중..."

        '진료자료에서 자료를 가져와서 변환
        vSql = " SELECT * FROM 과거력 "
        ' Sorting by old chart and sequence makes each patient's lines arrive together and in
        ' order, which the grouping below relies on.
        vSql = vSql & " ORDER BY 챠트번호 ASC, 순번 ASC "

        '수진자번호가 여러개 일수도 있음.....

        Rs = mbSelect(Connection, vSql)
        If Rs.Rows.Count <= 0 Then
            Rs = Nothing
            Connection.Close()
            Connection = Nothing
            Exit Sub
        End If

        AllCount = Rs.Rows.Count
        RowCount = 0

        For Each row As DataRow In Rs.Rows

            Application.DoEvents()
            RowCount = RowCount + 1

            '환자 고유번호 찾아서 설정
            ConvChartOld = Trim(row.Item("챠트번호") & "")
            ConvChart = ByungComChartSeek(ConvChartOld, "")
            ' A chart not yet in wj is skipped, so patients missing there do not share one new chart.
            If wjAutoSeek(ConvChart) = 0 Then Continue For

            ' Grouping follows the mapped chart only while rows are consecutive. When the chart
            ' changes, the text gathered for the previous chart is written as one sjc row. If a
            ' chart appears again after a different one, it starts fresh text, and its REPLACE
            ' overwrites the earlier row.
            If Trim(OldChart) <> Trim(ConvChart) Then
                '그전 환자
                If Trim(OldChart) <> "" Then
                    '주요증상색인 테이블에 추가
                    '이경우에는 REPLACE INTO를 사용해서 INSERT나 UPDATE를 결정한다.
                    InsSql = " REPLACE INTO sjc ( sjc_chart, sjc_jc ) VALUES ( "
                    InsSql = InsSql & " '" & MySqlHelper.EscapeString(OldChart) & "', '" & MySqlHelper.EscapeString(NewJuyoJungsang) & "' ) "

                    Call My_EXECUTE(myCon, InsSql, "")

                End If

                ' Clearing here keeps the next patient's text from starting with the previous
                ' patient's lines.
                NewJuyoJungsang = "" '2005.08.23

                OldChart = Trim(ConvChart)
            End If

            ' A patient's first line starts the text and later lines follow a line break, e.g. "A"
            ' then "B" gives "A" & vbNewLine & "B".
            If Trim(NewJuyoJungsang) = "" Then
                NewJuyoJungsang = Trim(row.Item("내용") & "")
            Else
                NewJuyoJungsang = NewJuyoJungsang & vbNewLine & Trim(row.Item("내용") & "")
            End If

            ' 2005.08.23
            motherForm.lblInfoSub.Text = ConvChart & "-" & NewJuyoJungsang

            '바 증가
            motherForm.Barsub.Value = CLng((RowCount / AllCount) * 100)

        Next

        '마지막 환자
        If Trim(OldChart) <> "" Then
            ' A group is written only when the next one begins, so the last group is written here.
            ' If every row was skipped, OldChart is still empty and nothing is written.
            InsSql = " REPLACE INTO sjc ( sjc_chart, sjc_jc ) VALUES ( "
            InsSql = InsSql & " '" & MySqlHelper.EscapeString(OldChart) & "', '" & MySqlHelper.EscapeString(NewJuyoJungsang) & "' ) "

            Call My_EXECUTE(myCon, InsSql, "")
        End If

        Rs = Nothing

        Connection.Close()

        Connection = Nothing
        MsgBox("주요증상 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "가 나 다 정 보 (주)")

    End Sub

    ''' <summary>
    ''' Joins ys with jk on the code and returns ys_yewe, or empty when its Val is zero. ys_sutakgu
    ''' and a remapped jk_bogasan are passed back through Sutakgu and Gu. An unknown code clears all
    ''' three.
    ''' </summary>
    Private Function yeweSeek(ByVal ysCode As String, ByRef Gu As String, ByRef Sutakgu As String) As String

        Dim vSql As String
        Dim Rs As DataTable

        vSql = " SELECT ys_sutakgu, ys_yewe, jk_bogasan FROM ys, jk "
        vSql = vSql & " WHERE ys_code = jk_code "
        vSql = vSql & " AND ys_code = '" & MySqlHelper.EscapeString(ysCode & "") & "' "
        ' When a code has several jk rows, the newest jk_ymd wins.
        vSql = vSql & " ORDER BY jk_ymd DESC "
        vSql = vSql & " LIMIT 1 "

        Rs = My_SELECT(myCon, vSql, WSREC.DBDir)

        If Rs.Rows.Count < 1 Then
            Gu = ""
            Sutakgu = ""

            yeweSeek = ""
        Else
            Sutakgu = Trim(Rs.Rows(0).Item("ys_Sutakgu") & "")

            Gu = Trim(Rs.Rows(0).Item("jk_bogasan") & "")
            ' jk_bogasan 3 becomes 2 and 4 becomes 3, while 5 and 6 stay the same. Any other
            ' value, blank included, leaves Gu empty.
            Select Case Trim(Gu)
                Case "3"
                    Gu = "2"
                Case "4"
                    Gu = "3"
                Case "5"
                    Gu = "5"
                Case "6"
                    Gu = "6"
                Case Else
                    Gu = ""
            End Select


            Dim vYewe As String = Trim(Rs.Rows(0).Item("ys_yewe") & "")
            If Val(vYewe) = 0 Then
                vYewe = ""
            End If
            yeweSeek = vYewe
        End If

        Rs = Nothing

    End Function

    '-------------------------------------------------------------------------------
    '용법변환 수행
    '-------------------------------------------------------------------------------
    Private Sub yongbupConv()

        Dim Rs As DataTable

        Dim vSql As String
        Dim AllCount As Long
        Dim RowCount As Long

        Dim BrRec As brRecord

        BrRec = New brRecord

        '바 초기화
        motherForm.barSub.Value = 0

        '메세지
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "br", True)

        '진료자료에서 자료를 가져와서 변환
        vSql = " SELECT * FROM symptomcode "
        ' This conversion reads symptomcode through the MySQL connection with "test" as the
        ' database argument, not from an Access file.
        vSql = vSql & " ORDER BY 필드2 ASC "

        '수진자번호가 여러개 일수도 있음.....

        Rs = My_SELECT(myCon, vSql, "test")
        ' Unlike the kc and sjc conversions, an empty source shows a message before returning.
        If Rs.Rows.Count < 1 Then
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "가 나 다 정 보 (주)")
            Rs = Nothing
            Exit Sub
        End If

        AllCount = Rs.Rows.Count
        RowCount = 0

        For Each row As DataRow In Rs.Rows

            Application.DoEvents()
            RowCount = RowCount + 1


            Dim 용법코드 As String = Trim(row.Item("필드2") & "")

            ' One brRecord is reused, and Initialize clears it for each source row.
            BrRec.Initialize()
            ' Each usage code yields two br entries with the same name and Toyak, e.g. code "12"
            ' gives "0412" and "1312".
            BrRec.Code = "04" & 용법코드
            BrRec.Myung = GetStr(Trim(row.Item("필드3") & ""), 0)
            BrRec.Toyak = "00000"

            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & 용법코드 & " 용법내용:" & BrRec.Myung

            brTableInsert(BrRec)

            ' Only Code changes between the two inserts, so the second entry repeats every other
            ' field.
            BrRec.Code = "13" & 용법코드
            brTableInsert(BrRec)

            With motherForm.barSub
                .Value = CLng((RowCount / AllCount) * 100)
                .Text = .Value & " %"
            End With

        Next

        Rs = Nothing

        MsgBox("용법변환이 완료되었습니다.!!", MsgBoxStyle.Information, "가 나 다 정 보 (주)")

    End Sub

    '---------------------------------------------------------
    '두리번호:욜훼수진자자료 등 변환수행
    '---------------------------------------------------------
    Private Sub ldrgConv()
    End Sub
    '---------------------------------------------------------
    'bs수진자 변환수행
    '---------------------------------------------------------
    Private Sub bsConv()


    End Sub

    ''' <summary>
    ''' Maps an old chart number to wj_chart by matching wj_xray and passes back the decrypted jumin
    ''' through ConvJumin. Callers here pass a literal "", so that value is discarded.
    ''' </summary>
    Private Function ByungComChartSeek(ByVal bChart As String, ByRef ConvJumin As String) As String

        Dim vSql As String
        Dim Rs As DataTable


        ' The extra select item is aliased wjjumin, the column read below.
        vSql = " SELECT *, " & Decryptsql("wj_jumin", "wjjumin") & " FROM wj "
        vSql = vSql & " WHERE wj_xray='" & MySqlHelper.EscapeString(bChart & "") & "' "

        Rs = My_SELECT(myCon, vSql, "")

        If Rs.Rows.Count > 0 Then
            ConvJumin = DecryptValue(Rs.Rows(0).Item("wjjumin"), "")
            ' If several wj rows share the same wj_xray, the first row returned is used.
            ByungComChartSeek = Rs.Rows(0).Item("wj_chart")

            Exit Function
        End If

        ' With no match, the number after the highest wj_chart is returned, e.g. 00001234 gives
        ' "00001235". Nothing is inserted into wj, so every unmatched chart gets that same number
        ' until wj changes.
        vSql = " SELECT IFNULL(MAX(wj_chart), 0) AS maxchart FROM wj "
        Rs = My_SELECT(myCon, vSql, "")

        ' IFNULL turns an empty wj into 0, so that case also yields "00000001", as do both
        ' fallback branches.
        If Rs.Rows.Count < 1 Then
            ByungComChartSeek = "00000001"
        Else
            If IsDBNull(Rs.Rows(0).Item("maxchart")) Then
                ByungComChartSeek = "00000001"
            Else
                ByungComChartSeek = Format(Val(Trim(Rs.Rows(0).Item("maxchart"))) + 1, "00000000")
            End If
        End If

    End Function


    Private Sub SutakConv()
        Dim Connection As OleDb.OleDbConnection
        Dim Rs As DataTable
        Dim OldSutakPath As String
        Dim vSql As String

        Dim AllCount As Integer
        Dim RowCount As Integer

        Dim dp_rec As dpRecord
        dp_rec = New dpRecord

        '------------------------------------------------------------------
        '수탁검사기관 변환
        '------------------------------------------------------------------

        OldSutakPath = Trim(txtDataDir.Text) & "\환경\공용환경.mdb"

        ' The outside test institution settings come from 공용환경.mdb in the 환경 subfolder.
        mbLoad(Connection, OldSutakPath)

        '바 초기화
        motherForm.barSub.Value = 0

        'DB선택
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "dp", True)

        vSql = " SELECT * FROM 검사기관설정 "
        ' Only settings that have an institution code are converted.
        vSql = vSql & " WHERE 위탁기관 <> '' "
        Rs = mbSelect(Connection, vSql)

        ' With no source rows, the method returns before the delete, so existing dp rows stay as
        ' they are.
        If Rs.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", MsgBoxStyle.Information, "가 나 다 정 보 (주)")
            Rs = Nothing
            Exit Sub
        End If

        '기존 변환되어 있는것 삭제
        vSql = " DELETE FROM dp "
        ' Group 01 rows other than code 00 are removed before inserting. A rerun therefore
        ' replaces the earlier conversion, and the 00 entry is kept.
        vSql = vSql & " WHERE dp_gubun = '01' "
        vSql = vSql & " AND dp_code <> '00' "
        Call My_EXECUTE(myCon, vSql, WSREC.DBDir)

        AllCount = Rs.Rows.Count
        RowCount = 0

        For Each row As DataRow In Rs.Rows
            Application.DoEvents()
            RowCount = RowCount + 1

            dp_rec.Initialize()
            dp_rec.Gubun = "01"
            ' The rank becomes a two digit code, e.g. 3 gives "03". A blank or non-numeric rank
            ' gives "00", the code the delete spares.
            dp_rec.Code = Format(Val(Trim(row.Item("위탁순위") & "")), "00")
            dp_rec.Yoyangkiho = Trim(row.Item("위탁기관") & "")
            ' Myung is the same fixed text for every row, whatever the source holds.
            dp_rec.Myung = "녹십자의료재단(광주)"
            '---2009.06.10(이후로는 이 코드 사용 않함, 이미 사용 중인항목은 쓸데는 있음)
            dp_rec.Chamgo = "00"
            ' dp_rec is reused, and Initialize at the top of each pass clears it.
            dpTableInsert(dp_rec)

            With motherForm.barSub
                .Value = CLng((RowCount / AllCount) * 100)
                .Text = .Value & " %"
            End With

        Next

        Rs = Nothing

        Connection.Close()

        Connection = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "가 나 다 정 보 (주)")
    End Sub


End Class
