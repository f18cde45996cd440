' Converts patient data and admission records read from an Oracle source into the program's MySQL
' tables, inside the shared form class. injukConv first makes sure the target tables exist, then
' reads every adm010t patient row, maps it into a wjRecord and inserts it. For each patient it
' then reads that patient's adm020t insurance rows, maps them into bhRecord rows linked by the new
' wj key, and inserts those. itConv reads the active adm200t admission rows and passes each one to
' itConvOne. Both loops report progress on the controls of motherForm.
Imports MySql.Data.MySqlClient
Imports System.Data.OracleClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherConversion
Imports milaVia.modOtherDatabaseConnect

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub injukConv(ByVal orCon As OracleConnection)
        Dim wjR As New wjRecord
        Dim bhR As New bhRecord
        Me.motherForm.barSub.Value = 0
        Me.motherForm.lblInfoMain.Text = ""
        Me.motherForm.lblInfoSub.Text = ""
        ' Every target table is checked before any row is read, so the inserts and lookups below
        ' can rely on these tables being present.
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "wj", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "wjlog", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "bh", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "bhlog", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "sw", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "piinformation", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "sjc", True)

        Call wjAlter()

        Dim exeSql As String
        exeSql = " SELECT * FROM adm010t "
        exeSql = exeSql & " ORDER BY chartno ASC "
        Dim dr As DataTable

        dr = or_Select(orCon, exeSql)

        ' With no source rows, the method shows a message and returns before it touches the
        ' progress bar or inserts anything.
        If dr.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", vbInformation, "한 울 시 스 템 (주)")
            dr = Nothing
            Exit Sub
        End If

        Dim maxCount, nowCount As Integer
        maxCount = dr.Rows.Count
        nowCount = 0

        Dim AA, BB As String

        For Each row As DataRow In dr.Rows
            System.Windows.Forms.Application.DoEvents()
            nowCount = nowCount + 1

            ' AA is the source chart number and BB is the chart number it maps to in this program.
            ' AA is still needed later for the Xray field and for the history query.
            AA = Trim("" & row("chartno") & "")
            BB = friposChartSeek(AA)

            wjR.Initialize()

            wjR.Auto = 0
            wjR.Chart = BB
            wjR.Suname = GetStr(Trim("" & row("koreaname") & ""), 0)
            wjR.cSuname = wjR.Suname
            ' Dashes are stripped, so "800101-1" becomes "8001011". A value that is only 7
            ' characters long is then padded with six zeros to "8001011000000", giving the
            ' 13-character length the birthday and sex lookups read from.
            wjR.Jumin = Replace(Trim("" & row("juminnO") & ""), "-", "")
            If Len(wjR.Jumin) = 7 Then wjR.Jumin = Strings.Left(wjR.Jumin, 7) & "000000"
            wjR.Tel = Trim("" & row("telno") & "")
            wjR.Post = Replace(Trim("" & row("zipcode") & ""), "-", "")
            wjR.Bunji = GetStr(Trim("" & row("address") & ""), 0)
            wjR.Gongje = ""
            wjR.Fymd = Replace(Trim("" & row("firstdate") & ""), "-", "")
            wjR.Lymd = Replace(Trim("" & row("lastdate") & ""), "-", "")
            wjR.Chamgo = GetStr(Trim("" & row("remark") & ""), 0)
            wjR.Rtf = ""
            wjR.Jinchal = Trim("" & row("lastdept") & "")
            ' The department code is matched against today's date. If no subject is found, "23" is
            ' used so that Kwamok is never blank.
            wjR.Kwamok = doctorKwamokSeek(wjR.Jinchal, Format(Now, "yyyyMMdd"))
            If Trim(wjR.Kwamok) = "" Then wjR.Kwamok = "23"
            wjR.Xray = ""
            wjR.ibDC = "000"
            wjR.weDC = "000"
            wjR.Mansung = "1"
            wjR.USERNAME = ""
            wjR.hpTel = Trim("" & row("jobcode") & "")
            wjR.Email = ""
            wjR.Hanbang = ""
            wjR.Etc1 = ""
            wjR.Etc2 = ""
            wjR.Etc3 = ""
            wjR.Um = ""
            wjR.Black = ""
            wjR.Memo = ""
            wjR.Wekuk = ""
            wjR.birthDay = ""
            wjR.Etc4 = ""
            wjR.Etc5 = ""
            wjR.Etc6 = ""
            wjR.Etc7 = ""
            wjR.Etc8 = ""
            wjR.ptSeq = 0
            wjR.Juso = ptMyungSeek(wjR.Post)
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

            ' An empty first-visit date falls back to "19950101", so every converted patient has a
            ' first-visit date.
            If Trim(wjR.Fymd) = "" Then wjR.Fymd = "19950101"
            wjR.Juso = GetStr(wjR.Juso, 0)
            wjR.Bunji = GetStr(wjR.Bunji, 0)

            wjR.birthDay = birthDaySeek(wjR.Jumin)
            wjR.Sex = sexSeek(wjR.Jumin)
            ' The Xray field is reused to hold the source chart number, which keeps the source
            ' chart next to the converted one.
            wjR.Xray = AA

            Me.motherForm.lblInfoSub.Text = "인적사항변환(" & nowCount & "/" & maxCount & ") => 차트번호:" & wjR.Chart & "  수진자명:" & wjR.Suname

            ' The key is looked up before the insert. If it is still 0 afterwards, it is looked up
            ' again so the insurance rows below can link to the row that was just inserted.
            wjR.Auto = wjAutoSeek(wjR.Chart)
            Call wjTableInsert(wjR)

            If wjR.Auto = 0 Then
                wjR.Auto = wjAutoSeek(wjR.Chart)
            End If

            Dim exeSqlHistory As String
            Dim drHistory As DataTable

            exeSqlHistory = " SELECT * FROM adm020t "
            ' Single quotes in the chart number are doubled so the value stays inside the SQL
            ' string literal.
            exeSqlHistory = exeSqlHistory & " WHERE chartno = '" & Replace(AA, "'", "''") & "' "

            drHistory = or_Select(orCon, exeSqlHistory)

            If drHistory.Rows.Count < 1 Then
                drHistory = Nothing
            Else
                For Each drHistoryDataRow As DataRow In drHistory.Rows
                    bhR.Initialize()
                    bhR.Auto = 0
                    bhR.wjAuto = wjR.Auto
                    bhR.Chart = wjR.Chart
                    bhR.Chymd = Trim("" & drHistoryDataRow("appdate") & "")
                    bhR.Jongbl = ""
                    ' The type code is derived only from the source section field. Jongbl is
                    ' cleared beforehand, so that lookup is given an empty value.
                    bhR.Yuhyung = friposYuhyungSeek(Trim("" & drHistoryDataRow("section") & ""), bhR.Jongbl, "", "")
                    bhR.saupKiho = GetStr(Trim("" & drHistoryDataRow("asscode") & ""), 0)
                    ' For type "06", the business code is always set to "100", whatever asscode
                    ' held.
                    If Trim(bhR.Yuhyung) = "06" Then bhR.saupKiho = "100"
                    bhR.Piboname = GetStr(Trim("" & drHistoryDataRow("item02") & ""), 0)
                    ' When the insured-person name is blank, the patient's own name is used. The
                    ' relationship check below then gives "1" when the names match and "5"
                    ' otherwise.
                    If Trim(bhR.Piboname) = "" Then bhR.Piboname = wjR.Suname
                    bhR.Pibojumin = ""
                    bhR.Jungno = Replace(Trim("" & drHistoryDataRow("item01") & ""), "\", "")
                    ' Backslashes are removed from the certificate number first. A type "05" row
                    ' whose number is just "0" is stored with an empty number.
                    If Trim(bhR.Yuhyung) = "05" And Trim(bhR.Jungno) = "0" Then bhR.Jungno = ""
                    bhR.Kwange = "5"
                    If Trim(wjR.Suname) = Trim(bhR.Piboname) Then bhR.Kwange = "1"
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

                    ' The existing key is looked up by chart, claim date and type, so a repeated
                    ' run finds the same key for the same combination.
                    bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
                    Call bhTableInsert(bhR)

                    bhR = Nothing
                Next
                drHistory = Nothing

                wjR = Nothing
            End If

            ' The percentage is computed in floating point and rounded by CLng. For example, 3 of
            ' 8 rows gives 37.5, which rounds to 38.
            Me.motherForm.barSub.Value = CLng((nowCount / maxCount) * 100)
            Me.motherForm.barSub.Text = Me.motherForm.barSub.Value & " %"
        Next

        dr = Nothing

        MsgBox("인적사항변환이 완료되었습니다.!!!", vbInformation, "한 울 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Adds or replaces one piinformation row. Two server setup values for the given business,
    ''' items "001" and "005", fill the care-institution and hospital columns.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String, ByVal Ymd As String, ByVal Suname As String, ByVal Relationship As String)
        Dim YoyangKiho, exeSql, Jebu As String
        YoyangKiho = modCommon.ServerSetupRead(Saup, "001")
        Jebu = modCommon.ServerSetupRead(Saup, "005")

        ' REPLACE INTO removes any existing row with the same unique key before inserting, so
        ' repeating a call does not duplicate the row.
        exeSql = " REPLACE INTO piinformation "
        exeSql = exeSql & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        exeSql = exeSql & " VALUES ( "
        ' Text values are escaped and quoted. The resident number goes through Encryptsql without
        ' quotes, so that call is expected to return a complete SQL expression. pi_indate is
        ' stamped by MySQL as yyyyMMddHHmmss.
        exeSql = exeSql & " '" & MySqlHelper.EscapeString("" & Saup) & "', '" & MySqlHelper.EscapeString("" & YoyangKiho) & "', " & modCommon.Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString("" & Ymd) & "', '" & MySqlHelper.EscapeString("" & Suname) & "', '" & MySqlHelper.EscapeString("" & Relationship) & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        exeSql = exeSql & " NULL, '" & MySqlHelper.EscapeString("" & Jebu) & "', '', '', '', '', '' ) "

        modCommon.My_EXECUTE(modCommon.myCon, exeSql, WSREC.DBDir)
    End Sub

    Private Sub itConv(ByVal orCon As OracleConnection)
        Me.motherForm.barSub.Value = 0
        Me.motherForm.lblInfoMain.Text = ""
        Me.motherForm.lblInfoSub.Text = ""

        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "it", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "ich", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "itlog", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "ichlog", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "bsh", True)
        Call modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "bshlog", True)


        Dim exeSql As String
        exeSql = " SELECT * FROM adm200t "
        ' Only rows whose delflag is NULL are converted.
        exeSql = exeSql & " WHERE delflag IS NULL "
        ' Ordering by chart and then admission sequence hands each patient's admissions to
        ' itConvOne in order.
        exeSql = exeSql & " ORDER BY chartno ASC, enterseq ASC "
        Dim dr As DataTable

        dr = or_Select(orCon, exeSql)

        If dr.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", vbInformation, "한 울 시 스 템 (주)")
            dr = Nothing
            Exit Sub
        End If

        Dim maxCount, nowCount As Integer
        maxCount = dr.Rows.Count
        nowCount = 0

        For Each row As DataRow In dr.Rows
            ' DoEvents lets the form repaint and respond between rows during the long conversion.
            System.Windows.Forms.Application.DoEvents()
            nowCount = nowCount + 1

            ' Each admission row is converted by itConvOne, which always receives False and an
            ' empty string from this loop.
            itConvOne(orCon, row, False, "")

            Me.motherForm.barSub.Value = CLng((nowCount / maxCount) * 100)
            Me.motherForm.barSub.Text = Me.motherForm.barSub.Value & " %"
        Next

        dr = Nothing

        MsgBox("입퇴원변환이 완료되었습니다.!!!", vbInformation, "한 울 시 스 템 (주)")
    End Sub

End Class
