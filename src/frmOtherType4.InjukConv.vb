' Converts patient records from a SQL Server source (wcham and its related tables) into this
' program's MySQL tables, one patient at a time. injukConv first makes sure the target tables
' exist. It then reads wcham in key order and builds a wj record for each patient whose derived
' chart number is numeric. Memo text from wmemo and wchametc is appended to that record before it
' is inserted, and one bh record is inserted for each of the patient's wchao rows.
' piInformationAdd optionally writes a piinformation row, using EscapeMySqlText for its quoted
' values. brainChojaeSeek maps a visit code, date and time to a code based on opening hours.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType4
	Inherits DevComponents.DotNetBar.OfficeForm
	'=======================================================================================
	Private Sub injukConv(msCon As SqlConnection) '인적사항변환
        ' wjDt is reused for three per-patient lookups (wmemo, wchametc, wchao) and is cleared
        ' after each one.
        Dim wjDt As DataTable = Nothing
        Dim wjSql As String

        Dim chDt As DataTable = Nothing
        Dim chSql As String

        ' wjREC holds one patient's target row and bhREC one insurance row; both are reset with
        ' Initialize before they are refilled for each source row.
        Dim wjREC As pelnodexCalculateStructure.clsCalculateStructure.wjRecord
        wjREC = New pelnodexCalculateStructure.clsCalculateStructure.wjRecord

        Dim bhREC As pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        bhREC = New pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        Dim recCnt As Integer
        Dim recNo As Integer
        Dim tmpKey As String
        Dim tmpBrain As String
        Dim tmpKihoS As String
        Dim tmpYuhyung As String

        ' These carry the organ lookup and the source type code of the current wchao row into
        ' brainYuhyungSeek.
        tmpKihoS = ""
        tmpYuhyung = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Every target table is checked with TableExist before injukTableCreate runs and before
        ' any row is written.
        Call TableExist(myCon, "", WSREC.DBDir, "wj", True)
        Call TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "sw", True)
        Call TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        Call injukTableCreate()
        chSql = " SELECT * FROM wcham "
        chSql = chSql & " ORDER BY cham_key ASC "
        chDt = MSSQL_SELECT(msCon, chSql, "")
        ' An empty source shows a message and returns before the loop starts.
        If chDt.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information, "다 온 정 보 (주)")
            chDt = Nothing
            Exit Sub
        End If
        recCnt = chDt.Rows.Count
        recNo = 0

        For Each dRow As DataRow In chDt.Rows
            ' DoEvents lets the form repaint its labels and progress bar during a long conversion.
            System.Windows.Forms.Application.DoEvents()

            recNo = recNo + 1

            ' Appending "" turns a DBNull column into an empty string before Trim, a pattern used
            ' for every source column here.
            tmpKey = Trim(dRow.Item("cham_key") & "")

            tmpBrain = brainChartMake(tmpKey)

            ' A row whose derived chart is not numeric is skipped entirely, but it still counts
            ' toward the progress percentage.
            If IsNumeric(tmpBrain) Then
                wjREC.Initialize()
                wjREC.Auto = 0
                wjREC.Chart = tmpBrain
                wjREC.Suname = GetStr(Trim(dRow.Item("cham_whanja") & ""), 0)
                wjREC.cSuname = wjREC.Suname
                wjREC.Jumin = brainJuminSeek(tmpKey)
                ' If the lookup finds no resident number, one is built from cham_jumin1, the first
                ' character of cham_jumin2 and six zeros, so "800101" and "1234567" give
                ' "8001011000000".
                If Trim(wjREC.Jumin) = "" Then
                    wjREC.Jumin = Trim(dRow.Item("cham_jumin1") & "") & VB.Left(Trim(dRow.Item("cham_jumin2") & ""), 1) & "000000"
                End If
                wjREC.Tel = Trim(dRow.Item("cham_tel") & "")
                wjREC.Post = Replace(Trim(dRow.Item("cham_posm") & ""), "-", "")
                wjREC.Bunji = GetStr(Trim(dRow.Item("cham_juso") & ""), 0)
                wjREC.Gongje = ""
                ' Dashes are stripped, so "2010-03-05" becomes "20100305"; an empty date falls
                ' back to 19950101, and Lymd copies the result.
                wjREC.Fymd = Replace(Trim(dRow.Item("cham_f_date") & ""), "-", "")
                If Trim(wjREC.Fymd) = "" Then wjREC.Fymd = "19950101"
                wjREC.Lymd = wjREC.Fymd
                wjREC.Chamgo = ""
                wjREC.Rtf = ""
                wjREC.Jinchal = "01"
                wjREC.Kwamok = "23"
                wjREC.Xray = ""
                wjREC.ibDC = "000"
                wjREC.weDC = "000"
                wjREC.Mansung = "1"
                wjREC.USERNAME = ""
                wjREC.hpTel = Trim(dRow.Item("cham_hphone") & "")
                wjREC.Email = Trim(dRow.Item("cham_email") & "")
                wjREC.Hanbang = ""
                wjREC.Etc1 = ""
                wjREC.Etc2 = ""
                wjREC.Etc3 = ""
                wjREC.Um = ""
                wjREC.Black = ""
                wjREC.Memo = ""
                wjREC.Wekuk = ""
                wjREC.birthDay = ""
                wjREC.Etc4 = ""
                wjREC.Etc5 = ""
                wjREC.Etc6 = ""
                wjREC.Etc7 = ""
                wjREC.Etc8 = ""
                wjREC.ptSeq = 0
                ' The address text is looked up from the dash-free postal code and then passed
                ' through GetStr along with Bunji.
                wjREC.Juso = ptMyungSeek(wjREC.Post)
                wjREC.Etc9 = ""
                wjREC.Etc10 = ""
                wjREC.Etc11 = ""
                wjREC.Etc12 = ""
                wjREC.Etc13 = ""
                wjREC.Etc14 = ""
                wjREC.Etc15 = ""
                wjREC.encType = WSREC.Setup237
                wjREC.Sex = ""
                wjREC.bigupChk = ""
                wjREC.Marry = ""
                wjREC.motherJumin = ""
                wjREC.motherName = ""
                wjREC.Pregnant = "0"
                wjREC.Juso = GetStr(wjREC.Juso, 0)
                wjREC.Bunji = GetStr(wjREC.Bunji, 0)
                ' The birth date comes from cham_birth when present and is otherwise derived from
                ' Jumin; Sex is always derived from Jumin.
                wjREC.birthDay = Trim(dRow.Item("cham_birth") & "")
                If Trim(wjREC.birthDay) = "" Then
                    wjREC.birthDay = birthDaySeek(wjREC.Jumin)
                End If
                wjREC.Sex = SexSeek(wjREC.Jumin)
                wjREC.Xray = SqlStr(tmpKey, 0)
                ' The four memo columns are joined with CRLF even when some are empty; rows from
                ' wmemo and then wchametc are appended after them on new lines.
                wjREC.Chamgo = GetStr(Trim(dRow.Item("cham_sp_memo1") & ""), 0) & vbCrLf _
                             & GetStr(Trim(dRow.Item("cham_sp_memo2") & ""), 0) & vbCrLf _
                             & GetStr(Trim(dRow.Item("cham_memo1") & ""), 0) & vbCrLf _
                             & GetStr(Trim(dRow.Item("cham_memo2") & ""), 0)

                wjSql = " SELECT * FROM wmemo "
                ' Doubling single quotes keeps a quote in the key from ending the SQL string
                ' literal; the same is done for wchametc and wchao.
                wjSql = wjSql & " WHERE memo_cham = '" & Replace(tmpKey, "'", "''") & "' "
                wjDt = MSSQL_SELECT(msCon, wjSql, "")
                If wjDt.Rows.Count > 0 Then
                    For Each dRow1 In wjDt.Rows
                        If Trim(wjREC.Chamgo) <> "" Then
                            wjREC.Chamgo = wjREC.Chamgo & vbCrLf & Trim(dRow1.Item("memo_ref") & "")
                        Else
                            wjREC.Chamgo = Trim(dRow1.Item("memo_ref") & "")
                        End If
                    Next
                End If
                wjDt = Nothing

                wjSql = " SELECT * FROM wchametc "
                wjSql = wjSql & " WHERE chametc_cham = '" & Replace(tmpKey, "'", "''") & "' "
                wjDt = MSSQL_SELECT(msCon, wjSql, "")
                If wjDt.Rows.Count > 0 Then
                    For Each dRow1 In wjDt.Rows
                        If Trim(wjREC.Chamgo) <> "" Then
                            wjREC.Chamgo = wjREC.Chamgo & vbCrLf & Trim(dRow1.Item("chametc_memo") & "")
                        Else
                            wjREC.Chamgo = Trim(dRow1.Item("chametc_memo") & "")
                        End If
                    Next
                End If
                wjDt = Nothing

                motherForm.lblInfoSub.Text = "인적사항변환(" & recNo & "/" & recCnt & ") => 차트번호:" & wjREC.Chart & "  수진자명:" & wjREC.Suname

                ' The chart's existing auto value is looked up before the insert; if it is still 0
                ' afterwards, it is read again so the bh rows can link to the new patient row.
                wjREC.Auto = wjAutoSeek(wjREC.Chart)
                Call wjTableInsert(wjREC)
                If wjREC.Auto = 0 Then
                    wjREC.Auto = wjAutoSeek(wjREC.Chart)
                End If

                wjSql = " SELECT * FROM wchao "
                wjSql = wjSql & " WHERE chao_cham = '" & Replace(tmpKey, "'", "''") & "' "
                wjDt = MSSQL_SELECT(msCon, wjSql, "")
                ' Insurance rows and the piinformation row are written only when the patient has
                ' at least one wchao row.
                If wjDt.Rows.Count < 1 Then
                    wjDt = Nothing
                Else
                    For Each dRow1 As DataRow In wjDt.Rows
                        bhREC.Initialize()
                        bhREC.Auto = 0
                        bhREC.wjAuto = wjREC.Auto
                        bhREC.Chart = wjREC.Chart
                        ' Each insurance row takes the patient's first-visit date as its date.
                        bhREC.Chymd = wjREC.Fymd
                        bhREC.Jongbl = Trim(dRow1.Item("chao_dae") & "")
                        ' A category of "0" is stored as empty.
                        If Trim(bhREC.Jongbl) = "0" Then
                            bhREC.Jongbl = ""
                        End If
                        bhREC.saupKiho = GetStr(Trim(dRow1.Item("chao_orgm") & ""), 0)
                        ' The insured name comes from cham_bohoja and falls back to the patient's
                        ' name; when the two names match, the relationship is forced to "1".
                        bhREC.Piboname = GetStr(Trim(dRow.Item("cham_bohoja") & ""), 0)
                        If Trim(bhREC.Piboname) = "" Then
                            bhREC.Piboname = wjREC.Suname
                        End If
                        bhREC.Pibojumin = ""
                        bhREC.Jungno = Replace(Trim(dRow1.Item("chao_jeung") & ""), "\", "")
                        bhREC.Kwange = Trim(dRow.Item("cham_gwan") & "")
                        If Trim(wjREC.Suname) = Trim(bhREC.Piboname) Then
                            bhREC.Kwange = "1"
                        End If
                        ' The type code is derived from the part lookup for the organ code,
                        ' together with chao_tprt, the category and the organ code itself.
                        tmpKihoS = brainPartSeek(msCon, bhREC.saupKiho)
                        tmpYuhyung = Trim(dRow1.Item("chao_tprt") & "")
                        bhREC.Yuhyung = brainYuhyungSeek(tmpKihoS, True, tmpYuhyung, bhREC.Jongbl, bhREC.saupKiho, "")
                        ' For type "05", a certificate number of "0" is blanked.
                        If Trim(bhREC.Yuhyung) = "05" And Trim(bhREC.Jungno) = "0" Then
                            bhREC.Jungno = ""
                        End If
                        bhREC.Upchemyung = ""
                        bhREC.Sungkiho = ""
                        bhREC.Sagoymd = ""
                        bhREC.Okymd = ""
                        bhREC.USERNAME = ""
                        bhREC.acceptNO = ""
                        bhREC.vouchNO = ""
                        bhREC.Etc1 = ""
                        bhREC.Etc2 = ""
                        bhREC.Etc3 = ""
                        bhREC.Etc4 = ""
                        bhREC.Etc5 = ""
                        bhREC.encType = WSREC.Setup237

                        ' For type "05", Val makes "06" and "08" match as well, so category 6 or 8
                        ' becomes 7; under Option Strict Off the integer is stored as "7".
                        If Trim(bhREC.Yuhyung) = "05" Then
                            Dim tmpVal As Double
                            tmpVal = VB.Val(bhREC.Jongbl)
                            If tmpVal = 6 OrElse tmpVal = 8 Then
                                bhREC.Jongbl = 7
                            End If
                        End If

                        ' The auto value is looked up from the chart, date and type before the
                        ' insert.
                        bhREC.Auto = bhAutoSeek(bhREC.Chart, bhREC.Chymd, bhREC.Yuhyung)
                        Call bhTableInsert(bhREC)
                        bhREC = Nothing
                    Next
                    wjDt = Nothing

                    ' The piinformation row is added only when selR.patientInfoInsert is set, and
                    ' it always uses code "01" with a fixed relationship literal.
                    If selR.patientInfoInsert = True Then
                        Call piInformationAdd("01", wjREC.Jumin, wjREC.Fymd, wjREC.Suname, "본인")
                    End If

                    wjREC = Nothing
                End If
            End If

            ' The percentage is recNo over recCnt rounded by CLng; for example, 3 of 8 gives 37.5,
            ' which rounds to 38.
            motherForm.barSub.Value = CLng((recNo / recCnt) * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"

        Next
        chDt = Nothing
        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "다 온 정 보 (주)")

    End Sub
    ''' <summary>
    ''' Reads setup keys "001" and "005" for the given Saup and writes one row with REPLACE INTO, so
    ''' a row that clashes on a unique key is replaced rather than duplicated. Text values are
    ''' escaped and quoted, while Jumin goes in through Encryptsql without added quotes. pi_indate
    ''' is set by MySQL in yyyymmddhhmmss form.
    ''' </summary>
    Private Sub piInformationAdd(Saup As String, Jumin As String, Ymd As String, Suname As String, Relationship As String)
        Dim wsSql As String
        Dim yoyangKiho As String = ServerSetupRead(Saup, "001")
        Dim wsHospital As String = ServerSetupRead(Saup, "005")

        wsSql = " REPLACE INTO piinformation "
        wsSql &= " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        wsSql &= " VALUES ( "
        wsSql &= " '" & EscapeMySqlText(Saup) & "', '" & EscapeMySqlText(yoyangKiho) & "', " & Encryptsql(Jumin) & ", '" & EscapeMySqlText(Ymd) & "', '" & EscapeMySqlText(Suname) & "', '" & EscapeMySqlText(Relationship) & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        wsSql &= " NULL, '" & EscapeMySqlText(wsHospital) & "', '', '', '', '', '' ) "
        My_EXECUTE(myCon, wsSql, WSREC.DBDir)
    End Sub
    ''' <summary>
    ''' A Nothing value becomes an empty string; any other value goes through
    ''' MySqlHelper.EscapeString before the caller wraps it in quotes.
    ''' </summary>
    Private Function EscapeMySqlText(value As String) As String
        If value Is Nothing Then Return ""
        Return MySqlHelper.EscapeString(value)
    End Function
    ''' <summary>
    ''' Finds the weekday of Ymd with Sunday as "1" and treats an unparsable date as "2". Only
    ''' Saturday ("7") gets the short window. From 20060201 on, and before 20010701, hours run
    ''' 0900-1300 on Saturday and 0900-1800 otherwise; in between they run 0900-1500 and 0900-2000.
    ''' Dates and times are compared as strings, which works for fixed-width digits.
    ''' </summary>
    Private Function brainChojaeSeek(Chojae As String, Ymd As String, IbTime As String) As String
        Dim tChojae As String = ""
        Dim tYoil As String = ""
        Dim tHour As String = ""
        Dim tTime As String = ""
        Dim tHoliDay As Boolean = False

        If IsDate(Format(VB.Val(Ymd), "0000-00-00")) = True Then
            tYoil = Weekday(Format(VB.Val(Ymd), "0000-00-00"), FirstDayOfWeek.Sunday)
        Else
            tYoil = "2"
        End If
        If Trim(Ymd) >= "20060201" Then
            If tYoil = "7" Then
                tTime = "0900"
                tHour = "1300"
            Else
                tTime = "0900"
                tHour = "1800"
            End If
        ElseIf Trim(Ymd) >= "20010701" Then
            If tYoil = "7" Then
                tTime = "0900"
                tHour = "1500"
            Else
                tTime = "0900"
                tHour = "2000"
            End If
        Else
            If tYoil = "7" Then
                tTime = "0900"
                tHour = "1300"
            Else
                tTime = "0900"
                tHour = "1800"
            End If
        End If

        Dim tIbTime As String = Trim(IbTime)
        ' An empty time defaults to 1000, which falls inside every window; a time at or after
        ' closing, or before 0900, counts as out of hours.
        If Trim(tIbTime) = "" Then tIbTime = "1000"
        If Trim(tIbTime) >= Trim(tHour) Or Trim(tIbTime) < Trim(tTime) Then
            tHoliDay = True
        End If

        ' Codes "0" and "1" become "1", or "3" out of hours; code "2" stays "2", or becomes "4"
        ' out of hours; any other code is returned trimmed. For example, code "2" at "1930" on a
        ' weekday in 2003 falls inside 0900-2000 and stays "2".
        tChojae = Trim(Chojae)
        Select Case Trim(Chojae)
            Case "0", "1"
                tChojae = "1"
                If tHoliDay = True Then
                    tChojae = "3"
                End If
            Case "2"
                tChojae = "2"
                If tHoliDay = True Then
                    tChojae = "4"
                End If
        End Select

        brainChojaeSeek = Trim(tChojae)
    End Function
End Class
