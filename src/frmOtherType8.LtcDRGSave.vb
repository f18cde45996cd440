' Builds one flat list record from a patient assessment and saves it through ldlTableInsert.
' ltcDRGSave takes header data from jrR and njR, then cuts each numbered text segment of naR.평가표내용
' at fixed offsets with HMid and HLeft. Most items pass through Val and CInt, a few stay as text,
' and two go through sosuCalculate and CSng. For Yuhyung "08" it also fetches a date through
' SagoymdSeek and takes the institution code from a different WKSREC field. ldlAutoSeek and the
' insert run only after every other field is filled.
Imports System.Data.OleDb
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports System.Drawing.SystemIcons
Imports GrapeCity.Spreadsheet.Data

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills naV field by field in segment order, so a layout change in one segment touches only
    ''' its own block; nothing is returned and the only side effect is the final insert.
    ''' </summary>
    Private Sub ltcDRGSave(ByVal naR As neoADRGRecord, ByVal njR As neoJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        Dim naV As ltcDrgListRecord : naV.Initialize()

        ' Version is a fixed literal; identity fields come from jrR, while admission dates and the
        ' ward code come from njR, and Age is stored as text in Nai.
        naV.Version = "089" : naV.Saup = jrR.Saup : naV.Chart = jrR.Chart
        naV.Yuhyung = jrR.Yuhyung : naV.Ibymd = njR.Ibymd : naV.Fibymd = njR.FIbymd : naV.Startymd = njR.Startymd
        naV.Suname = jrR.Suname : naV.Jumin = jrR.Jumin : naV.Sex = jrR.Sex : naV.Nai = CStr(jrR.Age) : naV.Byungsil = njR.bsCode

        ' Segment 1 layout: position 17 one character, 18 to 25 an eight-character Ymd, 26 and 27
        ' single flags, 28 to 30 and 31 to 33 the two three-digit BP values; Val turns "120" into
        ' 120 and a blank slice into 0, so a missing number saves as 0 rather than failing.
        naV.Gubun = HMid(naR.평가표내용(1), 17, 1) : naV.Ymd = HMid(naR.평가표내용(1), 18, 8)
        naV.Stay = HMid(naR.평가표내용(1), 26, 1) : naV.Career = HMid(naR.평가표내용(1), 27, 1)
        naV.BPHigh = CInt(Val(HMid(naR.평가표내용(1), 28, 3))) : naV.BPLow = CInt(Val(HMid(naR.평가표내용(1), 31, 3)))

        ' Segment 2: B1 is numeric, while B2 keeps its raw character.
        naV.B1 = CInt(Val(HLeft(naR.평가표내용(2), 1))) : naV.B2 = HMid(naR.평가표내용(2), 2, 1)
        ' Segment 3: positions 1 to 4 fill C1 to C4 as text, and C5(n) reads position n+4, so
        ' C5(14) ends at 18.
        naV.C1 = HLeft(naR.평가표내용(3), 1) : naV.C2 = HMid(naR.평가표내용(3), 2, 1) : naV.C3 = HMid(naR.평가표내용(3), 3, 1) : naV.C4 = HMid(naR.평가표내용(3), 4, 1)
        naV.C5(1) = HMid(naR.평가표내용(3), 5, 1) : naV.C5(2) = HMid(naR.평가표내용(3), 6, 1) : naV.C5(3) = HMid(naR.평가표내용(3), 7, 1)
        naV.C5(4) = HMid(naR.평가표내용(3), 8, 1) : naV.C5(5) = HMid(naR.평가표내용(3), 9, 1) : naV.C5(6) = HMid(naR.평가표내용(3), 10, 1)
        naV.C5(7) = HMid(naR.평가표내용(3), 11, 1) : naV.C5(8) = HMid(naR.평가표내용(3), 12, 1) : naV.C5(9) = HMid(naR.평가표내용(3), 13, 1)
        naV.C5(10) = HMid(naR.평가표내용(3), 14, 1) : naV.C5(11) = HMid(naR.평가표내용(3), 15, 1) : naV.C5(12) = HMid(naR.평가표내용(3), 16, 1)
        naV.C5(13) = HMid(naR.평가표내용(3), 17, 1)
        naV.C5(14) = HMid(naR.평가표내용(3), 18, 1) : naV.C6_a = HMid(naR.평가표내용(3), 19, 1)
        ' C6_b1 is a two-digit number at 20 to 21, and C6_b2 an eight-character string at 22 to
        ' 29.
        naV.C6_b1 = CInt(Val(HMid(naR.평가표내용(3), 20, 2))) : naV.C6_b2 = HMid(naR.평가표내용(3), 22, 8)

        ' Segment 4: D(n) reads position n for 1 to 10, then D11 and D12_a to D12_c continue at 11
        ' to 14.
        naV.D(1) = CInt(Val(HLeft(naR.평가표내용(4), 1))) : naV.D(2) = CInt(Val(HMid(naR.평가표내용(4), 2, 1))) : naV.D(3) = CInt(Val(HMid(naR.평가표내용(4), 3, 1)))
        naV.D(4) = CInt(Val(HMid(naR.평가표내용(4), 4, 1))) : naV.D(5) = CInt(Val(HMid(naR.평가표내용(4), 5, 1))) : naV.D(6) = CInt(Val(HMid(naR.평가표내용(4), 6, 1)))
        naV.D(7) = CInt(Val(HMid(naR.평가표내용(4), 7, 1))) : naV.D(8) = CInt(Val(HMid(naR.평가표내용(4), 8, 1))) : naV.D(9) = CInt(Val(HMid(naR.평가표내용(4), 9, 1)))
        naV.D(10) = CInt(Val(HMid(naR.평가표내용(4), 10, 1)))
        naV.D11 = CInt(Val(HMid(naR.평가표내용(4), 11, 1)))
        naV.D12_a = CInt(Val(HMid(naR.평가표내용(4), 12, 1)))
        naV.D12_b = CInt(Val(HMid(naR.평가표내용(4), 13, 1)))
        naV.D12_c = CInt(Val(HMid(naR.평가표내용(4), 14, 1)))

        ' Segment 5: E1 and E2 take positions 1 and 2, and E3(n) reads position n+2, ending at 10.
        naV.E1 = CInt(Val(HLeft(naR.평가표내용(5), 1)))
        naV.E2 = CInt(Val(HMid(naR.평가표내용(5), 2, 1)))
        naV.E3(1) = CInt(Val(HMid(naR.평가표내용(5), 3, 1)))
        naV.E3(2) = CInt(Val(HMid(naR.평가표내용(5), 4, 1)))
        naV.E3(3) = CInt(Val(HMid(naR.평가표내용(5), 5, 1)))
        naV.E3(4) = CInt(Val(HMid(naR.평가표내용(5), 6, 1)))
        naV.E3(5) = CInt(Val(HMid(naR.평가표내용(5), 7, 1)))
        naV.E3(6) = CInt(Val(HMid(naR.평가표내용(5), 8, 1)))
        naV.E3(7) = CInt(Val(HMid(naR.평가표내용(5), 9, 1)))
        naV.E3(8) = CInt(Val(HMid(naR.평가표내용(5), 10, 1)))

        ' Segment 6 opens with F1(1), then nested sub-items at 2 to 20 before F1 resumes.
        naV.F1(1) = CInt(Val(HLeft(naR.평가표내용(6), 1)))
        naV.F1_a1_a = HMid(naR.평가표내용(6), 2, 1) : naV.F1_a1_b1 = CInt(Val(HMid(naR.평가표내용(6), 3, 3))) : naV.F1_a1_b2 = CInt(Val(HMid(naR.평가표내용(6), 6, 3)))
        naV.F1_a2_a = HMid(naR.평가표내용(6), 9, 1)
        ' This three-character slice is converted through sosuCalculate and CSng, not Val; H21_b1
        ' below follows the same path with four characters.
        naV.F1_a2_b1 = CSng(sosuCalculate(HMid(naR.평가표내용(6), 10, 3), 1))
        naV.F1_a2_b2 = HMid(naR.평가표내용(6), 13, 8)
        ' F1(2) to F1(21) read positions 21 to 40, that is F1(n) at n+19.
        naV.F1(2) = CInt(Val(HMid(naR.평가표내용(6), 21, 1)))
        naV.F1(3) = CInt(Val(HMid(naR.평가표내용(6), 22, 1)))
        naV.F1(4) = CInt(Val(HMid(naR.평가표내용(6), 23, 1)))
        naV.F1(5) = CInt(Val(HMid(naR.평가표내용(6), 24, 1)))
        naV.F1(6) = CInt(Val(HMid(naR.평가표내용(6), 25, 1)))
        naV.F1(7) = CInt(Val(HMid(naR.평가표내용(6), 26, 1)))
        naV.F1(8) = CInt(Val(HMid(naR.평가표내용(6), 27, 1)))
        naV.F1(9) = CInt(Val(HMid(naR.평가표내용(6), 28, 1)))
        naV.F1(10) = CInt(Val(HMid(naR.평가표내용(6), 29, 1)))
        naV.F1(11) = CInt(Val(HMid(naR.평가표내용(6), 30, 1)))
        naV.F1(12) = CInt(Val(HMid(naR.평가표내용(6), 31, 1)))
        naV.F1(13) = CInt(Val(HMid(naR.평가표내용(6), 32, 1)))
        naV.F1(14) = CInt(Val(HMid(naR.평가표내용(6), 33, 1)))
        naV.F1(15) = CInt(Val(HMid(naR.평가표내용(6), 34, 1)))
        naV.F1(16) = CInt(Val(HMid(naR.평가표내용(6), 35, 1)))
        naV.F1(17) = CInt(Val(HMid(naR.평가표내용(6), 36, 1)))
        naV.F1(18) = CInt(Val(HMid(naR.평가표내용(6), 37, 1)))
        naV.F1(19) = CInt(Val(HMid(naR.평가표내용(6), 38, 1)))
        naV.F1(20) = CInt(Val(HMid(naR.평가표내용(6), 39, 1)))
        naV.F1(21) = CInt(Val(HMid(naR.평가표내용(6), 40, 1)))
        ' F1(22) reads position 51 and F1(23) reads 41, so the index order does not follow the
        ' position order here; keep this mapping when editing.
        naV.F1(22) = CInt(Val(HMid(naR.평가표내용(6), 51, 1)))
        naV.F1(23) = CInt(Val(HMid(naR.평가표내용(6), 41, 1)))
        ' F2(n) reads position n+41, covering 42 to 49.
        naV.F2(1) = CInt(Val(HMid(naR.평가표내용(6), 42, 1)))
        naV.F2(2) = CInt(Val(HMid(naR.평가표내용(6), 43, 1)))
        naV.F2(3) = CInt(Val(HMid(naR.평가표내용(6), 44, 1)))
        naV.F2(4) = CInt(Val(HMid(naR.평가표내용(6), 45, 1)))
        naV.F2(5) = CInt(Val(HMid(naR.평가표내용(6), 46, 1)))
        naV.F2(6) = CInt(Val(HMid(naR.평가표내용(6), 47, 1)))
        naV.F2(7) = CInt(Val(HMid(naR.평가표내용(6), 48, 1)))
        naV.F2(8) = CInt(Val(HMid(naR.평가표내용(6), 49, 1)))

        ' Segment 7: G1(1..5) at 1 to 5, G2(1..3) at 6 to 8, then G3_a, G3_b and G4 at 9 to 11.
        naV.G1(1) = CInt(Val(HLeft(naR.평가표내용(7), 1)))
        naV.G1(2) = CInt(Val(HMid(naR.평가표내용(7), 2, 1)))
        naV.G1(3) = CInt(Val(HMid(naR.평가표내용(7), 3, 1)))
        naV.G1(4) = CInt(Val(HMid(naR.평가표내용(7), 4, 1)))
        naV.G1(5) = CInt(Val(HMid(naR.평가표내용(7), 5, 1)))
        naV.G2(1) = CInt(Val(HMid(naR.평가표내용(7), 6, 1)))
        naV.G2(2) = CInt(Val(HMid(naR.평가표내용(7), 7, 1)))
        naV.G2(3) = CInt(Val(HMid(naR.평가표내용(7), 8, 1)))
        naV.G3_a = CInt(Val(HMid(naR.평가표내용(7), 9, 1)))
        naV.G3_b = CInt(Val(HMid(naR.평가표내용(7), 10, 1)))
        naV.G4 = CInt(Val(HMid(naR.평가표내용(7), 11, 1)))

        ' Segment 8: H21_b2 is an eight-character string at 7 to 14; H4_a and H4_b stay as text.
        naV.H1 = CInt(Val(HLeft(naR.평가표내용(8), 1)))
        naV.H21_a = CInt(Val(HMid(naR.평가표내용(8), 2, 1)))
        naV.H21_b1 = CSng(sosuCalculate(HMid(naR.평가표내용(8), 3, 4), 1))
        naV.H21_b2 = HMid(naR.평가표내용(8), 7, 8)
        naV.H22 = CInt(Val(HMid(naR.평가표내용(8), 15, 1)))
        naV.H3_a = CInt(Val(HMid(naR.평가표내용(8), 16, 1)))
        naV.H3_b = CInt(Val(HMid(naR.평가표내용(8), 17, 1)))
        naV.H4_a = (HMid(naR.평가표내용(8), 18, 1))
        naV.H4_b = (HMid(naR.평가표내용(8), 19, 1))

        ' Segment 9 starts with two-digit numbers: I1_a(n) reads from position 2n-1, so I1_a(3)
        ' reads 5 to 6, and I1_b(n) reads from 2n+7, ending at 16.
        naV.I1_a(1) = CInt(Val(HLeft(naR.평가표내용(9), 2))) : naV.I1_a(2) = CInt(Val(HMid(naR.평가표내용(9), 3, 2))) : naV.I1_a(3) = CInt(Val(HMid(naR.평가표내용(9), 5, 2)))
        naV.I1_a(4) = CInt(Val(HMid(naR.평가표내용(9), 7, 2)))

        naV.I1_b(1) = CInt(Val(HMid(naR.평가표내용(9), 9, 2))) : naV.I1_b(2) = CInt(Val(HMid(naR.평가표내용(9), 11, 2))) : naV.I1_b(3) = CInt(Val(HMid(naR.평가표내용(9), 13, 2)))
        naV.I1_b(4) = CInt(Val(HMid(naR.평가표내용(9), 15, 2)))

        naV.I2_a = CInt(Val(HMid(naR.평가표내용(9), 17, 1))) : naV.I2_b = HMid(naR.평가표내용(9), 18, 8)
        naV.I3 = CInt(Val(HMid(naR.평가표내용(9), 26, 1)))
        ' Positions 27 to 44 run contiguously, with the I4 and I5 sub-fields placed between the
        ' indexed items.
        naV.I4(1) = CInt(Val(HMid(naR.평가표내용(9), 27, 1))) : naV.I4(2) = CInt(Val(HMid(naR.평가표내용(9), 28, 1)))
        naV.I4_b1 = CInt(Val(HMid(naR.평가표내용(9), 29, 1))) : naV.I4_b2 = CInt(Val(HMid(naR.평가표내용(9), 30, 1)))
        naV.I4(3) = CInt(Val(HMid(naR.평가표내용(9), 31, 1))) : naV.I4(4) = CInt(Val(HMid(naR.평가표내용(9), 32, 1))) : naV.I4(5) = CInt(Val(HMid(naR.평가표내용(9), 33, 1)))
        naV.I5(1) = CInt(Val(HMid(naR.평가표내용(9), 34, 1))) : naV.I5(2) = CInt(Val(HMid(naR.평가표내용(9), 35, 1))) : naV.I5(3) = CInt(Val(HMid(naR.평가표내용(9), 36, 1)))
        naV.I5(4) = CInt(Val(HMid(naR.평가표내용(9), 37, 1))) : naV.I5_d1 = CInt(Val(HMid(naR.평가표내용(9), 38, 1))) : naV.I5_d2 = CInt(Val(HMid(naR.평가표내용(9), 39, 1)))
        naV.I5(5) = CInt(Val(HMid(naR.평가표내용(9), 40, 1))) : naV.I5_e1 = CInt(Val(HMid(naR.평가표내용(9), 41, 1))) : naV.I5_e2 = CInt(Val(HMid(naR.평가표내용(9), 42, 1)))
        naV.I5(6) = CInt(Val(HMid(naR.평가표내용(9), 43, 1))) : naV.I5(7) = CInt(Val(HMid(naR.평가표내용(9), 44, 1)))

        ' The only HLeft call with a third argument.
        naV.J1 = CInt(Val(HLeft(naR.평가표내용(10), 1, True)))

        ' Segment 11: K1(n) reads position n for 1 to 12, and K2 reads 13.
        naV.K1(1) = CInt(Val(HLeft(naR.평가표내용(11), 1))) : naV.K1(2) = CInt(Val(HMid(naR.평가표내용(11), 2, 1))) : naV.K1(3) = CInt(Val(HMid(naR.평가표내용(11), 3, 1)))
        naV.K1(4) = CInt(Val(HMid(naR.평가표내용(11), 4, 1))) : naV.K1(5) = CInt(Val(HMid(naR.평가표내용(11), 5, 1)))
        naV.K1(6) = CInt(Val(HMid(naR.평가표내용(11), 6, 1)))
        naV.K1(7) = CInt(Val(HMid(naR.평가표내용(11), 7, 1))) : naV.K1(8) = CInt(Val(HMid(naR.평가표내용(11), 8, 1))) : naV.K1(9) = CInt(Val(HMid(naR.평가표내용(11), 9, 1)))
        naV.K1(10) = CInt(Val(HMid(naR.평가표내용(11), 10, 1))) : naV.K1(11) = CInt(Val(HMid(naR.평가표내용(11), 11, 1))) : naV.K1(12) = CInt(Val(HMid(naR.평가표내용(11), 12, 1)))
        naV.K2 = CInt(Val(HMid(naR.평가표내용(11), 13, 1)))

        ' Etc1 is always "0" and Etc2 repeats the FIbymd already stored in Fibymd.
        naV.Tester = naR.작성자 : naV.Etc1 = CStr(0) : naV.Etc2 = njR.FIbymd

        ' strSagoymd stays empty unless Yuhyung is "08", so Etc3 is blank for every other type.
        Dim B_Ymd As String : B_Ymd = "" : Dim strSagoymd As String = ""
        If Trim(naV.Yuhyung) = "08" Then strSagoymd = SagoymdSeek(B_Ymd, njR, jrR)
        ' Trim lets a space-padded "08" match; CInt(naV.Saup) indexes WKSREC, so a non-numeric
        ' Saup throws InvalidCastException before anything is saved.
        If Trim(naV.Yuhyung) = "08" Then naV.YoyangKiho = WKSREC(CInt(naV.Saup)).SYoyangNo & "0" Else naV.YoyangKiho = WKSREC(CInt(naV.Saup)).Yoyangno

        naV.Etc3 = strSagoymd : naV.Etc4 = "" : naV.Etc5 = ""

        ' encType comes from the shared setup record WSREC rather than from the assessment.
        naV.Etc11 = naR.ADL : naV.inUser = naR.작성자 : naV.inDate = naR.작성일자 : naV.encType = WSREC.Setup237
        ' Must follow the lines above because it reads Saup, Chart, Yuhyung, Ibymd and Startymd
        ' from naV.
        naV.Auto = ldlAutoSeek(naV.Saup, naV.Chart, naV.Yuhyung, naV.Ibymd, naV.Startymd, "0")

        ' Runs last so the stored record carries Auto and every segment field.
        ldlTableInsert(naV)
    End Sub

End Class
