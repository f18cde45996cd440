Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports System.IO
Imports pelnodexVarSetup
Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Prompts for a spreadsheet and copies its rows into the other-chart table through
    ''' injukTableCreate and otherChartTableInsert. Row 0 is never read, so the sheet is expected to
    ''' carry a header there. Column 0 is the chart, column 1 is the resident number and column 2 is
    ''' the name. The progress bar on motherForm is reset first so that a previous run's values do
    ''' not linger.
    ''' </summary>
    Private Sub injukFileUpload()
        Dim FileName As String = ""
        Dim runCount As Integer = 0
        Dim execCount As Integer = 0
        Dim i As Integer = 0
        Dim Chart As String = ""
        Dim Suname As String = ""
        Dim Jumin As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        With fdlgConv
            .FileName = ""
            .ShowDialog()
            FileName = .FileName
        End With

        ' A cancelled dialog leaves FileName empty, which File.Exists rejects, so cancelling ends
        ' here with the warning message.
        If File.Exists(FileName) = False Then
            Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        sprExcel.OpenExcel(FileName)
        injukTableCreate()
        runCount = 0
        With sprExcel.Sheets(0)
            ' The loop runs up to this last row index. Rows that hold no data at or below it are
            ' skipped by the blank checks further down.
            runCount = .GetLastNonEmptyRow(NonEmptyItemFlag.Data)

            For i = 1 To runCount
                ' The counter advances before the skip checks, so skipped rows still move the
                ' progress bar.
                execCount += 1
                Chart = Replace(.Cells(i, 0).Text, "-", "")
                If Trim(Chart) = "" Then Continue For
                Suname = Trim(.Cells(i, 2).Text)
                Jumin = Replace(.Cells(i, 1).Text, "-", "")
                If Trim(Jumin) = "" Then Continue For
                ' A numeric chart loses its leading zeros through Val. For example, "00-123"
                ' becomes "00123" after the dash is removed, and then "123".
                If IsNumeric(Chart) = True Then Chart = Val(Chart)
                otherChartTableInsert(Chart, Suname, Jumin)
                With motherForm.barSub
                    ' Dividing by runCount + 1 keeps the bar just below 100 on the last row. For
                    ' example, with runCount 9 the last row gives 9 / 10 * 100 = 90.
                    .Value = CLng(execCount / (runCount + 1) * 100)
                    .Text = .Value & " %"
                End With
            Next i
        End With

        MsgBox("인적사항파일 업로드가 완료되었습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 온 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Removes dashes, takes the leading numeric part with Val and pads it to eight digits. For
    ''' example, "12-34" gives "00001234" and "12A" gives "00000012". A value with no leading digits
    ''' gives "00000000".
    ''' </summary>
    Private Function muChartMake(muChart As String) As String
        Return Format(Val(Replace(muChart, "-", "")), "00000000")
    End Function

    ''' <summary>
    ''' Returns True when at least one bh row has this chart. The chart is placed in the WHERE
    ''' clause without quotes, so the database compares it as a literal in that form.
    ''' </summary>
    Private Function bhSeek(Chart As String) As Boolean
        Dim Query As String = " SELECT * FROM bh "
        Query = Query & " WHERE bh_chart = " & Chart & " "
        Dim dt As DataTable = My_SELECT(myCon, Query, WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            bhSeek = False
        Else
            bhSeek = True
        End If
        dt.Dispose()
    End Function

    ''' <summary>
    ''' Converts each row of the source table tb_인적사항 into a wj record. It then creates the matching
    ''' bh rows through bhBohumConv. If bhBohumConv finds nothing and the chart has no bh row yet,
    ''' it creates one default bh row.
    ''' </summary>
    Private Sub injukConv(msCon As SqlConnection)
        Dim DT As DataTable
        Dim sQuery As String
        Dim wjR As New wjRecord
        Dim ReturnBohumChk As Boolean = False
        Dim Chart As String
        Dim muChart As String

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' The seven target tables are checked in the MySQL database before any insert is
        ' attempted.
        TableExist(myCon, "", WSREC.DBDir, "wj", True)
        TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bh", True)
        TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        TableExist(myCon, "", WSREC.DBDir, "sw", True)
        TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        sQuery = " SELECT * FROM tb_인적사항 "
        sQuery = sQuery & " ORDER BY 챠트번호 ASC "

        DT = MSSQL_SELECT(msCon, sQuery, "")
        If DT.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 온 시 스 템 (주)")
            DT = Nothing
            Exit Sub
        End If
        Dim runCount As Integer = DT.Rows.Count
        Dim execCount As Integer = 0

        For Each DR As DataRow In DT.Rows
            ' Lets the form repaint and update the progress labels during a long conversion.
            Application.DoEvents()
            execCount += 1
            Chart = Trim(DR("챠트번호") & "")
            ' The padded form becomes the chart stored in wj and bh. The raw Chart is kept for the
            ' lookup in bhBohumConv, because tb_인적조합 is keyed by the source chart number.
            muChart = muChartMake(Chart)
            If IsNumeric(muChart) = True Then
                wjR.Initialize()
                wjR.Auto = 0
                wjR.Chart = muChart
                wjR.Suname = GetStr(Trim(DR("수진자명") & ""), 0)
                wjR.cSuname = wjR.Suname
                wjR.Jumin = Replace(Replace(Trim(DR("주민등록번호") & ""), "-", ""), "_", "")
                wjR.birthDay = birthDaySeek(wjR.Jumin)
                wjR.Tel = SqlStr(Trim(DR("전화번호") & ""), 0)
                wjR.Post = Replace(Trim(DR("우편번호") & ""), "-", "")
                wjR.Bunji = Trim(GetStr(Trim(DR("주소2") & ""), 0))
                wjR.Juso = Trim(GetStr(Trim(DR("주소1") & ""), 0)) & " " & wjR.Bunji
                wjR.Gongje = ""
                wjR.Fymd = Replace(Trim(DR("처음내원일") & ""), "-", "")
                ' An empty first-visit date falls back to 19950101. An empty last-visit date then
                ' falls back to the first-visit date, so both fields are always filled.
                If Trim(wjR.Fymd) = "" Then wjR.Fymd = "19950101"
                wjR.Lymd = Replace(Trim(DR("마지막내원일") & ""), "-", "")
                If Trim(wjR.Lymd) = "" Then wjR.Lymd = wjR.Fymd
                wjR.Chamgo = GetStr(Trim(DR("인적메모") & ""), 0)
                wjR.Rtf = ""
                wjR.Jinchal = "01"
                ' The source chart number, before padding, is kept in Xray.
                wjR.Xray = Chart
                wjR.ibDC = "000"
                wjR.weDC = "000"
                wjR.Mansung = "1"
                wjR.USERNAME = ""
                wjR.hpTel = SqlStr(Trim(DR("이동전화") & ""), 0)
                wjR.Email = SqlStr(Trim(DR("이메일") & ""), 0)
                wjR.Hanbang = ""
                wjR.Etc1 = ""
                wjR.Etc2 = ""
                wjR.Etc3 = ""
                wjR.Um = ""
                wjR.Black = ""
                wjR.Memo = GetStr(Trim(DR("비고") & ""), 0)
                wjR.Wekuk = ""
                wjR.Etc4 = ""
                wjR.Etc5 = ""
                wjR.Etc6 = ""
                wjR.Etc7 = ""
                wjR.Etc8 = ""
                wjR.ptSeq = 0
                wjR.Etc9 = ""
                wjR.Etc10 = ""
                wjR.Etc11 = ""
                wjR.Etc12 = ""
                wjR.Etc13 = ""
                wjR.Etc14 = ""
                wjR.Etc15 = ""
                wjR.encType = WSREC.Setup237
                wjR.Sex = ""
                wjR.bigupChk = ""
                wjR.Marry = ""
                wjR.motherJumin = ""
                wjR.motherName = ""
                wjR.Pregnant = "0"
                If Trim(wjR.birthDay) = "" Then
                    wjR.birthDay = birthDaySeek(wjR.Jumin)
                End If
                wjR.Sex = sexSeek(wjR.Jumin)
                motherForm.lblInfoSub.Text = "인적사항변환(" & execCount & "/" & runCount & ") => 차트번호:" & wjR.Chart & "  수진자명:" & wjR.Suname

                ' Looks up any existing auto key for this chart before the insert. If it is 0, the
                ' key is read again after wjTableInsert so that the bh rows below can point to the
                ' wj row.
                wjR.Auto = wjAutoSeek(wjR.Chart)
                wjTableInsert(wjR)
                If wjR.Auto = 0 Then
                    wjR.Auto = wjAutoSeek(wjR.Chart)
                End If
                ReturnBohumChk = False
                If bhBohumConv(msCon, wjR, Chart) = True Then ReturnBohumChk = True
                ' A default bh row is written only when the source has no insurance rows for the
                ' chart and bh holds nothing for it yet. This stops repeated runs from adding
                ' duplicate defaults.
                If ReturnBohumChk = False And bhSeek(wjR.Chart) = False Then
                    Dim bhR As New bhRecord
                    bhR.Initialize()
                    bhR.Auto = 0
                    bhR.wjAuto = wjR.Auto
                    bhR.Chart = wjR.Chart
                    ' The default insurance record starts on the patient's first-visit date, with
                    ' type "06", code "1" and relationship "1".
                    bhR.Chymd = wjR.Fymd
                    bhR.Pibojumin = ""
                    bhR.Piboname = wjR.Suname
                    bhR.saupKiho = "1"
                    bhR.Kwange = "1"
                    bhR.Jungno = ""
                    bhR.Jongbl = ""
                    bhR.Yuhyung = "06"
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
                    bhR.encType = WSREC.Setup237
                    bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
                    bhTableInsert(bhR)
                End If
            End If
            wjR = Nothing
            With motherForm.barSub
                ' Unlike the upload, this divides by runCount alone, so the last row reaches 100.
                .Value = CLng(execCount / runCount * 100)
                .Text = .Value & " %"
            End With
        Next
        DT = Nothing

        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 온 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Writes one bh row for each insurance row in tb_인적조합 for the source chart, in order of the
    ''' application date. It returns False only when there are no such rows and True otherwise.
    ''' Quotes in the chart are doubled before it is placed in the query.
    ''' </summary>
    Private Function bhBohumConv(msCon As SqlConnection, wjR As wjRecord, muChart As String) As Boolean
        Dim DT As DataTable
        Dim sQuery As String

        Dim bhR As New bhRecord

        sQuery = " SELECT * FROM tb_인적조합 "
        sQuery = sQuery & " WHERE 챠트번호 = '" & Replace(muChart, "'", "''") & "' "
        sQuery = sQuery & " ORDER BY 적용일자 "
        DT = MSSQL_SELECT(msCon, sQuery, "")
        If DT.Rows.Count < 1 Then
            DT.Dispose()
            DT = Nothing
            Return False
        End If

        For Each DR As DataRow In DT.Rows
            bhR.Initialize()
            bhR.Auto = 0
            bhR.wjAuto = wjR.Auto
            bhR.Chart = wjR.Chart
            bhR.Chymd = Replace(Trim(DR("적용일자") & ""), "-", "")
            ' A blank application date falls back to the patient's first-visit date.
            If Trim(bhR.Chymd) = "" Then bhR.Chymd = wjR.Fymd
            bhR.Pibojumin = Replace(Replace(Trim(DR("피주민번호") & ""), "-", ""), "_", "")
            bhR.Piboname = GetStr(Trim(DR("피보험자명") & ""), 0)
            If Trim(bhR.Piboname) = "" Then bhR.Piboname = wjR.Suname
            bhR.saupKiho = GetStr(Trim(DR("조합기호") & ""), 0)
            bhR.Kwange = Trim(DR("관계") & "")
            ' Relationship "0" in the source is stored as "5".
            If Trim(bhR.Kwange) = "0" Then bhR.Kwange = "5"
            bhR.Jungno = Trim(DR("보험증번호") & "")
            bhR.Jongbl = muJongblSeek(Trim(DR("보호종별") & ""))
            ' The type is chosen in this order: a protection class gives "05", otherwise a card
            ' number gives "04", otherwise a union code goes to jhYuhyungSeek, and otherwise the
            ' type is "06" with union code "100". The first test compares strings, so "1" passes,
            ' while "" and "0" do not.
            If Trim(bhR.Jongbl) > "0" Then
                bhR.Yuhyung = "05"
            Else
                If Trim(bhR.Jungno) <> "" Then
                    bhR.Yuhyung = "04"
                Else
                    If Trim(bhR.saupKiho) <> "" Then
                        bhR.Yuhyung = jhYuhyungSeek(bhR.saupKiho)
                    Else
                        bhR.Yuhyung = "06"
                        bhR.saupKiho = "100"
                    End If
                End If
            End If
            ' The protection class is kept only for type "05". A card number of "0" is cleared for
            ' that type.
            If Trim(bhR.Yuhyung) <> "05" Then
                bhR.Jongbl = ""
            End If
            If Trim(bhR.Yuhyung) = "05" And Trim(bhR.Jungno) = "0" Then
                bhR.Jungno = ""
            End If

            ' The date is rendered as yyyy-MM-dd and checked. For example, "20230115" gives
            ' "2023-01-15", which is valid. Anything that is not eight characters long or is not a
            ' real date, such as "2023011", is replaced with 20010101.
            If IsDate(Format(Val(bhR.Chymd), "0000-00-00")) = False Or Len(bhR.Chymd) <> 8 Then bhR.Chymd = "20010101"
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
            bhR.encType = WSREC.Setup237
            ' The auto key is looked up by chart, date and type before the insert.
            bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
            bhTableInsert(bhR)
            bhR = Nothing
        Next
        DT.Dispose()
        DT = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Writes a piinformation row for a business. The care-institution code and the hospital name
    ''' are read from that business's server settings "001" and "005". REPLACE INTO overwrites any
    ''' existing row that has the same unique key.
    ''' </summary>
    Private Sub piInformationAdd(Saup As String, Jumin As String, Ymd As String, Suname As String, Relationship As String)
        Dim Query As String
        Dim muYkiho As String = ServerSetupRead(Saup, "001")
        Dim muHospital As String = ServerSetupRead(Saup, "005")

        Query = " REPLACE INTO piinformation "
        Query = Query & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        Query = Query & " VALUES ( "
        ' The resident number passes through Encryptsql and is placed in the query without quotes.
        ' Every other text value is escaped and quoted. The insert time is stored as a
        ' 14-character value in yyyyMMddHHmmss form.
        Query = Query & " '" & MySqlHelper.EscapeString(Saup & "") & "', '" & MySqlHelper.EscapeString(muYkiho & "") & "', " & Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString(Ymd & "") & "', '" & MySqlHelper.EscapeString(Suname & "") & "', '" & MySqlHelper.EscapeString(Relationship & "") & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        Query = Query & " NULL, '" & MySqlHelper.EscapeString(muHospital & "") & "', '', '', '', '', '' ) "
        My_EXECUTE(myCon, Query, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Maps a two-character visit-type code to a one-character code after trimming. "00", "07",
    ''' "08", "09", "12" and any code not listed all map to "7".
    ''' </summary>
    Private Function muChojaeSeek(초재진구분 As String) As String
        Select Case Trim(초재진구분)
            Case "00"
                Return "7"
            Case "01", "05"
                Return "1"
            Case "02", "06"
                Return "2"
            Case "03"
                Return "3"
            Case "04"
                Return "4"
            Case "07", "08", "09", "12"
                Return "7"
            Case "10"
                Return "9"
            Case "11"
                Return "A"
            Case "13"
                Return "D"
            Case Else
                Return "7"
        End Select
    End Function

End Class
