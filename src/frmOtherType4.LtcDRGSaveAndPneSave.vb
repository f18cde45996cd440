' Turns a saved assessment record's fixed-position Content text into a database row, in two
' shapes: ltcDRGSave fills an ltcDrgListRecord and pneSave fills a pneRecord. Both take chart,
' type, name, sex, age and resident number from the jrRecord, and admission date, start date and
' ward code from the brainJinryoRecord. They then slice baR.Content by position and stamp the
' author, write date and WSREC.Setup237 encoding type. Last, they ask an auto-seek helper for the
' Auto value and pass the finished record to a table-insert helper. The seek is called only after
' the chart, type and date fields it takes as arguments are filled.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports pelnodexModCommon

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds one ltcDrgListRecord from baR.Content, checks a lookup for type "08" rows, and
    ''' inserts the record. If that lookup comes back blank, it shows a message and returns without
    ''' inserting.
    ''' </summary>
    Private Sub ltcDRGSave(ByVal baR As brainADRRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        Dim ltcR As ltcDrgListRecord
        Dim lForStr As String
        Dim lspCodeName As String
        Dim tmpS1 As String
        Dim tmpI As Integer

        ltcR = New ltcDrgListRecord
        ltcR.Initialize()

        ltcR.Saup = jrR.Saup
        ltcR.Chart = jrR.Chart
        ltcR.Yuhyung = jrR.Yuhyung
        ltcR.Ibymd = bjR.Ibymd
        ' Fibymd is given the same admission date as Ibymd, not a separate value.
        ltcR.Fibymd = bjR.Ibymd
        ltcR.Startymd = bjR.Startymd
        ltcR.Suname = jrR.Suname
        ltcR.Jumin = jrR.Jumin
        ltcR.Sex = jrR.Sex
        ltcR.Nai = CStr(jrR.Age)
        ltcR.Byungsil = bjR.bsCode

        ' Parsing of Content starts at position 9; positions 1 to 8 are not read by this method.
        ltcR.Gubun = HMid(baR.Content, 9, 1)
        ltcR.Ymd = HMid(baR.Content, 10, 8)
        ltcR.Stay = HMid(baR.Content, 18, 1)
        ltcR.Career = HMid(baR.Content, 19, 1)

        ' Val gives 0 for a blank or non-digit slice, so "120" stores 120 and "   " stores 0. A
        ' missing reading therefore saves as zero.
        ltcR.BPHigh = Val(HMid(baR.Content, 20, 3))
        ltcR.BPLow = Val(HMid(baR.Content, 23, 3))

        ltcR.B1 = Val(HMid(baR.Content, 26, 1))
        ' Some one-character fields skip Val and stay as text, so a blank there stays blank
        ' instead of becoming 0.
        ltcR.B2 = HMid(baR.Content, 27, 1)
        ltcR.C1 = HMid(baR.Content, 28, 1)
        ltcR.C2 = HMid(baR.Content, 29, 1)
        ltcR.C3 = HMid(baR.Content, 30, 1)
        ltcR.C4 = HMid(baR.Content, 31, 1)

        ltcR.C5(1) = HMid(baR.Content, 32, 1)
        ltcR.C5(2) = HMid(baR.Content, 33, 1)
        ltcR.C5(3) = HMid(baR.Content, 34, 1)
        ltcR.C5(4) = HMid(baR.Content, 35, 1)
        ltcR.C5(5) = HMid(baR.Content, 36, 1)
        ltcR.C5(6) = HMid(baR.Content, 37, 1)
        ltcR.C5(7) = HMid(baR.Content, 38, 1)
        ltcR.C5(8) = HMid(baR.Content, 39, 1)
        ltcR.C5(9) = HMid(baR.Content, 40, 1)
        ltcR.C5(10) = HMid(baR.Content, 41, 1)
        ltcR.C5(11) = HMid(baR.Content, 42, 1)
        ltcR.C5(12) = HMid(baR.Content, 43, 1)
        ltcR.C5(13) = HMid(baR.Content, 44, 1)
        ltcR.C5(14) = HMid(baR.Content, 45, 1)

        ltcR.C6_a = HMid(baR.Content, 46, 1)
        ' Unlike the single-digit items around it, C6_b1 reads a 2-character number and C6_b2 an
        ' 8-character number, so later offsets are shifted by these widths.
        ltcR.C6_b1 = Val(HMid(baR.Content, 47, 2))
        ltcR.C6_b2 = Val(HMid(baR.Content, 49, 8))

        ltcR.D(1) = Val(HMid(baR.Content, 57, 1))
        ltcR.D(2) = Val(HMid(baR.Content, 58, 1))
        ltcR.D(3) = Val(HMid(baR.Content, 59, 1))
        ltcR.D(4) = Val(HMid(baR.Content, 60, 1))
        ltcR.D(5) = Val(HMid(baR.Content, 61, 1))
        ltcR.D(6) = Val(HMid(baR.Content, 62, 1))
        ltcR.D(7) = Val(HMid(baR.Content, 63, 1))
        ltcR.D(8) = Val(HMid(baR.Content, 64, 1))
        ltcR.D(9) = Val(HMid(baR.Content, 65, 1))
        ltcR.D(10) = Val(HMid(baR.Content, 66, 1))

        ltcR.D11 = Val(HMid(baR.Content, 67, 1))
        ltcR.D12_a = Val(HMid(baR.Content, 68, 1))
        ltcR.D12_b = Val(HMid(baR.Content, 69, 1))
        ltcR.D12_c = Val(HMid(baR.Content, 70, 1))

        ltcR.E1 = Val(HMid(baR.Content, 71, 1))
        ltcR.E2 = Val(HMid(baR.Content, 72, 1))

        ltcR.E3(1) = Val(HMid(baR.Content, 73, 1))
        ltcR.E3(2) = Val(HMid(baR.Content, 74, 1))
        ltcR.E3(3) = Val(HMid(baR.Content, 75, 1))
        ltcR.E3(4) = Val(HMid(baR.Content, 76, 1))
        ltcR.E3(5) = Val(HMid(baR.Content, 77, 1))
        ltcR.E3(6) = Val(HMid(baR.Content, 78, 1))
        ltcR.E3(7) = Val(HMid(baR.Content, 79, 1))
        ltcR.E3(8) = Val(HMid(baR.Content, 80, 1))

        ltcR.F1(1) = Val(HMid(baR.Content, 81, 1))
        ltcR.F1_a1_a = HMid(baR.Content, 82, 1)
        ltcR.F1_a1_b1 = Val(HMid(baR.Content, 83, 3))
        ltcR.F1_a1_b2 = Val(HMid(baR.Content, 86, 3))
        ltcR.F1_a2_a = HMid(baR.Content, 89, 1)
        ltcR.F1_a2_b1 = Val(HMid(baR.Content, 90, 3))
        ' F1_a2_b2 is kept as raw 8-character text, not converted with Val.
        ltcR.F1_a2_b2 = HMid(baR.Content, 93, 8)
        ltcR.F1(2) = Val(HMid(baR.Content, 101, 1))
        ltcR.F1(3) = Val(HMid(baR.Content, 102, 1))
        ltcR.F1(4) = Val(HMid(baR.Content, 103, 1))
        ltcR.F1(5) = Val(HMid(baR.Content, 104, 1))
        ltcR.F1(6) = Val(HMid(baR.Content, 105, 1))
        ltcR.F1(7) = Val(HMid(baR.Content, 106, 1))
        ltcR.F1(8) = Val(HMid(baR.Content, 107, 1))
        ltcR.F1(9) = Val(HMid(baR.Content, 108, 1))
        ltcR.F1(10) = Val(HMid(baR.Content, 109, 1))
        ltcR.F1(11) = Val(HMid(baR.Content, 110, 1))
        ltcR.F1(12) = Val(HMid(baR.Content, 111, 1))
        ltcR.F1(13) = Val(HMid(baR.Content, 112, 1))
        ltcR.F1(14) = Val(HMid(baR.Content, 113, 1))
        ltcR.F1(15) = Val(HMid(baR.Content, 114, 1))
        ltcR.F1(16) = Val(HMid(baR.Content, 115, 1))
        ltcR.F1(17) = Val(HMid(baR.Content, 116, 1))
        ltcR.F1(18) = Val(HMid(baR.Content, 117, 1))
        ltcR.F1(19) = Val(HMid(baR.Content, 118, 1))
        ltcR.F1(20) = Val(HMid(baR.Content, 119, 1))
        ltcR.F1(21) = Val(HMid(baR.Content, 120, 1))
        ' The layout depends on the record version. For Ver "2" (spaces trimmed), F1(22) and
        ' F1(23) sit at 121 and 122 and the rest starts at 123. For any other version F1(22) is
        ' absent and stored as 0, F1(23) sits at 121, and the rest starts one place earlier at
        ' 122.
        Select Case Trim(baR.Ver)
            Case "2"
                ltcR.F1(22) = Val(HMid(baR.Content, 121, 1))
                ltcR.F1(23) = Val(HMid(baR.Content, 122, 1))
                tmpI = 123
            Case Else
                ltcR.F1(22) = 0
                ltcR.F1(23) = Val(HMid(baR.Content, 121, 1))
                tmpI = 122
        End Select

        ' Everything after the version-dependent field is re-based into tmpS1, so the fields below
        ' use fixed positions whatever the version. For example, with Ver "2", tmpS1 position 1 is
        ' Content position 123 as Mid counts it.
        tmpS1 = Mid(baR.Content, tmpI)

        ltcR.F2(1) = Val(HMid(tmpS1, 1, 1))
        ltcR.F2(2) = Val(HMid(tmpS1, 2, 1))
        ltcR.F2(3) = Val(HMid(tmpS1, 3, 1))
        ltcR.F2(4) = Val(HMid(tmpS1, 4, 1))
        ltcR.F2(5) = Val(HMid(tmpS1, 5, 1))
        ltcR.F2(6) = Val(HMid(tmpS1, 6, 1))
        ltcR.F2(7) = Val(HMid(tmpS1, 7, 1))
        ltcR.F2(8) = Val(HMid(tmpS1, 8, 1))

        ltcR.G1(1) = Val(HMid(tmpS1, 9, 1))
        ltcR.G1(2) = Val(HMid(tmpS1, 10, 1))
        ltcR.G1(3) = Val(HMid(tmpS1, 11, 1))
        ltcR.G1(4) = Val(HMid(tmpS1, 12, 1))
        ltcR.G1(5) = Val(HMid(tmpS1, 13, 1))

        ltcR.G2(1) = Val(HMid(tmpS1, 14, 1))
        ltcR.G2(2) = Val(HMid(tmpS1, 15, 1))
        ltcR.G2(3) = Val(HMid(tmpS1, 16, 1))
        ltcR.G3_a = Val(HMid(tmpS1, 17, 1))
        ltcR.G3_b = Val(HMid(tmpS1, 18, 1))
        ltcR.G4 = Val(HMid(tmpS1, 19, 1))

        ltcR.H1 = Val(HMid(tmpS1, 20, 1))
        ltcR.H21_a = Val(HMid(tmpS1, 21, 1))
        ltcR.H21_b1 = Val(HMid(tmpS1, 22, 4))
        ' H21_b2 stays as 8-character text, while H21_b1 just before it is a 4-digit number.
        ltcR.H21_b2 = HMid(tmpS1, 26, 8)
        ltcR.H22 = Val(HMid(tmpS1, 34, 1))
        ltcR.H3_a = Val(HMid(tmpS1, 35, 1))
        ltcR.H3_b = Val(HMid(tmpS1, 36, 1))
        ltcR.H4_a = HMid(tmpS1, 37, 1)
        ltcR.H4_b = HMid(tmpS1, 38, 1)

        ' I1_a and I1_b are four 2-digit numbers each, covering positions 39 to 54 of tmpS1.
        ltcR.I1_a(1) = Val(HMid(tmpS1, 39, 2))
        ltcR.I1_a(2) = Val(HMid(tmpS1, 41, 2))
        ltcR.I1_a(3) = Val(HMid(tmpS1, 43, 2))
        ltcR.I1_a(4) = Val(HMid(tmpS1, 45, 2))

        ltcR.I1_b(1) = Val(HMid(tmpS1, 47, 2))
        ltcR.I1_b(2) = Val(HMid(tmpS1, 49, 2))
        ltcR.I1_b(3) = Val(HMid(tmpS1, 51, 2))
        ltcR.I1_b(4) = Val(HMid(tmpS1, 53, 2))

        ltcR.I2_a = Val(HMid(tmpS1, 55, 1))
        ltcR.I2_b = HMid(tmpS1, 56, 8)

        ltcR.I3 = Val(HMid(tmpS1, 64, 1))

        ltcR.I4(1) = Val(HMid(tmpS1, 65, 1))
        ltcR.I4(2) = Val(HMid(tmpS1, 66, 1))
        ' I4_b1 and I4_b2 sit between I4(2) and I4(3) in the text, so the array index does not
        ' follow the position order.
        ltcR.I4_b1 = Val(HMid(tmpS1, 67, 1))
        ltcR.I4_b2 = Val(HMid(tmpS1, 68, 1))
        ltcR.I4(3) = Val(HMid(tmpS1, 69, 1))
        ltcR.I4(4) = Val(HMid(tmpS1, 70, 1))
        ltcR.I4(5) = Val(HMid(tmpS1, 71, 1))


        ltcR.I5(1) = Val(HMid(tmpS1, 72, 1))
        ltcR.I5(2) = Val(HMid(tmpS1, 73, 1))
        ltcR.I5(3) = Val(HMid(tmpS1, 74, 1))
        ltcR.I5(4) = Val(HMid(tmpS1, 75, 1))
        ' The same interleaving happens here: I5_d1/d2 follow I5(4), and I5_e1/e2 follow I5(5).
        ltcR.I5_d1 = Val(HMid(tmpS1, 76, 1))
        ltcR.I5_d2 = Val(HMid(tmpS1, 77, 1))
        ltcR.I5(5) = Val(HMid(tmpS1, 78, 1))
        ltcR.I5_e1 = Val(HMid(tmpS1, 79, 1))
        ltcR.I5_e2 = Val(HMid(tmpS1, 80, 1))
        ltcR.I5(6) = Val(HMid(tmpS1, 81, 1))
        ltcR.I5(7) = Val(HMid(tmpS1, 82, 1))

        ltcR.J1 = Val(HMid(tmpS1, 83, 1))

        ltcR.K1(1) = Val(HMid(tmpS1, 84, 1))
        ltcR.K1(2) = Val(HMid(tmpS1, 85, 1))
        ltcR.K1(3) = Val(HMid(tmpS1, 86, 1))
        ltcR.K1(4) = Val(HMid(tmpS1, 87, 1))
        ltcR.K1(5) = Val(HMid(tmpS1, 88, 1))
        ltcR.K1(6) = Val(HMid(tmpS1, 89, 1))
        ltcR.K1(7) = Val(HMid(tmpS1, 90, 1))
        ltcR.K1(8) = Val(HMid(tmpS1, 91, 1))
        ltcR.K1(9) = Val(HMid(tmpS1, 92, 1))
        ltcR.K1(10) = Val(HMid(tmpS1, 93, 1))
        ltcR.K1(11) = Val(HMid(tmpS1, 94, 1))
        ltcR.K1(12) = Val(HMid(tmpS1, 95, 1))

        ltcR.K2 = Val(HMid(tmpS1, 96, 1))

        ' Etc1 is always 0 and Etc2 carries the record's original entry date.
        ltcR.Tester = baR.cons_Name
        ltcR.Etc1 = 0
        ltcR.Etc2 = baR.orig_inDate

        lspCodeName = ""
        lForStr = ""


        ' Only type "08" rows need the SagoymdSeek lookup. A blank result shows whatever text
        ' lForStr holds after the call and leaves the sub, so nothing is inserted.
        If Trim(ltcR.Yuhyung) = "08" Then
            lspCodeName = SagoymdSeek(lForStr, bjR, jrR)
            If Trim(lspCodeName) = "" Then
                MsgBox(lForStr, MsgBoxStyle.Information, "샘 플 메 디 (주)")
                Exit Sub
            End If
        End If

        ' For type "08" the institution number is the workplace's SYoyangNo with "0" appended;
        ' every other type uses Yoyangno unchanged.
        If Trim(ltcR.Yuhyung) = "08" Then
            ltcR.YoyangKiho = WKSREC(ltcR.Saup).SYoyangNo & "0"
        Else
            ltcR.YoyangKiho = WKSREC(ltcR.Saup).Yoyangno
        End If
        ' Etc3 holds the lookup result for type "08" and stays empty for all other types.
        ltcR.Etc3 = lspCodeName
        ltcR.Etc4 = ""
        ltcR.Etc5 = ""
        ltcR.Etc11 = baR.adl_Sum
        '추가
        ltcR.inUser = baR.User
        ltcR.inDate = baR.write_Date
        ltcR.encType = WSREC.Setup237
        ' Auto is looked up from the saup, chart, type and both dates with a fixed "0" flag, just
        ' before the insert, so every key field must already be set.
        ltcR.Auto = ldlAutoSeek(ltcR.Saup, ltcR.Chart, ltcR.Yuhyung, ltcR.Ibymd, ltcR.Startymd, "0")
        Call ldlTableInsert(ltcR)

    End Sub

    ''' <summary>
    ''' Builds a pneRecord from six yes/no answers and a date in baR.Content, then inserts it.
    ''' Unlike ltcDRGSave it has no version branch, no type check and no saup field.
    ''' </summary>
    Private Sub pneSave(ByVal baR As brainADRRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        Dim pneR As pneRecord

        pneR = New pneRecord
        pneR.Initialize()

        ' This 0 is only a placeholder; pneAutoSeek replaces it just before the insert.
        pneR.Auto = 0
        pneR.Chart = jrR.Chart
        pneR.Yuhyung = jrR.Yuhyung
        pneR.Ibymd = bjR.Ibymd
        pneR.Startymd = bjR.Startymd
        pneR.Suname = jrR.Suname
        pneR.Sex = jrR.Sex
        pneR.Nai = CStr(jrR.Age)
        pneR.Jumin = jrR.Jumin
        pneR.Byungsil = bjR.bsCode

        ' The six answers sit at the odd positions 1, 3, 5, 7, 9 and 11. Each becomes "1" only
        ' when that character is "Y" or "y"; anything else, including a blank, becomes "0". For
        ' example, Content "Y N y N" gives Q1="1", Q2="0", Q3="1", Q4="0".
        pneR.Q1 = "0"
        If UCase(HMid(baR.Content, 1, 1)) = "Y" Then
            pneR.Q1 = "1"
        End If
        pneR.Q2 = "0"
        If UCase(HMid(baR.Content, 3, 1)) = "Y" Then
            pneR.Q2 = "1"
        End If
        pneR.Q3 = "0"
        If UCase(HMid(baR.Content, 5, 1)) = "Y" Then
            pneR.Q3 = "1"
        End If
        pneR.Q4 = "0"
        If UCase(HMid(baR.Content, 7, 1)) = "Y" Then
            pneR.Q4 = "1"
        End If
        pneR.Q5 = "0"
        If UCase(HMid(baR.Content, 9, 1)) = "Y" Then
            pneR.Q5 = "1"
        End If
        pneR.Q6 = "0"
        If UCase(HMid(baR.Content, 11, 1)) = "Y" Then
            pneR.Q6 = "1"
        End If
        ' The 8-character date follows straight after the last answer slot, at position 13.
        pneR.Ymd = HMid(baR.Content, 13, 8)
        pneR.Doctor = baR.cons_Dctr
        pneR.Tester = baR.cons_Name
        pneR.inUser = baR.User
        pneR.inDate = baR.write_Date
        pneR.encType = WSREC.Setup237
        ' The Auto value is sought from chart, type and the two dates only; these must be filled
        ' before this call.
        pneR.Auto = pneAutoSeek(pneR.Chart, pneR.Yuhyung, pneR.Ibymd, pneR.Startymd)
        Call pneTableInsert(pneR)

    End Sub

End Class
