' Builds one long-term-care DRG list row from three records and saves it. Patient and admission
' fields come from jrR and epjR. The assessment answers are cut by fixed start position and length
' out of elements 1 to 11 of epaR.평가표자료. Type-"08" rows then get extra lookups, authoring metadata
' is stamped, the Auto key is found, and ldlTableInsert writes the row. The field order matters:
' Auto can only be computed once the identity fields it is looked up by have been filled.
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    '****************************************************************************************************************************************************************
    Private Sub ltcDRGSave(epaR As frmOtherType9.emrProADRGRecord, epjR As frmOtherType9.emrProJinryoRecord, jrR As jrRecord)
        ' The record is a structure, so Nothing only clears it; Initialize must run before the
        ' indexed assignments below, which write array elements from 1 upward (C5 up to 14, F1 up
        ' to 23, K1 up to 12).
        Dim aRec As ltcDrgListRecord = Nothing

        aRec.Initialize()

        aRec.Version = "089"
        aRec.Saup = jrR.Saup
        aRec.Chart = jrR.Chart
        aRec.Yuhyung = jrR.Yuhyung
        ' Admission and start dates come from the jinryo record, while identity fields above come
        ' from jrR, so the two records must describe the same stay.
        aRec.Ibymd = epjR.Ibymd
        aRec.Fibymd = epjR.FIbymd
        aRec.Startymd = epjR.Startymd

        aRec.Suname = jrR.Suname
        aRec.Jumin = jrR.Jumin
        aRec.Sex = jrR.Sex
        ' Age is stored as text, so a numeric age of 7 is saved as "7", not zero-padded.
        aRec.Nai = CStr(jrR.Age)

        aRec.Byungsil = epjR.bsCode

        ' Element 1 is unpacked by fixed position: Gubun at 17, an 8-character date at 18–25, Stay
        ' at 26, Career at 27, then two 3-character blood pressures at 28–30 and 31–33.
        aRec.Gubun = HMid(epaR.평가표자료(1), 17, 1)
        aRec.Ymd = HMid(epaR.평가표자료(1), 18, 8)

        aRec.Stay = HMid(epaR.평가표자료(1), 26, 1)
        aRec.Career = HMid(epaR.평가표자료(1), 27, 1)
        ' Val turns blank or non-digit text into 0, so missing blood pressure digits save as 0
        ' rather than failing. For example, "135" in positions 28–30 gives BPHigh = 135.
        aRec.BPHigh = Val(HMid(epaR.평가표자료(1), 28, 3))
        aRec.BPLow = Val(HMid(epaR.평가표자료(1), 31, 3))

        aRec.B1 = Val(HLeft(epaR.평가표자료(2), 1))
        aRec.B2 = HMid(epaR.평가표자료(2), 2, 1)

        ' The C answers and C6_b2 are kept as raw characters without Val, so a blank answer stays
        ' blank instead of becoming 0.
        aRec.C1 = HLeft(epaR.평가표자료(3), 1)
        aRec.C2 = HMid(epaR.평가표자료(3), 2, 1)
        aRec.C3 = HMid(epaR.평가표자료(3), 3, 1)
        aRec.C4 = HMid(epaR.평가표자료(3), 4, 1)

        aRec.C5(1) = HMid(epaR.평가표자료(3), 5, 1)
        aRec.C5(2) = HMid(epaR.평가표자료(3), 6, 1)
        aRec.C5(3) = HMid(epaR.평가표자료(3), 7, 1)
        aRec.C5(4) = HMid(epaR.평가표자료(3), 8, 1)
        aRec.C5(5) = HMid(epaR.평가표자료(3), 9, 1)
        aRec.C5(6) = HMid(epaR.평가표자료(3), 10, 1)
        aRec.C5(7) = HMid(epaR.평가표자료(3), 11, 1)
        aRec.C5(8) = HMid(epaR.평가표자료(3), 12, 1)
        aRec.C5(9) = HMid(epaR.평가표자료(3), 13, 1)
        aRec.C5(10) = HMid(epaR.평가표자료(3), 14, 1)
        aRec.C5(11) = HMid(epaR.평가표자료(3), 15, 1)
        aRec.C5(12) = HMid(epaR.평가표자료(3), 16, 1)
        aRec.C5(13) = HMid(epaR.평가표자료(3), 17, 1)
        aRec.C5(14) = HMid(epaR.평가표자료(3), 18, 1)

        aRec.C6_a = HMid(epaR.평가표자료(3), 19, 1)
        aRec.C6_b1 = Val(HMid(epaR.평가표자료(3), 20, 2))
        aRec.C6_b2 = HMid(epaR.평가표자료(3), 22, 8)

        ' In element 4, positions 1–10 fill D(1)–D(10) in order, and positions 11–14 follow as D11
        ' and the three D12 parts.
        aRec.D(1) = Val(HLeft(epaR.평가표자료(4), 1))
        aRec.D(2) = Val(HMid(epaR.평가표자료(4), 2, 1))
        aRec.D(3) = Val(HMid(epaR.평가표자료(4), 3, 1))
        aRec.D(4) = Val(HMid(epaR.평가표자료(4), 4, 1))
        aRec.D(5) = Val(HMid(epaR.평가표자료(4), 5, 1))
        aRec.D(6) = Val(HMid(epaR.평가표자료(4), 6, 1))
        aRec.D(7) = Val(HMid(epaR.평가표자료(4), 7, 1))
        aRec.D(8) = Val(HMid(epaR.평가표자료(4), 8, 1))
        aRec.D(9) = Val(HMid(epaR.평가표자료(4), 9, 1))
        aRec.D(10) = Val(HMid(epaR.평가표자료(4), 10, 1))

        aRec.D11 = Val(HMid(epaR.평가표자료(4), 11, 1))
        aRec.D12_a = Val(HMid(epaR.평가표자료(4), 12, 1))
        aRec.D12_b = Val(HMid(epaR.평가표자료(4), 13, 1))
        aRec.D12_c = Val(HMid(epaR.평가표자료(4), 14, 1))

        aRec.E1 = Val(HLeft(epaR.평가표자료(5), 1))
        aRec.E2 = Val(HMid(epaR.평가표자료(5), 2, 1))
        aRec.E3(1) = Val(HMid(epaR.평가표자료(5), 3, 1))
        aRec.E3(2) = Val(HMid(epaR.평가표자료(5), 4, 1))
        aRec.E3(3) = Val(HMid(epaR.평가표자료(5), 5, 1))
        aRec.E3(4) = Val(HMid(epaR.평가표자료(5), 6, 1))
        aRec.E3(5) = Val(HMid(epaR.평가표자료(5), 7, 1))
        aRec.E3(6) = Val(HMid(epaR.평가표자료(5), 8, 1))
        aRec.E3(7) = Val(HMid(epaR.평가표자료(5), 9, 1))
        aRec.E3(8) = Val(HMid(epaR.평가표자료(5), 10, 1))

        ' In element 6, F1(1) is at position 1, and its sub-answers fill positions 2–20. Because
        ' of that, the rest of the F1 array resumes at position 21, putting F1(2) through F1(23)
        ' at 21–42 and F2 at 43–50.
        aRec.F1(1) = Val(HLeft(epaR.평가표자료(6), 1))
        aRec.F1_a1_a = HMid(epaR.평가표자료(6), 2, 1)
        aRec.F1_a1_b1 = Val(HMid(epaR.평가표자료(6), 3, 3))
        aRec.F1_a1_b2 = Val(HMid(epaR.평가표자료(6), 6, 3))
        aRec.F1_a2_a = HMid(epaR.평가표자료(6), 9, 1)
        ' F1_a2_b1 and H21_b1 pass their raw digits through sosuCalculate with argument 1 instead
        ' of Val, unlike the neighbouring numeric fields.
        aRec.F1_a2_b1 = sosuCalculate(HMid(epaR.평가표자료(6), 10, 3), 1)
        aRec.F1_a2_b2 = HMid(epaR.평가표자료(6), 13, 8)

        aRec.F1(2) = Val(HMid(epaR.평가표자료(6), 21, 1))
        aRec.F1(3) = Val(HMid(epaR.평가표자료(6), 22, 1))
        aRec.F1(4) = Val(HMid(epaR.평가표자료(6), 23, 1))
        aRec.F1(5) = Val(HMid(epaR.평가표자료(6), 24, 1))
        aRec.F1(6) = Val(HMid(epaR.평가표자료(6), 25, 1))
        aRec.F1(7) = Val(HMid(epaR.평가표자료(6), 26, 1))
        aRec.F1(8) = Val(HMid(epaR.평가표자료(6), 27, 1))
        aRec.F1(9) = Val(HMid(epaR.평가표자료(6), 28, 1))
        aRec.F1(10) = Val(HMid(epaR.평가표자료(6), 29, 1))
        aRec.F1(11) = Val(HMid(epaR.평가표자료(6), 30, 1))
        aRec.F1(12) = Val(HMid(epaR.평가표자료(6), 31, 1))
        aRec.F1(13) = Val(HMid(epaR.평가표자료(6), 32, 1))
        aRec.F1(14) = Val(HMid(epaR.평가표자료(6), 33, 1))
        aRec.F1(15) = Val(HMid(epaR.평가표자료(6), 34, 1))
        aRec.F1(16) = Val(HMid(epaR.평가표자료(6), 35, 1))
        aRec.F1(17) = Val(HMid(epaR.평가표자료(6), 36, 1))
        aRec.F1(18) = Val(HMid(epaR.평가표자료(6), 37, 1))
        aRec.F1(19) = Val(HMid(epaR.평가표자료(6), 38, 1))
        aRec.F1(20) = Val(HMid(epaR.평가표자료(6), 39, 1))
        aRec.F1(21) = Val(HMid(epaR.평가표자료(6), 40, 1))
        aRec.F1(22) = Val(HMid(epaR.평가표자료(6), 41, 1))
        aRec.F1(23) = Val(HMid(epaR.평가표자료(6), 42, 1))

        aRec.F2(1) = Val(HMid(epaR.평가표자료(6), 43, 1))
        aRec.F2(2) = Val(HMid(epaR.평가표자료(6), 44, 1))
        aRec.F2(3) = Val(HMid(epaR.평가표자료(6), 45, 1))
        aRec.F2(4) = Val(HMid(epaR.평가표자료(6), 46, 1))
        aRec.F2(5) = Val(HMid(epaR.평가표자료(6), 47, 1))
        aRec.F2(6) = Val(HMid(epaR.평가표자료(6), 48, 1))
        aRec.F2(7) = Val(HMid(epaR.평가표자료(6), 49, 1))
        aRec.F2(8) = Val(HMid(epaR.평가표자료(6), 50, 1))

        aRec.G1(1) = Val(HLeft(epaR.평가표자료(7), 1))
        aRec.G1(2) = Val(HMid(epaR.평가표자료(7), 2, 1))
        aRec.G1(3) = Val(HMid(epaR.평가표자료(7), 3, 1))
        aRec.G1(4) = Val(HMid(epaR.평가표자료(7), 4, 1))
        aRec.G1(5) = Val(HMid(epaR.평가표자료(7), 5, 1))

        aRec.G2(1) = Val(HMid(epaR.평가표자료(7), 6, 1))
        aRec.G2(2) = Val(HMid(epaR.평가표자료(7), 7, 1))
        aRec.G2(3) = Val(HMid(epaR.평가표자료(7), 8, 1))

        aRec.G3_a = Val(HMid(epaR.평가표자료(7), 9, 1))
        aRec.G3_b = Val(HMid(epaR.평가표자료(7), 10, 1))

        aRec.G4 = Val(HMid(epaR.평가표자료(7), 11, 1))

        aRec.H1 = Val(HLeft(epaR.평가표자료(8), 1))
        aRec.H21_a = Val(HMid(epaR.평가표자료(8), 2, 1))
        aRec.H21_b1 = sosuCalculate(HMid(epaR.평가표자료(8), 3, 4), 1)
        aRec.H21_b2 = HMid(epaR.평가표자료(8), 7, 8)
        aRec.H22 = Val(HMid(epaR.평가표자료(8), 15, 1))
        aRec.H3_a = Val(HMid(epaR.평가표자료(8), 16, 1))
        aRec.H3_b = Val(HMid(epaR.평가표자료(8), 17, 1))
        aRec.H4_a = HMid(epaR.평가표자료(8), 18, 1)
        aRec.H4_b = HMid(epaR.평가표자료(8), 19, 1)

        ' Element 9 starts with eight 2-character values: I1_a(1)–(4) at positions 1–8 and
        ' I1_b(1)–(4) at 9–16. For example, "12" at positions 3–4 gives I1_a(2) = 12.
        aRec.I1_a(1) = Val(HLeft(epaR.평가표자료(9), 2))
        aRec.I1_a(2) = Val(HMid(epaR.평가표자료(9), 3, 2))
        aRec.I1_a(3) = Val(HMid(epaR.평가표자료(9), 5, 2))
        aRec.I1_a(4) = Val(HMid(epaR.평가표자료(9), 7, 2))

        aRec.I1_b(1) = Val(HMid(epaR.평가표자료(9), 9, 2))
        aRec.I1_b(2) = Val(HMid(epaR.평가표자료(9), 11, 2))
        aRec.I1_b(3) = Val(HMid(epaR.평가표자료(9), 13, 2))
        aRec.I1_b(4) = Val(HMid(epaR.평가표자료(9), 15, 2))

        aRec.I2_a = Val(HMid(epaR.평가표자료(9), 17, 1))
        aRec.I2_b = HMid(epaR.평가표자료(9), 18, 8)

        aRec.I3 = Val(HMid(epaR.평가표자료(9), 26, 1))

        ' The sub-answers I4_b1 and I4_b2 sit between I4(2) and I4(3) in the text, so the array
        ' indexes do not track positions. I4(3) is read from position 31, not 29.
        aRec.I4(1) = Val(HMid(epaR.평가표자료(9), 27, 1))
        aRec.I4(2) = Val(HMid(epaR.평가표자료(9), 28, 1))
        aRec.I4_b1 = Val(HMid(epaR.평가표자료(9), 29, 1))
        aRec.I4_b2 = Val(HMid(epaR.평가표자료(9), 30, 1))
        aRec.I4(3) = Val(HMid(epaR.평가표자료(9), 31, 1))
        aRec.I4(4) = Val(HMid(epaR.평가표자료(9), 32, 1))
        aRec.I4(5) = Val(HMid(epaR.평가표자료(9), 33, 1))

        aRec.I5(1) = Val(HMid(epaR.평가표자료(9), 34, 1))
        aRec.I5(2) = Val(HMid(epaR.평가표자료(9), 35, 1))
        aRec.I5(3) = Val(HMid(epaR.평가표자료(9), 36, 1))
        aRec.I5(4) = Val(HMid(epaR.평가표자료(9), 37, 1))
        ' I5 follows the same pattern: I5_d1/d2 come after I5(4), and I5_e1/e2 come after I5(5),
        ' which pushes I5(6) and I5(7) to positions 43–44.
        aRec.I5_d1 = Val(HMid(epaR.평가표자료(9), 38, 1))
        aRec.I5_d2 = Val(HMid(epaR.평가표자료(9), 39, 1))
        aRec.I5(5) = Val(HMid(epaR.평가표자료(9), 40, 1))
        aRec.I5_e1 = Val(HMid(epaR.평가표자료(9), 41, 1))
        aRec.I5_e2 = Val(HMid(epaR.평가표자료(9), 42, 1))
        aRec.I5(6) = Val(HMid(epaR.평가표자료(9), 43, 1))
        aRec.I5(7) = Val(HMid(epaR.평가표자료(9), 44, 1))

        ' J1 is the only field read with the extra True argument to HLeft.
        aRec.J1 = Val(HLeft(epaR.평가표자료(10), 1, True))

        aRec.K1(1) = Val(HLeft(epaR.평가표자료(11), 1))
        aRec.K1(2) = Val(HMid(epaR.평가표자료(11), 2, 1))
        aRec.K1(3) = Val(HMid(epaR.평가표자료(11), 3, 1))
        aRec.K1(4) = Val(HMid(epaR.평가표자료(11), 4, 1))
        aRec.K1(5) = Val(HMid(epaR.평가표자료(11), 5, 1))
        aRec.K1(6) = Val(HMid(epaR.평가표자료(11), 6, 1))
        aRec.K1(7) = Val(HMid(epaR.평가표자료(11), 7, 1))
        aRec.K1(8) = Val(HMid(epaR.평가표자료(11), 8, 1))
        aRec.K1(9) = Val(HMid(epaR.평가표자료(11), 9, 1))
        aRec.K1(10) = Val(HMid(epaR.평가표자료(11), 10, 1))
        aRec.K1(11) = Val(HMid(epaR.평가표자료(11), 11, 1))
        aRec.K1(12) = Val(HMid(epaR.평가표자료(11), 12, 1))

        aRec.K2 = Val(HMid(epaR.평가표자료(11), 13, 1))

        aRec.Tester = epaR.작성자이름
        aRec.Etc1 = 0
        ' Etc2 repeats the FIbymd value already saved in Fibymd.
        aRec.Etc2 = epjR.FIbymd

        Dim changeYuhyung As String = ""
        Dim anbuYoyangNo As String = ""

        ' changeYuhyung stays empty for every type except "08", and that empty value is what Etc3
        ' receives. Trim means a padded "08 " also matches.
        If Trim(aRec.Yuhyung) = "08" Then
            changeYuhyung = SagoymdSeek(anbuYoyangNo, epjR, jrR)
        End If

        If Trim(aRec.Yuhyung) = "08" Then
            ' WKSREC is indexed by Saup converted with CInt, so Saup must hold numeric text or the
            ' conversion throws. For type "08", the institution number is SYoyangNo with "0"
            ' appended; other types use Yoyangno.
            aRec.YoyangKiho = WKSREC(CInt(aRec.Saup)).SYoyangNo & "0"
        Else
            aRec.YoyangKiho = WKSREC(CInt(aRec.Saup)).Yoyangno
        End If

        aRec.Etc3 = changeYuhyung
        aRec.Etc4 = ""
        aRec.Etc5 = ""

        aRec.Etc11 = 0
        aRec.inUser = epaR.작성자
        ' CDate throws if 등록일시 cannot be read as a date. The format gives a 14-digit
        ' year-month-day-hour-minute-second stamp.
        aRec.inDate = Format(CDate(epaR.등록일시), "yyyyMMddHHmmss")
        aRec.encType = WSREC.Setup237

        ' Auto is looked up from Saup, Chart, Yuhyung, Ibymd and Startymd, so it has to come after
        ' those fields are set and just before the insert.
        aRec.Auto = ldlAutoSeek(aRec.Saup, aRec.Chart, aRec.Yuhyung, aRec.Ibymd, aRec.Startymd, "0")

        ' The insert receives the fully populated record. Nothing in this method checks for an
        ' existing row before writing.
        ldlTableInsert(aRec)

    End Sub

End Class
