' Copies data from an MSSQL source database into local tables: bundle headers and lines (mc, mce),
' usage and dosing texts (br), rooms and wards (bs, bsbase) and insurer or business codes (jh).
' Each converter reads source rows with MSSQL_SELECT over msCon and fills one record structure per
' row. It writes the record through a table-insert helper against the local connection myCon and
' WSREC.DBDir. It reports progress on motherForm's bar and labels. mcConv inserts each bundle
' header before calling mcConvSub, which reuses the header's converted code so the detail rows
' link to it.
Imports pelnodexModCommon.modCommon
Imports pelnodexModCommon.modGrid
Imports pelnodexCalculateStructure
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherStructure
Imports milaVia.clsOtherConversion


Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub mcConv(ByVal msCon As SqlClient.SqlConnection)
        Dim SQL As String
        Dim dt As DataTable
        Dim dr As DataRow

        Dim mcR As mcRecord = Nothing

        Dim cnt As Integer
        Dim totCnt As Integer

        Dim sCode As String
        Dim sMyung As String
        Dim sDong As String

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Dim SqlText As String = ""
        ' The local mc, mce and mcc tables are emptied before the source is read, so an empty
        ' source leaves them empty; mcc is only cleared here, never filled.
        SqlText = " DELETE FROM mc "
        My_EXECUTE(myCon, SqlText, WSREC.DBDir)

        SqlText = " DELETE FROM mce "
        My_EXECUTE(myCon, SqlText, WSREC.DBDir)

        SqlText = " DELETE FROM mcc "
        My_EXECUTE(myCon, SqlText, WSREC.DBDir)

        '데이터 변환
        SQL = " SELECT * FROM tb_약속수가 "
        ' Sorting by slip code and then bundle code fixes the order in which headers are inserted.
        SQL += " ORDER BY 슬립코드 ASC, 약속코드 ASC "

        dt = MSSQL_SELECT(msCon, SQL, "")

        If dt.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "다 온 시 스 템")
            dt = Nothing
            Exit Sub
        End If
        totCnt = dt.Rows.Count
        cnt = 0
        For Each ROW As DataRow In dt.Rows
            Application.DoEvents()
            cnt = cnt + 1
            sCode = Trim(ROW("약속코드") & "")
            sMyung = Trim(ROW("명칭") & "")
            sDong = GetStr(Trim(ROW("슬립코드") & ""), 0)

            mcR.Initialize()
            ' A numeric bundle code gets a "GR" prefix, e.g. "123" becomes "GR123"; a non-numeric
            ' code is kept unchanged.
            mcR.Code = If(IsNumeric(sCode), "GR" & sCode, sCode)
            mcR.Jinchal = "00"
            ' The header's HmCode is looked up on the source connection from the slip code.
            mcR.HmCode = muMcHmcodeSeek(msCon, sDong)
            mcR.Myung = sMyung
            mcR.grpCheck = "0"
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & cnt & "/" & totCnt & ")  => 코드:" & mcR.Code & " 묶음명칭:" & mcR.Myung

            ' The header is written first, then its lines; the raw code, without the "GR" prefix,
            ' is passed on because tb_약속수가D is keyed by the source value.
            mcTableInsert(mcR)
            mcConvSub(msCon, mcR, sCode)

            With motherForm.barSub
                ' The percentage is rounded by CLng, e.g. 3 of 8 rows gives 37.5, which becomes
                ' 38.
                .Value = CLng((cnt / totCnt) * 100)
                .Text = .Value & " %"
            End With
        Next

        dt = Nothing
    End Sub

    ''' <summary>
    ''' Writes the mce lines of one bundle, in 순서번호 order, for the header record passed in. Single
    ''' quotes in the code are doubled so the literal stays valid. If the bundle has no lines, it
    ''' returns without writing anything.
    ''' </summary>
    Private Sub mcConvSub(ByVal msCon As SqlClient.SqlConnection, ByVal mcR As mcRecord, ByVal 약속코드 As String)
        Dim SQL As String
        Dim dt As DataTable
        Dim dr As DataRow

        Dim mceR As mceRecord = Nothing
        Dim cnt As Integer

        Dim sCode As String
        Dim obFunction As Object
        Dim msg As String

        cnt = 0

        SQL = " SELECT * FROM tb_약속수가D "
        SQL = SQL & " WHERE 약속코드 = '" & Replace(약속코드 & "", "'", "''") & "' "
        SQL = SQL & " ORDER BY 순서번호 ASC "

        dt = MSSQL_SELECT(msCon, SQL, "")
        If dt.Rows.Count < 1 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If

        ' The calculator class is loaded by reflection once per bundle; ysReadFromCode below is a
        ' late-bound call on it.
        obFunction = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        For Each ROW As DataRow In dt.Rows
            '수가코드의 우측 여백을 제거한다.
            sCode = RTrim(ROW("수가코드") & "")
            cnt = cnt + 1

            mceR.Initialize()
            mceR.Code = mcR.Code
            mceR.Index = "A"  '묶음은 모두 'A' 01 이후는 추가 향목이나 다른 다중행목이 구성되므로
            ' Dup is a 1-based running number within this bundle, so it follows the 순서번호 order.
            mceR.Dup = cnt
            mceR.ysCode = muCodeMake(sCode)
            mceR.Gupyeo = ""

            ' The code is checked with today's date and the type "04". If no hCode comes back,
            ' yakSugaConvOne converts that fee item from the source. The mce line is inserted
            ' either way.
            Dim Sul As wysRecord = obFunction.ysReadFromCode(mceR.ysCode, Format(Now(), "yyyyMMdd"), "04", mceR.Gupyeo)
            If Trim(Sul.hCode) = "" Then
                yakSugaConvOne(msCon, sCode, "")
            End If

            mceR.ilto = ROW("수량") & ""
            mceR.chongto = ROW("일수") & ""
            mceR.Haesu = ROW("Divide") & ""
            ' Val turns blank or non-numeric text into 0, so a missing quantity or divisor becomes
            ' 1, e.g. "" becomes 1. The day count (chongto) gets no such default.
            If Val(mceR.ilto) = 0 Then mceR.ilto = 1
            If Val(mceR.Haesu) = 0 Then mceR.Haesu = 1
            mceR.Yongbup = Trim(ROW("복약법") & "")

            mceTableInsert(mceR)
        Next
        dt = Nothing
        obFunction = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the br usage codes from tb_기타참조 rows whose 코드 is 용법 or 복약법. Each row's code is a
    ''' type prefix followed by its serial number.
    ''' </summary>
    Private Sub yongbupConv(ByVal msCon As SqlClient.SqlConnection)

        Dim SQL As String
        Dim dt As DataTable

        Dim cnt As Integer
        Dim totCnt As Integer

        Dim brR As brRecord = Nothing

        Dim PreCode As String = ""
        Dim currCode As String = ""

        TableExist(myCon, "", WSREC.DBDir, "br", True)
        SQL = " SELECT * From tb_기타참조 "
        SQL += " WHERE 코드 IN ( '복약법', '용법' ) "
        SQL += " ORDER BY 코드 ASC, 일련번호 ASC "

        dt = MSSQL_SELECT(msCon, SQL, "")
        If dt.Rows.Count < 1 Then
            dt = Nothing
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "다 온 시 스 템")
            Exit Sub
        End If

        ' The delete runs only after the source is known to have rows. It removes only the br
        ' codes starting with 04 or 13, so other br entries survive.
        SQL = " DELETE FROM br "
        SQL += " WHERE LEFT(br_code, 2) IN ( '04', '13' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)

        totCnt = dt.Rows.Count
        cnt = 0

        For Each dr As DataRow In dt.Rows
            Application.DoEvents()
            cnt += 1

            Dim bunCode = Trim(dr("일련번호") & "")
            Dim cCode = Trim(dr("코드") & "")
            Dim bunMyung = GetStr(Trim(dr("데이터") & ""), 0)
            Dim chk As String = Trim(cCode)
            ' The WHERE clause admits only the two listed values; with any other value, PreCode
            ' would keep the previous row's prefix.
            Select Case chk
                Case "용법"
                    PreCode = "04"
                Case "복약법"
                    PreCode = "13"
                Case Else
            End Select

            ' There is no padding, e.g. 용법 with serial "5" gives "045" and serial "12" gives
            ' "0412".
            currCode = PreCode & bunCode

            brR.Initialize()
            brR.Code = currCode
            brR.Myung = bunMyung

            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & currCode & " 용법내용:" & brR.Myung

            brTableInsert(brR)

            With motherForm.barSub
                .Value = CLng((cnt / totCnt) * 100)
                .Text = .Value & " %"
            End With
        Next


        MsgBox("용법변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "다 온 시 스 템")
    End Sub

    ''' <summary>
    ''' Writes one bsbase ward header with Index "0" and Dup 0. The name defaults to the first
    ''' character of the ward code plus "병동", e.g. "300" gives "3병동", unless a non-blank dongName is
    ''' given.
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String, Optional dongName As String = "")  '기본 병동
        Dim bsbaseR As bsBaseRecord = Nothing

        bsbaseR.Index = "0"
        bsbaseR.Station = Dong
        bsbaseR.Dup = 0
        bsbaseR.Ward = ""
        bsbaseR.stationName = Microsoft.VisualBasic.Left(Dong, 1) & "병동"
        If Trim(dongName) <> "" Then
            bsbaseR.stationName = dongName
        End If

        bsbaseR.wardName = ""
        bsbaseR.Etc1 = ""
        bsbaseR.Etc2 = ""
        bsbaseR.Etc3 = ""

        bsBaseTableInsert(bsbaseR)
    End Sub

    ''' <summary>
    ''' Converts tb_병실 rooms into bs rows and adds a bsbase ward header whenever the derived ward
    ''' changes.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlClient.SqlConnection)
        Dim dt As DataTable
        Dim SQL As String

        Dim Cnt As Integer
        Dim totCnt As Integer

        Dim recData As bsRecord = Nothing
        Dim PRECNT As Integer
        Dim ConCheck As Integer
        Dim BunDong As String = ""

        Dim PREDONG As String = ""
        Dim CURRDONG As String = ""
        Dim CURRSIL As String = ""
        Dim EtcSIL As String = ""
        Dim SNAME As String = ""
        Dim PRESIL As String = ""


        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "bs", True)
        TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        SQL = " SELECT * FROM tb_병실 "
        SQL += " ORDER BY 병실명 "

        dt = MSSQL_SELECT(msCon, SQL, "")
        If dt.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", MsgBoxStyle.Information, "다 온 시 스 템")
            dt = Nothing
            Exit Sub
        End If

        ' Only bs is cleared here; bsbase rows are added without a delete.
        SQL = " DELETE FROM bs "
        My_EXECUTE(myCon, SQL, WSREC.DBDir)

        totCnt = dt.Rows.Count
        Cnt = 0

        For Each dr As DataRow In dt.Rows
            Application.DoEvents()
            Cnt = Cnt + 1

            PRESIL = Trim(dr("병실명") & "")

            ' The original room name is kept in Etc3 even when a number is substituted below.
            EtcSIL = PRESIL
            ' A non-numeric room name takes the previous room number plus one, e.g. "VIP" after
            ' "305" becomes "306". On the first row CURRSIL is "", so it becomes "1".
            If IsNumeric(PRESIL) = False Then
                PRESIL = CStr(Val(CURRSIL) + 1)
            End If
            '================================
            recData.Initialize()
            ' The ward is the first digit of the room number followed by "00", e.g. "305" gives
            ' "300" and "1205" gives "100".
            recData.Dong = CStr(Val(Microsoft.VisualBasic.Left(PRESIL, 1))) & "00"

            ' A ward header is added only when the ward differs from the previous row's ward. The
            ' rows are sorted by room name as text.
            If Trim(PREDONG) = Trim(recData.Dong) Then
            Else
                SNAME = Microsoft.VisualBasic.Left(recData.Dong, 1) & "병동"
                bsBaseAdd(recData.Dong, SNAME)
                PREDONG = recData.Dong
            End If

            ' Room numbers are zero-padded to four digits, e.g. "305" becomes "0305".
            recData.Sil = Format(Val(PRESIL), "0000")
            recData.Bed = Val(Trim(dr("침대수") & ""))
            ' Every room gets the same fixed validity range.
            recData.Symd = "19950101"
            recData.Eymd = "99991231"
            recData.Sex = ""
            recData.Chamgo = ""
            recData.Username = ""
            recData.Gubun = ""
            recData.Yewe = ""
            recData.ysCode = ""
            recData.Etc1 = ""
            recData.Etc2 = ""
            recData.Etc3 = EtcSIL

            motherForm.lblInfoSub.Text = "병실자료 변환 (" & Cnt & "/" & totCnt & ") => 병동:" & recData.Dong & " 병실:" & recData.Sil
            bsTableInsert(recData)

            CURRSIL = PRESIL

            With motherForm.barSub
                .Value = CLng((Cnt / totCnt) * 100)
                .Text = .Value & " %"
            End With
        Next

        dt = Nothing

        MsgBox("병실변환이 완료되었습니다.!!", MsgBoxStyle.Information, "다 온 시 스 템")
    End Sub

    ''' <summary>
    ''' Converts tb_조합자료 rows into jh business-code rows. The code is sorted by type and number, and
    ''' the insurer type comes from muYuhyungSeek. No delete of jh is issued here.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim dt As DataTable
        Dim SQL As String

        Dim Cnt As Integer
        Dim totCnt As Integer
        Dim jhR As jhRecord = Nothing

        Dim mcR As mcRecord = Nothing    '20120308

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "jh", True)

        SQL = " SELECT * FROM tb_조합자료 "
        SQL += " ORDER BY 조합구분 ASC, 조합기호 ASC  "

        dt = MSSQL_SELECT(msCon, SQL, "")
        If dt.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", MsgBoxStyle.Information, "다 온 시 스 템")
            dt = Nothing
            Exit Sub
        End If

        totCnt = dt.Rows.Count
        Cnt = 0

        For Each dr As DataRow In dt.Rows
            Application.DoEvents()
            Cnt = Cnt + 1
            '/////////////////////////////////
            jhR.Initialize()
            jhR.saupKiho = SqlStr(Trim(dr("조합기호") & ""), 0)
            jhR.saupMyung = SqlStr(Trim(dr("조합명칭") & ""), 0)
            Dim Tma = Trim(dr("조합구분") & "")
            '요양기관 부호
            Dim bName As String = ""
            Dim bCode As String = "0"       '약국코드
            ' The source type 조합구분 is mapped to the local institution type; bName and bCode are
            ' passed along with it.
            jhR.Yuhyung = muYuhyungSeek(Tma, bName, bCode)

            jhR.Hal = ""
            jhR.Username = ""
            jhR.Fax = ""
            jhR.Etc1 = ""

            '20160509 변환 추가
            If Trim(jhR.Yuhyung) = "07" And IsNumeric(jhR.saupKiho) And Len(jhR.saupKiho) = 2 Then
                jhR.Etc1 = jhR.saupKiho
            End If

            jhR.Etc2 = ""
            jhR.Etc3 = ""

            motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & Cnt & "/" & totCnt & ") => 사업기호:" & jhR.saupKiho & " 사업명칭:" & jhR.saupMyung

            ' Rows whose type maps to blank are skipped, and type "05" rows are inserted only when
            ' the code has exactly seven characters.
            If Trim(jhR.Yuhyung) <> "" Then '요양기관부호가 있으면
                If Trim(jhR.Yuhyung) = "05" And jhR.saupKiho.Length <> 7 Then
                    '공단=>회사로 변환되는 자료 중
                Else
                    jhTableInsert(jhR)
                End If

            End If

            With motherForm.barSub
                .Value = CLng((Cnt / totCnt) * 100)
                .Text = .Value & " %"
            End With
        Next

        dt = Nothing

        MsgBox("변환이 완료되었습니다.!!", MsgBoxStyle.Information, "다 온 시 스 템")
    End Sub

    Private Sub sjcConv(ByVal msCon As SqlClient.SqlConnection)

    End Sub

    Private Sub kichoGumsaConv(ByVal msCon As SqlClient.SqlConnection)

    End Sub

    Private Sub nurseMemoConv(ByVal msCon As SqlClient.SqlConnection)

    End Sub

End Class
