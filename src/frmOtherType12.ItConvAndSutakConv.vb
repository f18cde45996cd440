' Converts inpatient admission and discharge records and a list of outsourced-lab institutions
' from a SQL Server source, passed in as msCon, into the target database reached through
' modCommon.myCon. itConv reads every qualifying ipinf row and hands it to itConvOne. itConvOne
' builds and inserts the it, ich and bsh records and keeps the bh coverage row current through
' bhInsert, using lookups such as nixIbwonChojaeSeek and nixRoomSeek for code mapping. The it row
' must be written first, because its Auto key is copied into the ich and bsh rows. sutakConv
' rebuilds the dp rows of group 01, and both passes report progress on motherForm.
Imports pelnodexModCommon
Imports pelnodexCalculateStructure

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Maps a source code to a target code, and the integer literals are implicitly converted to
    ''' String: 2 gives "3", 17 gives "A", and 23 gives "D". Any unlisted value, including 0 and
    ''' negative numbers, gives "7". examIndex is assigned only for 24 to 31, in pairs: 24 and 25
    ''' set it to 1, and 30 and 31 set it to 4, with the return value alternating between 1 and 2.
    ''' For every other code the caller's value is left untouched.
    ''' </summary>
    Public Function nixChojaeSeek(ByVal nixChojae As Integer, Optional ByRef examIndex As String = "") As String
        Select Case nixChojae
            Case 1, 3 : Return 1
            Case 2 : Return 3
            Case 4, 6 : Return 2
            Case 5 : Return 4
            Case 7 : Return 1
            Case 8 : Return 1
            Case 9 : Return 2
            Case 10 : Return 2
            Case 11 : Return 3
            Case 12 : Return 4
            Case 13 : Return 1
            Case 14 : Return 2
            Case 15 : Return 1
            Case 16 : Return 2
            Case 17 : Return "A"
            Case 18 : Return 9
            Case 19 : Return 1
            Case 20 : Return 1
            Case 21 : Return 3
            Case 22 : Return 1
            Case 23 : Return "D"
            Case 24 : examIndex = 1 : Return 1
            Case 25 : examIndex = 1 : Return 2
            Case 26 : examIndex = 2 : Return 1
            Case 27 : examIndex = 2 : Return 2
            Case 28 : examIndex = 3 : Return 1
            Case 29 : examIndex = 3 : Return 2
            Case 30 : examIndex = 4 : Return 1
            Case 31 : examIndex = 4 : Return 2
            Case Else : Return 7
        End Select
    End Function

    Private Function nixIbwonChojaeSeek(ByVal msCon As SqlClient.SqlConnection, ByVal nixChart As String, ByVal Ymd As String) As String
        ' The source keeps one database per year. For Ymd "20230105" the table is
        ' nixpen2023..list2023, and the key is the date followed by the chart number.
        Dim cTable As String = "nixpen" & Microsoft.VisualBasic.Left(Ymd, 4) & "..list" & Microsoft.VisualBasic.Left(Ymd, 4)
        Dim cKey As String = Ymd & nixChart
        Dim mainTN As Integer
        Dim mainChojae As String = ""
        Dim nixTable As DataTable, nixSql As String

        ' Any failure, such as a missing yearly database or a tn1 value that cannot become an
        ' Integer, jumps to ErrorHandle and yields "7". That is the same result as finding no row.
        On Error GoTo ErrorHandle
        nixSql = " SELECT tn1 FROM " & cTable & " "
        nixSql += " WHERE [key] = '" & Replace(cKey & "", "'", "''") & "' "
        nixTable = modCommon.MSSQL_SELECT(msCon, nixSql, "")
        If nixTable.Rows.Count < 1 Then
            nixIbwonChojaeSeek = "7"
            Exit Function
        End If
        mainTN = nixTable.Rows(0).Item("Tn1")
        ' examIndex is not passed here, so only the mapped code is kept.
        nixIbwonChojaeSeek = nixChojaeSeek(mainTN)

        nixTable.Dispose()
        nixTable = Nothing

        On Error GoTo 0
        Exit Function
ErrorHandle:
        On Error GoTo 0
        nixIbwonChojaeSeek = "7"
    End Function

    ''' <summary>
    ''' A blank room gives an empty bed code.
    ''' </summary>
    Private Function nixRoomSeek(ByVal Room As String, ByVal Bed As String) As String
        If Trim(Room) = "" Then
            nixRoomSeek = ""
            Exit Function
        End If

        ' The result is the first character of Room, then "00", then the numeric room padded to 4
        ' digits and the bed padded to 2. For example, room "305" with bed "2" gives "3" & "00" &
        ' "0305" & "02", which is "3000030502".
        nixRoomSeek = Microsoft.VisualBasic.Left(Room, 1) & "00" & Format(Val(Room), "0000") & Format(Val(Bed), "00")
    End Function

    Private Sub itConv(ByVal msCon As SqlClient.SqlConnection)
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' The six target tables are checked through TableExist on the target connection before any
        ' converted row is written.
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "it", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "ich", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "itlog", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "ichlog", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "bsh", True)
        modCommon.TableExist(modCommon.myCon, "", modCommon.WSREC.DBDir, "bshlog", True)

        Dim iTable As DataTable, iSql As String
        iSql = " SELECT * FROM ipinf "
        ' A row qualifies with either an admission date or a treatment start date. The date
        ' actually used is chosen per row below.
        iSql += " WHERE ( inil <> '' Or chostartil <> '' ) "
        iSql += " ORDER BY [key] ASC "
        iTable = modCommon.MSSQL_SELECT(msCon, iSql, "")
        If iTable.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", vbInformation, "예 시 회 사 (주)")
            iTable = Nothing
            Exit Sub
        End If

        Dim inow As Integer = 0, nRow As Integer = iTable.Rows.Count
        Dim Ibymd As String, Teymd As String

        For Each iRow As DataRow In iTable.Rows
            Application.DoEvents()
            inow += 1
            ' Admission falls back to chostartil and discharge falls back to choendil when the
            ' primary date is blank.
            Ibymd = Trim(iRow.Item("inil") & "")
            If Trim(Ibymd) = "" Then
                Ibymd = Trim(iRow.Item("chostartil") & "")
            End If
            Teymd = Trim(iRow.Item("outil") & "")
            If Trim(Teymd) = "" Then
                Teymd = Trim(iRow.Item("choendil") & "")
            End If

            ' Rows whose dates are only whitespace pass the WHERE clause but are skipped here.
            ' They still count toward the progress figures.
            If Trim(Ibymd) <> "" Then itConvOne(msCon, iRow, Ibymd, Teymd)

            motherForm.lblInfoMain.Text = "입퇴원변환 => (" & inow & "/" & nRow & ")"
            With motherForm.barSub
                ' CLng rounds the percentage, so row 1 of 3 shows 33 %.
                .Value = CLng(inow / nRow * 100) : .Text = .Value & " %"
            End With
        Next

        iTable = Nothing
        MsgBox("입퇴원변환이 완료되었습니다.!!!", vbInformation, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Builds one stay from a source row and writes the it, bh, ich and bsh records in that order.
    ''' It returns True whenever it completes.
    ''' </summary>
    Private Function itConvOne(ByVal msCon As SqlClient.SqlConnection, ByVal dR As DataRow, ByVal Ibymd As String, ByVal Teymd As String) As Boolean
        Dim itR As New clsCalculateStructure.itRecord
        Dim bshR As New clsCalculateStructure.bshRecord
        Dim nixCode As String, nixBun As Integer, nixJaboAuto As Double
        Dim mainPano As String = ""
        Dim bhR As New clsCalculateStructure.bhRecord
        Dim oncePrevent As String

        oncePrevent = "0"
        nixCode = Trim(dR.Item("code") & "")
        nixBun = dR.Item("bun")
        ' oncePrevent starts at "0" and is later stored in itR.Gongsang.
        bhR.Yuhyung = nixIbwonYuhyungSeek(nixBun, bhR.saupKiho, bhR.Jongbl, oncePrevent)

        ' For type "07" the identifiers are taken from the jabo columns. The same bhR is written
        ' again after the it insert further below.
        Select Case Trim(bhR.Yuhyung)
            Case "07"
                bhR.saupKiho = Trim(dR.Item("jabocode") & "")
                bhR.acceptNO = Trim(dR.Item("jabojnum") & "")
                bhR.vouchNO = Trim(dR.Item("jabobnum") & "")
        End Select

        itR.Initialize()
        itR.Chart = otherChartSeek(nixCode, nixJaboAuto, True)
        itR.Ibymd = Ibymd
        ' Colons are stripped and four characters are kept, so "09:30:15" becomes "0930".
        itR.IbTime = Microsoft.VisualBasic.Left(Replace(Trim(dR.Item("intime") & ""), ":", ""), 4)
        itR.Fymd = Trim(itR.Ibymd)
        itR.Saup = "01" : itR.Jinchal = "01"
        itR.Chojae = nixIbwonChojaeSeek(msCon, nixCode, itR.Ibymd)
        itR.Teymd = Teymd
        itR.TeTime = Microsoft.VisualBasic.Left(Replace(Trim(dR.Item("outtime") & ""), ":", ""), 4)
        ' An open stay has no discharge time and Gubun "0". A discharged stay has Gubun "2", with
        ' a default time of "1200" when none was recorded.
        If Trim(itR.Teymd) = "" Then itR.TeTime = ""
        itR.Gubun = "0"
        If Trim(itR.Teymd) <> "" Then
            itR.Gubun = "2"
            If Trim(itR.TeTime) = "" Then itR.TeTime = "1200"
        End If
        itR.bsCode = nixRoomSeek(Trim(dR.Item("ipbil") & ""), Trim(dR.Item("iproom") & ""))
        itR.doLoad = "3" : itR.ibLoad = "2"
        itR.Chamgo = modCommon.SqlStr(Trim(dR.Item("nursenm") & ""), 0) & " " & modCommon.SqlStr(Trim(dR.Item("drnm") & ""), 0)
        itR.sangGubun = "0" : itR.teDaegi = "0"
        itR.Username = "" : itR.Etc1 = "" : itR.Etc2 = 0
        itR.Etc3 = "" : itR.Etc4 = "0" : itR.Etc5 = ""
        itR.encType = UCase(modCommon.WSREC.Setup237)

        itR.Gongsang = oncePrevent

        bhR.wjAuto = nixJaboAuto : bhR.Chart = itR.Chart : bhR.Chymd = itR.Ibymd : bhR.Piboname = itR.Suname : bhR.Kwange = "1"
        ' When the patient lookup fails, injukRead supplies the identity, Piboname is refreshed
        ' with that name, and the bh row is written. The lookup then runs again so that itR
        ' receives the remaining fields.
        If InjukSeek(itR.Chart, bhR.Yuhyung, itR.Ibymd, "", itR.Suname, itR.Jumin, "", "", mainPano, itR.Sex, itR.birthDay) = False Then
            injukRead(itR.Chart, itR.Suname, itR.Jumin, itR.birthDay, itR.Sex)
            bhR.Piboname = itR.Suname
            Call bhInsert(bhR)
            Call InjukSeek(itR.Chart, bhR.Yuhyung, itR.Ibymd, "", itR.Suname, itR.Jumin, "", "", mainPano, itR.Sex, itR.birthDay)
        End If

        ' For type "04", nGongsangSeek is tried with "1", and then with "3" only if the first call
        ' left "0".
        Select Case Trim(bhR.Yuhyung)
            Case "04"
                itR.Gongsang = nGongsangSeek("1", itR.Gongsang, itR.Ibymd, itR.Jumin, itR.Suname)
                If Trim(itR.Gongsang) = "0" Then itR.Gongsang = nGongsangSeek("3", itR.Gongsang, itR.Ibymd, itR.Jumin, itR.Suname)
        End Select

        Call itTableInsert(itR)

        ' When the insert leaves Auto at 0, the key is read back by chart and admission date. The
        ' ich and bsh rows below depend on this key.
        If itR.Auto = 0 Then itR.Auto = itAutoSeek(itR.Chart, itR.Ibymd)

        motherForm.lblInfoSub.Text = "입퇴원변환 => " & _
            "차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  입원일자:" & Format(Val(itR.Ibymd), "0000년 00월 00일")

        Select Case bhR.Yuhyung
            Case "07" : Call bhInsert(bhR)
        End Select

        Dim ichR As New clsCalculateStructure.ichRecord
        ichR.Initialize()
        ichR.itAuto = itR.Auto : ichR.Chart = Trim(itR.Chart)
        ichR.Ibymd = Trim(itR.Ibymd) : ichR.Saup = Trim(itR.Saup)
        ichR.Etc2 = bhR.Jongbl : ichR.Yuhyung = bhR.Yuhyung
        ichR.Jabo = "0" : ichR.Kwamok = modCommon.doctorKwamokSeek(itR.Jinchal, ichR.Ibymd)
        ichR.ToyakIlsu = 0 : ichR.simChk = "0"
        ichR.Etc1 = 0 : ichR.Sang = 0 : ichR.bonKumak = 0 : ichR.Etc3 = "" : ichR.Etc4 = "0" : ichR.Etc5 = "0"
        ' The ich period copies the stay: from admission to discharge, with the same discharge
        ' time and status.
        ichR.Startymd = Trim(itR.Ibymd) : ichR.Endymd = Trim(itR.Teymd) : ichR.TeTime = Trim(itR.TeTime) : ichR.Gubun = itR.Gubun
        Call ichTableInsert(ichR)

        bshR.Initialize()
        bshR.itAuto = itR.Auto : bshR.Chart = itR.Chart : bshR.Ibymd = itR.Ibymd : bshR.Ymd = itR.Ibymd
        ' The bed-assignment row is dated on admission day at a fixed time of 1200.
        bshR.Time = "1200" : bshR.bsCode = itR.bsCode : bshR.Jinchal = itR.Jinchal : bshR.Sayu = ""
        Call bshTableInsert(bshR)

        Return True
    End Function

    ''' <summary>
    ''' Backslashes are doubled and then single quotes are doubled, so a\b'c becomes a\\b''c inside
    ''' a quoted literal.
    ''' </summary>
    Private Function escMySqlText(ByVal value As String) As String
        Return Replace(Replace(value & "", "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Coverage rows are matched by chart and type, and dates are compared as fixed-width yyyymmdd
    ''' strings.
    ''' </summary>
    Private Sub bhInsert(ByVal bhR As clsCalculateStructure.bhRecord)
        Dim chkTable As DataTable, chkSql As String
        chkSql = " SELECT * FROM bh "
        chkSql += " WHERE bh_chart = '" & escMySqlText(bhR.Chart) & "' "
        chkSql += " AND bh_yuhyung = '" & escMySqlText(bhR.Yuhyung) & "' "
        chkSql += " AND bh_chymd <= '" & escMySqlText(bhR.Chymd) & "' "
        chkSql += " ORDER BY bh_chymd DESC "
        chkTable = modCommon.My_SELECT(modCommon.myCon, chkSql, modCommon.WSREC.DBDir)

        Dim nixSql As String, nixAuto As Double
        ' No row exists on or before Chymd, so the latest later row is looked for next.
        If chkTable.Rows.Count < 1 Then
            chkTable.Dispose() : chkTable = Nothing
            chkSql = " SELECT * FROM bh "
            chkSql += " WHERE bh_chart = '" & escMySqlText(bhR.Chart) & "' "
            chkSql += " AND bh_yuhyung = '" & escMySqlText(bhR.Yuhyung) & "' "
            chkSql += " AND bh_chymd > '" & escMySqlText(bhR.Chymd) & "' "
            chkSql += " ORDER BY bh_chymd DESC "
            chkTable = modCommon.My_SELECT(modCommon.myCon, chkSql, modCommon.WSREC.DBDir)
            If chkTable.Rows.Count < 1 Then
                Call bhTableInsert(bhR)
            Else
                ' A later row is moved back to Chymd. For example, an existing 20200301 row
                ' becomes 20200115 for a stay starting 20200115. This keeps one row per chart and
                ' type rather than adding a second one.
                nixAuto = chkTable.Rows(0).Item("bh_auto")
                nixSql = " UPDATE bh SET "
                nixSql += " bh_chymd = '" & escMySqlText(bhR.Chymd) & "', "
                nixSql += " bh_saupkiho = '" & escMySqlText(bhR.saupKiho) & "', "
                nixSql += " bh_acceptno = '" & escMySqlText(bhR.acceptNO) & "', "
                nixSql += " bh_vouchno = '" & escMySqlText(bhR.vouchNO) & "' "
                nixSql += " WHERE bh_auto = " & nixAuto & " "
                modCommon.My_EXECUTE(modCommon.myCon, nixSql, modCommon.WSREC.DBDir)
            End If
        Else
            ' The newest row on or before Chymd keeps its date, and only the three identifiers are
            ' overwritten.
            nixAuto = chkTable.Rows(0).Item("bh_auto")
            nixSql = " UPDATE bh SET "
            nixSql += " bh_saupkiho = '" & escMySqlText(bhR.saupKiho) & "', "
            nixSql += " bh_acceptno = '" & escMySqlText(bhR.acceptNO) & "', "
            nixSql += " bh_vouchno = '" & escMySqlText(bhR.vouchNO) & "' "
            nixSql += " WHERE bh_auto = " & nixAuto & " "
            modCommon.My_EXECUTE(modCommon.myCon, nixSql, modCommon.WSREC.DBDir)
        End If

        chkTable.Dispose()
        chkTable = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds group 01 of dp from the distinct units in talmero with br1 of 30 or 31 and br4
    ''' below 2.
    ''' </summary>
    Private Sub sutakConv(ByVal msCon As SqlClient.SqlConnection)
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        modCommon.TableCreate(modCommon.myCon, "", modCommon.WSREC.DBDir, "dp")

        Dim mssqlTable As DataTable, mssqlSql As String
        mssqlSql = " SELECT DISTINCT unit FROM talmero "
        mssqlSql += " WHERE ( br1 = 30 OR br1 = 31 )"
        mssqlSql += " AND unit <> '' "
        mssqlSql += " AND br4 < 2 "
        mssqlSql += " ORDER BY unit ASC "
        mssqlTable = modCommon.MSSQL_SELECT(msCon, mssqlSql, "")
        ' With no source units the method exits before the delete, so the existing dp rows stay as
        ' they are.
        If mssqlTable.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", vbInformation, "예 시 회 사 (주)")
            mssqlTable = Nothing
            Exit Sub
        End If

        Dim dpSql As String
        ' Row code "00" of group 01 survives the rebuild, and all other codes are regenerated.
        dpSql = " DELETE FROM dp "
        dpSql += " WHERE dp_gubun IN ( '01' ) "
        dpSql += " AND dp_code <> '00' "
        modCommon.My_EXECUTE(modCommon.myCon, dpSql, modCommon.WSREC.DBDir)
        Dim dpR As New modOtherStructure.dpRecord
        Dim aCode As Integer = 0

        Dim nRow As Integer = mssqlTable.Rows.Count, nNow As Integer = 0
        For Each dR As DataRow In mssqlTable.Rows
            Application.DoEvents()
            nNow += 1
            aCode += 1
            dpR.Initialize()
            dpR.Gubun = "01"
            ' Codes are numbered in unit order as "01", "02" and so on. A 100th unit would get
            ' "100".
            dpR.Code = Format(aCode, "00")
            dpR.Yoyangkiho = Trim(dR.Item("Unit") & "")
            dpR.Myung = ""
            dpR.Chamgo = "00"
            Call dpTableInsert(dpR)

            With motherForm.barSub
                .Value = CLng(nNow / nRow * 100) : .Text = .Value & " %"
            End With
        Next

        mssqlTable = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", vbInformation, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' A leading "0" becomes "/" followed by the rest of the code, so "0123" becomes "/123". This
    ''' test comes before IsNumeric so such codes are not padded. Other numeric codes are padded to
    ''' 8 digits, so "4567" becomes "00004567", and all remaining codes pass through unchanged.
    ''' </summary>
    Private Function nixCodeMake(ByVal nixCode As String) As String
        If Microsoft.VisualBasic.Left(nixCode, 1) = "0" Then
            nixCodeMake = "/" & Trim(Mid(nixCode, 2))
        ElseIf IsNumeric(nixCode) = True Then
            nixCodeMake = Format(Val(nixCode), "00000000")
        Else
            nixCodeMake = nixCode
        End If
    End Function
End Class
