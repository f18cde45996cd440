' Converts one visit day of a patient's records from an SQL Server source into the target MySQL
' tables. Each converter reads the day's source rows, fills a record type and hands it to an
' insert helper. jsConv copies diagnoses. jyConv copies orders and reports the longest qualifying
' day count through maxChongto. kbConv writes the prescription header and stamps its number onto
' the day's jy rows, so it must run after jyConv and receive that count. progressConv and nsConv
' split interview records by kind into progress notes and nursing notes. Small helpers map codes
' and escape string literals for each database.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread

Imports GrapeCity.Spreadsheet
Imports GrapeCity.Spreadsheet.Data

Imports cspCalculateStructure
Imports cspModCommon.modCommon
Imports cspModComRecord
Imports cspModComRecord.MyDataSet
Imports DevComponents.DotNetBar
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports MySql.Data.MySqlClient

Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

    'TOMSSQL
    Private Function jsConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ajR As welvavikJinryoRecord,
                            ByVal jrR As clsCalculateStructure.jrRecord) As Boolean

        Dim dTable As DataTable : Dim sQuery As String
        ' Dup numbers the diagnoses in 최종번호 order starting at 1. It advances before the blank-code
        ' test, so a skipped row still uses up a number.
        Dim jsR As New clsCalculateStructure.jsRecord, Dup As Integer : Dup = 0
        sQuery = " SELECT * FROM 상병내역 "
        sQuery = sQuery & " WHERE 환자번호 = '" & msStr(ajR.aChart) & "' "
        sQuery = sQuery & " AND 외래입원 ='" & msStr(ajR.Weibgu) & "' "
        sQuery = sQuery & " AND 내원번호 = '" & msStr(ajR.inNumber) & "' "
        ' The day is held as yyyyMMdd digits. Val plus the custom format splits them as 12345678 →
        ' "1234-56-78", matching CONVERT style 23 (yyyy-mm-dd) on the source column.
        sQuery = sQuery & " AND CONVERT(VARCHAR(10), 개시일, 23) = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "
        sQuery = sQuery & " ORDER BY 최종번호 ASC "
        dTable = MSSQL_SELECT(msCon, sQuery, "")
        ' With no source diagnoses nothing is written and the caller gets False.
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If
        For Each tRow As DataRow In dTable.Rows
            Dup = Dup + 1
            ' The same jsR instance is reused for every row, so Initialize clears the previous
            ' row's fields first.
            jsR.Initialize()
            jsR.jrAuto = jrR.Auto
            jsR.Saup = Trim(jrR.Saup)
            jsR.Weibgu = Trim(jrR.Weibgu)
            jsR.Chart = Trim(jrR.Chart)
            jsR.Yuhyung = Trim(jrR.Yuhyung)
            jsR.Jinchal = Trim(jrR.Jinchal)
            jsR.Dd = Trim(jrR.Dd)
            jsR.Ymd = Trim(jrR.Ymd)
            jsR.Dup = Dup
            ' Dots are removed from the code, so "A12.3" is stored as "A123".
            jsR.skCode = Replace(Trim(tRow("상병코드") & ""), ".", "")
            jsR.Symd = jsR.Ymd
            jsR.Kwamok = Trim(tRow("진료과목") & "")
            jsR.Sanghae = Trim(tRow("상해외인") & "")
            jsR.SpecialCode = Trim(tRow("특정기호") & "")
            jsR.Result = "1"
            jsR.Username = ""
            jsR.Part = ""
            jsR.Js1 = ""
            jsR.Js2 = ""
            jsR.Js3 = ""
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11
            ' Rows whose code is blank after trimming are not inserted, but their Dup value is
            ' already spent.
            If Not Trim(jsR.skCode) = "" Then
                jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
            End If
        Next
        dTable = Nothing
        Return True
    End Function

    'TOOPENDENT
    Private Sub jyDateDelete(ByVal jinryoDbName As String, ByVal jyTable As String, ByVal jrR As clsCalculateStructure.jrRecord)

        ' Any error is caught and passed on, so callers can tell whether the old rows were
        ' removed.
        Try
            Dim sQuery As String
            ' Rows are matched on the visit record's Auto number (unquoted, so numeric), chart and
            ' day. The statement runs on the form's MySQL connection myCon, not on the source
            ' connection.
            sQuery = " DELETE FROM " & jyTable & " "
            sQuery = sQuery & " WHERE jy_jrauto = " & jrR.Auto & " "
            sQuery = sQuery & " AND jy_chart = '" & myStr(jrR.Chart) & "' "
            sQuery = sQuery & " AND jy_ymd = '" & myStr(jrR.Ymd) & "' "
            Call My_EXECUTE(myCon, sQuery, jinryoDbName)
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its original stack trace.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Copies one visit-day's orders (처방내역) into jy, after removing that day's earlier jy rows of
    ''' the visit record, so a second source row of the same day writes the same rows again. Dup
    ''' continues the caller's count. maxChongto returns the longest days among the rows that
    ''' kbConv stamps with the prescription number (hCode 03 or 04 with no Wecode).
    ''' </summary>
    Private Function jyConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ajR As welvavikJinryoRecord,
                            ByVal jrR As clsCalculateStructure.jrRecord, ByRef maxChongto As Integer, ByRef Dup As Integer) As Boolean

        Dim dTable As New DataTable : Dim sQuery As String
        Dim jyR As New clsCalculateStructure.jyRecord
        Dim wysR As clsCalculateStructure.wysRecord
        ' The calculator is loaded by reflection and held as Object, so ysReadFromCode is bound
        ' late and is only checked when it runs.
        Dim calC As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        sQuery = " SELECT * FROM 처방내역 "
        sQuery = sQuery & " WHERE 환자번호 = @chart AND 내원번호 = @number AND 외래입원 = @weibgu "
        sQuery = sQuery & " AND CONVERT(VARCHAR(10), 처방일시, 23) = @ymd "
        sQuery = sQuery & " ORDER BY 처방일시 ASC, 최종번호 ASC "
        ' Unlike the other source queries here, this one passes its values as parameters rather
        ' than concatenated literals.
        Using cmd As New SqlCommand(sQuery, msCon)
            cmd.Parameters.AddWithValue("@chart", ajR.aChart & "")
            cmd.Parameters.AddWithValue("@number", ajR.inNumber & "")
            cmd.Parameters.AddWithValue("@weibgu", ajR.Weibgu & "")
            cmd.Parameters.AddWithValue("@ymd", Format(Val(jrR.Ymd), "0000-00-00"))
            Call New SqlDataAdapter(cmd).Fill(dTable)
        End Using
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If

        ' Old jy rows are removed only once source rows exist, so a day with no orders keeps
        ' whatever jy rows it already had.
        Call jyDateDelete(msR.jinryoDbName, msR.jyTable, jrR)

        For Each tRow As DataRow In dTable.Rows
            jyR.Initialize()
            ' Rows without a hospital code have nothing to look up and are skipped.
            jyR.ysCode = welvavikYscodeSeek(Trim(tRow("병원전용코드") & ""), 0)
            If Trim(jyR.ysCode) = "" Then Continue For

            jyR.Auto = 0
            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Ymd = jrR.Ymd
            jyR.Dd = jrR.Dd
            jyR.yCode = Trim(tRow("연합회코드") & "")

            ' Name, item codes and pay class come from the converted fee code (약수가) in force on
            ' the day.
            wysR = calC.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
            ' Item name, item codes and pay class come from the looked-up fee record; a blank pay
            ' class is stored as "0".
            jyR.Myung = wysR.korMyung
            jyR.hCode = wysR.hCode
            jyR.mCode = wysR.mCode
            jyR.Gu = wysR.Gu
            If Trim(jyR.Gu) = "" Then jyR.Gu = "0"

            ' Non-numeric or empty quantities fall back to 1; 용법 "3/1" gives 3 times.
            jyR.Ilto = 1
            If IsNumeric(Trim(tRow("일투") & "")) Then jyR.Ilto = CDbl(Trim(tRow("일투") & ""))
            jyR.Haesu = welvavikYongbupHaesuSeek(Trim(tRow("용법") & ""))
            jyR.Chongto = 1
            If IsNumeric(Trim(tRow("일수") & "")) Then jyR.Chongto = CDbl(Trim(tRow("일수") & ""))
            ' Htoyak is the amount per dose: Ilto 3 with Haesu 3 gives 1. When Haesu is 0 it keeps
            ' the value set by Initialize.
            If jyR.Haesu > 0 Then jyR.Htoyak = jyR.Ilto / jyR.Haesu
            jyR.Danga = Val(Trim(tRow("단가") & ""))
            jyR.Jumsu = jyR.Danga
            ' Worked example: Danga 100, Ilto 3, Chongto 7 gives Kumak 2100. Jumsu simply copies
            ' Danga.
            jyR.Kumak = jyR.Danga * jyR.Ilto * jyR.Chongto

            ' Inpatient orders are given in the ward: the code's exception mark, or "*".
            jyR.Wecode = ""
            If Trim(jrR.Weibgu) = "1" Then
                ' An inpatient row's Wecode is never blank, because IsNumeric("") is False and the
                ' fallback is "*". Only outpatient rows can therefore meet the 03/04 test below.
                If IsNumeric(Trim(wysR.Yewe)) Then jyR.Wecode = Trim(wysR.Yewe) Else jyR.Wecode = "*"
            End If

            jyR.Yongbup = ""
            jyR.Simya = "0"
            jyR.Gyobu = 0
            jyR.Gumsaymd = jrR.Ymd
            jyR.gsChk = "0"
            jyR.Giwang = "0"
            jyR.Username = ""
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11

            ' Dup is ByRef, so numbering continues from the caller's count and advances only for
            ' inserted rows. mIlto carries the same sequence number.
            Dup = Dup + 1
            jyR.Dup = Dup
            jyR.mIlto = jyR.Dup
            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

            ' This is the same filter kbConv's UPDATE uses, so maxChongto reflects exactly the
            ' rows that receive the prescription number.
            If (Trim(jyR.hCode) = "03" Or Trim(jyR.hCode) = "04") And Trim(jyR.Wecode) = "" Then
                ' The comparison is done in Double and the result is rounded by CInt, which rounds
                ' to even: 2.5 becomes 2 and 3.5 becomes 4.
                If jyR.Chongto > maxChongto Then maxChongto = CInt(jyR.Chongto)
            End If
        Next

        dTable = Nothing
        calC = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Writes one prescription header (kb) for the day and stamps its number onto the matching jy
    ''' rows. It filters the source on 과목코드 instead of 외래입원, and uses only the first matching row.
    ''' </summary>
    Private Function kbConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ajR As welvavikJinryoRecord,
                            ByVal jrR As clsCalculateStructure.jrRecord, ByRef maxChongto As Integer) As Boolean

        Dim dTable As DataTable : Dim sQuery As String
        Dim kbR As New clsCalculateStructure.kbRecord

        sQuery = " SELECT * FROM 환자처방전 "
        sQuery = sQuery & " WHERE 환자번호 = '" & msStr(ajR.aChart) & "' "
        sQuery = sQuery & " AND 내원번호 = '" & msStr(ajR.inNumber) & "' "
        sQuery = sQuery & " AND 과목코드 = '" & msStr(ajR.Kwamok) & "' "
        sQuery = sQuery & " AND CONVERT(VARCHAR(10), 처방일시, 23) = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "
        dTable = MSSQL_SELECT(msCon, sQuery, "")
        ' Without a source prescription no kb row is written and the day's jy rows keep their
        ' existing jy_gyobu.
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If

        kbR.Initialize()
        kbR.jrAuto = jrR.Auto
        kbR.Saup = jrR.Saup
        kbR.Weibgu = jrR.Weibgu
        kbR.Chart = jrR.Chart
        kbR.Yuhyung = jrR.Yuhyung
        kbR.Jinchal = jrR.Jinchal
        kbR.Dd = Trim(jrR.Dd)
        kbR.Ymd = Trim(jrR.Ymd)
        ' 발행번호 is assigned as it comes. 유효기간 goes through Val, so an empty or non-numeric value
        ' gives 0.
        kbR.Gyobu = dTable.Rows(0)("발행번호")
        kbR.Gigan = Val(Trim(dTable.Rows(0)("유효기간") & ""))
        ' Chongto is the maximum reported by jyConv; it stays at whatever the caller passed in if
        ' no 03/04 outpatient row exceeded it.
        kbR.Chongto = maxChongto
        dTable = Nothing
        kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)

        ' The number is written unquoted into the SET clause, so it must be numeric text for the
        ' statement to parse.
        sQuery = " UPDATE " & msR.jyTable & " SET "
        sQuery = sQuery & vbLf & " jy_gyobu = " & kbR.Gyobu & " "
        sQuery = sQuery & vbLf & " WHERE jy_saup = '" & myStr(jrR.Saup) & "' "
        sQuery = sQuery & vbLf & " AND jy_weibgu = '" & myStr(jrR.Weibgu) & "' "
        sQuery = sQuery & vbLf & " AND jy_chart = '" & myStr(jrR.Chart) & "' "
        sQuery = sQuery & vbLf & " AND jy_yuhyung = '" & myStr(jrR.Yuhyung) & "' "
        sQuery = sQuery & vbLf & " AND jy_jinchal = '" & myStr(jrR.Jinchal) & "' "
        sQuery = sQuery & vbLf & " AND jy_ymd = '" & myStr(jrR.Ymd) & "' "
        ' Only rows with hCode 03 or 04 and an empty wecode get the number, mirroring the
        ' maxChongto rule in jyConv.
        sQuery = sQuery & vbLf & " AND (( jy_hcode = '03' OR jy_hcode = '04') AND jy_wecode = '' ) "
        Call My_EXECUTE(myCon, sQuery, msR.jinryoDbName)

        Return True

    End Function

    'TOMSSQL
    Private Function progressConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ajR As welvavikJinryoRecord,
                                  ByVal jrR As clsCalculateStructure.jrRecord) As Boolean

        Dim dTable As DataTable : Dim sQuery As String
        Dim pnR As New progressNoteRecord

        ' Interview kinds 2 and 3 become progress notes; nsConv takes kinds 1, 4 and 5 from the
        ' same table.
        sQuery = " SELECT * FROM 면담기록지 "
        sQuery = sQuery & " WHERE 환자번호 = '" & msStr(ajR.aChart) & "' "
        sQuery = sQuery & " AND CONVERT(VARCHAR(10), 처방일시, 23) = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "
        sQuery = sQuery & " AND 면담종류 IN ( '2', '3' ) "
        sQuery = sQuery & " ORDER BY 최종번호 "
        dTable = MSSQL_SELECT(msCon, sQuery, "")
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If

        ' Only gubun A and B rows for the day are removed before reinserting. Other gubun values
        ' for the same keys are left alone. This happens only when source rows exist.
        sQuery = " DELETE FROM progressnote "
        sQuery = sQuery & " WHERE prog_gubun IN ( 'A', 'B' ) "
        sQuery = sQuery & " AND prog_saup = '" & myStr(jrR.Saup) & "' "
        sQuery = sQuery & " AND prog_weibgu = '" & myStr(jrR.Weibgu) & "' "
        sQuery = sQuery & " AND prog_chart = '" & myStr(jrR.Chart) & "' "
        sQuery = sQuery & " AND prog_yuhyung = '" & myStr(jrR.Yuhyung) & "' "
        sQuery = sQuery & " AND prog_jinchal = '" & myStr(jrR.Jinchal) & "' "
        sQuery = sQuery & " AND prog_ymd = '" & myStr(jrR.Ymd) & "' "
        ' The delete is sent with WSREC.DBDir as its database name, not with msR.jinryoDbName.
        Call My_EXECUTE(myCon, sQuery, WSREC.DBDir)

        For Each tRow As DataRow In dTable.Rows
            ' DoEvents lets the form repaint and handle input between inserts during a long loop.
            Application.DoEvents()
            pnR.Initialize()
            pnR.Auto = 0
            ' Kind "3" maps to gubun "B"; kind "2" (the only other kind selected) maps to "A".
            If Trim(tRow("면담종류") & "") = "3" Then pnR.Gubun = "B" Else pnR.Gubun = "A"
            pnR.Saup = jrR.Saup
            pnR.Weibgu = jrR.Weibgu
            pnR.Chart = jrR.Chart
            pnR.Yuhyung = jrR.Yuhyung
            pnR.Jinchal = jrR.Jinchal
            pnR.Ymd = jrR.Ymd
            ' The sequence comes from the source 최종번호. A zero, empty or non-numeric value becomes
            ' 1, so duplicates are possible.
            pnR.Dup = Val(Trim(tRow("최종번호") & ""))
            If pnR.Dup = 0 Then pnR.Dup = 1
            pnR.Time = ""
            pnR.Time = ""
            ' Time is HHmmss, taken from the source timestamp; an unparsable value leaves it
            ' blank.
            If IsDate(Trim(tRow("처방일시") & "")) = True Then
                pnR.Time = Format(CDate(Trim(tRow("처방일시") & "")), "HHmmss")
            End If
            pnR.Progess = GetStr(Trim(tRow("면담내용") & ""), 0)
            pnR.Rtf = ""
            pnR.Username = ""
            pnR.Etc1 = ""
            pnR.Etc2 = ""
            pnR.Etc3 = ""
            pnR.Etc4 = ""
            pnR.Etc5 = ""
            pnR.Dc = ""
            pnR.inDate = ""
            If IsDate(Trim(tRow("처방일시") & "")) = True Then
                ' inDate keeps the full 14-digit yyyyMMddHHmmss stamp of the same timestamp.
                pnR.inDate = Format(CDate(Trim(tRow("처방일시") & "")), "yyyyMMddHHmmss")
            End If
            pnR.upDate = ""
            pnR.dcDate = ""
            pnR.inUser = ""
            pnR.upUser = ""
            pnR.dcUser = ""
            pnR.inSign = ""
            pnR.upSign = ""
            pnR.dcSign = ""
            pnR.inCert = ""
            pnR.upCert = ""
            pnR.dcCert = ""
            pnR.Etc6 = ""
            pnR.Etc7 = ""
            pnR.Etc8 = ""
            pnR.Etc9 = ""
            pnR.Etc10 = ""
            Call progressNoteTableInsert(pnR)

        Next

        dTable = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Converts interview kinds 1, 4 and 5 of the day into nursing notes. Ibymd is passed in by the
    ''' caller and copied unchanged onto every row.
    ''' </summary>
    Private Function nsConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal ajR As welvavikJinryoRecord,
                            ByVal jrR As clsCalculateStructure.jrRecord, ByVal Ibymd As String) As Boolean

        Dim dTable As DataTable : Dim sQuery As String
        Dim nsR As New nsRecord

        sQuery = " SELECT * FROM 면담기록지 "
        sQuery = sQuery & " WHERE 환자번호 = '" & msStr(ajR.aChart) & "' "
        sQuery = sQuery & " AND CONVERT(VARCHAR(10), 처방일시, 23) = '" & Format(Val(jrR.Ymd), "0000-00-00") & "' "
        sQuery = sQuery & " AND 면담종류 IN ( '1', '4', '5' ) "
        ' Sorting by kind first means Dup runs 1, 2, 3… through all kind-1 rows, then kind 4, then
        ' kind 5.
        sQuery = sQuery & " ORDER BY 면담종류, 최종번호 "
        dTable = MSSQL_SELECT(msCon, sQuery, "")
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If

        ' Both ns and nslogs are cleared by site, chart and day only, without visit type or
        ' Jinchal, so any other rows of that chart and day are removed too.
        sQuery = " DELETE FROM ns "
        sQuery = sQuery & " WHERE ns_saup = '" & myStr(jrR.Saup) & "' "
        sQuery = sQuery & " AND ns_chart = '" & myStr(jrR.Chart) & "' "
        sQuery = sQuery & " AND ns_ymd = '" & myStr(jrR.Ymd) & "' "
        Call My_EXECUTE(myCon, sQuery, WSREC.DBDir)

        sQuery = " DELETE FROM nslogs "
        sQuery = sQuery & " WHERE ns_saup = '" & myStr(jrR.Saup) & "' "
        sQuery = sQuery & " AND ns_chart = '" & myStr(jrR.Chart) & "' "
        sQuery = sQuery & " AND ns_ymd = '" & myStr(jrR.Ymd) & "' "
        Call My_EXECUTE(myCon, sQuery, WSREC.DBDir)

        Dim Dup As Integer : Dup = 0
        For Each tRow As DataRow In dTable.Rows
            Application.DoEvents()
            Dup = Dup + 1
            nsR.Initialize()
            ' Every converted note is stored on shift "D".
            nsR.Shift = "D"
            nsR.Auto = 0
            nsR.Saup = jrR.Saup
            nsR.Chart = jrR.Chart
            nsR.Ibymd = Ibymd
            nsR.Ymd = jrR.Ymd
            nsR.Dup = Dup
            nsR.Time = ""
            If IsDate(Trim(tRow("처방일시") & "")) = True Then
                ' Nursing notes keep only HHmm, while progress notes above keep HHmmss.
                nsR.Time = Format(CDate(Trim(tRow("처방일시") & "")), "HHmm")
            End If
            nsR.Teymd = ""
            nsR.Yuhyung = jrR.Yuhyung
            nsR.bsCode = ""
            nsR.Jinchal = jrR.Jinchal
            nsR.Suname = ""
            nsR.Jumin = ""
            nsR.Nurse = ""
            nsR.Weymd = ""
            nsR.Neyong1 = GetStr(Trim(tRow("면담내용") & ""), 0)
            nsR.Neyong2 = ""
            nsR.Username = ""
            nsR.ntpsAuto = 0
            nsR.Etc1 = ""
            nsR.Etc2 = ""
            nsR.Etc3 = ""
            nsR.Etc4 = ""
            nsR.Etc5 = ""
            nsR.NeyongRTF1 = ""
            nsR.NeyongRTF2 = ""
            nsR.inDate = ""
            nsR.upDate = ""
            nsR.dcDate = ""
            nsR.upUser = ""
            nsR.dcUser = ""
            nsR.inSign = ""
            nsR.upSign = ""
            nsR.dcSign = ""
            nsR.inCert = ""
            nsR.upCert = ""
            nsR.dcCert = ""
            nsR.Etc6 = ""
            nsR.Etc7 = ""
            nsR.Etc8 = ""
            nsR.Etc9 = ""
            nsR.Etc10 = ""
            Call nsTableInsert(nsR)
        Next

        dTable = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Fills the server, login and password boxes with preset values.
    ''' </summary>
    Private Sub lblBase_Click(sender As Object, e As EventArgs) Handles lblBase.Click

        txtServer.Text = "192.168.1.195"
        txtID.Text = "sa"
        txtPassword.Text = "PASSWORD_PLACEHOLDER"

    End Sub

    ''' <summary>
    ''' Maps a source patient type to a target type code and sets Jongbl through ByRef. The input is
    ''' upper-cased first, so "g" matches "G". For example "26" gives "05" with Jongbl "2". Type "6"
    ''' and any unlisted value give "06" and also set saupKiho to "100" when it is blank.
    ''' </summary>
    Private Function welvavikYuhyungSeek(ByVal tYu As String, Optional ByRef Jongbl As String = "", Optional ByRef saupKiho As String = "") As String

        Select Case UCase(tYu)
            Case "1", "9", "G", "B", "P", "11", "12"  'CLINIC
                welvavikYuhyungSeek = "04" : Jongbl = ""
            Case "6"                                  'DAY CARE
                welvavikYuhyungSeek = "06" : Jongbl = ""
                If Trim(saupKiho) = "" Then saupKiho = "100"
            Case "7"                                  'NURSING
                welvavikYuhyungSeek = "09" : Jongbl = ""
            Case "25"                                 'CLINIC
                welvavikYuhyungSeek = "05" : Jongbl = "1"
            Case "26"                                 'MENT HOSPITAL 
                welvavikYuhyungSeek = "05" : Jongbl = "2"
            Case "27"                                 'Lepery
                welvavikYuhyungSeek = "05" : Jongbl = "4"
            Case "28"                                 'CliniC
                welvavikYuhyungSeek = "05" : Jongbl = "1"
            Case "29"                                 'MENTAL CLINIC
                welvavikYuhyungSeek = "05" : Jongbl = "7"
            Case "J"                                  'JUNO
                welvavikYuhyungSeek = "07" : Jongbl = ""
            Case "S"                                  '신체
                welvavikYuhyungSeek = "08" : Jongbl = ""
            Case Else
                welvavikYuhyungSeek = "06" : Jongbl = ""
                If Trim(saupKiho) = "" Then saupKiho = "100"
        End Select

    End Function

    ''' <summary>
    ''' Delegates to otherChartSeek with a zero seek number and False. The seek number it may set is
    ''' discarded.
    ''' </summary>
    Private Function welvavikChartSeek(ByVal aChart As String) As String

        Dim seekNumber As Long = 0
        Return otherChartSeek(aChart, seekNumber, False)

    End Function

    ''' <summary>
    ''' Returns the 특정기호 of the first matching row whose 등록번호 is NULL or empty, or "" when none
    ''' matches. No ORDER BY is given, so with several matches the server decides which row comes
    ''' first.
    ''' </summary>
    Private Function welvavikGongsangSeek(ByVal msCon As SqlConnection, ByVal aChart As String, ByVal inNumber As String) As String

        Dim dTable As DataTable : Dim sQuery As String
        sQuery = " SELECT * FROM 특정정보대상자 "
        sQuery = sQuery & " WHERE 환자번호 ='" & msStr(aChart) & "' "
        sQuery = sQuery & " AND 내원번호 = '" & msStr(inNumber) & "' "
        sQuery = sQuery & " AND ISNULL(등록번호, '') = '' "
        dTable = MSSQL_SELECT(msCon, sQuery, "")

        If dTable.Rows.Count < 1 Then
            welvavikGongsangSeek = ""
        Else
            welvavikGongsangSeek = Trim(dTable.Rows(0)("특정기호") & "")
        End If

        dTable = Nothing

    End Function

    ''' <summary>
    ''' Creates the test.adamscode lookup table keyed on (ac_code, ac_seq). On Error Resume Next
    ''' suppresses any failure, such as the table already existing.
    ''' </summary>
    Private Sub tmpCreate()

        On Error Resume Next

        Dim sQuery As String = " CREATE TABLE test.adamscode ( "
        sQuery += " ac_code VARCHAR(8) NOT NULL, "
        sQuery += " ac_seq INT NOT NULL, "
        sQuery += " ac_acode VARCHAR(50) NOT NULL, "
        sQuery += " PRIMARY KEY ( ac_code, ac_seq )) "
        sQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        Call My_EXECUTE(myCon, sQuery, "test")

        On Error GoTo 0

    End Sub

    Private Function welvavikYscodeSeek(ByVal aCode As String, Optional ByVal Inx As Integer = 0) As String

        Dim TaCode As String
        ' Numeric codes of up to eight characters, other than those starting with a dot, are
        ' zero-padded to eight digits, so "123" becomes "00000123". The length test is on the raw
        ' string, before padding.
        If IsNumeric(aCode) = True AndAlso Len(aCode) <= 8 AndAlso Strings.Left(aCode, 1) <> "." Then
            TaCode = Format(Val(aCode), "00000000")
        ElseIf Strings.Left(aCode, 1) = "." Then
            ' A leading dot is replaced by selR.replaceChar, so ".123" becomes replaceChar
            ' followed by "123".
            TaCode = selR.replaceChar & Mid(aCode, 2)
        Else
            TaCode = aCode
        End If
        welvavikYscodeSeek = TaCode

    End Function

    ''' <summary>
    ''' Returns the short code stored for aCode. If none exists, it allocates the next sequence
    ''' under nCode, saves it and returns nCode plus that number. For example, nCode "AB" with
    ''' highest stored sequence 4 yields "AB5". An existing mapping returns its stored ac_code and
    ''' ac_seq joined the same way.
    ''' </summary>
    Private Function tmpCodeSeek(ByVal nCode As String, ByVal aCode As String) As String

        Dim dtTable As DataTable : Dim sQuery As String

        sQuery = " SELECT * FROM test.adamscode "
        sQuery = sQuery & " WHERE ac_acode = '" & myStr(aCode) & "'"
        dtTable = My_SELECT(myCon, sQuery, "test")

        If dtTable.Rows.Count < 1 Then
            Dim Dseq As Integer : Dseq = aCodeSeqSeek(nCode)
            sQuery = " REPLACE INTO test.adamscode VALUES ( "
            sQuery = sQuery & " '" & myStr(nCode) & "', " & Dseq & ", '" & myStr(aCode) & "' ) "
            Call My_EXECUTE(myCon, sQuery, "test")
            tmpCodeSeek = nCode & Dseq
        Else
            tmpCodeSeek = Trim(dtTable.Rows(0)("ac_code") & "") & dtTable.Rows(0)("ac_seq")
        End If
        dtTable = Nothing

    End Function

    ''' <summary>
    ''' Returns 1 when nCode has no rows, because IFNULL turns the NULL maximum into 0. Otherwise it
    ''' returns the maximum plus 1, so a maximum of 4 gives 5.
    ''' </summary>
    Private Function aCodeSeqSeek(ByVal nCode As String) As Long

        Dim dtTable As DataTable : Dim sQuery As String

        sQuery = " SELECT IFNULL(MAX(ac_seq), 0) AS acseq FROM test.adamscode "
        sQuery = sQuery & " WHERE ac_code = '" & myStr(nCode) & "' "
        dtTable = My_SELECT(myCon, sQuery, "test")

        If dtTable.Rows.Count < 1 Then
            aCodeSeqSeek = 1
        ElseIf dtTable.Rows(0)("acseq") = 0 Then
            aCodeSeqSeek = 1
        Else
            aCodeSeqSeek = dtTable.Rows(0)("acseq") + 1
        End If

        dtTable = Nothing

    End Function

    Private Function msStr(ByVal v As String) As String
        ' Doubles single quotes for SQL Server string literals, so "a'b" becomes "a''b". Appending
        ' "" turns Nothing into an empty string.
        Return Replace(v & "", "'", "''")
    End Function

    Private Function myStr(ByVal v As String) As String
        ' Uses MySqlHelper.EscapeString for MySQL string literals. Appending "" turns Nothing into
        ' an empty string first.
        Return MySqlHelper.EscapeString(v & "")
    End Function

End Class
