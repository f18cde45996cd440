Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.recCom
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherConversion


Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function ibwonJsConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord,
                                 ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord) As Boolean
        Dim maxRsDt As DataTable
        Dim strSql As String
        Dim jsR As New pelnodexCalculateStructure.clsCalculateStructure.jsRecord

        Dim maxCnt As Integer
        Dim strYmd As String
        Dim strdupYmd As String

        Dim strTewon As String = ""
        Dim spcIn As String
        Dim spcOut As String
        Dim spcFind As String

        ' The tempjs work table is created here when TableExist reports it missing, so the SELECT
        ' below always has a table to read.
        If TableExist(myCon, "", "test", "tempjs", False) = False Then
            TempJsCreate()
        End If

        ' The tempjs path handles charts with pre-staged diagnoses for this admission. Rows are
        ' matched on chart, admission date and the month the js table covers: the js table name
        ' after its first two characters is compared with the first six characters of tjs_ymd, so
        ' that part of the name must be a yyyymm value.
        strSql = " SELECT * FROM tempjs "
        strSql +=
            vbLf & " WHERE tjs_chart = '" & jrR.Chart & "' "
        strSql +=
            vbLf & " AND tjs_ibymd ='" & bjR.Ibymd & "' "
        strSql +=
            vbLf & " AND LEFT(tjs_ymd,6) = '" & Mid(msR.jsTable, 3) & "' "
        ' tjs_cnt is VARCHAR in TempJsCreate, so this order is text order, e.g. "10" sorts before
        ' "2".
        strSql +=
            vbLf & " ORDER BY tjs_cnt ASC "
        maxRsDt = My_SELECT(myCon, strSql, "test")

        If maxRsDt.Rows.Count > 0 Then
            For Each dr As DataRow In maxRsDt.Rows
                ' The staged count becomes js_dup for the row written below.
                maxCnt = Trim(dr.Item("tjs_cnt") & "")
                jsR.skCode = Trim(dr.Item("tjs_sk") & "")
                ' Codes longer than three characters get a dot after the third one, e.g. "J069"
                ' becomes "J06.9". This is the form used in the existence check and the insert.
                If Len(jsR.skCode) > 3 Then jsR.skCode = Microsoft.VisualBasic.Left(jsR.skCode, 3) & "." & Mid(jsR.skCode, 4)
                jsR.Kwamok = Format(Val(Trim(dr.Item("tjs_kwamok") & "")), "00")
                jsR.Sanghae = ""
                jsR.SpecialCode = Trim(dr.Item("tjs_specialCode") & "")
                jsR.Result = "1"
                ' Rows with no diagnosis code are skipped after the fields are filled, so they
                ' write nothing.
                If Trim(jsR.skCode) = "" Then Continue For
                strSql = " SELECT * FROM " & msR.jsTable & " "
                strSql +=
                    vbLf & " WHERE js_chart = '" & jrR.Chart & "' "
                strSql = strSql &
                         vbLf & " AND js_symd = '" & dr.Item("tjs_Ymd") & "' "
                strSql +=
                    vbLf & " AND js_skcode = '" & jsR.skCode & "' "
                ' An existing js row for the same chart, start date and code is left as it is, so
                ' rerunning a month adds no duplicates.
                If My_SELECT(myCon, strSql, msR.jinryoDbName).Rows.Count > 0 Then Continue For

                strSql = " REPLACE INTO " & msR.jsTable & " "
                strSql +=
                    vbLf & "( js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_dd, js_ymd, js_dup, js_skcode, js_kwamok, js_symd, "
                strSql +=
                    vbLf & " js_sanghae, js_specialcode, js_result, js_username, js_part, js_etc1, js_etc2, js_etc3, js_dockind, js_docmeonheo, js_etc4, js_etc5 ) "
                strSql +=
                    vbLf & " VALUES ("
                ' js_dd is characters 7 and 8 of tjs_Ymd, the day part of a yyyyMMdd value.
                strSql = strSql &
                         vbLf & " " & jrR.Auto & ", '" & jrR.Saup & "', '" & jrR.Weibgu & "', '" & jrR.Chart & "', '" & jrR.Yuhyung & "', '" & Trim(dr.Item("tjs_jinchal") & "") & "', '" & Mid(dr.Item("tjs_Ymd"), 7, 2) & "', '" & dr.Item("tjs_Ymd") & "', "
                strSql = strSql &
                         vbLf & " " & maxCnt & ", '" & jsR.skCode & "', '" & jsR.Kwamok & "', '" & dr.Item("tjs_Ymd") & "', '" & jsR.Sanghae & "', '" & jsR.SpecialCode & "', '" & jsR.Result & "', "
                strSql +=
                    vbLf & " '" & jsR.Username & "', '" & jsR.Part & "', ' ', ' ', ' ', '" & jrR.Etc10 & "', '" & jrR.Etc11 & "', ' ', ' ' ) "
                Call My_EXECUTE(myCon, strSql, msR.jinryoDbName)
            Next

            maxRsDt = Nothing

            ' When tempjs had rows, the function returns here and the idis query below is never
            ' run, even if every staged row was skipped.
            Return True
        End If

        ' From here on the diagnoses come from the SQL Server idis table. Its rows are matched on
        ' hospital, patient, doctor and tPrt, with both the admission date and the diagnosis date
        ' equal to Ibymd.
        maxCnt = 0

        strSql = " SELECT * FROM " & tblR.idisTbl & " "
        strSql +=
            vbLf & " WHERE idis_hid = '" & bjR.hid & "' "
        strSql +=
            vbLf & " AND idis_cham = '" & bjR.Cham & "' "
        strSql = strSql &
                 vbLf & " AND idis_in_date = '" & bjR.Ibymd & "' "
        strSql = strSql &
                 vbLf & " AND idis_date = '" & bjR.Ibymd & "' "
        strSql +=
            vbLf & " AND idis_tprt = '" & bjR.tPrt & "' "
        strSql +=
            vbLf & " AND idis_dctr = '" & bjR.ID & "' "
        strSql +=
            vbLf & " ORDER BY idis_date ASC, idis_cnt ASC "
        maxRsDt = MSSQL_SELECT(msCon, strSql, "")

        ' False tells the caller that no diagnosis was found for this admission day.
        If maxRsDt.Rows.Count < 1 Then
            maxRsDt = Nothing
            Return False
        End If


        For Each dr As DataRow In maxRsDt.Rows
            strYmd = Trim(dr.Item("idis_date") & "")
            strdupYmd = Trim(dr.Item("idis_date") & "")
            ' A blank diagnosis date takes its end month from TewonYmdSearch (the discharge date
            ' found for the chart), or from today when that search gives nothing.
            If strdupYmd = "" Then
                TewonYmdSearch(jrR.Chart, strYmd, strTewon)
                If strTewon = "" Then
                    strdupYmd = Format(Today, "yyyyMMdd")
                Else
                    strdupYmd = strTewon
                End If
            End If

            Dim dd As String
            dd = strYmd
            ' One js row is written for each month from dd up to the end month, comparing yyyyMM
            ' text. When both dates are the same, exactly one row is written.
            Do
                If Microsoft.VisualBasic.Left(Trim(dd), 6) > Microsoft.VisualBasic.Left(strdupYmd, 6) Then Exit Do
                jsR.Initialize()

                maxCnt = Trim(dr.Item("idis_cnt") & "")
                If maxCnt = 1 Then
                    jsR.SpecialCode = bjR.Vcode
                Else
                    jsR.SpecialCode = ""
                End If

                ' The code is cut before a "^" or "_" marker found after the first character, and
                ' "_" wins when both are present, e.g. "J069^1" becomes "J069". A marker in the
                ' first position is ignored.
                spcIn = InStr(Trim(dr.Item("idis_dism") & ""), "^")
                spcOut = InStr(Trim(dr.Item("idis_dism") & ""), "_")
                If spcIn > 1 Or spcOut > 1 Then
                    spcFind = spcIn
                    If spcOut > 1 Then spcFind = spcOut
                    jsR.skCode = Microsoft.VisualBasic.Left(Trim(dr.Item("idis_dism") & ""), spcFind - 1)
                Else
                    jsR.skCode = Trim(dr.Item("idis_dism") & "")
                End If

                jsR.jrAuto = jrR.Auto
                jsR.Saup = Trim(jrR.Saup)
                jsR.Weibgu = Trim(jrR.Weibgu)
                jsR.Chart = Trim(jrR.Chart)
                jsR.Yuhyung = Trim(jrR.Yuhyung)
                jsR.Jinchal = Trim(jrR.Jinchal)
                jsR.Ymd = dd
                ' The day is the last two characters of dd.
                jsR.Dd = Microsoft.VisualBasic.Right(dd, 2)
                jsR.Dup = maxCnt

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
                ' The doctor kind and licence come from jrR.Etc10 and jrR.Etc11, the same fields
                ' the tempjs insert uses for js_dockind and js_docmeonheo.
                jsR.docKind = jrR.Etc10
                jsR.docMeonheo = jrR.Etc11

                Call jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
                ' Moves to the first day of the next month, e.g. "20240115" is formatted as
                ' "2024-01-15", becomes "20240215", then "20240201". Later months therefore start
                ' on day 01.
                dd = Format(DateAdd("m", 1, Format(Val(dd), "0000-00-00")), "yyyyMMdd")
                dd = Microsoft.VisualBasic.Left(dd, 6) & "01"
            Loop

        Next

        maxRsDt = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Converts admission visit rows in the month range into jn, js, jc and jy records. Each visit
    ''' row (one patient, date and doctor) starts a new jn record and jc conversion, and its
    ''' prescriptions are added through IbwonJyConv.
    ''' </summary>
    Private Function ibwonStart(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord) As Boolean
        Dim IbwonDt As DataTable
        Dim strSql As String
        Dim bjR As New brainJinryoRecord
        Dim jrR As New pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        Dim jnR As New pelnodexCalculateStructure.clsCalculateStructure.jnRecord


        Dim recNo As Integer
        Dim readCount As Integer
        Dim maxCnt As Integer
        Dim lastJrNo As Integer = 0
        Dim jcObj As Integer
        Dim oldFullKey As String = ""
        Dim curFullKey As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        '입원지정일자 별로 자료변환
        strSql = " SELECT a.* FROM " & tblR.ijubTbl & " a , " & tblR.dctrTbl & " b "
        strSql +=
            vbLf & " WHERE  a.ijub_hid = b.dctr_hid "
        strSql +=
            vbLf & " AND  a.ijub_dctr = b.dctr_key "
        strSql +=
            vbLf & " AND b.dctr_gwam < '80' "
        strSql = strSql &
                 vbLf & " AND a.ijub_date >= '" & msR.Fymd & "' "
        strSql = strSql &
                 vbLf & " AND a.ijub_date <= '" & msR.Lymd & "' "
        ' Within one admission date this order keeps rows with the same patient, date and doctor
        ' together, so the key check below handles each such group once.
        strSql +=
            vbLf & " ORDER BY a.ijub_in_date ASC, a.ijub_cham ASC, a.ijub_date ASC, a.ijub_dctr ASC "
        IbwonDt = MSSQL_SELECT(msCon, strSql, "")

        ' An empty range returns False before the progress bar is touched again.
        If IbwonDt.Rows.Count < 1 Then
            IbwonDt = Nothing
            Return False
        End If


        Dim jngi As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        ibwonStart = True

        readCount = IbwonDt.Rows.Count
        recNo = 0


        For Each dr As DataRow In IbwonDt.Rows

            Application.DoEvents()

            recNo += 1

            '입원지정일자 별로 자료변환
            bjR.Initialize()
            bjR.hid = Trim(dr.Item("ijub_hid") & "")
            bjR.Cham = Trim(dr.Item("ijub_cham") & "")
            bjR.Yymmdd = Trim(dr.Item("ijub_date") & "")
            bjR.ID = Trim(dr.Item("ijub_dctr") & "")
            bjR.Orgm = Trim(dr.Item("ijub_orgm") & "")
            bjR.Jeung = Trim(dr.Item("ijub_jeung") & "")
            bjR.Dae = Trim(dr.Item("ijub_dae") & "")
            bjR.tPrt = Trim(dr.Item("ijub_tprt") & "")
            bjR.Part = Trim(dr.Item("ijub_part") & "")
            bjR.Bohoja = Trim(dr.Item("ijub_Bohoja") & "")
            bjR.Juya = Trim(dr.Item("ijub_Juya") & "")
            bjR.Time = Trim(dr.Item("ijub_time") & "")
            bjR.Vcode = Trim(dr.Item("ijub_vcod") & "")
            bjR.mCode = ""
            bjR.Preg = Trim(dr.Item("ijub_Preg") & "")

            ' The chart number is derived from the patient number through brainChartSeek, so it
            ' follows the chartToIlyun setting.
            bjR.Chart = brainChartSeek(bjR.Cham)
            bjR.Ibymd = Trim(dr.Item("ijub_in_date") & "")
            ' The discharge medication days come from here. IbwonJyConv adds the discharge
            ' dispensing fee when this value is above zero.
            bjR.Teyakilsu = dr.Item("ijub_out_yak")

            ' The key is patient, date and doctor joined without a separator. It is compared with
            ' the previous row to detect a new visit.
            curFullKey = bjR.Cham & bjR.Yymmdd & bjR.ID
            Call jrStructureSetting(jrR, msR, bjR, dr, "1")

            '퇴원 알고리듬 변경( 2015.01.16 )
            maxCnt = 0
            If Trim(oldFullKey) <> Trim(curFullKey) Then
                jnR = jnRecordSetting(jrR)
                Call jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)
                ' Diagnoses are converted only on the admission day itself, not on later days of
                ' the stay.
                If bjR.Yymmdd = bjR.Ibymd Then
                    Call ibwonJsConv(msCon, msR, bjR, jrR)
                End If
                Call ibwonJcConv(msCon, msR, bjR, jrR, maxCnt)
                oldFullKey = curFullKey
            End If

            motherForm.lblinfosub.Text = "입원진료내역변환 =>  변환년월" & Format(Val(msR.Ym), "0000년 00월") &
                                         " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" &
                                         Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."
            ' This call runs for every row, including repeated keys. lastJrNo and jcObj live
            ' outside the loop, so jy numbering continues across rows that share a jr number.
            Call IbwonJyConv(msCon, msR, bjR, jrR, lastJrNo, jcObj)

            With motherForm.barSub
                ' readCount is never zero here because of the earlier exit. Example: 30 of 120
                ' rows gives 25 %.
                .Value = CLng(recNo / readCount * 100)
                .Text = .Value & " %"
            End With


        Next
        IbwonDt = Nothing

    End Function

    '''<summary>입원 처방(idam)을 jy로 변환</summary>
    '''<param name="lastJrNo">앞 줄의 진료(jr) 번호: 진료가 바뀌면 그 진료의 jy를 지우고 번호를 1부터 다시 매긴다</param>
    '''<param name="Dup">그 진료의 jy 번호 (퇴원약조제료, 처방 순)</param>
    Private Function IbwonJyConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord,
                                 ByVal jrR As jrRecord, ByRef lastJrNo As Integer, ByRef Dup As Integer) As Boolean
        Dim damDt As DataTable
        Dim strSql As String
        Dim jyR As New jyRecord
        Dim clsCalculate As Object

        ' On the first row of a new jr number, that jr's existing jy rows are deleted and
        ' numbering restarts. The delete happens even when no idam rows are found below.
        If lastJrNo <> jrR.Auto Then
            Call jyDateDelete(msR.jinryoDbName, msR.jyTable, jrR)
            Dup = 0
            '퇴원약 조제일수가 있으면 퇴원약조제료를 먼저 넣는다
            If bjR.Teyakilsu > 0 Then
                jrR.teChongto = bjR.Teyakilsu
                Call tewonTalmeroInsert(msR, jrR, Dup)
            End If
            lastJrNo = jrR.Auto
        End If

        strSql = " SELECT * FROM " & tblR.idamTbl & " "
        ' Quotes are doubled for SQL Server.
        strSql +=
            vbLf & " WHERE idam_hid = '" & Replace(bjR.hid & "", "'", "''") & "' "
        strSql +=
            vbLf & " AND idam_cham = '" & Replace(bjR.Cham & "", "'", "''") & "' "
        strSql +=
            vbLf & " AND idam_in_date = '" & Replace(bjR.Ibymd & "", "'", "''") & "' "
        strSql +=
            vbLf & " AND idam_date = '" & Replace(bjR.Yymmdd & "", "'", "''") & "' "
        strSql +=
            vbLf & " AND idam_tprt = '" & Replace(bjR.tPrt & "", "'", "''") & "' "
        strSql +=
            vbLf & " AND idam_dctr = '" & Replace(bjR.ID & "", "'", "''") & "' "
        strSql +=
            vbLf & " ORDER BY idam_cnt ASC "
        damDt = MSSQL_SELECT(msCon, strSql, "")

        ' False means no prescriptions exist for this day. Dup and lastJrNo keep the values set
        ' above.
        If damDt.Rows.Count < 1 Then
            damDt = Nothing
            Return False
        End If

        clsCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        For Each dr As DataRow In damDt.Rows
            ' Rows rejected by damJyRecordSetting are skipped before Dup is raised, so inserted
            ' rows are numbered without gaps.
            If Not damJyRecordSetting(dr, "idam", jrR, clsCalculate, False, jyR) Then Continue For
            Dup += 1
            jyR.Dup = Dup
            ' mIlto is set to the same running number as Dup.
            jyR.mIlto = jyR.Dup
            Call jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        Next

        damDt = Nothing
        clsCalculate = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Creates the staging table read by ibwonJsConv. Its key of chart, admission date, date and
    ''' count allows only one row per count on a given day.
    ''' </summary>
    Private Sub TempJsCreate()
        ' An error from the CREATE, such as the table already existing, is ignored.
        On Error Resume Next
        Dim strSql As String

        strSql = " CREATE TABLE Tempjs  ( "
        strSql +=
            vbCrLf & " tjs_chart VARCHAR(8) NOT NULL, "
        strSql +=
            vbCrLf & " tjs_ibymd VARCHAR(8) NOT NULL , "
        strSql +=
            vbCrLf & " tjs_jinchal VARCHAR(5) NOT NULL , "
        strSql +=
            vbCrLf & " tjs_kwamok VARCHAR(5) NOT NULL , "
        strSql +=
            vbCrLf & " tjs_ymd VARCHAR(8) NOT NULL, "
        strSql +=
            vbCrLf & " tjs_cnt VARCHAR(10) NOT NULL , "
        strSql +=
            vbCrLf & " tjs_sk VARCHAR(8) , "
        strSql +=
            vbCrLf & " tjs_specialcode VARCHAR(8) , "
        strSql +=
            vbCrLf & " tjs_symd VARCHAR(8) , "
        strSql +=
            vbCrLf & " tjs_eymd VARCHAR(8), "
        strSql +=
            vbCrLf & " PRIMARY KEY ( tjs_chart, tjs_ibymd, tjs_ymd,tjs_cnt ), "
        strSql +=
            vbCrLf & " INDEX name ( tjs_chart, tjs_ibymd, tjs_ymd,tjs_cnt )) "
        Call My_EXECUTE(myCon, strSql, "test")
        On Error GoTo 0
    End Sub
End Class
