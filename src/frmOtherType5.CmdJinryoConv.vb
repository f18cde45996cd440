' Converts visit records month by month from a SQL Server source into per-month tables of a target
' database, started by the cmdJinryoConv button. The click handler checks the selection held in
' selR, opens the source connection and creates any missing shared tables. It then walks the
' months from the end date back to the start date. For each month, monthSelectRecordSetting fills
' a monthSelectRecord with the date window, the monthly table names and the target database, which
' jinryoDelete, jinryoConvStart and HistoryAdd then share. The other helpers map a jrRecord onto
' wj, sw, bh and jn data, or count characters in a string.
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherStructure
Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Turns Nothing into an empty string and escapes other values with MySqlHelper.EscapeString,
    ''' so they can be placed inside the single-quoted literals that every query below builds.
    ''' </summary>
    Private Function sqlText(value As String) As String
        If value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(value)
    End Function

    ''' <summary>
    ''' Fills msR for one six-digit year-month string, clipping its date window to the selected
    ''' range in selR. It also ensures that month's seven tables exist in the target database before
    ''' anyone deletes from or writes to them.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, Ym As String, hanGubun As String) As Boolean
        msR.Initialize()
        msR.Ym = Ym
        ' Example: with Symd 20240115 and Eymd 20240310, month 202401 gets Fymd 20240115, month
        ' 202402 gets Fymd 20240201, and month 202403 gets Fymd 20240301 with Lymd 20240310.
        ' Months other than the Eymd month take Lymd as Ym followed by NalsuGaesan2's result for
        ' that year and month.
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        Else
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Fymd = Ym & "01"
                msR.Lymd = selR.Eymd
            Else
                msR.Fymd = Ym & "01"
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        End If
        ' Each table name is a fixed prefix plus Ym, so 202403 gives jr202403, jc202403 and so on.
        ' jinryoDelete and HistoryAdd read these names from msR.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym
        Dim pDB = ""
        ' A hanGubun of "1" targets MisDir with the "hjinryo" kind. Any other value targets
        ' JinryoDir with "jinryo". In both cases the business code in selR.Saup is appended to
        ' form the database name.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            pDB = "hjinryo"
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            pDB = "jinryo"
        End If
        TableExist(myCon, pDB, msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, pDB, msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, pDB, msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, pDB, msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, pDB, msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, pDB, msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, pDB, msR.jinryoDbName, msR.syTable, True)
        Return True
    End Function

    ''' <summary>
    ''' Runs the whole conversion: it validates the selection, prepares the tables, converts each
    ''' month from newest to oldest, updates the progress bar and closes the source connection at
    ''' the end.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click
        Dim yy, mm As Integer
        Dim YM As String

        Dim milcnt As Integer
        Dim readcnt As Integer
        Dim msR As New monthSelectRecord
        Dim ms As SqlClient.SqlConnection = Nothing
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        selectRecordSetting()
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "한 빛 시 스 템")
            Exit Sub
        End If

        ' Both dates are compared as yyyymmdd strings, which orders them correctly only while both
        ' keep that fixed eight-digit form.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "한 빛 시 스 템")
            Exit Sub
        End If

        ' Returning here happens before the buttons are disabled, so a failed connection leaves
        ' the form usable.
        If SQLConnection(ms, selR.Server, selR.Database, selR.ID, selR.Password) = False Then Exit Sub

        ' The shared tables live in WSREC.DBDir rather than in the per-month database, and are
        ' checked once per run instead of once per month.
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        TableExist(myCon, "", WSREC.DBDir, "nmessage2", True)
        TableExist(myCon, "", WSREC.DBDir, "nmessage4", True)
        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)
        TableExist(myCon, "", WSREC.DBDir, "ns", True)
        TableExist(myCon, "", WSREC.DBDir, "nslogs", True)
        TableExist(myCon, "", WSREC.DBDir, "vs", True)
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)

        Call buttonEnabled(False)

        ' milcnt is the number of months the loop will visit. Example: 20240115 to 20240310
        ' formats to 2024-01-15 and 2024-03-10; DateDiff gives 2, so milcnt is 3.
        milcnt = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        readcnt = 0

        ' The loop starts at the month of the end date and steps backwards until it passes the
        ' month of the start date.
        YM = Microsoft.VisualBasic.Left(selR.Eymd, 6)

        ' Comparing six-digit year-month strings as text matches their numeric order, because
        ' every YM is built with zero-padded four- and two-digit parts.
        While Trim(YM) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' DoEvents lets the form repaint the progress labels between months, since the loop
            ' runs on the UI thread.
            System.Windows.Forms.Application.DoEvents()
            yy = Val(Microsoft.VisualBasic.Left(YM, 4))
            mm = Val(Mid(YM, 5, 2))
            If monthSelectRecordSetting(msR, YM, selR.hanGubun) = True Then
                readcnt += 1
            Else
                GoTo MoveNext1
            End If

            ' A Weibgu of "0" runs both the "1" pass and the "2" pass. A value of "1" or "2" runs
            ' only the matching pass.
            If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방입원 데이터변환..."
                ' Deleting happens before jinryoConvStart, so the selected month's rows for this
                ' Weibgu are cleared and then rewritten rather than added a second time.
                If selR.jinryoDelete = True Then Call jinryoDelete(msR, "1")
                If jinryoConvStart(ms, msR, "1") = True Then
                    If Trim(selR.Weibgu) <> "0" Then
                        HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                    End If
                End If

            End If

            If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방외래 데이터변환..."
                If selR.jinryoDelete = True Then Call jinryoDelete(msR, "2")
                If jinryoConvStart(ms, msR, "2") = True Then
                    If Trim(selR.Weibgu) <> "0" Then
                        HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                    End If

                End If
            End If
            ' When Weibgu is "0", HistoryAdd runs once per month after both passes, whether or not
            ' either conversion returned True. For "1" or "2" it runs only after a successful
            ' conversion.
            If Trim(selR.Weibgu) = "0" Then
                HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
            End If
            ' A fresh record per month keeps the previous month's window and table names from
            ' leaking into the next iteration.
            msR = New monthSelectRecord
