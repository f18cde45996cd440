' Converts data read over a SQL Server connection into local tables: nursing memo bundles become
' code records and group entries, and treatment data is converted one month at a time. The click
' handler checks the selection held in selR and opens the source connection. It then walks the
' months from the end date back to the start date. For each month, monthSelectRecordSetting fills
' msR with the month's date range and month-suffixed table names, and the conversion helpers read
' msR. injukUpdate pushes one visit's dates and insurance fields into wj, sw and bh. Progress is
' reported through motherForm's bars and labels.
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    '간호묶음 변환
    Private Sub nurseMemoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim mySql As String
        Dim mySqlRows As DataTable

        ' Holds the last detail code seen, so a group base is added once per run of equal codes;
        ' this only works because the detail query sorts by detail_code.
        Dim mPrevDetailCode As String
        Dim mCount As Integer
        Dim mMax As Integer
        ' One record is reused for every row; Initialize runs before each fill so values from the
        ' previous row never carry over.
        Dim ccR As New modOtherStructure.ccRecord

        ' Counts header rows to build their codes, e.g. the third row gets NR0003; the "0000"
        ' format only pads, so a count past 9999 gives five digits.
        Dim mySeq As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "cc", True) '코드정보테이블
        TableExist(myCon, "", WSREC.DBDir, "groupbase", True) '코드그룹정보테이블

        ' First pass: each header row becomes a Gubun 07 record, and the source code is kept in
        ' Etc1.
        mySql = " SELECT * FROM rec_nursesmemo "
        mySql += " ORDER BY code ASC "
        mySqlRows = MSSQL_SELECT(msCon, mySql, "")
        ' With zero rows the loop is skipped, so the progress division never runs with mMax at
        ' zero.
        If mySqlRows.Rows.Count > 0 Then
            mMax = mySqlRows.Rows.Count
            mCount = 0
            For Each mySqlRow As DataRow In mySqlRows.Rows
                Application.DoEvents()
                mCount += 1

                mySeq += 1
                ccR.Initialize()
                ccR.Gubun = "07"
                ccR.Code = "NR" & Format(mySeq, "0000")
                ccR.Bunryu = ""
                ccR.Myung = GetStr(Trim(mySqlRow("nmemo") & ""), 0)
                ccR.Jinchal = "00"
                ccR.Username = ""
                ccR.Etc1 = GetStr(Trim(mySqlRow("code") & ""), 0)
                ccR.Etc2 = ""
                ccR.Etc3 = ""
                ccR.Etc4 = ""
                ccR.Etc5 = ""
                motherForm.lblInfoSub.Text = "간호묶음 변환 (" & mCount & "/" & mMax & ") "
                ccTableInsert(ccR)

                With motherForm.barSub
                    ' Percent done, rounded by CLng to the nearest even on a tie; e.g. row 3 of 8
                    ' is 37.5, giving 38.
                    .Value = CLng(mCount / mMax * 100)
                    .Text = .Value & " %"
                End With
            Next
        End If
        mySqlRows = Nothing

        mPrevDetailCode = ""
        ' Second pass: detail rows arrive grouped by detail_code and ordered by detail_seq inside
        ' each group.
        mySql = " SELECT * FROM rec_nursesmemo_detail "
        mySql += " ORDER BY detail_code ASC, detail_seq ASC "
        mySqlRows = MSSQL_SELECT(msCon, mySql, "")
        If mySqlRows.Rows.Count > 0 Then
            mMax = mySqlRows.Rows.Count
            mCount = 0
            For Each mySqlRow As DataRow In mySqlRows.Rows
                Application.DoEvents()
                mCount += 1

                Dim mDetailCode As String = GetStr(Trim(mySqlRow("detail_code") & ""), 0)

                ' A new group base starts whenever the code changes; rows with codes A, A, B cause
                ' two groupBaseAdd calls.
                If Trim(mPrevDetailCode) <> Trim(mDetailCode) Then
                    groupBaseAdd("07", "00", "0", mDetailCode, mDetailCode, "", "", "", "")
                    mPrevDetailCode = mDetailCode
                End If

                ' Unlike the first pass, the NT code number comes from the source detail_seq, so
                ' CInt needs a numeric, non-null value there.
                mySeq = CInt(mySqlRow("detail_seq"))
                ccR.Initialize()
                ccR.Gubun = "07"
                ccR.Code = "NT" & Format(mySeq, "0000")
                ' Bunryu ties the detail record to the group base created above for the same code.
                ccR.Bunryu = mDetailCode
                ccR.Myung = GetStr(Trim(mySqlRow("detail_memo") & ""), 0)
                ccR.Jinchal = "00"
                ccR.Username = ""
                ccR.Etc1 = ""
                ccR.Etc2 = ""
                ccR.Etc3 = ""
                ccR.Etc4 = ""
                ccR.Etc5 = ""
                motherForm.lblInfoSub.Text = "간호묶음 변환 (" & mCount & "/" & mMax & ") "
                ' A row is dropped only when both its detail code and its memo are blank.
                If Trim(mDetailCode) <> "" OrElse Trim(ccR.Myung) <> "" Then ccTableInsert(ccR)

                With motherForm.barSub
                    .Value = CLng(mCount / mMax * 100)
                    .Text = .Value & " %"
                End With
            Next
        End If
        mySqlRows = Nothing

        MsgBox("간호묶음 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub

    Private Sub injukUpdate(ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        ' Any failing statement below is skipped and the next one still runs, so some updates may
        ' apply while others fail.
        On Error Resume Next

        Dim SqlStr As String

        ' Moves the first visit date earlier: it is replaced when it holds 19990101 or a later
        ' date, e.g. 20240310 becomes 20240305 for a visit on 20240305.
        SqlStr = " UPDATE wj SET "
        SqlStr += " wj_fymd = '" & escapeSqlLiteral(jrR.Ymd) & "' "
        SqlStr += " WHERE wj_chart = '" & escapeSqlLiteral(jrR.Chart) & "' "
        SqlStr += " AND ( wj_fymd = '19990101' OR wj_fymd > '" & escapeSqlLiteral(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

        ' Pushes the last visit date forward when it is blank or earlier; these text comparisons
        ' rely on fixed-width yyyyMMdd strings.
        SqlStr = " UPDATE wj SET "
        SqlStr += " wj_lymd = '" & escapeSqlLiteral(jrR.Ymd) & "' "
        SqlStr += " WHERE wj_chart = '" & escapeSqlLiteral(jrR.Chart) & "' "
        SqlStr += " AND ( wj_lymd < '" & escapeSqlLiteral(jrR.Ymd) & "' OR wj_lymd = '') "
        My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

        ' Subject and treatment type follow only the latest visit; after the previous update, the
        ' rows matched here are those whose last date is blank or not past this visit.
        SqlStr = " UPDATE wj SET "
        SqlStr += " wj_jinchal = '" & escapeSqlLiteral(jrR.Jinchal) & "', "
        SqlStr += " wj_kwamok = '" & escapeSqlLiteral(jrR.Kwamok) & "', "
        SqlStr += " wj_lymd = '" & escapeSqlLiteral(jrR.Ymd) & "' "
        SqlStr += " WHERE wj_chart = '" & escapeSqlLiteral(jrR.Chart) & "' "
        SqlStr += " AND ( wj_lymd = '' OR wj_lymd <= '" & escapeSqlLiteral(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

        ' Insurance type, class and insured name in sw follow the same latest-visit rule as the
        ' update above.
        SqlStr = " UPDATE sw SET "
        SqlStr += " bh_yuhyung = '" & escapeSqlLiteral(jrR.Yuhyung) & "', "
        SqlStr += " bh_jongbl = '" & escapeSqlLiteral(jrR.Jongbl) & "', "
        SqlStr += " bh_piboname = '" & escapeSqlLiteral(jrR.Piboname) & "', "
        SqlStr += " wj_lymd = '" & escapeSqlLiteral(jrR.Ymd) & "' "
        SqlStr += " WHERE wj_chart = '" & escapeSqlLiteral(jrR.Chart) & "' "
        SqlStr += " AND ( wj_lymd <= '" & escapeSqlLiteral(jrR.Ymd) & "' OR wj_lymd = '' ) "
        My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

        ' For the chart's entries of this insurance type, bh_chymd moves back to this visit when
        ' it is later or holds 19990101.
        SqlStr = " UPDATE bh SET "
        SqlStr += " bh_chymd = '" & escapeSqlLiteral(jrR.Ymd) & "' "
        SqlStr += " WHERE bh_chart = '" & escapeSqlLiteral(jrR.Chart) & "' "
        SqlStr += " AND bh_yuhyung = '" & escapeSqlLiteral(jrR.Yuhyung) & "' "
        SqlStr += " AND ( bh_chymd > '" & escapeSqlLiteral(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

        On Error GoTo 0
    End Sub

    Private Function escapeSqlLiteral(ByVal value As String) As String
        ' Backslashes are doubled first, then single quotes; e.g. O'Neil becomes O''Neil and a\b
        ' becomes a\\b.
        Return Replace(Replace(value, "\", "\\"), "'", "''")
    End Function

    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, ByVal hanGubun As String) As Boolean
        msR.Initialize()
        msR.Ym = Ym
        ' Only the month containing the start date begins on Symd, and only the month containing
        ' the end date stops at Eymd. With Symd 20240115 and Eymd 20240320, 202401 runs from
        ' 20240115, 202403 runs 20240301 to 20240320, and 202402 starts at 20240201. Months not
        ' ending on Eymd end with Ym followed by NalsuGaesan2(year, month).
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                msR.Lymd = Ym & NalsuGaesan2(CInt(Val(Microsoft.VisualBasic.Left(Ym, 4))), CInt(Val(Mid(Ym, 5, 2))))
            End If
        ElseIf Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
            msR.Fymd = Ym & "01"
            msR.Lymd = selR.Eymd
        Else
            msR.Fymd = Ym + "01"
            msR.Lymd = Ym & NalsuGaesan2(CInt(Val(Microsoft.VisualBasic.Left(Ym, 4))), CInt(Val(Mid(Ym, 5, 2))))
        End If

        ' The per-month tables carry the month as a suffix, e.g. jr202402.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym

        ' A hanGubun of "1" selects the MisDir database and the hjinryo group; any other value
        ' selects JinryoDir and jinryo. The database name is the directory followed by Saup.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            msR.jinryoGu = "hjinryo"
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            msR.jinryoGu = "jinryo"
        End If

        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, msR.syTable, True)


        ' The mdh table names are fixed and do not vary with the month.
        msR.mdhTTable = "mdh_treatment"
        msR.mdhDTable = "mdh_disease"
        msR.mdhPTable = "mdh_prescribe"
        msR.mdhPOTable = "mdh_prescribeout"
        msR.mdhBTable = "mdh_balgup"
        msR.mdhITable = "mdh_imbec"

        ' Every path returns True, so the caller's month branch is always taken.
        Return True
    End Function

    ''' <summary>
    ''' 진료자료 변환 Click Event
    ''' </summary>
    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click
        Dim tYm As String
        Dim tY As Integer
        Dim tM As Integer
        Dim tCount As Integer
        Dim tMonths As Integer

        Dim msR As New monthSelectRecord

        Dim msCon As SqlClient.SqlConnection = Nothing

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""
        ' Fills selR, which every check and loop below reads.
        selectRecordSetting()

        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            Exit Sub
        End If

        ' Plain string comparison, which is correct only for same-width yyyyMMdd dates.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            Exit Sub
        End If

        ' Failing here returns before any table is touched or any button is disabled.
        If SQLConnection(msCon, selR.Server, "kcomdb1", selR.ID, selR.Password) = False Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        TableExist(myCon, "", WSREC.DBDir, "it", True) '마스터 파일

        TableExist(myCon, "", WSREC.DBDir, "ich", True) '진료파일
        TableExist(myCon, "", WSREC.DBDir, "itlog", True) '마스터 파일 로그
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True) '진료 파일 로그


        TableExist(myCon, "", WSREC.DBDir, "bsh", True) '보험기본 파일
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True) '보험기본 파일 로그

        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True) '장기요양 DRG
        TableExist(myCon, "", WSREC.DBDir, "pnelist", True) '처방입력타입
        TableExist(myCon, "", WSREC.DBDir, "seplist", True) '세부인정타입

        TableExist(myCon, "", WSREC.DBDir, "ns", True) '간호용어 분류
        TableExist(myCon, "", WSREC.DBDir, "nslogs", True) '간호용어 코드
        TableExist(myCon, "", WSREC.DBDir, "vs", True)   'V/S 체크
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)   'V/S 체크 로그
        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)   '간호일지
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)

        ' The Finally block below re-enables the buttons and closes msCon even when a conversion
        ' throws. The exception then still propagates, so the completion message is not shown.
        buttonEnabled(False)
        Try

        ' Inclusive month count for progress, e.g. 20231115 to 20240210 differs by 3 calendar
        ' months, giving 4.
        tMonths = CInt(DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1)
        tCount = 0
        ' The loop runs backwards from the end month to the start month.
        tYm = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        Do While Trim(tYm) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            Application.DoEvents()
            tY = CInt(Val(Microsoft.VisualBasic.Left(tYm, 4)))
            tM = CInt(Val(Mid(tYm, 5, 2)))

            If monthSelectRecordSetting(msR, tYm, selR.hanGubun) Then
                tCount += 1
                motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 데이터변환..."
                ' When deletion is selected, the month's existing data is cleared before it is
                ' converted again.
                If selR.jinryoDelete Then jinryoDelete(msR, selR.Weibgu)
                ' History is recorded only when the month's conversion reports success.
                If jinryoConvStart(msCon, msR, selR.Weibgu, False) Then
                    HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                End If
                ' DRG and detailed-approval data are built only when hosGubun is "2", the month is
                ' 200801 or later, Weibgu is not "2" and onlyJinryo is off. Months before 201911
                ' use LDRGListConv; later months use LDRGListConv090.
                If selR.hosGubun = "2" And Microsoft.VisualBasic.Left(msR.Ym, 6) >= "200801" And Trim(selR.Weibgu) <> "2" And selR.onlyJinryo = False Then
                    '요양병원 : 장기요양DRG 자료, 세부인정 자료 구축

                    If Trim(msR.Ym) < "201911" Then
                        LDRGListConv(msCon, selR.Saup, msR.Ym)
                    Else
                        LDRGListConv090(msCon, selR.Saup, msR.Ym)
                    End If
                    specifyLIstConv(msCon, selR.Saup, msR.Ym)

                End If
                msR = Nothing


            End If

            With motherForm.barMain
                ' Main progress, e.g. the 2nd of 4 months gives 50.
                .Value = CLng(tCount / tMonths * 100)
                .Text = .Value & " %"
            End With

            ' Steps back one month, wrapping the year, so 202401 becomes 202312 and the loop ends
            ' once it passes the start month.
            tM -= 1
            If tM < 1 Then
                tY -= 1
                tM = 12
            End If
            tYm = Format(tY, "0000") & Format(tM, "00")

        Loop

        Finally
        buttonEnabled(True)

        msCon.Close()
        msCon = Nothing
        End Try

        MsgBox("진료자료 변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")

    End Sub


End Class
