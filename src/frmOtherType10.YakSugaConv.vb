' Converts prescription rows read over a SqlClient connection (bs_prescribe, with dated prices
' from bs_prescribeday) into records for the ys, jk and yj tables reached through the shared
' connection myCon and WSREC.DBDir, then runs jinryoSugaConv. yakSugaConv drives a full run. It
' resets the parent form's progress display, calls TableExist for the three tables, adds an index
' through ysTableAlter, and then calls yakSugaConvOne with no code filter. For each source row,
' yakSugaConvOne builds one YsRecord, writes one JkRecord per dated price, or one with zero prices
' when no history exists, and links them with yjTableInsert.
Option Explicit On

Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports pelnodexModCommon
Imports pelnodexModComRecord


Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Adds index ysconvindex on ys_etc15, the column that yakSugaConvOne fills with the main code
    ''' joined to the union code.
    ''' </summary>
    Private Sub ysTableAlter(ByVal ysTbl As String)

        ' Errors are suppressed so that a failing ALTER, for example when the index name already
        ' exists on a repeated run, does not stop the conversion that follows.
        On Error Resume Next

        Dim SqlErr As Boolean

        Dim SqlStr As String = ""

        SqlStr = " ALTER TABLE ys "
        SqlStr = SqlStr & " ADD INDEX ysconvindex ( ys_etc15 ) "

        SqlErr = modCommon.My_EXECUTE(myCon, SqlStr, WSREC.DBDir)

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Runs the whole conversion, in order: table checks, index, prescription codes, then
    ''' jinryoSugaConv, each step starting from a cleared progress bar and labels.
    ''' </summary>
    Private Sub yakSugaConv(ByVal msCon As SqlClient.SqlConnection)

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' TableExist is called for each of the three target tables before any insert touches them.
        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "yj", True)

        Call Me.ysTableAlter("ys")

        ' No code filter is passed, so every qualifying bs_prescribe row is converted and the
        ' progress bar and labels are updated.
        Call yakSugaConvOne(msCon)

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call jinryoSugaConv(msCon)

        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "한 빛 정 보 (주)")

    End Sub

    ''' <summary>
    ''' With a non-empty sMainCD, only that main code's rows are converted and the progress bar and
    ''' label are left untouched.
    ''' </summary>
    Private Sub yakSugaConvOne(ByVal msCon As SqlClient.SqlConnection, _
                                  Optional ByVal sMainCD As String = "", _
                                  Optional ByVal sUnionCD As String = "")

        Dim YsTmp As modComRecord.YsRecord
        YsTmp = New modComRecord.YsRecord
        Dim JkTmp As modComRecord.JkRecord
        JkTmp = New modComRecord.JkRecord

        Dim PreRec As DataTable
        Dim JdRec As DataTable

        Dim sMainYak As String
        Dim sUnionYak As String
        Dim sTejang As String
        Dim sWechk As String
        Dim sGubunCd As String
        Dim sYoyangNo As String
        Dim sTrustGb As String
        Dim sCodeGb As String
        Dim sDanWi As String
        Dim sCorp As String
        Dim sTrustJin As String
        Dim sOrderYMD As String
        Dim sHanMyung As String
        Dim sEngMyung As String
        Dim sStartUnion As String = ""

        Dim intUnionCount As Integer = 0
        Dim sStr As String

        Dim SqlStr As String = ""

        Dim intTotRecNo As Integer
        Dim intEditRno As Integer

        SqlStr = " Select * FROM bs_prescribe "

        ' Rows whose gubuncd is '00' are never converted.
        SqlStr = SqlStr & " WHERE gubuncd <> '00' "

        If Trim(sMainCD) <> "" Then
            SqlStr = SqlStr & " AND maincd = '" & Replace(sMainCD, "'", "''") & "' "
        End If

        ' Ordering by maincd keeps rows of one main code together, which the union counter below
        ' depends on.
        SqlStr = SqlStr & " ORDER BY maincd ASC, ordate DESC "

        PreRec = MSSQL_SELECT(msCon, SqlStr, "")

        ' An empty result leaves all three tables unchanged.
        If PreRec.Rows.Count < 1 Then
            PreRec = Nothing
            Exit Sub
        End If

        intTotRecNo = (PreRec.Rows.Count)
        intEditRno = 0

        For Each PreRecRow As DataRow In PreRec.Rows

            Application.DoEvents()

            intEditRno = intEditRno + 1

            ' Appending "" turns a DBNull column into an empty string before Trim, so missing
            ' values never raise here.
            sMainYak = Trim(PreRecRow("maincd") & "")
            sUnionYak = Trim(PreRecRow("unioncd") & "")
            sGubunCd = Strings.Left(Trim(PreRecRow("gubuncd") & ""), 2)
            sTrustGb = Trim(PreRecRow("trustgb") & "")
            sCodeGb = Trim(PreRecRow("codegb") & "")
            sDanWi = Trim(PreRecRow("unit") & "")
            sTejang = Trim(PreRecRow("maincd1") & "")
            sCorp = Trim(PreRecRow("corpname") & "")
            sTrustJin = Trim(PreRecRow("trustjin") & "")
            sOrderYMD = Trim(PreRecRow("ordate") & "")
            sHanMyung = GetStr(Trim(PreRecRow("hanname") & ""), 0)
            sEngMyung = GetStr(Trim(PreRecRow("engname") & ""), 0)

            sWechk = ""

            ' The wechk flag becomes "3" when the main code or the union code starts with "/", or
            ' when trustgb is "1", and is then copied into all three category fields of the jk
            ' rows.
            If Strings.Left(sMainYak, 1) = "/" Or Trim(sTrustGb) = "1" Then
                sWechk = "3"
            Else
                If Strings.Left(sUnionYak, 1) = "/" Then
                    sWechk = "3"
                End If
            End If

            ' The counter restarts at each new main code: rows with maincd A, A, B get counts 1,
            ' 2, 1, which feed kcomCodeMake so that codes differ within one main code.
            If Trim(sStartUnion) <> Trim(sMainYak) Then
                sStartUnion = Trim(sMainYak)
                intUnionCount = 0
            End If
            intUnionCount = intUnionCount + 1

            sYoyangNo = "1"

            YsTmp.Initialize()

            YsTmp.Code = kcomCodeMake(sMainyak, intUnionCount, sUnionYak)   '약수가 생성
            YsTmp.Yakgu = sCodeGb

            YsTmp.hmCode = kcomHmcodeSeek(sGubunCD, YsTmp.Yakgu, sYoyangNo, sDanwi, sTejang)    '행위코드

            ' A row whose action code cannot be resolved is skipped entirely, with no ys, jk or yj
            ' record and no progress update.
            If Trim(YsTmp.hmCode) = "" Then
                GoTo nextMainRec
            End If

            YsTmp.Sutakgu = ""
            YsTmp.Yoyangno = ""
            YsTmp.Bunryu = Trim(PreRecRow("groupcnt") & "")
            YsTmp.Danwi = sDanwi
            YsTmp.DCode = ""

            ' Action code 0310 gets 3 for both Ilto and Haesu, and every other code gets 1. Day is
            ' 1 for all codes.
            If Trim(YsTmp.hmCode) = "0310" Then  'jk-수가
                YsTmp.Ilto = CStr(3)
                YsTmp.Haesu = CStr(3)
                YsTmp.Day = CStr(1)
            Else
                YsTmp.Ilto = CStr(1)
                YsTmp.Haesu = CStr(1)
                YsTmp.Day = CStr(1)
            End If

            ' Only prefixes 03, 04, 06, 09, 10, 11 and 12 set buCode. Any other prefix keeps the
            ' value left by Initialize.
            Select Case Strings.Left(YsTmp.hmCode, 2)  'bubuncode
                Case "03"
                    YsTmp.buCode = "01"
                Case "04"
                    YsTmp.buCode = "02"
                Case "06"
                    YsTmp.buCode = "04"
                Case "09"
                    YsTmp.buCode = "03"
                Case "10", "11", "12"
                    YsTmp.buCode = "05"
            End Select

            YsTmp.skCode = ""  'sksugajung.rowtext.2
            YsTmp.Yewe = Trim(PreRecRow("eyoecd") & "")

            ' This is a string comparison, so "", "0" and "05" are all below "1" and are cleared,
            ' as is "99", while "10" is kept.
            If Trim(YsTmp.Yewe) < "1" Or Trim(YsTmp.Yewe) = "99" Then
                YsTmp.Yewe = "" ' "일반"
            End If

            YsTmp.gmCode = ""
            YsTmp.Amp = ""
            YsTmp.DayCheck = CStr(0)
            YsTmp.HaesuCheck = CStr(0)

            YsTmp.Yongbup = ""
            YsTmp.Jobang = ""
            YsTmp.Chamgo = ""
            YsTmp.Sungbun = ""
            YsTmp.UserName = ""

            YsTmp.Minwg = CStr(0)
            YsTmp.Maxwg = CStr(0)
            YsTmp.Addwg = CStr(0)
            YsTmp.MinIlto = CStr(0)
            YsTmp.AddIlto = CStr(0)

            YsTmp.WeChk = ""
            YsTmp.Etc1 = ""
            YsTmp.Etc2 = ""

            ' Etc3 is a 14-character flag string. Only the first position changes, to "1" when
            ' imbec is "1".
            YsTmp.Etc3 = "00000000000000"

            If Trim(CStr(PreRecRow("imbec") & "")) = "1" Then
                YsTmp.Etc3 = "10000000000000"
            End If

            YsTmp.Jinchal = ""
            YsTmp.MaxIlto = CStr(0)
            YsTmp.Etc4 = ""
            YsTmp.Etc5 = ""
            YsTmp.Etc6 = ""

            ' The concatenated main and union code is what the ysconvindex index covers.
            YsTmp.Etc15 = sMainYak & sUnionYak

            ' For action prefixes 03 or 04 with Yakgu 3, Bunryu, Sungbun and gmCode are passed to
            ' yakgaSeekFromYs together with the union code.
            If (Trim(Strings.Left(YsTmp.hmCode, 2)) = "03" Or Trim(Strings.Left(YsTmp.hmCode, 2)) = "04") And Trim(YsTmp.Yakgu) = "3" Then
                Call modOtherConversion.yakgaSeekFromYs(sUnionYak, YsTmp.Bunryu, YsTmp.Sungbun, YsTmp.gmCode)
            End If

            ' Only an all-numeric 8-character prefix of the company name is used. For example,
            ' "12345678XYZ" gives "12345678", while "ABC..." gives "" and skips the block below.
            sStr = Strings.Left(sCorp, 8)
            If Not IsNumeric(sStr) Then
                sStr = ""
            End If

            If Trim(sStr) <> "" Then

                Select Case Trim(sTrustJin)
                    Case "1"
                        ' Only trustjin 1 rows with action prefix 09, Yakgu 1 and a tejang other
                        ' than D, E or F take the company prefix as Yoyangno and get a Sutakgu
                        ' from dpCodeSeek. Trustjin 2 changes nothing.
                        If Strings.Left(YsTmp.hmCode, 2) = "09" And Trim(YsTmp.Yakgu) = "1" Then
                            Select Case UCase(sTejang)
                                Case "D", "E", "F"

                                Case Else
                                    YsTmp.Yoyangno = sStr
                                    YsTmp.Sutakgu = dpCodeSeek("01", YsTmp.Yoyangno, True)
                                    ' CStr formats using the current culture, so this yields "1.1"
                                    ' or "1,1" depending on the machine's settings.
                                    YsTmp.Ilto = CStr(1.1)
                                    sYoyangNo = "1"
                            End Select
                        End If
                    Case "2"

                End Select

            End If

            If Trim(sMainCD) = "" Then
                motherForm.lblInfoSub.Text = "약수가 변환 => 약수가코드:" & YsTmp.Code & " 약수가명칭:" & sHanMyung
            End If

            YsTmp.Etc4 = "0"
            ' For Yakgu 1 with a union code, the code first checks whether jk already holds a row
            ' whose code equals its ycode for that union code.
            If Trim(YsTmp.Yakgu) = "1" And Trim(sUnionYak) <> "" Then
                SqlStr = " SELECT jk_code FROM jk "
                SqlStr = SqlStr & " WHERE jk_code = jk_ycode "
                ' Backslashes are doubled as well as quotes, since MySQL string literals treat a
                ' backslash as an escape by default.
                SqlStr = SqlStr & " AND jk_ycode = '" & Replace(Replace(sUnionYak, "\", "\\"), "'", "''") & "'"

                JdRec = My_SELECT(myCon, SqlStr, WSREC.DBDir)

                ' When such a row exists, only sugaAdd is called and no ys, jk or yj record is
                ' written for this source row. The progress bar is also not updated. Otherwise
                ' Etc4 becomes "1" to mark the new record.
                If JdRec.Rows.Count > 0 Then
                    JdRec = Nothing
                    Call modOtherConversion.sugaAdd(YsTmp.Code, _
                                   sUnionYak, YsTmp.Sutakgu, YsTmp.Yoyangno, "", _
                                   sYoyangNo, YsTmp.Ilto, YsTmp.Haesu, YsTmp.Day)
                    GoTo nextMainrec
                Else
                    JdRec = Nothing
                    YsTmp.Etc4 = "1"
                End If
            End If

            Call modOtherConversion.ysTableInsert(YsTmp)

            ' The price history is matched on both main and union code, oldest date first.
            SqlStr = " SELECT * FROM bs_prescribeday "
            SqlStr = SqlStr & " WHERE maincd = '" & Replace(sMainYak, "'", "''") & "' "
            SqlStr = SqlStr & " AND unioncd = '" & Replace(sUnionYak, "'", "''") & "' "
            SqlStr = SqlStr & " ORDER BY adate ASC "

            JdRec = MSSQL_SELECT(msCon, SqlStr, "")

            ' Without history, one jk row is written dated with the prescription's order date and
            ' with all prices zero.
            If JdRec.Rows.Count < 1 Then
                JkTmp.Initialize()

                JkTmp.Code = Trim(YsTmp.Code)
                JkTmp.Ymd = sOrderYMD
                JkTmp.yCode = sUnionYak
                JkTmp.KorMyung = sHanMyung
                ' The Korean name falls back to the English name, and EngMyung then copies
                ' whichever was chosen.
                If Trim(JkTmp.KorMyung) = "" Then
                    JkTmp.KorMyung = sEngMyung
                End If
                JkTmp.EngMyung = Trim(JkTmp.KorMyung)

                JkTmp.Tejang = CStr(0)
                JkTmp.boGu = sWechk
                JkTmp.jbGu = sWechk
                JkTmp.sjGu = sWechk

                JkTmp.BoGasan = sYoyangNo
                JkTmp.JbGasan = sYoyangNo
                JkTmp.SjGasan = sYoyangNo

                JkTmp.GhCheck = ""
                JkTmp.Smcheck = ""
                JkTmp.NaiCheck = ""
                JkTmp.Xraycheck = ""
                JkTmp.MaCheck = ""
                JkTmp.yCodeCheck = ""

                JkTmp.BoDanga = CStr(0)
                JkTmp.BoKDanga = CStr(0)
                JkTmp.Bosdanga = CStr(0)
                JkTmp.jbDanga = CStr(0)
                JkTmp.Jbkdanga = CStr(0)
                JkTmp.Jbsdanga = CStr(0)
                JkTmp.ilDanga = CStr(0)

                JkTmp.NoinCheck = ""
                JkTmp.Extend = ""
                JkTmp.Daeche = ""
                JkTmp.UserName = ""

                JkTmp.AddPct = "0"
                JkTmp.MinusPct = "0"

                JkTmp.Etc1 = ""
                JkTmp.Etc2 = ""
                JkTmp.Etc3 = ""
                JkTmp.Dur = ""
                JkTmp.Age = ""
                JkTmp.AgeDanwi = ""
                JkTmp.Tejang = CStr(0)

                ' For action prefixes 03 or 04 with Yakgu 3, yakgaSeekFromJk receives the union
                ' code, the date, Tejang and BoKDanga.
                If (Trim(Strings.Left(YsTmp.hmCode, 2)) = "03" Or Trim(Strings.Left(YsTmp.hmCode, 2)) = "04") And Trim(YsTmp.Yakgu) = "3" Then
                    Call modOtherConversion.yakgaSeekFromJk(JkTmp.yCode, JkTmp.Ymd, JkTmp.Tejang, "", "", "", JkTmp.BoKDanga)
                End If

                Call modOtherConversion.jkTableInsert(JkTmp)
            Else

                For Each JdRecRow As DataRow In JdRec.Rows

                    ' These assignments convert the column values implicitly, so a DBNull price
                    ' raises an error here instead of becoming zero.
                    Dim unitprc As Double = JdRecRow("unitprc")
                    Dim jinprc As Double = JdRecRow("jinprc")
                    Dim addprc As Double = JdRecRow("addprc")
                    Dim genprc As Double = JdRecRow("genprc")

                    JkTmp.Initialize()

                    JkTmp.Code = Trim(YsTmp.Code)
                    ' Each history row produces its own jk record dated by its adate.
                    JkTmp.Ymd = Trim(JdRecRow("adate") & "")
                    JkTmp.yCode = sUnionYak
                    JkTmp.KorMyung = sHanMyung
                    If Trim(JkTmp.KorMyung) = "" Then
                        JkTmp.KorMyung = sEngMyung
                    End If
                    JkTmp.EngMyung = Trim(JkTmp.KorMyung)

                    JkTmp.Tejang = CStr(0)
                    JkTmp.boGu = sWechk
                    JkTmp.jbGu = sWechk
                    JkTmp.sjGu = sWechk

                    JkTmp.BoGasan = sYoyangNo
                    JkTmp.JbGasan = sYoyangNo
                    JkTmp.SjGasan = sYoyangNo

                    JkTmp.GhCheck = ""
                    JkTmp.Smcheck = ""
                    JkTmp.NaiCheck = ""
                    JkTmp.Xraycheck = ""
                    JkTmp.MaCheck = ""
                    JkTmp.yCodeCheck = ""

                    ' The unit price goes into BoDanga, jbDanga and ilDanga, while the other price
                    ' fields stay zero.
                    JkTmp.BoDanga = CStr(unitprc)
                    JkTmp.BoKDanga = CStr(0)
                    JkTmp.Bosdanga = CStr(0)
                    JkTmp.jbDanga = CStr(unitprc)
                    JkTmp.Jbkdanga = CStr(0)
                    JkTmp.Jbsdanga = CStr(0)
                    JkTmp.ilDanga = CStr(unitprc)

                    JkTmp.NoinCheck = ""
                    JkTmp.Extend = ""
                    JkTmp.Daeche = ""
                    JkTmp.UserName = ""

                    JkTmp.AddPct = "0"
                    JkTmp.MinusPct = "0"

                    JkTmp.Etc1 = ""
                    JkTmp.Etc2 = ""
                    JkTmp.Etc3 = ""
                    JkTmp.Dur = ""
                    JkTmp.Age = ""
                    JkTmp.AgeDanwi = ""
                    JkTmp.Tejang = CStr(0)

                    If (Trim(Strings.Left(YsTmp.hmCode, 2)) = "03" Or Trim(Strings.Left(YsTmp.hmCode, 2)) = "04") And Trim(YsTmp.Yakgu) = "3" Then
                        Call modOtherConversion.yakgaSeekFromJk(JkTmp.yCode, JkTmp.Ymd, JkTmp.Tejang, "", "", "", JkTmp.BoKDanga)
                    End If

                    Call modOtherConversion.jkTableInsert(JkTmp)

                Next
            End If

            ' yjTableInsert below receives JkTmp as last filled. With history, that is the
            ' latest-dated row because of the ascending adate order.
            JdRec = Nothing

            '맵칼럼생성
            Call modOtherConversion.yjTableInsert(YsTmp, JkTmp)

            ' The percentage counts every row read, including skipped ones. For example, row 50 of
            ' 200 shows 25 %.
            If Trim(sMainCD) = "" Then
                With motherForm.barSub
                    .Value = CLng(intEditRno / intTotRecNo * 100)
                    .Text = .Value & " %"
                End With
            End If

            '/////////////////////////////////////////////////////////

nextMainRec:
        Next

        ' Releases the source table once all rows have been processed.
        PreRec = Nothing
    End Sub

End Class
