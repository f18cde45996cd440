' Builds one version-090 long-term-care DRG list record and hands it to ldlTableInsert. Patient
' identity comes from jrR, admission dates and ward from njR, and the bulk of the fields are cut
' by fixed position out of the eleven assessment-sheet strings naR.평가표내용(1) to (11). Most slices
' go through Val so they become numbers, some stay text, and a few go through sosuCalculate. The
' record is rendered to lineText by LtcDRGMakingString090 once every assessment field is set. The
' bookkeeping fields (Etc values, YoyangKiho, author, encType, Auto) are filled after that, and
' the insert comes last.
Option Strict Off
Option Explicit On

Imports cspCalculateStructure.clsCalculateStructure
Imports System.Data.OleDb
Imports System.Math
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports milaVia.modSpecdc
Imports milaVia.modOtherStructure
Imports milaVia.modDRGFunc

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm
#Region "NEO"
    ''' <summary>
    ''' Returns nothing; its only effect is the row written by ldlTableInsert. naR supplies the
    ''' sheet strings plus ADL, 산정코드, 작성자 and 작성일자, njR supplies dates and the ward code, and jrR
    ''' supplies the site, chart, type and patient details.
    ''' </summary>
    Private Sub ltcDRGSave090(ByVal naR As neoADRGRecord, ByVal njR As neoJinryoRecord,
                              ByVal jrR As jrRecord)

        ' Indexed members are written starting at index 1, with F1 going up to 28, C5 to 14, K1 to
        ' 12 and D to 10. Whatever Initialize sets up must allow these upper bounds before the
        ' first assignment.
        Dim ltcDrgListDelphi As ltcDrgListRecord

        With ltcDrgListDelphi
            .Initialize()
            ' The version tag matches the 090 formatter that produces lineText further down.
            .Version = "090"
            .Saup = jrR.Saup
            .Chart = jrR.Chart
            .yuhyung = jrR.Yuhyung
            .ibymd = njR.Ibymd
            .fibymd = njR.FIbymd
            .startymd = njR.Startymd
            .index = "0"
            '**------ 공통 사항
            .Jinchal = jrR.Jinchal
            ' Identity fields are copied unchanged from the patient record; Byungsil is the one
            ' field here taken from the admission record.
            .Suname = jrR.Suname
            .JUMIN = jrR.Jumin
            .sex = jrR.Sex
            .Nai = jrR.Age
            .Byungsil = njR.bsCode

            '** 신체기능, 의식수준,  간호요구도및 정보주체
            .Gubun = cspModCommon.modCommon.HMid(naR.평가표내용(1), 17, 1)
            ' The 8-character ymd slice stays text, so any padding or blanks pass through as they
            ' are.
            .ymd = cspModCommon.modCommon.HMid(naR.평가표내용(1), 18, 8)
            .Stay = cspModCommon.modCommon.HMid(naR.평가표내용(1), 26, 1)
            .career = cspModCommon.modCommon.HMid(naR.평가표내용(1), 27, 1)
            ' Each blood-pressure value is a 3-character slice. Val skips leading spaces and stops
            ' at the first non-digit, so " 90" gives 90 and an all-blank slice gives 0.
            .BPHigh = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 28, 3))
            .BpLow = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 31, 3))

            ' A10(n) sits at position 33+n, so A10(1) is at 34 and A10(4) is at 37.
            .A10(1) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 34, 1))
            .A10(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 35, 1))
            .A10(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 36, 1))
            .A10(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 37, 1))
            .A11 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 38, 1))
            .A12_a = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 39, 1))
            ' A12_b(n) sits at position 39+n, covering 40 to 47.
            .A12_b(1) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 40, 1))
            .A12_b(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 41, 1))
            .A12_b(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 42, 1))
            .A12_b(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 43, 1))
            .A12_b(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 44, 1))
            .A12_b(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 45, 1))
            .A12_b(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 46, 1))
            .A12_b(8) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 47, 1))

            .A13 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 48, 1))
            ' A14(n) sits at position 48+n, covering 49 to 55, which ends the part of sheet 1 read
            ' here.
            .A14(1) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 49, 1))
            .A14(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 50, 1))
            .A14(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 51, 1))
            .A14(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 52, 1))
            .A14(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 53, 1))
            .A14(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 54, 1))
            .A14(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(1), 55, 1))

            ' Sheet 2 yields two fields: B1 is numeric, while B2 stays a 1-character string.
            .B1 = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(2), 1))
            .B2 = cspModCommon.modCommon.HMid(naR.평가표내용(2), 2, 1)

            ' Sheet 3 single-character fields are kept as strings rather than passed through Val,
            ' so a blank stays blank instead of becoming 0.
            .c1 = cspModCommon.modCommon.HLeft(naR.평가표내용(3), 1)
            .C2 = cspModCommon.modCommon.HMid(naR.평가표내용(3), 2, 1)
            .C3 = cspModCommon.modCommon.HMid(naR.평가표내용(3), 3, 1)
            .C4 = cspModCommon.modCommon.HMid(naR.평가표내용(3), 4, 1)
            ' C5(n) sits at position 4+n, so C5(1) is at 5 and C5(14) is at 18.
            .C5(1) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 5, 1)
            .C5(2) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 6, 1)
            .C5(3) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 7, 1)
            .C5(4) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 8, 1)
            .C5(5) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 9, 1)
            .C5(6) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 10, 1)
            .C5(7) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 11, 1)
            .C5(8) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 12, 1)
            .C5(9) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 13, 1)
            .C5(10) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 14, 1)
            .C5(11) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 15, 1)
            .C5(12) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 16, 1)
            .C5(13) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 17, 1)
            .C5(14) = cspModCommon.modCommon.HMid(naR.평가표내용(3), 18, 1)
            .C6_a = cspModCommon.modCommon.HMid(naR.평가표내용(3), 19, 1)
            ' A 2-character numeric count is followed by an 8-character text field at positions 22
            ' to 29.
            .C6_b1 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(3), 20, 2))
            .C6_b2 = cspModCommon.modCommon.HMid(naR.평가표내용(3), 22, 8)

            .C7_a = Val(cspModCommon.modCommon.HMid(naR.평가표내용(3), 30, 1)) '**[C] 15.수술 및 치료
            ' The 2-character slice is passed with 1 to sosuCalculate instead of Val. F1_a2_b1,
            ' G1_a1, H21_b1, H23_b1 and K1_e1 use the same call form.
            .C7_b1 = sosuCalculate(cspModCommon.modCommon.HMid(naR.평가표내용(3), 31, 2), 1)
            .C7_b2 = cspModCommon.modCommon.HMid(naR.평가표내용(3), 33, 8)
            .C7_c = Val(cspModCommon.modCommon.HMid(naR.평가표내용(3), 41, 1))
            .C7_d1 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(3), 42, 1))
            .C7_d2 = cspModCommon.modCommon.HMid(naR.평가표내용(3), 43, 8)

            ' D(n) is simply position n of sheet 4 for n from 1 to 10, and D11 follows at 11.
            .D(1) = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(4), 1))
            .D(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 2, 1))
            .D(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 3, 1))
            .D(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 4, 1))
            .D(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 5, 1))
            .D(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 6, 1))
            .D(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 7, 1))
            .D(8) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 8, 1))
            .D(9) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 9, 1))
            .D(10) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 10, 1))
            .D11 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(4), 11, 1))

            .E1 = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(5), 1))
            .E2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 2, 1))
            ' E3(1) to E3(7) occupy positions 3 to 9. The 8-character text E3_g1 then takes 10 to
            ' 17, so E3(8) is read from 18 and does not follow on from E3(7).
            .E3(1) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 3, 1))
            .E3(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 4, 1))
            .E3(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 5, 1))
            .E3(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 6, 1))
            .E3(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 7, 1))
            .E3(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 8, 1))
            .E3(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 9, 1))
            .E3_g1 = cspModCommon.modCommon.HMid(naR.평가표내용(5), 10, 8)
            .E3(8) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 18, 1))
            .E4 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(5), 19, 1))


            '**---- F Page.-------------------------------------------------------------------------------------------------
            .F1(1) = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(6), 1))
            .F1_a1_a = cspModCommon.modCommon.HMid(naR.평가표내용(6), 2, 1)
            ' These two 3-character slices become plain numbers through Val, unlike F1_a2_b1
            ' below.
            .F1_a1_b1 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 3, 3))
            .F1_a1_b2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 6, 3))
            .F1_a2_a = cspModCommon.modCommon.HMid(naR.평가표내용(6), 9, 1)
            .F1_a2_b1 = sosuCalculate(cspModCommon.modCommon.HMid(naR.평가표내용(6), 10, 3), 1)
            .F1_a2_b2 = cspModCommon.modCommon.HMid(naR.평가표내용(6), 13, 8)
            .F1(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 21, 1))
            .F1(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 22, 1))
            .F1(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 23, 1))
            .F1(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 24, 1))
            .F1(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 25, 1))
            .F1(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 26, 1))
            .F1(8) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 27, 1))
            .F1(9) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 28, 1))
            .F1(10) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 29, 1))
            .F1(11) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 30, 1))
            .F1(12) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 31, 1))
            .F1(13) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 32, 1))
            .F1(14) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 33, 1))
            .F1(15) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 34, 1))
            .F1(16) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 35, 1))
            .F1(17) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 36, 1))
            .F1(18) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 37, 1))
            .F1(19) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 38, 1))
            .F1(20) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 39, 1))
            .F1(21) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 40, 1))
            .F1(22) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 41, 1))
            .F1(23) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 42, 1))
            .F1(24) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 43, 1))
            .F1(25) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 44, 1))
            .F1(26) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 45, 1))
            .F1(27) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 46, 1))
            .F1(28) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 47, 1))

            ' F2(n) sits at position 47+n on the same sheet 6 string, covering 48 to 55.
            .F2(1) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 48, 1))
            .F2(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 49, 1))
            .F2(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 50, 1))
            .F2(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 51, 1))
            .F2(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 52, 1))
            .F2(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 53, 1))
            .F2(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 54, 1))
            .F2(8) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(6), 55, 1))

            ' G1(1) leads sheet 7, followed by a 3-character G1_a1 and a 1-character G1_a2. G1(2)
            ' to G1(7) then sit at 4+n, covering 6 to 11.
            .G1(1) = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(7), 1))
            .G1_a1 = sosuCalculate(cspModCommon.modCommon.HMid(naR.평가표내용(7), 2, 3), 1)
            .G1_a2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 5, 1))
            .G1(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 6, 1))
            .G1(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 7, 1))
            .G1(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 8, 1))
            .G1(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 9, 1))
            .G1(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 10, 1))
            .G1(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 11, 1))
            .G2_a = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 12, 1))
            ' G2_b1 and G2_b2 are 2-character numbers; G2_b3 is a single character.
            .G2_b1 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 13, 2))
            .G2_b2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 15, 2))
            .G2_b3 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 17, 1))
            .G2_c = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 18, 1))
            .G3_a = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 19, 1))
            .G3_b = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 20, 1))
            .G4 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(7), 21, 1))

            .H1 = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(8), 1))
            ' Sheet 8 alternates flags with value/date pairs. Each pair is a 4-character
            ' sosuCalculate slice followed by an 8-character text field, at 3 to 14 and again at
            ' 17 to 28.
            .H21_a = Val(cspModCommon.modCommon.HMid(naR.평가표내용(8), 2, 1))
            .H21_b1 = sosuCalculate(cspModCommon.modCommon.HMid(naR.평가표내용(8), 3, 4), 1)
            .H21_b2 = cspModCommon.modCommon.HMid(naR.평가표내용(8), 7, 8)
            .H22 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(8), 15, 1))
            .H23_a = Val(cspModCommon.modCommon.HMid(naR.평가표내용(8), 16, 1))
            .H23_b1 = sosuCalculate(cspModCommon.modCommon.HMid(naR.평가표내용(8), 17, 4), 1)
            .H23_b2 = cspModCommon.modCommon.HMid(naR.평가표내용(8), 21, 8)
            .H3_a = Val(cspModCommon.modCommon.HMid(naR.평가표내용(8), 29, 1))
            .H3_b = Val(cspModCommon.modCommon.HMid(naR.평가표내용(8), 30, 1))
            ' H4_a and H4_b stay text, unlike the other H fields.
            .H4_a = cspModCommon.modCommon.HMid(naR.평가표내용(8), 31, 1)
            .H4_b = cspModCommon.modCommon.HMid(naR.평가표내용(8), 32, 1)

            ' I1_a(n) reads two characters from position 2n-1, and I1_b(n) reads two from 2n+7.
            ' For example, I1_b(3) is read from positions 13 and 14.
            .I1_a(1) = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(9), 2))
            .I1_a(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 3, 2))
            .I1_a(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 5, 2))
            .I1_a(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 7, 2))
            .I1_b(1) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 9, 2))
            .I1_b(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 11, 2))
            .I1_b(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 13, 2))
            .I1_b(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 15, 2))
            .I2_a = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 17, 1))
            .I2_b = cspModCommon.modCommon.HMid(naR.평가표내용(9), 18, 8)
            .I3 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 26, 1))

            ' I4(n) sits at position 26+n, covering 27 to 31.
            .I4(1) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 27, 1))
            .I4(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 28, 1))
            .I4(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 29, 1))
            .I4(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 30, 1))
            .I4(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 31, 1))

            ' I5(1) to I5(4) sit at 31+n. Two sub-fields come after index 4 and two after index 5,
            ' so I5(5) is at 38 and I5(6) and I5(7) are at 41 and 42.
            .I5(1) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 32, 1))
            .I5(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 33, 1))
            .I5(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 34, 1))
            .I5(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 35, 1))
            .I5_d1 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 36, 1))
            .I5_d2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 37, 1))

            .I5(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 38, 1))
            .I5_e1 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 39, 1))
            .I5_e2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 40, 1))
            .I5(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 41, 1))
            .I5(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(9), 42, 1))
            ' This is the only HLeft call here that passes a third argument, True; sheet 10 is
            ' otherwise read one character at a time.
            .J1 = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(10), 1, True))

            .J2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(10), 2, 1))
            .J3 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(10), 3, 1))
            .J4 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(10), 4, 1))

            ' K1(1) to K1(5) are at positions 1 to 5, then a 4-character K1_e1 and a 2-character
            ' K1_e2 fill 6 to 11. That puts K1(6) to K1(10) at 6+n, that is 12 to 16.
            .K1(1) = Val(cspModCommon.modCommon.HLeft(naR.평가표내용(11), 1))
            .K1(2) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 2, 1))
            .K1(3) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 3, 1))
            .K1(4) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 4, 1))
            .K1(5) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 5, 1))
            .K1_e1 = sosuCalculate(cspModCommon.modCommon.HMid(naR.평가표내용(11), 6, 4), 1)
            .K1_e2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 10, 2))
            .K1(6) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 12, 1))
            .K1(7) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 13, 1))
            .K1(8) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 14, 1))
            .K1(9) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 15, 1))
            .K1(10) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 16, 1))
            .K1_j1 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 17, 1))

            .K1_j2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 18, 1))
            ' After the two j sub-fields at 17 and 18, K1(11) and K1(12) follow at 19 and 20, and
            ' K2 at 21.
            .K1(11) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 19, 1))
            .K1(12) = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 20, 1))
            .K2 = Val(cspModCommon.modCommon.HMid(naR.평가표내용(11), 21, 1))
            ' Both names are 15-character slices trimmed of padding: positions 22 to 36 for
            ' doctorName and 37 to 51 for Tester.
            .doctorName = Trim(cspModCommon.modCommon.HMid(naR.평가표내용(11), 22, 15))
            .Tester = Trim(cspModCommon.modCommon.HMid(naR.평가표내용(11), 37, 15))
            ' lineText is built while Etc1 to Etc5, YoyangKiho, inUser, inDate, encType and Auto
            ' still hold whatever Initialize left. Moving any of those assignments above this line
            ' can change the rendered text.
            .lineText = LtcDRGMakingString090(ltcDrgListDelphi)
            ' Etc2 repeats the admission record's FIbymd, which was already stored in fibymd.
            .Etc1 = 0
            .Etc2 = njR.FIbymd

            ' SYoyangNo stays empty unless the type is "08", so Etc3 is blank for every other
            ' type.
            Dim SYoyangNo As String = ""

            Dim Sagoymd As String = ""
            ' Trim lets a padded " 08" count as type 08. The lookup result goes into the local
            ' SYoyangNo, not into the site record.
            If Trim(.yuhyung) = "08" Then _
                SYoyangNo = SagoymdSeek(Sagoymd, njR, jrR)

            ' Type 08 takes the site record's SYoyangNo with "0" appended, so "12345678" becomes
            ' "123456780". Other types take Yoyangno unchanged. Both are looked up by .Saup in
            ' WKSREC.
            If Trim(.yuhyung) = "08" Then
                .YoyangKiho = cspModCommon.modCommon.WKSREC(.Saup).SYoyangNo & "0"
            Else
                .YoyangKiho = cspModCommon.modCommon.WKSREC(.Saup).Yoyangno
            End If

            .Etc3 = SYoyangNo
            .Etc4 = Trim(naR.산정코드)
            .Etc5 = ""
            ' The name lookup runs only when the trimmed calculation code is non-blank; otherwise
            ' Etc5 keeps the empty string set just above.
            If Trim(.Etc4) <> "" Then .Etc5 = ysMyungSeek(.Etc4)

            ' ADL, author and authoring date come straight from the assessment record, and encType
            ' comes from setup value Setup237.
            .Etc11 = naR.ADL
            .inUser = naR.작성자
            .inDate = naR.작성일자
            .encType = cspModCommon.modCommon.WSREC.Setup237
            ' Auto is looked up with the site, chart, type, admission date and start date already
            ' stored in the record, plus a fixed "0". Those fields must be set before this call.
            .Auto = ldlAutoSeek(.Saup, .Chart, .yuhyung, _
                                .ibymd, .startymd, "0")

            ' The insert is the last step, so every field, Auto included, is filled before the
            ' record is stored.
            ldlTableInsert(ltcDrgListDelphi)
        End With

    End Sub

#End Region
End Class
