' Converts source data read from SQL Server into local tables: hotkey bundles become mc header and
' mce detail rows, usage rows become br rows, drug price codes become hys, hjk and hyj rows, and
' bed rooms become bs and bsbase rows. The converters read source rows through MSSQL_SELECT on the
' passed connection. Local writes and the price lookup go through myCon. Each converter refills
' one reusable record after calling its Initialize, then hands it to a table insert helper.
' Progress goes to motherForm's barSub and lblInfoSub, and DoEvents runs on every row so the form
' keeps repainting during long loops. Where target rows are deleted first, the delete happens only
' after the source query has returned rows.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Source rows come ordered by gubun, count and key, and each becomes one mc header keyed by
    ''' key and count. Gubun 0 gets one detail built from the row itself; any other gubun takes its
    ''' details from the hotkeys table. hkR and mceR are reused for every row, so calling Initialize
    ''' before each fill keeps values from leaking between bundles.
    ''' </summary>
    Private Sub mcConvHotkey(ByVal msCon As SqlClient.SqlConnection)
        Dim hkR As mcRecord = New mcRecord
        Dim mceR As mceRecord = New mceRecord

        Dim mcKey As String
        Dim tbl As DataTable = Nothing
        Dim tbl1 As DataTable = Nothing
        Dim SQL As String
        Dim mcCnt As Integer, mcCnt1 As Integer
        Dim cnt As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        SQL = " SELECT * FROM " & tblR.hotkeyTbl & " "
        SQL = SQL & " ORDER BY hotkey_gubun ASC, hotkey_cnt ASC, hotkey_key ASC "
        tbl = MSSQL_SELECT(msCon, SQL, "")
        If tbl.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            tbl = Nothing
            Exit Sub
        End If
        ' mcCnt is the denominator for the progress percentage and mcCnt1 the rows handled so far.
        mcCnt = tbl.Rows.Count
        mcCnt1 = 0
        For Each mcRow As DataRow In tbl.Rows
            System.Windows.Forms.Application.DoEvents()

            mcCnt1 = mcCnt1 + 1

            Dim hkDept As String = Trim(mcRow("hotkey_dept") & "")
            Dim hkKey As Integer = mcRow("hotkey_key")
            Dim hkCode As String = Trim(mcRow("hotkey_code") & "")
            Dim hkGubun As String = Trim(mcRow("hotkey_gubun") & "")
            Dim hkCnt As Integer = mcRow("hotkey_cnt")

            ' Key and count are zero-padded to three digits, so key 7 with count 12 gives
            ' "H007_012". A value above 999 is printed in full and lengthens the code.
            mcKey = "H" & Format(hkKey, "000") & "_" & Format(hkCnt, "000")

            hkR.Initialize()
            hkR.Code = mcKey
            hkR.Jinchal = "00"
            hkR.HmCode = "99"
            hkR.Myung = GetStr(Trim(mcRow("hotkey_name") & ""), 0)
            hkR.grpCheck = "0"

            motherForm.lblInfoSub.Text = "묶음코드변환 (" & mcCnt1 & "/" & mcCnt & ")  => 묶음코드:" & hkR.Code & " 묶음명칭:" & hkR.Myung

            ' For gubun 0, hotkey_code is the bundle's only content: the header is written at
            ' once, followed by a single B-indexed detail at Dup 1.
            Select Case Trim(hkGubun)
                Case "0"
                    mcTableInsert(hkR)

                    mceR.Initialize()
                    mceR.Code = hkR.Code
                    mceR.Dup = 1
                    mceR.Index = "B"
                    mceR.ysCode = skCodeSlice(hkCode)
                    mceR.Gupyeo = ""
                    mceR.ilto = 0
                    mceR.chongto = 0
                    mceR.Haesu = 0
                    mceR.Yongbup = ""
                    mceTableInsert(mceR)

                Case Else
                    cnt = 0
                    ' Details must match this row's dept, key and code and carry edate 99991231.
                    ' They are read in hotkeys_cnt order, which sets their Dup sequence.
                    SQL = " SELECT * FROM " & tblR.hotkeysTbl & " "
                    SQL = SQL & " WHERE hotkeys_dept = " & hkDept & " "
                    SQL = SQL & " AND hotkeys_key = " & hkKey & " "
                    SQL = SQL & " AND hotkeys_code = '" & Replace(hkCode, "'", "''") & "' "
                    SQL = SQL & " AND hotkeys_edate = '99991231' "
                    SQL = SQL & " ORDER BY hotkeys_cnt ASC "
                    tbl1 = MSSQL_SELECT(msCon, SQL, "")
                    ' When no detail rows match, the header is not written either, so the whole
                    ' bundle is left out of mc and mce.
                    If tbl1.Rows.Count < 1 Then
                        tbl1 = Nothing
                    Else
                        mcTableInsert(hkR)

                        For Each his1Row As DataRow In tbl1.Rows
                            System.Windows.Forms.Application.DoEvents()

                            Dim hksGubun As String = Trim(his1Row("hotkeys_gubun") & "")
                            Dim hksMomu As String = Trim(his1Row("hotkeys_momu") & "")        'HIS묶음 약품코드

                            ' cnt restarts at 0 for each bundle, so details get Dup 1, 2, 3 and so
                            ' on in hotkeys_cnt order.
                            cnt = cnt + 1
                            mceR.Initialize()
                            mceR.Code = hkR.Code
                            mceR.Dup = cnt

                            ' Detail gubun 0 becomes a B row with a sliced code. Gubun 8 becomes
                            ' an A row with no code and the name in Chamgo. Any other gubun
                            ' becomes an A row whose code is resolved through brainYscodeSeek and
                            ' which carries dose, days, times and usage.
                            Select Case Trim(hksGubun)
                                Case "0"
                                    mceR.Index = "B"
                                    mceR.ysCode = skCodeSlice(hksMomu)
                                    mceR.Gupyeo = ""
                                    mceR.ilto = 0
                                    mceR.chongto = 0
                                    mceR.Haesu = 0
                                    mceR.Yongbup = ""
                                Case "8"
                                    mceR.Index = "A"
                                    mceR.ysCode = ""
                                    mceR.Chamgo = GetStr(Trim(his1Row("hotkeys_name") & ""), 0)
                                    mceR.Gupyeo = ""
                                    mceR.ilto = 0
                                    mceR.chongto = 0
                                    mceR.Haesu = 0
                                    mceR.Yongbup = ""
                                Case Else
                                    mceR.Index = "A"
                                    mceR.ysCode = brainYscodeSeek(hksMomu)
                                    ' Dosage, days and times each start at 1 and take the source
                                    ' value only when it is numeric; a value of 0 is then forced
                                    ' back to 1. Days and times are cut to whole numbers by Int.
                                    ' So a blank dosage, day "0" and times "3.7" end as 1, 1 and
                                    ' 3.
                                    mceR.ilto = "1"
                                    If IsNumeric(Trim(his1Row("hotkeys_dosage") & "")) Then
                                        mceR.ilto = CSng(Trim(his1Row("hotkeys_dosage") & ""))
                                    End If
                                    mceR.chongto = "1"
                                    If IsNumeric(Trim(his1Row("hotkeys_day") & "")) Then
                                        mceR.chongto = Int(Trim(his1Row("hotkeys_day") & ""))
                                    End If
                                    mceR.Haesu = "1"
                                    If IsNumeric(Trim(his1Row("hotkeys_times") & "")) Then
                                        mceR.Haesu = Int(Trim(his1Row("hotkeys_times") & ""))
                                    End If
                                    If Val(mceR.ilto) = 0 Then mceR.ilto = 1
                                    If Val(mceR.Haesu) = 0 Then mceR.Haesu = 1
                                    If Val(mceR.chongto) = 0 Then mceR.chongto = 1

                                    Dim hksBigup As String = Trim(his1Row("hotkeys_bigub") & "")
                                    ' Bigub 1 gives Gupyeo 2 and bigub 2 gives 3. Any other value
                                    ' leaves Gupyeo as Initialize set it.
                                    Select Case Trim(hksBigup)
                                        Case "1"    '조제
                                            mceR.Gupyeo = "2"
                                        Case "2"    '주사
                                            mceR.Gupyeo = "3"
                                        Case Else
                                    End Select
                                    mceR.Yongbup = GetStr(Trim(his1Row("hotkeys_usag") & ""), 0)
                            End Select

                            mceTableInsert(mceR)
                        Next
                        tbl1 = Nothing
                    End If
            End Select

            With motherForm
                ' CLng rounds halves to even, so row 1 of 8 (12.5) shows 12 and row 3 of 8 (37.5)
                ' shows 38.
                .barSub.Value = CLng((mcCnt1 / mcCnt) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next
        tbl = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the br rows whose codes start with 04, 13 or 14 from the usag source table. The
    ''' usag_gubun1 value picks the prefix, and the code written is that prefix followed by
    ''' usag_key. Only gubun1 3 rows get a mapped mCode.
    ''' </summary>
    Private Sub YongbupConv(ByVal msCon As SqlClient.SqlConnection)
        Dim brR As brRecord = New brRecord
        Dim tbl As DataTable = Nothing
        Dim SQL As String
        Dim usagKey As String, saveUsagCode As String = ""
        Dim brcode As String = "", edilevel As String, mCode As String = ""
        Dim allCnt As Long, Cnt As Long

        ' br must exist before the DELETE below runs against it.
        Call TableExist(myCon, "", WSREC.DBDir, "br", True)

        SQL = " SELECT * From " & tblR.usagTbl & " "
        SQL = SQL & " ORDER BY usag_gubun1 ASC, usag_key ASC "
        tbl = MSSQL_SELECT(msCon, SQL, "")
        ' The empty check comes before the delete, so an empty source leaves the existing br rows
        ' untouched.
        If tbl.Rows.Count < 1 Then
            tbl = Nothing
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            Exit Sub
        End If

        ' Only the three prefixes this method writes are removed; br rows with any other prefix
        ' survive the rebuild.
        SQL = " DELETE FROM br "
        SQL = SQL & " WHERE LEFT(br_code, 2) = '04' "
        SQL = SQL & " OR LEFT(br_code, 2) = '13' "
        SQL = SQL & " OR LEFT(br_code, 2) = '14' "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

        allCnt = tbl.Rows.Count
        Cnt = 0
        For Each usgRow As DataRow In tbl.Rows
            System.Windows.Forms.Application.DoEvents()

            Cnt = Cnt + 1

            usagKey = Trim(usgRow("usag_key") & "")
            edilevel = Trim(usgRow("usag_gubun1") & "")
            mCode = Trim(usgRow("usag_connect") & "")
            saveUsagCode = ""

            ' Levels 1 and 2 jump straight to nextStep, skipping the mapping, so their mCode stays
            ' "". Level 3 goes through the mapping. Any other level is skipped without writing
            ' anything or advancing the progress bar.
            Select Case Trim(edilevel)
                Case "1"
                    brcode = "13"
                    GoTo nextStep
                Case "2"
                    brcode = "04"
                    GoTo nextStep
                Case "3"
                    brcode = "14"
                Case Else
                    Continue For
            End Select

            ' usag_connect is compared in upper case, so "kk052" gives 31. Each of the six listed
            ' codes maps to a fixed value, and anything else, blank included, gets 50.
            Select Case UCase(mCode)
                Case "KK010"
                    saveUsagCode = "10"
                Case "KK020"
                    saveUsagCode = "20"
                Case "KK051"
                    saveUsagCode = "30"
                Case "KK052"
                    saveUsagCode = "31"
                Case "KK053"
                    saveUsagCode = "32"
                Case "KK054"
                    saveUsagCode = "41"
                Case Else
                    saveUsagCode = "50"
            End Select

nextStep:
            ' mCode held usag_connect until here and is now reused for the final br code. Prefix
            ' 14 with key 7 gives "147", because the key is not padded.
            mCode = brcode & usagKey
            brR.Initialize()
            brR.Code = mCode
            brR.Myung = GetStr(Trim(usgRow("usag_name") & ""), 0)
            brR.Toyak = "00000"
            brR.mCode = saveUsagCode

            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & mCode & " 용법내용:" & brR.Myung
            brTableInsert(brR)

            ' Level-1 rows are written a second time under 04, with the same name and mCode.
            ' Changing brcode here does not carry into the next row, because the level switch
            ' assigns it again before any use.
            If Trim(brcode) = "13" Then
                brcode = "04"
                brR.Code = brcode & usagKey
                brTableInsert(brR)
            End If

            With motherForm
                .barSub.Value = CLng((Cnt / allCnt) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next

        MsgBox("용법변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
    End Sub

    ''' <summary>
    ''' For each bas510t row that passes the filter and resolves an hmCode, this writes one hys row.
    ''' It then writes one hjk row per price date found in the local fyaksuga table, or a single
    ''' zero-priced hjk row dated startDate when no prices exist. Finally it writes one hyj row from
    ''' the hys record and the last hjk record filled.
    ''' </summary>
    Private Sub yakSugaConvH(ByVal msCon As SqlClient.SqlConnection)

        Dim codeTable As DataTable
        Dim selectQuery As String

        Dim recCount As Integer
        Dim tmpRecCount As Integer

        Dim hysRec As hysRecord
        hysRec = Nothing
        Dim hjkRec As hjkRecord
        hjkRec = Nothing

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "hys", True)
        TableExist(myCon, "", WSREC.DBDir, "hjk", True)
        TableExist(myCon, "", WSREC.DBDir, "hyj", True)

        Call tempTableCreate()

        selectQuery = " SELECT * FROM bas510t "
        ' codeflag > 'B' is a string comparison. A NULL incomeflag also fails the <> test in SQL,
        ' so rows with a NULL incomeflag are excluded as well.
        selectQuery = selectQuery & " WHERE ( codetype1 = '1' OR codetype1 IS NULL ) "
        selectQuery = selectQuery & " AND codeflag > 'B' "
        selectQuery = selectQuery & " AND incomeflag <> '52' "
        selectQuery = selectQuery & " ORDER BY macode ASC "
        codeTable = MSSQL_SELECT(msCon, selectQuery, "")

        ' An empty result returns with no message, unlike the other converters. The three target
        ' tables and the temp table have already been prepared by then.
        If codeTable.Rows.Count < 1 Then
            codeTable = Nothing
            Exit Sub
        End If

        recCount = codeTable.Rows.Count
        tmpRecCount = 0

        For Each codeRow As DataRow In codeTable.Rows
            System.Windows.Forms.Application.DoEvents()
            tmpRecCount = tmpRecCount + 1

            Dim maCode As String
            Dim mbCode As String
            Dim mark As String
            Dim bilClsFlag As String


            Dim gubun As String

            maCode = Trim(codeRow.Item("maCode") & "")
            ' stdrdcode is preferred and edpscode is used only when it is blank. The result
            ' becomes yCode on every hjk row for this code.
            mbCode = Trim(codeRow.Item("stdrdcode") & "")
            If Trim(mbCode) = "" Then
                mbCode = Trim(codeRow.Item("edpscode") & "")
            End If


            bilClsFlag = Trim(codeRow.Item("bilClsFlag") & "")

            hysRec.Initialize()

            hysRec.Code = brainYscodeSeek(maCode)
            hysRec.Yakgu = friposHYakguSeek(Trim(codeRow.Item("codeflag") & ""))
            hysRec.hmCode = hmCodeSeek(bilClsFlag, Trim(codeRow.Item("actCode") & ""))

            ' A row whose hmCode resolves blank is skipped before anything is written, and the
            ' progress bar is not advanced for it.
            If Trim(hysRec.hmCode) = "" Then Continue For

            hysRec.sutakGu = ""
            hysRec.Yoyangno = ""
            hysRec.Bunryu = ""
            hysRec.Danwi = ""
            hysRec.DCode = ""
            hysRec.Ilto = 1
            hysRec.Haesu = 1
            hysRec.Day = 1
            ' Only an hmCode starting with 03 sets buCode to 01; other codes keep the value
            ' Initialize left.
            gubun = Strings.Left(hysRec.hmCode, 2)

            If gubun = "03" Then
                hysRec.buCode = "01"
            End If
            hysRec.skCode = ""
            hysRec.Yewe = "*"
            hysRec.gmCode = ""
            hysRec.Amp = ""
            hysRec.DayCheck = 0
            hysRec.HaesuCheck = 0
            hysRec.Yongbup = ""
            hysRec.Jobang = ""
            hysRec.Chamgo = ""
            hysRec.Sungbun = ""
            hysRec.Username = ""
            hysRec.Minwg = 0
            hysRec.Maxwg = 0
            hysRec.Addwg = 0
            hysRec.MinIlto = 0
            hysRec.AddIlto = 0
            hysRec.WeChk = ""
            hysRec.Etc1 = ""
            hysRec.Etc2 = ""
            hysRec.Etc3 = "000"
            hysRec.Jinchal = ""
            hysRec.MaxIlto = 0
            hysRec.Etc4 = ""
            hysRec.Etc5 = ""
            hysRec.Jungji = Trim(codeRow.Item("endDate") & "")

            hysTableInsert(hysRec)

            motherForm.lblInfoSub.Text = "약수가 변환 => 약수가코드:" & hysRec.Code & " 약수가명칭:" & Trim(codeRow.Item("makorname") & "")

            Call tmpTableDelete()
            Call tempAdd(msCon, hysRec.Code, Trim(codeRow.Item("maCode") & ""), "bas515t")

            '-------금액--------------------------------------
            Dim sQuery As String
            Dim sTable As DataTable

            ' Prices are read from myCon, not the source connection. Ascending fy_ymd order lets
            ' zero prices be carried forward from older dates, and leaves hjkRec holding the
            ' newest date after the loop.
            sQuery = " SELECT * FROM fyaksuga "
            ' Backslashes are doubled because MySQL string literals treat them as escapes by
            ' default. Quotes are doubled as for the SQL Server queries.
            sQuery = sQuery & " WHERE fy_yscode = '" & Replace(Replace(hysRec.Code, "\", "\\"), "'", "''") & "' "
            selectQuery = sQuery
            selectQuery = selectQuery & " ORDER BY fy_ymd ASC "

            sTable = My_SELECT(myCon, selectQuery, "test")

            If sTable.Rows.Count < 1 Then

                ' With no price history, one hjk row is written, dated by the source startDate,
                ' with every price at 0.
                hjkRec.Initialize()
                hjkRec.Code = Trim(hysRec.Code)
                hjkRec.Ymd = Trim(codeRow.Item("startDate") & "")
                mark = Trim(codeRow.Item("priceflag") & "")
                hjkRec.yCode = mbCode

                hjkRec.korMyung = GetStr(Trim(codeRow.Item("makorname") & ""), 0)
                hjkRec.engMyung = Trim(hjkRec.korMyung)
                hjkRec.boGu = "0"
                hjkRec.jbGu = "0"
                hjkRec.sjGu = "0"
                hjkRec.boGasan = Trim(codeRow.Item("codetype2") & "")
                hjkRec.jbGasan = Trim(codeRow.Item("codetype2") & "")
                hjkRec.sjGasan = Trim(codeRow.Item("codetype2") & "")

                ' All three gasan fields copy codetype2 and fall back to "1" together when it is
                ' blank.
                If Trim(hjkRec.boGasan) = "" Then
                    hjkRec.boGasan = "1"
                    hjkRec.jbGasan = "1"
                    hjkRec.sjGasan = "1"
                End If

                ' Priceflag 2 sets all three gu fields to 3 and priceflag 3 sets them to 4; any
                ' other flag keeps 0. Here flag 8 stays 0, while the price-history branch below
                ' also maps 8 to 3.
                Select Case mark
                    Case "2"
                        hjkRec.boGu = "3"
                        hjkRec.jbGu = "3"
                        hjkRec.sjGu = "3"
                    Case "3"
                        hjkRec.boGu = "4"
                        hjkRec.jbGu = "4"
                        hjkRec.sjGu = "4"

                End Select

                hjkRec.GhCheck = ""
                hjkRec.SmCheck = ""
                hjkRec.NaiCheck = ""
                hjkRec.XrayCheck = ""
                hjkRec.MaCheck = ""
                hjkRec.yCodeCheck = ""
                hjkRec.BoDanga = 0
                hjkRec.BoKDanga = 0
                hjkRec.BoSDanga = 0
                hjkRec.jbDanga = 0
                hjkRec.JbKDanga = 0
                hjkRec.JbSDanga = 0
                hjkRec.IlDanga = 0
                hjkRec.NoinCheck = ""

                hjkRec.Extend = ""
                hjkRec.Daeche = ""
                hjkRec.Username = ""
                hjkRec.AddPct = "0"
                hjkRec.MinusPct = "0"

                hjkRec.Etc1 = ""
                hjkRec.Etc2 = ""
                hjkRec.Etc3 = ""
                hjkRec.Dur = ""
                hjkRec.Age = ""
                hjkRec.ageDanwi = ""
                hjkRec.Tejang = 0

                hjkTableInsert(hjkRec)

            Else

                Dim priceYmd As String

                Dim lastBoDanga As String
                Dim lastJbDanga As String
                Dim lastIlDanga As String
                Dim boDanga As String
                Dim jbDanga As String
                Dim ilDanga As String


                ' The carried values start at 0, so the first price row has nothing to inherit.
                lastBoDanga = 0
                lastJbDanga = 0
                lastIlDanga = 0


                For Each priceRow As DataRow In sTable.Rows

                    priceYmd = Trim(priceRow.Item("fy_ymd") & "")
                    boDanga = priceRow.Item("fy_bodanga")
                    ilDanga = priceRow.Item("fy_ildanga")
                    jbDanga = priceRow.Item("fy_jbdanga")

                    ' A zero price inherits the previous row's nonzero value. If row 1 has bo 100,
                    ' jb 120, il 0, it becomes il 100 through the fallback below. If row 2 then
                    ' has bo 110, jb 0, il 0, it becomes jb 120 and il 100.
                    If Val(boDanga) = 0 And Val(lastBoDanga) <> 0 Then boDanga = lastBoDanga
                    If Val(jbDanga) = 0 And Val(lastJbDanga) <> 0 Then jbDanga = lastJbDanga
                    If Val(ilDanga) = 0 And Val(lastIlDanga) <> 0 Then ilDanga = lastIlDanga

                    ' Zero jb and il prices fall back to the bo price. Yakgu 1 always makes both
                    ' equal to bo, whatever the source holds.
                    If Trim(jbDanga) = 0 Then jbDanga = boDanga
                    If Trim(ilDanga) = 0 Then ilDanga = boDanga
                    If Trim(hysRec.Yakgu) = "1" Then
                        jbDanga = boDanga
                        ilDanga = boDanga
                    End If

                    ' The carried values are stored after the fallbacks, so the next row inherits
                    ' exactly what was written for this one.
                    lastBoDanga = boDanga
                    lastJbDanga = jbDanga
                    lastIlDanga = ilDanga

                    hjkRec.Initialize()
                    hjkRec.Code = Trim(hysRec.Code)
                    hjkRec.Ymd = Trim(priceYmd)

                    hjkRec.yCode = mbCode

                    hjkRec.korMyung = GetStr(Trim(codeRow.Item("makorname") & ""), 0)
                    hjkRec.engMyung = Trim(hjkRec.korMyung)
                    hjkRec.boGu = "0"
                    hjkRec.jbGu = "0"
                    hjkRec.sjGu = "0"
                    hjkRec.boGasan = Trim(codeRow.Item("codetype2") & "")
                    hjkRec.jbGasan = Trim(codeRow.Item("codetype2") & "")
                    hjkRec.sjGasan = Trim(codeRow.Item("codetype2") & "")

                    If Trim(hjkRec.boGasan) = "" Then
                        hjkRec.boGasan = "1"
                        hjkRec.jbGasan = "1"
                        hjkRec.sjGasan = "1"
                    End If

                    mark = Trim(codeRow.Item("priceflag") & "")

                    Select Case mark
                        Case "2", "8"
                            hjkRec.boGu = "3"
                            hjkRec.jbGu = "3"
                            hjkRec.sjGu = "3"
                        Case "3"
                            hjkRec.boGu = "4"
                            hjkRec.jbGu = "4"
                            hjkRec.sjGu = "4"

                    End Select

                    hjkRec.GhCheck = ""
                    hjkRec.SmCheck = ""
                    hjkRec.NaiCheck = ""
                    hjkRec.XrayCheck = ""
                    hjkRec.MaCheck = ""
                    hjkRec.yCodeCheck = ""
                    hjkRec.BoDanga = boDanga
                    hjkRec.BoKDanga = 0
                    hjkRec.BoSDanga = 0
                    hjkRec.jbDanga = jbDanga
                    hjkRec.JbKDanga = 0
                    hjkRec.JbSDanga = 0
                    hjkRec.IlDanga = ilDanga
                    hjkRec.NoinCheck = ""

                    hjkRec.Extend = ""
                    hjkRec.Daeche = ""
                    hjkRec.Username = ""
                    hjkRec.AddPct = "0"
                    hjkRec.MinusPct = "0"

                    hjkRec.Etc1 = ""
                    hjkRec.Etc2 = ""
                    hjkRec.Etc3 = ""
                    hjkRec.Dur = ""
                    hjkRec.Age = ""
                    hjkRec.ageDanwi = ""

                    hjkRec.Tejang = 0

                    hjkTableInsert(hjkRec)

                Next
            End If


            sTable = Nothing

            '----------------------------------------------------
            hyjTableInsert(hysRec, hjkRec)

            motherForm.barSub.Value = CLng((tmpRecCount / recCount) * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"

        Next

        codeTable = Nothing

        MsgBox("한방약수가코드 변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 제 회 사 (주)")

    End Sub

    ''' <summary>
    ''' Returns the trimmed edicode of the first baspoint row whose pointname matches exactly, or ""
    ''' when none match. There is no ORDER BY, so with several matches the row returned follows the
    ''' server's order.
    ''' </summary>
    Private Function hyCodeSeek(ByVal msCon As SqlClient.SqlConnection, ByVal hyMyung As String) As String
        Dim SQL As String
        Dim tbl As DataTable = Nothing

        hyCodeSeek = ""

        SQL = " SELECT * FROM baspoint "
        SQL = SQL & " WHERE pointname = '" & Replace(hyMyung, "'", "''") & "' "
        tbl = MSSQL_SELECT(msCon, SQL, "")
        If tbl.Rows.Count < 1 Then
            hyCodeSeek = ""
        Else
            hyCodeSeek = Trim(tbl.Rows(0).Item("edicode") & "")
        End If
        tbl = Nothing
    End Function

    ''' <summary>
    ''' stationName is the first character of Dong plus the ward suffix, so Dong "300" gives "3병동".
    ''' Every other field is fixed: Index "0", Dup 0 and blank ward values.
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String)
        Dim bsbR As bsBaseRecord = New bsBaseRecord

        bsbR.Index = "0"
        bsbR.Station = Dong
        bsbR.Dup = 0
        bsbR.Ward = ""
        bsbR.stationName = Strings.Left(Dong, 1) & "병동"
        bsbR.wardName = ""
        bsbR.Etc1 = ""
        bsbR.Etc2 = ""
        bsbR.Etc3 = ""
        bsBaseTableInsert(bsbR)
    End Sub

    ''' <summary>
    ''' Writes one bs row per distinct bedm_room, with Bed taken from COUNT(bedm_key), which counts
    ''' only non-NULL keys. A bsbase row is added whenever the derived Dong changes from the
    ''' previous row's.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlClient.SqlConnection)
        Dim tbl As DataTable = Nothing
        Dim SQL As String
        Dim allCnt As Integer, cnt As Integer
        Dim bsR As bsRecord = New bsRecord
        Dim fromDong As String = ""
        Dim Sql1 As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "bs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        SQL = " SELECT bedm_room, COUNT(bedm_key) AS bed FROM " & tblR.bedmTbl & " "
        SQL = SQL & " GROUP BY bedm_room "
        SQL = SQL & " ORDER BY bedm_room ASC "
        tbl = MSSQL_SELECT(msCon, SQL, "")
        ' The empty check comes before the DELETE, so existing bs rows are kept when the source
        ' has no rooms.
        If tbl.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            tbl = Nothing
            Exit Sub
        End If

        Sql1 = " DELETE FROM bs "
        Call My_EXECUTE(myCon, Sql1, WSREC.DBDir)

        allCnt = tbl.Rows.Count
        cnt = 0
        For Each bsRow As DataRow In tbl.Rows
            System.Windows.Forms.Application.DoEvents()

            cnt = cnt + 1

            bsR.Initialize()
            ' Dong comes from the room's first character plus "00": room "305" gives "300". A
            ' first character that is not a digit makes Val return 0, so room "A12" gives "000".
            bsR.Dong = Val(Strings.Left(Trim(bsRow("bedm_room") & ""), 1)) & "00"
            bsR.Sil = Trim(bsRow("bedm_room") & "")
            ' A numeric room is padded to four digits, so "305" becomes "0305". A non-numeric room
            ' is stored as it stands.
            If IsNumeric(bsR.Sil) Then
                bsR.Sil = Format(Val(bsR.Sil), "0000")
            End If
            bsR.Bed = CInt(Val(Trim(bsRow("bed") & "")))
            bsR.Symd = "19950101"
            bsR.Eymd = "99991231"
            bsR.Sex = ""
            bsR.Chamgo = ""
            bsR.Username = ""
            bsR.Gubun = ""
            bsR.Yewe = ""
            bsR.ysCode = ""
            bsR.Etc1 = ""
            bsR.Etc2 = ""
            bsR.Etc3 = ""

            motherForm.lblInfoSub.Text = "병실자료 변환 (" & cnt & "/" & allCnt & ") => 병동:" & bsR.Dong & " 병실:" & bsR.Sil

            ' fromDong starts as "", so the first room always adds a bsbase row. Only the previous
            ' row is compared, so a Dong that reappears after a different one triggers another
            ' bsBaseAdd call.
            If Trim(fromDong) <> Trim(bsR.Dong) Then
                Call bsBaseAdd(bsR.Dong)
                fromDong = bsR.Dong
            End If
            bsTableInsert(bsR)

            With motherForm
                .barSub.Value = CLng((cnt / allCnt) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next
        tbl = Nothing
        MsgBox("병실변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
    End Sub
End Class
