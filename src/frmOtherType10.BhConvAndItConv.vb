' Converts insurance and inpatient data read from SQL Server into local records for one form. Each
' of the three insurance converters reads the rows of one source table for a chart-number pair and
' maps each row onto a bhRecord, filling blanks from the patient's wjRecord or fixed defaults. It
' then sets Auto from bhAutoSeek and hands the record to bhTableInsert. itConv lists distinct
' admissions and passes each to itConvOne while advancing motherForm's progress bar. Small helpers
' translate source codes and fetch department, doctor and claim-start values, and piInformationAdd
' writes a local row through myCon.
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports DevComponents.DotNetBar
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord
Imports System.Data.SqlClient

Partial Public Class frmOtherType10
    Inherits OfficeForm

    ''' <summary>
    ''' Returns False without inserting when bs_insurance has no row for the chart pair, otherwise
    ''' inserts one record per row and returns True; blank insured name and order date fall back to
    ''' wjR.Suname and wjR.Fymd.
    ''' </summary>
    Private Function bhBohumConv(msCon As SqlClient.SqlConnection, wjR As wjRecord, kChart1 As Integer, kChart2 As Integer) As Boolean
        Dim mSqlstr As String
        Dim mdt As DataTable
        Dim bhR As New bhRecord

        mSqlstr = " SELECT * FROM bs_insurance "
        mSqlstr = mSqlstr & " WHERE chartno1 = " & kChart1 & " "
        mSqlstr = mSqlstr & " AND chartno2 = " & kChart2 & " "
        mdt = MSSQL_SELECT(msCon, mSqlstr, "")
        If (mdt.Rows.Count < 1) Then
            mdt.Dispose()
            mdt = Nothing

            Return False
        End If

        For Each dr As DataRow In mdt.Rows
            bhR.Initialize()
            bhR.Auto = 0
            bhR.wjAuto = wjR.Auto
            bhR.Chart = wjR.Chart

            bhR.Chymd = Trim(dr("orderdate") & "")
            If Trim(bhR.Chymd) = "" Then bhR.Chymd = wjR.Fymd

            bhR.Pibojumin = ""
            bhR.Piboname = GetStr(Trim(dr("insname") & ""), 0)
            If Trim(bhR.Piboname) = "" Then bhR.Piboname = wjR.Suname

            bhR.saupKiho = GetStr(Trim(dr("socmk") & ""), 0)
            bhR.Kwange = Trim(dr("familyship") & "")
            ' A blank relationship code defaults to "5", whereas the car and industrial converters
            ' fix it at "1".
            If Trim(bhR.Kwange) = "" Then
                bhR.Kwange = "5"
            End If

            bhR.Jungno = Trim(dr("bondnumber") & "")
            bhR.Jongbl = ""
            ' Yuhyung comes from the raw Insurangb value together with saupKiho, Jongbl and
            ' Jungno; when the result is "05", a Jungno of "0" is cleared to empty.
            bhR.Yuhyung = kcomYuhyungSeek(Trim(dr("Insurangb") & ""), bhR.saupKiho, bhR.Jongbl, bhR.Jungno)
            If Trim(bhR.Yuhyung) = "05" And Trim(bhR.Jungno) = "0" Then bhR.Jungno = ""

            ' Any date that fails this check becomes "20010101": "20230415" gives Val 20230415,
            ' formats as "2023-04-15", is a date with length 8 and is kept; "2023041" has length 7
            ' and is replaced; "abc" gives Val 0, formats as "0000-00-00" and is replaced.
            If Not IsDate(Format(Val(bhR.Chymd), "0000-00-00")) Or Not Len(bhR.Chymd) = 8 Then
                bhR.Chymd = "20010101"
            End If

            bhR.Upchemyung = ""
            bhR.Sungkiho = ""
            bhR.Sagoymd = ""
            bhR.Okymd = ""
            bhR.USERNAME = ""

            bhR.acceptNO = ""
            bhR.vouchNO = ""
            bhR.Etc1 = ""
            bhR.Etc2 = ""
            bhR.Etc3 = ""
            bhR.Etc4 = ""
            bhR.Etc5 = ""

            '장애기호 설정
            bhR.encType = WSREC.Setup237

            ' Chart, Chymd and Yuhyung must already hold their final values here, because
            ' bhAutoSeek uses them to choose the Auto key that bhTableInsert stores.
            bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
            bhTableInsert(bhR)

            bhR = Nothing
        Next

        mdt.Dispose()
        mdt = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Same flow as bhBohumConv over bs_carins: returns False on no rows, with type fixed at "07",
    ''' relationship "1", name from wjR.Suname, insurer code from inscocode, and the accident and
    ''' urgent numbers kept in acceptNO and vouchNO.
    ''' </summary>
    Private Function bhJaboConv(msCon As SqlClient.SqlConnection, wjR As wjRecord, kChart1 As Integer, kChart2 As Integer) As Boolean
        Dim mSqlstr As String
        Dim mdt As DataTable
        Dim bhR As New bhRecord

        mSqlstr = " SELECT * FROM bs_carins "
        mSqlstr = mSqlstr & " WHERE chartno1 = " & kChart1 & " "
        mSqlstr = mSqlstr & " AND chartno2 = " & kChart2 & " "
        mdt = MSSQL_SELECT(msCon, mSqlstr, "")
        If (mdt.Rows.Count < 1) Then
            mdt.Dispose()
            mdt = Nothing

            Return False
        End If

        For Each dr As DataRow In mdt.Rows
            bhR.Initialize()
            bhR.Auto = 0
            bhR.wjAuto = wjR.Auto
            bhR.Chart = wjR.Chart

            bhR.Chymd = Trim(dr("orderdate") & "")
            If Trim(bhR.Chymd) = "" Then bhR.Chymd = wjR.Fymd

            bhR.Pibojumin = ""
            bhR.Piboname = wjR.Suname

            bhR.saupKiho = GetStr(Trim(dr("inscocode") & ""), 0)
            bhR.Kwange = "1"
            bhR.Jungno = ""
            bhR.Jongbl = ""
            bhR.Yuhyung = "07"

            If Not IsDate(Format(Val(bhR.Chymd), "0000-00-00")) Or Not Len(bhR.Chymd) = 8 Then
                bhR.Chymd = "20010101"
            End If

            bhR.Upchemyung = ""
            bhR.Sungkiho = ""
            bhR.Sagoymd = ""
            bhR.Okymd = ""
            bhR.USERNAME = ""

            bhR.acceptNO = GetStr(Trim(dr("accidentno") & ""), 0)
            bhR.vouchNO = GetStr(Trim(dr("urgentno") & ""), 0)
            bhR.Etc1 = ""
            bhR.Etc2 = ""
            bhR.Etc3 = ""
            bhR.Etc4 = ""
            bhR.Etc5 = ""

            '장애기호 설정
            bhR.encType = WSREC.Setup237

            bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
            bhTableInsert(bhR)

            bhR = Nothing
        Next

        mdt.Dispose()
        mdt = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Same flow over bs_industryins: returns False on no rows, and is the only converter that
    ''' fills Upchemyung, from CorpName.
    ''' </summary>
    Private Function bhSanjaeConv(msCon As SqlClient.SqlConnection, wjR As wjRecord, kChart1 As Integer, kChart2 As Integer) As Boolean
        Dim mSqlstr As String
        Dim mdt As DataTable
        Dim bhR As New bhRecord

        mSqlstr = " SELECT * FROM bs_industryins "
        mSqlstr = mSqlstr & " WHERE chartno1 = " & kChart1 & " "
        mSqlstr = mSqlstr & " AND chartno2 = " & kChart2 & " "
        mdt = MSSQL_SELECT(msCon, mSqlstr, "")
        If (mdt.Rows.Count < 1) Then
            mdt.Dispose()
            mdt = Nothing

            Return False
        End If

        For Each dr As DataRow In mdt.Rows
            bhR.Initialize()
            bhR.Auto = 0
            bhR.wjAuto = wjR.Auto
            bhR.Chart = wjR.Chart

            bhR.Chymd = Trim(dr("orderdate") & "")
            If Trim(bhR.Chymd) = "" Then bhR.Chymd = wjR.Fymd

            bhR.Pibojumin = ""
            bhR.Piboname = wjR.Suname

            bhR.saupKiho = GetStr(Trim(dr("corpcode") & ""), 0)
            ' Order matters: corpcode "100" gives type "09"; any other code gives "08" at the
            ' later check, and a blank code first becomes "101" and so also ends up as "08".
            If Trim(bhR.saupKiho) = "100" Then bhR.Yuhyung = "09"
            If Trim(bhR.saupKiho) = "" Then bhR.saupKiho = "101"

            bhR.Kwange = "1"
            bhR.Jungno = ""
            bhR.Jongbl = ""
            If Trim(bhR.saupKiho) <> "100" Then bhR.Yuhyung = "08"

            If Not IsDate(Format(Val(bhR.Chymd), "0000-00-00")) Or Not Len(bhR.Chymd) = 8 Then
                bhR.Chymd = "20010101"
            End If

            bhR.Upchemyung = GetStr(Trim(dr("CorpName") & ""), 0)
            bhR.Sungkiho = ""
            bhR.Sagoymd = ""
            bhR.Okymd = ""
            bhR.USERNAME = ""

            bhR.acceptNO = ""
            bhR.vouchNO = ""
            bhR.Etc1 = ""
            bhR.Etc2 = ""
            bhR.Etc3 = ""
            bhR.Etc4 = ""
            bhR.Etc5 = ""

            '장애기호 설정
            bhR.encType = WSREC.Setup237

            bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
            bhTableInsert(bhR)

            bhR = Nothing
        Next

        mdt.Dispose()
        mdt = Nothing

        Return True
    End Function

    ''' <summary>
    ''' The setup values "001" and "005" for Saup supply the care code and hospital name; REPLACE
    ''' INTO deletes any existing row with the same unique key before inserting, so a repeated call
    ''' overwrites instead of failing.
    ''' </summary>
    Private Sub piInformationAdd(Saup As String, Jumin As String, Ymd As String, Suname As String, Relationship As String)
        Dim mySqlstr As String
        Dim mKiho As String = ServerSetupRead(Saup, "001")
        Dim mHospital As String = ServerSetupRead(Saup, "005")

        mySqlstr = " REPLACE INTO piinformation "
        mySqlstr = mySqlstr & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        mySqlstr = mySqlstr & " VALUES ( "
        ' String values double backslashes and then single quotes, since MySQL string literals
        ' treat a backslash as an escape; the Encryptsql result is placed unquoted as an SQL
        ' expression.
        mySqlstr = mySqlstr & " '" & Replace(Replace(Saup, "\", "\\"), "'", "''") & "', '" & Replace(Replace(mKiho, "\", "\\"), "'", "''") & "', " & Encryptsql(Jumin) & ", '" & Replace(Replace(Ymd, "\", "\\"), "'", "''") & "', "
        ' pi_indate is filled by the server as a 14-digit yyyyMMddHHmmss stamp; pi_username and
        ' the five etc columns are empty and pi_sign is NULL.
        mySqlstr = mySqlstr & " '" & Replace(Replace(Suname, "\", "\\"), "'", "''") & "', '" & Replace(Replace(Relationship, "\", "\\"), "'", "''") & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        mySqlstr = mySqlstr & " NULL, '" & Replace(Replace(mHospital, "\", "\\"), "'", "''") & "', '', '', '', '', '' ) "

        My_EXECUTE(myCon, mySqlstr, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Resets the progress bar and labels, calls TableExist for each of six target tables, then
    ''' converts one admission per distinct chart pair and admission date.
    ''' </summary>
    Private Sub itConv(msCon As SqlClient.SqlConnection)
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        ' Grouping drops duplicate rows for the same admission, rows with an empty admission date
        ' are skipped, and sorting handles each chart's admissions in date order.
        Dim mSqlstr As String = " SELECT ip_chno1, ip_chno2, ip_inday FROM mdh_ipwon "
        mSqlstr = mSqlstr & " WHERE ip_inday <> '' "
        mSqlstr = mSqlstr & " GROUP BY ip_chno1, ip_chno2, ip_inday "
        mSqlstr = mSqlstr & " ORDER BY ip_chno1 ASC, ip_chno2 ASC, ip_inday ASC "

        Dim mdt As DataTable = MSSQL_SELECT(msCon, mSqlstr, "")
        ' When there is nothing to convert, a message is shown and the sub returns before the
        ' loop, so the progress bar stays at 0.
        If (mdt.Rows.Count < 1) Then
            MsgBox("변환할 입퇴원이 없습니다.!!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "가 나 시 스 템 (주)")
            mdt = Nothing

            Exit Sub
        End If

        Dim intMaxCount = mdt.Rows.Count
        Dim intCurrCnt = 0

        For Each dr As DataRow In mdt.Rows
            ' DoEvents lets the form repaint the progress bar during a long loop.
            Application.DoEvents()
            intCurrCnt = intCurrCnt + 1

            Dim intChart1 As Integer = dr("ip_chno1")
            Dim intChart2 As Integer = dr("ip_chno2")
            Dim kIbymd As String = Trim(dr("ip_inday") & "")

            itConvOne(msCon, intChart1, intChart2, kIbymd, False)

            With motherForm.barSub
                ' Progress is the rounded percentage of admissions done: at 3 of 8, 3/8*100 =
                ' 37.5, and CLng rounds half to even, giving 38, shown as "38 %".
                .Value = CLng(intCurrCnt / intMaxCount * 100)
                .Text = .Value & " %"
            End With
        Next

        mdt = Nothing

        MsgBox("입퇴원변환이 완료되었습니다.!!!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "가 나 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Builds the room code from the first character, "000", the whole value and "00": "305" gives
    ''' "300030500"; a blank or whitespace value gives "".
    ''' </summary>
    Private Function kcomBsCodeSeek(Hosil As String) As String
        If Trim(Hosil) = "" Then
            kcomBsCodeSeek = ""
        Else
            kcomBsCodeSeek = Strings.Left(Hosil, 1) & "000" & Hosil & "00"
        End If
    End Function
    ''' <summary>
    ''' Looks up the Gwa column in the first row of the named table that matches hosptialgb '1', the
    ''' chart pair and the treatment date; returns "" when no row matches. The table name is
    ''' inserted as given, and only the date has its quotes doubled.
    ''' </summary>
    Private Function kcomGwaSeek(msCon As SqlConnection, mdhTTable As String, kChart1 As Long,
                                 kChart2 As Long, treatDate As String) As String

        Dim mSqlstr As String = " SELECT * FROM " & mdhTTable & " "
        mSqlstr = mSqlstr & " WHERE hosptialgb = '1' "
        mSqlstr = mSqlstr & " AND chartno1 = " & kChart1 & " "
        mSqlstr = mSqlstr & " AND chartno2 = " & kChart2 & " "
        mSqlstr = mSqlstr & " AND treatdate = '" & Replace(treatDate, "'", "''") & "' "

        Dim mdt As DataTable = MSSQL_SELECT(msCon, mSqlstr, "")
        If (mdt.Rows.Count < 1) Then
            kcomGwaSeek = ""
        Else
            kcomGwaSeek = Trim(mdt.Rows(0)("Gwa") & "")
        End If

        mdt.Dispose()
        mdt = Nothing

        Return kcomGwaSeek
    End Function
    ''' <summary>
    ''' Reads the doctor table in the local database by Meonheo and takes the row with the latest
    ''' doctor_ymd, breaking ties by the lowest doctor_code. It returns that row's code and fills
    ''' the ByRef outputs from it; when no row matches, the return value and all four outputs are
    ''' "".
    ''' </summary>
    Private Function kcomJinchalSeek(Meonheo As String, Ymd As String, Optional ByRef Kwamok As String = "",
                                     Optional ByRef Saup As String = "", Optional ByRef docKind As String = "",
                                     Optional ByRef docMeonheo As String = "") As String

        Dim mSqlstr As String = " SELECT doctor_code, doctor_kwamok, doctor_saup, doctor_meonheo, doctor_kind FROM doctor "
        mSqlstr = mSqlstr & " WHERE doctor_meonheo = '" & Replace(Replace(Meonheo, "\", "\\"), "'", "''") & "' "
        mSqlstr = mSqlstr & " ORDER BY doctor_ymd DESC, doctor_code ASC "

        Dim mdt As DataTable = My_SELECT(myCon, mSqlstr, WSREC.DBDir)
        If mdt.Rows.Count < 1 Then
            Kwamok = ""
            Saup = ""
            docKind = ""
            docMeonheo = ""
            kcomJinchalSeek = ""
        Else
            Kwamok = Trim(mdt.Rows(0)("doctor_kwamok") & "")
            Saup = Trim(mdt.Rows(0)("doctor_saup") & "")
            docKind = Trim(mdt.Rows(0)("doctor_kind") & "")
            docMeonheo = Trim(mdt.Rows(0)("doctor_meonheo") & "")

            kcomJinchalSeek = Trim(mdt.Rows(0)("doctor_code") & "")
        End If

        mdt.Dispose()
        mdt = Nothing

        Return kcomJinchalSeek
    End Function
    ''' <summary>
    ''' Maps a trimmed two-character treatment code: "01" and "03" give "1", "04" and "06" give "2",
    ''' "02" gives "3", "05" gives "4", and "00" or any other value gives "7".
    ''' </summary>
    Private Function kcomChojaeSeek(treadGb As String) As String
        Select Case Trim(treadGb)
            Case "00"
                kcomChojaeSeek = "7"
            Case "01"
                kcomChojaeSeek = "1"
            Case "02"
                kcomChojaeSeek = "3"
            Case "03"
                kcomChojaeSeek = "1"
            Case "04"
                kcomChojaeSeek = "2"
            Case "05"
                kcomChojaeSeek = "4"
            Case "06"
                kcomChojaeSeek = "2"
            Case Else
                kcomChojaeSeek = "7"
        End Select
    End Function
    ''' <summary>
    ''' With no matching row, Gongsang is "0" and the result is "7". Otherwise Gongsang is the hcchk
    ''' value, and the first two characters of treatGb are mapped by kcomChojaeSeek; for example
    ''' "0512" becomes "05", which maps to "4".
    ''' </summary>
    Private Function kcomItChojaeSeek(msCon As SqlConnection, mdhTTable As String, ChartNO1 As Long, ChartNO2 As Long, Ibymd As String, Optional ByRef Gongsang As String = "0") As String

        Dim mSqlstr As String = " SELECT * FROM " & mdhTTable & " "
        mSqlstr = mSqlstr & " WHERE chartno1 = " & ChartNO1 & " "
        mSqlstr = mSqlstr & " AND chartno2 = " & ChartNO2 & " "
        mSqlstr = mSqlstr & " AND treatdate = '" & Replace(Ibymd, "'", "''") & "' "
        mSqlstr = mSqlstr & " AND hosptialgb = '1' "

        Dim mdt As DataTable = MSSQL_SELECT(msCon, mSqlstr, "")
        If (mdt.Rows.Count < 1) Then
            Gongsang = "0"
            kcomItChojaeSeek = "7"
        Else
            Gongsang = Trim(mdt.Rows(0)("hcchk") & "")
            kcomItChojaeSeek = kcomChojaeSeek(Strings.Left(Trim(mdt.Rows(0)("treatGb") & ""), 2))
        End If

        mdt.Dispose()
        mdt = Nothing

        Return kcomItChojaeSeek
    End Function
    ''' <summary>
    ''' Returns the claim start of the row with the lowest ipc_lincnt for the chart pair and
    ''' sequence, using ipc_instart or, when that is blank, ipc_tnstart; returns "" when no row
    ''' matches.
    ''' </summary>
    Private Function kcomIpChungSeek(msCon As SqlConnection, ipcTable As String, kChart1 As Long, kChart2 As Long, ChNOSeq As Integer) As String
        Dim mSqlstr As String = " SELECT * FROM " & ipcTable & " "
        mSqlstr = mSqlstr & " WHERE ipc_chno1 = " & kChart1 & " "
        mSqlstr = mSqlstr & " AND ipc_chno2 = " & kChart2 & " "
        mSqlstr = mSqlstr & " AND ipc_chnoseq = " & ChNOSeq & "" & ""
        mSqlstr = mSqlstr & " ORDER BY ipc_lincnt ASC "

        Dim mdt As DataTable = MSSQL_SELECT(msCon, mSqlstr, "")
        If (mdt.Rows.Count < 1) Then
            mdt.Dispose()
            mdt = Nothing

            Return ""
        End If

        Dim mInstart As String = Trim(mdt.Rows(0)("ipc_instart") & "")
        If Trim(mInstart) = "" Then mInstart = Trim(mdt.Rows(0)("ipc_tnstart") & "")

        mdt.Dispose()
        mdt = Nothing

        Return mInstart
    End Function
End Class
