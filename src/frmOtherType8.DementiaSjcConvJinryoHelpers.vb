' Converts records read through an SQL Server connection into this program's own tables, and
' updates patient, insurance and monthly visit tables from a visit record. dementiaResultListConv
' copies dementia test results into dementiaresultlist, and sjcConv copies memo rows into sjc.
' Both create their target table with TableExist before inserting, and both report progress
' through motherForm's bar and labels. injukUpdate and bhAddInsert apply a jrRecord to the wj, sw
' and bh tables through myCon. monthSelectRecordSetting builds the date range and table names for
' one month of the span held in the shared selR.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon.modCommon
Imports pelnodexModCommon.ADO_DB
Imports pelnodexVarSetup.ClsSetNeoWinSET
Imports pelnodexModComRecord.modComStructure
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports milaVia.modOtherStructure
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.JaboModule

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Rows are read in chart and test-date order. A row is skipped, with no insert, when its chart
    ''' is blank, when neoChartSeek finds no local chart, or when its test date is not a valid date.
    ''' Skipped rows still advance the progress bar.
    ''' </summary>
    Private Sub dementiaResultListConv(ByVal msCon As SqlConnection)
        Dim dtSource As DataTable
        Dim sqlstr As String
        Dim wCount As Integer
        Dim j As Integer
        Dim drlR As dementiaResultList
        drlR = New dementiaResultList
        Dim hChart As String
        Dim WGender As String = ""
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "dementiaresultlist", True)


        sqlstr = " SELECT * FROM tb_치매검사결과 "
        sqlstr = sqlstr & " ORDER BY 챠트번호 ASC, mmse검사실시일 ASC "

        ' An empty result shows a message and ends the conversion before the progress loop starts.
        dtSource = MSSQL_SELECT(msCon, sqlstr, "")
        If dtSource.Rows.Count < 1 Then
            MsgBox("치매검사결과 자료가 없습니다.!!", vbInformation + vbOKOnly, "한 결 정 보 (주)")
            dtSource = Nothing
            Exit Sub
        End If
        wCount = dtSource.Rows.Count
        j = 0
        For Each DR As DataRow In dtSource.Rows
            ' DoEvents keeps the form responsive and lets the label and bar repaint during a long
            ' loop.
            Application.DoEvents()
            j = j + 1
            hChart = Trim(DR("챠트번호") & "")
            If Trim(hChart) = "" Then GoTo nextJ
            With drlR
                Call .Initialize()
                .Auto = 0
                .jrAuto = 0
                .Check = ""
                .Saup = "01"
                .Weibgu = "1"
                .Chart = neoChartSeek(hChart)
                If Trim(.Chart) = "" Then GoTo nextJ
                .Symd = Replace(Trim(DR("mmse검사실시일") & ""), "-", "")
                ' Val drops the dashes and Format rebuilds the value as ####-##-##. IsDate then
                ' rejects eight-digit values that are not real dates, such as one with month 13.
                If Not IsDate(Format(Val(.Symd), "0000-00-00")) Then GoTo nextJ
                ' The end date is six months after the test date, stored in the same yyyyMMdd form
                ' as Symd.
                .Eymd = Format(DateAdd("m", 6, Format(Val(.Symd), "0000-00-00")), "yyyyMMdd")
                ' wjSunameSeek also supplies WGender, which AgeCalculate uses on the next line.
                ' Only the first three characters of the age text are passed to Val.
                .Suname = wjSunameSeek(.Chart, .Sex, WGender)
                .Age = Val(Strings.Left(AgeCalculate(.Symd, WGender), 3))
                .bsCode = ""
                .MMSE = Trim(DR("mmse검사결과") & "")
                .CDR = Trim(DR("cdr검사결과") & "")
                .GDS = Trim(DR("gds검사결과") & "")
                .Nurse = ""
                .Dc = "0"
                .inDate = ""
                .inUser = ""
                ' A bs code is looked up only when ibymdSeekFromDate returns an admission date.
                .Ibymd = ibymdSeekFromDate(.Chart, .Symd, "", .itAuto, "")
                If Trim(.Ibymd) <> "" Then
                    .bsCode = bsCodeSeek(myCon, .Chart, .Ibymd, .Symd, "")
                End If

                motherForm.lblInfoSub.Text = "치매검사결과 자료변환 (" & j & "/" & wCount & ") => " & "차트번호:" & .Chart & " 수진자명:" & .Suname & " 입력일자" & .Symd
                Call drlTableInsert(drlR)
            End With
nextJ:
            With motherForm.barSub
                ' The percentage is j over wCount, rounded by CLng to the nearest even number on a
                ' tie. For example, j=3 and wCount=8 gives 37.5, which becomes 38.
                .Value = CLng(j / wCount * 100)
                .Text = .Value & " %"
            End With
        Next
        dtSource = Nothing
        MsgBox("변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "한 결 정 보 (주)")
    End Sub
    ''' <summary>
    ''' Copies memo rows into sjc. A row is skipped when its chart number has no match from
    ''' neoChartSeek.
    ''' </summary>
    Private Sub sjcConv(ByVal msCon As SqlConnection)
        Dim dtSource As DataTable
        Dim sqlstr As String
        Dim wCount As Integer
        Dim j As Integer
        Dim sjcR As sjcRecord
        sjcR = New sjcRecord
        Dim hChart As String
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)
        sqlstr = " SELECT * FROM tb_기타메모내용 "
        sqlstr = sqlstr & " ORDER BY 메모종류ID ASC, 챠트번호 ASC "

        dtSource = MSSQL_SELECT(msCon, sqlstr, "")
        If dtSource.Rows.Count < 1 Then
            MsgBox("주요증상 자료가 없습니다.!!", vbInformation + vbOKOnly, "한 결 정 보 (주)")
            dtSource = Nothing
            Exit Sub
        End If
        wCount = dtSource.Rows.Count
        j = 0
        For Each DR As DataRow In dtSource.Rows
            Application.DoEvents()
            j = j + 1
            hChart = Trim(DR("챠트번호") & "")

            With sjcR
                Call .Initialize()
                .Index = "0"
                ' A memo type ID of 2 maps to Index "1"; every other type keeps "0".
                If Trim(DR("메모종류ID") & "") = 2 Then .Index = "1"
                .Chart = neoChartSeek(hChart)
                If Trim(.Chart) = "" Then GoTo nextJ

                .Jc = GetStr(Trim(DR("메모내용") & ""), 0)
                .Rtf = ""
                .Etc1 = ""
                .Etc2 = ""
                .Etc3 = ""
                motherForm.lblInfoSub.Text = "주요증상 변환 (" & j & "/" & wCount & ") => " & "차트번호:" & .Chart
                Call sjcTableInsert(sjcR)
            End With
nextJ:
            With motherForm.barSub
                .Value = CLng(j / wCount * 100)
                .Text = .Value & " %"
            End With
        Next
        dtSource = Nothing
        MsgBox("주요증상 변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "한 결 정 보 (주)")
    End Sub

    ''' <summary>
    ''' Doubles backslashes and single quotes so that a value can sit inside a quoted SQL literal.
    ''' Appending "" turns Nothing into an empty string.
    ''' </summary>
    Private Function SqlQuote(ByVal value As String) As String
        Return Replace(Replace(value & "", "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Each statement runs independently under Resume Next, so a failed update does not stop the
    ''' ones after it. Dates are yyyyMMdd strings, so string comparisons order them by date.
    ''' </summary>
    Private Sub injukUpdate(ByVal jrR As jrRecord)
        On Error Resume Next


        Dim sqlstr As String
        ' Sets the first visit date to this visit when the stored value is the fixed value in the
        ' condition or a later date. This keeps the earliest visit.
        sqlstr = " UPDATE wj SET "
        sqlstr = sqlstr & " wj_fymd = '" & SqlQuote(jrR.Ymd) & "' "
        sqlstr = sqlstr & " WHERE wj_chart = '" & SqlQuote(jrR.Chart) & "' "
        sqlstr = sqlstr & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & SqlQuote(jrR.Ymd) & "' ) "
        Call My_EXECUTE(myCon, sqlstr, WSREC.DBDir)

        ' Moves the last visit date forward only, so it keeps the latest visit.
        sqlstr = " UPDATE wj SET "
        sqlstr = sqlstr & " wj_lymd = '" & SqlQuote(jrR.Ymd) & "' "
        sqlstr = sqlstr & " WHERE wj_chart = '" & SqlQuote(jrR.Chart) & "' "
        sqlstr = sqlstr & " AND ( wj_lymd < '" & SqlQuote(jrR.Ymd) & "' OR wj_lymd = '') "
        Call My_EXECUTE(myCon, sqlstr, WSREC.DBDir)


        ' The condition uses <= because the previous update may already have set wj_lymd to Ymd.
        ' This way, diagnosis and department are still overwritten when this visit is the latest
        ' one.
        sqlstr = " UPDATE wj SET "
        sqlstr = sqlstr & " wj_jinchal = '" & SqlQuote(jrR.Jinchal) & "', "
        sqlstr = sqlstr & " wj_kwamok = '" & SqlQuote(jrR.Kwamok) & "', "
        sqlstr = sqlstr & " wj_lymd = '" & SqlQuote(jrR.Ymd) & "' "
        sqlstr = sqlstr & " WHERE wj_chart = '" & SqlQuote(jrR.Chart) & "' "
        sqlstr = sqlstr & " AND ( wj_lymd = '' OR wj_lymd <= '" & SqlQuote(jrR.Ymd) & "' ) "
        Call My_EXECUTE(myCon, sqlstr, WSREC.DBDir)

        sqlstr = " UPDATE sw SET "
        sqlstr = sqlstr & " bh_yuhyung = '" & SqlQuote(jrR.Yuhyung) & "', "
        sqlstr = sqlstr & " bh_jongbl = '" & SqlQuote(jrR.Jongbl) & "', "
        sqlstr = sqlstr & " bh_piboname = '" & SqlQuote(jrR.Piboname) & "', "
        sqlstr = sqlstr & " wj_lymd = '" & SqlQuote(jrR.Ymd) & "' "
        sqlstr = sqlstr & " WHERE wj_chart = '" & SqlQuote(jrR.Chart) & "' "
        sqlstr = sqlstr & " AND ( wj_lymd < '" & SqlQuote(jrR.Ymd) & "' OR wj_lymd = '' ) "
        Call My_EXECUTE(myCon, sqlstr, WSREC.DBDir)


        ' Lowers bh_chymd to this visit for the same chart and insurance type, keeping the
        ' earliest change date.
        sqlstr = " UPDATE bh SET "
        sqlstr = sqlstr & " bh_chymd = '" & SqlQuote(jrR.Ymd) & "' "
        sqlstr = sqlstr & " WHERE bh_chart = '" & SqlQuote(jrR.Chart) & "' "
        sqlstr = sqlstr & " AND bh_yuhyung = '" & SqlQuote(jrR.Yuhyung) & "' "
        sqlstr = sqlstr & " AND ( bh_chymd > '" & SqlQuote(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        Call My_EXECUTE(myCon, sqlstr, WSREC.DBDir)
        On Error GoTo 0
        Exit Sub

    End Sub
    ''' <summary>
    ''' Builds a bh row from the visit's insurance fields. Auto comes from bhAutoSeek just before
    ''' insertion.
    ''' </summary>
    Private Sub bhAddInsert(ByVal jrR As jrRecord)
        Dim bhR As bhRecord
        bhR = New bhRecord
        Dim wAuto As Double
        wAuto = wjAutoSeek(jrR.Chart)
        With bhR
            Call .Initialize
            .Auto = 0
            .wjAuto = wAuto
            .Chart = jrR.Chart
            .Chymd = jrR.Ymd
            .Yuhyung = jrR.Yuhyung
            .saupKiho = jrR.SaupKiho
            .Jungno = jrR.Jungno
            .Piboname = jrR.Piboname
            ' For type 07, Jungno goes to Upchemyung and Piboname goes to Sungkiho. Type 08 swaps
            ' that mapping. Both types then clear Jungno and Piboname. Type 06 instead forces
            ' saupKiho to "55".
            Select Case Trim(.Yuhyung)
                Case "06"
                    .saupKiho = "55"
                Case "07"
                    .Upchemyung = Trim(.Jungno)
                    .Sungkiho = Trim(.Piboname)
                    .Jungno = ""
                    .Piboname = ""
                Case "08"
                    .Upchemyung = Trim(.Piboname)
                    .Sungkiho = Trim(.Jungno)
                    .Jungno = ""
                    .Piboname = ""
            End Select
            .Kwange = "5"
            .Jongbl = jrR.Jongbl
            .encType = WSREC.Setup237

            .Auto = bhAutoSeek(.Chart, .Chymd, .Yuhyung)
            Call bhTableInsert(bhR)
        End With
        bhR = Nothing
    End Sub

    ''' <summary>
    ''' Gives the month Ym its own range inside selR's Symd–Eymd span. The start month begins at
    ''' Symd, the end month stops at Eymd, and other months run from day 01 to the day count from
    ''' NalsuGaesan2. When Symd and Eymd fall in the same month, the range is exactly Symd–Eymd.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, ByVal hanGubun As String) As Boolean
        With msR
            Call .Initialize()
            .Ym = Ym
            If Trim(Ym) = Trim(Strings.Left(selR.Symd, 6)) Then
                .Fymd = selR.Symd
                If Trim(Ym) = Trim(Strings.Left(selR.Eymd, 6)) Then
                    .Lymd = selR.Eymd
                Else
                    .Lymd = Ym & NalsuGaesan2(Val(Strings.Left(Ym, 4)), Val(Strings.Mid(Ym, 5, 2)))
                End If
            Else
                If Trim(Ym) = Trim(Strings.Left(selR.Eymd, 6)) Then
                    .Fymd = Ym & "01"
                    .Lymd = selR.Eymd
                Else
                    .Fymd = Ym & "01"
                    .Lymd = Ym & NalsuGaesan2(Val(Strings.Left(Ym, 4)), Val(Strings.Mid(Ym, 5, 2)))
                End If
            End If
            ' Each table name is a fixed prefix plus yyyyMM, so every month has its own set of
            ' seven tables.
            .jrTable = "jr" & Ym
            .jcTable = "jc" & Ym
            .jnTable = "jn" & Ym
            .jsTable = "js" & Ym
            .jyTable = "jy" & Ym
            .kbTable = "kb" & Ym
            .syTable = "sy" & Ym
            ' hanGubun "1" selects the MisDir database and the "hjinryo" kind. Any other value
            ' selects JinryoDir and "jinryo". Both append selR.Saup to the database name.
            If Trim(hanGubun) = "1" Then
                .jinryoDbName = WSREC.MisDir & selR.Saup
                .jinryoGu = "hjinryo"
            Else
                .jinryoDbName = WSREC.JinryoDir & selR.Saup
                .jinryoGu = "jinryo"
            End If
            ' All seven monthly tables are created if missing before the caller uses them. The
            ' function returns True on every path.
            Call TableExist(myCon, .jinryoGu, .jinryoDbName, .jrTable, True)

            Call TableExist(myCon, .jinryoGu, .jinryoDbName, .jcTable, True)

            Call TableExist(myCon, .jinryoGu, .jinryoDbName, .jnTable, True)

            Call TableExist(myCon, .jinryoGu, .jinryoDbName, .jsTable, True)
            Call TableExist(myCon, .jinryoGu, .jinryoDbName, .jyTable, True)

            Call TableExist(myCon, .jinryoGu, .jinryoDbName, .kbTable, True)
            Call TableExist(myCon, .jinryoGu, .jinryoDbName, .syTable, True)
            Return True
        End With
    End Function


End Class
