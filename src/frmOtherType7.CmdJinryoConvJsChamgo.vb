' Converts clinic records from two Access databases in a chosen data folder into this program's
' MySQL tables, one calendar month at a time. cmdJinryoConv_Click walks the selected date range
' from the last month back to the first, and for each month monthSelectRecordSetting fills a
' monthSelectRecord with that month's date bounds and per-month table names. The walk then runs
' the outpatient pass (jinryoDelete, wereStart, HistoryAdd) according to selR.Weibgu. The helpers
' below build single records (js, jc, jn, bh) from a jrRecord or from source rows, or update
' patient tables, using the shared myCon connection and selR selection.
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.ComRecord
Imports pelnodexVarSetup.modPelnodexVariables
Imports System.Data.OleDb
Imports pelnodexModCommon

Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills msR for month Ym, clipping the first and last day to selR.Symd and selR.Eymd when Ym
    ''' is the start or end month. Example: range 20230315 to 20230520 gives 202303 as 20230315 to
    ''' 202303 plus NalsuGaesan2(2023, 3), 202304 as 20230401 to 202304 plus NalsuGaesan2(2023, 4),
    ''' and 202305 as 20230501 to 20230520. Returns True on every path, so the caller's check never
    ''' skips a month.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord,
                                              ByVal Ym As String) As Boolean

        ' Resets every field so values from the previous month cannot carry over.
        msR.Initialize()
        msR.Ym = Ym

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

        ' Monthly tables are named by prefix plus yyyymm, for example "jr202303", and are looked
        ' up in the business's own database, WSREC.JinryoDir plus selR.Saup.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym
        msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.syTable, True)
        ' Yearly tables use only the four-digit year, so every month of 2023 shares "jsi2023" and
        ' the others.
        msR.jsiTable = "jsi" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.disiTable = "disi" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.triTable = "tri" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.jsoTable = "jso" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.disoTable = "diso" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.troTable = "tro" & Microsoft.VisualBasic.Left(Ym, 4)

        monthSelectRecordSetting = True

    End Function


    ''' <summary>
    ''' Runs the whole conversion. It validates the selection, opens both source databases, loops
    ''' month by month from the end date backwards, and updates the main progress bar after each
    ''' month.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click

        Dim myJinryoCon As OleDbConnection = Nothing
        Dim myBungaeCon As OleDbConnection = Nothing
        Dim sSQL As String
        Dim iDate As String
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim daysCount As Integer
        Dim daysCur As Integer
        Dim msR As New monthSelectRecord

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        Call selectRecordSetting()
        ' Nothing is converted without a selected business, and the source files are not opened
        ' yet at this point.
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!",
                   MsgBoxStyle.Information,
                   "예 시 회 사 (주)")
            Exit Sub
        End If

        ' Compares yyyymmdd strings, which order the same way as dates because they have a fixed
        ' width.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!",
                   MsgBoxStyle.Information,
                   "예 시 회 사 (주)")
            Exit Sub
        End If

        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        Dim FolderName As String = Trim(txtDataDir.Text)
        ' Both source paths are fixed subpaths of the folder typed in txtDataDir. The Finally
        ' block closes whichever connection opened, even when a later step throws.
        sSQL = FolderName & "\진료자료\진료색인.mdb"
        Try
        Call mbLoad(myJinryoCon, sSQL)
        sSQL = FolderName & "\진료자료\병리검사.mdb"
        Call mbLoad(myBungaeCon, sSQL)
        Call buttonEnabled(False)

        ' Counts the months in the range inclusively, for the progress bar. For example,
        ' 2023-03-15 to 2023-05-20 differ by 2 months, plus 1 gives 3.
        daysCount = DateDiff("m",
                             Format(Val(selR.Symd), "0000-00-00"),
                             Format(Val(selR.Eymd), "0000-00-00")) + 1

        daysCur = 0

        iDate = Microsoft.VisualBasic.Left(selR.Eymd, 6)

        ' The yyyymm strings have a fixed width, so the string comparison stops after the start
        ' month has been processed.
        While Trim(iDate) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' Lets the form repaint the progress labels between months.
            System.Windows.Forms.Application.DoEvents()

            iYear = CInt(Val(Microsoft.VisualBasic.Left(iDate, 4)))
            iMonth = CInt(Val(Mid(iDate, 5, 2)))

            If monthSelectRecordSetting(msR, iDate) Then

                daysCur += 1

                ' Weibgu "0" or "2" runs the outpatient pass. For "2", HistoryAdd follows only
                ' when wereStart succeeds. Any other Weibgu value converts nothing and only
                ' advances the progress bar.
                If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                    motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 외래 데이터변환..."
                    ' Clears this month's existing outpatient rows (weibgu "2") before
                    ' re-importing, so a repeated run does not add the same rows twice.
                    If selR.jinryoDelete Then Call jinryoDelete(msR, "2")
                    If wereStart(msR, myJinryoCon) Then
                        Call memoryDispose()
                        If Trim(selR.Weibgu) <> "0" Then
                            Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym,
                                                        msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable,
                                                        motherForm.barSub, motherForm.lblInfoSub, False)
                            Call memoryDispose()
                        End If
                    End If
                End If
                ' For Weibgu "0", HistoryAdd runs here whether or not wereStart succeeded, which
                ' is why the earlier call is limited to values other than "0".
                If Trim(selR.Weibgu) = "0" Then
                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym,
                                                    msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable,
                                                    motherForm.barSub, motherForm.lblInfoSub, False)
                    Call memoryDispose()
                End If

                ' Gives the next month a fresh record. monthSelectRecordSetting also calls
                ' Initialize.
                msR = New monthSelectRecord

            End If

            With motherForm.barMain
                ' daysCur counts months done, for example 1 of 3 gives 33 %.
                .Value = CLng(daysCur / daysCount * 100)
                .Text = .Value & " %"
            End With

            ' Steps back one month and wraps January to December of the previous year, for example
            ' 202301 to 202212.
            iMonth -= 1
            If iMonth < 1 Then
                iYear -= 1
                iMonth = 12
            End If

            iDate = Format(iYear, "0000") & Format(iMonth, "00")

        End While

        Call buttonEnabled(True)

        MsgBox("진료자료변환 작업이 완료되었습니다.!!",
               MsgBoxStyle.Information,
               "예 시 회 사 (주)")

        Finally
            If myJinryoCon IsNot Nothing Then myJinryoCon.Close()
            If myBungaeCon IsNot Nothing Then myBungaeCon.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the selected business's rows of one Weibgu from the month's seven tables. For every
    ''' table except jn, the delete is limited to msR.Fymd to msR.Lymd. jn rows are removed for the
    ''' business and Weibgu with no date limit.
    ''' </summary>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)

        Dim sSQL As String

        sSQL = " DELETE FROM " & msR.jrTable & " "
        sSQL += " WHERE jr_saup = '" & sqlText(selR.Saup) & "' "
        sSQL += " AND jr_weibgu = '" & Weibgu & "' "
        sSQL += " AND jr_ymd >= '" & msR.Fymd & "' "
        sSQL += " AND jr_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sSQL, msR.jinryoDbName)

        sSQL = " DELETE FROM " & msR.jcTable & " "
        sSQL += " WHERE jc_saup = '" & sqlText(selR.Saup) & "' "
        sSQL += " AND jc_weibgu = '" & Weibgu & "' "
        sSQL += " AND jc_ymd >= '" & msR.Fymd & "' "
        sSQL += " AND jc_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sSQL, msR.jinryoDbName)

        sSQL = " DELETE FROM " & msR.jnTable & " "
        sSQL += " WHERE jn_saup = '" & sqlText(selR.Saup) & "' "
        sSQL += " AND jn_weibgu = '" & Weibgu & "' "
        My_EXECUTE(myCon, sSQL, msR.jinryoDbName)

        sSQL = " DELETE FROM " & msR.jsTable & " "
        sSQL += " WHERE js_saup = '" & sqlText(selR.Saup) & "' "
        sSQL += " AND js_weibgu = '" & Weibgu & "' "
        sSQL += " AND js_ymd >= '" & msR.Fymd & "' "
        sSQL += " AND js_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sSQL, msR.jinryoDbName)

        sSQL = " DELETE FROM " & msR.jyTable & " "
        sSQL += " WHERE jy_saup = '" & sqlText(selR.Saup) & "' "
        sSQL += " AND jy_weibgu = '" & Weibgu & "' "
        sSQL += " AND jy_ymd >= '" & msR.Fymd & "' "
        sSQL += " AND jy_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sSQL, msR.jinryoDbName)

        sSQL = " DELETE FROM " & msR.kbTable & " "
        sSQL += " WHERE kb_saup = '" & sqlText(selR.Saup) & "' "
        sSQL += " AND kb_weibgu = '" & Weibgu & "' "
        sSQL += " AND kb_ymd >= '" & msR.Fymd & "' "
        sSQL += " AND kb_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sSQL, msR.jinryoDbName)

        sSQL = " DELETE FROM " & msR.syTable & " "
        sSQL += " WHERE sy_saup = '" & sqlText(selR.Saup) & "' "
        sSQL += " AND sy_weibgu = '" & Weibgu & "' "
        sSQL += " AND sy_ymd >= '" & msR.Fymd & "' "
        sSQL += " AND sy_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sSQL, msR.jinryoDbName)

    End Sub



    ''' <summary>
    ''' Brings a patient's summary rows in line with one visit in jrR. Because of On Error Resume
    ''' Next, a failing statement does not stop the ones after it.
    ''' </summary>
    Private Sub injukUpdate(ByVal jrR As jrRecord)

        Dim sSQL As String

        On Error Resume Next

        ' Moves wj_fymd back to this visit when the stored date is later or holds '19990101', so
        ' the earliest first date wins.
        sSQL = " UPDATE wj SET "
        sSQL &= " wj_fymd = '" & sqlText(jrR.Ymd) & "' "
        sSQL &= " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' "
        sSQL &= " AND ( wj_fymd = '19990101' OR wj_fymd > '" & sqlText(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sSQL, WSREC.DBDir)

        ' Runs before wj_lymd is advanced further down, so it still sees the old last date. If
        ' these two statements were swapped, Jinchal and Kwamok would never change for a newer
        ' visit.
        sSQL = " UPDATE wj SET "
        sSQL &= " wj_jinchal = '" & sqlText(jrR.Jinchal) & "', "
        sSQL &= " wj_kwamok = '" & sqlText(jrR.Kwamok) & "' "
        sSQL &= " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' "
        sSQL &= " AND ( wj_lymd = '' OR wj_lymd < '" & sqlText(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sSQL, WSREC.DBDir)

        sSQL = " UPDATE sw SET "
        sSQL &= " bh_yuhyung = '" & sqlText(jrR.Yuhyung) & "', "
        sSQL &= " bh_jongbl = '" & sqlText(jrR.Jongbl) & "', "
        sSQL &= " bh_piboname = '" & sqlText(jrR.Piboname) & "', "
        sSQL &= " wj_lymd = '" & sqlText(jrR.Ymd) & "' "
        sSQL &= " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' "
        sSQL &= " AND ( wj_lymd < '" & sqlText(jrR.Ymd) & "' OR wj_lymd = '' ) "
        My_EXECUTE(myCon, sSQL, WSREC.DBDir)

        ' Advances the last visit date only forward, or fills it in when empty.
        sSQL = " UPDATE wj SET "
        sSQL &= " wj_lymd = '" & sqlText(jrR.Ymd) & "' "
        sSQL &= " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' "
        sSQL &= " AND ( wj_lymd < '" & sqlText(jrR.Ymd) & "' OR wj_lymd = '') "
        My_EXECUTE(myCon, sSQL, WSREC.DBDir)

        ' Lowers bh_chymd for the same chart and Yuhyung when this visit is earlier or the stored
        ' value is '19990101'.
        sSQL = " UPDATE bh SET "
        sSQL &= " bh_chymd = '" & sqlText(jrR.Ymd) & "' "
        sSQL &= " WHERE bh_chart = '" & sqlText(jrR.Chart) & "' "
        sSQL &= " AND bh_yuhyung = '" & sqlText(jrR.Yuhyung) & "' "
        sSQL &= " AND ( bh_chymd > '" & sqlText(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        My_EXECUTE(myCon, sSQL, WSREC.DBDir)

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Turns a null into an empty string and otherwise escapes the text with
    ''' MySqlHelper.EscapeString before it is placed inside quotes in the MySQL statements here.
    ''' </summary>
    Private Function sqlText(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(value)
    End Function

    ''' <summary>
    ''' Builds a bh row from a visit, linked to the wj row found by wjAutoSeek for the chart, and
    ''' inserts it through bhTableInsert.
    ''' </summary>
    Private Sub bhAddInsert(ByVal jrR As jrRecord)

        Dim bhR As New bhRecord, wjAuto As Double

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

        ' Yuhyung "06" forces saupKiho to "55". Yuhyung "07" and "08" move Jungno and Piboname
        ' into Upchemyung and Sungkiho, in opposite order for each code, and then blank both
        ' source fields.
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

        ' Auto is replaced by bhAutoSeek's value for chart, date and Yuhyung just before the
        ' insert. The 0 set above only holds in between.
        bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)

        Call bhTableInsert(bhR)

        bhR = Nothing

    End Sub

    ''' <summary>
    ''' Copies a visit's patient and insurance fields into a new jnRecord. It carries no date, which
    ''' matches jinryoDelete clearing jn rows without a date range.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As jrRecord) As jnRecord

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

        jnRecordSetting = jnR

    End Function

    ''' <summary>
    ''' Reads the source rows for chart bChart on the visit's date and inserts one js row per source
    ''' row into the month's js table. Returns False without inserting anything when no source row
    ''' matches.
    ''' </summary>
    Private Function JsConv(ByVal msR As monthSelectRecord,
                            ByVal mjCon As OleDbConnection,
                            ByVal jrR As jrRecord,
                            ByVal bChart As String) As Boolean

        Dim jsR As New jsRecord
        Dim jsDupCount As Integer = 0
        Dim dR As DataTable
        Dim sSQL As String

        sSQL = " SELECT * FROM 진단명 "
        ' Quotes are doubled by hand because this query goes to the OleDb source, not through
        ' sqlText.
        sSQL += " WHERE 챠트번호 = '" & Replace(bChart & "", "'", "''") & "' "
        ' The source stores dates as yyyy-mm-dd, so 20230315 becomes 2023-03-15.
        sSQL += " AND 진단일자 = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "
        ' Ordering by 순번 makes Dup number the rows 1, 2, 3 in the source's own sequence.
        sSQL += " ORDER BY 순번 ASC "

        dR = mbSelect(mjCon, sSQL)
        If dR.Rows.Count < 1 Then
            dR = Nothing
            Return False
        End If

        For Each nRow As DataRow In dR.Rows

            jsDupCount += 1

            jsR.Initialize()

            jsR.jrAuto = jrR.Auto
            jsR.Saup = Trim(jrR.Saup)
            jsR.Weibgu = Trim(jrR.Weibgu)
            jsR.Chart = Trim(jrR.Chart)
            jsR.Yuhyung = Trim(jrR.Yuhyung)
            jsR.Jinchal = Trim(jrR.Jinchal)
            jsR.Dd = Trim(jrR.Dd)
            jsR.Ymd = Trim(jrR.Ymd)
            jsR.Dup = jsDupCount
            ' Dots are removed from the code, for example "J00.1" becomes "J001".
            jsR.skCode = Replace(Trim(nRow("병명코드") & ""), ".", "")
            jsR.Symd = jsR.Ymd
            ' Pads the value to two digits, for example "1" becomes "01". An empty value becomes
            ' "00".
            jsR.Kwamok = Format(Val(Trim(nRow("진단과목") & "")), "00")
            jsR.Sanghae = ""
            jsR.SpecialCode = Trim(nRow("특정기호") & "")
            jsR.Result = Trim(nRow("상병구분") & "")
            jsR.Username = ""
            jsR.Part = ""
            jsR.Js1 = ""
            jsR.Js2 = ""
            jsR.Js3 = ""
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11

            Call jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
            jsR = Nothing

        Next

        dR = Nothing
        JsConv = True

    End Function

    ''' <summary>
    ''' Inserts one jc row holding the Chamgo text for a visit, with chGubun "3" and Dup supplied by
    ''' the caller. Returns True on every path.
    ''' </summary>
    Private Function ChamgoConv(ByVal msR As monthSelectRecord,
                                ByVal jrR As jrRecord,
                                ByVal Chamgo As String,
                                ByVal jcDup As Integer) As Boolean

        Dim jcR As New jcRecord

        jcR.Initialize()

        jcR.jrAuto = jrR.Auto
        jcR.Saup = jrR.Saup
        jcR.Weibgu = jrR.Weibgu
        jcR.Chart = jrR.Chart
        jcR.Yuhyung = jrR.Yuhyung
        jcR.Jinchal = jrR.Jinchal
        jcR.Dd = Trim(jrR.Dd)
        jcR.Ymd = Trim(jrR.Ymd)
        jcR.Dup = jcDup
        jcR.chGubun = "3"
        jcR.spGubun = ""
        jcR.spCode = ""
        jcR.ysCode = ""
        jcR.jyDup = 0
        jcR.Chamgo = GetStr(Chamgo, 0)
        jcR.Username = ""

        Call jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
        jcR = Nothing

        ChamgoConv = True

    End Function

End Class
