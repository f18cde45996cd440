' Converts records read from a separate SQL Server source (through msCon and MSSQL_SELECT) into
' the local tables that the shared myCon connection writes to: evaluation list rows, a discharge
' medicine row, kb rows, nursing notes, vital signs and progress notes. Each converter copies key
' fields (saup, chart, yuhyung, jinchal and dates) from a jrRecord and often an neoJinryoRecord,
' then hands one filled record to a table insert routine. Sequence counters such as Dup, nsDup and
' progDup are passed ByRef or kept per call, so the caller controls numbering across rows. Vital
' signs use update-or-insert keyed by chart, date and time, while the other converters only
' insert.
Option Strict Off
Option Explicit On

Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmOtherType8
	Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' Builds one ltcDrgList row from the fixed-position text in naR.평가표내용(1). Characters 1-8 are
    ''' the date, followed by a run of one-character flags whose length depends on Index (6, 5 or
    ''' 3). The next character goes to Doctor and the 20 after that go to Tester. Returns True once
    ''' the row has been handed to ldlTableInsert, or False, with nothing inserted, for any Index
    ''' other than 1-3.
    ''' </summary>
    Private Function specifySave(naR As neoADRGRecord, njR As neoJinryoRecord, jrR As jrRecord, Index As Integer) As Boolean
        Dim lR As New ltcDrgListRecord
        With lR
            .Initialize()
            .Version = "090"
            .Saup = jrR.Saup
            .Chart = jrR.Chart
            .Yuhyung = jrR.Yuhyung
            .Ibymd = njR.Ibymd
            .Fibymd = njR.FIbymd
            .Startymd = njR.Startymd
            .Jinchal = jrR.Jinchal
            .Index = Index
            .Suname = jrR.Suname
            .Jumin = jrR.Jumin
            .Sex = jrR.Sex
            .Nai = jrR.Age
            .Byungsil = njR.bsCode
            ' Trim lets a padded "08 " match. Only that type uses SYoyangNo with a "0" appended,
            ' and every other type takes Yoyangno as stored.
            If Trim(.Yuhyung) = "08" Then
                .YoyangKiho = WKSREC(.Saup).SYoyangNo & "0"
            Else
                .YoyangKiho = WKSREC(.Saup).Yoyangno
            End If
            .Ymd = HMid(naR.평가표내용(1), 1, 8, False)
            .lineText = ""
            Select Case Index
                Case 1
                    ' Each flag becomes "Y" only when Val of the character is 1, so a blank or
                    ' non-digit gives "N". For example, with Index 3 and flags "101", lineText is
                    ' "Y/N/Y/" followed by Ymd.
                    .lineText = IIf(Val(HMid(naR.평가표내용(1), 9, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 10, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 11, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 12, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 13, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 14, 1, False)) = 1, "Y", "N") & "/" & .Ymd
                    ' Doctor and Tester start right after the last flag, so their offsets shift by
                    ' one for each flag fewer than Index 1 has (15 and 16 here, 14 and 15 for
                    ' Index 2, 12 and 13 for Index 3).
                    .Doctor = HMid(naR.평가표내용(1), 15, 1, False)
                    .Tester = HMid(naR.평가표내용(1), 16, 20, False)
                Case 2
                    .lineText = IIf(Val(HMid(naR.평가표내용(1), 9, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 10, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 11, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 12, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 13, 1, False)) = 1, "Y", "N") & "/" & .Ymd
                    .Doctor = HMid(naR.평가표내용(1), 14, 1, False)
                    .Tester = HMid(naR.평가표내용(1), 15, 20, False)
                Case 3
                    .lineText = IIf(Val(HMid(naR.평가표내용(1), 9, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 10, 1, False)) = 1, "Y", "N") & "/" &
                                IIf(Val(HMid(naR.평가표내용(1), 11, 1, False)) = 1, "Y", "N") & "/" & .Ymd
                    .Doctor = HMid(naR.평가표내용(1), 12, 1, False)
                    .Tester = HMid(naR.평가표내용(1), 13, 20, False)
                Case Else
                    Return False
            End Select
            .inUser = naR.작성자
            .inDate = naR.작성일자
            .encType = WSREC.Setup237
            ' Auto is looked up from key fields assigned above, so this seek must stay after those
            ' assignments and before the insert.
            .Auto = ldlAutoSeek(.Saup, .Chart, .Yuhyung, .Ibymd, .Startymd, .Index)
            ldlTableInsert(lR)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Dup is incremented before the row is built, so the new row and the caller both see the next
    ''' number. If the caller passes 3, the row gets Dup 4 and rIlto 4, and the caller's counter
    ''' becomes 4.
    ''' </summary>
    Private Sub tewonTalmeroInsert(msR As monthSelectRecord, jrR As jrRecord, ByRef Dup As Integer)
        Dim jyR As New jyRecord
        Dup += 1
        With jyR
            .Initialize()
            .Auto = 0
            .jrAuto = jrR.Auto
            .Saup = jrR.Saup
            .Weibgu = jrR.Weibgu
            .Chart = jrR.Chart
            .Yuhyung = jrR.Yuhyung
            .Jinchal = jrR.Jinchal
            .Dd = Trim(jrR.Dd)
            .Ymd = Trim(jrR.Ymd)
            .Dup = Dup
            ' Fixed code values mark this as the discharge medicine row. Wecode "*" is what keeps
            ' kbConv's gyobu update from touching it.
            .ysCode = "00001000"
            .Myung = "퇴원약조제료"
            .Wecode = "*"
            .hCode = "03"
            .mCode = "22"
            .Ilto = 1
            .Haesu = 1
            ' Quantity is one per dose and one dose per day, and the total days come from
            ' jrR.teChongto. OrderChongto copies that total.
            .Chongto = jrR.teChongto
            .Htoyak = 1
            .OrderDay = .Ymd
            .OrderChongto = .Chongto
            .TewonYak = "1"
            .Etc8 = .Jinchal
            .Etc9 = jrR.Etc10
            .Etc10 = jrR.Etc11
            .rIlto = .Dup
            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        End With
        jyR = Nothing
    End Sub
    ''' <summary>
    ''' Inserts one kb row from the prescription fields of njR. It then stamps the same Gyobu value
    ''' onto every jy row of that visit, matched on saup, weibgu, chart, yuhyung, jinchal and ymd,
    ''' whose hcode is 03 or 04. The insert and the update are independent statements, and the shown
    ''' code returns True on every path.
    ''' </summary>
    Private Function kbConv(msCon As SqlClient.SqlConnection, msR As monthSelectRecord, njR As neoJinryoRecord, jrR As jrRecord) As Boolean
        Dim kbR As New kbRecord
        Dim sqlstr As String = ""
        With kbR
            .Initialize()
            .jrAuto = jrR.Auto
            .Saup = jrR.Saup
            .Weibgu = jrR.Weibgu
            .Chart = jrR.Chart
            .Yuhyung = jrR.Yuhyung
            .Jinchal = jrR.Jinchal
            .Dd = Trim(jrR.Dd)
            .Ymd = Trim(jrR.Ymd)
            .Gyobu = njR.처방전교부번호
            .Gigan = njR.처방전기간
            .Chongto = njR.처방일수
            kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)
            sqlstr = " UPDATE " & msR.jyTable & " SET "
            ' Gyobu is concatenated without quotes, so it goes into the statement as a bare value.
            sqlstr &= vbLf & " jy_gyobu = " & .Gyobu & " "
            sqlstr &= vbLf & " WHERE jy_saup = '" & Replace(jrR.Saup, "'", "''") & "' "
            sqlstr &= vbLf & " AND jy_weibgu = '" & Replace(jrR.Weibgu, "'", "''") & "' "
            sqlstr &= vbLf & " AND jy_chart = '" & Replace(jrR.Chart, "'", "''") & "' "
            sqlstr &= vbLf & " AND jy_yuhyung = '" & Replace(jrR.Yuhyung, "'", "''") & "' "
            sqlstr &= vbLf & " AND jy_jinchal = '" & Replace(jrR.Jinchal, "'", "''") & "' "
            sqlstr &= vbLf & " AND jy_ymd = '" & Replace(jrR.Ymd, "'", "''") & "' "
            ' Rows with a non-empty wecode never match, so the discharge medicine row from
            ' tewonTalmeroInsert (wecode "*") keeps no gyobu number.
            sqlstr &= vbLf & " AND (( jy_hcode = '03' OR jy_hcode = '04') AND jy_wecode = '' ) "
            My_EXECUTE(myCon, sqlstr, msR.jinryoDbName)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Returns the trimmed 이름 of the first row whose 사용자ID matches, or "" when no row matches.
    ''' Appending "" turns a DBNull name into an empty string instead of failing.
    ''' </summary>
    Private Function neoUserNameSeek(msCon As System.Data.SqlClient.SqlConnection, 수정자ID As String) As String
        Dim sqlstr As String = " SELECT * FROM tb_사용자정보  "
        sqlstr &= " WHERE 사용자ID = '" & Replace(수정자ID, "'", "''") & "' "

        Dim dt As DataTable = MSSQL_SELECT(msCon, sqlstr, "")
        If dt.Rows.Count < 1 Then
            Return ""
        End If
        Return Trim(dt.Rows(0).Item("이름") & "")
    End Function

    ''' <summary>
    ''' Rows whose 처치기록 and 일지내용 are both blank are skipped before nsDup is advanced, so the
    ''' inserted notes keep consecutive Dup numbers.
    ''' </summary>
    Private Sub nsConvFromDr(dR As DataRow, njR As neoJinryoRecord, jrR As jrRecord, Nurse As String, ByRef nsDup As Integer)
        Dim nsR As New nsRecord
        Dim 처치기록 As String = ""
        Dim 일지내용 As String = ""
        일지내용 = Trim(dR.Item("일지내용") & "")
        처치기록 = Trim(dR.Item("처치기록") & "")
        If Trim(처치기록) = "" And Trim(일지내용) = "" Then
            Exit Sub
        End If
        nsDup += 1
        With nsR
            .Initialize()
            .Shift = "D"
            .Auto = 0
            .Saup = jrR.Saup
            .Chart = jrR.Chart
            .Ibymd = njR.FIbymd
            ' Dashes and colons are stripped, so a date such as "yyyy-MM-dd" becomes "yyyyMMdd"
            ' and a time "09:30" becomes "0930".
            .Ymd = Replace(Trim(dR.Item("기록일") & ""), "-", "")
            .Dup = nsDup
            .Time = Replace(Trim(dR.Item("기록시간") & ""), ":", "")
            .Teymd = ""
            .Yuhyung = ""
            .bsCode = ""
            .Jinchal = ""
            .Suname = ""
            .Jumin = ""
            .Nurse = Nurse
            .Weymd = ""
            ' Both text bodies pass through modCommon.SqlStr before storage, the same way progress
            ' notes do.
            .Neyong1 = modCommon.SqlStr(처치기록, 0)
            .Neyong2 = modCommon.SqlStr(일지내용, 0)
            .Username = Trim(dR.Item("수정자ID") & "")
            .ntpsAuto = 0
            .Etc1 = ""
            .Etc2 = ""
            .Etc3 = ""
            .Etc4 = ""
            .Etc5 = ""
            .NeyongRTF1 = ""
            .NeyongRTF2 = ""
            .inDate = ""
            .upDate = ""
            .dcDate = ""
            .upUser = ""
            .dcUser = ""
            .inSign = ""
            .upSign = ""
            .dcSign = ""
            .inCert = ""
            .upCert = ""
            .dcCert = ""
            .Etc6 = ""
            .Etc7 = ""
            .Etc8 = ""
            .Etc9 = ""
            .Etc10 = ""
            ' These three fields were blanked earlier in the block. They are set here last, so the
            ' jrR values are the ones stored.
            .Suname = jrR.Suname
            .Yuhyung = jrR.Yuhyung
            .Jinchal = jrR.Jinchal
            nsTableInsert(nsR)
        End With
    End Sub
    ''' <summary>
    ''' nsDup starts at 0 on each call, so note numbering restarts for every chart, 입원ID and date.
    ''' Ordering by 기록번호 makes Dup follow the source record order.
    ''' </summary>
    Private Sub nsConvOne(msCon As SqlClient.SqlConnection, njR As neoJinryoRecord, jrR As jrRecord)
        Dim nsDup As Integer = 0
        Dim sqlstr As String = " SELECT * FROM tb_간호일지  "
        sqlstr &= " WHERE 챠트번호 = '" & Replace(njR.챠트번호, "'", "''") & "' "
        sqlstr &= " AND 입원ID = '" & Replace(njR.입원ID, "'", "''") & "' "
        sqlstr &= " AND 기록일 = '" & Replace(njR.진료일자, "'", "''") & "' "
        sqlstr &= " ORDER BY 기록번호 ASC "
        Dim dt As DataTable = MSSQL_SELECT(msCon, sqlstr, "")
        If dt.Rows.Count < 1 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If
        Dim Nurse As String
        For Each dR As DataRow In dt.Rows
            ' The writer's display name is looked up with one query per row, keyed by that row's
            ' 수정자ID.
            Nurse = neoUserNameSeek(msCon, Trim(dR.Item("수정자ID") & ""))
            nsConvFromDr(dR, njR, jrR, Nurse, nsDup)
        Next
        dt.Dispose()
        dt = Nothing
    End Sub
    ''' <summary>
    ''' Rows are ordered by time and then by vital code. Because vsConvFromDr merges rows that share
    ''' a time, the first code at a given time creates the vs row and later codes update it.
    ''' </summary>
    Private Sub vsConvOne(msCon As SqlClient.SqlConnection, njR As neoJinryoRecord, jrR As jrRecord)
        Dim sqlstr As String = " SELECT * FROM tb_인적사항_바이탈  "
        sqlstr &= " WHERE 챠트번호 = '" & Replace(njR.챠트번호, "'", "''") & "' "
        sqlstr &= " AND 등록일자 = '" & Replace(njR.진료일자, "'", "''") & "' "
        sqlstr &= " ORDER BY 등록시간 ASC, 바이탈코드 ASC "
        Dim dt As DataTable = MSSQL_SELECT(msCon, sqlstr, "")
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If
        Dim Nurse As String
        For Each dR As DataRow In dt.Rows
            Nurse = neoUserNameSeek(msCon, Trim(dR.Item("수정ID") & ""))
            vsConvFromDr(dR, njR, jrR, Nurse)
        Next
        dt = Nothing
    End Sub
    ''' <summary>
    ''' Splits a "high/low" reading on the slash, so "120/80" gives bpHigh "120" and bpLow "80".
    ''' Without a slash, bpLow keeps whatever value the caller passed in. A non-blank part that is
    ''' not numeric is replaced by NumericValue of it.
    ''' </summary>
    Private Sub bpSlice(Bp As String, ByRef bpHigh As String, ByRef bpLow As String)
        Dim ar() As String = Split(Bp, "/")
        bpHigh = ar(0)
        If UBound(ar) > 0 Then
            bpLow = ar(1)
        End If
        If Trim(bpHigh) <> "" Then
            If IsNumeric(bpHigh) = False Then
                bpHigh = NumericValue(bpHigh)
            End If
        End If
        If Trim(bpLow) <> "" Then
            If IsNumeric(bpLow) = False Then
                bpLow = NumericValue(bpLow)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Vital code 10 fills Hulap1, Hulap2, Maekbak, Cheon and Hohup from 바이탈01-04. Code 12 adds
    ''' Weight from 바이탈05, and code 13 fills only Glucose. Any other code returns before anything is
    ''' written.
    ''' </summary>
    Private Sub vsConvFromDr(dR As DataRow, njR As neoJinryoRecord, jrR As jrRecord, Nurse As String)
        Dim vsR As New vsRecord
        Dim sqlstr As String = ""
        With vsR
            Dim vitalCode As Integer = dR.Item("바이탈코드")
            .Initialize()
            .Auto = 0
            .Saup = jrR.Saup
            .Chart = jrR.Chart
            .Ibymd = njR.FIbymd
            .Ymd = Replace(Trim(dR.Item("등록일자") & ""), "-", "")
            .Time = Replace(Trim(dR.Item("등록시간") & ""), ":", "")
            .Nurse = Nurse
            Select Case vitalCode
                Case 10
                    ' The first slash part goes to Hulap2 and the second to Hulap1.
                    bpSlice(Trim(dR.Item("바이탈01") & ""), .Hulap2, .Hulap1)
                    .Maekbak = Trim(dR.Item("바이탈02") & "")
                    .Cheon = Trim(dR.Item("바이탈03") & "")
                    .Hohup = Trim(dR.Item("바이탈04") & "")
                Case 12
                    bpSlice(Trim(dR.Item("바이탈01") & ""), .Hulap2, .Hulap1)
                    .Maekbak = Trim(dR.Item("바이탈02") & "")
                    .Cheon = Trim(dR.Item("바이탈03") & "")
                    .Hohup = Trim(dR.Item("바이탈04") & "")
                    .Weight = Trim(dR.Item("바이탈05") & "")
                Case 13
                    .Glucose = Trim(dR.Item("바이탈01") & "")
                Case Else
                    Exit Sub
            End Select
            .Username = Trim(dR.Item("수정ID") & "")
            .Shift = "D"
            .Suname = jrR.Suname
            .Yuhyung = jrR.Yuhyung
            .Jinchal = jrR.Jinchal
            ' A parseable 수정일자 is normalised to yyyyMMddHHmmss. Otherwise the raw text is kept as
            ' is.
            If IsDate(dR.Item("수정일자")) Then
                .inDate = Format(CDate(dR.Item("수정일자")), "yyyyMMddHHmmss")
            Else
                .inDate = Trim(dR.Item("수정일자") & "")
            End If
            ' An existing vs row with the same chart, date and time gets only this code's columns
            ' updated. For example, a code 10 reading at 0930 inserts a row, and a code 13 reading
            ' at 0930 then sets vs_glucose on that same row instead of adding a second one.
            .Auto = vsAutoSeek(.Chart, .Ymd, .Time)
            If .Auto > 0 Then
                sqlstr = " UPDATE vs SET "
                Select Case vitalCode
                    Case 10
                        sqlstr &= " vs_hulap1 = '" & Replace(.Hulap1, "'", "''") & "', "
                        sqlstr &= " vs_hulap2 = '" & Replace(.Hulap2, "'", "''") & "', "
                        sqlstr &= " vs_maekbak = '" & Replace(.Maekbak, "'", "''") & "', "
                        sqlstr &= " vs_cheon = '" & Replace(.Cheon, "'", "''") & "', "
                        sqlstr &= " vs_hohup = '" & Replace(.Hohup, "'", "''") & "' "
                    Case 12
                        sqlstr &= " vs_hulap1 = '" & Replace(.Hulap1, "'", "''") & "', "
                        sqlstr &= " vs_hulap2 = '" & Replace(.Hulap2, "'", "''") & "', "
                        sqlstr &= " vs_maekbak = '" & Replace(.Maekbak, "'", "''") & "', "
                        sqlstr &= " vs_cheon = '" & Replace(.Cheon, "'", "''") & "', "
                        sqlstr &= " vs_hohup = '" & Replace(.Hohup, "'", "''") & "', "
                        sqlstr &= " vs_weight = '" & Replace(.Weight, "'", "''") & "' "
                    Case 13
                        sqlstr &= " vs_glucose = '" & Replace(.Glucose, "'", "''") & "' "
                End Select
                sqlstr &= " WHERE vs_auto = " & .Auto & " "
                My_EXECUTE(myCon, sqlstr, WSREC.DBDir)
            Else
                vsTableInsert(vsR)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Finds the it/ich pair for the chart and admission date whose period covers Ymd, meaning a
    ''' start on or before Ymd and an end that is empty or on or after it. It also requires ch_jabo
    ''' below '1'. These are string comparisons, so the dates must share one fixed-width format such
    ''' as yyyyMMdd. The latest start wins, and all three outputs become "" when nothing matches.
    ''' </summary>
    Private Sub itDataSeek(Chart As String, Ibymd As String, Ymd As String, ByRef Suname As String, ByRef Yuhyung As String, ByRef Jinchal As String)
        Dim sqlstr As String = " SELECT * FROM it, ich "
        sqlstr &= " WHERE it_auto = ch_itauto "
        sqlstr &= " AND it_chart = '" & Replace(Chart, "'", "''") & "' "
        sqlstr &= " AND it_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        sqlstr &= " AND ch_startymd <= '" & Replace(Ymd, "'", "''") & "' "
        sqlstr &= " AND ( ch_endymd = '' OR ( ch_endymd <> '' AND ch_endymd >= '" & Replace(Ymd, "'", "''") & "' ) ) "
        sqlstr &= " AND ch_jabo < '1' "
        sqlstr &= " ORDER BY ch_startymd DESC "

        Dim dt As DataTable = My_SELECT(myCon, sqlstr, WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            Suname = ""
            Yuhyung = ""
            Jinchal = ""
        Else
            Suname = Trim(dt.Rows(0).Item("it_suname") & "")
            Yuhyung = Trim(dt.Rows(0).Item("ch_yuhyung") & "")
            Jinchal = Trim(dt.Rows(0).Item("it_jinchal") & "")
        End If
        dt = Nothing
    End Sub
    ''' <summary>
    ''' progDup is read but not changed here, so the caller advances it between notes. Jinchal, the
    ''' registrant ID and the registration date come from the parameters, not from jrR.
    ''' </summary>
    Private Sub progConvFromDr(
        dR As DataRow,
        jrR As jrRecord,
        ByRef progDup As Integer,
        progTime As String,
        Progress As String,
        progressRTF As String,
        등록자ID As String,
        등록일자 As String,
        Jinchal As String)
        ' Gubun is always "A". The registrant ID fills both Username and inUser.
        Dim prR As New progressNoteRecord
        With prR
            .Initialize()
            .Auto = 0
            .Gubun = "A"
            .Saup = jrR.Saup
            .Weibgu = jrR.Weibgu
            .Chart = jrR.Chart
            .Yuhyung = jrR.Yuhyung
            .Jinchal = Jinchal
            .Ymd = jrR.Ymd
            .Dup = progDup
            .Time = progTime
            .Progess = modCommon.SqlStr(Progress, 0)
            .Rtf = modCommon.SqlStr(progressRTF, 0)
            .Username = 등록자ID
            .Etc1 = ""
            .Etc2 = ""
            .Etc3 = ""
            .Etc4 = ""
            .Etc5 = ""
            .Dc = ""
            .inDate = 등록일자
            .upDate = ""
            .dcDate = ""
            .inUser = 등록자ID
            .upUser = ""
            .dcUser = ""
            .inSign = ""
            .upSign = ""
            .dcSign = ""
            .inCert = ""
            .upCert = ""
            .dcCert = ""
            .Etc6 = ""
            .Etc7 = ""
            .Etc8 = ""
            .Etc9 = ""
            .Etc10 = ""
            ' Auto is sought with every key field, Dup included, after they are all set and just
            ' before progressNoteTableInsert receives the record.
            .Auto = progAutoSeek(.Gubun, .Saup, .Weibgu, .Chart, .Yuhyung, .Jinchal, .Ymd, .Dup)
            progressNoteTableInsert(prR)
        End With
    End Sub
End Class
