' Converts source records into month-partitioned tables. Inpatient orders and outpatient visits
' are read over SQL Server connections, and the jr, jy, jn and jc rows are written through the
' shared myCon with MySQL escaping. wereStart walks outpatient visits in a date range, writes one
' jn header and its jc memo rows per patient/date/doctor key, then hands each visit to the js, jy
' and kb conversions. ibwonJyConvEMR builds an in-memory jyRecord array for one inpatient day,
' with index 0 unused and lines starting at 1. It expands bundle and meal codes as it goes. It
' then either writes the array once, when a discharge day count is set, or repeats it day by day
' through ibwonJyRepeatEMR. ibwonJyRepeatEMR creates later jr rows and counts each line's Chongto
' down until the line drops out.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure
Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Adds the bundle line itself through jyRecordSetting, then one line per mce component row
    ''' with index 'A' or 'C', in mce_dup order. Every component inherits the parent's Day. If mce
    ''' has no rows, only the parent line is added.
    ''' </summary>
    Private Sub jyRecordSettingFromMc(ByRef jyR() As jyRecord, ByVal ijR As ijamRecord, msR As monthSelectRecord, bjR As brainJinryoRecord,
                                      jrR As jrRecord, clsCalculate As Object, Optional ByVal oHanbang As Boolean = False)
        Dim dt As DataTable = Nothing
        Dim mceCode As String
        Dim sqlstr As String

        mceCode = ijR.Code
        Dim jyR1 As ijamRecord = New ijamRecord
        ' Spaces are stripped only from codes longer than 8 characters. The cleaned code is put
        ' back into ijR before the name lookup, so the lookup, the parent line and the mce query
        ' all use the same code.
        If Len(mceCode) > 8 Then
            mceCode = Replace(mceCode, " ", "")
        End If
        ijR.Code = mceCode
        ijR.ysMyung = mcNameSeek(ijR.Code, oHanbang)

        jyRecordSetting(jyR, ijR, msR, bjR, jrR, clsCalculate, oHanbang)

        sqlstr = " SELECT * FROM mce "
        sqlstr += " WHERE mce_code = '" & myText(mceCode) & "' "
        sqlstr += " AND mce_index IN ( 'A', 'C' ) "
        sqlstr += " ORDER BY mce_dup ASC "
        dt = My_SELECT(myCon, sqlstr, WSREC.DBDir)

        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If

        For Each dRow As DataRow In dt.Rows
            ' jyR1 is reused for every component row, so Initialize clears the previous row's
            ' fields before they are refilled.
            jyR1.Initialize()
            jyR1.Gubun = "1"
            jyR1.Code = Trim(dRow.Item("mce_yscode") & "")
            jyR1.Bigub = Trim(dRow.Item("mce_gupyeo") & "")
            jyR1.Dosaage = CDbl(dRow.Item("mce_ilto"))
            jyR1.Times = CInt(dRow.Item("mce_haesu"))
            jyR1.Day = ijR.Day
            jyR1.Usag = Trim(dRow.Item("mce_yongbup") & "")
            jyR1.Remark = Trim(dRow.Item("mce_chamgo") & "")
            ' A component with no drug code but with a remark is kept as a remark-only line: Gubun
            ' "8" and code ".", so the note still reaches jyRecordSetting.
            If Trim(jyR1.Code) = "" And Trim(jyR1.Remark) <> "" Then
                jyR1.Gubun = "8"
                jyR1.Code = "."
            End If
            jyRecordSetting(jyR, jyR1, msR, bjR, jrR, clsCalculate, oHanbang)
        Next

        dt = Nothing
        Exit Sub

    End Sub

    ''' <summary>
    ''' Escapes a value for a MySQL string literal through MySqlHelper; a Nothing value becomes an
    ''' empty string instead of failing.
    ''' </summary>
    Private Shared Function myText(ByVal value As String) As String
        Return MySqlHelper.EscapeString(If(value, ""))
    End Function

    ''' <summary>
    ''' Prepares a value for a SQL Server string literal by doubling single quotes; Nothing becomes
    ''' an empty string.
    ''' </summary>
    Private Shared Function msText(ByVal value As String) As String
        Return If(value, "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Works out how many days of a line remain after dcDosage units were stopped. Example: Dosage
    ''' 3, Day 5, dcDosage 4 gives j = 11 and Int(11/3) = 3. The remainder of 2 adds a fourth day,
    ''' and lastIlto is set to 2. The function returns 4. When j divides evenly, lastIlto is left
    ''' unchanged. When nothing remains (j &lt;= 0), it returns 0.
    ''' </summary>
    Private Function dcCalculate(ByVal Dosage As Double, Day As Integer, dcDosage As Double, ByRef lastIlto As Double) As Integer
        Dim j As Double
        Dim lastDay As Integer

        j = Dosage * Day - dcDosage

        If j <= 0 Then
            dcCalculate = 0
        Else
            lastDay = Int(j / Dosage)
            If j - Dosage * lastDay > 0 Then
                lastDay = lastDay + 1
                lastIlto = j - Dosage * (lastDay - 1)
            End If
            dcCalculate = lastDay
        End If

        Exit Function
    End Function

    ''' <summary>
    ''' Returns False with Maxil 0 when the day has no oijam rows or no line with positive days.
    ''' Otherwise it writes the jy rows and returns True, with Maxil set to the longest drug line.
    ''' </summary>
    Private Function ibwonJyConvEMR(msCon As SqlConnection, ocsCon As SqlConnection, msR As monthSelectRecord, bjR As brainJinryoRecord,
                                    jrR As jrRecord, ByRef Maxil As Integer, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim dt As DataTable
        Dim sqlstr As String
        Dim jyR() As jyRecord = Nothing
        Dim ijR As ijamRecord = New ijamRecord
        Dim clsCalculate As Object = Nothing
        Dim tUbound As Integer = 0
        Dim repeatYn As Boolean = False

        Maxil = 0
        jyR = Nothing
        ' ReDim Preserve on Nothing creates a one-slot array. Slot 0 stays empty because every
        ' loop over jyR starts at 1.
        ReDim Preserve jyR(0)

        ' On a discharge day, the discharge dispensing-fee line is appended before any order
        ' lines.
        If (bjR.teChongto > 0) Then
            tewonTalmeroInsertEMR(jyR, msR, jrR)
        End If

        '입원 투약 변환부분
        sqlstr = " SELECT * FROM oijam "
        sqlstr += vbLf & " WHERE ijam_cham = '" & msText(bjR.Cham) & "' "
        sqlstr += vbLf & " AND ijam_in_date = '" & msText(bjR.Ibymd) & "' "
        sqlstr += vbLf & " AND ijam_date = '" & msText(jrR.Ymd) & "' "
        sqlstr += vbLf & " AND ijam_dctr = '" & msText(bjR.ID) & "' "
        sqlstr += vbLf & " ORDER BY ijam_cnt ASC "
        dt = MSSQL_SELECT(ocsCon, sqlstr, "")

        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Function
        End If

        ' The calculation object is loaded by reflection once per call and passed to every
        ' jyRecordSetting for this day.
        clsCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        tUbound = 0
        For Each dRow As DataRow In dt.Rows

            ijR = ijamReadFromDr(dRow)
            ' Lines with a stopped dosage get their Day replaced by the remaining days from
            ' dcCalculate. A line with nothing left is skipped entirely and does not count toward
            ' tUbound.
            If ijR.dcDosage > 0 Then '나머지 약제 재계산
                ijR.Day = dcCalculate(ijR.Dosaage, ijR.Day, ijR.dcDosage, ijR.lastIlto)
                If ijR.Day < 1 Then
                    Continue For
                End If
            End If

            ' tUbound becomes the longest Day among the kept lines. For lines of 3, 7 and 5 days,
            ' the repeat below runs 7 times.
            If ijR.Day > 0 And tUbound < ijR.Day Then tUbound = ijR.Day

            ' Gubun 3, 4 and 5 are bundle codes expanded from mce. For Gubun 6 and 61, eatCodeSeek
            ' replaces the code and fills eatBigubCode. When that is not empty, a second line is
            ' added with that code and Bigub "1".
            Select Case Trim(ijR.Gubun)
                Case "3", "4", "5"
                    jyRecordSettingFromMc(jyR, ijR, msR, bjR, jrR, clsCalculate, oHanbang)
                    Continue For
                Case "6", "61"
                    ijR.Code = eatCodeSeek(ocsCon, ijR.Code, jrR.Ymd, jrR.Yuhyung, ijR.eatBigubCode)
                    jyRecordSetting(jyR, ijR, msR, bjR, jrR, clsCalculate, oHanbang)
                    If Trim(ijR.eatBigubCode) = "" Then
                        Continue For
                    End If
                    ijR.Code = ijR.eatBigubCode
                    ijR.Bigub = "1"
                    jyRecordSetting(jyR, ijR, msR, bjR, jrR, clsCalculate, oHanbang)
                    Continue For
                Case Else
                    jyRecordSetting(jyR, ijR, msR, bjR, jrR, clsCalculate, oHanbang)
            End Select

        Next

        dt = Nothing
        clsCalculate = Nothing

        If tUbound < 1 Then
            ibwonJyConvEMR = False
            Exit Function
        End If

        ' Maxil returns the longest days of a drug line (03, 04), as ibwonJyConv does, before the
        ' repeat below counts the lines' days down.
        For i As Integer = 1 To UBound(jyR)
            If (Trim(jyR(i).hCode) = "03" Or Trim(jyR(i).hCode) = "04") And jyR(i).Chongto > Maxil Then Maxil = jyR(i).Chongto
        Next

        repeatYn = False
        ' A discharge day count means the lines are written once with their full Chongto. Any
        ' other day repeats them for tUbound days.
        If bjR.teChongto > 0 Then
            repeatYn = True
        End If

        Dim repeatChongto As Integer
        If repeatYn Then
            jyDateInsertEMR(msCon, bjR, jyR, msR.jyTable, msR, jrR, False, repeatYn, False, oHanbang)
        Else
            repeatChongto = tUbound '투약기간만큼 반복해준다.
            ibwonJyRepeatEMR(msCon, bjR, jyR, msR, jrR, repeatChongto, oHanbang)
        End If

        ibwonJyConvEMR = True

    End Function

    ''' <summary>
    ''' Writes the lines once per day for repeatChongto days, starting at jrR.Ymd. The first day
    ''' uses the existing jr row; each later day inserts a new jr row and hangs its jy rows on it.
    ''' After each day, every positive Chongto drops by 1, and jyDateInsertEMR skips lines that
    ''' reach 0. Example: lines of 3 and 1 days with repeatChongto 3 write both lines on day 1 and
    ''' only the 3-day line on days 2 and 3.
    ''' </summary>
    Private Sub ibwonJyRepeatEMR(msCon As SqlConnection, bjR As brainJinryoRecord, jyR() As jyRecord, msR As monthSelectRecord, jrR As jrRecord,
                                 repeatChongto As Integer, Optional ByVal oHanbang As Boolean = False)
        Dim wjrR As New jrRecord
        Dim jrTable As String = ""
        Dim jyTable As String = ""
        Dim oldjrTableYymm As String = ""
        Dim insertjr As Boolean = False
        Dim insertins As Boolean = False
        Dim wsDay As String = ""

        wsDay = jrR.Ymd
        wjrR = jrR

        For i As Integer = 1 To repeatChongto
            ' Table names follow the yyyymm of the current day. They are rebuilt, and their
            ' existence checked, only when the month changes during the repeat.
            If Trim(oldjrTableYymm) <> Microsoft.VisualBasic.Left(wsDay, 6) Then
                jrTable = "jr" & Microsoft.VisualBasic.Left(wsDay, 6)
                jyTable = "jy" & Microsoft.VisualBasic.Left(wsDay, 6)
                TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, jrTable, True)
                TableExist(myCon, msR.jinryoGu, msR.jinryoDbName, jyTable, True)

                oldjrTableYymm = Microsoft.VisualBasic.Left(wsDay, 6)
            End If

            insertjr = False
            If Trim(wsDay) <> Trim(jrR.Ymd) Then
                insertjr = True
            End If

            insertins = False
            ' Only the final repeated day is flagged as lastDay, which lets jyDateInsertEMR apply
            ' pIlto there.
            If i = repeatChongto Then
                insertins = True
            End If

            If insertjr Then
                ' Each new day starts from a fresh copy of the original jr record, so fields set
                ' for an earlier day do not carry over.
                wjrR = jrR
                wjrR.Auto = jrAutoSeek(msR.jinryoDbName, jrTable, wjrR.Saup, wjrR.Weibgu, wjrR.Chart, wjrR.Yuhyung, wjrR.Jinchal, wsDay)
                wjrR.Ymd = wsDay
                wjrR.Dd = Mid(wjrR.Ymd, 7, 2)
                jrTableInsert(msR.jinryoDbName, jrTable, wjrR)
                ' Auto is read again after the insert, so the jy rows of this day carry the key
                ' that jrAutoSeek returns for the newly inserted jr row.
                wjrR.Auto = jrAutoSeek(msR.jinryoDbName, jrTable, wjrR.Saup, wjrR.Weibgu, wjrR.Chart, wjrR.Yuhyung, wjrR.Jinchal, wsDay)
            End If
            jyDateInsertEMR(msCon, bjR, jyR, jyTable, msR, wjrR, insertjr, False, insertins, oHanbang)
            jyChongtoMinus(jyR)
            ' The yyyyMMdd string is formatted as a date, advanced one day and formatted back. The
            ' last day of a month rolls to the first of the next, which changes the table names on
            ' the next pass.
            wsDay = Format(DateAdd("d", 1, Format(Val(wsDay), "0000-00-00")), "yyyyMMdd")
        Next
    End Sub

    ''' <summary>
    ''' Counts down one day of every line still running; a line never goes below 0, and slot 0 is
    ''' skipped.
    ''' </summary>
    Private Sub jyChongtoMinus(jyR() As jyRecord)
        For i As Integer = 1 To UBound(jyR)
            If jyR(i).Chongto > 0 Then
                jyR(i).Chongto -= 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the jy_auto of the first matching row that is not marked dc '1', or 0 when none
    ''' matches. jyDateInsertEMR uses it to avoid inserting the same line twice for a chart and day.
    ''' </summary>
    Public Function jyExistSeek(ByVal dbName As String, ByVal jyTbl As String,
                                ByVal Saup As String, ByVal Weibgu As String, ByVal Chart As String,
                                ByVal Yuhyung As String, ByVal Jinchal As String,
                                ByVal Ymd As String, ByVal ysCode As String,
                                ByVal Ilto As Double, ByVal Haesu As Integer, ByVal Chongto As Integer) As Integer
        Dim dt1 As New DataTable
        Dim sqlstr As String

        sqlstr = " SELECT jy_auto FROM " & jyTbl & " "
        sqlstr += vbLf & " WHERE jy_saup = '" & myText(Saup) & "'"
        sqlstr += vbLf & "  AND jy_weibgu = '" & myText(Weibgu) & "' "
        sqlstr += vbLf & "  AND jy_chart = '" & myText(Chart) & "' "
        sqlstr += vbLf & "  AND jy_yuhyung = '" & myText(Yuhyung) & "' "
        sqlstr += vbLf & "  AND jy_jinchal = '" & myText(Jinchal) & "' "
        sqlstr += vbLf & "  AND jy_ymd = '" & myText(Ymd) & "' "
        sqlstr += vbLf & "  AND jy_yscode = '" & myText(ysCode) & "' "
        sqlstr += vbLf & "  AND jy_ilto = " & Ilto & " "
        sqlstr += vbLf & "  AND jy_haesu = " & Haesu & " "
        sqlstr += vbLf & "  AND jy_chongto = " & Chongto & " "
        sqlstr += vbLf & "  AND jy_dc <> '1' "

        dt1 = My_SELECT(myCon, sqlstr, dbName)

        If dt1.Rows.Count = 0 Then
            jyExistSeek = 0
        Else
            jyExistSeek = dt1.Rows(0).Item("jy_auto")
        End If
        dt1 = Nothing

    End Function

    ''' <summary>
    ''' Numbering continues from the highest Dup and sequence already stored for this chart and day,
    ''' so rows added on top of existing ones do not collide. Lines with Chongto below 1 are not
    ''' written.
    ''' </summary>
    Private Sub jyDateInsertEMR(msCon As SqlConnection, bjR As brainJinryoRecord, jyR() As jyRecord, jyTbl As String, msR As monthSelectRecord,
                                wjrR As jrRecord, repeatDay As Boolean,
                                tewonDay As Boolean, lastDay As Boolean, Optional ByVal oHanbang As Boolean = False)
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim i As Integer = 0
        Dim jyR1 As New jyRecord

        j = jyMaxDupSeekFromChart(msR.jinryoDbName, jyTbl, wjrR.Saup, wjrR.Weibgu, wjrR.Chart, wjrR.Yuhyung, wjrR.Jinchal, wjrR.Ymd)
        k = jyMaxSeqSeekFromChart(msR.jinryoDbName, jyTbl, wjrR.Saup, wjrR.Weibgu, wjrR.Chart, wjrR.Yuhyung, wjrR.Jinchal, wjrR.Ymd)

        For i = 1 To UBound(jyR)
            If jyR(i).Chongto < 1 Then Continue For
            jyR1 = jyR(i)
            jyR1.jrAuto = wjrR.Auto
            jyR1.Ymd = wjrR.Ymd
            jyR1.Dd = wjrR.Dd
            ' Outside the discharge path, each daily row records Chongto 1, because the repeat
            ' itself supplies the days.
            If tewonDay Then '퇴원일 경우 처방기간이 1보다 크면 퇴원약이다.
                If jyR1.Chongto > 1 Then
                    jyR1.TewonYak = "1"
                End If
            Else
                jyR1.Chongto = 1
            End If

            ' On a line's last repeated day a set pIlto replaces the daily dose.
            If (lastDay Or (Not tewonDay And jyR(i).Chongto = 1)) And jyR1.pIlto > 0 Then
                jyR1.Ilto = jyR1.pIlto
            End If

            ' Dup and the sequence advance for every line considered, including lines found to
            ' exist already and so not inserted.
            j = j + 1
            k = k + 1
            jyR1.Dup = j
            jyR1.mIlto = k
            ' A line is inserted only when no identical non-dc row exists. The hanbang flag picks
            ' between the two insert routines.
            jyR1.Auto = jyExistSeek(msR.jinryoDbName, jyTbl, wjrR.Saup, wjrR.Weibgu, wjrR.Chart, wjrR.Yuhyung, wjrR.Jinchal, wjrR.Ymd, jyR1.ysCode, jyR1.Ilto, jyR1.Haesu, jyR1.Chongto)
            If Not jyR1.Auto > 0 Then
                If Not oHanbang Then
                    jyTableInsert(msR.jinryoDbName, jyTbl, jyR1)
                Else
                    hjyTableInsert(msR.jinryoDbName, jyTbl, jyR1)
                End If
            End If
        Next i

        ' Self-pay conversion runs only for the first day's jr row and not for hanbang, and it
        ' receives the last Dup and sequence so its rows continue the numbering.
        If Not oHanbang And Not repeatDay Then
            brainSelfTalmeroConv(msCon, msR, bjR, wjrR, j, k)
        End If

    End Sub

    ''' <summary>
    ''' Appends one discharge dispensing-fee line at the end of the array. It copies the visit keys
    ''' from jrR and takes its Chongto from jrR.teChongto, so jyDateInsertEMR writes it with the
    ''' full discharge day count.
    ''' </summary>
    Private Sub tewonTalmeroInsertEMR(ByRef jyR() As jyRecord, msR As monthSelectRecord, jrR As jrRecord)
        Dim newjyR As New jyRecord
        Dim startIlsu As Integer

        startIlsu = UBound(jyR)
        newjyR.Initialize()
        newjyR.Auto = 0
        newjyR.jrAuto = jrR.Auto
        newjyR.Saup = jrR.Saup
        newjyR.Weibgu = jrR.Weibgu
        newjyR.Chart = jrR.Chart
        newjyR.Yuhyung = jrR.Yuhyung
        newjyR.Jinchal = jrR.Jinchal
        newjyR.Dd = Trim(jrR.Dd)
        newjyR.Ymd = Trim(jrR.Ymd)
        newjyR.ysCode = "00001000"
        newjyR.Myung = "퇴원약조제료"
        newjyR.Wecode = "*"
        newjyR.hCode = "03"
        newjyR.mCode = "22"
        newjyR.Ilto = 1
        newjyR.Haesu = 1
        newjyR.Chongto = jrR.teChongto
        newjyR.Htoyak = 1
        newjyR.OrderDay = newjyR.Ymd
        newjyR.OrderChongto = newjyR.Chongto
        newjyR.TewonYak = "1"
        newjyR.Etc8 = newjyR.Jinchal
        newjyR.Etc9 = jrR.Etc10
        newjyR.Etc10 = jrR.Etc11
        newjyR.rIlto = newjyR.Dup


        startIlsu = startIlsu + 1
        ReDim Preserve jyR(startIlsu)
        jyR(startIlsu) = newjyR

    End Sub

    ''' <summary>
    ''' Returns False when no visits fall between Fymd and Lymd, otherwise True after converting
    ''' every visit. The doctor's dctr_gwam string is compared with '80' to split hanbang visits
    ''' from the rest.
    ''' </summary>
    Private Function wereStart(msCon As SqlConnection, ocsCon As SqlConnection, msR As monthSelectRecord, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim cnt As Integer
        Dim dt As DataTable = Nothing
        Dim sqlstr As String
        Dim bjR As New brainJinryoRecord
        Dim jrR As New jrRecord
        Dim jnR As New jnRecord
        Dim oldWereKey As String = ""
        Dim oldWereBcode As String = ""
        Dim jyDup As Integer
        Dim jyMaxil As Integer
        Dim jcDup As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        sqlstr = " SELECT a.* FROM wojub a , wdctr b "
        sqlstr += vbLf & " WHERE a.ojub_dctr = b.dctr_key "
        If oHanbang Then
            sqlstr += vbLf & " AND b.dctr_gwam >= '80' "
        Else
            sqlstr += vbLf & " AND b.dctr_gwam < '80' "
        End If
        sqlstr += vbLf & " AND a.ojub_date >= '" & msText(msR.Fymd) & "' "
        sqlstr += vbLf & " AND a.ojub_date <= '" & msText(msR.Lymd) & "' "
        ' Sorting by patient, date and doctor keeps rows with the same key adjacent, which the
        ' single-write check on oldWereBcode relies on.
        sqlstr += vbLf & " ORDER BY a.ojub_cham ASC, a.ojub_date ASC, a.ojub_dctr ASC "
        dt = MSSQL_SELECT(msCon, sqlstr, "")

        If dt.Rows.Count < 1 Then
            dt = Nothing
            wereStart = False
            Exit Function
        End If

        wereStart = True

        Dim tCnt As Integer = dt.Rows.Count
        cnt = 0
        For Each dRow As DataRow In dt.Rows

            ' Lets the form repaint and handle input between visits during a long conversion.
            Application.DoEvents()
            cnt = cnt + 1

            bjR.Initialize()
            bjR.Cham = Trim(dRow.Item("ojub_cham") & "")
            bjR.Yymmdd = Trim(dRow.Item("ojub_date") & "")
            bjR.ID = Trim(dRow.Item("ojub_dctr") & "")
            bjR.Orgm = Trim(dRow.Item("ojub_orgm") & "")
            bjR.Jeung = Trim(dRow.Item("ojub_jeung") & "")
            bjR.Dae = Trim(dRow.Item("ojub_dae") & "")
            bjR.Part = Trim(dRow.Item("ojub_tprt") & "")
            bjR.Bohoja = Trim(dRow.Item("ojub_Bohoja") & "")
            bjR.Chojae = Trim(dRow.Item("ojub_chojae") & "")
            bjR.Juya = Trim(dRow.Item("ojub_Juya") & "")
            bjR.Time = Trim(dRow.Item("ojub_time") & "")
            bjR.Bunup = Trim(dRow.Item("ojub_exce") & "")
            bjR.mCode = Trim(dRow.Item("ojub_Mcode") & "")
            bjR.Preg = Trim(dRow.Item("ojub_Preg") & "")
            bjR.Chart = brainChartSeek(bjR.Cham)
            bjR.bPart = brainPartSeek(msCon, bjR.Orgm)

            oldWereKey = bjR.Cham & bjR.Yymmdd & bjR.ID
            jrStructureSetting(jrR, msR, bjR, dRow, "2", False)

            motherForm.lblinfosub.Text = "외래진료내역변환 => (" & cnt & "/" & tCnt & ")  변환년월:" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."
            jnR = jnRecordSetting(jrR)
            ' jc memo numbering restarts for each key.
            jcDup = 0
            ' The jn header and jc memos are written only for the first row of each
            ' patient/date/doctor key; later rows with the same key go straight to the js and jy
            ' conversions.
            If Trim(oldWereBcode) <> Trim(oldWereKey) Then
                jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)
                wereJcConv(msCon, msR, bjR, jrR, jcDup, oHanbang)
                oldWereBcode = oldWereKey
            End If

            '건강보험 자격조회내역 미저장 문제로 인하여 추가
            If Trim(jrR.Yuhyung) = "05" And Trim(jrR.Ymd) >= "20070701" Then
                nMessageSave(msCon, msR, bjR, jrR)
            End If

            '재진 정보 변환 처리
            wereJsConv(msCon, msR, bjR, jrR)
            ' jyMaxil is reset per visit, filled by wereJyConv and passed on to kbConv.
            jyMaxil = 0
            wereJyConv(msCon, msR, bjR, jrR, jyDup, jyMaxil, oHanbang)
            If Not oHanbang Then
                kbConv(msCon, msR, bjR, jrR, jyMaxil)
            End If

            With motherForm.barSub
                ' Percent of visits done; for example, visit 3 of 12 shows 25 %.
                .Value = CLng((cnt / tCnt) * 100)
                .Text = .Value & " %"
            End With

        Next

        dt = Nothing

    End Function

    ''' <summary>
    ''' Turns each wochb note row of the visit into one jc memo line with spCode MX999, using
    ''' GetStr(ochbRecord, 0) as the note text. ochb_hy_gubun '1' or '2' is chosen by the hanbang
    ''' flag. Rows with an empty ochb_ref1 are skipped without using a Dup number. Dup is ByRef, so
    ''' the caller sees the last number used. Returns False when no rows match.
    ''' </summary>
    Private Function wereJcConv(msCon As SqlConnection, msR As monthSelectRecord, bjR As brainJinryoRecord, jrR As jrRecord, ByRef Dup As Integer, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim sqlstr As String
        Dim dt As DataTable
        Dim ochbRecord As String
        Dim jcR As New jcRecord

        sqlstr = " SELECT * FROM wochb  "
        sqlstr += vbLf & " WHERE ochb_cham = '" & msText(bjR.Cham) & "' "
        ' ochb_yymm is compared with the full Yymmdd value of the visit.
        sqlstr += " AND ochb_yymm = '" & msText(bjR.Yymmdd) & "' "
        sqlstr += " AND ochb_tprt = '" & msText(bjR.Part) & "' "
        If Not oHanbang Then
            sqlstr += vbLf & " AND ochb_hy_gubun = '1' "
        Else
            sqlstr += vbLf & " AND ochb_hy_gubun = '2' "
        End If

        dt = MSSQL_SELECT(msCon, sqlstr, "")
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Function
        End If
        For Each dRow As DataRow In dt.Rows
            ochbRecord = Trim(dRow.Item("ochb_ref1") & "")
            If Trim(ochbRecord) = "" Then Continue For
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

            '전산코드 자동변환부분
            jcR.Dup = Dup
            jcR.chGubun = "1"
            jcR.spGubun = "1"
            jcR.spCode = "MX999"
            jcR.ysCode = ""
            jcR.jyDup = 0
            jcR.Chamgo = GetStr(ochbRecord, 0)
            jcR.Username = ""
            jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)

        Next

        dt = Nothing
        wereJcConv = True

    End Function

End Class
