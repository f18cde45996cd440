Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' Builds one version "090" classification record from the assessment sections in 평가표자료, the
    ''' admission record and the patient record, then inserts it. Each section string is read by
    ''' fixed 1-based position, so changing any width moves every field after it.
    ''' </summary>
    Private Sub ltcDRGSave090(ByVal epaR As emrProADRGRecord, ByVal epjR As emrProJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)

        Dim lteR As New ltcDrgListRecord

        ' Fields not assigned below keep whatever Initialize gives them.
        lteR.Initialize()

        With lteR

            ' The first three characters of lineText come from here, and "090" fills that slice
            ' exactly.
            .Version = "090"

            .Saup = jrR.Saup
            .Chart = jrR.Chart
            .Yuhyung = jrR.Yuhyung

            .Ibymd = epjR.Ibymd
            .Fibymd = epjR.FIbymd
            .Startymd = epjR.Startymd

            .Jinchal = jrR.Jinchal

            .Index = "0"  '일단 주가 0번째

            .Suname = jrR.Suname
            .Jumin = jrR.Jumin
            .Sex = jrR.Sex
            .Nai = jrR.Age

            .Byungsil = epjR.bsCode

            ' Section 1 is read from position 17 onward; positions 1 to 16 are not parsed here.
            .Gubun = HMid(epaR.평가표자료(1), 17, 1)      '인정구분
            .Ymd = HMid(epaR.평가표자료(1), 18, 8)        '인정일자
            .Stay = HMid(epaR.평가표자료(1), 26, 1)      '거주지
            .Career = HMid(epaR.평가표자료(1), 27, 1)     '경력
            ' Val returns 0 for a blank or non-numeric field and stops at the first non-digit, so
            ' a missing answer is stored as 0 rather than raising an error. For example, "120"
            ' gives 120, and a blank field gives 0.
            .BPHigh = Val(HMid(epaR.평가표자료(1), 28, 3))   '입소혈압
            .BPLow = Val(HMid(epaR.평가표자료(1), 31, 3))    '입소혈압
            .A10(1) = Val(HMid(epaR.평가표자료(1), 34, 1))    '입식이동
            .A10(2) = Val(HMid(epaR.평가표자료(1), 35, 1))   '옷벗기
            .A10(3) = Val(HMid(epaR.평가표자료(1), 36, 1))   '세면장소 이동
            .A10(4) = Val(HMid(epaR.평가표자료(1), 37, 1))   '세수하기
            .A11 = Val(HMid(epaR.평가표자료(1), 38, 1))      '화장실 이동
            .A12_a = Val(HMid(epaR.평가표자료(1), 39, 1))   '대변조절
            .A12_b(1) = Val(HMid(epaR.평가표자료(1), 40, 1))      '대변조절
            .A12_b(2) = Val(HMid(epaR.평가표자료(1), 41, 1))      '대변조절
            .A12_b(3) = Val(HMid(epaR.평가표자료(1), 42, 1))      '대변조절
            .A12_b(4) = Val(HMid(epaR.평가표자료(1), 43, 1))      '대변조절
            .A12_b(5) = Val(HMid(epaR.평가표자료(1), 44, 1))      '대변조절
            .A12_b(6) = Val(HMid(epaR.평가표자료(1), 45, 1))      '대변조절
            .A12_b(7) = Val(HMid(epaR.평가표자료(1), 46, 1))      '대변조절
            .A12_b(8) = Val(HMid(epaR.평가표자료(1), 47, 1))      '대변조절
            .A13 = Val(HMid(epaR.평가표자료(1), 48, 1))      '소변조절
            .A14(1) = Val(HMid(epaR.평가표자료(1), 49, 1))    '외출시 교통수단
            .A14(2) = Val(HMid(epaR.평가표자료(1), 50, 1))    '식사하기
            .A14(3) = Val(HMid(epaR.평가표자료(1), 51, 1))    '체위변경
            .A14(4) = Val(HMid(epaR.평가표자료(1), 52, 1))    '세수하기
            .A14(5) = Val(HMid(epaR.평가표자료(1), 53, 1))    '옷입기
            .A14(6) = Val(HMid(epaR.평가표자료(1), 54, 1))    '목욕하기
            .A14(7) = Val(HMid(epaR.평가표자료(1), 55, 1))    '세면하기
            .B1 = Val(HLeft(epaR.평가표자료(2), 1))        '장애노인 일상생활자립도
            .B2 = HMid(epaR.평가표자료(2), 2, 1)          '장애노인 인지기능
            .C1 = HLeft(epaR.평가표자료(3), 1)             '욕구사정 항목1
            .C2 = HMid(epaR.평가표자료(3), 2, 1)          '욕구사정 항목2
            .C3 = HMid(epaR.평가표자료(3), 3, 1)          '욕구사정 항목3
            .C4 = HMid(epaR.평가표자료(3), 4, 1)          '욕구사정 항목4
            .C5(1) = HMid(epaR.평가표자료(3), 5, 1)          '욕구사정 항목5
            .C5(2) = HMid(epaR.평가표자료(3), 6, 1)          '욕구사정 항목5
            .C5(3) = HMid(epaR.평가표자료(3), 7, 1)          '욕구사정 항목5
            .C5(4) = HMid(epaR.평가표자료(3), 8, 1)          '욕구사정 항목5
            .C5(5) = HMid(epaR.평가표자료(3), 9, 1)          '욕구사정 항목5
            .C5(6) = HMid(epaR.평가표자료(3), 10, 1)          '욕구사정 항목5
            .C5(7) = HMid(epaR.평가표자료(3), 11, 1)          '욕구사정 항목5
            .C5(8) = HMid(epaR.평가표자료(3), 12, 1)          '욕구사정 항목5
            .C5(9) = HMid(epaR.평가표자료(3), 13, 1)          '욕구사정 항목5
            .C5(10) = HMid(epaR.평가표자료(3), 14, 1)          '욕구사정 항목5
            .C5(11) = HMid(epaR.평가표자료(3), 15, 1)          '욕구사정 항목5
            .C5(12) = HMid(epaR.평가표자료(3), 16, 1)          '욕구사정 항목5
            .C5(13) = HMid(epaR.평가표자료(3), 17, 1)          '욕구사정 항목5
            .C5(14) = HMid(epaR.평가표자료(3), 18, 1)          '욕구사정 항목5
            .C6_a = HMid(epaR.평가표자료(3), 19, 1)          '욕구사정 항목6
            .C6_b1 = Val(HMid(epaR.평가표자료(3), 20, 2))   '욕구사정 항목6
            ' Eight-character fields are stored without Val, so leading zeros and blanks stay as
            ' read.
            .C6_b2 = HMid(epaR.평가표자료(3), 22, 8)          '욕구사정 항목6
            .C7_a = Val(HMid(epaR.평가표자료(3), 30, 1))  '욕구사정 항목7
            ' This two-character field goes through sosuCalculate with 1 rather than Val, as do
            ' the other sosuCalculate fields in later sections.
            .C7_b1 = sosuCalculate(HMid(epaR.평가표자료(3), 31, 2), 1)
            .C7_b2 = HMid(epaR.평가표자료(3), 33, 8)       '욕구사정 항목7
            .C7_c = Val(HMid(epaR.평가표자료(3), 41, 1))   '욕구사정 항목7
            .C7_d1 = Val(HMid(epaR.평가표자료(3), 42, 1))  '욕구사정 항목7
            .C7_d2 = HMid(epaR.평가표자료(3), 43, 8)       '욕구사정 항목7
            .D(1) = Val(HLeft(epaR.평가표자료(4), 1))      '장비사정 항목1
            .D(2) = Val(HMid(epaR.평가표자료(4), 2, 1))   '장비사정 항목1
            .D(3) = Val(HMid(epaR.평가표자료(4), 3, 1))   '장비사정 항목1
            .D(4) = Val(HMid(epaR.평가표자료(4), 4, 1))   '장비사정 항목1
            .D(5) = Val(HMid(epaR.평가표자료(4), 5, 1))   '장비사정 항목1
            .D(6) = Val(HMid(epaR.평가표자료(4), 6, 1))   '장비사정 항목1
            .D(7) = Val(HMid(epaR.평가표자료(4), 7, 1))   '장비사정 항목1
            .D(8) = Val(HMid(epaR.평가표자료(4), 8, 1))   '장비사정 항목1
            .D(9) = Val(HMid(epaR.평가표자료(4), 9, 1))   '장비사정 항목1
            .D(10) = Val(HMid(epaR.평가표자료(4), 10, 1))   '장비사정 항목1
            .D11 = Val(HMid(epaR.평가표자료(4), 11, 1))     '장비사정 항목1
            .E1 = Val(HLeft(epaR.평가표자료(5), 1))      '치료사정 항목9
            .E2 = Val(HMid(epaR.평가표자료(5), 2, 1))   '치료사정 항목9
            .E3(1) = Val(HMid(epaR.평가표자료(5), 3, 1))   '치료사정 항목3
            .E3(2) = Val(HMid(epaR.평가표자료(5), 4, 1))   '치료사정 항목9
            .E3(3) = Val(HMid(epaR.평가표자료(5), 5, 1))   '치료사정 항목9
            .E3(4) = Val(HMid(epaR.평가표자료(5), 6, 1))   '치료사정 항목9
            .E3(5) = Val(HMid(epaR.평가표자료(5), 7, 1))   '치료사정 항목9
            .E3(6) = Val(HMid(epaR.평가표자료(5), 8, 1))   '치료사정 항목9
            .E3(7) = Val(HMid(epaR.평가표자료(5), 9, 1))   '치료사정 항목9
            .E3_g1 = HMid(epaR.평가표자료(5), 10, 8)   '치료사정 항목9
            .E3(8) = Val(HMid(epaR.평가표자료(5), 18, 1))   '치료사정 항목9
            .E4 = Val(HMid(epaR.평가표자료(5), 19, 1))     '치료사정 항목9
            .F1(1) = Val(HLeft(epaR.평가표자료(6), 1))      '위험관리 항목1
            .F1_a1_a = HMid(epaR.평가표자료(6), 2, 1)      '위험관리 항목1
            .F1_a1_b1 = Val(HMid(epaR.평가표자료(6), 3, 3))   '위험관리 항목1
            .F1_a1_b2 = Val(HMid(epaR.평가표자료(6), 6, 3))   '위험관리 항목1
            .F1_a2_a = HMid(epaR.평가표자료(6), 9, 1)      '위험관리 항목1
            .F1_a2_b1 = sosuCalculate(HMid(epaR.평가표자료(6), 10, 3), 1)   '위험관리 항목1
            .F1_a2_b2 = HMid(epaR.평가표자료(6), 13, 8)   '위험관리 항목1
            .F1(2) = Val(HMid(epaR.평가표자료(6), 21, 1))      '위험관리 항목1
            .F1(3) = Val(HMid(epaR.평가표자료(6), 22, 1))     '위험관리 항목9
            .F1(4) = Val(HMid(epaR.평가표자료(6), 23, 1))     '위험관리 항목9
            .F1(5) = Val(HMid(epaR.평가표자료(6), 24, 1))     '위험관리 항목9
            .F1(6) = Val(HMid(epaR.평가표자료(6), 25, 1))     '위험관리 항목9
            .F1(7) = Val(HMid(epaR.평가표자료(6), 26, 1))     '위험관리 항목9
            .F1(8) = Val(HMid(epaR.평가표자료(6), 27, 1))     '위험관리 항목9
            .F1(9) = Val(HMid(epaR.평가표자료(6), 28, 1))     '위험관리 항목9
            .F1(10) = Val(HMid(epaR.평가표자료(6), 29, 1))     '위험관리 항목9
            .F1(11) = Val(HMid(epaR.평가표자료(6), 30, 1))     '위험관리 항목9
            .F1(12) = Val(HMid(epaR.평가표자료(6), 31, 1))     '위험관리 항목9
            .F1(13) = Val(HMid(epaR.평가표자료(6), 32, 1))     '위험관리 항목9
            .F1(14) = Val(HMid(epaR.평가표자료(6), 33, 1))     '위험관리 항목9
            .F1(15) = Val(HMid(epaR.평가표자료(6), 34, 1))     '위험관리 항목9
            .F1(16) = Val(HMid(epaR.평가표자료(6), 35, 1))     '위험관리 항목9
            .F1(17) = Val(HMid(epaR.평가표자료(6), 36, 1))     '위험관리 항목9
            .F1(18) = Val(HMid(epaR.평가표자료(6), 37, 1))     '위험관리 항목9
            .F1(19) = Val(HMid(epaR.평가표자료(6), 38, 1))     '위험관리 항목9
            .F1(20) = Val(HMid(epaR.평가표자료(6), 39, 1))     '위험관리 항목9
            .F1(21) = Val(HMid(epaR.평가표자료(6), 40, 1))     '위험관리 항목9
            .F1(22) = Val(HMid(epaR.평가표자료(6), 41, 1))     '위험관리 항목9
            .F1(23) = Val(HMid(epaR.평가표자료(6), 42, 1))     '위험관리 항목9
            .F1(24) = Val(HMid(epaR.평가표자료(6), 43, 1))     '위험관리 항목9
            .F1(25) = Val(HMid(epaR.평가표자료(6), 44, 1))     '위험관리 항목9
            .F1(26) = Val(HMid(epaR.평가표자료(6), 45, 1))     '위험관리 항목9
            .F1(27) = Val(HMid(epaR.평가표자료(6), 46, 1))     '위험관리 항목9
            .F1(28) = Val(HMid(epaR.평가표자료(6), 47, 1))     '위험관리 항목9
            .F2(1) = Val(HMid(epaR.평가표자료(6), 48, 1))     '위험관리 항목9
            .F2(2) = Val(HMid(epaR.평가표자료(6), 49, 1))     '위험관리 항목9
            .F2(3) = Val(HMid(epaR.평가표자료(6), 50, 1))     '위험관리 항목9
            .F2(4) = Val(HMid(epaR.평가표자료(6), 51, 1))     '위험관리 항목9
            .F2(5) = Val(HMid(epaR.평가표자료(6), 52, 1))     '위험관리 항목9
            .F2(6) = Val(HMid(epaR.평가표자료(6), 53, 1))     '위험관리 항목9
            .F2(7) = Val(HMid(epaR.평가표자료(6), 54, 1))     '위험관리 항목9
            .F2(8) = Val(HMid(epaR.평가표자료(6), 55, 1))     '위험관리 항목9
            .G1(1) = Val(HLeft(epaR.평가표자료(7), 1))     '볼영양상태 항목9
            .G1_a1 = sosuCalculate(HMid(epaR.평가표자료(7), 2, 3), 1)      '영양상태 항목1
            .G1_a2 = Val(HMid(epaR.평가표자료(7), 5, 1))     '영양상태 항목1
            .G1(2) = Val(HMid(epaR.평가표자료(7), 6, 1))     '볼영양상태 항목9
            .G1(3) = Val(HMid(epaR.평가표자료(7), 7, 1))     '볼영양상태 항목9
            .G1(4) = Val(HMid(epaR.평가표자료(7), 8, 1))     '볼영양상태 항목9
            .G1(5) = Val(HMid(epaR.평가표자료(7), 9, 1))     '볼영양상태 항목9
            .G1(6) = Val(HMid(epaR.평가표자료(7), 10, 1))     '볼영양상태 항목9
            .G1(7) = Val(HMid(epaR.평가표자료(7), 11, 1))     '볼영양상태 항목9
            .G2_a = Val(HMid(epaR.평가표자료(7), 12, 1))     '영양상태 항목9
            .G2_b1 = Val(HMid(epaR.평가표자료(7), 13, 2))     '영양상태 항목9
            .G2_b2 = Val(HMid(epaR.평가표자료(7), 15, 2))     '영양상태 항목9
            .G2_b3 = Val(HMid(epaR.평가표자료(7), 17, 1))     '영양상태 항목9
            .G2_c = Val(HMid(epaR.평가표자료(7), 18, 1))     '영양상태 항목9
            .G3_a = Val(HMid(epaR.평가표자료(7), 19, 1))     '영양상태 항목9
            .G3_b = Val(HMid(epaR.평가표자료(7), 20, 1))     '영양상태 항목9
            .G4 = Val(HMid(epaR.평가표자료(7), 21, 1))     '영양상태 항목9
            .H1 = Val(HLeft(epaR.평가표자료(8), 1))     '임종과정 항목1
            .H21_a = Val(HMid(epaR.평가표자료(8), 2, 1))      '임종과정 항목9
            .H21_b1 = sosuCalculate(HMid(epaR.평가표자료(8), 3, 4), 1)      '임종과정 항목9
            .H21_b2 = HMid(epaR.평가표자료(8), 7, 8)      '임종과정 항목9
            .H22 = Val(HMid(epaR.평가표자료(8), 15, 1))      '임종과정 항목9
            .H23_a = Val(HMid(epaR.평가표자료(8), 16, 1))     '임종과정 항목9
            .H23_b1 = sosuCalculate(HMid(epaR.평가표자료(8), 17, 4), 1)    '임종과정 항목9
            .H23_b2 = HMid(epaR.평가표자료(8), 21, 8)      '임종과정 항목9
            .H3_a = Val(HMid(epaR.평가표자료(8), 29, 1))      '임종과정 항목9
            .H3_b = Val(HMid(epaR.평가표자료(8), 30, 1))     '임종과정 항목9
            .H4_a = HMid(epaR.평가표자료(8), 31, 1)     '임종과정 항목9
            .H4_b = HMid(epaR.평가표자료(8), 32, 1)     '임종과정 항목9
            ' Section 9 opens with eight two-character numbers at positions 1, 3, 5 up to 15.
            ' Single-character fields only start at position 17.
            .I1_a(1) = Val(HLeft(epaR.평가표자료(9), 2))      '안전서비스 항목9a
            .I1_a(2) = Val(HMid(epaR.평가표자료(9), 3, 2))      '안전서비스 항목9a
            .I1_a(3) = Val(HMid(epaR.평가표자료(9), 5, 2))      '안전서비스 항목9a
            .I1_a(4) = Val(HMid(epaR.평가표자료(9), 7, 2))      '안전서비스 항목9a
            .I1_b(1) = Val(HMid(epaR.평가표자료(9), 9, 2))     '안전서비스 항목9a
            .I1_b(2) = Val(HMid(epaR.평가표자료(9), 11, 2))     '안전서비스 항목9a
            .I1_b(3) = Val(HMid(epaR.평가표자료(9), 13, 2))     '안전서비스 항목9a
            .I1_b(4) = Val(HMid(epaR.평가표자료(9), 15, 2))     '안전서비스 항목9a
            .I2_a = Val(HMid(epaR.평가표자료(9), 17, 1))     '안전서비스 항목9a
            .I2_b = HMid(epaR.평가표자료(9), 18, 8)     '안전서비스 항목9a
            .I3 = Val(HMid(epaR.평가표자료(9), 26, 1))     '안전서비스 항목9a
            .I4(1) = Val(HMid(epaR.평가표자료(9), 27, 1))     '안전서비스 항목9a
            .I4(2) = Val(HMid(epaR.평가표자료(9), 28, 1))     '안전서비스 항목9a
            .I4(3) = Val(HMid(epaR.평가표자료(9), 29, 1))     '안전서비스 항목9a
            .I4(4) = Val(HMid(epaR.평가표자료(9), 30, 1))     '안전서비스 항목9a
            .I4(5) = Val(HMid(epaR.평가표자료(9), 31, 1))     '안전서비스 항목9a
            .I5(1) = Val(HMid(epaR.평가표자료(9), 32, 1))     '안전서비스 항목9a
            .I5(2) = Val(HMid(epaR.평가표자료(9), 33, 1))     '안전서비스 항목9a
            .I5(3) = Val(HMid(epaR.평가표자료(9), 34, 1))     '안전서비스 항목9a
            .I5(4) = Val(HMid(epaR.평가표자료(9), 35, 1))     '안전서비스 항목9a
            .I5_d1 = Val(HMid(epaR.평가표자료(9), 36, 1))     '안전서비스 항목9a
            .I5_d2 = Val(HMid(epaR.평가표자료(9), 37, 1))     '안전서비스 항목9a
            .I5(5) = Val(HMid(epaR.평가표자료(9), 38, 1))     '안전서비스 항목9a
            .I5_e1 = Val(HMid(epaR.평가표자료(9), 39, 1))     '안전서비스 항목9a
            .I5_e2 = Val(HMid(epaR.평가표자료(9), 40, 1))     '안전서비스 항목9a
            .I5(6) = Val(HMid(epaR.평가표자료(9), 41, 1))     '안전서비스 항목9a
            .I5(7) = Val(HMid(epaR.평가표자료(9), 42, 1))     '안전서비스 항목9a
            .J1 = Val(HLeft(epaR.평가표자료(10), 1, True))     '기타 항목1
            .J2 = Val(HMid(epaR.평가표자료(10), 2, 1))     '기타 항목9
            .J3 = Val(HMid(epaR.평가표자료(10), 3, 1))     '기타 항목9
            .J4 = Val(HMid(epaR.평가표자료(10), 4, 1))     '기타 항목9
            .K1(1) = Val(HLeft(epaR.평가표자료(11), 1))      '욕창예방 및 관리 항목1
            .K1(2) = Val(HMid(epaR.평가표자료(11), 2, 1))     '욕창예방 및 관리 항목1
            .K1(3) = Val(HMid(epaR.평가표자료(11), 3, 1))      '욕창예방 및 관리 항목1
            .K1(4) = Val(HMid(epaR.평가표자료(11), 4, 1))    '욕창예방 및 관리 항목1
            .K1(5) = Val(HMid(epaR.평가표자료(11), 5, 1))    '욕창예방 및 관리 항목1
            .K1_e1 = sosuCalculate(HMid(epaR.평가표자료(11), 6, 4), 1)   '욕창예방 및 관리 항목1
            .K1_e2 = Val(HMid(epaR.평가표자료(11), 10, 2))   '욕창예방 및 관리 항목1
            .K1(6) = Val(HMid(epaR.평가표자료(11), 12, 1))     '욕창예방 및 관리 항목1
            .K1(7) = Val(HMid(epaR.평가표자료(11), 13, 1))     '욕창예방 및 관리 항목1
            .K1(8) = Val(HMid(epaR.평가표자료(11), 14, 1))     '욕창예방 및 관리 항목1
            .K1(9) = Val(HMid(epaR.평가표자료(11), 15, 1))     '욕창예방 및 관리 항목1
            .K1(10) = Val(HMid(epaR.평가표자료(11), 16, 1))     '욕창예방 및 관리 항목1
            .K1_j1 = Val(HMid(epaR.평가표자료(11), 17, 1))     '욕창예방 및 관리 항목1
            .K1_j2 = Val(HMid(epaR.평가표자료(11), 18, 1))     '욕창예방 및 관리 항목1
            .K1(11) = Val(HMid(epaR.평가표자료(11), 19, 1))     '욕창예방 및 관리 항목1
            .K1(12) = Val(HMid(epaR.평가표자료(11), 20, 1))     '욕창예방 및 관리 항목1
            .K2 = Val(HMid(epaR.평가표자료(11), 21, 1))     '욕창예방 및 관리 항목1

            ' Yuhyung is trimmed first, so a padded "08" still takes this branch. For type "08" a
            ' "0" is appended to SYoyangNo. If SYoyangNo has 7 characters, that makes 8, which
            ' matches the 8-character slice taken for lineText.
            If Trim(.Yuhyung) = "08" Then
                .YoyangKiho = WKSREC(.Saup).SYoyangNo & "0"
            Else
                .YoyangKiho = WKSREC(.Saup).Yoyangno
            End If

            ' The header is 3 + 8 + 12 + 13 = 36 characters when every field fills its width. Join
            ' takes every element of 평가표자료, including index 0, which the parsing above never
            ' reads. It puts one space between sections, so an empty section still leaves its
            ' separator and the section count stays fixed. This line must follow the YoyangKiho
            ' choice above.
            .lineText = HLeft(.Version, 3) & HLeft(.YoyangKiho, 8) & HLeft(.Suname, 12) & HLeft(.Jumin, 13) _
                                           & Join(epaR.평가표자료, " ")

            .Tester = epaR.작성자이름
            ' The doctor is looked up by Jinchal and Startymd, so both must be set before this
            ' call.
            .doctorName = doctorNameSeek(.Jinchal, .Startymd, "")

            .Etc1 = 0
            ' Etc2 repeats the same FIbymd value already stored in Fibymd.
            .Etc2 = epjR.FIbymd

            ' sagoymd stays empty unless Yuhyung is "08", so Etc3 is an empty string for every
            ' other type.
            Dim sagoymd As String, sadate As String
            sagoymd = "" : sadate = ""
            If Trim(.Yuhyung) = "08" Then
                sagoymd = SagoymdSeek(sadate, epjR, jrR)
            End If
            .Etc3 = sagoymd
            .Etc4 = ""
            .Etc5 = ""
            .Etc11 = 0

            .inUser = epaR.작성자
            ' CDate raises an error if 등록일시 is not a readable date. The format gives 14 digits,
            ' with HH on a 24-hour clock, so a time of 2:05:09 PM ends in "140509".
            .inDate = Format(CDate(epaR.등록일시), "yyyyMMddHHmmss")

            .encType = WSREC.Setup237
            ' The lookup uses Saup, Chart, Yuhyung, Ibymd and Startymd as assigned above, so it
            ' must stay after them.
            .Auto = ldlAutoSeek(.Saup, .Chart, .Yuhyung, .Ibymd, .Startymd, "0")

            ' The insert comes last so that the stored record already holds lineText, the doctor
            ' name, the Etc fields and Auto.
            ldlTableInsert(lteR)
        End With

    End Sub

End Class
