' Converts source records read over an SQL Server connection into the local ys, jk and yj tables.
' The source is a joined master/unit table pair, plus a price-history table keyed by source code.
' Each qualifying joined row becomes one YsRecord, built from mapped columns and a derived item
' code. That record is either folded into an existing entry through sugaAdd, or written with
' ysTableInsert, then one JkRecord per dated price row, then a single yjTableInsert. Progress is
' shown in motherForm's labels and sub progress bar.
Imports MySql.Data.MySqlClient
Imports System.Math
Imports pelnodexCalculateStructure
Imports pelnodexCalculateStructure.modCalculate
Imports pelnodexCalculateStructure.modCalAmt
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherConversion

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' msCon is only the source; lookups and all writes go through the form-level myCon and
    ''' WSREC.DBDir.
    ''' </summary>
    Private Sub yakSugaConv_ASP(ByVal msCon As SqlClient.SqlConnection)
        Dim YR As New YsRecord
        Dim JR As New JkRecord
        Dim brainIlCode As String = ""
        Dim brainDate As String
        Dim brainDanga As Double
        Dim brainPoint As Double
        Dim brainBDanga As Double
        Dim brainJDanga As Double
        Dim brainIDanga As Double

        Dim momm As DataTable
        Dim momd As DataTable
        Dim sCmd As String
        Dim ix As Integer
        Dim cnt As Integer
        Dim remindCode As String
        Dim brainYCode As String = ""
        Dim brainFlag As String = ""
        Dim brain1 As String = ""
        Dim brain3 As String = ""

        ' Clears the progress display before any work, so a run that ends early still leaves it
        ' reset.
        With motherForm
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""
        End With

        ' Each of the three target tables is checked through TableExist before any row is read or
        ' written.
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)

        sCmd = " SELECT * From " + tblR.mommTbl + ", " + tblR.momnTbl + "  "
        sCmd = sCmd & " WHERE momm_key = momu_momm "

        ' Rows whose momm_code_gubun is not '1' always pass. Rows with '1' pass only if
        ' bigub_print is 1, momu_key has at most five characters, or hang is '9' with a sour_key
        ' above '0'.
        sCmd = sCmd & " AND ( momm_code_gubun <> '1' "
        sCmd = sCmd & " OR ( momm_code_gubun = '1' AND momm_bigub_print = 1 ) "
        sCmd = sCmd & " OR ( momm_code_gubun = '1' AND LEN(momu_key) <= 5 ) "
        sCmd = sCmd & " OR ( momm_code_gubun = '1' AND  momm_hang = '9' AND momm_sour_key > '0' )) "
        sCmd = sCmd & " ORDER BY momm_key, momm_e_date "

        momm = MSSQL_SELECT(msCon, sCmd, "")
        ' An empty source ends the method silently, without the completion message.
        If momm.Rows.Count < 1 Then
            momm = Nothing : Exit Sub
        End If
        cnt = momm.Rows.Count : ix = 0
        For Each MRow As DataRow In momm.Rows
            Application.DoEvents()

            ix += 1
            ' Appending "" turns DBNull into an empty string, so Trim never sees a null.
            remindCode = Trim(MRow("momu_key") & "")
            brainYCode = Trim(MRow("momu_momm") & "")
            brain1 = Trim(MRow("momm_connect") & "")
            brain3 = Trim(MRow("momm_i_ii_gubun") & "")

            YR.Initialize()
            YR.Code = brainYscodeSeek(remindCode)
            YR.Yakgu = Trim(MRow("momm_code_gubun") & "")

            YR.hmCode = brainHmcodeSeek(Trim(MRow("momm_hang") & ""), Trim(MRow("momm_mok") & ""), YR.Yakgu, Trim(MRow("momm_susul") & ""), brain1)
            ' Rows with no mapped item code are skipped whole: nothing is inserted and the
            ' progress bar is not updated for them.
            If Trim(YR.hmCode) = "" Then Continue For

            YR.Sutakgu = Trim(MRow("momm_sour_key") & "")
            ' String comparison: empty or "0" blanks the value; anything else is padded to two
            ' digits, e.g. "5" becomes "05".
            If Trim(YR.Sutakgu) < "1" Then
                YR.Sutakgu = ""
            Else
                YR.Sutakgu = Format(Val(YR.Sutakgu), "00")
            End If

            YR.Yoyangno = ""

            YR.Bunryu = Trim(MRow("momm_bun") & "")
            YR.Danwi = Trim(MRow("momm_unit") & "")
            YR.DCode = ""
            ' Item code 0310 gets Ilto, Haesu and Day of 3, 3 and 1; every other code gets 1, 1
            ' and 1.
            If Trim(YR.hmCode) = "0310" Then
                YR.Ilto = 3
                YR.Haesu = 3
                YR.Day = 1
            Else
                YR.Ilto = 1
                YR.Haesu = 1
                YR.Day = 1
            End If

            ' Codes starting with 09 that carry a Sutakgu also get a Yoyangno lookup and Ilto 1.1.
            ' They force brain3 to "1", which later fills the Gasan fields and the sugaAdd call.
            If Strings.Left(YR.hmCode, 2) = "09" And Trim(YR.Sutakgu) >= "01" Then
                YR.Yoyangno = dpYoyangkihoSeek("01", YR.Sutakgu)
                YR.Ilto = 1.1
                brain3 = "1"
            End If

            ' For 04 codes, the connect value picks a refined item code. KK090 keeps the code but
            ' stores the value in DCode, and unmatched values leave the code unchanged.
            If Strings.Left(YR.hmCode, 2) = "04" Then
                brainFlag = UCase(brain1)
                Select Case brainFlag
                    Case "KK010"
                        YR.hmCode = "0410"
                    Case "KK020"
                        YR.hmCode = "0420"
                    Case "KK051"
                        YR.hmCode = "0430"
                    Case "KK052"
                        YR.hmCode = "0431"
                    Case "KK053"
                        YR.hmCode = "0432"
                    Case "KK054"
                        YR.hmCode = "0441"
                    Case "KK090"
                        YR.DCode = Trim(brain1)
                End Select
            End If

            ' buCode comes from the final item code's prefix; any prefix not listed keeps whatever
            ' Initialize left.
            Select Case Strings.Left(YR.hmCode, 2)
                Case "03"
                    YR.buCode = "01"
                Case "04"
                    YR.buCode = "02"
                Case "06"
                    YR.buCode = "04"
                Case "09"
                    YR.buCode = "03"
                Case "10", "11", "12"
                    YR.buCode = "05"
            End Select

            YR.skCode = Trim(MRow("momu_dism") & "")

            YR.Yewe = Trim(MRow("momm_exce") & "")
            If Trim(YR.Yewe) < "1" Then YR.Yewe = ""
            YR.gmCode = ""
            YR.Amp = ""
            YR.DayCheck = 0
            YR.HaesuCheck = 0
            YR.Jobang = ""
            YR.Chamgo = ""
            YR.Sungbun = ""
            YR.UserName = ""
            YR.Minwg = 0 : YR.Maxwg = 0 : YR.Addwg = 0 : YR.MinIlto = 0 : YR.AddIlto = 0
            YR.WeChk = "" : YR.Etc1 = "" : YR.Etc2 = "" : YR.Etc3 = "000" : YR.Jinchal = ""
            YR.MaxIlto = 0 : YR.Etc4 = "" : YR.Etc5 = "" : YR.Etc6 = ""
            YR.Jungji = Trim(MRow("momm_e_date") & "")

            ' An 04 item with Yakgu of "2" or above and no exception code defaults Yewe to "52".
            If Strings.Left(YR.hmCode, 2) = "04" And Trim(YR.Yakgu) >= "2" And Trim(YR.Yewe) = "" Then
                YR.Yewe = "52"
            End If
            ' bigub_print 1 gives "3". A value of 2 gives "3" only for codes starting 0291 and "4"
            ' otherwise. Any other value keeps "0".
            brainIlCode = 0
            Select Case Trim(MRow("momm_bigub_print") & "")
                Case "1"
                    brainIlCode = "3"
                Case "2"
                    If Strings.Left(YR.hmCode, 2) = "02" And Mid(YR.hmCode, 3, 2) = "91" Then
                        brainIlCode = "3"
                    Else
                        brainIlCode = "4"
                    End If
            End Select

            If (Trim(Strings.Left(YR.hmCode, 2)) = "03" Or Trim(Strings.Left(YR.hmCode, 2)) = "04") _
                And Trim(YR.Yakgu) = "3" Then
                ' Only 03/04 items with Yakgu "3" go through yakgaSeekFromYs, which receives the
                ' record's Bunryu, Sungbun and gmCode.
                yakgaSeekFromYs(brainYCode, YR.Bunryu, YR.Sungbun, YR.gmCode)
            End If

            YR.Etc4 = "0"
            If Trim(YR.Yakgu) = "1" Then
                ' A Yakgu "1" code that already has a jk row whose code equals its ycode goes to
                ' sugaAdd only. Nothing is written to ys, jk or yj for it, and progress is not
                ' updated.
                sCmd = " SELECT jk_code FROM jk "
                sCmd = sCmd & " WHERE jk_code = jk_ycode "
                sCmd = sCmd & " AND jk_ycode = '" & MySqlHelper.EscapeString(brainYCode) & "'"
                momd = My_SELECT(myCon, sCmd, WSREC.DBDir)
                If momd.Rows.Count > 0 Then
                    momd = Nothing
                    sugaAdd(YR.Code, brainYCode, YR.Sutakgu, YR.Yoyangno, _
                            brainIlCode, brain3, YR.Ilto, YR.Haesu, YR.Chongto)
                    Continue For
                Else
                    momd = Nothing
                    ' Etc4 stays "0" except for Yakgu "1" codes without that existing jk row,
                    ' which get "1".
                    YR.Etc4 = "1"
                End If
            End If

            ysTableInsert(YR)
            motherForm.lblInfoSub.Text = "약수가 변환 => " & _
                                        "약수가코드:" & YR.Code & " 약수가명칭:" + Trim(MRow("momm_h_name") & "")

            sCmd = " SELECT * FROM aspmomd "
            ' Doubling single quotes keeps the code a valid SQL string literal.
            sCmd = sCmd & " WHERE momd_key = '" & Replace(brainYCode, "'", "''") & "' "
            sCmd = sCmd & " ORDER BY momd_date ASC "
            momd = MSSQL_SELECT(msCon, sCmd, "")
            JR.Initialize()

            If momd.Rows.Count > 0 Then
                For Each DRow As DataRow In momd.Rows
                    brainDate = Trim(DRow("momd_date") & "")
                    brainBDanga = DRow("momd_b_danga")
                    brainPoint = DRow("momd_point")
                    ' Yakgu "1" or "2" takes momd_point as the base price; all other groups take
                    ' momd_b_danga.
                    If Trim(YR.Yakgu) = "1" Or Trim(YR.Yakgu) = "2" Then
                        brainDanga = brainPoint
                    Else
                        brainDanga = brainBDanga
                    End If
                    brainJDanga = DRow("momd_j_danga")
                    brainIDanga = DRow("momd_i_danga")

                    ' JR is reset for each price row, so no field leaks between dates. Rows come
                    ' in ascending date order, so after the loop JR holds the latest-dated row.
                    JR.Initialize()
                    JR.Code = Trim(YR.Code)
                    JR.Ymd = brainDate
                    JR.yCode = brainYCode

                    JR.KorMyung = GetStr(Trim(MRow("momm_h_name") & ""), 0)
                    JR.EngMyung = Trim(JR.KorMyung)

                    ' All three Gu fields share brainIlCode and all three Gasan fields share
                    ' brain3.
                    JR.boGu = brainIlCode
                    JR.jbGu = brainIlCode
                    JR.sjGu = brainIlCode
                    JR.BoGasan = brain3
                    JR.JbGasan = brain3
                    JR.SjGasan = brain3
                    JR.GhCheck = "" : JR.Smcheck = "" : JR.NaiCheck = "" : JR.Xraycheck = ""
                    JR.MaCheck = "" : JR.yCodeCheck = ""
                    JR.BoDanga = brainDanga : JR.BoKDanga = 0 : JR.Bosdanga = 0
                    JR.jbDanga = brainJDanga : JR.Jbkdanga = 0 : JR.Jbsdanga = 0
                    JR.ilDanga = brainIDanga : JR.NoinCheck = "" : JR.Extend = ""
                    JR.Daeche = "" : JR.UserName = ""
                    JR.AddPct = "0" : JR.MinusPct = "0"
                    JR.Etc1 = "" : JR.Etc2 = "" : JR.Etc3 = "" : JR.Dur = "" : JR.Age = ""
                    JR.AgeDanwi = "" : JR.Tejang = 0
                    If (Trim(Strings.Left(YR.hmCode, 2)) = "03" Or Trim(Strings.Left(YR.hmCode, 2)) = "04") And Trim(YR.Yakgu) = "3" Then
                        ' Same 03/04, Yakgu "3" condition as above; the jk-side lookup gets the
                        ' row's code, date, Tejang and BoKDanga.
                        yakgaSeekFromJk(JR.yCode, JR.Ymd, JR.Tejang, "", "", "", JR.BoKDanga)
                    End If

                    jkTableInsert(JR)
                Next

            End If
            momd = Nothing

            ' yjTableInsert receives JR as left by the loop: the latest price row, or a freshly
            ' initialized record when no price rows exist.
            yjTableInsert(YR, JR)

            With motherForm.barSub
                ' ix counts every source row, skipped ones included. For example, ix 25 of cnt 200
                ' gives 12.5, which CLng rounds to 12.
                .Value = CLng((ix / cnt) * 100)
                .Text = .Value & " %"
            End With

        Next

        momm = Nothing

        ' Reached only when the source query returned at least one row.
        MsgBox("약수가코드변환이 완료되었습니다.!!!", vbInformation + vbOKOnly, "예제 회사 (주)")
    End Sub

End Class
