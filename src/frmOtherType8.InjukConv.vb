' Imports patient demographic data into local MySQL tables by two routes. injukFileUpload reads a
' spreadsheet into the brainwj table, keyed on chart number. injukConv reads every row of tb_인적사항
' over a SQL Server connection, writes one wj record per numeric chart, and then writes bh
' insurance records from tb_인적사항_보험, linked by the wj auto key. neoChartMake and neoYuhyungSeek
' normalise the chart and insurance-type values along the way. Both routes share myCon for writes
' and report progress through motherForm's barSub and lblInfoSub, and both call injukTableCreate
' before inserting.
Imports System.Data.SqlClient
Imports System.IO
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon
Imports pelnodexCalculateStructure

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Initializes a jhRecord, sets only the business code, name and insurance type, and leaves
    ''' every other field at its initialized value before handing it to jhTableInsert.
    ''' </summary>
    Private Sub jhAdd(ByVal Saupkiho As String, ByVal SaupMyung As String, ByVal Yuhyung As String)
        Dim gjREC As New modOtherStructure.jhRecord
        gjREC.Initialize()
        gjREC.saupKiho = Saupkiho
        gjREC.saupMyung = SaupMyung
        gjREC.Yuhyung = Yuhyung
        jhTableInsert(gjREC)
    End Sub

    ''' <summary>
    ''' Maps a source insurance category to a local type code after trimming it. Codes "1" to "5"
    ''' leave saupKiho untouched, while "6", "7", "0" and anything else overwrite it through ByRef.
    ''' For example, "6" returns "07" and sets saupKiho to "88", and an empty string falls to Case
    ''' Else, returning "06" with saupKiho "1".
    ''' </summary>
    Private Function neoYuhyungSeek(ByVal neoYuhyung As String, Optional ByRef saupKiho As String = "") As String
        Dim rtnYuhyung As String

        Select Case Trim(neoYuhyung)
            Case "1"
                rtnYuhyung = "04" '공무원

            Case "2"
                rtnYuhyung = "05" '사학

            Case "3"
                rtnYuhyung = "07" '지역

            Case "4"
                rtnYuhyung = "08" '직장

            Case "5"
                rtnYuhyung = "09" '법인

            Case "6"
                rtnYuhyung = "07"
                saupKiho = "88" '다자녀

            Case "7"
                rtnYuhyung = "08"
                saupKiho = "99" '임신부

            Case "0"
                rtnYuhyung = "06"
                saupKiho = "1" '가입자미상

            Case Else
                rtnYuhyung = "06"
                saupKiho = "1" '가입자미상

        End Select

        Return rtnYuhyung
    End Function

    ''' <summary>
    ''' Any error raised while building or running the statement is ignored, so callers can run this
    ''' before every import even when brainwj already exists. The primary key on bchart lets the
    ''' later REPLACE INTO keep one row per chart.
    ''' </summary>
    Private Sub injukTableCreate()
        On Error Resume Next
        Dim SqlStr As String = ""
        SqlStr = " CREATE TABLE brainwj ( "
        SqlStr = SqlStr & " bchart VARCHAR(10) NOT NULL, "
        SqlStr = SqlStr & " suname VARCHAR(50) NOT NULL, "
        SqlStr = SqlStr & " jumin VARCHAR(48) NOT NULL, "
        SqlStr = SqlStr & " PRIMARY KEY ( bchart )) "
        SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        Call My_EXECUTE(myCon, SqlStr, "test")
        On Error GoTo 0
    End Sub

    Private Sub injukFileUpload()
        Dim rtnFileName As String = ""
        Dim i As Integer = 0
        Dim Cnt As Integer = 0
        Dim inRow As Integer = 0
        Dim brainChart As String = ""
        Dim brainSuname As String = ""
        Dim brainJumin As String = ""
        Dim brainSqlStr As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        With fdlgConv
            .ShowDialog()
            rtnFileName = .FileName
        End With

        ' The table is created before the file check, so it exists even when no file was chosen.
        Call injukTableCreate()
        ' A cancelled dialog or a missing path shows the prompt and ends the upload before the
        ' sheet is opened.
        If File.Exists(rtnFileName) = False Then
            Call Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If
        sprExcel.OpenExcel(rtnFileName)

        i = 0
        With sprExcel.Sheets(0)
            ' The loop runs from row 0 to the last row holding data, inclusive. A header row is
            ' therefore visited too and drops out only if it fails the chart or number checks
            ' below. Column 2 holds the chart, column 3 the name, and column 4 the resident
            ' number.
            i = .GetLastNonEmptyRow(FarPoint.Win.Spread.NonEmptyItemFlag.Data)
            For inRow = 0 To i
                ' Cnt counts skipped rows as well, so progress reaches 100 on the last row. With i
                ' = 99 there are 100 rows, and row 99 gives 100/100 = 100%.
                Cnt = Cnt + 1
                brainChart = .Cells(inRow, 2).Text
                If Trim(brainChart) = "" Then Continue For
                brainSuname = .Cells(inRow, 3).Text
                ' Hyphens are stripped before the numeric test, so "123456-1234567" becomes
                ' "1234567891234"-style digits and passes, while any letter makes the row skip.
                brainJumin = Replace(.Cells(inRow, 4).Text, "-", "")
                If Trim(brainJumin) = "" Then Continue For
                If IsNumeric(brainJumin) = False Then Continue For
                ' Numeric charts go through Val, which drops leading zeros, so "00123" is stored
                ' as "123".
                If IsNumeric(brainChart) Then brainChart = Val(brainChart)

                brainSqlStr = " REPLACE INTO brainwj "
                brainSqlStr = brainSqlStr & " VALUES ( "
                ' Chart and name are escaped and quoted, but Encryptsql's result is inserted
                ' unquoted as a SQL expression.
                brainSqlStr = brainSqlStr & " '" & MySqlHelper.EscapeString(brainChart & "") & "', '" & MySqlHelper.EscapeString(brainSuname & "") & "', " & Encryptsql(brainJumin) & " ) "

                Call My_EXECUTE(myCon, brainSqlStr, "test")

                With motherForm
                    .barSub.Value = CLng((Cnt / (i + 1)) * 100)
                    .barSub.Text = .barSub.Value & " %"
                End With
            Next
        End With

        MsgBox("인적사항파일 업로드가 완료되었습니다.!!", MsgBoxStyle.Information, "가 나 전 산 (주)")
    End Sub

    ''' <summary>
    ''' Pads the numeric value of the chart to eight digits, e.g. "123" becomes "00000123". Val
    ''' reads only leading digits, so "12A" gives "00000012" and "ABC" gives "00000000".
    ''' </summary>
    Private Function neoChartMake(ByVal neoChart As String) As String
        Dim rtnVal As String = ""

        rtnVal = Format(Val(neoChart), "00000000")

        Return rtnVal
    End Function

    ''' <summary>
    ''' Delegates to otherChartSeek with a record ID starting at zero and the flag True. Only the
    ''' returned string reaches the caller.
    ''' </summary>
    Private Function neoChartSeek(ByVal neoChart As String) As String
        Dim rtnVal As String = ""
        Dim Chart As String = neoChart
        Dim nRecordID As Long = 0
        rtnVal = otherChartSeek(Chart, nRecordID, True)
        Return rtnVal
    End Function

    ''' <summary>
    ''' Pads the chart to ten digits ("123" becomes "0000000123") to match cham_id, then joins the
    ''' two resident-number halves of the first matching row. It returns "" when no row matches or
    ''' when any exception is raised.
    ''' </summary>
    Private Function neoJuminSeek(ByVal msCon As SqlConnection, ByVal neoChart As String) As String
        Dim rtnVal As String = ""
        Dim hpch As String = "" '환자차트번호
        Dim SqlStr As String = ""
        Dim SqlDt As DataTable

        hpch = Format(Val(neoChart), "0000000000")
        Try
            SqlStr = " SELECT cham_simsa_jumin1, cham_simsa_jumin2 FROM e_basecode..hp_cham "
            SqlStr = SqlStr & " WHERE cham_id = '" & hpch & "' "

            SqlDt = MSSQL_SELECT(msCon, SqlStr, "")
            If SqlDt.Rows.Count < 1 Then
                rtnVal = ""
                Exit Try
            End If

            rtnVal = Trim(SqlDt.Rows(0).Item("cham_simsa_jumin1") & "") & Trim(SqlDt.Rows(0).Item("cham_simsa_jumin2") & "")
            SqlDt = Nothing

        Catch ex As Exception
            rtnVal = ""
        End Try

        Return rtnVal
    End Function

    ''' <summary>
    ''' Converts each source patient row into a wj record and its insurance rows into bh records.
    ''' Rows whose chart is not numeric are skipped but still advance the progress bar.
    ''' </summary>
    Private Sub injukConv(ByVal msCon As SqlConnection)
        Dim SqlDt As DataTable
        Dim SbSql As String
        Dim myDt As DataTable
        Dim myStr As String
        Dim WjREC As New clsCalculateStructure.wjRecord
        Dim BhREC As New clsCalculateStructure.bhRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Makes sure every destination table exists before any insert in the loop.
        Call TableExist(myCon, "", WSREC.DBDir, "wj", True)
        Call TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "sw", True)
        Call TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        Call injukTableCreate()

        SbSql = " SELECT * FROM tb_인적사항 "
        SbSql = SbSql & " ORDER BY 챠트번호 ASC "
        SqlDt = MSSQL_SELECT(msCon, SbSql, "")
        If SqlDt.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information, "가 나 전 산 (주)")
            SqlDt = Nothing
            Exit Sub
        End If
        Dim Cnt As Integer = SqlDt.Rows.Count
        Dim inRow As Integer = 0
        Dim brainChart As String = ""
        Dim hpChart As String = ""
        For Each SqlRow As DataRow In SqlDt.Rows
            ' Lets the form repaint and the progress labels update during a long conversion.
            Application.DoEvents()
            inRow = inRow + 1
            brainChart = Trim(SqlRow.Item("챠트번호") & "")
            '알파벳문자가 포함되어 있으면 skip
            If IsNumeric(brainChart) = False Then GoTo SKIP_JUMIN
            hpChart = neoChartMake(brainChart)
            WjREC.Initialize()
            WjREC.Auto = 0
            WjREC.Chart = hpChart
            WjREC.Suname = GetStr(Trim(SqlRow.Item("수진자명") & ""), 0)
            WjREC.cSuname = WjREC.Suname
            ' When testJuminSeek finds nothing, the 정보번호 column padded with six zeros serves as
            ' the resident number.
            WjREC.Jumin = testJuminSeek(brainChart)
            If Trim(WjREC.Jumin) = "" Then
                WjREC.Jumin = Trim(SqlRow.Item("정보번호") & "") & "000000"
            End If
            WjREC.Tel = Trim(SqlRow.Item("전화번호") & "")
            WjREC.Post = Replace(Trim(SqlRow.Item("우편번호") & ""), "-", "")
            WjREC.Bunji = Trim(GetStr(Trim(SqlRow.Item("주소1") & ""), 0) & " " & GetStr(Trim(SqlRow.Item("주소2") & ""), 0))
            WjREC.Gongje = ""
            ' Dates are stored as yyyyMMdd. A missing first-visit date defaults to 19950101, and a
            ' missing last-visit date copies the first-visit date.
            If IsDate(SqlRow.Item("처음내원일자")) Then
                WjREC.Fymd = Format(CDate(SqlRow.Item("처음내원일자")), "yyyyMMdd")
            Else
                WjREC.Fymd = "19950101"
            End If
            If IsDate(SqlRow.Item("마지막내원일자")) Then
                WjREC.Lymd = Format(CDate(SqlRow.Item("마지막내원일자")), "yyyyMMdd")
            Else
                WjREC.Lymd = WjREC.Fymd
            End If
            WjREC.Chamgo = ""
            WjREC.Rtf = ""

            WjREC.Jinchal = Trim(SqlRow.Item("진료지원코드") & "")
            ' A blank support code defaults to "01".
            If Trim(WjREC.Jinchal) = "" Then WjREC.Jinchal = "01"

            WjREC.Kwamok = "23"
            WjREC.Xray = ""
            WjREC.ibDC = "000"
            WjREC.weDC = "000"
            WjREC.Mansung = "1"
            WjREC.USERNAME = ""
            WjREC.hpTel = Trim(SqlRow.Item("이동전화") & "")
            WjREC.Email = Trim(SqlRow.Item("이메일") & "")
            WjREC.Hanbang = ""
            WjREC.Etc1 = ""
            WjREC.Etc2 = ""
            WjREC.Etc3 = ""
            WjREC.Um = ""
            WjREC.Black = ""
            WjREC.Memo = ""
            WjREC.Wekuk = ""
            WjREC.birthDay = ""

            WjREC.Etc4 = ""
            WjREC.Etc5 = ""
            WjREC.Etc6 = ""
            WjREC.Etc7 = ""
            WjREC.Etc8 = ""
            WjREC.ptSeq = 0
            WjREC.Juso = WjREC.Bunji
            WjREC.Etc9 = ""
            WjREC.Etc10 = ""
            WjREC.Etc11 = ""
            WjREC.Etc12 = ""
            WjREC.Etc13 = ""
            WjREC.Etc14 = ""
            WjREC.Etc15 = ""
            WjREC.encType = WSREC.Setup237
            WjREC.Sex = ""
            WjREC.bigupChk = ""
            WjREC.Marry = ""
            WjREC.motherJumin = ""
            WjREC.motherName = ""
            WjREC.Pregnant = "0"

            ' Juso was copied from Bunji above, so both now hold the same address text, passed
            ' through GetStr again.
            WjREC.Juso = GetStr(WjREC.Juso, 0)
            WjREC.Bunji = GetStr(WjREC.Bunji, 0)

            ' Birthday comes from the 생일 column when it is a date and is otherwise derived from
            ' the resident number. Sex is always derived from the resident number.
            If IsDate(SqlRow.Item("생일")) Then
                WjREC.birthDay = Format(CDate(SqlRow.Item("생일")), "yyyyMMdd")
            Else
                WjREC.birthDay = birthDaySeek(WjREC.Jumin)
            End If
            WjREC.Sex = sexSeek(WjREC.Jumin)
            ' Xray keeps the original, unpadded chart text alongside the eight-digit Chart.
            WjREC.Xray = modCommon.SqlStr(brainChart, 0)

            WjREC.Chamgo = GetStr(Trim(SqlRow.Item("비고사항") & ""), 0)
            WjREC.Memo = GetStr(Trim(SqlRow.Item("인적메모") & ""), 0)

            motherForm.lblInfoSub.Text = "인적사항변환(" & inRow & "/" & Cnt & ") => 차트번호:" & WjREC.Chart & "  수진자명:" & WjREC.Suname

            ' The wj key is looked up before the insert. If that gives 0, it is read again after
            ' wjTableInsert so the bh rows below carry the key of the row just written.
            WjREC.Auto = wjAutoSeek(WjREC.Chart)
            Call wjTableInsert(WjREC)
            If WjREC.Auto = 0 Then WjREC.Auto = wjAutoSeek(WjREC.Chart)

            myStr = " SELECT * FROM tb_인적사항_보험 "
            ' Single quotes in the chart are doubled for the SQL Server literal.
            myStr = myStr & " WHERE 챠트번호 = '" & Replace(brainChart, "'", "''") & "' "
            myDt = MSSQL_SELECT(msCon, myStr, "")
            If myDt.Rows.Count < 1 Then
                myDt = Nothing
                GoTo SKIP_JUMIN
            End If

            For Each myRow As DataRow In myDt.Rows
                BhREC.Initialize()
                BhREC.Auto = 0
                BhREC.wjAuto = WjREC.Auto
                BhREC.Chart = WjREC.Chart
                If IsDate(myRow.Item("적용일자")) Then
                    BhREC.Chymd = Format(CDate(myRow.Item("적용일자")), "yyyyMMdd")
                Else
                    BhREC.Chymd = WjREC.Fymd
                End If
                BhREC.Jongbl = Trim(myRow.Item("보호종별") & "")
                ' Types "1", "2", "4" and "9" are kept as they are, "6" and "8" both become "7",
                ' and any other value is cleared.
                Select Case Trim(BhREC.Jongbl)
                    Case "1", "2", "4", "9" '2020.07.16 "1":의료수급증 "2":차상위증 "4":건강장애인 "9":국가유공자증
                    Case "6", "8"
                        BhREC.Jongbl = "7" '2021.07.27 6:장애인증세대주, 8:장애인증세대원
                    Case Else
                        BhREC.Jongbl = ""
                End Select

                BhREC.saupKiho = GetStr(Trim(myRow.Item("사업장기호") & ""), 0)
                BhREC.Piboname = GetStr(Trim(myRow.Item("가입자명") & ""), 0)
                If Trim(BhREC.Piboname) = "" Then BhREC.Piboname = WjREC.Suname
                BhREC.Pibojumin = ""
                BhREC.Jungno = Trim(myRow.Item("보험증번호") & "")
                ' A blank insured name was already replaced by the patient name, so it compares
                ' equal and gives relationship "1". Any other differing name gives "5".
                If Trim(WjREC.Suname) = Trim(BhREC.Piboname) Then
                    BhREC.Kwange = "1"
                Else
                    BhREC.Kwange = "5"
                End If
                ' saupKiho is passed ByRef, so for categories "6", "7", "0" and unknown ones it is
                ' replaced by the mapped code.
                BhREC.Yuhyung = neoYuhyungSeek(Trim(myRow.Item("보험구분") & ""), BhREC.saupKiho)
                ' For type "05", a card number of "0" is treated as no card number.
                If Trim(BhREC.Yuhyung) = "05" And Trim(BhREC.Jungno) = "0" Then BhREC.Jungno = ""
                BhREC.Upchemyung = ""
                BhREC.Sungkiho = ""
                BhREC.Sagoymd = ""
                BhREC.Okymd = ""
                BhREC.USERNAME = ""
                BhREC.acceptNO = Trim(myRow.Item("사고접수번호") & "")
                BhREC.vouchNO = Trim(myRow.Item("지급보증번호") & "")
                BhREC.Etc1 = ""
                BhREC.Etc2 = ""
                BhREC.Etc3 = ""
                BhREC.Etc4 = ""
                BhREC.Etc5 = ""
                BhREC.encType = WSREC.Setup237

                ' The existing bh key is sought by chart, effective date and insurance type before
                ' the insert, so a repeat run targets the same record.
                BhREC.Auto = bhAutoSeek(BhREC.Chart, BhREC.Chymd, BhREC.Yuhyung)
                Call bhTableInsert(BhREC)
                BhREC = Nothing
            Next
            myDt = Nothing
            WjREC = Nothing
