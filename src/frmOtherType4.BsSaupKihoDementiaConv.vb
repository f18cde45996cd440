' Converts records read from a SQL Server source into local tables reached through myCon and
' WSREC.DBDir: ward and room bed counts go into bs and bsbase, workplace codes into jh, and
' dementia test scores into dementiaresultlist. Each conversion first calls TableExist for its
' target, selects every source row in a fixed order, and fills one reused record per row before
' handing it to a table-insert helper. Every loop reports progress on motherForm's labels and bar,
' and calls Application.DoEvents so the form keeps repainting. Two further helpers take a
' jrRecord: one builds MySQL UPDATE statements on wj, sw and bh, and the other builds an insert
' into bh. String values in those statements go through EscapeText.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Groups wbedm by ward and room so that each output row carries a bed count. The rows come
    ''' back sorted by ward, which lets the loop add one bsbase entry per ward the first time that
    ''' ward appears.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlClient.SqlConnection)
        Dim sQuery As String
        Dim dt As DataTable
        Dim iCount As Integer
        Dim i As Integer

        Dim bsR As bsRecord = New bsRecord
        Dim saveDong As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "bs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        sQuery = " SELECT bedm_dong, bedm_room, " & _
                 "COUNT(bedm_key) AS bed " & _
                 "FROM wbedm "
        sQuery = sQuery & " GROUP BY bedm_dong, bedm_room "
        sQuery = sQuery & " ORDER BY bedm_dong ASC, bedm_room ASC "
        dt = MSSQL_SELECT(msCon, sQuery, "")

        If dt.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", vbInformation + vbOKOnly, "가 람 정 보 (주)")
            dt = Nothing
            Return
        End If

        ' bs is emptied only after the source query has returned rows, so an empty source leaves
        ' the existing bs contents untouched; a non-empty run rebuilds the table instead of
        ' appending to it.
        sQuery = " DELETE FROM bs "
        My_EXECUTE(myCon, sQuery, WSREC.DBDir)

        iCount = dt.Rows.Count
        i = 0
        For Each r As DataRow In dt.Rows
            Application.DoEvents()
            i = i + 1
            bsR.Initialize()
            ' Val drops leading zeros and any text that follows the number, and "00" is then
            ' appended. For example, "03" becomes 3 and then "300", while a non-numeric ward such
            ' as "A" gives 0 and then "000".
            bsR.Dong = Val(Trim(r("bedm_dong") & "")) & "00"
            bsR.Sil = Trim(r("bedm_room") & "")
            ' Numeric room numbers are padded to four digits, so "21" becomes "0021"; non-numeric
            ' room values are kept as they are.
            If IsNumeric(bsR.Sil) Then
                bsR.Sil = Format(Val(bsR.Sil), "0000")
            End If
            bsR.Bed = Val(Trim(r("bed") & ""))
            bsR.Symd = "19950101"
            bsR.Eymd = "99991231"
            bsR.Sex = ""
            bsR.Chamgo = ""
            bsR.Username = ""
            bsR.Gubun = ""
            bsR.Yewe = ""
            bsR.ysCode = ""
            bsR.Etc1 = ""
            bsR.Etc2 = ""
            bsR.Etc3 = ""

            motherForm.lblInfoSub.Text = "병실자료 변환 (" & i & "/" & iCount & ") => 병동:" & bsR.Dong & " 병실:" & bsR.Sil

            ' This check relies on the ORDER BY on bedm_dong; without that ordering, the same ward
            ' could reach bsbase more than once.
            If Trim(saveDong) <> Trim(bsR.Dong) Then
                bsBaseAdd(bsR.Dong)
                saveDong = bsR.Dong
            End If

            Call bsTableInsert(bsR)
            With motherForm.barSub
                ' The percentage is rounded by CLng. For example, with i = 3 and iCount = 8 the
                ' ratio gives 37.5, which rounds to 38, and the last row always gives 100.
                .Value = CLng((i / iCount) * 100)
                .Text = .Value & " %"
            End With
        Next

        dt = Nothing
        MsgBox("병실변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "가 람 정 보 (주)")

    End Sub

    ''' <summary>
    ''' Copies every worgm row into jh, with the category mapped from orgm_part by brainYuhyungSeek.
    ''' Unlike bsConv, this conversion does not clear the target table first.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim sQuery As String
        Dim dt As DataTable
        Dim iCount As Integer
        Dim i As Integer
        Dim sHideYuhyung As String
        Dim DateVal As Double
        Dim IbYmd As String

        Dim saupKihoR As jhRecord = New jhRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "jh", True)

        sQuery = " SELECT * FROM worgm "
        sQuery = sQuery & " ORDER BY orgm_key ASC "
        dt = MSSQL_SELECT(msCon, sQuery, "")

        If dt.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", vbInformation + vbOKOnly, "가 람 정 보 (주)")
            dt = Nothing
            Return
        End If

        iCount = dt.Rows.Count
        i = 0
        For Each r As DataRow In dt.Rows
            Application.DoEvents()
            i = i + 1

            saupKihoR.Initialize()
            saupKihoR.saupKiho = Trim(r("orgm_key") & "")
            saupKihoR.saupMyung = SqlStr(Trim(r("orgm_name") & ""), 0)
            sHideYuhyung = Trim(r("orgm_part") & "")
            saupKihoR.Yuhyung = brainYuhyungSeek(sHideYuhyung, False, "", "", "", "")
            saupKihoR.Hal = ""
            saupKihoR.Username = ""
            saupKihoR.Fax = ""
            saupKihoR.Etc1 = ""
            saupKihoR.Etc2 = ""
            saupKihoR.Etc3 = ""

            motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & i & "/" & iCount & ") => 사업기호:" & saupKihoR.saupKiho & " 사업명칭:" & saupKihoR.saupMyung

            ' A row is skipped when its mapped category is blank, or when the category is "05" and
            ' the code is not exactly seven characters long; every other row is inserted.
            If Trim(saupKihoR.Yuhyung) <> "" Then
                If Trim(saupKihoR.Yuhyung) = "05" And saupKihoR.saupKiho.Length <> 7 Then
                Else
                    Call jhTableInsert(saupKihoR)
                End If
            End If

            With motherForm.barSub
                .Value = CLng((i / iCount) * 100)
                .Text = .Value & " %"
            End With
        Next

        dt = Nothing
        MsgBox("변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "가 람 정 보 (주)")
    End Sub

    ''' <summary>
    ''' The source holds one row per score type. Rows that share a chart and date are merged into a
    ''' single dementiaresultlist row: the first one is inserted, and later ones update only their
    ''' own score column.
    ''' </summary>
    Private Sub dementiaResultListConv(ByVal msCon As SqlClient.SqlConnection)
        Dim sQuery As String
        Dim dt As DataTable
        Dim iCount As Integer
        Dim i As Integer

        Dim chartNo As String = ""
        Dim demenZa As String = ""
        Dim sex As String = ""
        Dim UpdateQuery As String = ""

        Dim demenR As dementiaResultList = New dementiaResultList

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "dementiaresultlist", True)

        sQuery = " SELECT * FROM wdemen "
        sQuery = sQuery & " ORDER BY demen_cham ASC, demen_date ASC "
        dt = MSSQL_SELECT(msCon, sQuery, "")

        If dt.Rows.Count < 1 Then
            MsgBox("치매검사결과 자료가 없습니다.!!", vbInformation + vbOKOnly, "가 람 정 보 (주)")
            dt = Nothing
            Return
        End If

        iCount = dt.Rows.Count
        i = 0
        For Each r As DataRow In dt.Rows
            Application.DoEvents()
            i = i + 1

            chartNo = Trim(r("demen_cham") & "")
            demenZa = Trim(r("demen_gubun") & "")

            demenR.Initialize()
            demenR.Auto = 0
            demenR.jrAuto = 0
            demenR.Check = ""
            demenR.Saup = "01"
            demenR.Weibgu = "1"

            demenR.Chart = brainChartSeek(chartNo)
            demenR.Symd = Trim(r("demen_date") & "")
            ' demen_date is expected as yyyyMMdd digits, which Format rewrites as yyyy-MM-dd for
            ' IsDate. Rows whose date does not parse are skipped without a message, and for valid
            ' rows Eymd is set six months after Symd.
            If IsDate(Format(Val(demenR.Symd), "0000-00-00")) Then
                demenR.Eymd = Format(DateAdd("m", 6, Format(Val(demenR.Symd), "0000-00-00")), "yyyyMMdd")

                demenR.Suname = wjSunameSeek(demenR.Chart, demenR.Sex, sex)
                ' Val reads only the first three characters of AgeCalculate's result, so any text
                ' after the number is dropped.
                demenR.Age = Val(Strings.Left(AgeCalculate(demenR.Symd, sex), 3))
                demenR.bsCode = ""
                ' A demen_gubun value of 1, 2 or 3 selects the MMSE, CDR or GDS column. Any other
                ' value jumps to NextRow, skipping the row while still advancing the progress bar.
                Select Case Trim(demenZa)
                    Case "1"
                        demenR.MMSE = Trim(r("demen_result") & "")
                    Case "2"
                        demenR.CDR = Trim(r("demen_result") & "")
                    Case "3"
                        demenR.GDS = Trim(r("demen_result") & "")
                    Case Else
                        GoTo NextRow
                End Select
                demenR.Nurse = Trim(r("demen_user") & "")
                demenR.Dc = "0"
                demenR.inDate = Trim(r("demen_mdt") & "")
                demenR.inUser = Trim(r("demen_user") & "")

                ' The bsCode lookup runs only when an admission date was found for the chart on
                ' the test date; otherwise bsCode stays empty.
                demenR.Ibymd = ibymdSeekFromDate(demenR.Chart, demenR.Symd, "", demenR.itAuto, "")
                If Trim(demenR.Ibymd) <> "" Then
                    demenR.bsCode = bsCodeSeek(myCon, demenR.Chart, demenR.Ibymd, demenR.Symd, "")
                End If

                motherForm.lblInfoSub.Text = "치매검사결과 자료변환 (" & i & "/" & iCount & ") => 차트번호:" & demenR.Chart & " 수진자명:" & demenR.Suname & " 입력일자" & demenR.Symd

                ' A positive Auto means a row for this chart and date already exists, so only the
                ' column for this score type is set. Otherwise the whole record is inserted, and
                ' the record then holds just the current row's score.
                demenR.Auto = drlAutoSeek(demenR.Chart, demenR.Symd)
                If demenR.Auto > 0 Then
                    UpdateQuery = " UPDATE dementiaresultlist SET "
                    Select Case Trim(demenZa)
                        Case "1"
                            UpdateQuery = UpdateQuery & " drl_mmse = '" & EscapeText(demenR.MMSE) & "' "
                        Case "2"
                            UpdateQuery = UpdateQuery & " drl_cdr = '" & EscapeText(demenR.CDR) & "' "
                        Case "3"
                            UpdateQuery = UpdateQuery & " drl_gds = '" & EscapeText(demenR.GDS) & "' "
                    End Select
                    UpdateQuery = UpdateQuery & " WHERE drl_auto = " & demenR.Auto & " "
                    My_EXECUTE(myCon, UpdateQuery, WSREC.DBDir)
                Else
                    Call drlTableInsert(demenR)
                End If
            End If

