' Converts each row of the Oracle table adm290t into patient assessment records in the local
' ltcdrglist table. The source rows come through the Oracle connection passed in, while lookups
' and inserts go through pelnodexModCommon.modCommon.myCon and WSREC.DBDir. For each source row
' the chart number is translated, itRead fills lip and hic with the patient's stay data, and drg
' is built from those plus the row's columns. The ich table is then queried for the same stay and
' month, and one record is inserted per matching start date. Progress and status text are written
' to motherForm throughout.
Imports System.Data.OracleClient

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' The orCon connection is used only to read adm290t and to look up the care-institution code.
    ''' All writing goes through ldlTableInsert.
    ''' </summary>
    Private Sub ltcDrgConv(orCon As OracleConnection)
        Dim lsSql As String
        Dim dt As DataTable
        Dim lsSql1 As String
        Dim dt1 As DataTable
        Dim vcount As Integer
        Dim v1 As Integer
        ' lip and hic are refilled by itRead for every source row. drg is reused across rows and
        ' reset by Initialize before each fill.
        Dim lip As pelnodexCalculateStructure.clsCalculateStructure.itRecord
        Dim hic As pelnodexCalculateStructure.clsCalculateStructure.ichRecord
        Dim drg As ltcDrgListRecord
        Dim drg1 As ltcDrgListRecord
        lip = New pelnodexCalculateStructure.clsCalculateStructure.itRecord
        hic = New pelnodexCalculateStructure.clsCalculateStructure.ichRecord
        drg = New ltcDrgListRecord
        drg1 = New ltcDrgListRecord

        ' Clears the progress bar and both status labels so nothing from an earlier conversion is
        ' left showing.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        'Get Table Check!!
        pelnodexModCommon.modCommon.TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "ltcdrglist", True)

        Dim yoyang As String
        ' Looked up once, so every record written in this run carries the same YoyangKiho.
        yoyang = YoyangkihoSeek(orCon)

        lsSql = " SELECT * FROM adm290t "
        ' Sorting by chart, then enterseq, then work month processes each patient's stays
        ' together, in month order.
        lsSql = lsSql & " ORDER BY chartno ASC, enterseq ASC, workyymm ASC "
        dt = modOtherDatabaseConnect.or_Select(orCon, lsSql)

        ' On an empty source table the method returns before the loop, so no completion message is
        ' shown and the progress bar stays at 0.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If

        vcount = dt.Rows.Count
        v1 = 0
        Dim vchk As String
        Dim vidh As String
        Dim vchart As String
        Dim venterdate As String
        Dim vstartdate As String
        Dim vcheckdate As String

        ' DoEvents lets the form repaint during a long run. v1 counts every row, including those
        ' that itRead rejects, so the progress bar always reaches 100.
        For Each dr As DataRow In dt.Rows
            Application.DoEvents()
            v1 = v1 + 1

            ' Appending "" turns a DBNull into an empty string before Trim. vchk holds the work
            ' month, which is later matched against the first six characters of ch_startymd.
            vchk = Trim(dr("workyymm") & "")
            vchart = Trim(dr("ChartNO") & "")
            vidh = Trim(dr("enterSeq") & "")
            venterdate = Trim(dr("enterDate") & "")
            vstartdate = Trim(dr("startDate") & "")
            vcheckdate = Trim(dr("checkDate") & "")

            ' The translated chart number is used for the itRead lookup and stored in Chart.
            vchart = friposChartSeek(vchart)

            ' A row for which itRead returns False produces no record, but it still advances the
            ' progress bar.
            If itRead(vchart, venterdate, vstartdate, lip, hic) = True Then
                With drg
                    .Initialize()

                    ' Saup, Yuhyung and Startymd come from hic, and Ibymd and Jumin come from lip,
                    ' not from adm290t. Ymd is the row's checkDate.
                    .Auto = 0
                    .Ymd = Trim(vcheckdate)
                    .Saup = hic.Saup
                    .Chart = vchart
                    .Yuhyung = hic.Yuhyung
                    .Ibymd = lip.Ibymd
                    .Startymd = hic.Startymd
                    .YoyangKiho = yoyang
                    .Suname = Trim(dr("KoreaName") & "")
                    .Jumin = lip.Jumin
                    ' Only the first three characters of the NaiGaesan result are kept. Val reads
                    ' their leading digits and gives 0 if none are there.
                    .Nai = Val(Strings.Left(pelnodexModCommon.modCommon.NaiGaesan(.Startymd, .Jumin), 3))
                    .Gubun = Trim(dr("dataFlag") & "")              'Flag 1:평가표 2:통합  3:중도퇴실
                    .Stay = Trim(dr("beforestat") & "")
                    .Career = Trim(dr("educastat") & "")
                    ' Columns assigned without the Trim(... & "") wrapper rely on implicit
                    ' conversion into the field's type, so a DBNull in them is not turned into an
                    ' empty string.
                    .BPHigh = dr("bp1")
                    .BPLow = dr("bp2")
                    .B1 = dr("b_1")
                    .B2 = Trim(dr("b_2") & "")
                    .C1 = Trim(dr("c_1") & "")
                    .C2 = Trim(dr("c_2") & "")
                    .C3 = Trim(dr("c_3") & "")
                    .C4 = Trim(dr("c_4") & "")
                    ' The array fields are filled from index 1 upward, and this method never
                    ' writes index 0.
                    .C5(1) = Trim(dr("c_5a") & "")
                    .C5(2) = Trim(dr("c_5b") & "")
                    .C5(3) = Trim(dr("c_5c") & "")
                    .C5(4) = Trim(dr("c_5d") & "")
                    .C5(5) = Trim(dr("c_5e") & "")
                    .C5(6) = Trim(dr("c_5f") & "")
                    .C5(7) = Trim(dr("c_5g") & "")
                    .C5(8) = Trim(dr("c_5h") & "")
                    .C5(9) = Trim(dr("c_5i") & "")
                    .C5(10) = Trim(dr("c_5j") & "")
                    .C5(11) = Trim(dr("c_5k") & "")
                    .C5(12) = Trim(dr("c_5l") & "")
                    .C5(13) = Trim(dr("c_5m") & "")
                    .C5(14) = Trim(dr("c_5n") & "")
                    .C6_a = Trim(dr("c_6a") & "")
                    .C6_b1 = dr("c_6b1")
                    .C6_b2 = dr("c_6b2")
                    .D(1) = dr("d_1")
                    .D(2) = dr("d_2")
                    .D(3) = dr("d_3")
                    .D(4) = dr("d_4")
                    .D(5) = dr("d_5")
                    .D(6) = dr("d_6")
                    .D(7) = dr("d_7")
                    .D(8) = dr("d_8")
                    .D(9) = dr("d_9")
                    .D(10) = dr("d_10")
                    .D11 = dr("d_11")
                    .D12_a = dr("d_12a")
                    .D12_b = dr("d_12b")
                    .D12_c = dr("d_12c")
                    .E1 = dr("e_1")
                    .E2 = dr("e_2")
                    .E3(1) = dr("e_3a")
                    .E3(2) = dr("e_3b")
                    .E3(3) = dr("e_3c")
                    .E3(4) = dr("e_3d")
                    .E3(5) = dr("e_3e")
                    .E3(6) = dr("e_3f")
                    .E3(7) = dr("e_3g")
                    .E3(8) = dr("e_3h")
                    .F1(1) = dr("f_1a")
                    ' The F1(1) sub-items are filled between F1(1) and F1(2), following the column
                    ' order of adm290t.
                    .F1_a1_a = Trim(dr("f_1a1a") & "")
                    .F1_a1_b1 = dr("f_1a1b1")
                    .F1_a1_b2 = dr("f_1a1b2")
                    .F1_a2_a = Trim(dr("f_1a2a") & "")
                    .F1_a2_b1 = dr("f_1a2b1")
                    .F1_a2_b2 = Trim(dr("f_1a2b2") & "")
                    .F1(2) = dr("f_1b")
                    .F1(3) = dr("f_1c")
                    .F1(4) = dr("f_1d")
                    .F1(5) = dr("f_1e")
                    .F1(6) = dr("f_1f")
                    .F1(7) = dr("f_1g")
                    .F1(8) = dr("f_1h")
                    .F1(9) = dr("f_1i")
                    .F1(10) = dr("f_1j")
                    .F1(11) = dr("f_1k")
                    .F1(12) = dr("f_1l")
                    .F1(13) = dr("f_1m")
                    .F1(14) = dr("f_1n")
                    .F1(15) = dr("f_1o")
                    .F1(16) = dr("f_1p")
                    .F1(17) = dr("f_1q")
                    .F1(18) = dr("f_1r")
                    .F1(19) = dr("f_1s")
                    .F1(20) = dr("f_1t")
                    .F1(21) = dr("f_1u")
                    .F1(22) = dr("f_1v")
                    .F1(23) = dr("f_1w")
                    .F2(1) = dr("f_2a")
                    .F2(2) = dr("f_2b")
                    .F2(3) = dr("f_2c")
                    .F2(4) = dr("f_2d")
                    .F2(5) = dr("f_2e")
                    .F2(6) = dr("f_2f")
                    .F2(7) = dr("f_2g")
                    .F2(8) = dr("f_2h")
                    .G1(1) = dr("g_1a")
                    .G1(2) = dr("g_1b")
                    .G1(3) = dr("g_1c")
                    .G1(4) = dr("g_1d")
                    .G1(5) = dr("g_1e")
                    .G2(1) = dr("g_2a")
                    .G2(2) = dr("g_2b")
                    .G2(3) = dr("g_2c")
                    .G3_a = dr("g_3a")
                    .G3_b = dr("g_3b")
                    .G4 = dr("g_4")
                    .H1 = dr("h_1")
                    .H21_a = dr("h_21a")
                    .H21_b1 = dr("h_21b1")
                    .H21_b2 = dr("h_21b2")
                    .H22 = dr("h_22")

                    .H3_a = dr("h_3a")
                    .H3_b = dr("h_3b")
                    .H4_a = Trim(dr("h_4a") & "")
                    .H4_b = Trim(dr("h_4b") & "")
                    ' All four I1_a entries and I1_b(1) go through Val, so empty or non-numeric
                    ' text becomes 0. I1_b(2) to I1_b(4) take the raw column values.
                    .I1_a(1) = Val(Trim(dr("i_1a1") & ""))
                    .I1_a(2) = Val(Trim(dr("i_1b1") & ""))
                    .I1_a(3) = Val(Trim(dr("i_1c1") & ""))
                    .I1_a(4) = Val(Trim(dr("i_1d1") & ""))
                    .I1_b(1) = Val(Trim(dr("i_1a2") & ""))
                    .I1_b(2) = dr("i_1b2")
                    .I1_b(3) = dr("i_1c2")
                    .I1_b(4) = dr("i_1d2")
                    .I2_a = dr("i_2a")
                    .I2_b = dr("i_2b")
                    .I3 = dr("i_3")
                    .I4(1) = dr("i_4a")
                    .I4(2) = dr("i_4b")
                    .I4_b1 = dr("i_4b1")
                    .I4_b2 = dr("i_4b2")
                    .I4(3) = dr("i_4c")
                    .I4(4) = dr("i_4d")
                    .I4(5) = dr("i_4e")
                    .I5(1) = dr("i_5a")
                    .I5(2) = dr("i_5b")
                    .I5(3) = dr("i_5c")
                    .I5(4) = dr("i_5d")
                    .I5_d1 = dr("i_5d1")
                    .I5_d2 = dr("i_5d2")
                    .I5(5) = dr("i_5e")
                    .I5_e1 = dr("i_5e1")
                    .I5_e2 = dr("i_5e2")
                    .I5(6) = dr("i_5f")
                    .I5(7) = dr("i_5g")
                    .J1 = dr("j_1")
                    .K1(1) = dr("k_1a")
                    .K1(2) = dr("k_1b")
                    .K1(3) = dr("k_1c")
                    .K1(4) = dr("k_1d")
                    .K1(5) = dr("k_1e")
                    .K1(6) = dr("k_1f")
                    .K1(7) = dr("k_1g")
                    .K1(8) = dr("k_1h")
                    .K1(9) = dr("k_1i")
                    .K1(10) = dr("k_1j")
                    .K1(11) = dr("k_1k")
                    .K1(12) = dr("k_1l")
                    .K2 = dr("k_2")
                    .Tester = Trim(dr("nurse") & "")
                    .Etc1 = "0"     ' lb0Update. 퇴원후 1이됨
                    ' Etc2 takes lip.Fymd from the stay lookup, not a column of adm290t.
                    .Etc2 = lip.Fymd
                    .Etc4 = Trim(dr("maCode") & "")
                    ' Etc5 is derived from Etc4, so Etc4 has to be assigned first.
                    .Etc5 = ysMyungSeek(.Etc4)
                    .encType = pelnodexModCommon.modCommon.WSREC.Setup237
                    ' Val turns the eight-digit date text into a number, and the format mask
                    ' splits it into four-digit year, two-digit month and two-digit day parts for
                    ' display.
                    motherForm.lblInfoSub.Text = "환자평가표:" + .Suname + "(" + .Chart + ") 입원일자:" + Format(Val(.Ibymd), "0000년 00월 00일") + " 시작일자:" + Format(Val(.Startymd), "0000년 00월 00일")

                    ' Selects ich rows for the same chart and admission date as lip whose start
                    ' date falls in month vchk. Rows with ch_etc4 = '3' are dropped, and only rows
                    ' with ch_kwamok below '80' are kept. Each value is escaped with
                    ' MySqlHelper.EscapeString before being joined into the text.
                    lsSql1 = " SELECT * FROM ich "
                    lsSql1 = lsSql1 & " WHERE ch_chart = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(lip.Chart & "") & "' "
                    lsSql1 = lsSql1 & " AND ch_ibymd = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(lip.Ibymd & "") & "' "
                    lsSql1 = lsSql1 & " AND LEFT(ch_startymd, 6) = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(vchk & "") & "' "
                    lsSql1 = lsSql1 & " AND ch_etc4 <> '3' "
                    ' This is a text comparison, so '79' passes and '9' fails.
                    lsSql1 = lsSql1 & " AND ch_kwamok < '80' "
                    lsSql1 = lsSql1 & " ORDER BY ch_startymd ASC "
                    dt1 = pelnodexModCommon.modCommon.My_SELECT(pelnodexModCommon.modCommon.myCon, lsSql1, pelnodexModCommon.modCommon.WSREC.DBDir)
                    If dt.Rows.Count > 0 Then
                        ' Each matching ich row yields one inserted record. For example, three ich
                        ' rows in the month give three records with different Startymd values, and
                        ' zero ich rows give none.
                        For Each dr1 As DataRow In dt1.Rows
                            ' drg1 carries all of drg's values, and only Auto and Startymd are set
                            ' again before each insert.
                            drg1 = drg
                            drg1.Auto = 0

                            drg1.Startymd = Trim(dr1("ch_startymd") & "")
                            ldlTableInsert(drg1)
                        Next
                    End If
                    ' dt1 is released before the next source row runs its own query.
                    dt1 = Nothing
                End With
            End If
            With motherForm.barSub
                ' The percentage is rounded by CLng. For example, v1 = 3 and vcount = 8 give 37.5,
                ' which rounds to the even value 38.
                .Value = CLng((v1 / vcount) * 100)
                .Text = .Value & " %"
            End With
        Next
        dt = Nothing
        ' The completion message appears only after every source row has been processed.
        MsgBox("환자평가표 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사")

    End Sub


End Class
