' Converts source clinic records, read over a SQL Server connection, into target visit tables
' written through the My_EXECUTE and *TableInsert helpers. ibwonStartH walks one month of
' inpatient order rows. Each time the visit key changes it builds a jr header, inserts the jn
' record, runs the fee and diagnosis conversions, and clears old jy lines. It then writes every
' usable row as an hjy line numbered through bCnt. The were* functions pull diagnoses,
' prescriptions and outpatient slips for one visit, and damJyRecordSetting is the row mapper
' shared by both prescription converters. wereJyConv reports the longest drug day count in Maxil,
' which wereKbConv then stores and follows with a jy update.
Imports System.Data.SqlClient
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon
Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False without converting anything when the month has no matching rows, and True
    ''' otherwise; nothing later in the loop changes that result.
    ''' </summary>
    Private Function ibwonStartH(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord) As Boolean

        Dim tempDt As DataTable
        Dim sqlStr As String
        Dim bjR As New brainJinryoRecord
        Dim jrR As New jrRecord
        Dim jnR As New jnRecord

        Dim jyR As New jyRecord
        Dim maxil As Integer
        Dim bCnt As Integer

        Dim jsGubun As String = ""

        Dim jCurJinryoStr As String = ""
        Dim jPrvJinryoStr As String = ""

        Dim wysR As New wysRecord
        Dim ysKeyInfo As Object = Nothing

        Dim hmCode As String = ""

        ' Resets the parent form's sub progress bar and status text before the month starts.
        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        ' Joins order rows to doctors on hid and doctor key and keeps doctors whose dctr_gwam is
        ' '80' or higher as text. The date limits are compared as strings and include both ends;
        ' msText doubles single quotes in them.
        sqlStr = " SELECT a.* FROM " & tblR.ijubTbl & " a , " & tblR.dctrTbl & " b "
        sqlStr = sqlStr & vbLf & " WHERE a.ijub_hid = b.dctr_hid "
        sqlStr = sqlStr & vbLf & " AND a.ijub_dctr = b.dctr_key "
        sqlStr = sqlStr & vbLf & " AND b.dctr_gwam >= '80' "
        sqlStr = sqlStr & vbLf & " AND a.ijub_date >= '" & msText(msR.Fymd) & "' "
        sqlStr = sqlStr & vbLf & " AND a.ijub_date <= '" & msText(msR.Lymd) & "' "
        sqlStr = sqlStr & vbLf & " ORDER BY a.ijub_in_date ASC, a.ijub_cham ASC, a.ijub_date ASC, a.ijub_dctr ASC "
        tempDt = MSSQL_SELECT(msCon, sqlStr, "")
        ' An empty month returns before the calculator object is loaded.
        If tempDt.Rows.Count < 1 Then
            tempDt = Nothing
            Return False
        End If

        ' Loaded once per call and reused for every row; ysReadFromCodeH is called on it
        ' late-bound.
        ysKeyInfo = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        ibwonStartH = True
        Dim rowTotal As Integer = tempDt.Rows.Count
        Dim tRc As Integer
        ' DoEvents keeps the form responsive. tRc counts every row, skipped ones included, so the
        ' bar reaches 100 at the end.
        For Each tempR As DataRow In tempDt.Rows
            System.Windows.Forms.Application.DoEvents()
            tRc += 1
            bjR.Initialize()
            bjR.Cham = Trim(tempR.Item("ijub_cham") & "")
            bjR.Yymmdd = Trim(tempR.Item("ijub_date") & "")
            bjR.ID = Trim(tempR.Item("ijub_dctr") & "")
            bjR.Orgm = Trim(tempR.Item("ijub_orgm") & "")
            bjR.Jeung = Trim(tempR.Item("ijub_jeung") & "")
            bjR.Dae = Trim(tempR.Item("ijub_dae") & "")
            bjR.Part = Trim(tempR.Item("ijub_tprt") & "")
            bjR.Bohoja = Trim(tempR.Item("ijub_Bohoja") & "")
            bjR.Juya = Trim(tempR.Item("ijub_Juya") & "")
            bjR.Time = Trim(tempR.Item("ijub_time") & "")

            bjR.Vcode = Trim(tempR.Item("Jung_Vcode") & "")
            bjR.mCode = Trim(tempR.Item("ijub_Mcode") & "")
            bjR.Preg = Trim(tempR.Item("ijub_Preg") & "")
            bjR.Chart = brainChartSeek(bjR.Cham)


            ' The visit key is Cham, Yymmdd and ID joined with no separator. It is compared only
            ' with the previous row's key.
            jCurJinryoStr = bjR.Cham & bjR.Yymmdd & bjR.ID

            ' The header steps run whenever the key differs from the row just before it. A key
            ' that returns after a different key gets its header steps again.
            If Trim(jPrvJinryoStr) <> Trim(jCurJinryoStr) Then

                '# Jr
                jrStructureSetting(jrR, msR, bjR, tempR, "1")
                ' jrStructureSetting fills jrR first, and the jn record is derived from that
                ' filled header.
                jnR = jnRecordSetting(jrR) '# 진료 내역
                jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR) '# Jn insert

                motherForm.lblinfosub.Text = "입원진료내역변환 =>  변환년월" &
                            Format(Val(msR.Ym), "0000년 00월") &
                             " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname &
                             " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") &
                             " 자료 변환중..."

                '# 입원진료 수가변환처리 jd, ja
                ibwonJcConv(msCon, msR, bjR, jrR, maxil)
                '# 입원진료 상병변환처리
                If Microsoft.VisualBasic.Left(jCurJinryoStr, 19) <> Microsoft.VisualBasic.Left(jPrvJinryoStr, 19) Then
                    ' Diagnoses are converted only when the first 19 characters of the key change.
                    ' Keys that agree in those characters and differ only after them reuse the
                    ' diagnoses written earlier. On the first row the previous key is empty, so
                    ' any non-empty key triggers it.
                    ibwonJsConv(msCon, msR, bjR, jrR)
                End If
                'jyr
                jyDateDelete(msR.jinryoDbName, msR.jyTable, jrR)
                ' The delete just above removes jy rows already stored for this jr Auto, chart and
                ' date, so a rerun does not add the same lines again. bCnt then restarts line
                ' numbering at 1 for the visit.
                bCnt = 0

                ' Stored so that the following rows with the same key skip the header steps.
                jPrvJinryoStr = jCurJinryoStr
            End If


            ' 일반 약 JY 변환처리
            jsGubun = Trim(tempR.Item("bilClsFlag") & "")


            ' Detail lines copy their header fields from the current jrR. Each row therefore
            ' depends on the header built for the most recent key change.
            jyR.Initialize()

            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Ymd = jrR.Ymd
            jyR.Dd = jrR.Dd

            ' The source maCode is mapped to the target ys code. The raw edpscode is kept
            ' separately as yCode and is used only for the prefix filter below.
            jyR.ysCode = brainYscodeSeek(Trim(tempR.Item("maCode") & ""))
            jyR.yCode = Trim(tempR.Item("edpscode") & "")

            ' Rows whose yCode starts with one of these prefixes, ignoring case, jump to the
            ' progress update. They write nothing and take no line number.
            Select Case UCase(Microsoft.VisualBasic.Left(jyR.yCode, 2))
                Case "AA", "AB", "KK", "AL", "J1", "J2", "J5"
                    GoTo SKIP_XXX
            End Select

            jyR.Gu = "0"
            jyR.Wecode = ""
            jyR.Ilto = 1
            ' Daily dose, times and days default to 1 when the source value is not numeric. Htoyak
            ' is the daily dose divided by times: orderqty 3 and ordercnt 3 give 1. When times is
            ' 0, Htoyak keeps its Initialize value.
            If IsNumeric(tempR.Item("orderqty")) = True Then jyR.Ilto = tempR.Item("orderqty")
            jyR.Haesu = 1
            If IsNumeric(tempR.Item("ordercnt")) = True Then jyR.Haesu = tempR.Item("ordercnt")
            jyR.Chongto = 1
            If IsNumeric(tempR.Item("orderday")) = True Then jyR.Chongto = tempR.Item("orderday")
            If jyR.Haesu > 0 Then jyR.Htoyak = jyR.Ilto / jyR.Haesu
            jyR.Yongbup = ""

            ' priceflag "2" or "3" becomes the same Gu, and any other value leaves "0". Gu feeds
            ' the code lookup below.
            Select Case Trim(tempR.Item("priceflag") & "")
                Case "2" : jyR.Gu = "2"
                Case "3" : jyR.Gu = "3"
            End Select

            ' The item is looked up by ys code, visit date, insurance type and Gu. Results with
            ' hCode "14" and mCode "10" are skipped like the prefix rows.
            wysR = ysKeyInfo.ysReadFromCodeH(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, jyR.Gu)
            If Trim(wysR.hCode) = "14" And Trim(wysR.mCode) = "10" Then GoTo SKIP_XXX

            jyR.Myung = wysR.korMyung

            ' hCode and mCode here come from hmCodeSeek on bilClsFlag and actCode, not from the
            ' lookup result. The first two characters become hCode and characters 3–4 become
            ' mCode, so "0316" gives "03" and "16".
            hmCode = hmCodeSeek(jsGubun, Trim(tempR.Item("actCode") & ""))
            jyR.hCode = Microsoft.VisualBasic.Left(hmCode, 2)
            jyR.mCode = Mid(hmCode, 3, 2)

            jyR.Danga = 0
            ' Unit price comes from maprice, or 0 when it is not numeric. The amount is price ×
            ' daily dose × days, with times left out: 1200 × 3 × 5 = 18000.
            If IsNumeric(tempR.Item("maprice")) = True Then jyR.Danga = tempR.Item("maprice")
            jyR.Jumsu = jyR.Danga


            jyR.Extendcode = ""
            jyR.Gyobu = 0
            jyR.Kumak = jyR.Danga * jyR.Ilto * jyR.Chongto
            jyR.Gumsaymd = Trim(jrR.Ymd)
            jyR.Changeymd = ""
            jyR.gsChk = "0"
            jyR.Username = ""

            ' For inpatient headers (Weibgu "1") the exception code is a numeric Yewe or otherwise
            ' "*". Wecode was set to "" above, so the inner test always passes.
            If Trim(jrR.Weibgu) = "1" And Trim(jyR.Wecode) = "" Then
                If IsNumeric(Trim(wysR.Yewe)) = True Then
                    jyR.Wecode = Trim(wysR.Yewe)
                Else
                    jyR.Wecode = "*"
                End If
            End If
            jyR.Giwang = "0"
            jyR.dpGubun = ""
            jyR.dpCode = ""
            jyR.SutakKiho = ""


            jyR.Send = ""
            jyR.bCode = ""
            jyR.jCode = ""
            jyR.Chamgo = ""
            jyR.Bs = ""
            jyR.rIlto = 0
            jyR.mIlto = 0
            jyR.lIlto = 0
            jyR.dIlto = 0
            jyR.bIlto = 0
            jyR.ybChasu = ""

            ' dpGubun and dpCode are set for hCode "05" with mCode "16", and for hCode "09" with
            ' bilClsFlag 09031 or 09032. All other rows keep the empty values.
            If Trim(jyR.hCode) = "05" And Trim(jyR.mCode) = "16" Then
                jyR.dpGubun = "03"
                jyR.dpCode = "01"
            ElseIf Trim(jyR.hCode) = "09" And (Trim(jsGubun) = "09031" Or Trim(jsGubun) = "09032") Then
                jyR.dpGubun = "01"
                jyR.dpCode = "01"
            End If
            '#. 퇴원약 조제일수
            If UCase(jyR.ysCode) = "Z99" Then
                jyR.ysCode = "00001000"
                jyR.Myung = "퇴원약조제일수"
                jyR.hCode = "03"
                jyR.mCode = "22"
            End If
            jyR.Basis = ""
            jyR.seCode = ""
            jyR.Chim = "0"
            jyR.Hyul1 = ""
            jyR.Hyul2 = ""
            jyR.Hyul3 = ""
            ' Hyul lookups run only for hCode "04" as it stands after the Z99 replacement. Each
            ' one takes its own point column.
            If Trim(jyR.hCode) = "04" Then
                jyR.Hyul1 = hyCodeSeek(msCon, Trim(tempR.Item("point1") & ""))
                jyR.Hyul2 = hyCodeSeek(msCon, Trim(tempR.Item("point2") & ""))
                jyR.Hyul3 = hyCodeSeek(msCon, Trim(tempR.Item("point3") & ""))

            End If


            ' Only rows that reach the insert take a number, and Dup and mIlto both carry it. With
            ' three rows where the middle one is skipped, the written lines get 1 and 2.
            bCnt += 1
            jyR.Simya = "0"
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11
            jyR.Dup = bCnt
            jyR.mIlto = jyR.Dup
            jyR.Auto = 0

            Call hjyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

