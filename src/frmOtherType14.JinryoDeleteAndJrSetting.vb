Imports System.Data.OleDb
Imports cspModCommon.modCommon
Imports cspModCommon.ModPublic
Imports cspVarSetup.clsVariableSetup
Imports cspModComRecord.ModCommonRecord
Imports cspCalculateStructure.clsCalculateStructure
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Clears a month of treatment data for the selected business and rebuilds treatment rows from
    ''' basic-treatment records. jinryoDelete removes rows from the month's per-type tables, held by
    ''' msR, and from the ns, vs and progressnote tables, across msR.Fymd to msR.Lymd.
    ''' jrStructureSetting fills a jrRecord from a 진료기본 record, pulls patient identity through
    ''' InjukSeek, inserts it, reads back its Auto key and advances the patient's wj row.
    ''' jnRecordSetting derives a jnRecord from such a jrRecord, while ichStartYmdSeek and
    ''' jyDateDelete look up an ich period and remove one jr row's jy rows. Every statement runs
    ''' through the shared myCon connection, and all filters use selR.Saup.
    ''' </summary>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)
        Dim strSql As String = Nothing
        '급여
        strSql = " DELETE FROM " & msR.jrTable & " "
        strSql = strSql & " WHERE jr_saup = '" & selR.Saup & "' "
        ' A trimmed Weibgu of "0" adds no weibgu filter, so rows of every jr_weibgu are deleted.
        ' Any other value, such as "2", limits the delete to that one weibgu.
        If Trim(Weibgu) <> "0" Then strSql = strSql & " AND jr_weibgu = '" & Weibgu & "' "
        ' Dates are compared as strings, and both bounds are inclusive.
        strSql = strSql & " AND jr_ymd >= '" & msR.Fymd & "' "
        strSql = strSql & " AND jr_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, strSql, msR.jinryoDbName)

        '급여코드
        strSql = " DELETE FROM " & msR.jcTable & " "
        strSql = strSql & " WHERE jc_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then strSql = strSql & " AND jc_weibgu = '" & Weibgu & "' "
        strSql = strSql & " AND jc_ymd >= '" & msR.Fymd & "' "
        strSql = strSql & " AND jc_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, strSql, msR.jinryoDbName)
        '간호
        strSql = " DELETE FROM " & msR.jnTable & " "
        ' Unlike the other per-type tables, jnTable gets no date range. Every row for this saup,
        ' narrowed only by weibgu, is removed.
        strSql = strSql & " WHERE jn_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then strSql = strSql & " AND jn_weibgu = '" & Weibgu & "' "
        My_EXECUTE(myCon, strSql, msR.jinryoDbName)
        '식대
        strSql = " DELETE FROM " & msR.jsTable & " "
        strSql = strSql & " WHERE js_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then strSql = strSql & " AND js_weibgu = '" & Weibgu & "' "
        strSql = strSql & " AND js_ymd >= '" & msR.Fymd & "' "
        strSql = strSql & " AND js_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, strSql, msR.jinryoDbName)
        '수입
        strSql = " DELETE FROM " & msR.jyTable & " "
        strSql = strSql & " WHERE jy_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then strSql = strSql & " AND jy_weibgu = '" & Weibgu & "' "
        strSql = strSql & " AND jy_ymd >= '" & msR.Fymd & "' "
        strSql = strSql & " AND jy_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, strSql, msR.jinryoDbName)
        '금액별
        strSql = " DELETE FROM " & msR.kbTable & " "
        strSql = strSql & " WHERE kb_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then strSql = strSql & " AND kb_weibgu = '" & Weibgu & "' "
        strSql = strSql & " AND kb_ymd >= '" & msR.Fymd & "' "
        strSql = strSql & " AND kb_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, strSql, msR.jinryoDbName)

        'syTable
        strSql = " DELETE FROM " & msR.syTable & " "
        strSql = strSql & " WHERE sy_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then strSql = strSql & " AND sy_weibgu = '" & Weibgu & "' "
        strSql = strSql & " AND sy_ymd >= '" & msR.Fymd & "' "
        strSql = strSql & " AND sy_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, strSql, msR.jinryoDbName)

        '명세서
        If Trim(Weibgu) <> "2" Then
            ' This block runs for any Weibgu except "2". It targets the WSREC.DBDir database
            ' rather than jinryoDbName and applies no weibgu filter.
            strSql = " DELETE FROM ns "
            strSql = strSql & " WHERE ns_saup = '" & selR.Saup & "' "
            strSql = strSql & " AND ns_ymd >= '" & msR.Fymd & "' "
            strSql = strSql & " AND ns_ymd <= '" & msR.Lymd & "' "
            My_EXECUTE(myCon, strSql, WSREC.DBDir)

            strSql = " DELETE FROM vs "
            strSql = strSql & " WHERE vs_saup = '" & selR.Saup & "' "
            strSql = strSql & " AND vs_ymd >= '" & msR.Fymd & "' "
            strSql = strSql & " AND vs_ymd <= '" & msR.Lymd & "' "
            My_EXECUTE(myCon, strSql, WSREC.DBDir)
        End If

        '경과기록지 'note Delete
        strSql = " DELETE FROM progressnote "
        ' progressnote also lives in WSREC.DBDir, but it is filtered by weibgu and date like the
        ' per-type tables.
        strSql = strSql & " WHERE prog_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then strSql = strSql & " AND prog_weibgu = '" & Weibgu & "' "
        strSql = strSql & " AND prog_ymd >= '" & msR.Fymd & "' "
        strSql = strSql & " AND prog_ymd <= '" & msR.Lymd & "' "
        My_EXECUTE(myCon, strSql, WSREC.DBDir)


    End Sub

    ''' <summary>
    ''' After Initialize, which leaves uncopied fields at their defaults, 14 identity and
    ''' classification fields are copied from jrR.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As jrRecord) As jnRecord
        Dim jnR As New jnRecord

        jnR.Initialize()

        jnR.Saup = jrR.Saup
        jnR.Weibgu = jrR.Weibgu
        jnR.Chart = jrR.Chart
        jnR.Yuhyung = jrR.Yuhyung
        jnR.Jinchal = jrR.Jinchal
        jnR.SaupKiho = jrR.SaupKiho
        jnR.Suname = jrR.Suname
        jnR.Jumin = jrR.Jumin
        jnR.Jungno = jrR.Jungno
        jnR.Piboname = jrR.Piboname
        jnR.Jongbl = jrR.Jongbl
        jnR.Gongje = jrR.Gongje
        jnR.Gongsang = jrR.Gongsang
        jnR.Username = jrR.Username

        jnRecordSetting = jnR
    End Function

    ''' <summary>
    ''' jrR is passed ByRef, so the caller receives every filled field, including the Auto key read
    ''' after the insert. The function returns True whenever it runs to the end.
    ''' </summary>
    Private Function jrStructureSetting(ByRef jrR As jrRecord, _
                                        ByVal msR As monthSelectRecord, _
                                        ByVal 진료기본R As mu진료기본Record, _
                                        ByVal drR As DataRow, ByVal Weibgu As String, Optional ByVal oHanbang As Boolean = False) As Boolean
        jrR.Initialize()
        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Weibgu = Trim(진료기본R.Weibgu)
        jrR.Chart = 진료기본R.Chart
        jrR.Gongsang = "0"
        jrR.Yuhyung = muYuhyungSeek(진료기본R.진료구분, jrR.SaupKiho, jrR.Gongsang)
        jrR.Ymd = 진료기본R.Ymd
        ' Dd is characters 7–8 of Ymd, the day part of an eight-character yyyymmdd value.
        jrR.Dd = Mid(jrR.Ymd, 7, 2)

        jrR.Jinchal = Trim(진료기본R.진료지원)
        ' Only inpatient records (Weibgu "2") derive Chojae from 초재진구분. All others are fixed at
        ' "1".
        If Trim(jrR.Weibgu) = "2" Then '입원
            jrR.Chojae = muChojaeSeek(진료기본R.초재진구분)
        Else
            jrR.Chojae = "1"
        End If
        ' Colons are stripped and the first four characters are kept, so "09:30:15" becomes
        ' "0930".
        jrR.Time = Strings.Left(Replace(진료기본R.접수시간, ":", ""), 4)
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
        jrR.Kwamok = 진료기본R.진료과목

        '2004.08.27
        docMeonheoSeek(jrR.Jinchal, jrR.Ymd, jrR.docKind, jrR.docMeonheo)
        ' docMeonheoSeek fills docKind and docMeonheo for the doctor and date. These values are
        ' then mirrored, with Jinchal, into Etc9–Etc11.
        jrR.Etc9 = jrR.Jinchal
        jrR.Etc10 = jrR.docKind
        jrR.Etc11 = jrR.docMeonheo

        jrR.teChongto = 0
        ' These are cleared so that InjukSeek below supplies them from the patient's record.
        jrR.SaupKiho = ""
        jrR.Jungno = ""
        jrR.Piboname = ""

        If Trim(jrR.Weibgu) = "1" Then
            jrR.Yewe = "*"
            If Trim(jrR.Ymd) = Trim(진료기본R.Teymd) Then
                ' The prescription number is made non-negative and then reduced by 1. For example,
                ' 3 or -3 gives 2, and 0 gives -1. This happens only when Ymd equals Teymd.
                jrR.teChongto = If(진료기본R.처방전교부번호 < 1, -진료기본R.처방전교부번호, 진료기본R.처방전교부번호) - 1
            End If
        Else
            ' For any Weibgu other than "1", Yewe is "01" when selR.yeweRegion is set and empty
            ' otherwise.
            jrR.Yewe = If(selR.yeweRegion, "01", "")
        End If

        jrR.SisulKiho = ""
        jrR.sjGubun = "0"
        jrR.Stat = "0"
        jrR.Simsa = "0"
        jrR.Gongdong = "0"
        jrR.Caltext = ""
        jrR.sjHuhyu = ""

        '2004.04.19 추가

        If InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, _
           jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay) = False Then
            '2004.04.19 추가
            Call bhNewInsert(jrR.Chart, jrR.Ymd, jrR.Yuhyung, jrR.SaupKiho, jrR.Jungno, jrR.Jongbl, jrR.Piboname)
            ' This second lookup re-reads the record that bhNewInsert just created, and its result
            ' is not checked.
            InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, _
              jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)
        End If

        ' Val reads the leading number of the first three characters of AgeCalculate's result and
        ' stops at the first non-numeric character.
        jrR.Age = Val(Strings.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3))
        jrR.encType = WSREC.Setup237

        ' Auto is looked up before the insert and, if that finds 0, again after it, so jrR leaves
        ' with the key of the stored row.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)

        If jrR.Auto = 0 Then
            jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        End If

        ' The wj_lymd < Ymd condition means wj only moves forward. A chart whose last date is
        ' already this Ymd or later keeps its jinchal, kwamok and lymd.
        Dim strSql As String = " UPDATE wj SET "
        strSql = strSql & " wj_jinchal = '" & jrR.Jinchal & "', "
        strSql = strSql & " wj_kwamok = '" & jrR.Kwamok & "', "
        strSql = strSql & " wj_lymd = '" & jrR.Ymd & "' "
        strSql = strSql & " WHERE wj_chart = '" & jrR.Chart & "' "
        strSql = strSql & " AND wj_lymd < '" & jrR.Ymd & "' "
        My_EXECUTE(myCon, strSql, WSREC.DBDir)


        jrStructureSetting = True

    End Function


    ''' <summary>
    ''' Returns the start date of the latest ich period for this chart, admission date and type that
    ''' begins on or before Ymd. Endymd and Jabo receive that period's end date and jabo. oHanbang
    ''' selects kwamok codes at or above '80', and codes below '80' otherwise.
    ''' </summary>
    Private Function ichStartYmdSeek(ByVal Chart As String, _
                                         ByVal Ibymd As String, _
                                         ByVal Yuhyung As String, _
                                         ByVal Ymd As String, ByRef Endymd As String, ByRef Jabo As String, Optional ByVal oHanbang As Boolean = False) As String
        Dim exeDt As DataTable = Nothing
        Dim strSql As String = Nothing
        Dim Startymd As String = ""


        strSql = " SELECT ch_startymd, ch_endymd, ch_jabo FROM ich "
        strSql = strSql & " WHERE ch_chart = '" & Chart & "' "
        strSql = strSql & " AND ch_ibymd = '" & Ibymd & "' "
        strSql = strSql & " AND ch_yuhyung = '" & Yuhyung & "' "
        strSql = strSql & " AND ch_startymd <= '" & Ymd & "' "
        If oHanbang = True Then
            strSql = strSql & " AND ch_kwamok >= '80' " '한방
        Else
            strSql = strSql & " AND ch_kwamok < '80' "
        End If
        ' The descending order puts the most recent qualifying period in row 0, which is the only
        ' row read.
        strSql = strSql & " ORDER BY ch_startymd DESC "
        exeDt = My_SELECT(myCon, strSql, WSREC.DBDir)
        ' With no match, all three results are empty strings.
        If exeDt.Rows.Count < 1 Then
            Endymd = ""
            Jabo = ""
            Return ""
        End If

        ' Appending "" turns a DBNull column into an empty string before Trim.
        Startymd = Trim(exeDt.Rows(0)("ch_startymd") & "")
        Endymd = Trim(exeDt.Rows(0)("ch_endymd") & "")
        If Trim(Endymd) = "" Then '끝 일자가 없다면 시작일자가 속한 달의 말일로 처리
            Endymd = Strings.Left(Startymd, 6) & _
                  NalsuGaesan2(Val(Strings.Left(Startymd, 4)), Val(Mid(Startymd, 5, 2)))
        End If

        Jabo = Trim(exeDt.Rows(0)("ch_jabo") & "")

        Return Startymd

    End Function

    ''' <summary>
    ''' Removes the jy rows attached to one jr row, matched by its Auto key, chart and date. Any
    ''' exception is swallowed, so the caller continues even if the delete fails.
    ''' </summary>
    Private Sub jyDateDelete(ByVal jinryoDbName As String, ByVal jyTable As String, ByVal jrR As jrRecord)
        Try
            Dim strSql As String = " DELETE FROM " & jyTable & " "
            ' Auto is inserted unquoted as a number, unlike the quoted text columns.
            strSql = strSql & " WHERE jy_jrauto = " & jrR.Auto & " "
            strSql = strSql & " AND jy_chart = '" & jrR.Chart & "' "
            strSql = strSql & " AND jy_ymd = '" & jrR.Ymd & "' "
            My_EXECUTE(myCon, strSql, jinryoDbName)
        Catch ex As Exception

        End Try
    End Sub

End Class
