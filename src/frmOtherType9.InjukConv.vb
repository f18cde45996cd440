' Converts patient and insurance records from external sources into the local wj and bh tables.
' injukConv reads every row of the SQL Server table dbinfor..환자정보 in 등록번호 order. For each row it
' builds a wj record, inserts it, and links a bh record to it through the wj Auto value. It uses
' epChartMake, epYuhyungSeek and jaboInfoSeek along the way. injukFileUpload takes an Excel sheet
' of chart, name and Jumin columns and passes each row to otherChartTableInsert. Progress is shown
' on motherForm's bar and labels.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.recComStructure
Imports pelnodexModCommon.modCommon
Imports System.Data.SqlClient

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Maps a source type code to a local Yuhyung code and may overwrite the ByRef saupKiho, Jongbl
    ''' or Gongsang. Arguments that a case does not set keep the caller's value. For example, "22"
    ''' returns "07" and sets saupKiho to "88", while "21" returns "07" and leaves saupKiho alone.
    ''' Unlisted codes, including blank ones, fall to Case Else, which returns "06" with saupKiho
    ''' "1".
    ''' </summary>
    Private Function epYuhyungSeek(ByVal epYuhyung As String, Optional ByRef saupKiho As String = "", Optional ByRef Jongbl As String = "", Optional ByRef Gongsang As String = "") As String

        Dim returnValue As String = ""
        Select Case Trim(epYuhyung)
            Case "11"
                returnValue = "06"
                saupKiho = "1"
            Case "13"
                returnValue = "04"
                Gongsang = "1"
            Case "21", "25"
                returnValue = "07"
            Case "22"
                returnValue = "07"
                saupKiho = "88"
            Case "33", "35", "39"
                returnValue = "04"
            Case "38"
                returnValue = "09"
            Case "41", "42", "45"
                returnValue = "08"
            Case "43", "44"
                returnValue = "08"
                saupKiho = "99"
            Case "51", "55"
                returnValue = "05"
            Case "54"
                returnValue = "05"
                Jongbl = "4"
            Case Else
                returnValue = "06"
                saupKiho = "1"
        End Select

        epYuhyungSeek = returnValue
    End Function

    ''' <summary>
    ''' Column 0 is the chart, column 1 the name and column 2 the Jumin, with hyphens removed. Rows
    ''' with a blank chart or blank Jumin are skipped.
    ''' </summary>
    Private Sub injukFileUpload()
        Dim excelFile As String = ""
        Dim injukRows As Integer = 0
        Dim injukCount As Integer = 0
        Dim injukRow As Integer = 0
        Dim injukChart As String = ""
        Dim injukName As String = ""
        Dim injukJumin As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Dim fdlgTmp As OpenFileDialog = fdlgConv

        ' If the dialog is cancelled, excelFile stays empty, so the File.Exists check below shows
        ' the message and exits.
        If fdlgTmp.ShowDialog() = DialogResult.OK Then
            excelFile = fdlgTmp.FileName
        End If

        If File.Exists(excelFile) = False Then
            Call Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        sprExcel.OpenExcel(excelFile)

        Call injukTableCreate()

        injukRows = 0

        With sprExcel.Sheets(0)
            injukRows = .GetLastNonEmptyRow(NonEmptyItemFlag.Data)

            ' The loop starts at row 1, so row 0 is never imported and is treated as a header.
            For injukRow = 1 To injukRows
                ' injukCount also counts rows that are skipped later, so the progress bar still
                ' advances on blank rows.
                injukCount = injukCount + 1
                injukChart = .Cells(injukRow, 0).Text

                If Trim(injukChart) = "" Then Continue For

                injukName = .Cells(injukRow, 1).Text
                injukJumin = Replace(.Cells(injukRow, 2).Text, "-", "")

                If Trim(injukJumin) = "" Then Continue For

                ' A numeric chart loses its leading zeros through Val, so "00123" is stored as
                ' "123". Non-numeric charts are passed on unchanged.
                If IsNumeric(injukChart) = True Then
                    injukChart = Val(injukChart)
                End If

                Call otherChartTableInsert(injukChart, injukName, injukJumin)

                With motherForm
                    ' The divisor is injukRows + 1. For example, with 9 data rows the last row
                    ' gives 9/10, which is 90%.
                    .barSub.Value = CLng((injukCount / (injukRows + 1)) * 100)
                    .barSub.Text = .barSub.Value & " %"
                End With
            Next
        End With
        MsgBox("인적사항파일 업로드가 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Returns an 8-digit, zero-padded chart number. Numeric input is padded directly, so "123"
    ''' becomes "00000123". Non-numeric input is replaced by the result of maxChartSeek("00002000")
    ''' before padding.
    ''' </summary>
    Private Function epChartMake(ByVal epChart As String) As String

        Dim returnValue As String = ""
        Dim maxChart As String

        If IsNumeric(epChart) = False Then
            maxChart = maxChartSeek("00002000")
        Else
            maxChart = epChart
        End If

        returnValue = Format(Val(maxChart), "00000000")

        epChartMake = returnValue
    End Function

    ''' <summary>
    ''' Passes the chart to otherChartSeek with numAuto starting at 0 and the flag True, and returns
    ''' only the string result.
    ''' </summary>
    Private Function epChartSeek(ByVal epChart As String) As String
        Dim strChart As String = epChart
        Dim numAuto As Long = 0

        epChartSeek = otherChartSeek(strChart, numAuto, True)
    End Function

    Private Sub injukConv(ByVal msCon As SqlConnection)

        Dim rsInjuk As DataTable
        Dim strQuery As String

        Dim wjRec As New wjRecord
        Dim bhRec As New bhRecord

        With motherForm
            .barSub.Value = 0

            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""
        End With

        ' Each target table is passed to TableExist with True before any source row is read.
        Call TableExist(myCon, "", WSREC.DBDir, "wj", True)
        Call TableExist(myCon, "", WSREC.DBDir, "wjlog", True)

        Call TableExist(myCon, "", WSREC.DBDir, "bh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bhlog", True)

        Call TableExist(myCon, "", WSREC.DBDir, "sw", True)

        Call TableExist(myCon, "", WSREC.DBDir, "piinformation", True)

        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        strQuery = " SELECT * FROM dbinfor..환자정보 "
        strQuery = strQuery & " ORDER BY 등록번호 ASC "

        rsInjuk = MSSQL_SELECT(msCon, strQuery, "")

        ' An empty source table ends the conversion at this point, so no wj or bh rows are
        ' written.
        If rsInjuk.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            rsInjuk = Nothing
            Exit Sub
        End If

        Dim nRecords As Integer = rsInjuk.Rows.Count
        Dim nCount As Integer = 0

        Dim rsData As DataRow
        Dim sChart As String
        Dim sMansung As String

        For Each rsData In rsInjuk.Rows
            Application.DoEvents()

            nCount = nCount + 1

            sChart = Trim(rsData("등록번호") & "")

            ' The 8-digit number from epChartMake becomes the local chart. The original 등록번호 in
            ' sChart is still used for the Jumin lookup, the 자보정보 lookup and the Xray field.
            sMansung = epChartMake(sChart)

            If IsNumeric(sMansung) = True Then
                wjRec.Initialize()

                wjRec.Auto = 0
                wjRec.Chart = sMansung

                wjRec.Suname = GetStr(Trim(rsData("성명") & ""), 0)
                wjRec.cSuname = wjRec.Suname
                wjRec.birthDay = ""
                If IsDate(rsData("생년월일")) = True Then
                    wjRec.birthDay = Format(CDate(rsData("생년월일")), "yyyyMMdd")
                End If

                wjRec.Jumin = otherJuminSeek(sChart)

                ' Without a Jumin, one is built from the birth date. For example, "19850312" gives
                ' "8503" followed by "0000000". If there is no birth date either, only "0000000"
                ' remains.
                If Trim(wjRec.Jumin) = "" Then
                    wjRec.Jumin = Mid(wjRec.birthDay, 3, 4) & "0000000"
                End If

                wjRec.Tel = Trim(rsData("자택전화") & "")
                wjRec.Post = Replace(Trim(rsData("우편번호") & ""), "-", "")

                wjRec.Bunji = Trim(GetStr(Trim(rsData("도로명주소") & ""), 0))
                If Trim(wjRec.Bunji) = "" Then
                    wjRec.Bunji = Trim(GetStr(Trim(rsData("주소") & ""), 0))
                End If
                wjRec.Juso = wjRec.Bunji
                wjRec.Gongje = ""

                If IsDate(rsData("최초내원일")) = True Then
                    wjRec.Fymd = Format(CDate(rsData("최초내원일")), "yyyyMMdd")
                Else
                    ' A missing first-visit date defaults to "19950101". The last-visit date and,
                    ' later, the bh Chymd fall back to this value.
                    wjRec.Fymd = "19950101"
                End If
                If IsDate(rsData("최종내원일")) = True Then
                    wjRec.Lymd = Format(CDate(rsData("최종내원일")), "yyyyMMdd")
                Else
                    wjRec.Lymd = wjRec.Fymd
                End If
                wjRec.Chamgo = ""
                wjRec.Rtf = ""

                wjRec.Jinchal = epJinchalSeek(Trim(rsData("최종진료의") & ""), wjRec.Kwamok, "")
                wjRec.Xray = ""
                wjRec.ibDC = "000"
                wjRec.weDC = "000"

                wjRec.Mansung = "1"

                wjRec.USERNAME = ""
                wjRec.hpTel = Trim(rsData("휴대전화") & "")
                wjRec.Email = Trim(rsData("이메일수신") & "")

                wjRec.Hanbang = ""
                wjRec.Etc1 = ""
                wjRec.Etc2 = ""
                wjRec.Etc3 = ""
                wjRec.Um = ""
                wjRec.Black = ""
                wjRec.Memo = ""
                wjRec.Wekuk = ""
                wjRec.Etc4 = ""
                wjRec.Etc5 = ""
                wjRec.Etc6 = ""
                wjRec.Etc7 = ""
                wjRec.Etc8 = ""
                wjRec.ptSeq = 0

                wjRec.Etc9 = ""
                wjRec.Etc10 = ""
                wjRec.Etc11 = ""
                wjRec.Etc12 = ""
                wjRec.Etc13 = ""
                wjRec.Etc14 = ""
                wjRec.Etc15 = ""

                wjRec.encType = WSREC.Setup237

                wjRec.Sex = ""

                wjRec.bigupChk = ""
                wjRec.Marry = ""
                wjRec.motherJumin = ""
                wjRec.motherName = ""
                wjRec.Pregnant = "0"

                wjRec.Juso = GetStr(wjRec.Juso, 0)
                wjRec.Bunji = GetStr(wjRec.Bunji, 0)

                ' This step runs after the Jumin fallback, so a missing birth date is derived from
                ' whichever Jumin was chosen above. Sex is always derived from that same Jumin.
                If Trim(wjRec.birthDay) = "" Then
                    wjRec.birthDay = birthDaySeek(wjRec.Jumin)
                End If

                wjRec.Sex = sexSeek(wjRec.Jumin)

                wjRec.Xray = SqlStr(sChart, 0)

                wjRec.Chamgo = GetStr(Trim(rsData("진료실공용메모") & ""), 0)
                wjRec.Memo = GetStr(Trim(rsData("메모") & ""), 0)

                With motherForm
                    .lblInfoSub.Text = "인적사항변환(" & nCount & "/" & nRecords & ") => 차트번호:" & wjRec.Chart & "  수진자명:" & wjRec.Suname
                End With

                ' Auto is looked up before the insert. When it is 0, it is looked up again after
                ' wjTableInsert so that bhRec.wjAuto gets the value of the row now stored for this
                ' chart.
                wjRec.Auto = wjAutoSeek(wjRec.Chart)
                Call wjTableInsert(wjRec)

                If wjRec.Auto = 0 Then
                    wjRec.Auto = wjAutoSeek(wjRec.Chart)
                End If

                bhRec.Initialize()

                bhRec.Auto = 0
                bhRec.wjAuto = wjRec.Auto

                bhRec.Chart = wjRec.Chart

                If IsDate(rsData("자격취득일")) = True Then
                    bhRec.Chymd = Format(CDate(rsData("자격취득일")), "yyyyMMdd")
                Else
                    bhRec.Chymd = wjRec.Fymd
                End If

                bhRec.saupKiho = GetStr(Trim(rsData("조합기호") & ""), 0)
                bhRec.Jongbl = ""
                ' bhRec.saupKiho already holds 조합기호, so epYuhyungSeek overwrites it only for the
                ' codes that set it. Jongbl is cleared first so that only code "54" fills it
                ' there.
                bhRec.Yuhyung = epYuhyungSeek(Trim(rsData("보험유형") & ""), bhRec.saupKiho, bhRec.Jongbl)

                ' For "05" with no Jongbl from the type mapping, the value comes from 대상구분 through
                ' epJongblSeek.
                If Trim(bhRec.Yuhyung) = "05" And Trim(bhRec.Jongbl) = "" Then
                    bhRec.Jongbl = epJongblSeek(Trim(rsData("대상구분") & ""))
                End If

                bhRec.Piboname = GetStr(Trim(rsData("보호자성명") & ""), 0)
                ' A blank guardian name is replaced by the patient name. That makes the comparison
                ' below yield Kwange "1". Any other name yields "5".
                If Trim(bhRec.Piboname) = "" Then
                    bhRec.Piboname = wjRec.Suname
                End If
                bhRec.Pibojumin = ""
                bhRec.Jungno = Trim(rsData("증번호") & "")
                ' Under type "05", a 증번호 of "0" is stored as blank.
                If Trim(bhRec.Yuhyung) = "05" And Trim(bhRec.Jungno) = "0" Then
                    bhRec.Jungno = ""
                End If
                If Trim(wjRec.Suname) = Trim(bhRec.Piboname) Then
                    bhRec.Kwange = "1"
                Else
                    bhRec.Kwange = "5"
                End If
                bhRec.Upchemyung = ""
                bhRec.Sungkiho = ""
                bhRec.Sagoymd = ""
                bhRec.Okymd = ""
                bhRec.USERNAME = ""
                bhRec.acceptNO = ""
                bhRec.vouchNO = ""

                ' Accept and voucher numbers are looked up only for type "07". All other types
                ' keep them blank.
                If Trim(bhRec.Yuhyung) = "07" Then
                    Call jaboInfoSeek(msCon, sChart, bhRec.acceptNO, bhRec.vouchNO)
                End If

                bhRec.Etc1 = ""
                bhRec.Etc2 = ""
                bhRec.Etc3 = ""
                bhRec.Etc4 = ""
                bhRec.Etc5 = ""
                bhRec.encType = WSREC.Setup237

                ' bhAutoSeek is keyed on chart, Chymd and Yuhyung. The result is set on the record
                ' before bhTableInsert is called.
                bhRec.Auto = bhAutoSeek(bhRec.Chart, bhRec.Chymd, bhRec.Yuhyung)
                Call bhTableInsert(bhRec)

                bhRec = Nothing
                wjRec = Nothing
            End If

            With motherForm
                ' Progress is row count over total. For example, row 3 of 4 gives 75%.
                .barSub.Value = CLng((nCount / nRecords) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next

        rsInjuk = Nothing

        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 회 사 (주)")

    End Sub

    ''' <summary>
    ''' Reads the 자보정보 rows for one 등록번호, sorted by 순번 descending. Only the first row is used, which
    ''' is the one with the highest 순번. With no rows, both ByRef outputs are set to blank.
    ''' </summary>
    Private Sub jaboInfoSeek(ByVal msCon As SqlConnection, ByVal 등록번호 As String, ByRef acceptNO As String, ByRef vouchNO As String)

        Dim rsJabo As DataTable
        Dim strQuery As String

        strQuery = " SELECT * FROM dbinfor..자보정보 "
        ' Single quotes in the number are doubled so that the literal stays intact inside the SQL
        ' string.
        strQuery = strQuery & " WHERE 등록번호 = '" & Replace(등록번호, "'", "''") & "' "
        strQuery = strQuery & " ORDER BY 순번 DESC "

        rsJabo = MSSQL_SELECT(msCon, strQuery, "")

        If rsJabo.Rows.Count < 1 Then
            acceptNO = ""
            vouchNO = ""
        Else
            acceptNO = Trim(rsJabo.Rows(0).Item("접수번호") & "")
            vouchNO = Trim(rsJabo.Rows(0).Item("지불보증번호") & "")
        End If

        rsJabo.Dispose()
        rsJabo = Nothing
    End Sub

    ''' <summary>
    ''' Writes one piinformation row. The yoyangkiho and hospital values are read from server setup
    ''' for Saup. Jumin goes through Encryptsql instead of a quoted literal, and pi_sign is NULL.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String, ByVal Ymd As String, ByVal Suname As String, ByVal Relationship As String)
        Dim strQuery As String
        Dim serverYoyangkiho As String = ServerSetupRead(Saup, "001")
        Dim serverHospital As String = ServerSetupRead(Saup, "005")

        ' MySQL REPLACE INTO deletes any existing row with the same primary or unique key before
        ' inserting, so repeated calls do not create duplicate rows.
        strQuery = " REPLACE INTO piinformation "
        strQuery = strQuery & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        strQuery = strQuery & " VALUES ( "
        ' pi_indate is set by the server as a 14-character yyyyMMddHHmmss string through
        ' DATE_FORMAT(now()). Nothing-valued text arguments are turned into empty strings by If(x,
        ' "") before escaping.
        strQuery = strQuery & " '" & MySqlHelper.EscapeString(If(Saup, "")) & "', '" & serverYoyangkiho & "', " & Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString(If(Ymd, "")) & "', '" & MySqlHelper.EscapeString(If(Suname, "")) & "', '" & MySqlHelper.EscapeString(If(Relationship, "")) & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        strQuery = strQuery & " NULL, '" & serverHospital & "', '', '', '', '', '' ) "

        My_EXECUTE(myCon, strQuery, WSREC.DBDir)
    End Sub

End Class
