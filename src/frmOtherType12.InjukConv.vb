' Copies every row of the source table person, read through the SqlConnection argument, into the
' target tables, which are reached through myCon. Rows are processed in ymd then code order. Each
' row whose looked-up chart number is numeric becomes one wjRecord, written first. Its wj key then
' goes onto the bhRecord entries written for up to five numbered column groups, or onto one
' default bhRecord when no group has a usable date. Progress goes to motherForm's bar and labels.
' piInformationAdd does a REPLACE INTO on piinformation, and nixIbwonYuhyungSeek maps numeric type
' codes 1 to 9 onto two-digit type strings plus optional output flags.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DevComponents.DotNetBar
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports pelnodexVarSetup.modVarSetup
Imports pelnodexModCommon.modFileDatabase
Imports pelnodexModCommon.modOnlyFunction
Imports milaVia.modOtherConversion

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "간호 변환"

    Private Sub injukConv(ByVal msCon As SqlConnection)

        ' Progress and both info labels are reset up front, so a second run does not start from
        ' the previous run's values.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' All target tables are passed to TableExist and wjIndexAdd runs before the source is
        ' queried, so this happens even when the source turns out to be empty.
        TableExist(myCon, "", WSREC.DBDir, "wj", True)
        TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bh", True)
        TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        TableExist(myCon, "", WSREC.DBDir, "sw", True)
        TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        TableExist(myCon, "", WSREC.DBDir, "sjc", True)
        wjIndexAdd()

        Dim wjREC As New wjRecord
        Dim SQL As String
        Dim dt As DataTable
        SQL = " SELECT * FROM person "
        SQL = SQL & " ORDER BY ymd ASC, code ASC "
        dt = MSSQL_SELECT(msCon, SQL, "")
        ' With no source rows the user gets a message and the routine returns before touching any
        ' record or progress value.
        If dt.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            dt = Nothing
            Exit Sub
        End If

        Dim PCNT As Integer = dt.Rows.Count
        Dim pk As Integer = 0
        Dim nixCode As String, gb1 As Integer
        For Each dr As DataRow In dt.Rows
            ' DoEvents lets the form repaint the per-row label and progress bar during a long loop
            ' on the UI thread.
            Application.DoEvents()
            pk += 1
            nixCode = Trim(dr.Item("code") & "")
            gb1 = CInt(dr.Item("gb1"))

            ' Only rows whose code maps to a numeric chart are converted; other rows are skipped
            ' but still advance pk and the progress bar.
            Dim Chart As String = nixChartSeek(nixCode, 0)
            If IsNumeric(Chart) Then
                wjREC.Initialize()
                wjREC.Auto = 0
                wjREC.Chart = Chart
                wjREC.Suname = GetStr(Trim(dr.Item("nm") & ""), 0)
                wjREC.cSuname = wjREC.Suname
                wjREC.Jumin = GetStr(Trim(dr.Item("ID") & ""), 0)
                wjREC.Tel = Trim(dr.Item("Tel") & "")
                ' Hyphens are removed from the postal code, e.g. "123-456" becomes "123456".
                wjREC.Post = Replace(Trim(dr.Item("Post") & ""), "-", "")
                wjREC.Bunji = SqlStr(Trim(Trim(dr.Item("addr2") & "")), 0)
                ' Juso is built from addr1, a space and the already processed Bunji (addr2).
                wjREC.Juso = SqlStr(Trim(Trim(dr.Item("addr1") & "")), 0) & " " & wjREC.Bunji
                wjREC.Gongje = ""
                wjREC.Fymd = Trim(dr.Item("ymd") & "")
                ' Missing first-visit dates default to "19950101", and a missing last date falls
                ' back to whatever Fymd ended up as.
                If Trim(wjREC.Fymd) = "" Then wjREC.Fymd = "19950101"
                wjREC.Lymd = Trim(dr.Item("lastymd") & "")
                If Trim(wjREC.Lymd) = "" Then wjREC.Lymd = wjREC.Fymd
                wjREC.Chamgo = SqlStr(Trim(dr.Item("mv") & ""), 0) & " " & SqlStr(Trim(dr.Item("mm") & ""), 0)
                wjREC.Rtf = ""
                wjREC.Jinchal = "01"
                ' gb2 is turned into a two-digit subject code: "3" gives "03", and an empty value
                ' gives Val 0, so "00".
                wjREC.Kwamok = Format(Val(Trim(dr.Item("gb2") & "")), "00")
                ' The source code value is kept in Xray, so the converted record still carries the
                ' original key.
                wjREC.Xray = nixCode
                wjREC.ibDC = "000"
                wjREC.weDC = "000"
                wjREC.Mansung = "1"
                wjREC.USERNAME = ""
                wjREC.hpTel = GetStr(Trim(dr.Item("hpp") & ""), 0)
                wjREC.Email = SqlStr(Trim(dr.Item("Email") & ""), 0)
                wjREC.Hanbang = ""
                wjREC.Etc1 = ""
                wjREC.Etc2 = ""
                wjREC.Etc3 = ""
                wjREC.Um = ""
                wjREC.Black = ""
                wjREC.Memo = ""
                wjREC.Wekuk = ""
                wjREC.Etc4 = ""
                wjREC.Etc5 = ""
                wjREC.Etc6 = ""
                wjREC.Etc7 = ""
                wjREC.Etc8 = ""
                wjREC.ptSeq = 0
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
                ' Birthday and sex are derived from the stored Jumin value instead of being read
                ' from source columns.
                wjREC.birthDay = birthDaySeek(wjREC.Jumin)
                wjREC.Sex = sexSeek(wjREC.Jumin)
                motherForm.lblInfoSub.Text = "인적사항변환(" & CStr(pk) & "/" & CStr(PCNT) & ") => 차트번호:" & wjREC.Chart & "  수진자명:" & wjREC.Suname

                ' The wj key is looked up before the insert. If it is still 0, it is looked up
                ' again after wjTableInsert, so the bh rows below get the key seen after the
                ' insert.
                wjREC.Auto = wjAutoSeek(wjREC.Chart)
                wjTableInsert(wjREC)
                If wjREC.Auto = 0 Then wjREC.Auto = wjAutoSeek(wjREC.Chart)
                ' Slots 1 to 5 are filled from the numbered source columns (Jk1..Jk5, jhbr1..jhbr5
                ' and so on); slot 0 is never used. Every slot takes Pibojumin from the single pid
                ' column.
                Dim nixIbwon(0 To 5) As nixInjukRecord
                With nixIbwon(1)
                    .Chymd = Trim(dr.Item("Jk1") & "")
                    .Yuhyung = Trim(dr.Item("jhbr1") & "")
                    .saupKiho = Trim(dr.Item("jh1") & "")
                    .Jungno = Trim(dr.Item("jhid1") & "")
                    .Piboname = Trim(dr.Item("pnm1") & "")
                    .Kwange = Trim(dr.Item("fm1") & "")
                    .Pibojumin = Trim(dr.Item("pid") & "")
                End With
                With nixIbwon(2)
                    .Chymd = Trim(dr.Item("Jk2") & "")
                    .Yuhyung = Trim(dr.Item("jhbr2") & "")
                    .saupKiho = Trim(dr.Item("jh2") & "")
                    .Jungno = Trim(dr.Item("jhid2") & "")
                    .Piboname = Trim(dr.Item("pnm2") & "")
                    .Kwange = Trim(dr.Item("fm2") & "")
                    .Pibojumin = Trim(dr.Item("pid") & "")
                End With
                With nixIbwon(3)
                    .Chymd = Trim(dr.Item("Jk3") & "")
                    .Yuhyung = Trim(dr.Item("jhbr3") & "")
                    .saupKiho = Trim(dr.Item("jh3") & "")
                    .Jungno = Trim(dr.Item("jhid3") & "")
                    .Piboname = Trim(dr.Item("pnm3") & "")
                    .Kwange = Trim(dr.Item("fm3") & "")
                    .Pibojumin = Trim(dr.Item("pid") & "")
                End With
                With nixIbwon(4)
                    .Chymd = Trim(dr.Item("Jk4") & "")
                    .Yuhyung = Trim(dr.Item("jhbr4") & "")
                    .saupKiho = Trim(dr.Item("jh4") & "")
                    .Jungno = Trim(dr.Item("jhid4") & "")
                    .Piboname = Trim(dr.Item("pnm4") & "")
                    .Kwange = Trim(dr.Item("fm4") & "")
                    .Pibojumin = Trim(dr.Item("pid") & "")
                End With
                With nixIbwon(5)
                    .Chymd = Trim(dr.Item("Jk5") & "")
                    .Yuhyung = Trim(dr.Item("jhbr5") & "")
                    .saupKiho = Trim(dr.Item("jh5") & "")
                    .Jungno = Trim(dr.Item("jhid5") & "")
                    .Piboname = Trim(dr.Item("pnm5") & "")
                    .Kwange = Trim(dr.Item("fm5") & "")
                    .Pibojumin = Trim(dr.Item("pid") & "")
                End With
                Dim bhREC As New bhRecord
                Dim bhWritten As Boolean = False
                Dim ihCodeKey As String = ""
                Dim newChymd As String = ""
                ' gb1 is passed as a string, and ihCodeKey, the third argument, is the value later
                ' copied into Jongbl for every slot of this row.
                Call nixYuhyungSeek(CStr(gb1), "", ihCodeKey, "", "")
                For I As Integer = 1 To 5
                    ' A slot counts only when its date reads as a real date after formatting:
                    ' "20200315" becomes "2020-03-15" and passes, while an empty value gives Val
                    ' 0, "0000-00-00", and fails.
                    If IsDate(Format(Val(nixIbwon(I).Chymd), "0000-00-00")) = True Then
                        bhREC.Initialize()
                        bhREC.Auto = 0
                        bhREC.wjAuto = wjREC.Auto
                        bhREC.Chart = wjREC.Chart
                        bhREC.Chymd = nixIbwon(I).Chymd
                        bhREC.Pibojumin = nixIbwon(I).Pibojumin
                        bhREC.Piboname = GetStr(nixIbwon(I).Piboname, 0)
                        ' When the insured name is blank, the converted patient name is used.
                        If Trim(bhREC.Piboname) = "" Then bhREC.Piboname = wjREC.Suname
                        bhREC.saupKiho = GetStr(nixIbwon(I).saupKiho, 0)
                        bhREC.Kwange = nixRelationSeek(nixIbwon(I).Kwange)
                        bhREC.Jungno = nixIbwon(I).Jungno
                        bhREC.Yuhyung = nixYuhyungSubSeek(nixIbwon(I).Yuhyung, bhREC.saupKiho)
                        bhREC.Jongbl = ihCodeKey
                        ' For type "05", Jongbl keeps its value only when it is 1, 2, 4, 7 or 9.
                        ' Any other value, e.g. "3", becomes 1; newChymd here just holds the
                        ' Jongbl text.
                        If Trim(bhREC.Yuhyung) = "05" Then
                            newChymd = Trim(bhREC.Jongbl)
                            Select Case newChymd
                                Case "1", "2", "4", "7", "9"
                                Case Else
                                    bhREC.Jongbl = 1
                            End Select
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
                        ' The bh key is looked up by chart, date and type right before the insert,
                        ' so what bhTableInsert receives depends on what bhAutoSeek finds for that
                        ' triple.
                        bhREC.Auto = bhAutoSeek(bhREC.Chart, bhREC.Chymd, bhREC.Yuhyung)
                        bhTableInsert(bhREC)
                        bhREC = Nothing
                        bhWritten = True
                    End If
                Next
                ' When none of the five slots had a valid date, a single bh record is written with
                ' the first-visit date, type "06" and saupKiho and Kwange set to "1".
                If bhWritten = False Then
                    bhREC.Initialize()
                    bhREC.Auto = 0
                    bhREC.wjAuto = wjREC.Auto
                    bhREC.Chart = wjREC.Chart
                    bhREC.Chymd = wjREC.Fymd
                    bhREC.Piboname = wjREC.Suname
                    bhREC.saupKiho = "1"
                    bhREC.Kwange = "1"
                    bhREC.Yuhyung = "06"
                    bhREC.encType = WSREC.Setup237
                    bhREC.Auto = bhAutoSeek(bhREC.Chart, bhREC.Chymd, bhREC.Yuhyung)
                    bhTableInsert(bhREC)
                    bhREC = Nothing
                End If
            End If
            wjREC = Nothing
            With motherForm.barSub
                ' Percent complete is pk over PCNT rounded by CLng, e.g. 3 of 8 is 37.5, which
                ' rounds to 38.
                .Value = CLng(pk / PCNT * 100)
                .Text = .Value & " %"
            End With
        Next
        dt = Nothing
        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' The setup entries "001" and "005" for the given Saup are read before the statement is built;
    ''' they fill pi_yoyangkiho and pi_hospital.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String, ByVal Ymd As String, ByVal Suname As String, ByVal Relationship As String)
        Dim sA As String = ServerSetupRead(Saup, "001")
        Dim inChoi As String = ServerSetupRead(Saup, "005")
        Dim sQ As String

        ' REPLACE INTO is MySQL syntax: a row matching an existing primary or unique key is
        ' deleted and the new one inserted, so repeated calls for the same key leave one row.
        sQ = " REPLACE INTO piinformation "
        sQ = sQ & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        sQ = sQ & " VALUES ( "
        ' Text values pass through MySqlHelper.EscapeString inside quotes, while Jumin is inserted
        ' unquoted as the expression returned by Encryptsql. pi_indate is the server's current
        ' time as yyyyMMddHHmmss text.
        sQ = sQ & " '" & MySqlHelper.EscapeString(Saup & "") & "', '" & MySqlHelper.EscapeString(sA & "") & "', " & Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString(Ymd & "") & "', '" & MySqlHelper.EscapeString(Suname & "") & "', '" & MySqlHelper.EscapeString(Relationship & "") & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        sQ = sQ & " NULL, '" & MySqlHelper.EscapeString(inChoi & "") & "', '', '', '', '', '' ) "
        ' The statement runs on the shared myCon connection against WSREC.DBDir.
        My_EXECUTE(myCon, sQ, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Codes map as 1 to "04", 2 and 3 to "07", 4 and 5 to "08", 6 and 7 to "04" with Gongsang set
    ''' to 1, 8 to "05" with Jongbl 1, and 9 to "05" with Jongbl 2. Anything else returns "06" with
    ''' saupKiho "1". ByRef outputs not named for a case are left as the caller passed them.
    ''' </summary>
    Private Function nixIbwonYuhyungSeek(ByVal nxYuhyung As Integer, Optional ByRef saupKiho As String = "", Optional ByRef Jongbl As String = "", Optional ByRef Gongsang As String = "0") As String
        Select Case nxYuhyung
            Case 1
                nixIbwonYuhyungSeek = "04"
            Case 2
                nixIbwonYuhyungSeek = "07"
            Case 3
                nixIbwonYuhyungSeek = "07"
            Case 4
                nixIbwonYuhyungSeek = "08"
            Case 5
                nixIbwonYuhyungSeek = "08"
            Case 6
                Gongsang = 1
                nixIbwonYuhyungSeek = "04"
            Case 7
                Gongsang = 1
                nixIbwonYuhyungSeek = "04"
            Case 8
                Jongbl = 1
                nixIbwonYuhyungSeek = "05"
            Case 9
                Jongbl = 2
                nixIbwonYuhyungSeek = "05"
            Case Else
                saupKiho = "1"
                nixIbwonYuhyungSeek = "06"
        End Select
    End Function
#End Region
End Class
