Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' Clears one period of data for selR.Saup so it can be converted again. It deletes rows
    ''' between msR.Fymd and msR.Lymd from the msR tables in msR.jinryoDbName, and then from ns, vs
    ''' and progressnote in WSREC.DBDir. Each My_EXECUTE result is stored in SqlErrNum or
    ''' sqlRowCount and then replaced by the next call, so the deletes run one after another
    ''' whatever each one returns.
    ''' </summary>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)
        Dim SqlErrNum As Integer
        Dim mySql As String
        Dim sqlRowCount As Integer

        mySql = " DELETE FROM " & msR.jrTable & " "
        mySql = mySql & " WHERE jr_saup = '" & selR.Saup & "' "
        ' A Weibgu of "0" leaves out the weibgu condition, so rows with every weibgu value for the
        ' site are removed. The test trims Weibgu, but the value placed in the SQL is not trimmed.
        If Trim(Weibgu) <> "0" Then mySql = mySql + " AND jr_weibgu = '" & Weibgu & "' "
        ' Dates are compared as strings and both bounds are inclusive. This follows date order
        ' only when the stored values and the bounds share one fixed-width digit layout.
        mySql = mySql & " AND jr_ymd >= '" & msR.Fymd & "' "
        mySql = mySql & " AND jr_ymd <= '" & msR.Lymd & "' "
        SqlErrNum = My_EXECUTE(myCon, mySql, msR.jinryoDbName)

        mySql = " DELETE FROM " & msR.jcTable & " "
        mySql = mySql & " WHERE jc_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then mySql = mySql + " AND jc_weibgu = '" & Weibgu & "' "
        mySql = mySql & " AND jc_ymd >= '" & msR.Fymd & "' "
        mySql = mySql & " AND jc_ymd <= '" & msR.Lymd & "' "
        SqlErrNum = My_EXECUTE(myCon, mySql, msR.jinryoDbName)

        ' Unlike the other msR tables, the jn delete has no date condition. It removes the site's
        ' rows, filtered by weibgu when one is given, no matter what msR's range is.
        mySql = " DELETE FROM " & msR.jnTable & " "
        mySql = mySql & " WHERE jn_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then mySql = mySql + " AND jn_weibgu = '" & Weibgu & "' "
        SqlErrNum = My_EXECUTE(myCon, mySql, msR.jinryoDbName)

        mySql = " DELETE FROM " & msR.jsTable & " "
        mySql = mySql & " WHERE js_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then mySql = mySql + " AND js_weibgu = '" & Weibgu & "' "
        mySql = mySql & " AND js_ymd >= '" & msR.Fymd & "' "
        mySql = mySql & " AND js_ymd <= '" & msR.Lymd & "' "
        SqlErrNum = My_EXECUTE(myCon, mySql, msR.jinryoDbName)

        mySql = " DELETE FROM " & msR.jyTable & " "
        mySql = mySql & " WHERE jy_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then mySql = mySql + " AND jy_weibgu = '" & Weibgu & "' "
        mySql = mySql & " AND jy_ymd >= '" & msR.Fymd & "' "
        mySql = mySql & " AND jy_ymd <= '" & msR.Lymd & "' "
        SqlErrNum = My_EXECUTE(myCon, mySql, msR.jinryoDbName)

        mySql = " DELETE FROM " & msR.kbTable & " "
        mySql = mySql & " WHERE kb_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then mySql = mySql + " AND kb_weibgu = '" & Weibgu & "' "
        mySql = mySql & " AND kb_ymd >= '" & msR.Fymd & "' "
        mySql = mySql & " AND kb_ymd <= '" & msR.Lymd & "' "
        SqlErrNum = My_EXECUTE(myCon, mySql, msR.jinryoDbName)

        mySql = " DELETE FROM " & msR.syTable & " "
        mySql = mySql & " WHERE sy_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then mySql = mySql + " AND sy_weibgu = '" & Weibgu & "' "
        mySql = mySql & " AND sy_ymd >= '" & msR.Fymd & "' "
        mySql = mySql & " AND sy_ymd <= '" & msR.Lymd & "' "
        SqlErrNum = My_EXECUTE(myCon, mySql, msR.jinryoDbName)

        ' ns and vs are skipped only when Weibgu is "2". For any other value, including "0", their
        ' rows in the range are deleted with no weibgu filter.
        If Trim(Weibgu) <> "2" Then
            mySql = " DELETE FROM ns "
            mySql = mySql & " WHERE ns_saup = '" & selR.Saup & "' "
            mySql = mySql & " AND ns_ymd >= '" & msR.Fymd & "' "
            mySql = mySql & " AND ns_ymd <= '" & msR.Lymd & "' "
            sqlRowCount = My_EXECUTE(myCon, mySql, WSREC.DBDir)

            mySql = " DELETE FROM vs "
            mySql = mySql & " WHERE vs_saup = '" & selR.Saup & "' "
            mySql = mySql & " AND vs_ymd >= '" & msR.Fymd & "' "
            mySql = mySql & " AND vs_ymd <= '" & msR.Lymd & "' "
            sqlRowCount = My_EXECUTE(myCon, mySql, WSREC.DBDir)
        End If

        ' progressnote lives in WSREC.DBDir, like ns and vs, but it keeps the same weibgu filter
        ' as the msR tables.
        mySql = " DELETE FROM progressnote "
        mySql = mySql & " WHERE prog_saup = '" & selR.Saup & "' "
        If Trim(Weibgu) <> "0" Then mySql = mySql + " AND prog_weibgu = '" & Weibgu & "' "
        mySql = mySql & " AND prog_ymd >= '" & msR.Fymd & "' "
        mySql = mySql & " AND prog_ymd <= '" & msR.Lymd & "' "
        SqlErrNum = My_EXECUTE(myCon, mySql, WSREC.DBDir)
    End Sub
    ''' <summary>
    ''' Builds a fresh jnRecord from jrR by copying the site, weibgu, chart, yuhyung, jinchal and
    ''' the insured-person fields. Every other field keeps the value Initialize gave it.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As jrRecord) As jnRecord
        jnRecordSetting = Nothing
        Dim jnR As jnRecord
        jnR = New jnRecord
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
    ''' Returns the lowest doctor_code at the site that is active on Ymd. A doctor counts when
    ''' doctor_ymd is on or before Ymd and doctor_jungji is either empty or on or after Ymd. For
    ''' example, with doctor_ymd 20200101 and jungji 20201231, Ymd 20210105 is excluded and Ymd
    ''' 20200615 matches.
    ''' </summary>
    Private Function jinchalCodeSeekH(ByVal Saup As String, ByVal Ymd As String) As String
        jinchalCodeSeekH = ""
        Dim mySql As String
        Dim mytable As DataTable
        mySql = " SELECT doctor_code FROM doctor "
        mySql = mySql + " WHERE doctor_saup = '" & Saup & "' "
        mySql = mySql + " AND (( doctor_jungji = '' AND doctor_ymd <= '" & Ymd & "' ) "
        mySql = mySql + " OR ( doctor_jungji <> '' AND doctor_ymd <= '" & Ymd & "' AND doctor_jungji >= '" & Ymd & "' )) "
        mySql = mySql + " ORDER BY doctor_code ASC "
        mytable = My_SELECT(myCon, mySql, WSREC.DBDir)
        ' When no doctor matches, "80" is returned instead of an empty string.
        If mytable.Rows.Count < 1 Then
            jinchalCodeSeekH = "80"
        Else
            jinchalCodeSeekH = Trim(mytable.Rows.Item(0).Item("doctor_code") & "")
        End If
    End Function
    ''' <summary>
    ''' Fills the caller's jrR, which is passed ByRef, from ktrR and the selected site, inserts it
    ''' into msR.jrTable, and then moves the chart's wj row forward. Once the steps complete it
    ''' returns True; an exception from any call ends it before that.
    ''' </summary>
    Private Function jrStructureSetting(ByRef jrR As jrRecord, ByVal msR As monthSelectRecord, _
                                        ByVal ktrR As kcomTreatmentRecord, ByVal drR As DataRow, ByVal Weibgu As String, _
                                        Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim mySql As String

        jrStructureSetting = False
        jrR.Initialize()
        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Weibgu = Trim(ktrR.Weibgu)
        jrR.Chart = ktrR.Chart
        ' SaupKiho and Jungno are cleared further down and then refilled by InjukSeek, so the
        ' person fields in the saved row come from InjukSeek.
        jrR.Yuhyung = kcomYuhyungSeek(ktrR.insuranGb, jrR.SaupKiho, jrR.Jongbl, jrR.Jungno)
        jrR.Ymd = ktrR.Ymd
        ' Dd is characters 7 and 8 of Ymd, so "20240315" gives "15".
        jrR.Dd = Mid(jrR.Ymd, 7, 2)
        ' The jinchal code, docKind and docMeonheo found here are also copied into Etc9, Etc10 and
        ' Etc11 below.
        jrR.Jinchal = kcomJinchalSeek(ktrR.Gwa, jrR.Ymd, jrR.Kwamok, "", jrR.docKind, jrR.docMeonheo)
        ' Only weibgu "2" takes Chojae from treatGb. Every other weibgu is stored as "1".
        If Trim(jrR.Weibgu) = "2" Then
            jrR.Chojae = kcomChojaeSeek(ktrR.treatGb)
        Else
            jrR.Chojae = "1"
        End If
        ' Time keeps the first four characters of jinTime, so "093015" becomes "0930".
        jrR.Time = Microsoft.VisualBasic.Left(ktrR.jinTime, 4)
        jrR.Gongsang = ktrR.hcChk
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
        jrR.Etc10 = jrR.docKind
        jrR.Etc11 = jrR.docMeonheo
        jrR.teChongto = 0
        jrR.SaupKiho = ""
        jrR.Jungno = ""
        jrR.Piboname = ""
        ' Weibgu "1" is marked "*". Others get "01" when selR.yeweRegion is set and "" otherwise.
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
        ' When no person record is found for this chart, yuhyung and date, one is created with
        ' bhNewInsert and read again. The result of the second InjukSeek is not checked.
        If InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay) = False Then
            bhNewInsert(jrR.Chart, jrR.Ymd, jrR.Yuhyung, jrR.SaupKiho, jrR.Jungno, jrR.Jongbl, jrR.Piboname)
            InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)
        End If
        ' Val reads the leading number from the first three characters of the AgeCalculate text
        ' and stops at the first non-digit, so text beginning "45 " gives 45.
        jrR.Age = Val(Microsoft.VisualBasic.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3))
        jrR.encType = WSREC.Setup237
        ' A nonzero Auto from this lookup travels with the record into jrTableInsert. If it is
        ' still 0 after the insert, it is looked up again so that jrR holds the key of the row
        ' just written.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)
        If jrR.Auto = 0 Then jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        ' Only wj rows whose wj_lymd is earlier than this visit are changed. With wj_lymd 20240301
        ' and Ymd 20240315 the row is updated; with wj_lymd 20240320 it is left as is, so a later
        ' visit is never overwritten.
        mySql = " UPDATE wj SET "
        mySql = mySql & " wj_jinchal = '" & jrR.Jinchal & "', "
        mySql = mySql & " wj_kwamok = '" & jrR.Kwamok & "', "
        mySql = mySql & " wj_lymd = '" & jrR.Ymd & "' "
        mySql = mySql & " WHERE wj_chart = '" & jrR.Chart & "' "
        mySql = mySql & " AND wj_lymd < '" & jrR.Ymd & "' "
        Dim fnum As Integer
        fnum = My_EXECUTE(myCon, mySql, WSREC.DBDir)

        Return True
    End Function
    ''' <summary>
    ''' Removes the jy rows that belong to one jr row, matched by its Auto key, chart and exact
    ''' date. The Catch rethrows the same exception, so the caller gets the original error.
    ''' </summary>
    Private Sub jyDateDelete(ByVal jinryoDbName As String, ByVal jyTable As String, ByVal jrR As jrRecord)
        Try
            Dim SqlErrNum As Integer
            Dim mySql As String

            mySql = " DELETE FROM " & jyTable & " "
            mySql = mySql & " WHERE jy_jrauto = " & jrR.Auto & " "
            mySql = mySql & " AND jy_chart = '" & jrR.Chart & "' "
            mySql = mySql & " AND jy_ymd = '" & jrR.Ymd & "' "
            SqlErrNum = My_EXECUTE(myCon, mySql, jinryoDbName)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Takes the newest bh row for the chart and yuhyung with bh_chymd on or before Startymd, and
    ''' returns its bh_sagoymd. If there is no such row, or the date is not valid, it returns "" and
    ''' sets errmessage. On success errmessage is left unchanged.
    ''' </summary>
    Private Function SagoymdSeek(ByRef errmessage As String, ByVal Chart As String, ByVal Yuhyung As String, ByVal Startymd As String) As String
        Dim mySql As String
        Dim mytable As DataTable
        Dim sagoymd As String
        mySql = " SELECT * FROM bh "
        mySql = mySql & " WHERE bh_chart = '" & Chart & "' "
        mySql = mySql & " AND bh_yuhyung = '" & Yuhyung & "' "
        mySql = mySql & " AND bh_chymd <= '" & Startymd & "' "
        mySql = mySql & " ORDER BY bh_chymd DESC "
        mytable = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mytable.Rows.Count < 1 Then
            errmessage = "산재로 등록된 인적내역이 없습니다.!!"
            sagoymd = ""
        Else
            sagoymd = Trim(mytable.Rows.Item(0).Item("bh_sagoymd") & "")
            ' The date is checked by turning it into a number and formatting it with dashes.
            ' "20240315" becomes "2024-03-15" and passes. An empty value becomes "0000-00-00" and
            ' fails.
            If IsDate(Format(Val(sagoymd), "0000-00-00")) = False Then
                errmessage = "재해발생 일자가 없거나 잘 못 입력되었습니다.!!"
                sagoymd = ""
            End If
        End If
        mytable = Nothing
        SagoymdSeek = sagoymd
    End Function
    ''' <summary>
    ''' Takes the newest ich row for the chart, ibymd and yuhyung that starts on or before Ymd.
    ''' oHanbang picks ch_kwamok at or above '80', or below it, compared as strings. The start date
    ''' is returned, and the end date and ch_jabo go back through Endymd and Jabo. All three are ""
    ''' when no row matches.
    ''' </summary>
    Private Function ichStartYmdSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Ymd As String, ByRef Endymd As String, ByRef Jabo As String, Optional ByVal oHanbang As Boolean = False) As String
        Dim mytable As DataTable = Nothing
        Dim mySql As String
        Dim startymd As String = ""
        mySql = " SELECT ch_startymd, ch_endymd, ch_jabo FROM ich "
        mySql = mySql & " WHERE ch_chart = '" & Chart & "' "
        mySql = mySql & " AND ch_ibymd = '" & Ibymd & "' "
        mySql = mySql & " AND ch_yuhyung = '" & Yuhyung & "' "
        mySql = mySql & " AND ch_startymd <= '" & Ymd & "' "
        If oHanbang = True Then
            mySql = mySql & " AND ch_kwamok >= '80' "
        Else
            mySql = mySql & " AND ch_kwamok < '80' "
        End If
        mySql = mySql & " ORDER BY ch_startymd DESC "
        mytable = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mytable.Rows.Count < 1 Then
            Endymd = ""
            Jabo = ""
            ichStartYmdSeek = ""
        Else
            startymd = Trim(mytable.Rows.Item(0).Item("ch_startymd") & "")
            Endymd = Trim(mytable.Rows.Item(0).Item("ch_endymd") & "")
            ' An empty end date becomes the start's year and month followed by NalsuGaesan2 of
            ' that year and month. For example, a start of 20240210 gives "202402" plus that
            ' value.
            If Trim(Endymd) = "" Then Endymd = Microsoft.VisualBasic.Left(startymd, 6) & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(startymd, 4)), Val(Mid(startymd, 5, 2)))
            Jabo = Trim(mytable.Rows.Item(0).Item("ch_jabo") & "")
            ichStartYmdSeek = startymd
        End If
    End Function
    ''' <summary>
    ''' Reads one column from the first nhic_msg row that matches the treatment date, both chart
    ''' numbers and msgType, using the SQL Server connection msCon. Only "col05" and "col10" are
    ''' copied out. Any other column name, or no matching row, returns "".
    ''' </summary>
    Private Function kcomNhicSeek(ByVal msCon As SqlConnection, ByVal kChart1 As Integer, ByVal kChart2 As Integer, _
                                  ByVal treatDate As String, ByVal msgType As String, ByVal colunmName As String) As String
        Dim mySql As String
        Dim myTable As DataTable
        Dim returnString As String = ""
        mySql = " SELECT " & colunmName & " FROM nhic_msg "
        mySql = mySql & " WHERE treatdate = '" & treatDate & "' "
        mySql = mySql & " AND chartno1 = " & kChart1 & " "
        mySql = mySql & " AND chartno2 = " & kChart2 & " "
        mySql = mySql & " AND msgtype = '" & msgType & "' "
        myTable = MSSQL_SELECT(msCon, mySql, "")
        If myTable.Rows.Count > 0 Then
            Select Case Trim(colunmName)
                Case "col05"
                    returnString = Trim(myTable.Rows.Item(0).Item("col05") & "")
                Case "col10"
                    returnString = Trim(myTable.Rows.Item(0).Item("col10") & "")
            End Select
        End If
        myTable.Dispose()
        myTable = Nothing
        kcomNhicSeek = returnString
    End Function
End Class
