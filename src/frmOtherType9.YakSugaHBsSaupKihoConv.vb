' Copies reference data from an SQL Server source (msCon) into local tables reached through myCon:
' herbal prescription codes with their dated prices, ward and room records, and business-site
' codes. Each routine resets the motherForm progress bar and labels, calls TableExist for its
' target tables, selects the source rows in a fixed order, and walks them. For each row it calls
' DoEvents, fills a record structure, passes it to an insert routine and updates the progress bar.
' The two routines that find source rows end with a completion message box.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.FpSpread

Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports pelnodexCalculateStructure.calcuStructure
Imports milaVia.modOtherStructure
Imports milaVia.modOtherConversion

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts herbal prescription codes, excluding code type '1', into hys records. Each code's
    ''' price rows become hjk records, and each code also gets one hyj record built from the code
    ''' and its last price record.
    ''' </summary>
    Private Sub yakSugaConvH(ByVal msCon As SqlClient.SqlConnection)
        Dim k As Integer
        Dim tbHyd As DataTable
        Dim sqlText As String

        Dim uTb As DataTable
        Dim uSql As String

        Dim uRecH As hysRecord
        Dim uRecHjk As hjkRecord

        Dim sCode As String
        Dim Cho As String = ""

        Dim yCode As String
        Dim ymd As String
        Dim DanKa As Double
        Dim jbDanka As Double
        Dim ilDanka As Double

        Dim rowcount As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "hys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "hjk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "hyj", True)

        ' Sorting by 처방코드 fixes the order of the inserts and of the progress messages.
        uSql = " SELECT * From tb_h_처방코드 "
        uSql = uSql & " WHERE 코드구분 <> '1'"

        uSql = uSql & " ORDER BY 처방코드 ASC "
        uTb = MSSQL_SELECT(msCon, uSql)

        ' An empty source exits quietly, with no message box, unlike the other two conversions.
        If uTb.Rows.Count < 1 Then
            uTb = Nothing
            Exit Sub
        End If

        ' k is the divisor for the progress percentage and is never zero here, because the empty
        ' case has already returned.
        k = uTb.Rows.Count : rowcount = 0

        For Each uRow As DataRow In uTb.Rows
            Application.DoEvents()

            rowcount = rowcount + 1

            sCode = Trim(uRow("처방코드") & "")
            yCode = Trim(uRow("청구코드") & "")
            Cho = Trim(uRow("행위구분") & "")

            With uRecH
                .Initialize()

                .Code = epYscodeSeek(sCode)
                .Yakgu = Trim(uRow("코드구분") & "")
                .hmCode = epHmcodeeSeekH(Trim(uRow("항목구분") & ""), .Yakgu)

                ' A row whose item type maps to a blank hmCode is skipped entirely. The jump also
                ' passes over the progress update, although rowcount was already incremented.
                If Trim(.hmCode) = "" Then
                    GoTo skipNext2
                End If

                .sutakGu = ""
                .Yoyangno = ""
                .Bunryu = Trim(uRow("약품분류") & "")
                .Danwi = ""
                .DCode = ""

                ' Item code 0310 gets a default of 3 doses a day, 3 times, for 1 day; every other
                ' item gets 1, 1, 1.
                If Trim(.hmCode) = "0310" Then
                    .Ilto = 3
                    .Haesu = 3
                    .Day = 1
                Else
                    .Ilto = 1
                    .Haesu = 1
                    .Day = 1
                End If

                ' buCode comes from the first two digits of hmCode (03→01, 05→02, 06→03). Any
                ' other prefix leaves the value set by Initialize.
                Select Case Strings.Left(.hmCode, 2)
                    Case "03"
                        .buCode = "01"
                    Case "05"
                        .buCode = "02"
                    Case "06"
                        .buCode = "03"
                End Select

                .skCode = Trim(uRow("상병코드") & "")
                .Yewe = "*"
                .gmCode = ""
                .Amp = ""
                .DayCheck = 0
                .HaesuCheck = 0
                .Yongbup = Trim(uRow("복약법") & "")
                .Jobang = ""
                .Chamgo = ""
                .Sungbun = ""
                .Username = ""
                .Minwg = 0
                .Maxwg = 0
                .Addwg = 0
                .MinIlto = 0
                .AddIlto = 0
                .WeChk = ""
                .Etc1 = ""
                .Etc2 = ""
                .Etc3 = "000"
                .Jinchal = ""
                .MaxIlto = 0
                .Etc4 = ""
                .Etc5 = ""

                ' The prohibition date is copied as stored in the source.
                .Jungji = Trim(uRow("처방금지일자") & "")
                .notJumsu = "0"

                If Trim(.Yakgu) = "1" Then
                    sqlText = " SELECT jk_code FROM hjk "
                    If IsNumeric(yCode) = True Then
                        sqlText = sqlText & " WHERE jk_code = '" & Format(Val(yCode), "00000000") & "' "
                    Else
                        sqlText = sqlText & " WHERE jk_code = jk_ycode "
                    End If
                    sqlText = sqlText & " AND jk_ycode = '" & Replace(Replace(yCode, "\", "\\"), "'", "''") & "'"

                    tbHyd = My_SELECT(myCon, sqlText, WSREC.DBDir)
                    If tbHyd.Rows.Count > 0 Then
                        tbHyd = Nothing
                        sugaAddH(.Code, yCode, .sutakGu, .Yoyangno, "", Cho, .Ilto, .Haesu, .Day)
                        GoTo skipNext2
                    End If
                    tbHyd = Nothing
                    .notJumsu = "1"
                End If

                ' The hys row is written before its price rows, so it exists even when the code
                ' has no prices.
                hysTableInsert(uRecH)

                motherForm.lblInfoSub.Text = "한방약수가 변환 => " & _
                                        "약수가코드:" & .Code & " " & _
                                        "약수가명칭:" & Trim(uRow("한글명칭") & "")

                ' Single quotes in the code are doubled so it can sit inside the quoted literal.
                ' Price rows are sorted by 적용일자 ascending, so uRecHjk ends the loop holding the
                ' latest effective date.
                sqlText = " SELECT * FROM tb_h_처방코드_단가 "
                sqlText = sqlText & " WHERE 처방코드  = '" & Replace(sCode, "'", "''") & "' "
                sqlText = sqlText & " ORDER BY 적용일자  ASC"

                tbHyd = MSSQL_SELECT(msCon, sqlText)
                uRecHjk.Initialize()

                If tbHyd.Rows.Count > 0 Then

                    For Each mRow As DataRow In tbHyd.Rows
                        ' Dashes are removed from the date, e.g. 2020-03-01 → 20200301.
                        ymd = Replace(Trim(mRow("적용일자") & ""), "-", "")

                        ' This is a string comparison on Yakgu. When notJumsu is "0", code types
                        ' below "3" take their values from the score columns and the rest take
                        ' them from the price columns.
                        If Trim(.Yakgu) < "3" Then
                            If Trim(.notJumsu) = "1" Then
                                DanKa = mRow("보험단가")
                                jbDanka = mRow("자보단가")
                                ilDanka = mRow("일반단가")
                            Else
                                DanKa = mRow("보험점수")
                                jbDanka = mRow("자보점수")
                                ilDanka = mRow("보험점수")
                            End If
                        Else
                            DanKa = mRow("보험단가")
                            jbDanka = mRow("자보단가")
                            ilDanka = mRow("일반단가")
                        End If

                        ' uRecHjk is re-initialised for every price row, so no field carries over
                        ' from the previous date.
                        With uRecHjk
                            .Initialize()

                            .Code = Trim(uRecH.Code)
                            .Ymd = ymd
                            .yCode = yCode
                            ' The English name is filled with the Korean name.
                            .korMyung = GetStr(Trim(uRow("한글명칭") & ""), 0)
                            .engMyung = Trim(.korMyung)

                            .boGu = neoGuSeek(Trim(mRow("급여구분") & ""))
                            .jbGu = neoGuSeek(Trim(mRow("자보급여") & ""))
                            .sjGu = neoGuSeek(Trim(mRow("산재급여") & ""))

                            ' The behaviour class of the prescription is used as the add-on value
                            ' for all three coverage types.
                            .boGasan = Cho
                            .jbGasan = Cho
                            .sjGasan = Cho

                            .GhCheck = ""
                            .SmCheck = ""
                            .NaiCheck = ""
                            .XrayCheck = ""
                            .MaCheck = ""
                            .yCodeCheck = ""

                            .BoDanga = DanKa
                            .BoKDanga = 0
                            .BoSDanga = 0

                            .jbDanga = jbDanka
                            .JbKDanga = 0
                            .JbSDanga = 0

                            .IlDanga = ilDanka

                            .NoinCheck = ""
                            .Extend = ""
                            .Daeche = ""
                            .Username = ""
                            .AddPct = "0"
                            .MinusPct = "0"
                            .Etc1 = ""
                            .Etc2 = ""
                            .Etc3 = ""
                            .Dur = ""
                            .Age = ""
                            .ageDanwi = ""

                            .Tejang = 0
                        End With
                        ' One hjk row is written per price row, keyed by code and effective date.
                        Call hjkTableInsert(uRecHjk)

                    Next
                End If

                tbHyd = Nothing

                ' uRecHjk here is either the latest price record or, when there were no price
                ' rows, the freshly initialised record.
                Call hyjTableInsert(uRecH, uRecHjk)

            End With

            With motherForm.barSub
                ' CLng rounds half to even. For example, 3 of 8 rows gives 37.5, which becomes 38.
                .Value = CLng(rowcount / k * 100)
                .Text = .Value & " %"
            End With
skipNext2:
        Next

        uTb = Nothing

        MsgBox("한방약수가코드 변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘플 데이터 (주)")

    End Sub

    ''' <summary>
    ''' Adds one ward header row to bsbase. When dongName is blank, the name is the first character
    ''' of Dong followed by 병동. bsConv always passes the raw source ward string as dongName.
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String, Optional ByVal dongName As String = "")
        Dim uRec As bsBaseRecord = Nothing

        With uRec
            .Index = "0"
            .Station = Dong
            .Dup = 0
            .Ward = ""
            .stationName = Strings.Left(Dong, 1) & "병동"

            If Trim(dongName) <> "" Then
                .stationName = dongName
            End If

            .wardName = ""
            .Etc1 = ""
            .Etc2 = ""
            .Etc3 = ""

            Call bsBaseTableInsert(uRec)
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the bs room table from the source room list. It adds a bsbase ward row each time
    ''' the derived ward code changes.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlClient.SqlConnection)
        Dim I As Integer, k As Integer
        Dim msTb As DataTable, msSql As String
        Dim bsRec As bsRecord = Nothing
        Dim preDong As String = "", Dong As String = "", Sil As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""


        Call TableExist(myCon, "", WSREC.DBDir, "bs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        msSql = " SELECT * FROM dbbasic..병실정보 "
        msSql = msSql & " ORDER BY 병동 ASC, 병실 ASC "

        msTb = MSSQL_SELECT(msCon, msSql)

        If msTb.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", MsgBoxStyle.Information, "샘플 데이터 (주)")
            msTb = Nothing
            Exit Sub
        End If

        ' bs is emptied only after the source is known to have rows, so an empty source leaves
        ' existing rooms in place. bsbase is not cleared here.
        msSql = " DELETE FROM bs "
        Call My_EXECUTE(myCon, msSql, WSREC.DBDir)

        k = msTb.Rows.Count : I = 0

        For Each msRow As DataRow In msTb.Rows
            Application.DoEvents()

            I = I + 1

            Dong = Trim(msRow("병동") & "")
            Sil = Trim(msRow("병실") & "")

            With bsRec
                .Initialize()

                ' The ward code is the numeric value of the first character plus "00". For
                ' example, "3A" → "300", and a non-digit first character gives "000".
                .Dong = Val(Strings.Left(Dong, 1)) & "00"


                ' Rows arrive sorted by 병동, so comparing with the previous ward code adds each
                ' ward once per consecutive run. Raw wards such as 3A and 3B share "300", so only
                ' the first of them names the bsbase row.
                If Trim(preDong) <> Trim(.Dong) Then
                    Call bsBaseAdd(.Dong, Dong)
                    preDong = .Dong
                End If

                ' The room number is zero-padded to four digits, e.g. "12" → "0012".
                .Sil = Format(Val(Sil), "0000")
                .Bed = Val(Trim(msRow("병상") & ""))
                .Symd = Format(CDate(msRow("적용일")), "yyyyMMdd")
                ' The end date is set to 99991231, so every converted room is open-ended.
                .Eymd = "99991231"
                .Sex = ""
                .Chamgo = ""
                .Username = ""
                .Gubun = ""
                .Yewe = ""
                .ysCode = ""
                .Etc1 = ""
                ' The raw source ward and room strings are kept in Etc2 and Etc3 alongside the
                ' reformatted codes.
                .Etc2 = Dong
                .Etc3 = Sil

                motherForm.lblInfoSub.Text = "병실자료 변환 (" & I & "/" & k & ")" & " => " & _
                                        "병동:" & .Dong & " " & _
                                        "병실:" & .Sil

                Call bsTableInsert(bsRec)

            End With

            With motherForm.barSub
                .Value = CLng(I / k * 100)
                .Text = .Value & " %"
            End With

        Next

        msTb = Nothing

        MsgBox("병실변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘플 데이터 (주)")

    End Sub

    ''' <summary>
    ''' Converts insurer and business-site codes into jh records. Only rows whose insurance type
    ''' maps to a non-blank code are inserted, and type 05 rows need a seven-character code.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim I As Integer, k As Integer
        Dim msTb As DataTable, msSql As String
        Dim jhRec As jhRecord = Nothing
        Dim Yuhyung As String

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "jh", True)

        ' The ordering groups the rows by insurance type, then by code. jh is not cleared first,
        ' so repeated runs add to whatever it holds.
        msSql = " SELECT * FROM dbbasic..조합정보 "
        msSql = msSql & " ORDER BY 보험유형 ASC, 조합기호 ASC  "

        msTb = MSSQL_SELECT(msCon, msSql)

        If msTb.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", MsgBoxStyle.Information, "샘플 데이터 (주)")
            msTb = Nothing
            Exit Sub
        End If

        k = msTb.Rows.Count : I = 0

        For Each msRow As DataRow In msTb.Rows
            Application.DoEvents()

            I = I + 1

            With jhRec
                .Initialize()

                .saupKiho = Trim(msRow("조합기호") & "")
                ' The name is passed through SqlStr before being stored.
                .saupMyung = SqlStr(Trim(msRow("명칭") & ""), 0)

                Yuhyung = Trim(msRow("보험유형") & "")

                .Yuhyung = epYuhyungSeek(Yuhyung, "", "", "")

                .Hal = ""
                .Username = ""
                .Fax = ""
                .Etc1 = ""
                ' For type 07 the site code is also copied into Etc1.
                If Trim(.Yuhyung) = "07" Then .Etc1 = .saupKiho

                .Etc2 = ""
                .Etc3 = ""

                motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & I & "/" & k & ")" & " => " & _
                                        "사업기호:" & .saupKiho & " " & _
                                        "사업명칭:" & .saupMyung

                ' For example, type "05" with code "1234567" is inserted, while "05" with "12345"
                ' is skipped. Skipped rows still advance the progress bar.
                If Trim(.Yuhyung) <> "" Then
                    If Not (Trim(.Yuhyung) = "05" And Not .saupKiho.Length = 7) Then
                        jhTableInsert(jhRec)
                    End If
                End If
            End With

            With motherForm.barSub
                .Value = CLng(I / k * 100)
                .Text = .Value & " %"
            End With

        Next

        msTb = Nothing

        MsgBox("변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘플 데이터 (주)")

    End Sub

End Class