SKIP_JUMIN:
            With motherForm
                ' Progress uses the 1-based row counter, e.g. row 50 of 200 shows 25%.
                .barSub.Value = CLng((inRow / Cnt) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next

        SqlDt = Nothing

        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "가 나 전 산 (주)")
    End Sub

    ''' <summary>
    ''' Reads setup values "001" and "005" for the business code and writes one consent row with
    ''' REPLACE INTO. The resident number is encrypted through Encryptsql, the username stays blank,
    ''' the sign stays NULL, and the entry time comes from the server clock as yyyyMMddHHmmss.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String, ByVal Ymd As String, ByVal Suname As String, ByVal Relationship As String)
        Dim yoyangkiho As String = ServerSetupRead(Saup, "001")
        Dim hospital As String = ServerSetupRead(Saup, "005")

        Dim SqlStr As String
        SqlStr = " REPLACE INTO piinformation "
        SqlStr = SqlStr & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        SqlStr = SqlStr & " VALUES ( "
        SqlStr = SqlStr & " '" & MySqlHelper.EscapeString(Saup & "") & "', '" & MySqlHelper.EscapeString(yoyangkiho & "") & "', " & Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString(Ymd & "") & "', '" & MySqlHelper.EscapeString(Suname & "") & "', '" & MySqlHelper.EscapeString(Relationship & "") & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        SqlStr = SqlStr & " NULL, '" & MySqlHelper.EscapeString(hospital & "") & "', '', '', '', '', '' ) "

        Call My_EXECUTE(myCon, SqlStr, WSREC.DBDir)
    End Sub

End Class
