' Runs the clinical-data conversion for one business over a chosen date range. The button handler
' checks the selection in selR, opens a SQL Server connection to the nix database and makes sure
' the shared tables exist. It then walks from the end month back to the start month. For each
' month, monthSelectRecordSetting fills a monthSelectRecord with the day range and the month,
' database and nix table names, creating missing month tables on myCon. When selR.jinryoDelete is
' set, jinryoDelete clears that month's rows before jinryoConvStart converts them and HistoryAdd
' records the run, while jnRecordSetting and nixGongsangSeek are small record and code helpers.
Option Strict Off
Option Explicit On

Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' 선택 월에 대한 변환자료 시작일자 종료일자 및 사용 테이블 설정
    ''' </summary>
    ''' <param name="msR">작업할 월에 대한 레코드</param>
    ''' <param name="Ym">작업할 월</param>
    ''' <param name="hanGubun">1(병원) 0(의원)</param>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, hanGubun As String) As Boolean
        ' Initialize resets the record before it is refilled, because the caller reuses the same
        ' msR variable on every pass of its month loop.
        msR.Initialize()
        msR.Ym = Ym
        '년월에 대한 시작일자와 종료일자 설정
        '선택년월과 선택시작년월이 같은 경우
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            ' There are three cases for the day range: the start month begins at selR.Symd, the
            ' end month stops at selR.Eymd, and any month between covers day 01 to the day from
            ' NalsuGaesan2. When start and end fall in one month, both bounds come from selR, e.g.
            ' Symd 20240305 and Eymd 20240320 give Fymd 20240305 and Lymd 20240320.
            msR.Fymd = selR.Symd
            '선택년월과 선택종료년월이 같은 경우
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                ' This is the start month but not the end month, so the range runs to the month's
                ' end, with the day taken from NalsuGaesan2(year, month) and appended to Ym.
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
            '선택년월과 선택종료년월이 같은 경우
        ElseIf Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
            ' This is the end month but not the start month, e.g. Ym 202403 with Eymd 20240310
            ' gives 20240301 to 20240310.
            msR.Fymd = Ym & "01"
            msR.Lymd = selR.Eymd
        Else
            msR.Fymd = Ym & "01"
            msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
        End If
        '테이블명 설정
        msR.jrTable = "jr" & Ym
        ' Month table names are a prefix plus yyyymm, e.g. Ym 202403 gives jr202403, jc202403 and
        ' so on through sy202403; jinryoDelete and the existence checks below use these names.
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym
        '데이터베이스명
        If Trim(hanGubun) = "1" Then
            ' hanGubun 1 selects the MisDir path with the hjinryo table group, and anything else
            ' selects the JinryoDir path with jinryo; both append selR.Saup, so each business gets
            ' its own database name.
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            msR.jinryoGu = "hjinryo"
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            msR.jinryoGu = "jinryo"
        End If
        '해당 테이블이 존재하지 않는 경우 생성
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jrTable, True)
        ' The existence checks must come after jinryoDbName and jinryoGu are set, since both are
        ' passed along with each table name.
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.syTable, True)

        'nix 년도
        msR.nixJDbName = "nix" & Microsoft.VisualBasic.Left(Ym, 4)
        ' Nix names use either the four-digit year or Mid(Ym, 3, 4), which is yymm, e.g. Ym 202403
        ' gives list2024 and ch_head2024 but ch_slip2403 and ps_head2403.
        msR.nixLstTbl = "list" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixChHedTbl = "ch_head" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixChLicTbl = "ch_license" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixChMemTbl = "ch_slipmemo" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixChSlpTbl = "ch_slip" & Mid(Ym, 3, 4)
        msR.nixChDisTbl = "ch_dis" & Mid(Ym, 3, 4)
        msR.nixChDdyTbl = "ch_disday" & Mid(Ym, 3, 4)
        msR.nixChPreTbl = "ch_present" & Mid(Ym, 3, 4)
        msR.nixPsMemTbl = "ps_slipmemo" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.nixPsHedTbl = "ps_head" & Mid(Ym, 3, 4)
        msR.nixPsSlpTbl = "ps_slip" & Mid(Ym, 3, 4)
        msR.nixLabEtcTbl = "labetc" & Microsoft.VisualBasic.Left(Ym, 4)

        ' The function always returns True, so the caller's If on this result never skips a month.
        Return True
    End Function
    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click
        Dim Ym As String
        Dim Year As Integer, myMonth As Integer, allMonth As Integer, workMonth As Integer
        Dim msR As New monthSelectRecord
        Dim sCn As SqlClient.SqlConnection = Nothing

        ' The main progress bar and status label are reset before selectRecordSetting loads the
        ' form's choices into selR.
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        selectRecordSetting()
        '업체 설정
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            Exit Sub
        End If
        ' Symd and Eymd are yyyymmdd strings, so a plain string comparison orders them as dates.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            Exit Sub
        End If

        ' This SQL Server connection to nix is the source handed to jinryoConvStart, while the
        ' table checks and deletes go through myCon.
        If Not SQLConnection(sCn, selR.Server, "nix", selR.ID, selR.Password) Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If
        '접수명단
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        '접수취소명단
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        '수납내역
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        '수납취소내역
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        '보류내역
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        '보류취소내역
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        '청구명단
        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        '업체명단
        TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        '처방등록자명단
        TableExist(myCon, "", WSREC.DBDir, "seplist", True)
        '예비오더
        TableExist(myCon, "", WSREC.DBDir, "ns", True)
        '예비오더로그
        TableExist(myCon, "", WSREC.DBDir, "nslogs", True)
        '바이탈사인
        TableExist(myCon, "", WSREC.DBDir, "vs", True)
        '바이탈사인로그
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)
        '간호기록
        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)
        '화면설정
        TableExist(myCon, "", WSREC.DBDir, "input", True)
        '약수가
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)

        ' Buttons are disabled before the Try, so the Finally block re-enables them even when a
        ' month throws.
        buttonEnabled(False)
        Try
        '분석 년월 수
        allMonth = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        ' allMonth above counts calendar months inclusively, e.g. 20240115 and 20240310 become
        ' 2024-01-15 and 2024-03-10, DateDiff gives 2 and allMonth is 3. workMonth counts the
        ' months done, for the progress bar.
        workMonth = 0
        '******************************************************************************************************************
        '년월별 변환
        '******************************************************************************************************************
        Ym = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        ' The loop walks backward from the end month. Equal-width yyyymm strings compare like
        ' numbers, so it stops once Ym drops below the start month.
        Do While Trim(Ym) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' DoEvents lets the form repaint the progress text during the long loop.
            Application.DoEvents()
            Year = Val(Microsoft.VisualBasic.Left(Ym, 4))
            myMonth = Val(Mid(Ym, 5, 2))
            If monthSelectRecordSetting(msR, Ym, selR.hanGubun) Then
                workMonth = workMonth + 1
                motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 데이터변환..."
                '진료자료 삭제
                If selR.jinryoDelete Then
                    ' Deleting first leaves the month's range for this business empty when
                    ' jinryoConvStart writes into it.
                    jinryoDelete(msR, selR.Weibgu)
                End If

                '진료자료 변환 함수
                If jinryoConvStart(sCn, msR, selR.Weibgu, False) Then
                    '업체별 작업 내역 작성-----------------------------------------------------------------------
                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)

                End If

                ' msR is cleared after each month, and monthSelectRecordSetting calls Initialize
                ' on it again at the top of the next pass.
                msR = Nothing
            End If

            With motherForm.barMain
                ' This is the share of months finished, e.g. 1 of 3 gives 33.33, which CLng rounds
                ' to 33.
                .Value = CLng(workMonth / allMonth * 100)
                .Text = .Value & " %"
            End With

            myMonth = myMonth - 1
            ' Month 0 wraps to December of the previous year, e.g. 202401 becomes 202312, which
            ' ends the loop when 202401 is the start month.
            If myMonth < 1 Then
                Year = Year - 1
                myMonth = 12
            End If
            Ym = Format(Year, "0000") & Format(myMonth, "00")
        Loop
        Finally
        ' This runs whether the loop finishes or throws, restoring the buttons and closing the nix
        ' connection.
        buttonEnabled(True)
        sCn.Close()
        sCn = Nothing
        End Try
        MsgBox("진료자료 변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub
    ''' <summary>
    ''' Removes one business's earlier rows for the month from each converted table, limited to Fymd
    ''' through Lymd wherever the table is filtered by a ymd column.
    ''' </summary>
    Private Sub jinryoDelete(msR As monthSelectRecord, ByVal Weibgu As String)
        Dim sql As String
        ' The business code, Weibgu and the date bounds are escaped with MySqlHelper.EscapeString
        ' before being quoted into the SQL text; table names are concatenated as given.
        Dim saupCode As String = MySqlHelper.EscapeString(If(selR.Saup, ""))
        Weibgu = MySqlHelper.EscapeString(If(Weibgu, ""))
        msR.Fymd = MySqlHelper.EscapeString(If(msR.Fymd, ""))
        msR.Lymd = MySqlHelper.EscapeString(If(msR.Lymd, ""))
        '진료접수
        sql = " DELETE FROM " & msR.jrTable & " "
        sql = sql & " WHERE jr_saup = '" & saupCode & "' "
        ' Weibgu 0 adds no weibgu condition, so rows with any Weibgu value for the business are
        ' deleted.
        If Trim(Weibgu) <> "0" Then sql = sql & " AND jr_weibgu = '" & Weibgu & "' "
        sql = sql & " AND jr_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND jr_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sql, msR.jinryoDbName)
        '처방전
        sql = " DELETE FROM " & msR.jcTable & " "
        sql = sql & " WHERE jc_saup = '" & saupCode & "' "
        If Trim(Weibgu) <> "0" Then sql = sql & " AND jc_weibgu = '" & Weibgu & "' "
        sql = sql & " AND jc_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND jc_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sql, msR.jinryoDbName)
        '수납명단
        sql = " DELETE FROM " & msR.jnTable & " "
        ' The jn table is filtered only by business and Weibgu, with no date range, so every
        ' matching row in that month table goes.
        sql = sql & " WHERE jn_saup = '" & saupCode & "' "
        If Trim(Weibgu) <> "0" Then sql = sql & " AND jn_weibgu = '" & Weibgu & "' "
        My_EXECUTE(myCon, sql, msR.jinryoDbName)
        '수납내역
        sql = " DELETE FROM " & msR.jsTable & " "
        sql = sql & " WHERE js_saup = '" & saupCode & "' "
        If Trim(Weibgu) <> "0" Then sql = sql & " AND js_weibgu = '" & Weibgu & "' "
        sql = sql & " AND js_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND js_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sql, msR.jinryoDbName)
        '수납약제
        sql = " DELETE FROM " & msR.jyTable & " "
        sql = sql & " WHERE jy_saup = '" & saupCode & "' "
        If Trim(Weibgu) <> "0" Then sql = sql & " AND jy_weibgu = '" & Weibgu & "' "
        sql = sql & " AND jy_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND jy_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sql, msR.jinryoDbName)
        '보류
        sql = " DELETE FROM " & msR.kbTable & " "
        sql = sql & " WHERE kb_saup = '" & saupCode & "' "
        If Trim(Weibgu) <> "0" Then sql = sql & " AND kb_weibgu = '" & Weibgu & "' "
        sql = sql & " AND kb_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND kb_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sql, msR.jinryoDbName)
        '수술
        sql = " DELETE FROM " & msR.syTable & " "
        sql = sql & " WHERE sy_saup = '" & saupCode & "' "
        If Trim(Weibgu) <> "0" Then sql = sql & " AND sy_weibgu = '" & Weibgu & "' "
        sql = sql & " AND sy_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND sy_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sql, msR.jinryoDbName)

        ' ns and vs sit in the shared DBDir database. They are skipped when Weibgu is 2 and
        ' otherwise deleted by business and date alone, with no weibgu filter.
        If Trim(Weibgu) <> "2" Then
            '예비오더
            sql = " DELETE FROM ns "
            sql = sql & " WHERE ns_saup = '" & saupCode & "' "
            sql = sql & " AND ns_ymd >= '" & msR.Fymd & "' "
            sql = sql & " AND ns_ymd <= '" & msR.Lymd & "' "
            My_EXECUTE(myCon, sql, WSREC.DBDir)
            '바이탈사인
            sql = " DELETE FROM vs "
            sql = sql & " WHERE vs_saup = '" & saupCode & "' "
            sql = sql & " AND vs_ymd >= '" & msR.Fymd & "' "
            sql = sql & " AND vs_ymd <= '" & msR.Lymd & "' "
            My_EXECUTE(myCon, sql, WSREC.DBDir)
        End If
        '간호기록
        sql = " DELETE FROM progressnote "
        ' progressnote also lives in DBDir but, unlike ns and vs, keeps the weibgu filter and is
        ' cleared for every Weibgu value.
        sql = sql & " WHERE prog_saup = '" & saupCode & "' "
        If Trim(Weibgu) <> "0" Then sql = sql & " AND prog_weibgu = '" & Weibgu & "' "
        sql = sql & " AND prog_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND prog_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sql, WSREC.DBDir)

    End Sub
    ''' <summary>
    ''' Builds a new jnRecord from a jrRecord by copying the fourteen listed fields; every other
    ''' field keeps the value Initialize gave it.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As jrRecord) As jnRecord
        Dim jnR As New jnRecord
        With jnR
            .Initialize()

            .Saup = jrR.Saup
            .Weibgu = jrR.Weibgu
            .Chart = jrR.Chart
            .Yuhyung = jrR.Yuhyung
            .Jinchal = jrR.Jinchal
            .SaupKiho = jrR.SaupKiho
            .Suname = jrR.Suname
            .Jumin = jrR.Jumin
            .Jungno = jrR.Jungno
            .Piboname = jrR.Piboname
            .Jongbl = jrR.Jongbl
            .Gongje = jrR.Gongje
            .Gongsang = jrR.Gongsang
            .Username = jrR.Username
        End With
        Return jnR
    End Function
    ''' <summary>
    ''' Maps codes 1 to 6 onto one-character codes, e.g. 3 gives C. Case 1 assigns the number 4,
    ''' which Option Strict Off returns as the string "4". Any other value, such as 0 or 9, returns
    ''' oGongsang unchanged.
    ''' </summary>
    Private Function nixGongsangSeek(ByVal nxGongsang As Integer, ByVal oGongsang As String) As String
        Select Case nxGongsang
            Case 1
                nixGongsangSeek = 4
            Case 2
                nixGongsangSeek = "H"
            Case 3
                nixGongsangSeek = "C"
            Case 4
                nixGongsangSeek = "E"
            Case 5
                nixGongsangSeek = "F"
            Case 6
                nixGongsangSeek = "G"
            Case Else
                nixGongsangSeek = oGongsang
        End Select
    End Function
End Class
