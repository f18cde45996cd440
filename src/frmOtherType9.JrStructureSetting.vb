' Turns an EMR visit record into a stored visit row for this form, and looks up related data
' through MySQL queries: the doctor code active on a date, the injury date of a workplace-injury
' patient, and the current inpatient period. jrStructureSetting fills a jrRecord field by field,
' adds personal data to bh when none is found, and inserts the row into the month table named in
' the monthSelectRecord. jnRecordSetting copies identity and insurance fields from that record
' into a jnRecord. The queries share the myCon connection and WSREC settings, and every string
' value passes through SqlLiteral before it is concatenated.
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports MySql.Data.MySqlClient
Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Appending "" turns Nothing into an empty string before escaping, so a missing value goes
    ''' into the query as ''.
    ''' </summary>
    Private Function SqlLiteral(value As String) As String
        Return MySqlHelper.EscapeString(value & "")
    End Function

    ''' <summary>
    ''' Initialize runs first so that fields not copied here keep their initialized values rather
    ''' than defaults.
    ''' </summary>
    Private Function jnRecordSetting(jrR As jrRecord) As jnRecord
        jnRecordSetting = Nothing

        Dim rtnR As New jnRecord

        rtnR.Initialize()

        rtnR.Saup = jrR.Saup
        rtnR.Weibgu = jrR.Weibgu
        rtnR.Chart = jrR.Chart
        rtnR.Yuhyung = jrR.Yuhyung
        rtnR.Jinchal = jrR.Jinchal
        rtnR.SaupKiho = jrR.SaupKiho
        rtnR.Suname = jrR.Suname
        rtnR.Jumin = jrR.Jumin
        rtnR.Jungno = jrR.Jungno
        rtnR.Piboname = jrR.Piboname
        rtnR.Jongbl = jrR.Jongbl
        rtnR.Gongje = jrR.Gongje
        rtnR.Gongsang = jrR.Gongsang
        rtnR.Username = jrR.Username

        jnRecordSetting = rtnR
    End Function

    ''' <summary>
    ''' A doctor counts as active when doctor_ymd is on or before Ymd and doctor_jungji is either
    ''' blank or on or after Ymd. The lowest code wins, and "80" is returned when no row matches.
    ''' The dates compare as strings, which only orders correctly for fixed-width yyyymmdd values.
    ''' </summary>
    Private Function jinchalCodeSeekH(Saup As String, Ymd As String) _
             As String

        jinchalCodeSeekH = "80"

        Dim SQL As String

        SQL = " SELECT doctor_code FROM doctor "
        SQL = SQL & " WHERE doctor_saup = '" & SqlLiteral(Saup) & "' "
        SQL = SQL & " AND (( doctor_jungji = '' AND doctor_ymd <= '" & SqlLiteral(Ymd) & "' ) "
        SQL = SQL & " OR ( doctor_jungji <> '' AND doctor_ymd <= '" & SqlLiteral(Ymd) & "' AND doctor_jungji >= '" & SqlLiteral(Ymd) & "' )) "
        SQL = SQL & " ORDER BY doctor_code ASC "

        Dim dt As DataTable

        dt = My_SELECT(myCon, SQL, WSREC.DBDir)
        If dt.Rows.Count < 1 Then Exit Function

        jinchalCodeSeekH = Trim(dt.Rows(0)("doctor_code") & "")

    End Function

    Private Function jrStructureSetting(ByRef jrR As jrRecord, msR As monthSelectRecord, epjR As emrProJinryoRecord, drR As DataRow, Weibgu As String,
                                Optional oHanbang As Boolean = False) As Boolean
        jrStructureSetting = False

        jrR.Initialize()
        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Weibgu = Trim(Weibgu)
        jrR.Chart = epjR.Chart
        jrR.Gongsang = "0"

        jrR.Ymd = epjR.Ymd
        ' Takes the day from characters 7–8 of a yyyymmdd date, e.g. 20240315 gives "15".
        jrR.Dd = Mid(jrR.Ymd, 7, 2)

        jrR.Jinchal = epJinchalSeek(epjR.진료의, jrR.Kwamok, "")
        If Trim(Weibgu) = "2" Then
            jrR.Chojae = epChojaeSeek(epjR.내원구분, epjR.주야)
        Else
            jrR.Chojae = "1"
        End If

        ' Weibgu "1" always gets 1200. Otherwise the arrival time loses its colons and is cut to
        ' four characters, e.g. "09:30:15" becomes "093015" and then "0930".
        jrR.Time = IIf(Weibgu = "1", "1200", Microsoft.VisualBasic.Left(Replace(epjR.내원시각, ":", ""), 4))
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
        jrR.teChongto = 0
        ' The discharge-medicine day count is kept only when it is above 1, so a value of 0 or 1
        ' stays 0.
        If epjR.퇴원약조제일수 > 1 Then jrR.teChongto = epjR.퇴원약조제일수

        jrR.SaupKiho = epjR.조합기호
        jrR.Jungno = epjR.증번호
        jrR.Piboname = epjR.성명

        ' Weibgu "1" is marked "*". Any other value stores the numeric exception code, or blank
        ' when that code is below 1.
        If Trim(Weibgu) = "1" Then
            jrR.Yewe = "*"
        Else
            jrR.Yewe = Val(epjR.의약분업예외)
            If Val(jrR.Yewe) < 1 Then jrR.Yewe = ""
        End If
        jrR.Yuhyung = epYuhyungSeek(epjR.보험유형, jrR.SaupKiho, jrR.Jongbl, jrR.Gongsang)
        If Trim(jrR.Yuhyung) = "05" And Trim(jrR.Jongbl) = "" Then
            jrR.Jongbl = epJongblSeek(epjR.대상구분)
        End If
        ' Gongsang starts as "0" above, so this fallback applies only when it is blank by this
        ' point.
        If Trim(jrR.Gongsang) = "" Then
            jrR.Gongsang = epGongsangSeek(epjR.차상위구분)
        End If
        jrR.SisulKiho = ""
        jrR.sjGubun = "0"
        jrR.Stat = "0"
        jrR.Simsa = "0"
        jrR.Gongdong = "0"

        jrR.Caltext = ""
        jrR.sjHuhyu = ""

        ' When no personal data is found, a bh row is inserted and then read again. The result of
        ' the second lookup is not checked.
        If Not InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay) Then
            bhNewInsert(jrR.Chart, jrR.Ymd, jrR.Yuhyung, jrR.SaupKiho, jrR.Jungno, jrR.Jongbl, jrR.Piboname)

            Call InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)
        End If

        Call docMeonheoSeek(jrR.Jinchal, jrR.Ymd, jrR.Etc10, jrR.Etc11)

        ' Val reads only the leading digits of the first three characters of AgeCalculate's text.
        jrR.Age = CInt(Val(Microsoft.VisualBasic.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3)))

        jrR.encType = WSREC.Setup237

        ' The key is looked up before the insert, so an existing row's Auto goes into
        ' jrTableInsert with jrR. When it is still 0, the key is read again after the insert.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)

        Call jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)
        If jrR.Auto = 0 Then
            jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        End If

        jrStructureSetting = True
    End Function

    ''' <summary>
    ''' Rows are matched by the numeric visit key, unquoted, together with the chart and date. Any
    ''' failure is rethrown to the caller.
    ''' </summary>
    Private Sub jyDateDelete(jinryoDbName As String, jyTable As String,
                    jrR As jrRecord)
        Try
            Dim SQL As String

            SQL = " DELETE FROM " & jyTable & " "
            SQL = SQL & " WHERE jy_jrauto = " & jrR.Auto & " "
            SQL = SQL & " AND jy_chart = '" & SqlLiteral(jrR.Chart) & "' "
            SQL = SQL & " AND jy_ymd = '" & SqlLiteral(jrR.Ymd) & "' "

            Call My_EXECUTE(myCon, SQL, jinryoDbName)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses the newest bh row for this chart and insurance type whose registration date is on or
    ''' before Startymd. On failure it returns "" and sets errmessage.
    ''' </summary>
    Private Function SagoymdSeek(ByRef errmessage As String, epjR As emrProJinryoRecord, jrR As jrRecord) As String
        SagoymdSeek = ""
        Dim SQL As String

        SQL = " SELECT * FROM bh "
        SQL = SQL & " WHERE bh_chart = '" & SqlLiteral(jrR.Chart) & "' "
        SQL = SQL & " AND bh_yuhyung = '" & SqlLiteral(jrR.Yuhyung) & "' "
        SQL = SQL & " AND bh_chymd <= '" & SqlLiteral(epjR.Startymd) & "' "
        SQL = SQL & " ORDER BY bh_chymd DESC "

        Dim dt As DataTable
        dt = My_SELECT(myCon, SQL, WSREC.DBDir)

        If dt.Rows.Count < 1 Then
            errmessage = "산재로 등록된 인적내역이 없습니다.!!"
            SagoymdSeek = ""
        Else
            SagoymdSeek = Trim(dt.Rows(0)("bh_sagoymd") & "")
            ' For example, 20240315 formats to 2024-03-15 and passes, while a blank value becomes
            ' 0 and then "0000-00-00", which fails.
            If IsDate(Format(Val(SagoymdSeek), "0000-00-00")) = False Then
                errmessage = "재해발생 일자가 없거나 잘 못 입력되었습니다.!!"
                SagoymdSeek = ""
            End If
        End If

        dt = Nothing
    End Function

    ''' <summary>
    ''' Finds the latest inpatient period that started on or before Ymd. When none exists, it
    ''' returns "" and clears Endymd and Jabo.
    ''' </summary>
    Private Function ichStartYmdSeek(Chart As String, Ibymd As String, Yuhyung As String,
                                    Ymd As String, ByRef Endymd As String, ByRef Jabo As String,
                                    Optional oHanbang As Boolean = False) As String

        ichStartYmdSeek = ""

        Dim dt As DataTable = Nothing
        Dim SQL As String

        Dim getStartymd = ""

        SQL = " SELECT ch_startymd, ch_endymd, ch_jabo FROM ich "
        SQL = SQL & " WHERE ch_chart = '" & SqlLiteral(Chart) & "' "
        SQL = SQL & " AND ch_ibymd = '" & SqlLiteral(Ibymd) & "' "
        SQL = SQL & " AND ch_yuhyung = '" & SqlLiteral(Yuhyung) & "' "
        SQL = SQL & " AND ch_startymd <= '" & SqlLiteral(Ymd) & "' "

        ' Kwamok is compared as a string: "80" and above selects the oHanbang rows, and anything
        ' lower selects the rest.
        If oHanbang Then
            SQL = SQL & " AND ch_kwamok >= '80' "
        Else
            SQL = SQL & " AND ch_kwamok < '80' "
        End If

        SQL = SQL & " ORDER BY ch_startymd DESC "

        dt = My_SELECT(myCon, SQL, WSREC.DBDir)

        If dt.Rows.Count < 1 Then
            Endymd = ""
            Jabo = ""
            Exit Function
        End If

        getStartymd = Trim(dt.Rows(0)("ch_startymd") & "")
        Endymd = Trim(dt.Rows(0)("ch_endymd") & "")

        ' 퇴원일 : 19981009 퇴원일자 값이 없으면 입원시작일자로부터 계산한다.
        If Trim(Endymd) = "" Then
            ' For example, a start of 20240210 gives "202402" followed by the day count for
            ' 2024/2. If that count is 29, the end date is 20240229.
            Endymd = Microsoft.VisualBasic.Left(getStartymd, 6) &
                      NalsuGaesan2(CInt(Val(Microsoft.VisualBasic.Left(getStartymd, 4))), CInt(Val(Mid(getStartymd, 5, 2)))) ' 월말일 구하기
        End If

        Jabo = Trim(dt.Rows(0)("ch_jabo") & "")

        Return getStartymd
    End Function

End Class
