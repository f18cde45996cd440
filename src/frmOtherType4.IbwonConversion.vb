' Converts inpatient treatment rows from an MSSQL source (wijub joined to wdctr) into the MySQL
' treatment tables named in a monthSelectRecord. ibwonStart drives the loop. For each source row
' it fills a brainJinryoRecord, then builds and inserts a jr header through jrStructureSetting,
' which also resolves the header's Auto key. Once per chart+date+doctor key it writes a jn row and
' jc note rows. Once per chart+date key it writes js disease rows and the nursing, vital and
' progress conversions. ichStartYmdSeek must run before the js step, because that step needs the
' admission period's start and end dates. The helpers share myCon, WSREC and the motherForm
' progress controls.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon.modCommon
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills jrR from the source row and its lookups, and inserts it unless ldrgConv is True. In
    ''' that case only the fields and any existing Auto are resolved. Always returns True.
    ''' </summary>
    Private Function jrStructureSetting(ByRef jrR As jrRecord, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal drR As DataRow, ByVal Weibgu As String, Optional ByVal ldrgConv As Boolean = False) As Boolean

        Dim ostr As String

        ' Resets every field before assignment, so values from the previous source row (jrR is
        ' reused by the caller) cannot leak into this one.
        jrR.Initialize()

        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Weibgu = Trim(Weibgu)
        jrR.Chart = bjR.Chart
        jrR.Gongsang = "0"
        jrR.Jongbl = bjR.Part
        ' The source date arrives dashed, so YYYY-MM-DD becomes YYYYMMDD and Dd takes characters
        ' 7-8, the day part.
        jrR.Ymd = Replace(bjR.Yymmdd, "-", "")
        jrR.Dd = Mid(jrR.Ymd, 7, 2)

        jrR.Jinchal = brainJinchalSeek(bjR.ID, "", "")

        ' For Weibgu "2", source Chojae "0"/"1" maps to "1" and "2" maps to "2". Each is bumped by
        ' two ("3"/"4") when Juya is "1". Every other Weibgu gets "1".
        If Weibgu = "2" Then
            ostr = Trim(bjR.Chojae)
            Select Case ostr
                Case "0", "1"    '//재진
                    jrR.Chojae = "1"
                    If Trim(bjR.Juya) = "1" Then jrR.Chojae = "3"
                Case "2"     '//보험초진
                    jrR.Chojae = "2"
                    If Trim(bjR.Juya) = "1" Then jrR.Chojae = "4"
                Case "3"     '//후천성면역결핍
                    jrR.Chojae = "9"
                Case "4"     '//외래암 - 산정특례제외
                    jrR.Chojae = "A"
                Case Else
                    jrR.Chojae = "7"
            End Select
        Else
            jrR.Chojae = "1"
        End If

        ' Kwamok is resolved after Jinchal, because the lookup is keyed by the doctor found above
        ' and the treatment date.
        jrR.Kwamok = doctorKwamokSeek(jrR.Jinchal, jrR.Ymd)
        ' Weibgu "1" rows get a fixed time of "1200" and a Yewe of "*"; other rows take the source
        ' time and the numeric value of Bunup.
        jrR.Time = IIf(Weibgu = "1", "1200", bjR.Time)

        jrR.Gyobu = 0
        jrR.Jy = ""
        jrR.Gongje = "0"
        jrR.Toyak = 0
        jrR.Chong = 0
        jrR.Chung = 0
        jrR.Bon = 0
        jrR.Bigub = 0
        jrR.Chongto = 0
        jrR.Gigan = 0
        jrR.ChkTime = 0
        jrR.Username = ""
        jrR.Etc9 = jrR.Jinchal
        jrR.teChongto = bjR.teChongto

        jrR.SaupKiho = ""
        jrR.Jungno = ""
        jrR.Piboname = ""

        jrR.Yewe = IIf(Weibgu = "1", "*", Val(bjR.Bunup))

        jrR.Yuhyung = brainYuhyungSeek(bjR.bPart, True, jrR.Jongbl, jrR.Gongsang, jrR.sjHuhyu, "")

        jrR.SisulKiho = ""
        jrR.sjGubun = "0"
        jrR.Stat = "0"
        jrR.Simsa = "0"
        jrR.Gongdong = "0"
        jrR.Caltext = ""
        jrR.sjHuhyu = ""

        ' The patient fields are passed so the lookup can fill them. Age below reads birthDay, so
        ' this call must come first.
        InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)
        docMeonheoSeek(jrR.Jinchal, jrR.Ymd, jrR.Etc10, jrR.Etc11)
        ' Val keeps only the leading digits of the first three characters, so a result starting
        ' "7y" yields 7.
        jrR.Age = Val(Microsoft.VisualBasic.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3))

        jrR.encType = WSREC.Setup237
        ' The existing Auto is looked up first. After an insert, a zero Auto is looked up again,
        ' so the caller gets the key that jc and js rows are attached to.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        If ldrgConv = False Then
            jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)
            If jrR.Auto = 0 Then jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Removes jy rows tied to this header's Auto, chart and date. Any failure is rethrown
    ''' unchanged to the caller.
    ''' </summary>
    Private Sub jyDateDelete(ByVal jinryoDbName As String, ByVal jyTable As String, ByVal jrR As jrRecord)
        Try
            Dim sql As String

            sql = " DELETE FROM " & jyTable & " "
            sql = sql & " WHERE jy_jrauto = " & jrR.Auto & " "
            sql = sql & " AND jy_chart = '" & MySqlHelper.EscapeString(jrR.Chart & "") & "' "
            sql = sql & " AND jy_ymd = '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' "
            Call My_EXECUTE(myCon, sql, jinryoDbName)

        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Returns the accident date from the newest bh row for the chart and type whose bh_chymd is on
    ''' or before Startymd. On failure it returns an empty string and sets errmessage.
    ''' </summary>
    Private Function SagoymdSeek(ByRef errmessage As String, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord) As String
        Dim sql, Sagoymd As String
        Dim dt1 As DataTable

        sql = " SELECT * FROM bh "
        sql = sql & " WHERE bh_chart = '" & MySqlHelper.EscapeString(jrR.Chart & "") & "' "
        sql = sql & " AND bh_yuhyung = '" & MySqlHelper.EscapeString(jrR.Yuhyung & "") & "' "
        sql = sql & " AND bh_chymd <= '" & MySqlHelper.EscapeString(bjR.Startymd & "") & "' "
        sql = sql & " ORDER BY bh_chymd DESC "

        dt1 = My_SELECT(myCon, sql, WSREC.DBDir)

        ' No matching insurance history means no accident date can be given, so the caller
        ' receives an empty result and the first message.
        If dt1.Rows.Count < 1 Then
            errmessage = "산재로 등록된 인적내역이 없습니다.!!"
            SagoymdSeek = ""
            Exit Function
        End If

        Sagoymd = Trim(dt1.Rows.Item(0).Item("bh_sagoymd") & "")
        ' Val then Format turns YYYYMMDD into YYYY-MM-DD for IsDate. An empty value or an
        ' eight-digit value whose month part is 13 fails and returns the second message.
        If IsDate(Format(Val(Sagoymd), "0000-00-00")) = False Then
            errmessage = "재해발생 일자가 없거나 잘 못 입력되었습니다.!!"
            SagoymdSeek = ""
            Exit Function
        End If

        SagoymdSeek = Sagoymd
    End Function
    ''' <summary>
    ''' Finds the newest admission period starting on or before Ymd for the chart, admission date
    ''' and type. The result is split by kwamok at '80' using string comparison, matching oHanbang.
    ''' Returns the start date and, by reference, the end date; both are empty when nothing matches.
    ''' </summary>
    Private Function ichStartYmdSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Ymd As String, ByRef Endymd As String, Optional ByVal oHanbang As Boolean = False) As String
        Dim dt1 As DataTable
        Dim sql As String

        dt1 = Nothing
        Dim Startymd As String = ""

        sql = " SELECT ch_startymd, ch_endymd FROM ich "
        sql = sql & " WHERE ch_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "
        sql = sql & " AND ch_ibymd = '" & MySqlHelper.EscapeString(Ibymd & "") & "' "
        sql = sql & " AND ch_yuhyung = '" & MySqlHelper.EscapeString(Yuhyung & "") & "' "
        sql = sql & " AND ch_startymd <= '" & MySqlHelper.EscapeString(Ymd & "") & "' "
        If oHanbang = True Then
            sql = sql & " AND ch_kwamok >= '80' "
        Else
            sql = sql & " AND ch_kwamok < '80' "
        End If
        sql = sql & " ORDER BY ch_startymd DESC "

        dt1 = My_SELECT(myCon, sql, WSREC.DBDir)
        If dt1.Rows.Count < 1 Then
            Endymd = ""
            ichStartYmdSeek = ""
            Exit Function
        Else
            Startymd = Trim(dt1.Rows.Item(0).Item("ch_startymd") & "")
            Endymd = Trim(dt1.Rows.Item(0).Item("ch_endymd") & "")
            ' An open stay has no end date, so the end is built from the start's year and month
            ' plus the day that NalsuGaesan2 returns for them. The disease filter therefore always
            ' gets an upper bound.
            If Trim(Endymd) = "" Then    '//재원중
                Endymd = Microsoft.VisualBasic.Left(Startymd, 6) & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Startymd, 4)), Val(Mid(Startymd, 5, 2)))
            End If
            ichStartYmdSeek = Startymd
        End If
    End Function
    ''' <summary>
    ''' Returns False only when the month range has no source rows; otherwise it returns True after
    ''' every row is processed.
    ''' </summary>
    Private Function ibwonStart(ByVal msCon As SqlClient.SqlConnection, ByVal ocsCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim dt1 As DataTable, sql As String
        Dim bjR As brainJinryoRecord : bjR = New brainJinryoRecord
        Dim jrR As jrRecord : jrR = New jrRecord
        Dim jnR As jnRecord : jnR = New jnRecord
        Dim recCount, i As Integer
        Dim jyCount As Integer = 0
        Dim pky, pky_old, pky2, pky2_old As String
        Dim Dup, jyDup As Integer, Gubun As Boolean

        pky_old = "" : pky2_old = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        sql = " SELECT a.* FROM wijub a , wdctr b "
        sql = sql & vbLf & " WHERE a.ijub_dctr = b.dctr_key "
        If oHanbang = False Then
            sql = sql & " AND b.dctr_gwam < '80' "
        Else
            sql = sql & " AND b.dctr_gwam >= '80' "
        End If
        sql = sql & vbLf & " AND a.ijub_date >= '" & Replace(msR.Fymd, "'", "''") & "' "
        sql = sql & vbLf & " AND a.ijub_date <= '" & Replace(msR.Lymd, "'", "''") & "' "
        ' The sort keeps rows with the same chart, admission date, date and doctor adjacent. This
        ' is what the pky/pky2 change checks below rely on to write each group once.
        sql = sql & vbLf & " ORDER BY a.ijub_cham ASC, a.ijub_in_date ASC, a.ijub_date ASC, a.ijub_dctr ASC "  '//'(주)'을 먼저
        dt1 = MSSQL_SELECT(msCon, sql, "")

        If dt1.Rows.Count < 1 Then
            dt1 = Nothing
            Return False
        End If

        Dim clsC As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        ibwonStart = True

        recCount = dt1.Rows.Count
        i = 0
        For Each dr As DataRow In dt1.Rows
            ' Lets the form repaint and update progress during a long conversion.
            Application.DoEvents()

            i = i + 1

            bjR.Initialize()
            bjR.Cham = Trim(dr.Item("ijub_cham") & "")
            bjR.Yymmdd = Trim(dr.Item("ijub_date") & "")
            bjR.ID = Trim(dr.Item("ijub_dctr") & "")
            bjR.Orgm = Trim(dr.Item("ijub_orgm") & "")
            bjR.Jeung = Trim(dr.Item("ijub_jeung") & "")
            bjR.Dae = Trim(dr.Item("ijub_dae") & "")
            bjR.Part = Trim(dr.Item("ijub_tprt") & "")
            bjR.Bohoja = Trim(dr.Item("ijub_Bohoja") & "")
            bjR.Juya = Trim(dr.Item("ijub_Juya") & "")
            bjR.Time = Trim(dr.Item("ijub_time") & "")
            bjR.mCode = ""
            bjR.Preg = Trim(dr.Item("ijub_Preg") & "")

            bjR.Chart = brainChartSeek(bjR.Cham)
            bjR.Ibymd = Trim(dr.Item("ijub_in_date") & "")
            bjR.teChongto = dr.Item("ijub_out_yak")
            bjR.bPart = brainPartSeek(msCon, bjR.Orgm)
            ' Inpatient headers are always built with Weibgu "1", so Time is "1200" and Yewe is
            ' "*".
            Call jrStructureSetting(jrR, msR, bjR, dr, "1", (False)) '//환자에 대한 자료 입력
            ' Uses the chart and Yuhyung just resolved by jrStructureSetting. Endymd is filled by
            ' reference for ibwonJsConv.
            bjR.Startymd = ichStartYmdSeek(jrR.Chart, bjR.Ibymd, jrR.Yuhyung, jrR.Ymd, bjR.Endymd, (oHanbang))
            bjR.bsCode = bsCodeSeek(myCon, jrR.Chart, bjR.Ibymd, jrR.Ymd, "")

            ' pky separates doctors within a day and pky2 only chart and day. For two rows on one
            ' day with different doctors, jn and jc are written twice, but js, nursing, vitals and
            ' progress are written once.
            pky = bjR.Cham & bjR.Yymmdd & bjR.ID
            pky2 = bjR.Cham & bjR.Yymmdd
            ' Dup restarts per row, so jc numbering counts only the notes added in this call.
            Dup = 0
            Gubun = False
            If Trim(pky_old) <> Trim(pky) Then
                jnR = jnRecordSetting(jrR)
                jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)
                Call ibwonJcConv(msCon, msR, bjR, jrR, Dup, (oHanbang))
                pky_old = pky
            End If
            If Trim(pky2_old) <> Trim(pky2) Then
                ' Diseases are copied only on the period's first day. Gubun then enables adrgConv
                ' for the same row.
                If Trim(jrR.Ymd) = Trim(bjR.Startymd) Then
                    Call ibwonJsConv(msCon, msR, bjR, jrR)
                    Gubun = True
                End If
                Call nsConvOne(ocsCon, bjR, jrR)
                Call vsConvOne(ocsCon, bjR, jrR)
                Call progConvOne(ocsCon, bjR, jrR)
                pky2_old = Trim(pky2)
            End If

            motherForm.lblinfosub.Text = "입원진료내역변환 =>  변환년월" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."
            ' jyCount restarts for each source row before jy conversion.
            jyCount = 0
            Call ibwonJyConv(msCon, msR, bjR, jrR, jyCount, jyDup, (oHanbang))
            ' kbConv runs only for the non-Hanbang pass and only when ibwonJyConv reported a
            ' positive jyDup.
            If oHanbang = False And jyDup > 0 Then Call kbConv(msCon, msR, bjR, jrR, jyDup)
            If oHanbang = False And Gubun = True Then Call adrgConv(msCon, bjR, jrR)

            With motherForm.barSub
                ' Percent done. For example, i=3 of recCount=8 gives 37.5, which CLng rounds to
                ' 38.
                .Value = CLng(i / recCount * 100)
                .Text = .Value & " %"
            End With

        Next
        dt1 = Nothing
    End Function
    ''' <summary>
    ''' Copies the wichb notes for the patient, treatment date and part into jc rows under spCode
    ''' "MX999". The notes are filtered by hy_gubun "1" or "2" per oHanbang. Returns False when no
    ''' note row exists.
    ''' </summary>
    Private Function ibwonJcConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord, ByRef Dup As Integer, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim dt1 As DataTable, sql As String
        Dim jcR As jcRecord = New jcRecord
        Dim Ref1 As String

        sql = " SELECT * FROM wichb "
        sql = sql & vbLf & " WHERE ichb_cham = '" & Replace(bjR.Cham, "'", "''") & "' "
        sql = sql & vbLf & " AND ichb_in_date = '" & Replace(bjR.Yymmdd, "'", "''") & "' "
        sql = sql & vbLf & " AND ichb_tprt = '" & Replace(bjR.Part, "'", "''") & "' "
        If oHanbang = False Then
            sql = sql & vbLf & " AND ichb_hy_gubun = '1' "
        Else
            sql = sql & vbLf & " AND ichb_hy_gubun = '2' "
        End If
        dt1 = MSSQL_SELECT(msCon, sql, "")
        If dt1.Rows.Count < 1 Then
            dt1 = Nothing
            Return False
        End If

        For Each dr As DataRow In dt1.Rows
            Ref1 = Trim(dr.Item("ichb_ref1") & "")
            ' Rows with an empty ref1 are skipped without consuming a Dup number. Dup is by
            ' reference, so numbering stays continuous for the caller.
            If Trim(Ref1) <> "" Then
                Dup = Dup + 1
                With jcR
                    .Initialize()
                    .jrAuto = jrR.Auto
                    .Saup = jrR.Saup
                    .Weibgu = jrR.Weibgu
                    .Chart = jrR.Chart
                    .Yuhyung = jrR.Yuhyung
                    .Jinchal = jrR.Jinchal
                    .Dd = Trim(jrR.Dd)
                    .Ymd = Trim(jrR.Ymd)
                    .Dup = Dup

                    .chGubun = "1"
                    .spGubun = "1"
                    .spCode = "MX999"
                    .ysCode = ""
                    .jyDup = 0

                    .Chamgo = GetStr(Ref1, 0)
                    .Username = ""

                    Call jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
                End With
            End If
        Next
        dt1 = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Copies diseases that overlap the admission period into js rows, in start date and count
    ''' order. A disease overlaps when it starts no later than Endymd and has no end or ends on or
    ''' after Startymd.
    ''' </summary>
    Private Function ibwonJsConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord) As Boolean
        Dim dt1 As DataTable, sql As String
        Dim jsR As jsRecord = New jsRecord
        Dim Dup As Integer = 0
        Dim Disease As String
        Dim sPos As Integer

        sql = " SELECT * FROM widis "
        sql = sql & vbLf & " WHERE idis_cham = '" & Replace(bjR.Cham, "'", "''") & "' "
        sql = sql & vbLf & " AND idis_in_date = '" & Replace(bjR.Ibymd, "'", "''") & "' "
        sql = sql & vbLf & " AND idis_s_date <= '" & Replace(bjR.Endymd, "'", "''") & "' "
        sql = sql & vbLf & " AND ( idis_e_date = '' OR ( idis_e_date <> '' AND idis_e_date >= '" & Replace(bjR.Startymd, "'", "''") & "' ) ) "
        sql = sql & vbLf & " ORDER BY idis_s_date ASC, idis_cnt ASC "
        dt1 = MSSQL_SELECT(msCon, sql, "")
        If dt1.Rows.Count < 1 Then
            dt1 = Nothing
            Return False
        End If

        For Each dr As DataRow In dt1.Rows
            Dup = Dup + 1
            With jsR
                .Initialize()
                .jrAuto = jrR.Auto
                .Saup = Trim(jrR.Saup)
                .Weibgu = Trim(jrR.Weibgu)
                .Chart = Trim(jrR.Chart)
                .Yuhyung = Trim(jrR.Yuhyung)
                .Jinchal = Trim(jrR.Jinchal)
                .Dd = Trim(jrR.Dd)
                .Ymd = Trim(dr.Item("idis_s_date") & "")
                ' Diseases that began before this period are dated at the period start, so Ymd and
                ' Symd never precede it.
                If Trim(.Ymd) < Trim(bjR.Startymd) Then .Ymd = bjR.Startymd
                .Dup = Dup

                Disease = Trim(dr.Item("idis_dism") & "")
                ' The disease code is the text before the first "^", or else before the first "_".
                ' "A01^text" gives "A01", and text with neither mark is kept whole.
                sPos = InStr(Disease, "^")
                If sPos = 0 Then sPos = InStr(Disease, "_")
                If sPos > 0 Then .skCode = Microsoft.VisualBasic.Left(Disease, sPos - 1) Else .skCode = Disease
                .Symd = .Ymd

                .Kwamok = jrR.Kwamok
                .Sanghae = ""
                .SpecialCode = ""

                .Result = "1"
                .Username = ""

                .Part = ""
                .Js1 = ""
                .Js2 = ""
                .Js3 = ""

                .docKind = jrR.Etc10
                .docMeonheo = jrR.Etc11

                Call jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
            End With
        Next
        dt1 = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Classifies a wsuor settlement entry. Group "L" gives dpGubun "01" and "T" gives "04"; any
    ''' other group, a missing row or an empty odamrCheck result returns False. Outputs set before a
    ''' False return keep their values.
    ''' </summary>
    Private Function dpGubunCheck(ByVal msCon As SqlClient.SqlConnection, ByVal suorKey As Integer, ByVal refCon As Integer, ByRef dpGubun As String, ByRef dpCode As String, ByRef dpYoyangkiho As String, ByRef docType As String, ByRef docMeonheo As String) As Boolean
        Dim dt1 As DataTable, sql As String
        Dim Group As String, Ostr As String, Ostr1 As String
        Dt1 = Nothing
        Ostr = "" : Ostr1 = ""
        sql = " SELECT * FROM wsuor "
        sql = sql & " WHERE suor_key = " & suorKey & " "
        dt1 = MSSQL_SELECT(msCon, sql, "")

        If dt1.Rows.Count < 1 Then
            dt1 = Nothing
            Return False
        Else
            Group = Trim(dt1.Rows(0).Item("suor_group") & "")
            Ostr1 = Trim(dt1.Rows(0).Item("suor_id") & "")
            dt1 = Nothing
            Select Case UCase(Group)
                Case "L"       '/~~보험사~~/'
                    dpGubun = "01"
                Case "T"       '/~~임의~~/'
                    dpGubun = "04"
                Case Else             '//~~기타정산~~/'
                    Return False
            End Select

            ' Keys below 100 are zero-padded to two digits: 7 becomes "07", while 123 stays "123".
            If suorKey < 100 Then
                dpCode = Format(suorKey, "00")
            Else
                dpCode = suorKey
            End If

            dpYoyangkiho = Ostr1

            Ostr = odamrCheck(msCon, refCon)
            If Trim(Ostr) = "" Then
                Return False
            Else
                docMeonheo = Ostr
            End If

            ' The third character of suor_id chooses docType: "5" gives "2", "9" gives "3",
            ' anything else "1".
            Select Case Mid(dpYoyangkiho, 3, 1)
                Case "5"
                    docType = "2"
                Case "9"
                    docType = "3"
                Case Else
                    docType = "1"
            End Select
        End If

        Return True

    End Function
End Class
