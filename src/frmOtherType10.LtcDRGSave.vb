Option Explicit On
Imports pelnodexModCommon

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds one long-term-care classification record from an assessment row and inserts it. The
    ''' row is only stored when the matching admission is found.
    ''' </summary>
    Private Sub ltcDRGSave(ByVal dR As DataRow, ByVal Saup As String, ByVal Ym As String)
        ' Array slots below are filled from index 1. C5 uses 1 to 14 and F1 uses 1 to 23.
        Dim mDRG As modOtherStructure.ltcDrgListRecord : mDRG.Initialize()

        ' Appending "" turns a null column into an empty string before Trim.
        mDRG.Version = ""
        ' Saup is also the key into WKSREC for the provider code and one of the inputs to
        ' ldlAutoSeek at the end.
        mDRG.Saup = Saup
        ' Chart is built from the two chart-number columns and is the key shared by the admission
        ' lookup, SagoymdSeek and ldlAutoSeek.
        mDRG.Chart = kcomChartMake(dR.Item("chartno1"), dR.Item("chartno2"))

        Dim sYuhyung As String = "", Ja As String = "", Grp As String = "", Bet As String = ""
        ' The insurance type found here is passed to the admission lookup and also chooses the
        ' provider code and Etc3 below.
        mDRG.Yuhyung = kcomYuhyungSeek(Trim(dR.Item("insurangb") & ""), sYuhyung, Ja, Grp)
        ' Ibymd and Startymd must be read before the admission lookup because they are among its
        ' keys.
        mDRG.Ibymd = Trim(dR.Item("a_3") & "")
        mDRG.Startymd = Trim(dR.Item("a_4") & "")
        mDRG.Suname = Trim(dR.Item("a_1") & "")

        ' When the admission lookup does not return True, the row is skipped and nothing is
        ' stored. Every step below depends on it, including Etc2, which copies Fibymd.
        If LDRGIbwonSeek(mDRG.Chart, mDRG.Ibymd, mDRG.Yuhyung, mDRG.Startymd, mDRG.Fibymd, mDRG.Jumin, mDRG.Sex, mDRG.Nai, mDRG.Byungsil, mDRG.Jinchal, Bet) = True Then
        Else
            Exit Sub
        End If

        ' Fields from here on are read only for rows whose admission was found.
        mDRG.Gubun = Trim(dR.Item("a_5") & "")
        mDRG.Ymd = Trim(dR.Item("a_6") & "")
        mDRG.Stay = Trim(dR.Item("a_7") & "")
        mDRG.Career = Trim(dR.Item("a_8") & "")
        ' Val reads only the leading number, so "120/80" gives 120 and non-numeric text gives 0.
        ' CInt then rounds halves to even, e.g. 120.5 becomes 120.
        mDRG.BPHigh = CInt(Val(Trim(dR.Item("a_9a") & "")))
        mDRG.BPLow = CInt(Val(Trim(dR.Item("a_9b") & "")))

        ' B1 goes through the same Val and CInt steps as the blood pressure; B2 stays text.
        mDRG.B1 = CInt(Val((Trim(dR.Item("b_1") & ""))))
        mDRG.B2 = Trim(dR.Item("b_2") & "")

        ' C1 to C4 and the C5 slots are kept as trimmed text, not passed through Val.
        mDRG.C1 = Trim(dR.Item("c_1") & "")
        mDRG.C2 = Trim(dR.Item("c_2") & "")
        mDRG.C3 = Trim(dR.Item("c_3") & "")
        mDRG.C4 = Trim(dR.Item("c_4") & "")

        ' Slots 1 to 14 follow the letters a to n in order.
        mDRG.C5(1) = Trim(dR.Item("c_5a") & "")
        mDRG.C5(2) = Trim(dR.Item("c_5b") & "")
        mDRG.C5(3) = Trim(dR.Item("c_5c") & "")
        mDRG.C5(4) = Trim(dR.Item("c_5d") & "")
        mDRG.C5(5) = Trim(dR.Item("c_5e") & "")
        mDRG.C5(6) = Trim(dR.Item("c_5f") & "")
        mDRG.C5(7) = Trim(dR.Item("c_5g") & "")
        mDRG.C5(8) = Trim(dR.Item("c_5h") & "")
        mDRG.C5(9) = Trim(dR.Item("c_5i") & "")
        mDRG.C5(10) = Trim(dR.Item("c_5j") & "")
        mDRG.C5(11) = Trim(dR.Item("c_5k") & "")
        mDRG.C5(12) = Trim(dR.Item("c_5l") & "")
        mDRG.C5(13) = Trim(dR.Item("c_5m") & "")
        mDRG.C5(14) = Trim(dR.Item("c_5n") & "")

        ' C6_b1 is read as text here, whereas ltcDRGSave090 reads the same column through Val.
        mDRG.C6_a = Trim(dR.Item("c_6a") & "")
        mDRG.C6_b1 = Trim(dR.Item("c_6b1") & "")
        mDRG.C6_b2 = Trim(dR.Item("c_6b2") & "")

        ' Val returns 0 for blank or non-numeric text, so missing scores are stored as 0.
        mDRG.D(1) = Val(dR.Item("d_1") & "")
        mDRG.D(2) = Val(dR.Item("d_2") & "")
        mDRG.D(3) = Val(dR.Item("d_3") & "")
        mDRG.D(4) = Val(dR.Item("d_4") & "")
        mDRG.D(5) = Val(dR.Item("d_5") & "")
        mDRG.D(6) = Val(dR.Item("d_6") & "")
        mDRG.D(7) = Val(dR.Item("d_7") & "")
        mDRG.D(8) = Val(dR.Item("d_8") & "")
        mDRG.D(9) = Val(dR.Item("d_9") & "")
        mDRG.D(10) = Val(dR.Item("d_10") & "")
        mDRG.D11 = Val(dR.Item("d_11") & "")

        ' The D12 parts are read only by this method; ltcDRGSave090 does not fill them.
        mDRG.D12_a = Val(dR.Item("d_12a") & "")
        mDRG.D12_b = Val(dR.Item("d_12b") & "")
        mDRG.D12_c = Val(dR.Item("d_12c") & "")

        mDRG.E1 = Val(dR.Item("e_1") & "")
        mDRG.E2 = Val(dR.Item("e_2") & "")
        ' E3 slots 1 to 8 follow the letters a to h.
        mDRG.E3(1) = Val(dR.Item("e_3a") & "")
        mDRG.E3(2) = Val(dR.Item("e_3b") & "")
        mDRG.E3(3) = Val(dR.Item("e_3c") & "")
        mDRG.E3(4) = Val(dR.Item("e_3d") & "")
        mDRG.E3(5) = Val(dR.Item("e_3e") & "")
        mDRG.E3(6) = Val(dR.Item("e_3f") & "")
        mDRG.E3(7) = Val(dR.Item("e_3g") & "")
        mDRG.E3(8) = Val(dR.Item("e_3h") & "")

        mDRG.F1(1) = Val(dR.Item("f_1a") & "")
        ' The F1 sub-items for item a are kept in their own fields, separate from the F1 array
        ' slots.
        mDRG.F1_a1_a = Trim(dR.Item("f_1a1a") & "")
        mDRG.F1_a1_b1 = Val(dR.Item("f_1a1b1") & "")
        mDRG.F1_a1_b2 = Val(dR.Item("f_1a1b2") & "")
        mDRG.F1_a2_a = Trim(dR.Item("f_1a2a") & "")
        mDRG.F1_a2_b1 = Val(dR.Item("f_1a2b1") & "")
        mDRG.F1_a2_b2 = Trim(dR.Item("f_1a2b2") & "")

        ' Slots 2 to 21 read f_1b to f_1u in letter order.
        mDRG.F1(2) = Val(dR.Item("f_1b") & "")
        mDRG.F1(3) = Val(dR.Item("f_1c") & "")
        mDRG.F1(4) = Val(dR.Item("f_1d") & "")
        mDRG.F1(5) = Val(dR.Item("f_1e") & "")
        mDRG.F1(6) = Val(dR.Item("f_1f") & "")
        mDRG.F1(7) = Val(dR.Item("f_1g") & "")
        mDRG.F1(8) = Val(dR.Item("f_1h") & "")
        mDRG.F1(9) = Val(dR.Item("f_1i") & "")
        mDRG.F1(10) = Val(dR.Item("f_1j") & "")
        mDRG.F1(11) = Val(dR.Item("f_1k") & "")
        mDRG.F1(12) = Val(dR.Item("f_1l") & "")
        mDRG.F1(13) = Val(dR.Item("f_1m") & "")
        mDRG.F1(14) = Val(dR.Item("f_1n") & "")
        mDRG.F1(15) = Val(dR.Item("f_1o") & "")
        mDRG.F1(16) = Val(dR.Item("f_1p") & "")
        mDRG.F1(17) = Val(dR.Item("f_1q") & "")
        mDRG.F1(18) = Val(dR.Item("f_1r") & "")
        mDRG.F1(19) = Val(dR.Item("f_1s") & "")
        mDRG.F1(20) = Val(dR.Item("f_1t") & "")
        mDRG.F1(21) = Val(dR.Item("f_1u") & "")
        mDRG.F1(22) = Val(dR.Item("f_1v1") & "")
        ' F1(22) reads f_1v1 and F1(23) reads f_1v, so slot order does not follow column-name
        ' order here.
        mDRG.F1(23) = Val(dR.Item("f_1v") & "")

        mDRG.F2(1) = Val(dR.Item("f_2a") & "")
        mDRG.F2(2) = Val(dR.Item("f_2b") & "")
        mDRG.F2(3) = Val(dR.Item("f_2c") & "")
        mDRG.F2(4) = Val(dR.Item("f_2d") & "")
        mDRG.F2(5) = Val(dR.Item("f_2e") & "")
        mDRG.F2(6) = Val(dR.Item("f_2f") & "")
        mDRG.F2(7) = Val(dR.Item("f_2g") & "")
        mDRG.F2(8) = Val(dR.Item("f_2h") & "")

        ' Only five G1 slots are filled here, g_1a to g_1e.
        mDRG.G1(1) = Val(dR.Item("g_1a") & "")
        mDRG.G1(2) = Val(dR.Item("g_1b") & "")
        mDRG.G1(3) = Val(dR.Item("g_1c") & "")
        mDRG.G1(4) = Val(dR.Item("g_1d") & "")
        mDRG.G1(5) = Val(dR.Item("g_1e") & "")
        ' Item G2 is stored in an array here, slots 1 to 3 for g_2a to g_2c.
        mDRG.G2(1) = Val(dR.Item("g_2a") & "")
        mDRG.G2(2) = Val(dR.Item("g_2b") & "")
        mDRG.G2(3) = Val(dR.Item("g_2c") & "")

        mDRG.G3_a = Val(dR.Item("g_3a") & "")
        mDRG.G3_b = Val(dR.Item("g_3b") & "")

        mDRG.G4 = Val(dR.Item("g_4") & "")

        mDRG.H1 = Val(dR.Item("h_1") & "")
        mDRG.H21_a = Val(dR.Item("h_21a") & "")
        mDRG.H21_b1 = Val(dR.Item("h_21b1") & "")
        mDRG.H21_b2 = Trim(dR.Item("h_21b2") & "")

        mDRG.H22 = Val(dR.Item("h_22") & "")

        mDRG.H3_a = Val(dR.Item("h_3a") & "")
        mDRG.H3_b = Val(dR.Item("h_3b") & "")

        mDRG.H4_a = Trim(dR.Item("h_4a") & "")
        mDRG.H4_b = Trim(dR.Item("h_4b") & "")

        ' I1_a takes the columns ending in 1 and I1_b those ending in 2, for items a to d.
        mDRG.I1_a(1) = Val(dR.Item("i_1a1") & "")
        mDRG.I1_a(2) = Val(dR.Item("i_1b1") & "")
        mDRG.I1_a(3) = Val(dR.Item("i_1c1") & "")
        mDRG.I1_a(4) = Val(dR.Item("i_1d1") & "")

        mDRG.I1_b(1) = Val(dR.Item("i_1a2") & "")
        mDRG.I1_b(2) = Val(dR.Item("i_1b2") & "")
        mDRG.I1_b(3) = Val(dR.Item("i_1c2") & "")
        mDRG.I1_b(4) = Val(dR.Item("i_1d2") & "")

        mDRG.I2_a = Val(dR.Item("i_2a") & "")
        mDRG.I2_b = Trim(dR.Item("i_2b") & "")
        mDRG.I3 = Val(dR.Item("i_3") & "")

        mDRG.I4(1) = Val(dR.Item("i_4a") & "")
        mDRG.I4(2) = Val(dR.Item("i_4b") & "")
        ' The two sub-items of item b sit in their own fields, between array slots 2 and 3.
        mDRG.I4_b1 = Val(dR.Item("i_4b1") & "")
        mDRG.I4_b2 = Val(dR.Item("i_4b2") & "")
        mDRG.I4(3) = Val(dR.Item("i_4c") & "")
        mDRG.I4(4) = Val(dR.Item("i_4d") & "")
        mDRG.I4(5) = Val(dR.Item("i_4e") & "")

        mDRG.I5(1) = Val(dR.Item("i_5a") & "")
        mDRG.I5(2) = Val(dR.Item("i_5b") & "")
        mDRG.I5(3) = Val(dR.Item("i_5c") & "")
        mDRG.I5(4) = Val(dR.Item("i_5d") & "")
        ' The d and e sub-items are read right after their parent slot and kept outside the I5
        ' array.
        mDRG.I5_d1 = Val(dR.Item("i_5d1") & "")
        mDRG.I5_d2 = Val(dR.Item("i_5d2") & "")
        mDRG.I5(5) = Val(dR.Item("i_5e") & "")
        mDRG.I5_e1 = Val(dR.Item("i_5e1") & "")
        mDRG.I5_e2 = Val(dR.Item("i_5e2") & "")
        mDRG.I5(6) = Val(dR.Item("i_5f") & "")
        mDRG.I5(7) = Val(dR.Item("i_5g") & "")

        mDRG.J1 = Val(dR.Item("j_1") & "")

        mDRG.K1(1) = Val(dR.Item("k_1a") & "")
        mDRG.K1(2) = Val(dR.Item("k_1b") & "")
        mDRG.K1(3) = Val(dR.Item("k_1c") & "")
        mDRG.K1(4) = Val(dR.Item("k_1d") & "")
        mDRG.K1(5) = Val(dR.Item("k_1e") & "")
        mDRG.K1(6) = Val(dR.Item("k_1f") & "")
        mDRG.K1(7) = Val(dR.Item("k_1g") & "")
        mDRG.K1(8) = Val(dR.Item("k_1h") & "")
        mDRG.K1(9) = Val(dR.Item("k_1i") & "")
        mDRG.K1(10) = Val(dR.Item("k_1j") & "")
        mDRG.K1(11) = Val(dR.Item("k_1k") & "")
        mDRG.K1(12) = Val(dR.Item("k_1l") & "")

        mDRG.Tester = Trim(dR.Item("jk_name") & "")

        ' Etc1 is always "0" for these records.
        mDRG.Etc1 = "0"
        mDRG.Etc2 = mDRG.Fibymd
        ' sY is handed to SagoymdSeek, but only its returned value sM is kept, as Etc3.
        Dim sM As String = "", sY As String = ""
        ' Yuhyung "08" is the only case that fills Etc3 from SagoymdSeek; otherwise Etc3 stays
        ' empty.
        If Trim(mDRG.Yuhyung) = "08" Then sM = SagoymdSeek(sY, mDRG.Chart, mDRG.Yuhyung, mDRG.Startymd)
        If Trim(mDRG.Yuhyung) = "08" Then
            ' For Yuhyung "08" the provider code is SYoyangNo with "0" appended, e.g. "1234567"
            ' becomes "12345670". Other types use Yoyangno unchanged.
            mDRG.YoyangKiho = WKSREC(Saup).SYoyangNo & "0"
        Else
            mDRG.YoyangKiho = WKSREC(Saup).Yoyangno
        End If
        mDRG.Etc3 = sM
        mDRG.Etc4 = ""
        mDRG.Etc5 = ""
        mDRG.Etc11 = 0 '보훈구분
        ' encType comes from the shared setting WSREC.Setup237, not from the row.
        mDRG.encType = WSREC.Setup237

        ' Auto is derived from Saup, Chart, Yuhyung, Ibymd and Startymd. Those fields must already
        ' hold their final values before this call and the insert.
        mDRG.Auto = ldlAutoSeek(mDRG.Saup, mDRG.Chart, mDRG.Yuhyung, mDRG.Ibymd, mDRG.Startymd, "0")
        ' This insert is the method's only write, so a row skipped at the admission lookup leaves
        ' no trace.
        ldlTableInsert(mDRG)
    End Sub

    ''' <summary>
    ''' The same for a row of mdh_pyungga, the sheet of 20191101 (version "090"). Its columns are
    ''' named as in mdh_pyung: the section letter, "_", the item number and the sub-item (a_10a,
    ''' c_7b1, f_1a2b2); the 28 items of F1 run f_1a to f_1z, then f_1aa and f_1ab. Blank numbers
    ''' give 0. The row is only stored when the matching admission is found.
    ''' </summary>
    Private Sub ltcDRGSave090(ByVal dR As DataRow, ByVal Saup As String, ByVal Ym As String)
        Dim mDRG As modOtherStructure.ltcDrgListRecord : mDRG.Initialize()
        ' ItemLetter, declared next, turns an item number into its column letters: 1 gives "a" and
        ' 26 gives "z" through ChrW(96 + n); above 26 it prefixes "a" to ChrW(70 + n), so 27 gives
        ' "aa" and 28 gives "ab". The loops below pass at most 28.
        Dim i As Integer
        ' Item letters a, b, c ... z, aa, ab ...
        Dim ItemLetter = Function(n As Integer) If(n <= 26, ChrW(96 + n), "a" & ChrW(70 + n))
        ' Txt and Num append "" before Trim, so a null column reads as "" and Num then gives 0
        ' through Val; the record's field types decide how each result is finally stored.
        Dim Txt = Function(col As String) Trim(dR.Item(col) & "")
        Dim Num = Function(col As String) Val(Trim(dR.Item(col) & ""))

        ' Unlike ltcDRGSave, which leaves Version as "", this method tags every record it builds
        ' with "090".
        mDRG.Version = "090"
        mDRG.Saup = Saup
        mDRG.Chart = kcomChartMake(dR.Item("chartno1"), dR.Item("chartno2"))

        Dim sYuhyung As String = "", Ja As String = "", Grp As String = "", Bet As String = ""
        mDRG.Yuhyung = kcomYuhyungSeek(Txt("insurangb"), sYuhyung, Ja, Grp)
        mDRG.Ibymd = Txt("a_3")
        mDRG.Startymd = Txt("a_4")
        mDRG.Suname = Txt("a_1")

        ' Fibymd is set nowhere else in this method, so Etc2 further down gets whatever value it
        ' holds after this call. A False result leaves the method before any field below is read.
        If LDRGIbwonSeek(mDRG.Chart, mDRG.Ibymd, mDRG.Yuhyung, mDRG.Startymd, mDRG.Fibymd, mDRG.Jumin, mDRG.Sex, mDRG.Nai, mDRG.Byungsil, mDRG.Jinchal, Bet) = False Then
            Exit Sub
        End If

        mDRG.Gubun = Txt("a_5")
        mDRG.Ymd = Txt("a_6")
        mDRG.Stay = Txt("a_7")
        mDRG.Career = Txt("a_8")
        ' Num reads only the leading number, so "120/80" gives 120; CInt then rounds halves to
        ' even.
        mDRG.BPHigh = CInt(Num("a_9a"))
        mDRG.BPLow = CInt(Num("a_9b"))
        ' For i = 1 To 4 this reads a_10a, a_10b, a_10c and a_10d into A10 slots 1 to 4.
        For i = 1 To 4 : mDRG.A10(i) = Num("a_10" & ItemLetter(i)) : Next
        mDRG.A11 = Num("a_11")
        mDRG.A12_a = Num("a_12a")
        ' These sub-items use a numeric suffix, a_12b1 to a_12b8, not ItemLetter.
        For i = 1 To 8 : mDRG.A12_b(i) = Num("a_12b" & i) : Next
        mDRG.A13 = Num("a_13")
        For i = 1 To 7 : mDRG.A14(i) = Num("a_14" & ItemLetter(i)) : Next

        mDRG.B1 = CInt(Num("b_1"))
        mDRG.B2 = Txt("b_2")

        mDRG.C1 = Txt("c_1")
        mDRG.C2 = Txt("c_2")
        mDRG.C3 = Txt("c_3")
        mDRG.C4 = Txt("c_4")
        ' Slots 1 to 14 read c_5a to c_5n, the same columns ltcDRGSave reads one by one.
        For i = 1 To 14 : mDRG.C5(i) = Txt("c_5" & ItemLetter(i)) : Next
        mDRG.C6_a = Txt("c_6a")
        ' Here C6_b1 and the numeric C7 parts go through Num; ltcDRGSave reads c_6b1 as trimmed
        ' text instead.
        mDRG.C6_b1 = Num("c_6b1")
        mDRG.C6_b2 = Txt("c_6b2")
        mDRG.C7_a = Num("c_7a")
        mDRG.C7_b1 = Num("c_7b1")
        mDRG.C7_b2 = Txt("c_7b2")
        mDRG.C7_c = Num("c_7c")
        mDRG.C7_d1 = Num("c_7d1")
        mDRG.C7_d2 = Txt("c_7d2")

        ' Item D uses a numeric suffix, so slot 1 reads d_1 and slot 10 reads d_10.
        For i = 1 To 10 : mDRG.D(i) = Num("d_" & i) : Next
        mDRG.D11 = Num("d_11")

        mDRG.E1 = Num("e_1")
        mDRG.E2 = Num("e_2")
        For i = 1 To 8 : mDRG.E3(i) = Num("e_3" & ItemLetter(i)) : Next
        ' E3_g1 is a text sub-item of item g, kept apart from the numeric E3 slots.
        mDRG.E3_g1 = Txt("e_3g1")
        mDRG.E4 = Num("e_4")

        ' Trace: i = 22 reads f_1v, i = 23 reads f_1w, i = 27 reads f_1aa and i = 28 reads f_1ab.
        ' In ltcDRGSave slot 22 reads f_1v1 and slot 23 reads f_1v, so the same slot number comes
        ' from different columns in the two layouts.
        For i = 1 To 28 : mDRG.F1(i) = Num("f_1" & ItemLetter(i)) : Next
        mDRG.F1_a1_a = Txt("f_1a1a")
        mDRG.F1_a1_b1 = Num("f_1a1b1")
        mDRG.F1_a1_b2 = Num("f_1a1b2")
        mDRG.F1_a2_a = Txt("f_1a2a")
        mDRG.F1_a2_b1 = Num("f_1a2b1")
        mDRG.F1_a2_b2 = Txt("f_1a2b2")
        For i = 1 To 8 : mDRG.F2(i) = Num("f_2" & ItemLetter(i)) : Next

        ' G1 has seven slots here, g_1a to g_1g, against five in ltcDRGSave; the two sub-items of
        ' item a go to their own fields.
        For i = 1 To 7 : mDRG.G1(i) = Num("g_1" & ItemLetter(i)) : Next
        mDRG.G1_a1 = Num("g_1a1")
        mDRG.G1_a2 = Num("g_1a2")
        ' Item G2 is stored in separate named fields here, not in the G2 array that ltcDRGSave
        ' fills.
        mDRG.G2_a = Num("g_2a")
        mDRG.G2_b1 = Num("g_2b1")
        mDRG.G2_b2 = Num("g_2b2")
        mDRG.G2_b3 = Num("g_2b3")
        mDRG.G2_c = Num("g_2c")
        mDRG.G3_a = Num("g_3a")
        mDRG.G3_b = Num("g_3b")
        mDRG.G4 = Num("g_4")

        mDRG.H1 = Num("h_1")
        mDRG.H21_a = Num("h_21a")
        mDRG.H21_b1 = Num("h_21b1")
        mDRG.H21_b2 = Txt("h_21b2")
        mDRG.H22 = Num("h_22")
        ' The H23 fields are filled only by this method.
        mDRG.H23_a = Num("h_23a")
        mDRG.H23_b1 = Num("h_23b1")
        mDRG.H23_b2 = Txt("h_23b2")
        mDRG.H3_a = Num("h_3a")
        mDRG.H3_b = Num("h_3b")
        mDRG.H4_a = Txt("h_4a")
        mDRG.H4_b = Txt("h_4b")

        ' Each pass reads two columns: i = 1 gives i_1a1 into I1_a(1) and i_1a2 into I1_b(1), up
        ' to i_1d1 and i_1d2 for i = 4.
        For i = 1 To 4
            mDRG.I1_a(i) = Num("i_1" & ItemLetter(i) & "1")
            mDRG.I1_b(i) = Num("i_1" & ItemLetter(i) & "2")
        Next
        mDRG.I2_a = Num("i_2a")
        mDRG.I2_b = Txt("i_2b")
        mDRG.I3 = Num("i_3")
        For i = 1 To 5 : mDRG.I4(i) = Num("i_4" & ItemLetter(i)) : Next
        ' I5 slots 1 to 7 read i_5a to i_5g; the d and e sub-items are read into their own fields
        ' right after.
        For i = 1 To 7 : mDRG.I5(i) = Num("i_5" & ItemLetter(i)) : Next
        mDRG.I5_d1 = Num("i_5d1")
        mDRG.I5_d2 = Num("i_5d2")
        mDRG.I5_e1 = Num("i_5e1")
        mDRG.I5_e2 = Num("i_5e2")

        mDRG.J1 = Num("j_1")
        ' J2 to J4 are filled only by this method.
        mDRG.J2 = Num("j_2")
        mDRG.J3 = Num("j_3")
        mDRG.J4 = Num("j_4")

        ' K1 slots 1 to 12 read k_1a to k_1l; the sub-items of e and j are separate fields.
        For i = 1 To 12 : mDRG.K1(i) = Num("k_1" & ItemLetter(i)) : Next
        mDRG.K1_e1 = Num("k_1e1")
        mDRG.K1_e2 = Num("k_1e2")
        mDRG.K1_j1 = Num("k_1j1")
        mDRG.K1_j2 = Num("k_1j2")
        mDRG.K2 = Num("k_2")

        mDRG.Tester = Txt("jk_name")

        mDRG.Etc1 = "0"
        mDRG.Etc2 = mDRG.Fibymd
        Dim sM As String = "", sY As String = ""
        ' One test handles both steps that ltcDRGSave tests twice: for Yuhyung "08" the onset
        ' lookup runs and the provider code is SYoyangNo plus "0"; otherwise sM stays "" and
        ' Yoyangno is used.
        If Trim(mDRG.Yuhyung) = "08" Then
            sM = SagoymdSeek(sY, mDRG.Chart, mDRG.Yuhyung, mDRG.Startymd)
            mDRG.YoyangKiho = WKSREC(Saup).SYoyangNo & "0"
        Else
            mDRG.YoyangKiho = WKSREC(Saup).Yoyangno
        End If
        mDRG.Etc3 = sM
        mDRG.Etc4 = ""
        mDRG.Etc5 = ""
        mDRG.Etc11 = 0
        mDRG.encType = WSREC.Setup237

        ' Auto is computed only after Saup, Chart, Yuhyung, Ibymd and Startymd hold their final
        ' values, and ldlTableInsert is the only write this method makes.
        mDRG.Auto = ldlAutoSeek(mDRG.Saup, mDRG.Chart, mDRG.Yuhyung, mDRG.Ibymd, mDRG.Startymd, "0")
        ldlTableInsert(mDRG)
    End Sub

End Class
