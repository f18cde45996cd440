Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports System.Data.OracleClient
Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts clinic records month by month for the chosen business, starting from the end month
    ''' and working back to the start month. For each month it optionally deletes that month's
    ''' existing rows, runs the inpatient and/or outpatient conversion from Oracle, and records
    ''' history. The conversion routines chosen depend on hanGubun.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click
        Dim myYm As String
        Dim myYear As Integer
        Dim myMonth As Integer
        Dim myCount As Integer
        Dim myTemp As Integer
        Dim msR As monthSelectRecord = Nothing

        Dim orcl As OracleConnection = Nothing

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        selectRecordSetting()

        ' A blank business code stops the conversion before any connection is opened or any table
        ' is touched.
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            Exit Sub
        End If

        ' This is a plain string comparison. It orders dates correctly only while both values are
        ' same-length yyyymmdd text.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            Exit Sub
        End If

        ' If the Oracle connection fails, the sub returns while the buttons are still enabled, so
        ' nothing needs restoring.
        If Not oracleConnect(selR, orcl) Then Exit Sub

        ' Ensures each listed table exists in the local database before any month is converted.
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)
        TableExist(myCon, "", WSREC.DBDir, "hys", True)
        TableExist(myCon, "", WSREC.DBDir, "hjk", True)
        TableExist(myCon, "", WSREC.DBDir, "hyj", True)

        ' Buttons stay disabled for the whole loop. The Finally block turns them back on, even
        ' when an exception escapes.
        buttonEnabled(False)

        Try
        ' Counts months inclusively as the progress denominator. For example, Symd 20230115 and
        ' Eymd 20230310 are formatted as 2023-01-15 and 2023-03-10, DateDiff gives 2, and myCount
        ' becomes 3.
        myCount = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        myTemp = 0
        ' Starts from the end month. Each pass moves one month earlier until it passes the start
        ' month.
        myYm = Microsoft.VisualBasic.Left(selR.Eymd, 6)

        ' Compares yyyymm strings, so 202212 >= 202211 keeps looping and 202210 stops.
        Do While Trim(myYm) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))

            Application.DoEvents()

            myYear = Val(Microsoft.VisualBasic.Left(myYm, 4))
            myMonth = Val(Mid(myYm, 5, 2))

            ' When the month settings cannot be built, the conversion is skipped but the progress
            ' bar and the month step still run. myTemp is not counted for that month, so the bar
            ' can finish below 100 %.
            If Not monthSelectRecordSetting(msR, myYm, selR.hanGubun) Then GoTo nextStep

            myTemp = myTemp + 1

            ' hanGubun "1" uses the H variants of the inpatient and outpatient conversions and
            ' passes True to HistoryAdd. Every other value uses the plain variants and passes
            ' False.
            Select Case Trim(selR.hanGubun)
                Case "1"
                    ' Weibgu "0" converts both kinds, "1" only inpatient and "2" only outpatient.
                    ' The delete uses the same code, "1" or "2", as the kind being converted.
                    If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                        motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방입원 데이터변환..."
                        If selR.jinryoDelete Then
                            jinryoDelete(msR, "1")
                        End If
                        If ibwonStartH(orcl, msR) Then
                            ' For a single-kind run, history is written right after a successful
                            ' conversion. For Weibgu "0" it is written once after both kinds
                            ' instead.
                            If Trim(selR.Weibgu) <> "0" Then
                                HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                            End If
                        End If
                    End If
                    If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                        motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방외래 데이터변환..."
                        If selR.jinryoDelete Then
                            jinryoDelete(msR, "2")
                        End If
                        If wereStartH(orcl, msR) Then
                            If Trim(selR.Weibgu) <> "0" Then
                                HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                            End If
                        End If
                    End If
                    ' With Weibgu "0", history is added whether or not either conversion returned
                    ' True.
                    If Trim(selR.Weibgu) = "0" Then
                        HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, True)
                    End If
                Case Else
                    If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                        motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방입원 데이터변환..."
                        If selR.jinryoDelete Then
                            jinryoDelete(msR, "1")
                        End If
                        If ibwonStart(orcl, msR) Then
                            If Trim(selR.Weibgu) <> "0" Then
                                HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                            End If
                        End If
                    End If
                    If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                        motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 양방외래 데이터변환..."
                        If selR.jinryoDelete Then
                            jinryoDelete(msR, "2")
                        End If
                        If wereStart(orcl, msR) Then
                            If Trim(selR.Weibgu) <> "0" Then
                                HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                            End If
                        End If
                    End If
                    If Trim(selR.Weibgu) = "0" Then
                        HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable, msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                    End If
            End Select

            ' Clears the month record so the next month starts without the previous month's table
            ' names or dates.
            msR = Nothing

nextStep:
            With motherForm.barMain
                ' Progress is months done over total months. For example, 2 of 3 gives 66.67,
                ' which CLng shows as 67 %.
                .Value = CLng((myTemp / myCount) * 100)
                .Text = .Value & " %"
            End With

            ' Steps back one month, wrapping the year. For example, 202301 becomes 202212.
            myMonth = myMonth - 1

            If myMonth < 1 Then
                myYear = myYear - 1
                myMonth = 12
            End If

            myYm = Format(myYear, "0000") & Format(myMonth, "00")
        Loop

        Finally
        ' Runs even after an exception. The completion message below appears only when the loop
        ' ends normally.
        buttonEnabled(True)

        orcl.Close()
        orcl = Nothing
        End Try

        MsgBox("진료자료변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Removes the given business and visit kind from seven tables in the month's database. Six of
    ''' them are limited to the month's Fymd..Lymd range. Each delete is its own My_EXECUTE call, so
    ''' a failure partway can leave earlier tables already cleared.
    ''' </summary>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)
        Dim sqC As String

        sqC = " DELETE FROM " & msR.jrTable & " "
        sqC = sqC & " WHERE jr_saup = '" & selR.Saup & "' "
        sqC = sqC & " AND jr_weibgu = '" & Weibgu & "' "
        sqC = sqC & " AND jr_ymd >= '" & msR.Fymd & "' "
        sqC = sqC & " AND jr_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sqC, msR.jinryoDbName)

        sqC = " DELETE FROM " & msR.jcTable & " "
        sqC = sqC & " WHERE jc_saup = '" & selR.Saup & "' "
        sqC = sqC & " AND jc_weibgu = '" & Weibgu & "' "
        sqC = sqC & " AND jc_ymd >= '" & msR.Fymd & "' "
        sqC = sqC & " AND jc_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sqC, msR.jinryoDbName)

        ' This table has no date filter, so every row for this business and visit kind is removed,
        ' not just the month's rows.
        sqC = " DELETE FROM " & msR.jnTable & " "
        sqC = sqC & " WHERE jn_saup = '" & selR.Saup & "' "
        sqC = sqC & " AND jn_weibgu = '" & Weibgu & "' "
        My_EXECUTE(myCon, sqC, msR.jinryoDbName)

        sqC = " DELETE FROM " & msR.jsTable & " "
        sqC = sqC & " WHERE js_saup = '" & selR.Saup & "' "
        sqC = sqC & " AND js_weibgu = '" & Weibgu & "' "
        sqC = sqC & " AND js_ymd >= '" & msR.Fymd & "' "
        sqC = sqC & " AND js_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sqC, msR.jinryoDbName)

        sqC = " DELETE FROM " & msR.jyTable & " "
        sqC = sqC & " WHERE jy_saup = '" & selR.Saup & "' "
        sqC = sqC & " AND jy_weibgu = '" & Weibgu & "' "
        sqC = sqC & " AND jy_ymd >= '" & msR.Fymd & "' "
        sqC = sqC & " AND jy_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sqC, msR.jinryoDbName)

        sqC = " DELETE FROM " & msR.kbTable & " "
        sqC = sqC & " WHERE kb_saup = '" & selR.Saup & "' "
        sqC = sqC & " AND kb_weibgu = '" & Weibgu & "' "
        sqC = sqC & " AND kb_ymd >= '" & msR.Fymd & "' "
        sqC = sqC & " AND kb_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sqC, msR.jinryoDbName)

        sqC = " DELETE FROM " & msR.syTable & " "
        sqC = sqC & " WHERE sy_saup = '" & selR.Saup & "' "
        sqC = sqC & " AND sy_weibgu = '" & Weibgu & "' "
        sqC = sqC & " AND sy_ymd >= '" & msR.Fymd & "' "
        sqC = sqC & " AND sy_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, sqC, msR.jinryoDbName)

    End Sub

    ''' <summary>
    ''' Updates the chart's master rows from one visit: it moves the first-visit date earlier and
    ''' the last-visit date later. Any error in a statement is ignored and the next statement still
    ''' runs.
    ''' </summary>
    Private Sub injukUpdate(ByVal jrR As jrRecord)
        Dim sqC As String

        On Error Resume Next

        sqC = " UPDATE wj SET "
        sqC = sqC & " wj_fymd = '" & sqlLiteral(jrR.Ymd) & "' "
        sqC = sqC & " WHERE wj_chart = '" & sqlLiteral(jrR.Chart) & "' "
        ' The first-visit date is replaced when it holds '19990101' or a date later than this
        ' visit, so it only ever moves earlier.
        sqC = sqC & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & sqlLiteral(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sqC, WSREC.DBDir)

        sqC = " UPDATE wj SET "
        sqC = sqC & " wj_jinchal = '" & sqlLiteral(jrR.Jinchal) & "', "
        sqC = sqC & " wj_kwamok = '" & sqlLiteral(jrR.Kwamok) & "', "
        sqC = sqC & " wj_lymd = '" & sqlLiteral(jrR.Ymd) & "' "
        sqC = sqC & " WHERE wj_chart = '" & sqlLiteral(jrR.Chart) & "' "
        ' Department, doctor and last-visit date are taken from this visit only when the stored
        ' last visit is empty or older, so an older visit never overwrites newer data.
        sqC = sqC & " AND ( wj_lymd = '' OR wj_lymd < '" & sqlLiteral(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sqC, WSREC.DBDir)

        sqC = " UPDATE wj SET "
        sqC = sqC & " wj_lymd = '" & sqlLiteral(jrR.Ymd) & "' "
        sqC = sqC & " WHERE wj_chart = '" & sqlLiteral(jrR.Chart) & "' "
        sqC = sqC & " AND ( wj_lymd < '" & sqlLiteral(jrR.Ymd) & "' OR wj_lymd = '') "
        My_EXECUTE(myCon, sqC, WSREC.DBDir)

        sqC = " UPDATE sw SET "
        sqC = sqC & " bh_yuhyung = '" & sqlLiteral(jrR.Yuhyung) & "', "
        sqC = sqC & " bh_jongbl = '" & sqlLiteral(jrR.Jongbl) & "', "
        sqC = sqC & " bh_piboname = '" & sqlLiteral(jrR.Piboname) & "', "
        sqC = sqC & " wj_lymd = '" & sqlLiteral(jrR.Ymd) & "' "
        sqC = sqC & " WHERE wj_chart = '" & sqlLiteral(jrR.Chart) & "' "
        sqC = sqC & " AND ( wj_lymd < '" & sqlLiteral(jrR.Ymd) & "' OR wj_lymd = '' ) "
        My_EXECUTE(myCon, sqC, WSREC.DBDir)

        ' Lowers bh_chymd for the same chart and patient type when this visit is earlier, or when
        ' the stored value is '19990101'.
        sqC = " UPDATE bh SET "
        sqC = sqC & " bh_chymd = '" & sqlLiteral(jrR.Ymd) & "' "
        sqC = sqC & " WHERE bh_chart = '" & sqlLiteral(jrR.Chart) & "' "
        sqC = sqC & " AND bh_yuhyung = '" & sqlLiteral(jrR.Yuhyung) & "' "
        sqC = sqC & " AND ( bh_chymd > '" & sqlLiteral(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        My_EXECUTE(myCon, sqC, WSREC.DBDir)

        ' Restores normal error handling so later code in the caller is not silently continued.
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string. Other values are converted to text and escaped with
    ''' MySqlHelper.EscapeString, which escapes characters such as quotes and backslashes so the
    ''' value fits inside a quoted MySQL literal.
    ''' </summary>
    Private Shared Function sqlLiteral(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(CStr(value))
    End Function

    ''' <summary>
    ''' Builds a bh row from a visit record, linked to the chart's wj row through wjAutoSeek, and
    ''' inserts it.
    ''' </summary>
    Private Sub bhAddInsert(ByVal jrR As jrRecord)
        Dim bhR As bhRecord = Nothing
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

        ' Type "06" forces saupKiho to "55". Types "07" and "08" move Jungno and Piboname into
        ' Upchemyung and Sungkiho in opposite order, then blank both source fields.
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

        ' Auto is looked up only after the chart, date and type fields are final, because those
        ' three are the lookup keys.
        bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)

        bhTableInsert(bhR)

        bhR = Nothing

    End Sub

    ''' <summary>
    ''' Copies the identity and insurance fields of a visit into a new jn record. It does no
    ''' database work.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As jrRecord) As jnRecord
        Dim jnR As jnRecord = Nothing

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
    ''' Dup is passed ByRef and incremented before use, so repeated calls continue the caller's
    ''' numbering. A first call with Dup 0 writes Dup 1.
    ''' </summary>
    Private Sub tewonTalmeroInsert(ByVal msR As monthSelectRecord, ByVal jrR As jrRecord, ByRef Dup As Integer)
        Dim jyR As jyRecord = Nothing

        Dup = Dup + 1

        jyR.Initialize()

        jyR.Auto = 0
        jyR.jrAuto = jrR.Auto
        jyR.Saup = jrR.Saup
        jyR.Weibgu = jrR.Weibgu
        jyR.Chart = jrR.Chart
        jyR.Yuhyung = jrR.Yuhyung
        jyR.Jinchal = jrR.Jinchal
        jyR.Dd = Trim(jrR.Dd)
        jyR.Ymd = Trim(jrR.Ymd)
        jyR.Dup = Dup
        ' Every row written here carries the same fixed item code, name and category codes. Only
        ' the visit fields, Dup and the quantity vary.
        jyR.ysCode = "00001000"
        jyR.Myung = "퇴원약조제료"
        jyR.Wecode = "*"
        jyR.hCode = "03"
        jyR.mCode = "22"
        jyR.Ilto = 1
        jyR.Haesu = 1
        ' The total quantity comes from the visit's teChongto and is also copied to OrderChongto
        ' below.
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"
        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11
        ' rIlto mirrors the sequence number, so the second call for a visit stores 2.
        jyR.rIlto = jyR.Dup

        jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

        jyR = Nothing

    End Sub


End Class
