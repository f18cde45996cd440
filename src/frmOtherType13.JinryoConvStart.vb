' Converts one month of rows from an external list table into the jinryo tables, one patient visit
' at a time. jinryoConvStart reads the list rows in the date range, sorted by code and then ymd,
' and fills an nixListRecord and a jrRecord from each row. It inserts a jn row and then calls the
' js, jc, kb, jy and eye-lab conversions in a fixed order. JcTotal is reset for each visit and
' passed ByRef, so jc rows added by jcInsertOne and jcConv share its running Dup numbering. The
' two Seek helpers look up a two-digit user code and an approval number with its tjcode.
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar

Imports Cspread = FarPoint.Win.Spread.SheetView
Imports spdCell = FarPoint.Win.Spread.Cell
Imports cellType = FarPoint.Win.Spread.CellType
Imports appear = FarPoint.Win.Spread.Appearance
Imports GrapeCity.Spreadsheet
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm


    ''' <summary>
    ''' Looks up the m3approval row for the visit's code and date. It returns ret_cfhccfrno and
    ''' writes tjcode into bonGubun through ByRef. Both come back as empty strings when no row
    ''' matches. There is no error handler, so a failed query reaches the caller.
    ''' </summary>
    Private Function nixAdmNumberSeek(msCon As SqlClient.SqlConnection, ByVal nlR As nixListRecord, ByRef bonGubun As String) As String
        Dim sql As String
        Dim Dt As DataTable

        sql = " SELECT ret_cfhccfrno, tjcode FROM m3approval "
        sql = sql & " WHERE code = '" & Replace(nlR.Code, "'", "''") & "' "
        ' Ymd is sent as a bare number through Val, not as a quoted string as in the other queries
        ' here.
        sql = sql & " AND ymd = " & Val(nlR.Ymd) & " "

        Dt = MSSQL_SELECT(msCon, sql, "")
        If Dt.Rows.Count < 1 Then
            bonGubun = ""
            nixAdmNumberSeek = ""
        Else
            bonGubun = Trim(Dt.Rows(0)("tjcode") & "")
            nixAdmNumberSeek = Trim(Dt.Rows(0)("ret_cfhccfrno") & "")
        End If

        Dt.Dispose()
        Dt = Nothing
    End Function

    ''' <summary>
    ''' Returns the visit's userid as a two-digit string, using the first matching row of the chart
    ''' header table.
    ''' </summary>
    Private Function nixJinchalSeek(msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord) As String
        Dim sql As String
        Dim Dt As DataTable

        ' Any error, including a bad table name from msR, falls through to ErrorRoutine, which
        ' returns the default "01".
        On Error GoTo ErrorRoutine

        sql = " SELECT userid FROM " & msR.nixJDbName & ".." & msR.nixChHedTbl & " "
        sql = sql & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        sql = sql & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "

        Dt = MSSQL_SELECT(msCon, sql, "")

        If Dt.Rows.Count < 1 Then
            ' A chart and date with no header row defaults to "01", the same result as the error
            ' path.
            nixJinchalSeek = "01"
        Else
            ' Format pads the value to two digits, so a userid of 7 becomes "07".
            nixJinchalSeek = Format(Val(Dt.Rows(0)("userid")), "00")
        End If

        Dt.Dispose()
        Dt = Nothing

        On Error GoTo 0
        Exit Function
ErrorRoutine:
        On Error GoTo 0
        nixJinchalSeek = "01"
    End Function


    ''' <summary>
    ''' Returns False when the range holds no list rows; otherwise it converts every row and returns
    ''' True. Callees write their rows as the loop runs, with no wrapping transaction.
    ''' </summary>
    Private Function jinryoConvStart(msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal Weibgu As String,
                                     Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim sql As String
        Dim Dt As DataTable

        Dim jrR As New jrRecord
        Dim jnR As New jnRecord

        Dim nlR As New nixListRecord
        Dim JDup As Integer
        Dim JcTotal As Integer

        Dim TotCnt As Integer
        Dim TotI As Integer
        Dim ChkCnt As Boolean
        Dim ChkChart As String

        JDup = 0

        ChkCnt = False
        ChkChart = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""


        ' The table name is joined straight into the SQL, so msR.nixJDbName and msR.nixLstTbl must
        ' already hold valid identifiers.
        sql = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixLstTbl & " "

        sql = sql & " WHERE ymd >= '" & Replace(msR.Fymd, "'", "''") & "' "
        sql = sql & " AND ymd <= '" & Replace(msR.Lymd, "'", "''") & "' "
        ' The filter is driven by selR.Weibgu. "0" keeps every gb1 value, "2" keeps only the
        ' listed gb1 codes, and any other value keeps only the codes outside that list.
        If Trim(selR.Weibgu) <> "0" Then
            If Trim(selR.Weibgu) = "2" Then
                sql = sql & " AND gb1 IN ( 0, 1, 2, 3, 4, 5, 9, 12, 14, 16, 18, 20 ) "
            Else
                sql = sql & " AND NOT(gb1 IN ( 0, 1, 2, 3, 4, 5, 9, 12, 14, 16, 18, 20 )) "
            End If
        End If
        ' The sort by code and then ymd is what lets the ChkChart check below spot the first row
        ' of each chart.
        sql = sql & " ORDER BY code ASC, ymd ASC "

        Dt = MSSQL_SELECT(msCon, sql, "")
        If Dt.Rows.Count < 1 Then
            Dt.Dispose()
            Dt = Nothing
            Return False
        End If

        TotCnt = Dt.Rows.Count
        TotI = 0

        For Each Rs As DataRow In Dt.Rows
            ' DoEvents lets the form repaint the progress bar and label during a long loop.
            Application.DoEvents()
            TotI = TotI + 1

            ' nlR is reused across rows, so it is cleared here to stop fields from the previous
            ' visit carrying over.
            nlR.Initialize()

            nlR.Key = Trim(Rs("key") & "")
            nlR.Code = Trim(Rs("code") & "")
            nlR.Ymd = Trim(Rs("ymd") & "")
            nlR.ID = Trim(Rs("id") & "")
            nlR.Nm = Trim(Rs("nm") & "")
            nlR.Gb1 = Rs("gb1")
            nlR.Gb2 = Rs("gb2")
            nlR.Gb3 = Rs("gb3")
            nlR.Gb4 = Rs("gb4")
            nlR.Gb5 = Rs("gb5")
            nlR.Gb6 = Rs("gb6")
            nlR.Nw = Rs("nw")
            nlR.Tme = Trim(Rs("tme") & "")
            nlR.Sw1 = Rs("sw1")
            nlR.Sw2 = Rs("sw2")
            nlR.Sw3 = Rs("sw3")
            nlR.Sw4 = Rs("sw4")
            nlR.Sw5 = Rs("sw5")
            nlR.Tn1 = Rs("Tn1")
            nlR.Tn2 = Rs("Tn2")
            nlR.Tn3 = Rs("Tn3")
            nlR.Tn4 = Rs("Tn4")
            nlR.Tn5 = Rs("Tn5")
            nlR.Tt1 = Rs("tt1")
            nlR.Tt2 = Rs("tt2")
            nlR.Tt3 = Rs("tt3")
            nlR.Tt4 = Rs("tt4")
            nlR.Tt5 = Rs("tt5")

            ' The user code is resolved before jrStructureSetting, which receives the filled nlR.
            nlR.Jinchal = nixJinchalSeek(msCon, msR, nlR)

            jrStructureSetting(jrR, msR, nlR, Rs, oHanbang)

            If Trim(jrR.Weibgu) = "1" Then
                ' Only rows with Weibgu "1" get the Ibymd, Startymd and bsCode lookups. These fill
                ' nlR before the jn insert and the later conversions that take nlR.
                nlR.Ibymd = ibymdSeekFromDate(jrR.Chart, nlR.Ymd, nlR.FIbymd, 0, nlR.Teymd)
            End If

            If Trim(jrR.Weibgu) = "1" Then
                nlR.Startymd = ichStartYmdSeek(jrR.Chart, nlR.Ibymd, jrR.Yuhyung, jrR.Ymd, nlR.Endymd, nlR.Jabo, oHanbang)
                nlR.bsCode = bsCodeSeek(myCon, jrR.Chart, nlR.Ibymd, jrR.Ymd, "")
            End If

            jnR = jnRecordSetting(jrR)
            ' One jn row is written per list row before any of the detail conversions run.
            jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)

            ' 2009.02.12 시작 -------------------------------------------
            If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                ' Only rows with Weibgu "2" and Yuhyung "05" get the approval lookup. Otherwise
                ' admNumber and bonGubun keep their values from Initialize.
                nlR.admNumber = nixAdmNumberSeek(msCon, nlR, nlR.bonGubun)
            End If
            ' 2009.02.12 끝 ---------------------------------------------

            motherForm.lblinfosub.Text = IIf(oHanbang, "한방 : ", "양방 : ") & IIf(Trim(jrR.Weibgu) = "1", "입원", "외래") & _
                                "진료내역변환 => " & _
                                " 변환년월 : " & Format(Val(msR.Ym), "0000년 00월") & _
                                " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & _
                                " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & _
                                " 자료 변환중..."

            ' Dup numbering for jc rows starts again for each visit.
            JcTotal = 0

            ' 2009.02.12 시작 -------------------------------------------
            If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                If Trim(nlR.bonGubun) <> "" Then
                    ' The first four characters of bonGubun are stored under code MT018 when a
                    ' tjcode was found.
                    jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, JcTotal, "1", "1", "MT018",
                                SqlStr(Strings.Left(nlR.bonGubun, 4), 0), "", 0, False)
                End If

                If Trim(nlR.admNumber) <> "" Then
                    ' MT019 takes admNumber from its 11th character onward, so the first ten
                    ' characters are dropped.
                    jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, JcTotal, "1", "1", "MT019",
                                SqlStr(Mid(nlR.admNumber, 11), 0), "", 0, False)
                End If
            End If
            ' 2009.02.12 끝 -------------------------------------------

            ChkCnt = False
            ' ChkCnt is True only on the first row of a new chart, because rows arrive sorted by
            ' code.
            If Trim(ChkChart) <> Trim(jrR.Chart) Then
                ChkCnt = True
                ChkChart = Trim(jrR.Chart)
            End If
            ' Weibgu "1" runs jsConv once per chart against nixChDisTbl.
            If Trim(jrR.Weibgu) = "1" Then
                If ChkCnt Then
                    jsConv(msCon, msR, nlR, jrR, msR.nixChDisTbl, False, oHanbang)
                End If
            Else
                ' For other Weibgu values, ymd is compared as text, which orders correctly for
                ' eight-digit yyyymmdd values; "20070630" counts as earlier. Earlier dates use the
                ' once-per-chart nixChDisTbl path.
                If Trim(jrR.Ymd) < "20070701" Then
                    If ChkCnt Then
                        jsConv(msCon, msR, nlR, jrR, msR.nixChDisTbl, False, oHanbang)
                    End If
                Else
                    ' Dates from 20070701 onward run jsConv on every row against nixChDdyTbl, with
                    ' the flag set to True.
                    jsConv(msCon, msR, nlR, jrR, msR.nixChDdyTbl, True, oHanbang)
                End If
            End If

            ' jcConv goes on from the current JcTotal, so its rows follow any MT018 and MT019
            ' entries.
            jcConv(msCon, msR, nlR, jrR, JcTotal, oHanbang)

            ' kbConv runs only when oHanbang is False.
            If Not oHanbang Then
                kbConv(msCon, msR, nlR, jrR)
            End If

            ' JDup starts at zero for each visit before jyConv, which also receives the shared
            ' JcTotal.
            JDup = 0
            jyConv(msCon, msR, nlR, jrR, JDup, JcTotal, oHanbang)

            nixEyeLabConv(msCon, msR, nlR, jrR)

            With motherForm.barSub
                ' The percent is rounded by CLng using banker's rounding. For example, row 3 of 8
                ' gives 37.5, which becomes 38.
                .Value = CLng((TotI / TotCnt) * 100)
                .Text = .Value & " %"
            End With
        Next

        Dt = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Writes one jc row with chGubun "3" for each non-blank pre1 to pre30 column of the rows
    ''' matching the visit key. It returns False when no row matches.
    ''' </summary>
    Private Function jcConv(msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord, ByVal jrR As jrRecord,
                            ByRef Dup As Integer, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim sql As String
        Dim Dt As DataTable

        Dim jcR As New jcRecord

        Dim swType As Integer
        Dim Chamgo As String

        sql = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixChPreTbl & " "
        ' Matching is by the list row's key alone, so every pre-table row sharing that key is
        ' converted.
        sql = sql & " WHERE [key] = '" & Replace(nlR.Key, "'", "''") & "' "
        sql = sql & " ORDER BY [key] ASC "

        Dt = MSSQL_SELECT(msCon, sql, "")
        ' When no row matches, Dup is left unchanged for the jyConv call that follows.
        If Dt.Rows.Count < 1 Then
            Dt = Nothing
            Return False
        End If

        For Each Rs As DataRow In Dt.Rows
            ' The columns are read in fixed order pre1 to pre30, which sets the order of the Dup
            ' numbers.
            For swType = 1 To 30
                Select Case swType
                    Case 1
                        Chamgo = Trim(Rs("pre1") & "")
                    Case 2
                        Chamgo = Trim(Rs("pre2") & "")
                    Case 3
                        Chamgo = Trim(Rs("pre3") & "")
                    Case 4
                        Chamgo = Trim(Rs("pre4") & "")
                    Case 5
                        Chamgo = Trim(Rs("pre5") & "")
                    Case 6
                        Chamgo = Trim(Rs("pre6") & "")
                    Case 7
                        Chamgo = Trim(Rs("pre7") & "")
                    Case 8
                        Chamgo = Trim(Rs("pre8") & "")
                    Case 9
                        Chamgo = Trim(Rs("pre9") & "")
                    Case 10
                        Chamgo = Trim(Rs("pre10") & "")
                    Case 11
                        Chamgo = Trim(Rs("pre11") & "")
                    Case 12
                        Chamgo = Trim(Rs("pre12") & "")
                    Case 13
                        Chamgo = Trim(Rs("pre13") & "")
                    Case 14
                        Chamgo = Trim(Rs("pre14") & "")
                    Case 15
                        Chamgo = Trim(Rs("pre15") & "")
                    Case 16
                        Chamgo = Trim(Rs("pre16") & "")
                    Case 17
                        Chamgo = Trim(Rs("pre17") & "")
                    Case 18
                        Chamgo = Trim(Rs("pre18") & "")
                    Case 19
                        Chamgo = Trim(Rs("pre19") & "")
                    Case 20
                        Chamgo = Trim(Rs("pre20") & "")
                    Case 21
                        Chamgo = Trim(Rs("pre21") & "")
                    Case 22
                        Chamgo = Trim(Rs("pre22") & "")
                    Case 23
                        Chamgo = Trim(Rs("pre23") & "")
                    Case 24
                        Chamgo = Trim(Rs("pre24") & "")
                    Case 25
                        Chamgo = Trim(Rs("pre25") & "")
                    Case 26
                        Chamgo = Trim(Rs("pre26") & "")
                    Case 27
                        Chamgo = Trim(Rs("pre27") & "")
                    Case 28
                        Chamgo = Trim(Rs("pre28") & "")
                    Case 29
                        Chamgo = Trim(Rs("pre29") & "")
                    Case 30
                        Chamgo = Trim(Rs("pre30") & "")
                    Case Else
                        Chamgo = ""
                End Select

                ' Blank columns are skipped without using up a Dup number. For example, with Dup
                ' at 2 and only pre1 and pre4 filled, the rows get Dup 3 and 4, and the caller's
                ' counter ends at 4.
                If Trim(Chamgo) <> "" Then
                    Dup = Dup + 1
                    jcR.Initialize()

                    jcR.jrAuto = jrR.Auto
                    jcR.Saup = jrR.Saup
                    jcR.Weibgu = jrR.Weibgu
                    jcR.Chart = jrR.Chart
                    jcR.Yuhyung = jrR.Yuhyung
                    jcR.Jinchal = jrR.Jinchal
                    jcR.Dd = Trim(jrR.Dd)
                    jcR.Ymd = Trim(jrR.Ymd)
                    jcR.Dup = Dup
                    jcR.chGubun = "3"
                    jcR.spGubun = ""
                    jcR.spCode = ""
                    jcR.ysCode = ""
                    jcR.jyDup = 0

                    ' The value is stored as SqlStr(Chamgo, 0), not as the raw trimmed column
                    ' text.
                    jcR.Chamgo = SqlStr(Chamgo, 0)
                    jcR.Username = ""
                    ' Each column value becomes its own row; the identity fields are copied from
                    ' jrR so the row is tied to the current visit.
                    jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
                End If
            Next
        Next

        Dt.Dispose()
        Dt = Nothing

        Return True
    End Function
End Class
