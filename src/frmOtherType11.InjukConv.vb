' Converts patient records from another program into this one. injukFileUpload loads an Excel
' sheet of customer numbers, social IDs and names, and hands each usable row to
' otherChartTableInsert. injukConv reads every cust_info row through a SqlClient connection and
' turns each numeric customer number into a wj record. For each wj record, bhConv reads that
' customer's insr_info rows and stores them as bh records. The kcom helpers build chart numbers,
' types and birthdays, piInformationAdd writes one piinformation row to the MySQL side, and
' progress goes to motherForm's bar and labels.
Imports pelnodexModCommon
Imports MySql.Data.MySqlClient

Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Column 0 is the customer number, column 1 the social ID and column 2 the name. Hyphens are
    ''' stripped from the first two. Rows run from 1 to the last row holding data, so row 0 is never
    ''' read.
    ''' </summary>
    Private Sub injukFileUpload()
        Dim tmpFileName As String = ""
        Dim tmpCnt As Integer = 0
        Dim sbCnt As Integer = 0
        Dim ii As Integer = 0
        Dim tmpSocial As String = ""
        Dim tmpAlmCustName As String = ""
        Dim tmpAlmCustNO As String = ""

        ' Clears the shared progress bar and both labels on motherForm so the upload starts from
        ' zero.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        With fdlgConv
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                tmpFileName = .FileName()
            End If
        End With

        ' A cancelled dialog leaves tmpFileName blank, so this existence test is what stops the
        ' import when no file was picked.
        If System.IO.File.Exists(tmpFileName) = False Then
            pelnodexModCommon.modCommon.Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        sprExcel.OpenExcel(tmpFileName)

        ' Runs once before any row is read, so it comes ahead of every otherChartTableInsert call.
        Call injukTableCreate()

        tmpCnt = 0

        With sprExcel.Sheets(0)
            sbCnt = .GetLastNonEmptyRow(FarPoint.Win.Spread.NonEmptyItemFlag.Data)

            For ii = 1 To sbCnt
                ' Counts every row, skipped ones too, so the bar tracks the row position rather
                ' than the number of rows inserted.
                tmpCnt = tmpCnt + 1
                tmpAlmCustNO = Replace(.Cells(ii, 0).Text, "-", "")
                If Trim(tmpAlmCustNO) = "" Then
                    Continue For
                End If

                tmpAlmCustName = Trim(.Cells(ii, 2).Text)
                tmpSocial = Replace(.Cells(ii, 1).Text, "-", "")

                If Trim(tmpSocial) = "" Then
                    Continue For
                End If

                ' A numeric number loses its leading zeros through Val: "000123" becomes 123 and
                ' is stored back as the string "123". Non-numeric numbers pass through unchanged.
                If IsNumeric(tmpAlmCustNO) Then
                    tmpAlmCustNO = Val(tmpAlmCustNO)
                End If

                Call otherChartTableInsert(tmpAlmCustNO, tmpAlmCustName, tmpSocial)

                With motherForm
                    ' Dividing by sbCnt + 1 keeps the bar below 100 inside the loop. With 9 data
                    ' rows, the last row shows 9 / 10 * 100 = 90 %.
                    .barSub.Value = CLng((tmpCnt / (sbCnt + 1)) * 100)
                    .barSub.Text = .barSub.Value & " %"
                End With
            Next
        End With

        ' Shown even when every row was skipped for a blank number or social ID.
        MsgBox("인적사항파일 업로드가 완료되었습니다.!!", MsgBoxStyle.Information, "melnono (주)")

    End Sub

    ''' <summary>
    ''' A numeric value is left-padded to at least eight digits, so "123" becomes "00000123". Longer
    ''' numbers keep all their digits, and non-numeric values are returned as they are.
    ''' </summary>
    Private Function almChartMake(ByVal custNO As String) As String
        Dim returnStr As String

        If IsNumeric(custNO) = True Then
            returnStr = Format(Val(custNO), "00000000")
        Else
            returnStr = custNO
        End If

        almChartMake = returnStr
    End Function

    ''' <summary>
    ''' The treatment database (kcomdb1) names a patient by two numbers: chartno1 gives the first
    ''' two digits and chartno2 the last six, so 11 and 900001 give "11900001", the chart that
    ''' almChartMake makes of cust_no 11900001.
    ''' </summary>
    Private Function kcomChartMake(ByVal kChart1 As Integer, ByVal kChart2 As Integer) As String
        ' Format pads without cutting, so a first part above 99, such as 123, adds a third leading
        ' digit and gives a nine-digit chart.
        kcomChartMake = almChartMake(Format(kChart1, "00") & Format(kChart2, "000000"))
    End Function

    ''' <summary>
    ''' Insurance type of the treatment database (insurangb, ip_gubun): 0, 1, 9 and blank are "04",
    ''' 2 and 3 are "05" (Jongbl 1 and 2), 7 is "07", 8 is "08", anything else "06". Only some
    ''' codes set the ByRef outputs.
    ''' </summary>
    Private Function kcomYuhyungSeek(ByVal kcomYuhyung As String, Optional ByRef saupKiho As String = "",
                                     Optional ByRef Jongbl As String = "", Optional ByRef Jungno As String = "") As String
        Select Case Trim(kcomYuhyung)
            ' Codes 04, 07 and 08 leave all three ByRef outputs untouched, so the caller's values
            ' stay. Case Else sets saupKiho to "1" and clears Jungno.
            Case "0", "1", "9", ""
                kcomYuhyungSeek = "04"
            Case "2", "3"
                kcomYuhyungSeek = "05"
                Jongbl = IIf(Trim(kcomYuhyung) = "2", "1", "2")
                Jungno = ""
            Case "7"
                kcomYuhyungSeek = "07"
            Case "8"
                kcomYuhyungSeek = "08"
            Case Else
                kcomYuhyungSeek = "06"
                saupKiho = "1"
                Jungno = ""
        End Select
    End Function

    ''' <summary>
    ''' The century comes from the 7th character: 3, 4, 7 or 8 give "20", 0 or 9 give "18", and
    ''' anything else "19". That prefix goes before the first six characters. A hyphenated ID has
    ''' "-" in position 7 and so falls to "19". Only a blank ID returns blank.
    ''' </summary>
    Private Function kcomBirthdaySeek(ByVal socialID As String) As String
        Dim returnStr As String

        If Trim(socialID) = "" Then
            returnStr = ""
        Else
            Select Case Mid(socialID, 7, 1)
                Case "3", "4", "7", "8"
                    returnStr = "20" & Strings.Left(socialID, 6)
                Case "0", "9"
                    returnStr = "18" & Strings.Left(socialID, 6)
                Case Else
                    returnStr = "19" & Strings.Left(socialID, 6)
            End Select
        End If

        kcomBirthdaySeek = returnStr
    End Function

    ''' <summary>
    ''' Reads all of cust_info, builds one wj record per row whose chart number is numeric, inserts
    ''' it, then converts that customer's insurance rows through bhConv.
    ''' </summary>
    Private Sub injukConv(ByVal msCon As SqlClient.SqlConnection)
        Dim dt As DataTable
        Dim tmpQuery As String
        Dim wjrec As pelnodexCalculateStructure.clsCalculateStructure.wjRecord
        wjrec = New pelnodexCalculateStructure.clsCalculateStructure.wjRecord

        Dim myCustNO As String
        Dim myCustName As String
        Dim custNO As String
        Dim TotalCnt As Integer
        Dim ii As Integer

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "wj", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "bh", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "sw", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        tmpQuery = " Select * FROM cust_info "
        tmpQuery = tmpQuery & " ORDER BY cust_no ASC "
        dt = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, tmpQuery, "")
        If dt.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information, "melnono (주)")
            dt = Nothing
            Exit Sub
        End If

        TotalCnt = dt.Rows.Count
        ii = 0

        For Each row As DataRow In dt.Rows
            ' Lets the form repaint the label and bar between rows of a long conversion.
            Application.DoEvents()
            ii = ii + 1

            myCustNO = Trim(row("cust_no") & "")
            ' Despite its name, myCustName holds ctzn_no, the social ID. It feeds both Jumin and
            ' the birthday.
            myCustName = Trim(row("ctzn_no") & "")

            custNO = almChartMake(myCustNO)

            ' Rows whose cust_no is not numeric get no wj record and no bh records at all.
            If IsNumeric(custNO) Then
                Call wjrec.Initialize()

                wjrec.Auto = 0
                wjrec.Chart = custNO
                wjrec.Suname = modCommon.GetStr(Trim(row("name") & ""), 0)
                wjrec.cSuname = wjrec.Suname

                wjrec.birthDay = kcomBirthdaySeek(myCustName)
                wjrec.Jumin = myCustName
                wjrec.Tel = Trim(row("tel_no") & "")
                wjrec.Post = Replace(Trim(row("zip_cd") & ""), "-", "")
                wjrec.Bunji = Trim(modCommon.GetStr(Trim(row("addr2") & ""), 0))
                wjrec.Juso = Trim(modCommon.GetStr(Trim(row("addr1") & ""), 0)) & " " & wjrec.Bunji
                wjrec.Gongje = ""
                ' A blank join date falls back to a fixed default, and a blank modify date then
                ' copies the join date.
                wjrec.Fymd = Trim(row("entr_day") & "")
                If Trim(wjrec.Fymd) = "" Then
                    wjrec.Fymd = "19950101"
                End If
                wjrec.Lymd = Trim(row("mdfy_day") & "")
                If Trim(wjrec.Lymd) = "" Then
                    wjrec.Lymd = wjrec.Fymd
                End If
                wjrec.Chamgo = modCommon.GetStr(Trim(row("memo") & ""), 0)
                wjrec.Rtf = ""
                wjrec.Jinchal = "01"
                wjrec.Xray = ""
                wjrec.ibDC = "000"
                wjrec.weDC = "000"
                wjrec.Mansung = "1"
                wjrec.USERNAME = ""
                wjrec.hpTel = Trim(row("cell_phone") & "")
                wjrec.Email = Trim(row("email") & "")
                wjrec.Hanbang = ""
                wjrec.Etc1 = ""
                wjrec.Etc2 = ""
                wjrec.Etc3 = ""
                wjrec.Um = ""
                wjrec.Black = ""
                wjrec.Memo = modCommon.GetStr(Trim(row("rcpt_memo") & ""), 0)
                wjrec.Wekuk = ""
                wjrec.Etc4 = ""
                wjrec.Etc5 = ""
                wjrec.Etc6 = ""
                wjrec.Etc7 = ""
                wjrec.Etc8 = ""
                wjrec.ptSeq = 0
                wjrec.Etc9 = ""
                wjrec.Etc10 = ""
                wjrec.Etc11 = ""
                wjrec.Etc12 = ""
                wjrec.Etc13 = ""
                wjrec.Etc14 = ""
                wjrec.Etc15 = ""
                wjrec.encType = WSREC.Setup237

                wjrec.Sex = "" '여성출산 추가 성별변환
                wjrec.bigupChk = ""
                wjrec.Marry = ""
                wjrec.motherJumin = ""
                wjrec.motherName = ""
                wjrec.Pregnant = "0"

                ' kcomBirthdaySeek returns blank only for a blank ID, so birthDaySeek is the
                ' fallback for that case.
                If Trim(wjrec.birthDay) = "" Then
                    wjrec.birthDay = birthDaySeek(wjrec.Jumin)
                End If

                ' Sex is cleared with the other fields above and then derived here from Jumin.
                wjrec.Sex = sexSeek(wjrec.Jumin) '여성출산 추가 성별변환

                wjrec.USERNAME = Trim(row("entr_user_id") & "")

                motherForm.lblInfoSub.Text = "인적사항변환(" & ii & "/" & TotalCnt & ") => 차트번호:" & wjrec.Chart & "  수진자명:" & wjrec.Suname

                ' When the lookup before the insert gives 0, it is repeated after the insert. That
                ' way bhConv receives the Auto value the chart has once its row is stored, and
                ' BH.wjAuto is copied from it.
                wjrec.Auto = wjAutoSeek(wjrec.Chart)
                Call wjTableInsert(wjrec)
                If wjrec.Auto = 0 Then
                    wjrec.Auto = wjAutoSeek(wjrec.Chart)
                End If
                ' Passes the raw cust_no, not the padded chart, because insr_info is filtered on
                ' the source cust_no.
                Call bhConv(msCon, wjrec, myCustNO)
            End If

            wjrec = Nothing
            With motherForm
                ' Unlike the Excel upload, this divides by TotalCnt, so the last row shows 100 %.
                .barSub.Value = CLng((ii / TotalCnt) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next

        dt = Nothing

        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "melnono (주)")
    End Sub

    ''' <summary>
    ''' Builds one bh record per insr_info row of the given customer, keyed to the wj record through
    ''' wjR.Auto and wjR.Chart. A customer with no rows returns at once.
    ''' </summary>
    Private Sub bhConv(ByVal msCon As SqlClient.SqlConnection, ByVal wjR As pelnodexCalculateStructure.clsCalculateStructure.wjRecord, ByVal custNO As String)
        Dim BH As pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        BH = New pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        Dim dt As DataTable
        Dim tmpQuery As String

        Dim aKind As String
        Dim aKindType As String

        Dim gamIpDt As String
        Dim acceptDt As String

        tmpQuery = " SELECT * FROM insr_info "
        ' Doubling apostrophes keeps a cust_no containing a quote inside the string literal.
        tmpQuery = tmpQuery & " WHERE cust_no = '" & Replace(custNO, "'", "''") & "' "

        dt = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, tmpQuery, "")

        If dt.Rows.Count < 1 Then
            dt.Dispose()
            dt = Nothing
            Exit Sub
        End If

        For Each row As DataRow In dt.Rows
            aKind = Trim(row("insr_kind") & "")
            aKindType = Trim(row("insr_kind_type") & "")
            gamIpDt = Trim(row("acqr_day") & "")
            acceptDt = Trim(row("accd_day") & "")

            Call BH.Initialize()

            BH.Auto = 0
            BH.wjAuto = wjR.Auto
            BH.Chart = wjR.Chart
            BH.Yuhyung = welvavikYuhyungSeek(aKind, aKindType, BH.Jongbl)

            ' For type "07" the date comes from accd_day, otherwise from acqr_day. If that is
            ' blank, entr_day is used.
            BH.Chymd = If(Trim(BH.Yuhyung) = "07", acceptDt, gamIpDt)
            If Trim(BH.Chymd) = "" Then
                BH.Chymd = Trim(row("entr_day") & "")
            End If

            BH.Pibojumin = Trim(row("insrd_ctzn_no") & "")

            BH.Piboname = modCommon.GetStr(Trim(row("insrd_name") & ""), 0)
            If Trim(BH.Piboname) = "" Then
                BH.Piboname = wjR.Suname
            End If

            ' Type "07" takes saupKiho from unon_no, every other type from car_insr_kind.
            BH.saupKiho = If(Trim(BH.Yuhyung) = "07", modCommon.GetStr(Trim(row("unon_no") & ""), 0), modCommon.GetStr(Trim(row("car_insr_kind") & ""), 0))
            ' Val turns "02" into 2. A blank or non-numeric relation gives 0, which is then
            ' replaced by "5".
            BH.Kwange = Val(Trim(row("insrd_rlt") & ""))
            If Trim(BH.Kwange) = "0" Then
                BH.Kwange = "5"
            End If

            BH.Jungno = Trim(row("insr_certi_no") & "")
            ' For type "05", a certificate number of exactly "0" is treated as none.
            If Trim(BH.Yuhyung) = "05" And Trim(BH.Jungno) = "0" Then
                BH.Jungno = ""
            End If

            ' The date is reformatted as digits with dashes and checked with IsDate. A month part
            ' of 13 fails, as does any value not exactly eight characters long, and both get the
            ' fixed default.
            If IsDate(Format(Val(BH.Chymd), "0000-00-00")) = False Or Len(BH.Chymd) <> 8 Then BH.Chymd = "20010101"

            BH.Upchemyung = ""
            BH.Sungkiho = ""
            BH.Sagoymd = ""
            BH.Okymd = ""

            BH.USERNAME = ""

            ' Accident and guarantee numbers are kept only for type "07".
            If Trim(BH.Yuhyung) = "07" Then
                BH.acceptNO = Trim(row("accd_no") & "")
                BH.vouchNO = Trim(row("guarantee_no") & "")
            End If

            BH.Etc1 = ""
            BH.Etc2 = ""
            BH.Etc3 = ""
            BH.Etc4 = ""
            BH.Etc5 = ""
            BH.encType = WSREC.Setup237

            BH.USERNAME = Trim(row("entr_user_id") & "")

            ' Looks up an existing Auto by chart, date and type before the insert.
            BH.Auto = bhAutoSeek(BH.Chart, BH.Chymd, BH.Yuhyung)
            Call bhTableInsert(BH)
            BH = Nothing
        Next

        dt.Dispose()
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Looks up two server setup values for Saup: code "001" fills pi_yoyangkiho and code "005"
    ''' fills pi_hospital. It then writes one row with REPLACE INTO, so a row with the same key is
    ''' replaced rather than duplicated.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String, ByVal Ymd As String, ByVal Suname As String, ByVal Relationship As String)
        Dim mQuery As String
        Dim yoyangKiho As String
        Dim hospKiho As String

        yoyangKiho = pelnodexModCommon.modCommon.ServerSetupRead(Saup, "001")
        hospKiho = pelnodexModCommon.modCommon.ServerSetupRead(Saup, "005")

        mQuery = " REPLACE INTO piinformation "
        mQuery = mQuery & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        mQuery = mQuery & " VALUES ( "
        ' Jumin is concatenated without quotes, so whatever Encryptsql returns goes into the
        ' statement as a SQL expression. The other texts are escaped, and & "" turns Nothing into
        ' an empty string. pi_indate is the server's current time as fourteen digits.
        mQuery = mQuery & " '" & MySqlHelper.EscapeString(Saup & "") & "', '" & MySqlHelper.EscapeString(yoyangKiho & "") & "', " & pelnodexModCommon.modCommon.Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString(Ymd & "") & "', '" & MySqlHelper.EscapeString(Suname & "") & "', '" & MySqlHelper.EscapeString(Relationship & "") & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        mQuery = mQuery & " NULL, '" & MySqlHelper.EscapeString(hospKiho & "") & "', '', '', '', '', '' ) "
        ' Runs on modCommon.myCon, the MySQL connection, not on the SqlClient connection the
        ' conversion reads from.
        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, mQuery, WSREC.DBDir)
    End Sub
End Class
