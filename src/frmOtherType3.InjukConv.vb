' Converts rows read over a SqlClient connection from the tables named in tblR into target records
' written through modOtherConversion and the shared myCon connection. injukConv reads each source
' row and fills a wjRecord. It then fills one bhRecord per matching row in tblR.chaoTbl, and can
' add a piinformation row. itConv hands each row of tblR.iinfTbl to itConvOne. Both loops report
' progress on motherForm's labels and barSub. Within each patient, the wj record is inserted
' before its bh records, because each bh record carries the wj record's Auto value.
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm



    Private Sub injukConv(ByVal msCon As SqlClient.SqlConnection)
        Dim MSds As DataTable = Nothing
        Dim msSql As String
        Dim MSds1 As DataTable
        Dim msSql1 As String

        Dim wjR As New pelnodexCalculateStructure.clsCalculateStructure.wjRecord
        Dim bhR As New pelnodexCalculateStructure.clsCalculateStructure.bhRecord

        Dim tCount As Integer
        Dim cCount As Integer
        Dim chCode As String
        Dim saupKiho As String = ""
        Dim yuhyungCode As String = ""


        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Each target table is checked through TableExist on myCon in WSREC.DBDir before anything
        ' is written; the source connection msCon is only used for reading.
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "wj", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "bh", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "sw", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        Call injukTableCreate()

        msSql = " SELECT * FROM " & tblR.chamTbl & " "
        msSql += " ORDER BY cham_key ASC "
        ' When the source table has no rows, a message box is shown and the method ends before any
        ' record is built.
        MSds = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, msSql, "")
        If MSds.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information, "샘 플 상 사 (주)")
            MSds = Nothing
            Exit Sub
        End If

        tCount = MSds.Rows.Count
        cCount = 0
        For Each MSdsRow As DataRow In MSds.Rows
            Application.DoEvents()
            cCount = cCount + 1
            chCode = Trim(MSdsRow("cham_key") & "")
            ' Rows whose converted chart is not numeric are skipped entirely, but the progress bar
            ' after the If still advances for them.
            Dim brChart As String = Me.brainChartMake(chCode)
            If IsNumeric(brChart) Then
                wjR.Initialize()
                wjR.Auto = 0
                wjR.Chart = brChart
                wjR.Suname = pelnodexModCommon.modCommon.GetStr(Trim(MSdsRow.Item("cham_whanja") & ""), 0)
                wjR.cSuname = wjR.Suname
                ' The Jumin value from brainJuminSeek takes priority; only when it is blank are
                ' the two cham_jumin parts joined instead.
                wjR.Jumin = Me.brainJuminSeek(chCode)
                If Trim(wjR.Jumin) = "" Then
                    wjR.Jumin = Trim(MSdsRow("cham_jumin1") & "") & Trim(MSdsRow("cham_jumin2") & "")
                End If
                wjR.Tel = Trim(MSdsRow("cham_tel") & "")
                wjR.Post = Replace(Trim(MSdsRow("cham_posm") & ""), "-", "")
                wjR.Bunji = pelnodexModCommon.modCommon.GetStr(Trim(MSdsRow("cham_juso") & ""), 0)
                wjR.Gongje = ""
                ' Dashes are stripped, so "2010-05-03" becomes "20100503". A blank first date gets
                ' a fixed default, and a blank last date copies the first date.
                wjR.Fymd = Replace(Trim(MSdsRow("cham_f_date") & ""), "-", "")
                If Trim(wjR.Fymd) = "" Then
                    wjR.Fymd = "19950101"
                End If
                wjR.Lymd = Replace(Trim(MSdsRow("cham_l_date") & ""), "-", "")
                If Trim(wjR.Lymd) = "" Then
                    wjR.Lymd = wjR.Fymd
                End If
                wjR.Chamgo = ""
                wjR.Rtf = ""
                wjR.Jinchal = "01"
                wjR.Kwamok = "23"
                wjR.Xray = ""
                wjR.ibDC = "000"
                wjR.weDC = "000"
                wjR.Mansung = "1"
                wjR.USERNAME = ""
                wjR.hpTel = Trim(MSdsRow("cham_hphone") & "")
                wjR.Email = Trim(MSdsRow("cham_email") & "")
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
                ' Juso is looked up from the dash-free post code, and a few lines later it and
                ' Bunji are passed through GetStr again.
                wjR.Juso = modOtherConversion.ptMyungSeek(wjR.Post)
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
                wjR.Juso = pelnodexModCommon.modCommon.GetStr(wjR.Juso, 0)
                wjR.Bunji = pelnodexModCommon.modCommon.GetStr(wjR.Bunji, 0)

                ' The source birth value wins; otherwise it is derived from Jumin, which is also
                ' the input for sexSeek below.
                wjR.birthDay = Trim(MSdsRow("cham_birth") & "")
                If Trim(wjR.birthDay) = "" Then
                    wjR.birthDay = modOtherConversion.birthDaySeek(wjR.Jumin)
                End If

                wjR.Sex = pelnodexModCommon.modCommon.sexSeek(wjR.Jumin)
                ' Xray is given the source key as processed by SqlStr.
                wjR.Xray = pelnodexModCommon.modCommon.SqlStr(chCode, 0)
                wjR.Chamgo = pelnodexModCommon.modCommon.GetStr(Trim(MSdsRow("cham_memo") & ""), 0)

                msSql1 = " SELECT * FROM " & tblR.chamEtcTbl & " "
                ' Single quotes in the key are doubled because the key is concatenated into the
                ' SQL text. Every matching memo row is appended to Chamgo, separated by newlines,
                ' after any main-table memo.
                msSql1 = msSql1 & " WHERE chametc_key = '" & Replace(chCode, "'", "''") & "' "
                MSds1 = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, msSql1, "")
                If MSds1.Rows.Count > 0 Then
                    For Each MSdsRow1 In MSds1.Rows
                        If Trim(wjR.Chamgo) <> "" Then
                            wjR.Chamgo = wjR.Chamgo & vbNewLine & Trim(MSdsRow1("chametc_memo") & "")
                        Else
                            wjR.Chamgo = Trim(MSdsRow1("chametc_memo") & "")
                        End If
                    Next
                End If
                MSds1 = Nothing

                motherForm.lblInfoSub.Text = "인적사항변환(" & cCount & "/" & tCount & ") => 차트번호:" & wjR.Chart & "  수진자명:" & wjR.Suname

                ' Auto is looked up by chart before inserting. If it is still 0 after
                ' wjTableInsert, it is looked up again, so the bh records below get the Auto value
                ' of the stored wj record.
                wjR.Auto = modOtherConversion.wjAutoSeek(wjR.Chart)
                Call modOtherConversion.wjTableInsert(wjR)
                If wjR.Auto = 0 Then
                    wjR.Auto = modOtherConversion.wjAutoSeek(wjR.Chart)
                End If

                msSql1 = " SELECT * FROM " & tblR.chaoTbl & " "
                msSql1 = msSql1 & " WHERE chao_cham = '" & Replace(chCode, "'", "''") & "' "
                MSds1 = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, msSql1, "")
                ' A patient with no rows in this table gets no bh records and no piinformation
                ' row. wjR is only reset in the Else branch.
                If MSds1.Rows.Count < 1 Then
                    MSds1 = Nothing
                Else
                    For Each MSdsRow1 As DataRow In MSds1.Rows
                        bhR.Initialize()
                        bhR.Auto = 0
                        bhR.wjAuto = wjR.Auto
                        bhR.Chart = wjR.Chart
                        ' Every bh record for the patient uses the patient's first date as Chymd.
                        bhR.Chymd = wjR.Fymd
                        bhR.Jongbl = Trim(MSdsRow1("chao_dae") & "")
                        ' A source value of "0" is stored as an empty Jongbl.
                        If Trim(bhR.Jongbl) = "0" Then bhR.Jongbl = ""
                        bhR.saupKiho = pelnodexModCommon.modCommon.GetStr(Trim(MSdsRow1("chao_orgm") & ""), 0)
                        ' Piboname comes from the outer patient row, not the current row. It falls
                        ' back to the patient name, and when the two names match, Kwange is forced
                        ' to "1".
                        bhR.Piboname = pelnodexModCommon.modCommon.GetStr(Trim(MSdsRow("cham_bohoja") & ""), 0)
                        If Trim(bhR.Piboname) = "" Then
                            bhR.Piboname = wjR.Suname
                        End If
                        bhR.Pibojumin = ""
                        ' Backslashes are removed from the source value before it is stored as
                        ' Jungno.
                        bhR.Jungno = Replace(Trim(MSdsRow1("chao_jeung") & ""), "\", "")
                        bhR.Kwange = Trim(MSdsRow("cham_gwan") & "")
                        If Trim(wjR.Suname) = Trim(bhR.Piboname) Then
                            bhR.Kwange = "1"
                        End If

                        ' The source organisation code is first mapped by brainPartSeek. That
                        ' result, the raw code, the type code and Jongbl together decide Yuhyung.
                        saupKiho = Me.brainPartSeek(msCon, bhR.saupKiho)
                        yuhyungCode = Trim(MSdsRow1("chao_tprt") & "")
                        bhR.Yuhyung = Me.brainYuhyungSeek(saupKiho, True, yuhyungCode, bhR.Jongbl, bhR.saupKiho, "")
                        If Trim(bhR.Yuhyung) = "05" And Trim(bhR.Jungno) = "0" Then
                            bhR.Jungno = ""
                        End If

                        ' The existing comment says Upchemyung is filled in during saving, so it
                        ' is left empty here.
                        bhR.Upchemyung = "" '저장하면서 뽑힌다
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
                        ' Auto is looked up by chart, Chymd and Yuhyung before the insert, so it
                        ' depends on the Yuhyung just computed.
                        bhR.Auto = modOtherConversion.bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
                        Call modOtherConversion.bhTableInsert(bhR)
                        bhR = Nothing
                    Next
                    MSds1 = Nothing

                    ' Runs once per patient, after all of that patient's bh records, and only when
                    ' the selR option is on.
                    If selR.patientInfoInsert = True Then
                        piInformationAdd("01", wjR.Jumin, wjR.Fymd, wjR.Suname, "본인")
                    End If

                    wjR = Nothing
                End If
            End If

            With motherForm.barSub
                ' The percentage is rounded by CLng, which uses banker's rounding: 3 of 8 gives
                ' 37.5, which becomes 38.
                .Value = CLng(cCount / tCount * 100)
                .Text = .Value & " %"
            End With
        Next
        MSds = Nothing
        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘 플 상 사 (주)")
    End Sub

    ''' <summary>
    ''' Writes one piinformation row for a patient. The yoyangkiho and hospital columns come from
    ''' server setup keys "001" and "005" for the given Saup. REPLACE INTO means MySQL deletes any
    ''' existing row with the same primary or unique key before inserting.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String, ByVal Ymd As String, ByVal Suname As String, ByVal Relationship As String)
        Dim piSetKey As String = pelnodexModCommon.modCommon.ServerSetupRead(Saup, "001")
        Dim hospitalName As String = pelnodexModCommon.modCommon.ServerSetupRead(Saup, "005")

        Dim yITSql As String

        'piInformation insert 하기
        yITSql = " REPLACE INTO piinformation "
        yITSql = yITSql & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        yITSql = yITSql & " VALUES ( "
        ' Text values are escaped with MySqlHelper.EscapeString and quoted. The Jumin value is
        ' placed unquoted, as whatever SQL expression Encryptsql returns. pi_indate is the
        ' server's now() formatted as yyyyMMddHHmmss.
        yITSql = yITSql & " '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(Saup) & "', '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(piSetKey) & "', " & pelnodexModCommon.modCommon.Encryptsql(Jumin) & ", '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(Ymd) & "', '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(Suname) & "', '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(Relationship) & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        yITSql = yITSql & " NULL, '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(hospitalName) & "', '', '', '', '', '' ) "
        ' The statement runs on myCon against WSREC.DBDir, not on the source connection.
        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, yITSql, pelnodexModCommon.modCommon.WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Maps a Chojae code to a code that also reflects whether IbTime falls outside the time window
    ''' for Ymd's weekday and date range. All comparisons are string comparisons, which only order
    ''' correctly for 8-digit dates and 4-digit times.
    ''' </summary>
    Private Function brainChojaeSeek(ByVal Chojae As String, ByVal Ymd As String, ByVal IbTime As String) As String
        Dim yoIlCode As Integer
        ' An invalid date is treated as weekday 2, so it takes the weekday window rather than the
        ' weekday-7 window.
        If IsDate(Format(Val(Ymd), "0000-00-00")) = True Then
            yoIlCode = Weekday(Format(Val(Ymd), "0000-00-00"))
        Else
            yoIlCode = 2
        End If
        Dim timeFrom As String
        Dim timeTo As String
        Dim bunWanBool As Boolean = False

        ' Example: Ymd "20070303" is a Saturday (Weekday 7) on or after "20060201", so the window
        ' is "0900" to "1300". An IbTime of "1400" is at or past timeTo, so it counts as outside
        ' the window.
        If Trim(Ymd) >= "20060201" Then
            If yoIlCode = 7 Then
                timeFrom = "0900"
                timeTo = "1300"
            Else
                timeFrom = "0900"
                timeTo = "1800"
            End If
        ElseIf Trim(Ymd) >= "20010701" Then
            If yoIlCode = 7 Then
                timeFrom = "0900"
                timeTo = "1500"
            Else
                timeFrom = "0900"
                timeTo = "2000"
            End If
        Else
            If yoIlCode = 7 Then
                timeFrom = "0900"
                timeTo = "1300"
            Else
                timeFrom = "0900"
                timeTo = "1800"
            End If
        End If

        Dim checkTime As String = Trim(IbTime)
        ' A blank time is treated as "1000", which lies inside every window, so it never counts as
        ' outside.
        If Trim(checkTime) = "" Then checkTime = "1000"

        If Trim(checkTime) >= Trim(timeTo) Or Trim(checkTime) < Trim(timeFrom) Then
            bunWanBool = True
        End If

        Dim RValue As String = Trim(Chojae)
        ' "0" and "1" become "1", or "3" when outside the window. "2" becomes "2", or "4". Any
        ' other code is returned trimmed and unchanged.
        Select Case Trim(Chojae)
            Case "0", "1"
                RValue = "1"
                If bunWanBool = True Then
                    RValue = "3"
                End If
            Case "2"
                RValue = "2"
                If bunWanBool = True Then
                    RValue = "4"
                End If
        End Select

        brainChojaeSeek = Trim(RValue)
    End Function

    ''' <summary>
    ''' Converts every row of the tblR.iinfTbl source table, in iinf_cham order, by calling
    ''' itConvOne with False and "". It shows the same empty-source message box and progress updates
    ''' as injukConv.
    ''' </summary>
    Private Sub itConv(ByVal msCon As SqlClient.SqlConnection)
        Dim MSds As DataTable = Nothing
        Dim msSql As String
        Dim tCount As Integer
        Dim cCount As Integer

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' The target tables are checked through TableExist before the loop; this method creates no
        ' tables itself.
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "it", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "ich", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        msSql = " SELECT * FROM " & tblR.iinfTbl & " "
        msSql += " ORDER BY iinf_cham ASC   "
        MSds = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, msSql, "")
        If MSds.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", MsgBoxStyle.Information, "샘 플 상 사 (주)")
            MSds = Nothing
            Exit Sub
        End If

        tCount = MSds.Rows.Count
        cCount = 0
        For Each MSdsRow As DataRow In MSds.Rows
            Application.DoEvents()
            cCount = cCount + 1
            ' All per-row work is done by itConvOne, which gets the source connection and the
            ' current row.
            Call itConvOne(msCon, MSdsRow, False, "")
            With motherForm.barSub
                .Value = CLng(cCount / tCount * 100)
                .Text = .Value & " %"
            End With
        Next
        MSds = Nothing
        MsgBox("입퇴원변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘 플 상 사 (주)")

    End Sub

End Class
