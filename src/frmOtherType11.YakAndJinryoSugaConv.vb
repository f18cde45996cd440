' Converts prescription code rows from an SQL Server source (bs_prescribe with its bs_prescribeday
' price rows, plus the codes listed in mdh_prescribe) into the local ys, jk and yj tables, showing
' progress on the parent form. yakSugaConv checks the three target tables and then runs two
' passes. The first pass sends every eligible bs_prescribe row through yakSugaConvOne. The second
' pass, jinryoSugaConv, calls yakSugaConvOne again for each distinct code in mdh_prescribe. The
' source is read through the msCon argument, while target lookups and inserts use myCon and
' WSREC.DBDir. Both passes share motherForm's progress bar and labels.
Imports pelnodexModCommon
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord
Imports pelnodexModComRecord.modComRecord

Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' The target tables are checked before any conversion runs. The progress bar and labels are
    ''' reset before each pass because both passes write to the same controls. bs_prescribe rows
    ''' handled in the first pass are read again in the second pass whenever their code appears in
    ''' mdh_prescribe.
    ''' </summary>
    Private Sub yakSugaConv(ByVal msCon As SqlClient.SqlConnection)

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "yj", True)

        Call Me.yakSugaConvOne(msCon, "", "")

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        Call Me.jinryoSugaConv(msCon)

        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "한 빛 시 스 템 (주)")

    End Sub

    ''' <summary>
    ''' An empty sMainCD converts every eligible row and updates the label and progress bar itself.
    ''' A non-empty sMainCD limits the query to that maincd and leaves progress reporting to the
    ''' caller. sUnionCD is read only in the sBoGbn test.
    ''' </summary>
    Private Sub yakSugaConvOne(ByVal msCon As SqlClient.SqlConnection, Optional ByVal sMainCD As String = "", Optional ByVal sUnionCD As String = "")

        Dim YsRecord As YsRecord = Nothing
        Dim JkRecord As JkRecord = Nothing

        Dim sCode As String
        Dim sUnion As String, sHmCode As String
        Dim sYakGbn As String
        Dim sTrustGbn As String, sCodeGbn As String, sUnit As String
        Dim sBoGbn As String, sJungeGbn As String
        Dim sOrDate As String
        Dim yName As String, yEName As String
        Dim sYoyangNo As String, sCorpName As String
        Dim sJin As String

        Dim strSQL As String
        Dim dt As DataTable = Nothing
        Dim dtJk As DataTable = Nothing
        Dim AllCount As Integer
        Dim mCount As Integer

        YsRecord = New YsRecord
        JkRecord = New JkRecord

        ' Rows with gubuncd '00' are excluded. The ordering groups each maincd's rows by ordate
        ' and then unioncd, so they are processed in that order.
        strSQL = " Select * FROM bs_prescribe "
        strSQL += " WHERE gubuncd <> '00' "
        If Trim(sMainCD) <> "" Then
            strSQL += " AND maincd = '" & Replace(sMainCD, "'", "''") & "' "
        End If
        strSQL += " ORDER BY maincd ASC, ordate ASC, unioncd ASC "

        dt = MSSQL_SELECT(msCon, strSQL, "")
        ' If no row matches, the method returns without touching the progress controls.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If

        AllCount = dt.Rows.Count
        mCount = 0

        For Each dr As DataRow In dt.Rows

            ' Yields to the message loop on each row so the label and bar repaint during a long
            ' run.
            Application.DoEvents()

            mCount = mCount + 1

            sCode = Trim(dr("maincd") & "")
            sUnion = Trim(dr("unioncd") & "")
            sYakGbn = Trim(dr("gubuncd") & "")

            ' Only the first two characters of gubuncd are kept; they are passed to kcomHmcodeSeek
            ' as sYakGbn.
            sYakGbn = Microsoft.VisualBasic.Left(sYakGbn, 2)
            sTrustGbn = Trim(dr("trustgb") & "")
            sCodeGbn = Trim(dr("codegb") & "")
            sUnit = Trim(dr("unit") & "")
            sHmCode = Trim(dr("maincd1") & "")
            sCorpName = Trim(dr("corpname") & "")
            sJin = Trim(dr("trustjin") & "")
            sOrDate = Trim(dr("ordate") & "")
            yName = modCommon.GetStr(Trim(dr("hanname") & ""), 0)
            yEName = modCommon.GetStr(Trim(dr("engname") & ""), 0)

            ' sBoGbn is "3" when the main code starts with "/", when trustgb is "1", or when the
            ' sUnionCD argument starts with "/". Otherwise it stays empty. It is copied into boGu,
            ' jbGu and sjGu on every jk row.
            sBoGbn = ""
            If Microsoft.VisualBasic.Left(sCode, 1) = "/" Or Trim(sTrustGbn) = "1" Then
                sBoGbn = "3"
            ElseIf Microsoft.VisualBasic.Left(sUnionCD, 1) = "/" Then
                sBoGbn = "3"
            End If
            ' sJungeGbn feeds the three *Gasan fields on jk rows and the sugaAdd call.
            sJungeGbn = "1"
            '//////////////////////////////////////////////////////////
            'ACCOUNT_YS TABLE CONVERSION////////////////////////////
            YsRecord.Initialize()
            ' The stored code and hmCode are both derived through lookup methods on this form, not
            ' copied from the row.
            YsRecord.Code = Me.kcomCodeSeek(sCode)
            YsRecord.Yakgu = sCodeGbn
            YsRecord.hmCode = Me.kcomHmcodeSeek(sYakGbn, YsRecord.Yakgu, sJungeGbn, sUnit, sHmCode)
            ' An empty hmCode skips the row completely: no ys, jk or yj insert and no progress
            ' update. If the last rows are skipped, the bar can stop short of 100.
            If Trim(YsRecord.hmCode) = "" Then GoTo NoConversion
            YsRecord.Sutakgu = ""
            YsRecord.Yoyangno = ""
            YsRecord.Bunryu = Trim(dr("groupcnt") & "")
            YsRecord.Danwi = sUnit
            YsRecord.DCode = ""

            ' An hmCode of exactly "0310" gets Ilto 3 and Haesu 3. Every other code gets 1 and 1.
            ' Day is 1 in both cases.
            If Trim(YsRecord.hmCode) = "0310" Then
                YsRecord.Ilto = 3
                YsRecord.Haesu = 3
                YsRecord.Day = 1
            Else
                YsRecord.Ilto = 1
                YsRecord.Haesu = 1
                YsRecord.Day = 1
            End If

            ' buCode comes from the first two characters of hmCode; for example, "0910" gives
            ' "03". Prefixes not listed here leave buCode as Initialize set it.
            Select Case Microsoft.VisualBasic.Left(YsRecord.hmCode, 2)
                Case "03"
                    YsRecord.buCode = "01"
                Case "04"
                    YsRecord.buCode = "02"
                Case "06"
                    YsRecord.buCode = "04"
                Case "09"
                    YsRecord.buCode = "03"
                Case "10", "11", "12"
                    YsRecord.buCode = "05"
            End Select
            YsRecord.skCode = ""
            YsRecord.Yewe = Trim(dr("eyoecd") & "")
            ' This is a string comparison. Values such as "", "0" or "05" sort below "1" and are
            ' cleared, and "99" is cleared explicitly. A value like "12" is kept.
            If Trim(YsRecord.Yewe) < "1" Or Trim(YsRecord.Yewe) = "99" Then
                YsRecord.Yewe = ""
            End If
            YsRecord.gmCode = ""
            YsRecord.Amp = ""
            YsRecord.DayCheck = 0
            YsRecord.HaesuCheck = 0
            YsRecord.Yongbup = ""
            YsRecord.Jobang = ""
            YsRecord.Chamgo = ""
            YsRecord.Sungbun = ""
            YsRecord.UserName = ""
            YsRecord.Minwg = 0
            YsRecord.Maxwg = 0
            YsRecord.Addwg = 0
            YsRecord.MinIlto = 0
            YsRecord.AddIlto = 0
            YsRecord.WeChk = ""
            YsRecord.Etc1 = ""
            YsRecord.Etc2 = ""
            ' Etc3 is a 14-character flag string. Only its first character changes, becoming "1"
            ' when imbec is "1".
            YsRecord.Etc3 = "00000000000000"
            If Trim(dr("imbec") & "") = "1" Then
                YsRecord.Etc3 = "10000000000000"
            End If
            YsRecord.Jinchal = ""
            YsRecord.MaxIlto = 0
            YsRecord.Etc4 = ""
            YsRecord.Etc5 = ""
            YsRecord.Etc6 = ""
            ' When the hmCode prefix is 03 or 04 and Yakgu is "3", the union code, Bunryu, Sungbun
            ' and gmCode are passed to yakgaSeekFromYs.
            If (Trim(Microsoft.VisualBasic.Left(YsRecord.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(YsRecord.hmCode, 2)) = "04") And Trim(YsRecord.Yakgu) = "3" Then
                Call modOtherConversion.yakgaSeekFromYs(sUnion, YsRecord.Bunryu, YsRecord.Sungbun, YsRecord.gmCode)
            End If
            '//////////////약수가20140901/////////////////////////////////
            sYoyangNo = Microsoft.VisualBasic.Left(sCorpName, 8)
            ' sYoyangNo is the first eight characters of corpname, kept only if they are numeric.
            ' For example, "12345678 clinic" gives "12345678", while "1234 ab" gives "".
            If Not (IsNumeric(sYoyangNo)) Then
                sYoyangNo = ""
            End If
            If Trim(sYoyangNo) <> "" Then
                ' Only trustjin "1" changes the record, and only for hmCode prefix 09 with Yakgu
                ' "1" and a maincd1 other than D, E or F. That case sets Yoyangno and Sutakgu
                ' (looked up through dpCodeSeek) and sets Ilto to 1.1. Values "2" and others leave
                ' the record unchanged.
                Select Case Trim(sJin)
                    Case "1"
                        If Microsoft.VisualBasic.Left(YsRecord.hmCode, 2) = "09" And Trim(YsRecord.Yakgu) = "1" Then
                            Select Case UCase(sHmCode)
                                Case "D", "E", "F"
                                    '일반 조제약
                                Case Else
                                    YsRecord.Yoyangno = sYoyangNo
                                    YsRecord.Sutakgu = modOtherConversion.dpCodeSeek("01", YsRecord.Yoyangno, True)
                                    YsRecord.Ilto = 1.1
                                    sJungeGbn = "1"
                            End Select
                        End If
                    Case "2"
                    Case Else
                End Select
            End If

            ' The per-row label is updated only in a full run.
            If Trim(sMainCD) = "" Then
                motherForm.lblInfoSub.Text = "약수가 변환 => 약수가코드:" & YsRecord.Code & " 약수가명칭:" & yName
            End If

            ' Etc4 defaults to "0". For Yakgu "1", the local jk table is checked for a row whose
            ' jk_code and jk_ycode both equal the union code. If one exists, the code is
            ' registered through sugaAdd and the ys, jk and yj inserts are skipped. Otherwise Etc4
            ' becomes "1".
            YsRecord.Etc4 = "0"
            If Trim(YsRecord.Yakgu) = "1" Then
                strSQL = " SELECT jk_code FROM jk "
                strSQL += " WHERE jk_code = jk_ycode "
                strSQL += " AND jk_ycode = '" & Replace(sUnion, "'", "''") & "'"
                dtJk = My_SELECT(myCon, strSQL, WSREC.DBDir)
                If dtJk.Rows.Count > 0 Then
                    dtJk = Nothing
                    Call modOtherConversion.sugaAdd(YsRecord.Code, sUnion, YsRecord.Sutakgu, YsRecord.Yoyangno, "", sJungeGbn, YsRecord.Ilto, YsRecord.Haesu, YsRecord.Day)
                    GoTo NoConversion
                End If
                dtJk = Nothing
                YsRecord.Etc4 = "1"
            End If
            ' A ys row is inserted for every source row that reaches this point.
            Call modOtherConversion.ysTableInsert(YsRecord)

            '///////////////////////////////////////////////////////////////////////////////////

            strSQL = " SELECT * FROM bs_prescribeday "
            ' The price history for this code and union pair is read in date order, so jk rows are
            ' inserted oldest first.
            strSQL += " WHERE maincd = '" & Replace(sCode, "'", "''") & "' "
            strSQL += " AND unioncd = '" & Replace(sUnion, "'", "''") & "' "
            strSQL += " ORDER BY adate ASC "

            dtJk = MSSQL_SELECT(msCon, strSQL, "")

            ' Without history, a single jk row is written, dated with the prescription's ordate,
            ' with all unit prices at zero.
            If dtJk.Rows.Count < 1 Then
                JkRecord.Initialize()
                JkRecord.Code = Trim(YsRecord.Code)
                JkRecord.Ymd = sOrDate
                JkRecord.yCode = sUnion
                JkRecord.KorMyung = yName
                If Trim(JkRecord.KorMyung) = "" Then JkRecord.KorMyung = yEName
                JkRecord.EngMyung = Trim(JkRecord.KorMyung)
                JkRecord.Tejang = 0
                JkRecord.boGu = sBoGbn
                JkRecord.jbGu = sBoGbn
                JkRecord.sjGu = sBoGbn

                JkRecord.BoGasan = sJungeGbn
                JkRecord.JbGasan = sJungeGbn
                JkRecord.SjGasan = sJungeGbn
                JkRecord.GhCheck = ""
                JkRecord.Smcheck = ""
                JkRecord.NaiCheck = ""
                JkRecord.Xraycheck = ""
                JkRecord.MaCheck = ""
                JkRecord.yCodeCheck = ""

                JkRecord.BoDanga = 0
                JkRecord.BoKDanga = 0
                JkRecord.Bosdanga = 0

                JkRecord.jbDanga = 0
                JkRecord.Jbkdanga = 0
                JkRecord.Jbsdanga = 0

                JkRecord.ilDanga = 0
                JkRecord.NoinCheck = ""
                JkRecord.Extend = ""
                JkRecord.Daeche = ""
                JkRecord.UserName = ""
                JkRecord.AddPct = "0"
                JkRecord.MinusPct = "0"
                JkRecord.Etc1 = ""
                JkRecord.Etc2 = ""
                JkRecord.Etc3 = ""
                JkRecord.Dur = ""
                JkRecord.Age = ""
                JkRecord.AgeDanwi = ""
                JkRecord.Tejang = 0

                ' For prefix 03 or 04 with Yakgu "3", yCode, Ymd, Tejang and BoKDanga are passed
                ' to yakgaSeekFromJk before the insert.
                If (Trim(Microsoft.VisualBasic.Left(YsRecord.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(YsRecord.hmCode, 2)) = "04") And Trim(YsRecord.Yakgu) = "3" Then
                    Call modOtherConversion.yakgaSeekFromJk(JkRecord.yCode, JkRecord.Ymd, JkRecord.Tejang, "", "", "", JkRecord.BoKDanga)
                End If

                Call modOtherConversion.jkTableInsert(JkRecord)
            Else

                ' With history, one jk row is written per dated price row.
                For Each dr1 As DataRow In dtJk.Rows

                    Dim nUnitPrc As Double
                    Dim nJinPrc As Double
                    Dim nAddPrc As Double
                    Dim nGenPrc As Double

                    nUnitPrc = dr1("unitprc")
                    nJinPrc = dr1("jinprc")
                    nAddPrc = dr1("addprc")
                    nGenPrc = dr1("genprc")

                    ' The same JkRecord object is reused, so Initialize clears the previous
                    ' iteration's values before each row is filled.
                    JkRecord.Initialize()
                    JkRecord.Code = Trim(YsRecord.Code)
                    JkRecord.Ymd = Trim(dr1("adate") & "")
                    JkRecord.yCode = sUnion
                    JkRecord.KorMyung = yName
                    If Trim(JkRecord.KorMyung) = "" Then JkRecord.KorMyung = yEName
                    JkRecord.EngMyung = Trim(JkRecord.KorMyung)
                    JkRecord.Tejang = 0
                    JkRecord.boGu = sBoGbn
                    JkRecord.jbGu = sBoGbn
                    JkRecord.sjGu = sBoGbn

                    JkRecord.BoGasan = sJungeGbn
                    JkRecord.JbGasan = sJungeGbn
                    JkRecord.SjGasan = sJungeGbn
                    JkRecord.GhCheck = ""
                    JkRecord.Smcheck = ""
                    JkRecord.NaiCheck = ""
                    JkRecord.Xraycheck = ""
                    JkRecord.MaCheck = ""
                    JkRecord.yCodeCheck = ""

                    ' unitprc becomes the price in BoDanga, jbDanga and ilDanga alike.
                    JkRecord.BoDanga = nUnitPrc
                    JkRecord.BoKDanga = 0
                    JkRecord.Bosdanga = 0

                    JkRecord.jbDanga = nUnitPrc
                    JkRecord.Jbkdanga = 0
                    JkRecord.Jbsdanga = 0

                    JkRecord.ilDanga = nUnitPrc
                    JkRecord.NoinCheck = ""
                    JkRecord.Extend = ""
                    JkRecord.Daeche = ""
                    JkRecord.UserName = ""
                    JkRecord.AddPct = "0"
                    JkRecord.MinusPct = "0"
                    JkRecord.Etc1 = ""
                    JkRecord.Etc2 = ""
                    JkRecord.Etc3 = ""
                    JkRecord.Dur = ""
                    JkRecord.Age = ""
                    JkRecord.AgeDanwi = ""
                    JkRecord.Tejang = 0

                    If (Trim(Microsoft.VisualBasic.Left(YsRecord.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(YsRecord.hmCode, 2)) = "04") And Trim(YsRecord.Yakgu) = "3" Then
                        Call modOtherConversion.yakgaSeekFromJk(JkRecord.yCode, JkRecord.Ymd, JkRecord.Tejang, "", "", "", JkRecord.BoKDanga)
                    End If
                    Call modOtherConversion.jkTableInsert(JkRecord)
                Next
            End If

            dtJk = Nothing
            ' yjTableInsert receives the ys record and whatever JkRecord last held. With history
            ' rows dated A and B, that is B's jk row. Without history, it is the single default
            ' row.
            Call modOtherConversion.yjTableInsert(YsRecord, JkRecord)

            If Trim(sMainCD) = "" Then
                With motherForm.barSub
                    ' Percent is rows seen over total rows, rounded by CLng. For example, 37 of
                    ' 200 gives 18.5, which CLng rounds to 18 because it rounds halves to even.
                    .Value = CLng((mCount / AllCount) * 100)
                    .Text = .Value & " %"
                End With
            End If

' Jump target for skipped rows; the loop simply moves to the next source row.
NoConversion:
        Next

        dt = Nothing

    End Sub


    ''' <summary>
    ''' Reads the distinct codes in mdh_prescribe and converts each through yakSugaConvOne, which
    ''' picks only that code's bs_prescribe rows with gubuncd other than '00'. Codes of exactly
    ''' three characters starting with "G" are skipped: "G12" is skipped, but "G123" is converted.
    ''' The bar advances for every code, whether skipped or not.
    ''' </summary>
    Private Sub jinryoSugaConv(ByVal msCon As SqlClient.SqlConnection)
        Dim dt As DataTable = Nothing
        Dim strSQL As String, sCode As String
        Dim AllCount As Integer
        Dim mCount As Integer

        mCount = 0
        strSQL = " SELECT DISTINCT maincd FROM mdh_prescribe "
        dt = MSSQL_SELECT(msCon, strSQL, "")
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If
        AllCount = dt.Rows.Count

        For Each dr As DataRow In dt.Rows

            Application.DoEvents()

            mCount = mCount + 1
            sCode = Trim(dr("maincd") & "")

            If Not (Microsoft.VisualBasic.Left(sCode, 1) = "G" And Len(sCode) = 3) Then
                Call Me.yakSugaConvOne(msCon, sCode, "")
                ' The label is set after the conversion call, so it shows the code just finished.
                motherForm.lblInfoSub.Text = "진료내역 약수가 변환 => 약수가코드:" & sCode
            End If
            With motherForm.barSub
                .Value = CLng((mCount / AllCount) * 100)
                .Text = .Value & " %"
            End With
        Next

        dt.Dispose()

        dt = Nothing

    End Sub


    ''' <summary>
    ''' Looks up gb_group in the local groupbase table for an exact match on all four values. It
    ''' returns the first returned row's value, trimmed, or "" when nothing matches. Single quotes
    ''' in each value are doubled so they stay inside the SQL literals.
    ''' </summary>
    Private Function groupSeekFromName(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, ByVal groupName As String) As String
        Dim dt As DataTable = Nothing
        Dim strSQL As String

        strSQL = " SELECT gb_group FROM groupbase "
        strSQL += " WHERE gb_section = '" & Replace(Section, "'", "''") & "' "
        strSQL += " AND gb_gubun = '" & Replace(Gubun, "'", "''") & "' "
        strSQL += " AND gb_index = '" & Replace(groupIndex, "'", "''") & "' "
        strSQL += " AND gb_groupname = '" & Replace(groupName, "'", "''") & "' "

        dt = My_SELECT(myCon, strSQL, WSREC.DBDir)

        If dt.Rows.Count < 1 Then
            groupSeekFromName = ""
            Exit Function
        End If

        groupSeekFromName = Trim(dt.Rows(0)("gb_group") & "")
    End Function

End Class
