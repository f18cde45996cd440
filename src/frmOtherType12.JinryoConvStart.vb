' Converts a month's visit rows from a SQL Server listing table into MySQL-side visit tables, one
' listing row at a time. jinryoConvStart reads the rows for msR's date range, ordered by code and
' date. For each row it fills a nixListRecord, builds and inserts a jrRecord through
' jrStructureSetting, and then runs the jn, jc, js, kb, jy and EyeLab conversions against that
' jrRecord. Inpatient rows (Weibgu "1") also get admission and start dates first. The form-level
' selR selection and the motherForm progress controls are shared by every step, and the later
' steps rely on the fields jrStructureSetting fills.
Imports System.Data.SqlClient
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon
Imports cspVarSetup.VarSetup
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports MySql.Data.MySqlClient

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Appending "" turns Nothing into an empty string before MySQL escaping, so a missing value
    ''' becomes '' in the statement.
    ''' </summary>
    Private Shared Function myText(ByVal value As String) As String
        Return MySqlHelper.EscapeString(value & "")
    End Function

    ''' <summary>
    ''' Doubles single quotes for SQL Server literals, so a'b becomes a''b; Nothing becomes an empty
    ''' string.
    ''' </summary>
    Private Shared Function msText(ByVal value As String) As String
        Return Replace(value & "", "'", "''")
    End Function

    ''' <summary>
    ''' Fills jrR from one listing row, ensures a person record exists, inserts the visit into msR's
    ''' jr table and moves the wj row forward to this visit. It returns True whenever it finishes.
    ''' </summary>
    Private Function jrStructureSetting(ByRef jrR As jrRecord, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord, ByVal drR As DataRow, Optional ByVal oHanbang As Boolean = False) As Boolean
        jrR.Initialize()
        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Chart = otherChartSeek(nlR.Code, 0, True)
        jrR.Weibgu = ""
        jrR.Gongsang = "0"
        jrR.SaupKiho = ""
        jrR.Jongbl = ""
        ' Weibgu, Gongsang, SaupKiho and Jongbl are reset before this lookup receives them, and
        ' the Weibgu tests below read whatever they hold afterward.
        jrR.Yuhyung = nixYuhyungSeek(nlR.Gb1, jrR.SaupKiho, jrR.Jongbl, jrR.Weibgu, jrR.Gongsang)

        jrR.Ymd = nlR.Ymd
        ' Characters 7-8 of Ymd give the day, so "20190805" yields "05".
        jrR.Dd = Mid(jrR.Ymd, 7, 2)
        jrR.Jinchal = nlR.Jinchal
        ' Only Weibgu "2" derives Chojae from Tn1 (also passing Etc7); every other value gets "1".
        If Trim(jrR.Weibgu) = "2" Then
            jrR.Chojae = nixChojaeSeek(nlR.Tn1, jrR.Etc7)
        Else
            jrR.Chojae = "1"
        End If
        ' Colons are dropped and four characters kept, so "09:30:15" becomes "0930".
        jrR.Time = Strings.Left(Replace(nlR.Tme, ":", ""), 4)
        '공상구분이 000,001만 적용(cspDB에 없는 경우에만 변환)
        If Trim(jrR.Yuhyung) = "04" Or Trim(jrR.Yuhyung) = "05" Then
            ' For Yuhyung "04" or "05", a Gongsang already set to "1" or "7" is kept; anything
            ' else is replaced from Gb6.
            If Trim(jrR.Gongsang) <> "1" And Trim(jrR.Gongsang) <> "7" Then
                jrR.Gongsang = nixGongsangSeek(nlR.Gb6, jrR.Gongsang)
            End If
        End If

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
        jrR.teChongto = 0
        jrR.Jungno = ""
        jrR.Piboname = ""

        ' Weibgu "1" gets "*"; otherwise the region flag on selR chooses between "01" and empty.
        If Trim(jrR.Weibgu) = "1" Then
            jrR.Yewe = "*"
        Else
            jrR.Yewe = IIf(selR.yeweRegion = True, "01", "")
        End If

        jrR.SisulKiho = ""
        jrR.sjGubun = "0"
        jrR.Stat = "0"
        jrR.Simsa = "0"
        jrR.Gongdong = "0"
        jrR.Caltext = ""
        jrR.sjHuhyu = ""

        jrR.Kwamok = nlR.Gb2

        docMeonheoSeek(jrR.Jinchal, jrR.Ymd, jrR.docKind, jrR.docMeonheo)
        ' These copies are taken after docMeonheoSeek so they carry the doctor values it looked
        ' up.
        jrR.Etc9 = jrR.Jinchal
        jrR.Etc10 = jrR.docKind
        jrR.Etc11 = jrR.docMeonheo

        ' When no person is found, bhNewInsert adds one and the lookup is repeated so Suname,
        ' Jumin, Sex and birthDay get filled; the second result is not checked.
        If Not InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay) Then
            '--------------------------------------------------------------------------
            ' 2015.05.21수정 : 인적사항에 등록된 정보가 없을 경우 CSP인적에 자동등록
            '--------------------------------------------------------------------------
            bhNewInsert(jrR.Chart, jrR.Ymd, jrR.Yuhyung, jrR.SaupKiho, jrR.Jungno, jrR.Jongbl, jrR.Piboname)

            InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)
        End If

        ' Val reads only the leading number of the first three characters of AgeCalculate's result
        ' and stops at the first non-digit.
        jrR.Age = Val(Strings.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3))

        jrR.encType = modCommon.WSREC.Setup237 '--> 엔크립션설정

        ' Auto is sought before the insert and read again after it if still 0, so a visit with no
        ' earlier match still leaves with its key in jrR.Auto for later steps.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)
        If jrR.Auto = 0 Then jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)

        ' Only a wj row for this chart whose wj_lymd is earlier than this visit is updated. For
        ' example, stored 20190801 with visit 20190805 is updated, while visit 20190730 leaves the
        ' row unchanged. Because the listing is read in date order per chart, the row ends on the
        ' chart's latest converted visit.
        Dim iSql As String = " UPDATE wj SET "
        iSql = iSql & " wj_jinchal = '" & myText(jrR.Jinchal) & "', "
        iSql = iSql & " wj_kwamok = '" & myText(jrR.Kwamok) & "', "
        iSql = iSql & " wj_lymd = '" & myText(jrR.Ymd) & "' "
        iSql = iSql & " WHERE wj_chart = '" & myText(jrR.Chart) & "' "
        iSql = iSql & " AND wj_lymd < '" & myText(jrR.Ymd) & "' "
        cspModCommon.modCommon.My_EXECUTE(cspModCommon.modCommon.myCon, iSql, modCommon.WSREC.DBDir)

        Return True
    End Function

    ''' <summary>
    ''' Removes the rows tied to one visit, matched on its numeric Auto key, chart and date.
    ''' </summary>
    Private Sub jyDateDelete(ByVal jinryoDbName As String, ByVal jyTable As String, ByVal jrR As jrRecord)
        Try
            ' The table name is concatenated as given. Any error during the delete is passed on to the caller.
            Dim iSql As String = " DELETE FROM " & jyTable & " "
            iSql = iSql & " WHERE jy_jrauto = " & jrR.Auto & " "
            iSql = iSql & " AND jy_chart = '" & myText(jrR.Chart) & "' "
            iSql = iSql & " AND jy_ymd = '" & myText(jrR.Ymd) & "' "
            cspModCommon.modCommon.My_EXECUTE(cspModCommon.modCommon.myCon, iSql, jinryoDbName)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns bh_sagoymd from the newest bh row for this chart and type whose bh_chymd is on or
    ''' before Startymd. When there is no row or no valid date, it sets errmessage and returns "".
    ''' </summary>
    Private Function SagoymdSeek(ByRef errmessage As String, ByVal Chart As String, ByVal Yuhyung As String, ByVal Startymd As String) As String
        Dim iSql As String = " SELECT * FROM bh "
        iSql = iSql & " WHERE bh_chart = '" & myText(Chart) & "' "
        iSql = iSql & " AND bh_yuhyung = '" & myText(Yuhyung) & "' "
        iSql = iSql & " AND bh_chymd <= '" & myText(Startymd) & "' "
        iSql = iSql & " ORDER BY bh_chymd DESC "
        Dim iDt1 As DataTable = cspModCommon.modCommon.My_SELECT(cspModCommon.modCommon.myCon, iSql, modCommon.WSREC.DBDir)
        If iDt1.Rows.Count < 1 Then
            errmessage = "산재로 등록된 인적내역이 없습니다.!!"
            Return ""
        End If

        Dim rtnValue As String = Trim(iDt1.Rows(0)("bh_sagoymd") & "")
        ' The value is checked by formatting it as a date. "20190805" becomes "2019-08-05", which
        ' passes. Empty gives "0000-00-00" and "20191345" gives "2019-13-45", and both fail.
        If Not IsDate(Format(Val(rtnValue), "0000-00-00")) Then
            errmessage = "재해발생 일자가 없거나 잘 못 입력되었습니다.!!"
            Return ""
        End If

        iDt1 = Nothing

        Return rtnValue
    End Function

    ''' <summary>
    ''' Finds the latest ich start date on or before Ymd for this chart, admission date and type,
    ''' and also returns its end date and ch_jabo through the ByRef arguments. With no match, all
    ''' three are "".
    ''' </summary>
    Private Function ichStartYmdSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Ymd As String, ByRef Endymd As String, ByRef Jabo As String,
    Optional ByVal oHanbang As Boolean = False) As String
        Dim iDt1 As DataTable = Nothing
        '-----------------------------------------------------------------------------------------
        '2014.02.14 수정-초진일 뒤에 다시 내원한 경우
        '39232 - 입원시작일 없는 경우 로직 제거, 2019.08.05
        '-----------------------------------------------------------------------------------------
        Dim rtnValue As String = ""
        Dim iSql As String = " SELECT ch_startymd, ch_endymd, ch_jabo FROM ich "
        iSql = iSql & " WHERE ch_chart = '" & myText(Chart) & "' "
        iSql = iSql & " AND ch_ibymd = '" & myText(Ibymd) & "' "
        iSql = iSql & " AND ch_yuhyung = '" & myText(Yuhyung) & "' "
        iSql = iSql & " AND ch_startymd <= '" & myText(Ymd) & "' "
        ' oHanbang splits rows by ch_kwamok as a string compared with '80': at or above for true,
        ' below for false.
        If oHanbang = True Then
            iSql = iSql & " AND ch_kwamok >= '80' "
        Else
            iSql = iSql & " AND ch_kwamok < '80' "
        End If
        iSql = iSql & " ORDER BY ch_startymd DESC "
        iDt1 = cspModCommon.modCommon.My_SELECT(cspModCommon.modCommon.myCon, iSql, modCommon.WSREC.DBDir)
        If iDt1.Rows.Count < 1 Then
            Endymd = ""
            Jabo = ""
            Return ""
        End If

        rtnValue = Trim(iDt1.Rows(0)("ch_startymd") & "")

        Endymd = Trim(iDt1.Rows(0)("ch_endymd") & "")
        ' An empty end date is built from the start's year and month plus the day part from
        ' NalsuGaesan2. For example, start "20190805" passes 2019 and 8.
        If Trim(Endymd) = "" Then Endymd = Strings.Left(rtnValue, 6) & modCommon.NalsuGaesan2(Val(Strings.Left(rtnValue, 4)), Val(Mid(rtnValue, 5, 2)))
        Jabo = Trim(iDt1.Rows(0)("ch_jabo") & "")

        Return rtnValue
    End Function

    ''' <summary>
    ''' Looks up m3approval by code and numeric date, returning ret_cfhccfrno and setting bonGubun
    ''' from tjcode. Both are "" when no row exists.
    ''' </summary>
    Private Function nixAdmNumberSeek(ByVal msCon As SqlConnection, ByVal nlR As nixListRecord, ByRef bonGubun As String) As String
        Dim rtnValue As String
        Dim iSql As String = " SELECT ret_cfhccfrno, tjcode FROM m3approval "
        iSql = iSql & " WHERE code = '" & msText(nlR.Code) & "' "
        ' Ymd goes in as a number through Val, unquoted, unlike the string dates in the other
        ' queries.
        iSql = iSql & " AND ymd = " & Val(nlR.Ymd) & " "

        Dim iDt1 As DataTable = cspModCommon.modCommon.MSSQL_SELECT(msCon, iSql, "")
        If iDt1.Rows.Count < 1 Then
            bonGubun = ""
            rtnValue = ""
        Else
            bonGubun = Trim(iDt1.Rows(0)("tjcode") & "")
            rtnValue = Trim(iDt1.Rows(0)("ret_cfhccfrno") & "")
        End If
        iDt1.Dispose()
        iDt1 = Nothing

        Return rtnValue
    End Function

    ''' <summary>
    ''' Returns the visit's userid as two digits, so 3 becomes "03". It falls back to "01" when no
    ''' header row exists or any error is raised.
    ''' </summary>
    Private Function nixJinchalSeek(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord) As String
        On Error GoTo ErrM

        Dim iSql As String = " SELECT userid FROM " & msR.nixJDbName & ".." & msR.nixChHedTbl & " "
        iSql = iSql & " WHERE chtno = '" & msText(nlR.Code) & "' "
        iSql = iSql & " AND ymd = '" & msText(nlR.Ymd) & "' "
        Dim iDt1 As DataTable = cspModCommon.modCommon.MSSQL_SELECT(msCon, iSql, "")
        If iDt1.Rows.Count < 1 Then
            nixJinchalSeek = "01"
        Else
            nixJinchalSeek = Format(Val(iDt1.Rows(0)("userid")), "00")
        End If
        iDt1.Dispose()
        iDt1 = Nothing
        On Error GoTo 0
        Exit Function