MoveNext1:

            ' Progress is months done over months planned. Example: after the first of 3 months,
            ' 1/3*100 rounds to 33.
            motherForm.barMain.Value = CLng((readcnt / milcnt) * 100)
            motherForm.barMain.Text = motherForm.barMain.Value & " %"

            ' Stepping back from January wraps to December of the year before, so 202401 becomes
            ' 202312.
            mm = mm - 1
            If mm < 1 Then
                yy = yy - 1
                mm = 12
            End If
            YM = Format(yy, "0000") & Format(mm, "00")
        End While
        Call buttonEnabled(True)
        ms.Close()
        ms = Nothing

        MsgBox("진료자료변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "한 빛 시 스 템")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Removes rows for the selected business and the given Weibgu from all seven tables named in
    ''' msR, using the shared myCon connection against msR.jinryoDbName.
    ''' </summary>
    Private Sub jinryoDelete(msR As monthSelectRecord, Weibgu As String)
        Dim sSql = " DELETE FROM " & msR.jrTable & " "
        sSql = sSql & " WHERE jr_saup = '" & sqlText(selR.Saup) & "' "
        sSql = sSql & " AND jr_weibgu = '" & sqlText(Weibgu) & "' "
        sSql = sSql & " AND jr_ymd >= '" & sqlText(msR.Fymd) & "' "
        sSql = sSql & " AND jr_ymd <= '" & sqlText(msR.Lymd) & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)

        sSql = " DELETE FROM " & msR.jcTable & " "
        sSql = sSql & " WHERE jc_saup = '" & sqlText(selR.Saup) & "' "
        sSql = sSql & " AND jc_weibgu = '" & sqlText(Weibgu) & "' "
        sSql = sSql & " AND jc_ymd >= '" & sqlText(msR.Fymd) & "' "
        sSql = sSql & " AND jc_ymd <= '" & sqlText(msR.Lymd) & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)

        ' The jn table is filtered only by business and Weibgu, with no date bounds. Every
        ' matching row in that month's jn table is removed, even when Fymd or Lymd clip the month.
        sSql = " DELETE FROM " & msR.jnTable & " "
        sSql = sSql & " WHERE jn_saup = '" & sqlText(selR.Saup) & "' "
        sSql = sSql & " AND jn_weibgu = '" & sqlText(Weibgu) & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)

        sSql = " DELETE FROM " & msR.jsTable & " "
        sSql = sSql & " WHERE js_saup = '" & sqlText(selR.Saup) & "' "
        sSql = sSql & " AND js_weibgu = '" & sqlText(Weibgu) & "' "
        sSql = sSql & " AND js_ymd >= '" & sqlText(msR.Fymd) & "' "
        sSql = sSql & " AND js_ymd <= '" & sqlText(msR.Lymd) & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)

        sSql = " DELETE FROM " & msR.jyTable & " "
        sSql = sSql & " WHERE jy_saup = '" & sqlText(selR.Saup) & "' "
        sSql = sSql & " AND jy_weibgu = '" & sqlText(Weibgu) & "' "
        sSql = sSql & " AND jy_ymd >= '" & sqlText(msR.Fymd) & "' "
        sSql = sSql & " AND jy_ymd <= '" & sqlText(msR.Lymd) & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)

        sSql = " DELETE FROM " & msR.kbTable & " "
        sSql = sSql & " WHERE kb_saup = '" & sqlText(selR.Saup) & "' "
        sSql = sSql & " AND kb_weibgu = '" & sqlText(Weibgu) & "' "
        sSql = sSql & " AND kb_ymd >= '" & sqlText(msR.Fymd) & "' "
        sSql = sSql & " AND kb_ymd <= '" & sqlText(msR.Lymd) & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)

        sSql = " DELETE FROM " & msR.syTable & " "
        sSql = sSql & " WHERE sy_saup = '" & sqlText(selR.Saup) & "' "
        sSql = sSql & " AND sy_weibgu = '" & sqlText(Weibgu) & "' "
        sSql = sSql & " AND sy_ymd >= '" & sqlText(msR.Fymd) & "' "
        sSql = sSql & " AND sy_ymd <= '" & sqlText(msR.Lymd) & "' "
        My_EXECUTE(myCon, sSql, msR.jinryoDbName)
    End Sub

    ''' <summary>
    ''' Brings patient-level dates in wj and bh into line with one visit record. The first wj update
    ''' lowers wj_fymd to the visit date, and the second raises wj_lymd, so repeated calls keep the
    ''' earliest and latest dates.
    ''' </summary>
    Private Sub injukUpdate(jrR As jrRecord)
        ' With Resume Next, a failing statement is skipped and the remaining updates still run.
        ' Errors are not reported to the caller.
        On Error Resume Next
        Dim sSql As String
        ' wj_fymd is replaced when it holds '19990101' or a later date than this visit. Example: a
        ' stored 20240320 becomes 20240305 for a visit on 20240305.
        sSql = " UPDATE wj SET "
        sSql = sSql & " wj_fymd = '" & sqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' "
        sSql = sSql & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & sqlText(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        ' The visit's wj_jinchal and wj_kwamok are copied only when its date is newer than the
        ' stored wj_lymd or wj_lymd is empty, so they follow the latest visit.
        sSql = " UPDATE wj SET "
        sSql = sSql & " wj_jinchal = '" & sqlText(jrR.Jinchal) & "', "
        sSql = sSql & " wj_kwamok = '" & sqlText(jrR.Kwamok) & "', "
        sSql = sSql & " wj_lymd = '" & sqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' "
        sSql = sSql & " AND ( wj_lymd = '' OR wj_lymd < '" & sqlText(jrR.Ymd) & "' ) "

        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        sSql = " UPDATE wj SET "
        sSql = sSql & " wj_lymd = '" & sqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' "
        sSql = sSql & " AND ( wj_lymd < '" & sqlText(jrR.Ymd) & "' OR wj_lymd = '') "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        sSql = " UPDATE sw SET "
        sSql = sSql & " bh_yuhyung = '" & sqlText(jrR.Yuhyung) & "', "
        sSql = sSql & " bh_jongbl = '" & sqlText(jrR.Jongbl) & "', "
        sSql = sSql & " bh_piboname = '" & sqlText(jrR.Piboname) & "', "
        sSql = sSql & " wj_lymd = '" & sqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' "
        sSql = sSql & " AND ( wj_lymd < '" & sqlText(jrR.Ymd) & "' OR wj_lymd = '' ) "

        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        ' The bh row is matched on both chart and Yuhyung. Its bh_chymd moves earlier, or replaces
        ' '19990101', in the same way as wj_fymd.
        sSql = " UPDATE bh SET "
        sSql = sSql & " bh_chymd = '" & sqlText(jrR.Ymd) & "' "
        sSql = sSql & " WHERE bh_chart = '" & sqlText(jrR.Chart) & "' "
        sSql = sSql & " AND bh_yuhyung = '" & sqlText(jrR.Yuhyung) & "' "
        sSql = sSql & " AND ( bh_chymd > '" & sqlText(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        My_EXECUTE(myCon, sSql, WSREC.DBDir)

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Builds a bhRecord from a visit record, links it to the wj row found by wjAutoSeek for the
    ''' same chart, and inserts it through bhTableInsert.
    ''' </summary>
    Private Sub bhAddInsert(jrR As jrRecord)
        Dim bhR As New bhRecord
        Dim wjAuto As Double

        wjAuto = wjAutoSeek(jrR.Chart)
        bhR.Initialize()
        bhR.Auto = 0
        bhR.wjAuto = wjAuto
        bhR.Chart = jrR.Chart
        bhR.Chymd = jrR.Ymd
        bhR.Yuhyung = jrR.Yuhyung
        bhR.saupKiho = jrR.SaupKiho
        bhR.Jungno = jrR.Jungno
        bhR.Piboname = jrR.Piboname
        ' Some Yuhyung codes repurpose fields. For "07" the Jungno value goes to Upchemyung and
        ' Piboname goes to Sungkiho. For "08" the two are swapped. In both cases Jungno and
        ' Piboname are then cleared. For "06" only saupKiho is overwritten with "55".
        Select Case Trim(bhR.Yuhyung)
            Case "06"
                bhR.saupKiho = "55"
            Case "07"
                bhR.Upchemyung = Trim(bhR.Jungno)
                bhR.Sungkiho = Trim(bhR.Piboname)
                bhR.Jungno = ""
                bhR.Piboname = ""
            Case "08"
                bhR.Upchemyung = Trim(bhR.Piboname)
                bhR.Sungkiho = Trim(bhR.Jungno)
                bhR.Jungno = ""
                bhR.Piboname = ""
        End Select
        bhR.Kwange = "5"
        bhR.Jongbl = jrR.Jongbl
        bhR.encType = WSREC.Setup237
        ' Auto starts at 0 and is replaced here by bhAutoSeek, keyed on chart, date and Yuhyung,
        ' just before the insert.
        bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
        Call bhTableInsert(bhR)
        bhR = New bhRecord
    End Sub

    ''' <summary>
    ''' Copies the patient and insurance fields of a visit record into a new jnRecord. Fields not
    ''' listed keep the values set by Initialize.
    ''' </summary>
    Private Function jnRecordSetting(jrR As jrRecord) As jnRecord
        Dim jnR As New jnRecord
        jnR.Initialize()

        jnR.Saup = jrR.Saup
        jnR.Weibgu = jrR.Weibgu
        jnR.Chart = jrR.Chart
        jnR.Yuhyung = jrR.Yuhyung
        jnR.Jinchal = jrR.Jinchal
        jnR.SaupKiho = jrR.SaupKiho
        jnR.Suname = jrR.Suname
        jnR.Jumin = jrR.Jumin
        jnR.Jungno = jrR.Jungno
        jnR.Piboname = jrR.Piboname
        jnR.Jongbl = jrR.Jongbl
        jnR.Gongje = jrR.Gongje
        jnR.Gongsang = jrR.Gongsang
        jnR.Username = jrR.Username

        Return jnR
    End Function

    ''' <summary>
    ''' Counts the "1" characters in Yongbup. For example, "1101" gives 3, and an empty or Nothing
    ''' string gives 0 because Len returns 0.
    ''' </summary>
    Private Function yongbupHaesuSeek(Yongbup As String) As Integer
        Dim i As Integer
        Dim Haesu As Integer

        Haesu = 0
        For i = 1 To Len(Yongbup)
            If Mid(Yongbup, i, 1) = "1" Then
                Haesu = Haesu + 1
            End If
        Next i
        Return Haesu
    End Function

End Class