' Every row reaches this label, including rows skipped for a bad date or an unknown score type.
NextRow:
            With motherForm.barSub
                .Value = CLng((i / iCount) * 100)
                .Text = .Value & " %"
            End With
        Next

        dt = Nothing
        MsgBox("변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "가 람 정 보 (주)")
    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string before escaping, so a missing field produces '' inside the
    ''' quoted SQL literal.
    ''' </summary>
    Private Shared Function EscapeText(ByVal value As String) As String
        Return MySqlHelper.EscapeString(If(value, ""))
    End Function

    ''' <summary>
    ''' With On Error Resume Next, a failing statement is ignored and the remaining ones still run.
    ''' Dates are yyyyMMdd strings, so the string comparisons order them chronologically.
    ''' </summary>
    Private Sub injukUpdate(ByVal jrR As jrRecord)
        On Error Resume Next
        Dim sQuery As String

        sQuery = " UPDATE wj SET "
        sQuery = sQuery & " wj_fymd = '" & EscapeText(jrR.Ymd) & "' "
        sQuery = sQuery & " WHERE wj_chart = '" & EscapeText(jrR.Chart) & "' "
        ' The first-visit date moves earlier to jrR.Ymd, and '19990101' is treated as an unset
        ' value that is always replaced.
        sQuery = sQuery & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & EscapeText(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sQuery, WSREC.DBDir)

        sQuery = " UPDATE wj SET "
        sQuery = sQuery & " wj_jinchal = '" & EscapeText(jrR.Jinchal) & "', "
        sQuery = sQuery & " wj_kwamok = '" & EscapeText(jrR.Kwamok) & "', "
        sQuery = sQuery & " wj_lymd = '" & EscapeText(jrR.Ymd) & "' "
        sQuery = sQuery & " WHERE wj_chart = '" & EscapeText(jrR.Chart) & "' "
        ' Department, subject and last-visit date are overwritten only when jrR.Ymd is newer than
        ' the stored last-visit date or that date is empty.
        sQuery = sQuery & " AND ( wj_lymd = '' OR wj_lymd < '" & EscapeText(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, sQuery, WSREC.DBDir)

        sQuery = " UPDATE wj SET "
        sQuery = sQuery & " wj_lymd = '" & EscapeText(jrR.Ymd) & "' "
        sQuery = sQuery & " WHERE wj_chart = '" & EscapeText(jrR.Chart) & "' "
        sQuery = sQuery & " AND ( wj_lymd < '" & EscapeText(jrR.Ymd) & "' OR wj_lymd = '') "
        My_EXECUTE(myCon, sQuery, WSREC.DBDir)

        sQuery = " UPDATE sw SET "
        sQuery = sQuery & " bh_yuhyung = '" & EscapeText(jrR.Yuhyung) & "', "
        sQuery = sQuery & " bh_jongbl = '" & EscapeText(jrR.Jongbl) & "', "
        sQuery = sQuery & " bh_piboname = '" & EscapeText(jrR.Piboname) & "', "
        sQuery = sQuery & " wj_lymd = '" & EscapeText(jrR.Ymd) & "' "
        sQuery = sQuery & " WHERE wj_chart = '" & EscapeText(jrR.Chart) & "' "
        sQuery = sQuery & " AND ( wj_lymd < '" & EscapeText(jrR.Ymd) & "' OR wj_lymd = '' ) "
        My_EXECUTE(myCon, sQuery, WSREC.DBDir)

        sQuery = " UPDATE bh SET "
        sQuery = sQuery & " bh_chymd = '" & EscapeText(jrR.Ymd) & "' "
        sQuery = sQuery & " WHERE bh_chart = '" & EscapeText(jrR.Chart) & "' "
        sQuery = sQuery & " AND bh_yuhyung = '" & EscapeText(jrR.Yuhyung) & "' "
        ' bh_chymd is lowered to jrR.Ymd only for rows in the same category, again treating
        ' '19990101' as unset.
        sQuery = sQuery & " AND ( bh_chymd > '" & EscapeText(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        My_EXECUTE(myCon, sQuery, WSREC.DBDir)
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Builds a bh row from a jrRecord, linking it to the chart's wj row through wjAutoSeek.
    ''' </summary>
    Private Sub bhAddInsert(ByVal jrR As jrRecord)
        Dim bhR As bhRecord = New bhRecord

        Dim wjAutoValue As Double = wjAutoSeek(jrR.Chart)
        bhR.Initialize()
        bhR.Auto = 0
        bhR.wjAuto = wjAutoValue
        bhR.Chart = jrR.Chart
        bhR.Chymd = jrR.Ymd
        bhR.Yuhyung = jrR.Yuhyung
        bhR.saupKiho = jrR.SaupKiho
        bhR.Jungno = jrR.Jungno
        bhR.Piboname = jrR.Piboname
        ' The category reshapes the fields: "06" forces saupKiho to "55". "07" moves Jungno into
        ' Upchemyung and Piboname into Sungkiho, then clears both source fields, and "08" does the
        ' same with the two fields swapped.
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

        ' The 0 assigned earlier is only a default; Auto is replaced by bhAutoSeek's lookup on
        ' chart, date and category just before the insert.
        bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
        Call bhTableInsert(bhR)

        bhR = Nothing
    End Sub

End Class
