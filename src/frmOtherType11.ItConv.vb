' Converts inpatient stays from the SQL Server source tables (mdh_ipwon, mdh_ipchung,
' mdh_treatment) into the MySQL tables it, ich and bsh, reached through myCon and WSREC.DBDir.
' itConv makes sure the target tables exist, lists each distinct chart pair and admission day, and
' hands each one to itConvOne. itConvOne writes one it row per stay, closes that row on its last
' source row, and calls itSubConv for the claim periods, which are built from ichBaseSetting. The
' kcom*Seek helpers look up codes in the source or in the doctor table. chSeparation,
' ichExistUpdate, ichTermCheck and nextTermCheck work on ich rows that have already been written,
' splitting or trimming periods by month. Progress and status text go to motherForm's barSub and
' labels.
Option Strict Off
Option Explicit On

Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.clsComRecord
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexVarSetup.VarSetup
Imports milaVia.modOtherConversion
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports DevComponents.DotNetBar
Imports FarPoint.Win.Spread
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO
Imports FarPoint.Win.Spread.Model
Imports GrapeCity.Spreadsheet

Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Runs the whole conversion. The progress bar advances once per stay, not once per source row.
    ''' </summary>
    Private Sub itConv(ByVal msCon As SqlConnection)
        ' Clears progress and status text left over from an earlier run before any work starts.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        '/// 입퇴 및 입퇴로그 테이블 없는 경우 생성...
        Call TableExist(myCon, "", WSREC.DBDir, "it", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ich", True)
        Call TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        Dim SQL As String = ""
        '// 입퇴원테이블에서 환자리스트를 먼저 구한다....
        SQL = " SELECT ip_chno1, ip_chno2, ip_inday FROM mdh_ipwon "
        ' The empty-day filter drops rows with no admission day. GROUP BY collapses the several
        ' rows of one stay (one per ward move) into a single entry. The order keeps each patient's
        ' stays together and chronological.
        SQL += " WHERE ip_inday <> '' "
        SQL += " GROUP BY ip_chno1, ip_chno2, ip_inday "
        SQL += " ORDER BY ip_chno1 ASC, ip_chno2 ASC, ip_inday ASC "
        Dim dsList As DataTable = MSSQL_SELECT(msCon, SQL, "")
        ' An empty list ends the run here with an information box (MsgBox style 64). This also
        ' means vCount, the divisor below, is never zero.
        If dsList.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", 64, "한 결 정 보 (주)")
            dsList = Nothing : Exit Sub
        End If
        Dim vCount As Integer = dsList.Rows.Count, wPercent As Integer = 0

        For Each dRow As DataRow In dsList.Rows
            ' Lets the form repaint and update the progress bar between stays.
            System.Windows.Forms.Application.DoEvents()
            wPercent += 1
            Dim kChart1 As Integer = dRow("ip_chno1")
            Dim kChart2 As Integer = dRow("ip_chno2")
            Dim inDay As String = Trim(dRow("ip_inday") & "")

            ' The Boolean result is ignored. A stay whose rows cannot be read simply writes
            ' nothing.
            Call itConvOne(msCon, kChart1, kChart2, inDay, False)

            With motherForm.barSub
                ' Percent done, rounded by CLng. With 3 of 8 stays done, 37.5 rounds to 38 and the
                ' text shows "38 %".
                .Value = CLng(wPercent / vCount * 100)
                .Text = .Value & " %"
            End With
        Next
        dsList = Nothing

        MsgBox("입퇴원변환이 완료되었습니다.!!!", 64, "한 결 정 보 (주)")
    End Sub

    ''' <summary>
    ''' Converts one stay: the mdh_ipwon rows of a chart pair and admission day, in ip_chnoseq
    ''' order (one row a ward move). The first row writes the it row, the last row closes it when it
    ''' has a discharge day; every row writes its periods (itSubConv) and a bsh row.
    ''' </summary>
    Private Function itConvOne(ByVal msCon As SqlConnection, ByVal kChart1 As Integer, ByVal kChart2 As Integer, ByVal inDay As String, Optional ByVal notMessage As Boolean = False) As Boolean
        Dim itRec As itRecord = Nothing
        Dim bshRec As bshRecord = Nothing
        Dim ipChNoSeq As Integer, ipGubun As String, ipADRGIndex As String
        Dim ipGwa As String, ipStart As String, Kwamok As String = ""
        ' ipCount numbers the source rows of the stay. lastIt is true only on the final row.
        Dim lastIt As Boolean, ipCount As Integer = 0

        ' kcomSelect binds the three values as string parameters @p0..@p2, in this order.
        Dim dTable As DataTable = kcomSelect(msCon, " SELECT * FROM mdh_ipwon WHERE ip_chno1 = @p0 AND ip_chno2 = @p1 AND ip_inday = @p2 ORDER BY ip_chnoseq ASC ",
                                             kChart1, kChart2, inDay)
        If dTable.Rows.Count < 1 Then Return False

        For Each R As DataRow In dTable.Rows
            ' Resets the record for every ward move, so no field carries over from the previous
            ' row, including the it key Auto.
            itRec.Initialize()
            ipCount += 1
            ' With 3 rows, lastIt is false, false, true.
            lastIt = (ipCount = dTable.Rows.Count)
            ipChNoSeq = R("ip_chnoseq")
            ipGubun = Trim(R("ip_gubun") & "")
            ' Maps the source ADRG flag: "1" stays "1", "2" becomes "3", and anything else becomes
            ' "0".
            Select Case Trim(R("ip_adrggub") & "")
                Case "1" : ipADRGIndex = "1"
                Case "2" : ipADRGIndex = "3"
                Case Else : ipADRGIndex = "0"
            End Select

            ipGwa = Trim(R("ip_maingwa") & "")
            ' With no main department on the row, the Gwa of the admission day's treatment row is
            ' used (hospital type '1').
            If ipGwa = "" Then ipGwa = kcomGwaSeek(msCon, "mdh_treatment", kChart1, kChart2, inDay)
            ' Start day of this row's first claim period, or "" when the row has no mdh_ipchung
            ' rows. It is used later for the bsh row.
            ipStart = kcomIpChungSeek(msCon, "mdh_ipchung", kChart1, kChart2, ipChNoSeq)

            itRec.Chart = kcomChartMake(kChart1, kChart2)
            itRec.Ibymd = inDay
            ' Keeps hours and minutes only. "09:30:00" becomes "093000", then "0930".
            itRec.IbTime = Microsoft.VisualBasic.Left(Replace(Trim(R("ip_intimes") & ""), ":", ""), 4)
            itRec.Fymd = Trim(itRec.Ibymd)
            ' ip_maingwa holds the doctor's licence; with no such doctor the stay goes to doctor 03.
            itRec.Jinchal = kcomJinchalSeek(ipGwa, itRec.Ibymd, Kwamok, itRec.Saup)
            If Trim(itRec.Jinchal) = "" Then
                itRec.Jinchal = "03" : Kwamok = "23" : itRec.Saup = "01"
            End If

            ' Gongsang is passed by reference and overwritten from hcchk. The ip_gubun "9"
            ' override must come after that lookup, or the lookup would undo it.
            itRec.Gongsang = "0"
            itRec.Chojae = kcomItChojaeSeek(msCon, "mdh_treatment", kChart1, kChart2, itRec.Ibymd, itRec.Gongsang)
            If ipGubun = "9" Then itRec.Gongsang = "1"

            ' Only the last row of the stay keeps its discharge day and closes the stay (Gubun 2).
            itRec.Teymd = Replace(Replace(Trim(R("ip_outday") & ""), "-", ""), "_", "")
            itRec.TeTime = Microsoft.VisualBasic.Left(Replace(Trim(R("ip_outtimes") & ""), ":", ""), 4)
            itRec.Gubun = "0"
            ' Earlier rows, and a last row with no discharge day, have their out day and time
            ' cleared. itSubConv then sees them as not holding the discharge. A missing discharge
            ' time defaults to 1200.
            If lastIt And Trim(itRec.Teymd) <> "" Then
                itRec.Gubun = "2"
                If Trim(itRec.TeTime) = "" Then itRec.TeTime = "1200"
            Else
                itRec.Teymd = "" : itRec.TeTime = ""
            End If

            itRec.bsCode = kcomBsCodeSeek(Trim(R("ip_hosil") & ""))
            itRec.doLoad = Trim(R("ip_pathdo") & "")
            itRec.ibLoad = Trim(R("ip_pathip") & "")
            itRec.Chamgo = GetStr(Trim(R("ip_bigo") & ""), 0)
            itRec.teDaegi = "0"
            ' Text comparison: "1" and "3" give "1", and "0" gives "0".
            itRec.Etc2 = IIf(ipADRGIndex >= "1", "1", "0")
            itRec.Etc4 = "0"
            itRec.encType = UCase(WSREC.Setup237)

            Call injukRead(itRec.Chart, itRec.Suname, itRec.Jumin, itRec.birthDay, itRec.Sex)

            ' Only the first row inserts the it row. Initialize cleared Auto, so later rows look
            ' the key up again by chart and admission day.
            If ipCount = 1 Then
                Call itTableInsert(itRec)
            Else
                itRec.Auto = itAutoSeek(itRec.Chart, itRec.Ibymd)
            End If

            ' Closing updates the it row already written for this stay, keyed by it_auto. For a
            ' one-row stay this happens right after the insert.
            If Trim(itRec.Gubun) = "2" Then
                Using cmd As New MySqlCommand(" UPDATE " & WSREC.DBDir & ".it SET it_gubun = @gubun, it_teymd = @teymd, it_tetime = @tetime WHERE it_auto = @auto ", myCon)
                    cmd.Parameters.AddWithValue("@gubun", itRec.Gubun)
                    cmd.Parameters.AddWithValue("@teymd", itRec.Teymd)
                    cmd.Parameters.AddWithValue("@tetime", itRec.TeTime)
                    cmd.Parameters.AddWithValue("@auto", itRec.Auto)
                    cmd.ExecuteNonQuery()
                End Using
            End If

            If notMessage = False Then
                ' Val turns the eight-digit day into a number, and the format splits it into year,
                ' month and day with unit marks.
                motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itRec.Chart & "  수진자명:" & itRec.Suname & "  입원일자:" & Format(Val(itRec.Ibymd), "0000년 00월 00일")
            End If

            ' itRec goes in with the Teymd decided above. For a non-last row it is "", so none of
            ' that row's periods can end with Gubun 2.
            Call itSubConv(msCon, kChart1, kChart2, ipChNoSeq, itRec, ipGubun, Kwamok, ipADRGIndex, lastIt)

            ' The ward (room) of this row, from the start of its first claim period.
            bshRec.Initialize()
            ' Links the ward record to the stay's it key. Its day is ipStart, and its time is
            ' always 1200.
            bshRec.itAuto = itRec.Auto
            bshRec.Chart = itRec.Chart
            bshRec.Ibymd = itRec.Ibymd
            bshRec.Ymd = ipStart
            bshRec.Time = "1200"
            bshRec.bsCode = itRec.bsCode
            bshRec.Jinchal = itRec.Jinchal
            bshRec.Sayu = ""
            Call bshTableInsert(bshRec)
        Next

        ' True whenever the stay had at least one source row, whatever the lookups found.
        Return True
    End Function

    ''' <summary>
    ''' Writes the claim periods (ich) of one mdh_ipwon row from its mdh_ipchung rows. Without
    ''' mdh_ipchung rows the whole stay is one period. A period holding the discharge day closes
    ''' with Gubun 2, others with Gubun 1; the last row of a stay still open gets an open period
    ''' from the day after its last period.
    ''' </summary>
    Private Function itSubConv(ByVal msCon As SqlConnection, ByVal kChart1 As Integer, ByVal kChart2 As Integer, ByVal chNOSeq As Integer, ByVal itR As itRecord,
                               ByVal Gubun As String, ByVal Kwamok As String, ByVal ADRGIndex As String, ByVal lastIt As Boolean) As Boolean
        Dim ichR As ichRecord = Nothing
        ' rePlus keeps the day after the latest end day that parses as a date. It stays "" if none
        ' does.
        Dim inDate As String, outDate As String, rePlus As String = ""

        Dim dTable As DataTable = kcomSelect(msCon, " SELECT * FROM mdh_ipchung WHERE ipc_chno1 = @p0 AND ipc_chno2 = @p1 AND ipc_chnoseq = @p2 ORDER BY ipc_lincnt ASC ",
                                             kChart1, kChart2, chNOSeq)
        If dTable.Rows.Count < 1 Then
            ' With no period rows, the period runs from admission to the discharge day in itR.
            ' That day is "" for non-last rows and open stays, so the period stays open with Gubun
            ' 0.
            ichR = ichBaseSetting(itR, Gubun, Kwamok, ADRGIndex)
            ichR.Startymd = Trim(itR.Ibymd)
            ichR.Endymd = Trim(itR.Teymd)
            If Trim(ichR.Endymd) <> "" Then
                ichR.Gubun = "2"
                ichR.TeTime = itR.TeTime
                If Trim(ichR.TeTime) = "" Then ichR.TeTime = "1200"
            End If
            Call ichTableInsert(ichR)
            Return True
        End If

        For Each aR As DataRow In dTable.Rows
            inDate = Trim(aR("ipc_instart") & "")
            outDate = Trim(aR("ipc_inend") & "")
            ' Val("") is 0, which formats as 0000-00-00 and is not a date, so an empty end day
            ' leaves rePlus unchanged. DateAdd rolls a month's last day into the next month.
            If IsDate(Format(Val(outDate), "0000-00-00")) Then
                rePlus = Format(DateAdd("d", 1, Format(Val(outDate), "0000-00-00")), "yyyyMMdd")
            End If

            ichR = ichBaseSetting(itR, Gubun, Kwamok, ADRGIndex)
            ' Val of an empty amount is 0.
            ichR.bonKumak = Val(aR("ipc_bon") & "")
            ' ADRG index 2 counts the period by its transfer days (ipc_tn*), the others by the stay days.
            If Trim(ADRGIndex) = "2" Then
                ichR.Startymd = Trim(aR("ipc_tnstart") & "") : ichR.Endymd = Trim(aR("ipc_tnend") & "")
                If Trim(ichR.Startymd) = "" Then ichR.Startymd = inDate
                If Trim(ichR.Endymd) = "" Then ichR.Endymd = outDate
            Else
                ichR.Startymd = inDate : ichR.Endymd = outDate
                If Trim(ichR.Startymd) = "" Then ichR.Startymd = Trim(aR("ipc_tnstart") & "")
                If Trim(ichR.Endymd) = "" Then ichR.Endymd = Trim(aR("ipc_tnend") & "")
            End If

            ' Equal-width yyyyMMdd text compares in date order, so this tests whether the
            ' discharge falls inside the row's stay days. An empty Teymd is less than any
            ' non-empty inDate, which gives Gubun 1.
            If Trim(itR.Teymd) >= Trim(inDate) And Trim(itR.Teymd) <= Trim(outDate) Then
                ichR.Gubun = "2" : ichR.TeTime = itR.TeTime
            Else
                ichR.Gubun = "1" : ichR.TeTime = ""
            End If
            Call ichTableInsert(ichR)
        Next

        ' An open stay (last row, no discharge) gets a trailing period with no end and Gubun 0,
        ' starting the day after the last closed one.
        If lastIt And Trim(itR.Teymd) = "" And IsDate(Format(Val(rePlus), "0000-00-00")) Then
            ichR = ichBaseSetting(itR, Gubun, Kwamok, ADRGIndex)
            ichR.Startymd = rePlus
            Call ichTableInsert(ichR)
        End If

        Return True
    End Function

    ''' <summary>
    ''' An open period (Gubun 0) of the stay with the fields every period of itSubConv shares.
    ''' </summary>
    Private Function ichBaseSetting(ByVal itR As itRecord, ByVal Gubun As String, ByVal Kwamok As String, ByVal ADRGIndex As String) As ichRecord
        Dim ichR As ichRecord = Nothing
        ichR.Initialize()
        ichR.itAuto = itR.Auto
        ichR.Chart = Trim(itR.Chart)
        ichR.Ibymd = Trim(itR.Ibymd)
        ichR.Saup = Trim(itR.Saup)
        ichR.Etc2 = ""
        ' Yuhyung is derived from the source ip_gubun code passed in as Gubun, not from the period
        ' status. Etc2 is cleared before it is handed to the lookup.
        ichR.Yuhyung = kcomYuhyungSeek(Gubun, "", ichR.Etc2, "")
        ichR.Jabo = "0"
        ichR.Kwamok = Kwamok
        ichR.ToyakIlsu = 0
        ichR.simChk = "0"
        ichR.Etc1 = "0"
        ichR.Sang = "0"
        ichR.bonKumak = 0
        ichR.Etc3 = ""
        ' Carries the ADRG index as mapped in itConvOne ("0", "1" or "3").
        ichR.Etc4 = ADRGIndex
        ichR.Etc5 = "0"
        ichR.Endymd = ""
        ' Callers change Gubun to 1 or 2, and set TeTime, when the period closes.
        ichR.Gubun = "0"
        ichR.TeTime = ""
        Return ichR
    End Function

    ''' <summary>
    ''' Runs a select on the source database whose values are the parameters @p0, @p1, ... in
    ''' order. As MSSQL_SELECT does, a query that fails gives an empty table.
    ''' </summary>
    Private Shared Function kcomSelect(ByVal msCon As SqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        Try
            ' Allows up to 600 seconds for large source tables.
            Using cmd As New SqlCommand(sql, msCon) With {.CommandTimeout = 600}
                For i As Integer = 0 To values.Length - 1
                    ' Appending "" turns every value, numbers included, into a string parameter.
                    ' Parameter i is named "@p" & i, matching its position.
                    cmd.Parameters.AddWithValue("@p" & i, values(i) & "")
                Next
                ' SqlDataAdapter.Fill opens the connection if it is closed and returns it to that
                ' state afterward.
                Call New SqlDataAdapter(cmd).Fill(dt)
            End Using
        Catch ex As Exception
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Builds a room code from a room number: the first character, "000", the room, then "00". Room
    ''' "305" gives "300030500", and an empty room gives "".
    ''' </summary>
    Private Function kcomBsCodeSeek(ByVal Hosil As String) As String
        If (Trim(Hosil) = "") Then
            kcomBsCodeSeek = ""
            Exit Function
        End If

        kcomBsCodeSeek = Strings.Left(Hosil, 1) & "000" & Hosil & "00"
    End Function

    ''' <summary>
    ''' Returns Gwa from the first returned treatment row of hospital type '1' on that day, or "" if
    ''' there is none. The chart numbers are numeric and go in unquoted. The day is quoted, with its
    ''' quotes doubled by MsText.
    ''' </summary>
    Private Function kcomGwaSeek(ByVal msCon As SqlConnection, ByVal mdhTTable As String, ByVal kChart1 As Long, ByVal kChart2 As Long, ByVal treatDate As String) As String
        Dim SQL As String
        SQL = " SELECT * FROM " & mdhTTable & " "
        SQL += " WHERE hosptialgb = '1' "
        SQL += " AND chartno1 = " & kChart1 & " "
        SQL += " AND chartno2 = " & kChart2 & " "
        SQL += " AND treatdate = '" & MsText(treatDate) & "' "
        Dim dsMsRec As DataTable = MSSQL_SELECT(msCon, SQL, "")
        If dsMsRec.Rows.Count < 1 Then kcomGwaSeek = "" : dsMsRec.Dispose() : dsMsRec = Nothing : Exit Function

        kcomGwaSeek = Trim(dsMsRec.Rows(0)("Gwa") & "")
        dsMsRec.Dispose() : dsMsRec = Nothing
    End Function

    ''' <summary>
    ''' Matches doctors by licence and takes the newest doctor_ymd, with ties going to the lowest
    ''' code. With no match, every ByRef output is cleared and "" is returned.
    ''' </summary>
    Private Function kcomJinchalSeek(ByVal Meonheo As String, ByVal Ymd As String, Optional ByRef Kwamok As String = "", Optional ByRef Saup As String = "", Optional ByRef docKind As String = "", Optional ByRef docMeonheo As String = "") As String
        Dim SQL As String

        SQL = " SELECT doctor_code, doctor_kwamok, doctor_saup, doctor_meonheo, doctor_kind FROM doctor "
        SQL = SQL & " WHERE doctor_meonheo = '" & MyText(Meonheo) & "' "
        SQL += " ORDER BY doctor_ymd DESC, doctor_code ASC "
        Dim dsCode As DataTable = My_SELECT(myCon, SQL, WSREC.DBDir)
        If dsCode.Rows.Count < 1 Then
            Kwamok = "" : Saup = "" : docKind = "" : docMeonheo = "" : kcomJinchalSeek = "" : dsCode.Dispose() : dsCode = Nothing

            Exit Function
        End If

        Kwamok = Trim(dsCode.Rows(0)("doctor_kwamok") & "")
        Saup = Trim(dsCode.Rows(0)("doctor_saup") & "")
        docKind = Trim(dsCode.Rows(0)("doctor_kind") & "")
        docMeonheo = Trim(dsCode.Rows(0)("doctor_meonheo") & "")
        kcomJinchalSeek = Trim(dsCode.Rows(0)("doctor_code") & "")

        dsCode.Dispose() : dsCode = Nothing
    End Function

    ''' <summary>
    ''' Maps a two-character treatment type to a first-visit code. For example, "04" gives "2", and
    ''' any unlisted value gives "7", the same as "00".
    ''' </summary>
    Private Function kcomChojaeSeek(ByVal treadGb As String) As String
        Select Case Trim(treadGb)
            Case "00"
                kcomChojaeSeek = "7"
                Exit Function
            Case "01"
                kcomChojaeSeek = "1"
                Exit Function
            Case "02"
                kcomChojaeSeek = "3"
                Exit Function
            Case "03"
                kcomChojaeSeek = "1"
                Exit Function
            Case "04"
                kcomChojaeSeek = "2"
                Exit Function
            Case "05"
                kcomChojaeSeek = "4"
                Exit Function
            Case "06"
                kcomChojaeSeek = "2"
                Exit Function
            Case Else
                kcomChojaeSeek = "7"
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' Without a treatment row that day, Gongsang is "0" and the code is "7". Otherwise Gongsang
    ''' comes from hcchk, and the first two characters of treatGb go through kcomChojaeSeek.
    ''' </summary>
    Private Function kcomItChojaeSeek(ByVal msCon As SqlConnection, ByVal mdhTTable As String, ByVal ChartNO1 As Long, ByVal ChartNO2 As Long, ByVal Ibymd As String, Optional ByRef Gongsang As String = "0") As String
        Dim SQL As String

        SQL = " SELECT * FROM " & mdhTTable & " "
        SQL += " WHERE chartno1 = " & ChartNO1 & " "
        SQL += " AND chartno2 = " & ChartNO2 & " "
        SQL += " AND treatdate = '" & MsText(Ibymd) & "' "
        SQL += " AND hosptialgb = '1' "
        Dim dsChojae As DataTable = MSSQL_SELECT(msCon, SQL, "")
        If dsChojae.Rows.Count < 1 Then Gongsang = "0" : kcomItChojaeSeek = "7" : dsChojae.Dispose() : dsChojae = Nothing : Exit Function

        Gongsang = Trim(dsChojae.Rows(0)("hcchk") & "")
        kcomItChojaeSeek = kcomChojaeSeek(Strings.Left(Trim(dsChojae.Rows(0)("treatGb") & ""), 2))
        dsChojae.Dispose() : dsChojae = Nothing
    End Function

    ''' <summary>
    ''' Start of the row's first period by ipc_lincnt: ipc_instart, or ipc_tnstart when that is
    ''' empty. This is the same fallback itSubConv uses outside ADRG index 2.
    ''' </summary>
    Private Function kcomIpChungSeek(ByVal msCon As SqlConnection, ByVal ipcTable As String, ByVal kChart1 As Long, ByVal kChart2 As Long, ByVal ChNOSeq As Integer) As String
        Dim SQL As String
        SQL = " SELECT * FROM " & ipcTable & " "
        SQL += " WHERE ipc_chno1 = " & kChart1 & " "
        SQL += " AND ipc_chno2 = " & kChart2 & " "
        SQL += " AND ipc_chnoseq = " & ChNOSeq & "" ' // 현재 입원건...
        SQL += " ORDER BY ipc_lincnt ASC "
        Dim dsRec As DataTable = MSSQL_SELECT(msCon, SQL, "")
        If dsRec.Rows.Count < 1 Then kcomIpChungSeek = "" : dsRec.Dispose() : dsRec = Nothing : Exit Function ' // 입력된 입원건이 없으면...

        Dim startYmd As String = Trim(dsRec.Rows(0)("ipc_instart") & "")
        If Trim(startYmd) = "" Then startYmd = Trim(dsRec.Rows(0)("ipc_tnstart") & "")
        kcomIpChungSeek = startYmd

        dsRec.Dispose() : dsRec = Nothing
    End Function

    ''' <summary>
    ''' Rewrites one period as one ich row per calendar month. The first piece starts at the
    ''' original start, middle pieces start on day 01, and every piece but the last ends on the day
    ''' NalsuGaesan2 gives for its month, with Gubun 1. The last piece takes its end day and status
    ''' from the stay (itR), or stays open when the stay has no discharge day. An empty end runs the
    ''' pieces up to the current month.
    ''' </summary>
    Private Sub chSeparation(ByVal itR As itRecord, ByVal oichR As ichRecord)
        Dim vichR As ichRecord = Nothing
        Dim startYmd As String = oichR.Startymd, endYmd As String = oichR.Endymd
        If Trim(endYmd) = "" Then endYmd = Format(Now, "yyyyMMdd")

        Dim termYm As String = Strings.Left(startYmd, 6)
        ' Compares yyyyMM text, which orders correctly because both sides are six digits.
        While Trim(termYm) <= Strings.Left(endYmd, 6)
            Dim vYear As Integer = Strings.Left(termYm, 4), vMonth As Integer = Strings.Mid(termYm, 5, 2)
            Dim wstartYmd As String, Gubun As String, Teymd As String
            If Trim(termYm) = Strings.Left(startYmd, 6) Then
                wstartYmd = startYmd
                If Trim(termYm) = Strings.Left(endYmd, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        Gubun = "0" : Teymd = ""
                    Else
                        Gubun = itR.Gubun : Teymd = itR.Teymd
                    End If
                Else
                    Teymd = termYm & NalsuGaesan2(vYear, vMonth)
                    Gubun = "1"
                End If
            ElseIf Trim(termYm) = Strings.Left(endYmd, 6) Then
                wstartYmd = termYm & "01"
                If Trim(itR.Teymd) = "" Then
                    Gubun = "0" : Teymd = ""
                Else
                    Gubun = itR.Gubun : Teymd = itR.Teymd
                End If
            Else
                wstartYmd = termYm & "01" : Teymd = termYm & NalsuGaesan2(vYear, vMonth) : Gubun = "1"
            End If

            vichR.Initialize()

            vichR.itAuto = oichR.itAuto

            vichR.Chart = oichR.Chart
            vichR.Ibymd = oichR.Ibymd
            vichR.Saup = oichR.Saup
            vichR.Yuhyung = oichR.Yuhyung
            vichR.Etc2 = oichR.Etc2
            vichR.Startymd = wstartYmd : vichR.Endymd = Teymd : vichR.Kwamok = oichR.Kwamok
            vichR.Gubun = Gubun
            vichR.TeTime = ""
            If Trim(vichR.Gubun) = "2" Then vichR.TeTime = oichR.TeTime
            vichR.Jabo = oichR.Jabo
            vichR.Etc4 = oichR.Etc4 : vichR.Etc5 = oichR.Etc5
            vichR.inUser = oichR.inUser

            Call ichTableInsert(vichR)

            vMonth += 1
            ' Rolls month 12 over to month 1 of the next year before the next yyyyMM is built.
            If vMonth > 12 Then vYear += 1 : vMonth = 1

            termYm = Format(vYear, "0000") & Format(vMonth, "00")
        End While
    End Sub

    ''' <summary>
    ''' Returns ch_auto of the latest period of the same chart, admission, Yuhyung and Jabo that
    ''' starts before Startymd, or exactly on it when onEqual is set. Rows with ch_etc4 '3' are
    ''' skipped. Returns 0 when nothing matches.
    ''' </summary>
    Private Function ichTermCheck(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Startymd As String, ByVal Jabo As String, Optional ByVal onEqual As Boolean = False) As Double
        Dim SQL As String

        SQL = " SELECT * FROM ich "
        SQL += " WHERE ch_chart = '" & MyText(Chart) & "' "
        SQL += " AND ch_ibymd = '" & MyText(Ibymd) & "' "
        SQL += " AND ch_yuhyung = '" & MyText(Yuhyung) & "' "
        SQL += " AND ch_jabo = '" & MyText(Jabo) & "' "
        If onEqual = True Then
            SQL += " AND ch_startymd = '" & MyText(Startymd) & "' "
        Else
            SQL += " AND ch_startymd < '" & MyText(Startymd) & "' "
        End If
        SQL += " AND ch_etc4 <> '3' " ' //복사하는 과정이므로 일단 복사된 것 삭제...
        SQL += " ORDER BY ch_startymd DESC "
        Dim dsRec As DataTable = My_SELECT(myCon, SQL, WSREC.DBDir)
        If dsRec.Rows.Count < 1 Then Return 0

        Return dsRec.Rows(0)("ch_auto")
    End Function

    ''' <summary>
    ''' Fits a new period oichR among existing ones in two steps. If it starts after day 01, the
    ''' nearest earlier period is ended the day before and set to Gubun 1. If it ends before the
    ''' month-end day from NalsuGaesan2, a filler period is added from the next day to that day,
    ''' unless one already starts there.
    ''' </summary>
    Private Sub ichExistUpdate(ByVal itR As itRecord, ByVal oichR As ichRecord)
        Dim ichR As ichRecord = Nothing
        Dim Startymd As String = "", edYm As String = "", ichAuto As Double = 0, SQL As String
        Dim strEdDay As String = NalsuGaesan2(Val(Strings.Left(oichR.Startymd, 4)), Val(Strings.Mid(oichR.Startymd, 5, 2)))
        ' Two-digit day text, so "15" > "01" holds but "01" does not.
        If Strings.Mid(oichR.Startymd, 7, 2) > "01" Then
            ichAuto = ichTermCheck(oichR.Chart, oichR.Ibymd, oichR.Yuhyung, oichR.Startymd, oichR.Jabo)
            If ichAuto > 0 Then
                ' A start on day 15 ends the earlier period on day 14. A start on the 1st never
                ' reaches here.
                edYm = Format(Microsoft.VisualBasic.DateAdd("d", -1, Format(Val(oichR.Startymd), "0000-00-00")), "yyyyMMdd")
                SQL = " UPDATE ich SET "
                SQL = SQL & " ch_gubun = '1', "
                SQL = SQL & " ch_endymd = '" & edYm & "' "
                SQL = SQL & " WHERE ch_auto = " & ichAuto & " "
                Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
            End If
        End If

        If Trim(oichR.Endymd) <> "" Then
            If Strings.Mid(oichR.Endymd, 7, 2) < strEdDay Then
                Startymd = Format(Microsoft.VisualBasic.DateAdd("d", 1, Format(Val(oichR.Endymd), "0000-00-00")), "yyyyMMdd")
                edYm = Strings.Left(oichR.Startymd, 6) & strEdDay
                ' Adds the filler when the stay has no discharge day, when the discharge is in
                ' another month, or when the filler starts on or before the discharge day.
                If (Trim(itR.Teymd) = "" OrElse Strings.Left(edYm, 6) <> Strings.Left(itR.Teymd, 6)) Or Trim(Startymd) <= Trim(itR.Teymd) Then
                    ichAuto = ichTermCheck(oichR.Chart, oichR.Ibymd, oichR.Yuhyung, Startymd, oichR.Jabo, True)
                    If ichAuto = 0 Then
                        ichR.Initialize()
                        ichR.itAuto = oichR.itAuto
                        ichR.Chart = oichR.Chart
                        ichR.Ibymd = oichR.Ibymd
                        ichR.Saup = oichR.Saup
                        ichR.Yuhyung = oichR.Yuhyung
                        ichR.Etc2 = oichR.Etc2
                        ichR.Startymd = Startymd : ichR.Endymd = edYm : ichR.Kwamok = oichR.Kwamok
                        ichR.Gubun = "1"
                        ' A filler ending exactly on the discharge day closes the stay's periods
                        ' and takes the discharge time.
                        If Trim(ichR.Endymd) = Trim(itR.Teymd) Then ichR.Gubun = "2"
                        ichR.TeTime = ""
                        If Trim(ichR.Gubun) = "2" Then ichR.TeTime = itR.TeTime
                        ichR.Jabo = oichR.Jabo
                        ichR.Etc4 = "1" : ichR.Etc5 = "0"
                        ichR.inUser = oichR.inUser

                        Call ichTableInsert(ichR)

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the day before the next later period of the same chart, admission, Yuhyung and Jabo
    ''' starts, or "" if there is none. A next start on the 1st gives the previous month's last day.
    ''' </summary>
    Private Function nextTermCheck(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Startymd As String, ByVal Jabo As String) As String
        Dim SQL As String, nextStart As String = ""

        SQL = " SELECT * FROM ich "
        SQL += " WHERE ch_chart = '" & MyText(Chart) & "' "
        SQL += " AND ch_ibymd = '" & MyText(Ibymd) & "' "
        SQL += " AND ch_yuhyung = '" & MyText(Yuhyung) & "' "
        SQL += " AND ch_jabo = '" & MyText(Jabo) & "' "
        SQL += " AND ch_startymd > '" & MyText(Startymd) & "' "
        SQL += " ORDER BY ch_startymd ASC "
        Dim dsRec As DataTable = My_SELECT(myCon, SQL, WSREC.DBDir)
        If dsRec.Rows.Count < 1 Then Return ""

        nextStart = Trim(dsRec.Rows(0)("ch_startymd") & "")

        Return Format(Microsoft.VisualBasic.DateAdd("d", -1, Format(Val(nextStart), "0000-00-00")), "yyyyMMdd")
    End Function

    ''' <summary>
    ''' Escapes a value for a quoted MySQL literal. Concatenating "" turns Nothing into an empty
    ''' string first.
    ''' </summary>
    Private Shared Function MyText(ByVal value As String) As String
        Return MySqlHelper.EscapeString(value & "")
    End Function

    ''' <summary>
    ''' Doubles single quotes so the value can sit inside a quoted SQL Server literal.
    ''' </summary>
    Private Shared Function MsText(ByVal value As String) As String
        Return (value & "").Replace("'", "''")
    End Function


End Class