' Target of every skip, so skipped rows still advance the progress bar.
SKIP_XXX:

            With motherForm.barSub
                ' Percent of rows processed, rounded by CLng: row 1 of 3 shows 33.
                .Value = CLng(tRc / rowTotal * 100)
                .Text = .Value & " %"
            End With
        Next
        tempDt = Nothing

        ysKeyInfo = Nothing
    End Function
    ''' <summary>
    ''' Reads the diagnoses for one visit, matched on hid, cham, date, tprt and doctor, in odis_cnt
    ''' order. Returns False when there are none. Each row becomes a js record numbered from 1.
    ''' </summary>
    Private Function wereJsConv(ByVal mscon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord) As Boolean
        Dim tempDt As DataTable

        Dim sqlStr As String

        Dim jsR As New jsRecord

        Dim X1 As String
        Dim X2 As String
        Dim XX As String
        Dim jsCnt As Integer

        jsCnt = 0
        sqlStr = " SELECT * FROM " & tblR.odisTbl & "  "
        sqlStr = sqlStr & vbLf & " WHERE odis_hid = '" & msText(bjR.hid) & "' "
        sqlStr = sqlStr & vbLf & " AND odis_cham = '" & msText(bjR.Cham) & "' "
        sqlStr = sqlStr & vbLf & " AND odis_date = '" & msText(bjR.Yymmdd) & "' "
        sqlStr = sqlStr & vbLf & " AND odis_tprt = '" & msText(bjR.tPrt) & "' "
        sqlStr = sqlStr & vbLf & " AND odis_dctr = '" & msText(bjR.ID) & "' "
        sqlStr = sqlStr & vbLf & " ORDER BY odis_cnt ASC "

        tempDt = MSSQL_SELECT(mscon, sqlStr, "")
        If tempDt.Rows.Count < 1 Then
            tempDt = Nothing
            Return False
        End If

        For Each tempR As DataRow In tempDt.Rows
            jsCnt += 1
            jsR.Initialize()

            jsR.jrAuto = jrR.Auto
            jsR.Saup = Trim(jrR.Saup)
            jsR.Weibgu = Trim(jrR.Weibgu)
            jsR.Chart = Trim(jrR.Chart)
            jsR.Yuhyung = Trim(jrR.Yuhyung)
            jsR.Jinchal = Trim(jrR.Jinchal)
            jsR.Dd = Trim(jrR.Dd)
            jsR.Ymd = Trim(jrR.Ymd)

            jsR.Dup = jsCnt

            ' X1 and X2 hold the InStr positions of "^" and "_" as text. They are compared
            ' numerically, and 0 means the character is absent.
            X1 = InStr(Trim(tempR.Item("odis_dism") & ""), "^")
            X2 = InStr(Trim(tempR.Item("odis_dism") & ""), "_")

            ' The code is cut before "_" when "_" appears after the first character, otherwise
            ' before "^". "ABC^x" gives "ABC", and "AB^C_D" gives "AB^C" because "_" wins. A
            ' separator in the first position causes no cut.
            If X1 > 1 Or X2 > 1 Then
                XX = X1
                If X2 > 1 Then XX = X2
                jsR.skCode = Microsoft.VisualBasic.Left(Trim(tempR.Item("odis_dism") & ""), XX - 1)
            Else
                jsR.skCode = Trim(tempR.Item("odis_dism") & "")
            End If

            ' The start date equals the visit date and Result is always "1". Doctor kind and
            ' licence come from the header's Etc10 and Etc11.
            jsR.Symd = jsR.Ymd
            jsR.Kwamok = jrR.Kwamok

            jsR.Sanghae = ""
            jsR.SpecialCode = ""
            jsR.Result = "1"
            jsR.Username = ""
            jsR.Part = ""
            jsR.Js1 = ""
            jsR.Js2 = ""
            jsR.Js3 = ""
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11

            Call jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)

        Next

        tempDt = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Removes jy rows matched by the header Auto, chart and date through the myCon connection. Any
    ''' exception is caught and ignored, so the conversion continues either way.
    ''' </summary>
    Private Sub jyDateDelete(ByVal jinryoDbName As String, ByVal jyTable As String, ByVal jrR As jrRecord)
        Dim sqlStr As String
        Try
            sqlStr = " DELETE FROM " & jyTable & " "
            sqlStr = sqlStr & " WHERE jy_jrauto = " & jrR.Auto & " "
            sqlStr = sqlStr & " AND jy_chart = '" & myText(jrR.Chart) & "' "
            sqlStr = sqlStr & " AND jy_ymd = '" & myText(jrR.Ymd) & "' "
            My_EXECUTE(myCon, sqlStr, jinryoDbName)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the outpatient slip for the visit; inout gubun 1 is used when Weibgu is "2", and 0
    ''' otherwise. Returns False without writing when none is found. Maxil should come from
    ''' wereJyConv so the slip records the longest drug day count.
    ''' </summary>
    Private Function wereKbConv(ByVal mscon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord, ByVal Maxil As Integer, ByRef jyDup As Integer) As Boolean

        Dim tempDt As DataTable
        Dim sqlStr As String
        Dim kbR As New kbRecord


        sqlStr = " SELECT * FROM " & tblR.cbangTbl & ""
        sqlStr = sqlStr & vbLf & " WHERE cbang_hid = '" & msText(bjR.hid) & "' "
        sqlStr = sqlStr & vbLf & " AND cbang_cham = '" & msText(bjR.Cham) & "' "
        sqlStr = sqlStr & vbLf & " AND cbang_date = '" & msText(bjR.Yymmdd) & "' "
        sqlStr = sqlStr & vbLf & " AND cbang_tprt = '" & msText(bjR.tPrt) & "' "
        sqlStr = sqlStr & vbLf & " AND cbang_dctr = '" & msText(bjR.ID) & "' "
        If jrR.Weibgu = "2" Then
            sqlStr = sqlStr & vbLf & " AND cbang_inout_gubun = 1 "
        Else
            sqlStr = sqlStr & vbLf & " AND cbang_inout_gubun = 0 "
        End If
        tempDt = MSSQL_SELECT(mscon, sqlStr, "")
        If tempDt.Rows.Count < 1 Then
            tempDt = Nothing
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

        ' Only the first returned row is used, and the query has no ORDER BY. Gigan is Val of
        ' cbang_validay, which is 0 when the text is not numeric.
        kbR.Gyobu = tempDt.Rows(0).Item("cbang_no")
        kbR.Gigan = Val(Trim(tempDt.Rows(0).Item("cbang_validay") & ""))
        kbR.Chongto = Maxil
        tempDt = Nothing

        Call kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)

        ' Runs after the slip insert. It stamps the slip number on this visit's jy lines with
        ' hcode 03 or 04 and an empty wecode, so jy lines must already be written.
        sqlStr = " UPDATE " & msR.jyTable & " SET "
        sqlStr = sqlStr & vbLf & " jy_gyobu = " & kbR.Gyobu & " "

        sqlStr = sqlStr & vbLf & " WHERE jy_saup = '" & myText(jrR.Saup) & "' "
        sqlStr = sqlStr & vbLf & " AND jy_weibgu = '" & myText(jrR.Weibgu) & "' "
        sqlStr = sqlStr & vbLf & " AND jy_chart = '" & myText(jrR.Chart) & "' "
        sqlStr = sqlStr & vbLf & " AND jy_yuhyung = '" & myText(jrR.Yuhyung) & "' "
        sqlStr = sqlStr & vbLf & " AND jy_jinchal = '" & myText(jrR.Jinchal) & "' "
        sqlStr = sqlStr & vbLf & " AND jy_ymd = '" & myText(jrR.Ymd) & "' "
        sqlStr = sqlStr & vbLf & " AND (( jy_hcode = '03' OR jy_hcode = '04') AND jy_wecode = '' ) "
        My_EXECUTE(myCon, sqlStr, msR.jinryoDbName)

        wereKbConv = True
    End Function
    '''<summary>외래 처방(odam)을 jy로 변환</summary>
    '''<param name="Maxil">원외처방(kb)의 투약일수: 약(03, 04) 가운데 가장 긴 일수</param>
    '''<param name="Dup">jy 번호</param>
    Private Function wereJyConv(ByVal mscon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord,
                                ByRef Maxil As Integer, ByRef Dup As Integer) As Boolean
        Dim tempDt As DataTable
        Dim sqlStr As String
        Dim jyR As New jyRecord
        Dim clsCalculate As Object

        sqlStr = " SELECT * FROM " & tblR.odamTbl & " "
        sqlStr = sqlStr & vbLf & " WHERE odam_hid = '" & msText(bjR.hid) & "' "
        sqlStr = sqlStr & vbLf & " AND odam_cham = '" & msText(bjR.Cham) & "' "
        sqlStr = sqlStr & vbLf & " AND odam_date = '" & msText(bjR.Yymmdd) & "' "
        sqlStr = sqlStr & vbLf & " AND odam_tprt = '" & msText(bjR.tPrt) & "' "
        sqlStr = sqlStr & vbLf & " AND odam_dctr = '" & msText(bjR.ID) & "' "
        sqlStr = sqlStr & vbLf & " ORDER BY odam_cnt ASC "
        tempDt = MSSQL_SELECT(mscon, sqlStr, "")

        ' Maxil is reset before the empty check, so the caller sees 0 when there are no
        ' prescriptions.
        Maxil = 0
        If tempDt.Rows.Count < 1 Then
            tempDt = Nothing
            Return False
        End If

        ' A fresh calculator object is loaded on every call.
        clsCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        For Each tempR As DataRow In tempDt.Rows
            If Not damJyRecordSetting(tempR, "odam", jrR, clsCalculate, False, jyR) Then Continue For
            Dup += 1
            jyR.Dup = Dup
            jyR.mIlto = jyR.Dup
            Call jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            ' Maxil keeps the largest day count among hCode 03 and 04 lines: days 3, 7 and 5 leave
            ' 7.
            If (Trim(jyR.hCode) = "03" Or Trim(jyR.hCode) = "04") And jyR.Chongto > Maxil Then Maxil = jyR.Chongto
        Next

        tempDt = Nothing
        clsCalculate = Nothing
        Return True
    End Function

    '''<summary>한방 외래 처방(odam)을 hjy로 변환 (wereStartH가 정하는 차트, 일자, 의사로 찾는다)</summary>
    '''<param name="Dup">jy 번호</param>
    Private Function wereJyConvH(ByVal mscon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord,
                                 ByRef Dup As Integer) As Boolean
        ' Matches only cham, date and doctor, without hid or tprt, and maps rows with the Hanbang
        ' lookup. Lines are written with hjyTableInsert and no day count is collected.
        Dim tempDt As DataTable
        Dim sqlStr As String
        Dim jyR As New jyRecord
        Dim clsCalculate As Object

        sqlStr = " SELECT * FROM " & tblR.odamTbl & " "
        sqlStr = sqlStr & vbLf & " WHERE odam_cham = '" & msText(bjR.Cham) & "' "
        sqlStr = sqlStr & vbLf & " AND odam_date = '" & msText(bjR.Yymmdd) & "' "
        sqlStr = sqlStr & vbLf & " AND odam_dctr = '" & msText(bjR.ID) & "' "
        sqlStr = sqlStr & vbLf & " ORDER BY odam_cnt ASC "
        tempDt = MSSQL_SELECT(mscon, sqlStr, "")

        If tempDt.Rows.Count < 1 Then
            tempDt = Nothing
            Return False
        End If

        clsCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        For Each tempR As DataRow In tempDt.Rows
            If Not damJyRecordSetting(tempR, "odam", jrR, clsCalculate, True, jyR) Then Continue For
            Dup += 1
            jyR.Dup = Dup
            jyR.mIlto = jyR.Dup
            Call hjyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        Next

        tempDt = Nothing
        clsCalculate = Nothing
        Return True
    End Function

    '''<summary>원본 처방 한 줄(idam, odam: 열 이름의 앞머리 Pre)을 jy 구조로 옮긴다. 코드가 없는 줄은 False</summary>
    Private Function damJyRecordSetting(ByVal dR As DataRow, ByVal Pre As String, ByVal jrR As jrRecord, ByVal clsCalculate As Object,
                                        ByVal Hanbang As Boolean, ByRef jyR As jyRecord) As Boolean
        Dim wysR As wysRecord
        Dim hCode As String = "", mCode As String = "", Yewe As String = ""
        Dim Usag As String

        ' Returns before Initialize when the code column is blank, so jyR keeps the previous row's
        ' values; callers skip such rows.
        If Trim(dR.Item(Pre & "_code") & "") = "" Then Return False

        jyR.Initialize()
        jyR.Auto = 0
        jyR.jrAuto = jrR.Auto
        jyR.Saup = jrR.Saup
        jyR.Weibgu = jrR.Weibgu
        jyR.Chart = jrR.Chart
        jyR.Yuhyung = jrR.Yuhyung
        jyR.Jinchal = jrR.Jinchal
        jyR.Ymd = jrR.Ymd
        jyR.Dd = jrR.Dd
        jyR.ysCode = brainYscodeSeek(Trim(dR.Item(Pre & "_code") & ""))

        jyR.Ilto = 1
        If IsNumeric(dR.Item(Pre & "_dosage")) Then jyR.Ilto = dR.Item(Pre & "_dosage")
        jyR.Haesu = 1
        If IsNumeric(dR.Item(Pre & "_times")) Then jyR.Haesu = dR.Item(Pre & "_times")
        jyR.Chongto = 1
        If IsNumeric(dR.Item(Pre & "_day")) Then jyR.Chongto = dR.Item(Pre & "_day")
        If jyR.Haesu > 0 Then jyR.Htoyak = jyR.Ilto / jyR.Haesu

        '급여구분은 묶음(mce)과 같이: bigub 1 => 2, 2 => 3
        jyR.Gu = "0"
        ' bigub "1" maps to Gu "2" and "2" to Gu "3", and anything else gives "0".
        Select Case Trim(dR.Item(Pre & "_bigub") & "")
            Case "1" : jyR.Gu = "2"
            Case "2" : jyR.Gu = "3"
        End Select

        ' The Hanbang branch uses ysReadFromCodeH and sets no price, so Danga keeps its Initialize
        ' value. Only the other branch passes Danga to ysSeek.
        If Hanbang Then
            wysR = clsCalculate.ysReadFromCodeH(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, jyR.Gu)
        Else
            wysR = clsCalculate.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, jyR.Gu)
            '단가는 보험유형, 급여구분의 약가(jk)
            Call ysSeek(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, hCode, mCode, Yewe, jyR.Danga, jyR.Gu)
        End If
        jyR.Myung = wysR.korMyung
        jyR.hCode = wysR.hCode
        jyR.mCode = wysR.mCode
        jyR.Jumsu = jyR.Danga
        ' Amount is price × daily dose × days: 500 × 2 × 7 = 7000.
        jyR.Kumak = jyR.Danga * jyR.Ilto * jyR.Chongto

        '입원은 예외코드(숫자) 아니면 "*", 외래는 비워 둔다 (원외처방 교부번호는 wereKbConv가 넣는다)
        If Trim(jrR.Weibgu) = "1" Then
            If IsNumeric(Trim(wysR.Yewe)) Then
                jyR.Wecode = Trim(wysR.Yewe)
            Else
                jyR.Wecode = "*"
            End If
        End If

        '용법코드는 용법변환(br)과 같이 입원 04, 외래 13 + 원본 용법
        Usag = Trim(dR.Item(Pre & "_usag") & "")
        ' A non-empty usage code gets "04" in front for inpatients and "13" otherwise, so "TID"
        ' becomes "04TID". An empty usage leaves Yongbup as Initialize set it.
        If Usag <> "" Then jyR.Yongbup = IIf(Trim(jrR.Weibgu) = "1", "04", "13") & Usag

        jyR.Gumsaymd = jyR.Ymd
        jyR.gsChk = "0"
        jyR.Giwang = "0"
        jyR.Simya = "0"
        jyR.Chim = "0"
        ' The order date and order days copy the visit date and the day count set above.
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.Chamgo = GetStr(Trim(dR.Item(Pre & "_remark") & ""), 0)
        jyR.Etc8 = jrR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11

        Return True
    End Function

    ''' <summary>
    ''' Doubles single quotes for SQL Server string literals, so "a'b" becomes "a''b". Appending ""
    ''' turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function msText(ByVal value As String) As String
        Return Replace(value & "", "'", "''")
    End Function
    ''' <summary>
    ''' Escapes text with MySqlHelper.EscapeString for the statements sent through My_EXECUTE.
    ''' Appending "" turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function myText(ByVal value As String) As String
        Return MySql.Data.MySqlClient.MySqlHelper.EscapeString(value & "")
    End Function
End Class