ErrM:
        On Error GoTo 0
        Return "01"
    End Function

    ''' <summary>
    ''' Returns False without touching progress beyond the reset when the range has no listing rows;
    ''' otherwise it converts each row and returns True.
    ''' </summary>
    Private Function jinryoConvStart(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal Weibgu As String, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim nlR As New nixListRecord
        Dim jrR As New jrRecord
        Dim jnR As New cspCalculateStructure.clsCalculateStructure.jnRecord

        Dim iCnt As Integer
        Dim TotCnt As Integer

        Dim seq As Integer = 0
        Dim jcCnt As Integer
        Dim tchartChanged As Boolean = False
        Dim bfChart As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        Dim iSql As String = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixLstTbl & " "
        iSql = iSql & " WHERE ymd >= '" & msText(msR.Fymd) & "' "
        iSql = iSql & " AND ymd <= '" & msText(msR.Lymd) & "' "
        ' selR.Weibgu "0" reads all rows, "2" keeps only the listed gb1 values, and any other
        ' value keeps only rows outside that list.
        If Trim(selR.Weibgu) <> "0" Then
            If Trim(selR.Weibgu) = "2" Then
                iSql = iSql & " AND gb1 IN ( 0, 1, 2, 3, 4, 5, 9, 12, 14, 16, 18, 20 ) "
            Else
                iSql = iSql & " AND NOT(gb1 IN ( 0, 1, 2, 3, 4, 5, 9, 12, 14, 16, 18, 20 )) "
            End If
        End If
        ' Ordering by code then date makes each chart's rows contiguous and chronological, which
        ' the chart-change detection and the wj date update below depend on.
        iSql = iSql & " ORDER BY code ASC, ymd ASC "
        Dim iDt1 As DataTable = cspModCommon.modCommon.MSSQL_SELECT(msCon, iSql, "")
        If iDt1.Rows.Count < 1 Then
            iDt1.Dispose()
            iDt1 = Nothing
            Return False
        End If

        TotCnt = iDt1.Rows.Count
        iCnt = 0

        For Each iDr1 As DataRow In iDt1.Rows
            ' Lets the form repaint its labels and progress bar during the long loop.
            Application.DoEvents()

            iCnt = iCnt + 1

            nlR.Initialize()
            nlR.Key = Trim(iDr1("key") & "")
            nlR.Code = Trim(iDr1("code") & "")
            nlR.Ymd = Trim(iDr1("ymd") & "")
            nlR.ID = Trim(iDr1("id") & "")
            nlR.Nm = Trim(iDr1("nm") & "")
            nlR.Gb1 = CInt(iDr1("gb1"))
            nlR.Gb2 = CStr(iDr1("gb2"))
            nlR.Gb3 = CInt(iDr1("gb3"))
            nlR.Gb4 = CInt(iDr1("gb4"))
            nlR.Gb5 = CInt(iDr1("gb5"))
            nlR.Gb6 = CInt(iDr1("gb6"))
            nlR.Nw = CInt(iDr1("nw"))
            nlR.Tme = Trim(iDr1("tme") & "")
            nlR.Sw1 = CInt(iDr1("sw1"))
            nlR.Sw2 = CInt(iDr1("sw2"))
            nlR.Sw3 = CInt(iDr1("sw3"))
            nlR.Sw4 = CInt(iDr1("sw4"))
            nlR.Sw5 = CInt(iDr1("sw5"))

            nlR.Tn1 = CInt(iDr1("Tn1"))
            nlR.Tn2 = CInt(iDr1("Tn2"))
            nlR.Tn3 = CInt(iDr1("Tn3"))
            nlR.Tn4 = CInt(iDr1("Tn4"))
            nlR.Tn5 = CInt(iDr1("Tn5"))

            nlR.Tt1 = CStr(iDr1("tt1"))
            nlR.Tt2 = CStr(iDr1("tt2"))
            nlR.Tt3 = CStr(iDr1("tt3"))
            nlR.Tt4 = CStr(iDr1("tt4"))
            nlR.Tt5 = CStr(iDr1("tt5"))

            '------------------------------------------------------
            '<< 진료정보 >>
            '------------------------------------------------------
            nlR.Jinchal = nixJinchalSeek(msCon, msR, nlR)

            '------------------------------------------------------
            '<< JR 등록 >>
            '------------------------------------------------------
            jrStructureSetting(jrR, msR, nlR, iDr1, oHanbang)

            ' The admission date must be found before ichStartYmdSeek and bsCodeSeek, which both
            ' take nlR.Ibymd.
            If Trim(jrR.Weibgu) = "1" Then
                nlR.Ibymd = ibymdSeekFromDate(jrR.Chart, nlR.Ymd, nlR.FIbymd, 0, nlR.Teymd)
            End If

            '-----------------------------------------------------------------------------
            ' << 입원일 경우 bs코드 구해옴 >>
            '-----------------------------------------------------------------------------
            If Trim(jrR.Weibgu) = "1" Then
                nlR.Startymd = ichStartYmdSeek(jrR.Chart, nlR.Ibymd, jrR.Yuhyung, jrR.Ymd, nlR.Endymd, nlR.Jabo, oHanbang)
                nlR.bsCode = bsCodeSeek(myCon, jrR.Chart, nlR.Ibymd, jrR.Ymd, "")
            End If

            '------------------------------------------------------
            '<< JN 등록 >>
            '------------------------------------------------------
            jnR = jnRecordSetting(jrR)
            ' The jn record is built from jrR after jrStructureSetting, so it carries the Auto key
            ' and the looked-up person fields.
            jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)

            ' Admission number and bonGubun are fetched only for Weibgu "2" with Yuhyung "05", the
            ' same condition that writes MT018 and MT019 below.
            If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                nlR.admNumber = nixAdmNumberSeek(msCon, nlR, nlR.bonGubun)
            End If

            motherForm.lblinfosub.Text = IIf(oHanbang = True, "한방 : ", "양방 : ") & IIf(Trim(jrR.Weibgu) = "1", "입원", "외래") & "진료내역변환 => " _
            & " 변환년월 : " & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."

            '-------------------------------------------------------------
            '<< JC 등록 >> 2019.07.02
            '-------------------------------------------------------------
            jcCnt = 0
            ' jcCnt starts at 0 for each row, then counts these inserts and is handed on to jcConv
            ' and jyConv.
            If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                If Trim(nlR.bonGubun) <> "" Then
                    jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcCnt, "1", "1", "MT018", SqlStr(Strings.Left(nlR.bonGubun, 4), 0), "", 0, False)
                End If
                If Trim(nlR.admNumber) <> "" Then
                    ' Mid from position 11 keeps the tail of the number, so a 14-character value
                    ' contributes its last 4 characters.
                    jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcCnt, "1", "1", "MT019", SqlStr(Mid(nlR.admNumber, 11), 0), "", 0, False)
                End If
            End If

            '------------------------------------------------------
            '재해일 반영-차트가 변경되는  경우
            '------------------------------------------------------
            tchartChanged = False
            ' bfChart starts empty, so the first row counts as a change, as does each first row of
            ' a new chart.
            If Trim(bfChart) <> Trim(jrR.Chart) Then
                tchartChanged = True
                bfChart = Trim(jrR.Chart)
            End If

            '------------------------------------------------------
            'JS 등록
            '------------------------------------------------------
            If Trim(jrR.Weibgu) = "1" Then
                ' Inpatient rows, and outpatient rows dated before 20070701, convert from
                ' nixChDisTbl once per chart. Later outpatient rows convert from nixChDdyTbl on
                ' every row. The yyyymmdd strings compare correctly as text.
                If tchartChanged = True Then jsConv(msCon, msR, nlR, jrR, msR.nixChDisTbl, False, oHanbang)
            Else
                '2007년 07월 01일을 기준으로 변환
                If Trim(jrR.Ymd) < "20070701" Then
                    If tchartChanged = True Then jsConv(msCon, msR, nlR, jrR, msR.nixChDisTbl, False, oHanbang)
                Else
                    jsConv(msCon, msR, nlR, jrR, msR.nixChDdyTbl, True, oHanbang)
                End If
            End If

            '------------------------------------------------------
            'JC 등록
            '------------------------------------------------------
            jcConv(msCon, msR, nlR, jrR, jcCnt, oHanbang)

            '------------------------------------------------------
            'KB 등록 -  21133접수만 변환 2019.08.08
            '------------------------------------------------------
            If oHanbang = False Then kbConv(msCon, msR, nlR, jrR)

            '------------------------------------------------------
            'JY 등록
            '------------------------------------------------------
            seq = 0
            ' seq is reset to 0 for each row before jyConv receives it.
            jyConv(msCon, msR, nlR, jrR, seq, jcCnt, oHanbang)

            '2013.07.04 EyeLab추가
            nixEyeLabConv(msCon, msR, nlR, jrR)

            With motherForm.barSub
                ' Percent of rows done, rounded by CLng. For example, 1 of 3 gives 33, and 50 of
                ' 200 gives 25.
                .Value = CLng((iCnt / TotCnt) * 100)
                .Text = .Value & " %"
            End With
        Next iDr1
        iDt1 = Nothing

        Return True
    End Function

End Class
