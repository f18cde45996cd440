' Builds one record for version 090 and passes it to ldlTableInsert. Patient and admission fields
' come from jrR and bjR, and the assessment answers are sliced out of the fixed-width baR.Content
' string by HMid, using a 1-based start and a length. Digit fields go through Val, so a blank or
' non-numeric slice is stored as 0. Text fields and 8-character date fields stay as strings, and a
' few multi-digit fields go through sosuCalculate. The provider number, lineText, the Etc fields
' and Auto are derived after the parsing. The record is inserted only once every field is set.
Option Strict Off
Option Explicit On

Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports FarPoint.Win.Spread.Model
Imports pelnodexVarSetup.modVarset
Imports FarPoint.Win.Spread
Imports FarPoint.CalcEngine
Imports pelnodexModCommon
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports MySql.Data.MySqlClient

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub ltcDRGSave090(baR As brainADRRecord, bjR As brainJinryoRecord, jrR As jrRecord)


        ' A new record is built on each call, so nothing carries over from a previous save.
        Dim Record As New ltcDrgListRecord
        With Record
            ' Initialize runs before any field is assigned, so each assignment below is written
            ' over the record's starting state and not the other way round.
            .Initialize()

            .Saup = jrR.Saup
            .Chart = jrR.Chart
            .Yuhyung = jrR.Yuhyung

            .Ibymd = bjR.Ibymd
            ' Ibymd and Fibymd both take bjR.Ibymd, so on a newly saved record the two always hold
            ' the same date.
            .Fibymd = bjR.Ibymd
            .Startymd = bjR.Startymd


            .Jinchal = jrR.Jinchal
            ' Index is always "0" here. Version "090" also becomes the first part of lineText
            ' further down.
            .Index = ("0")
            .Suname = jrR.Suname
            .Jumin = jrR.Jumin
            .Sex = jrR.Sex
            .Nai = jrR.Age
            .Byungsil = bjR.bsCode

            .Version = ("090")
            ' Positions 1 to 8 of Content are never read into a field. Parsing starts at 9, and
            ' each field begins where the previous one ended. For example, Ymd spans 10 to 17
            ' (start 10, length 8), so Stay starts at 18.
            .Gubun = HMid(baR.Content, 9, 1)
            .Ymd = HMid(baR.Content, 10, 8)
            .Stay = HMid(baR.Content, 18, 1)
            .Career = HMid(baR.Content, 19, 1)
            ' Blood pressure is two 3-character numbers, BPHigh at 20 to 22 and BPLow at 23 to 25.
            ' A slice of "120" gives 120, and a blank slice gives 0.
            .BPHigh = Val(HMid(baR.Content, 20, 3))
            .BPLow = Val(HMid(baR.Content, 23, 3))

            ' From here on, array slots are filled from index 1, one character each, so A10(1) to
            ' A10(4) read positions 26 to 29.
            .A10(1) = Val(HMid(baR.Content, 26, 1))
            .A10(2) = Val(HMid(baR.Content, 27, 1))
            .A10(3) = Val(HMid(baR.Content, 28, 1))
            .A10(4) = Val(HMid(baR.Content, 29, 1))

            .A11 = Val(HMid(baR.Content, 30, 1))
            .A12_a = Val(HMid(baR.Content, 31, 1))

            .A12_b(1) = Val(HMid(baR.Content, 32, 1))
            .A12_b(2) = Val(HMid(baR.Content, 33, 1))
            .A12_b(3) = Val(HMid(baR.Content, 34, 1))
            .A12_b(4) = Val(HMid(baR.Content, 35, 1))
            .A12_b(5) = Val(HMid(baR.Content, 36, 1))
            .A12_b(6) = Val(HMid(baR.Content, 37, 1))
            .A12_b(7) = Val(HMid(baR.Content, 38, 1))
            .A12_b(8) = Val(HMid(baR.Content, 39, 1))

            .A13 = Val(HMid(baR.Content, 40, 1))
            .A14(1) = Val(HMid(baR.Content, 41, 1))
            .A14(2) = Val(HMid(baR.Content, 42, 1))
            .A14(3) = Val(HMid(baR.Content, 43, 1))
            .A14(4) = Val(HMid(baR.Content, 44, 1))
            .A14(5) = Val(HMid(baR.Content, 45, 1))
            .A14(6) = Val(HMid(baR.Content, 46, 1))
            .A14(7) = Val(HMid(baR.Content, 47, 1))

            .B1 = Val(HMid(baR.Content, 48, 1))
            ' B2 and the C fields are kept as raw strings, not passed through Val as B1 is, so a
            ' blank answer stays blank instead of becoming 0.
            .B2 = HMid(baR.Content, 49, 1)

            .C1 = HMid(baR.Content, 50, 1)
            .C2 = HMid(baR.Content, 51, 1)
            .C3 = HMid(baR.Content, 52, 1)
            .C4 = HMid(baR.Content, 53, 1)

            .C5(1) = HMid(baR.Content, 54, 1)
            .C5(2) = HMid(baR.Content, 55, 1)
            .C5(3) = HMid(baR.Content, 56, 1)
            .C5(4) = HMid(baR.Content, 57, 1)
            .C5(5) = HMid(baR.Content, 58, 1)
            .C5(6) = HMid(baR.Content, 59, 1)
            .C5(7) = HMid(baR.Content, 60, 1)
            .C5(8) = HMid(baR.Content, 61, 1)
            .C5(9) = HMid(baR.Content, 62, 1)
            .C5(10) = HMid(baR.Content, 63, 1)
            .C5(11) = HMid(baR.Content, 64, 1)
            .C5(12) = HMid(baR.Content, 65, 1)
            .C5(13) = HMid(baR.Content, 66, 1)
            .C5(14) = HMid(baR.Content, 67, 1)


            .C6_a = HMid(baR.Content, 68, 1)
            ' C6_b1 is a 2-digit number at 69 to 70, followed by an 8-character field at 71 to 78.
            .C6_b1 = Val(HMid(baR.Content, 69, 2))
            .C6_b2 = HMid(baR.Content, 71, 8)

            .C7_a = Val(HMid(baR.Content, 79, 1))
            ' This 2-character slice at 80 to 81 goes to sosuCalculate with argument 1 instead of
            ' Val, the same treatment used for G1_a1, H21_b1, H23_b1 and K1_e1.
            .C7_b1 = sosuCalculate(HMid(baR.Content, 80, 2), 1)
            .C7_b2 = HMid(baR.Content, 82, 8)
            .C7_c = Val(HMid(baR.Content, 90, 1))
            .C7_d1 = Val(HMid(baR.Content, 91, 1))
            .C7_d2 = HMid(baR.Content, 92, 8)

            .D(1) = Val(HMid(baR.Content, 100, 1))
            .D(2) = Val(HMid(baR.Content, 101, 1))
            .D(3) = Val(HMid(baR.Content, 102, 1))
            .D(4) = Val(HMid(baR.Content, 103, 1))
            .D(5) = Val(HMid(baR.Content, 104, 1))
            .D(6) = Val(HMid(baR.Content, 105, 1))
            .D(7) = Val(HMid(baR.Content, 106, 1))
            .D(8) = Val(HMid(baR.Content, 107, 1))
            .D(9) = Val(HMid(baR.Content, 108, 1))
            .D(10) = Val(HMid(baR.Content, 109, 1))
            .D11 = Val(HMid(baR.Content, 110, 1))

            .E1 = Val(HMid(baR.Content, 111, 1))
            .E2 = Val(HMid(baR.Content, 112, 1))

            .E3(1) = Val(HMid(baR.Content, 113, 1))
            .E3(2) = Val(HMid(baR.Content, 114, 1))
            .E3(3) = Val(HMid(baR.Content, 115, 1))
            .E3(4) = Val(HMid(baR.Content, 116, 1))
            .E3(5) = Val(HMid(baR.Content, 117, 1))
            .E3(6) = Val(HMid(baR.Content, 118, 1))
            .E3(7) = Val(HMid(baR.Content, 119, 1))
            ' E3_g1 takes 8 characters at 120 to 127, between E3(7) at 119 and E3(8) at 128. The
            ' E3 indexes therefore do not map to consecutive positions.
            .E3_g1 = HMid(baR.Content, 120, 8)
            .E3(8) = Val(HMid(baR.Content, 128, 1))

            .E4 = Val(HMid(baR.Content, 129, 1))

            .F1(1) = Val(HMid(baR.Content, 130, 1))
            ' The sub-fields of F1(1) fill positions 131 to 149, so F1(2) resumes at 150 and not
            ' at 131.
            .F1_a1_a = HMid(baR.Content, 131, 1)
            .F1_a1_b1 = Val(HMid(baR.Content, 132, 3))
            .F1_a1_b2 = Val(HMid(baR.Content, 135, 3))
            .F1_a2_a = HMid(baR.Content, 138, 1)
            .F1_a2_b1 = sosuCalculate(HMid(baR.Content, 139, 3), 1)
            .F1_a2_b2 = HMid(baR.Content, 142, 8)

            .F1(2) = Val(HMid(baR.Content, 150, 1))
            .F1(3) = Val(HMid(baR.Content, 151, 1))
            .F1(4) = Val(HMid(baR.Content, 152, 1))
            .F1(5) = Val(HMid(baR.Content, 153, 1))
            .F1(6) = Val(HMid(baR.Content, 154, 1))
            .F1(7) = Val(HMid(baR.Content, 155, 1))
            .F1(8) = Val(HMid(baR.Content, 156, 1))
            .F1(9) = Val(HMid(baR.Content, 157, 1))

            .F1(10) = Val(HMid(baR.Content, 158, 1))
            .F1(11) = Val(HMid(baR.Content, 159, 1))
            .F1(12) = Val(HMid(baR.Content, 160, 1))
            .F1(13) = Val(HMid(baR.Content, 161, 1))
            .F1(14) = Val(HMid(baR.Content, 162, 1))
            .F1(15) = Val(HMid(baR.Content, 163, 1))
            .F1(16) = Val(HMid(baR.Content, 164, 1))
            .F1(17) = Val(HMid(baR.Content, 165, 1))
            .F1(18) = Val(HMid(baR.Content, 166, 1))
            .F1(19) = Val(HMid(baR.Content, 167, 1))

            .F1(20) = Val(HMid(baR.Content, 168, 1))
            .F1(21) = Val(HMid(baR.Content, 169, 1))
            .F1(22) = Val(HMid(baR.Content, 170, 1))
            .F1(23) = Val(HMid(baR.Content, 171, 1))
            .F1(24) = Val(HMid(baR.Content, 172, 1))
            .F1(25) = Val(HMid(baR.Content, 173, 1))
            .F1(26) = Val(HMid(baR.Content, 174, 1))
            .F1(27) = Val(HMid(baR.Content, 175, 1))
            .F1(28) = Val(HMid(baR.Content, 176, 1))

            .F2(1) = Val(HMid(baR.Content, 177, 1))
            .F2(2) = Val(HMid(baR.Content, 178, 1))
            .F2(3) = Val(HMid(baR.Content, 179, 1))
            .F2(4) = Val(HMid(baR.Content, 180, 1))
            .F2(5) = Val(HMid(baR.Content, 181, 1))
            .F2(6) = Val(HMid(baR.Content, 182, 1))
            .F2(7) = Val(HMid(baR.Content, 183, 1))
            .F2(8) = Val(HMid(baR.Content, 184, 1))

            .G1(1) = Val(HMid(baR.Content, 185, 1))
            ' G1_a1 is a 3-character slice at 186 to 188, so G1_a2 sits at 189 and G1(2) at 190.
            .G1_a1 = sosuCalculate(HMid(baR.Content, 186, 3), 1)
            .G1_a2 = Val(HMid(baR.Content, 189, 1))

            .G1(2) = Val(HMid(baR.Content, 190, 1))
            .G1(3) = Val(HMid(baR.Content, 191, 1))
            .G1(4) = Val(HMid(baR.Content, 192, 1))
            .G1(5) = Val(HMid(baR.Content, 193, 1))
            .G1(6) = Val(HMid(baR.Content, 194, 1))
            .G1(7) = Val(HMid(baR.Content, 195, 1))

            .G2_a = Val(HMid(baR.Content, 196, 1))
            .G2_b1 = Val(HMid(baR.Content, 197, 2))
            .G2_b2 = Val(HMid(baR.Content, 199, 2))
            .G2_b3 = Val(HMid(baR.Content, 201, 1))
            .G2_c = Val(HMid(baR.Content, 202, 1))

            .G3_a = Val(HMid(baR.Content, 203, 1))
            .G3_b = Val(HMid(baR.Content, 204, 1))

            .G4 = Val(HMid(baR.Content, 205, 1))

            .H1 = Val(HMid(baR.Content, 206, 1))
            .H21_a = Val(HMid(baR.Content, 207, 1))
            ' H21_b1 reads 4 characters (208 to 211), and its 8-character field H21_b2 follows at
            ' 212 to 219.
            .H21_b1 = sosuCalculate(HMid(baR.Content, 208, 4), 1)
            .H21_b2 = HMid(baR.Content, 212, 8)
            .H22 = Val(HMid(baR.Content, 220, 1))
            .H23_a = Val(HMid(baR.Content, 221, 1))
            .H23_b1 = sosuCalculate(HMid(baR.Content, 222, 4), 1)
            .H23_b2 = HMid(baR.Content, 226, 8)
            .H3_a = Val(HMid(baR.Content, 234, 1))
            .H3_b = Val(HMid(baR.Content, 235, 1))
            .H4_a = HMid(baR.Content, 236, 1)
            .H4_b = HMid(baR.Content, 237, 1)

            ' I1_a and I1_b are each four 2-digit numbers, covering 238 to 245 and 246 to 253.
            .I1_a(1) = Val(HMid(baR.Content, 238, 2))
            .I1_a(2) = Val(HMid(baR.Content, 240, 2))
            .I1_a(3) = Val(HMid(baR.Content, 242, 2))
            .I1_a(4) = Val(HMid(baR.Content, 244, 2))

            .I1_b(1) = Val(HMid(baR.Content, 246, 2))
            .I1_b(2) = Val(HMid(baR.Content, 248, 2))
            .I1_b(3) = Val(HMid(baR.Content, 250, 2))
            .I1_b(4) = Val(HMid(baR.Content, 252, 2))

            .I2_a = Val(HMid(baR.Content, 254, 1))
            .I2_b = HMid(baR.Content, 255, 8)
            .I3 = Val(HMid(baR.Content, 263, 1))

            .I4(1) = Val(HMid(baR.Content, 264, 1))
            .I4(2) = Val(HMid(baR.Content, 265, 1))
            .I4(3) = Val(HMid(baR.Content, 266, 1))
            .I4(4) = Val(HMid(baR.Content, 267, 1))
            .I4(5) = Val(HMid(baR.Content, 268, 1))

            .I5(1) = Val(HMid(baR.Content, 269, 1))
            .I5(2) = Val(HMid(baR.Content, 270, 1))
            .I5(3) = Val(HMid(baR.Content, 271, 1))
            .I5(4) = Val(HMid(baR.Content, 272, 1))
            ' I5_d1 and I5_d2 sit right after I5(4), and I5_e1 and I5_e2 right after I5(5), so
            ' I5(5) is read at 275 and I5(6) at 278.
            .I5_d1 = Val(HMid(baR.Content, 273, 1))
            .I5_d2 = Val(HMid(baR.Content, 274, 1))

            .I5(5) = Val(HMid(baR.Content, 275, 1))
            .I5_e1 = Val(HMid(baR.Content, 276, 1))
            .I5_e2 = Val(HMid(baR.Content, 277, 1))

            .I5(6) = Val(HMid(baR.Content, 278, 1))
            .I5(7) = Val(HMid(baR.Content, 279, 1))

            .J1 = Val(HMid(baR.Content, 280, 1))
            .J2 = Val(HMid(baR.Content, 281, 1))
            .J3 = Val(HMid(baR.Content, 282, 1))
            .J4 = Val(HMid(baR.Content, 283, 1))

            .K1(1) = Val(HMid(baR.Content, 284, 1))
            .K1(2) = Val(HMid(baR.Content, 285, 1))
            .K1(3) = Val(HMid(baR.Content, 286, 1))
            .K1(4) = Val(HMid(baR.Content, 287, 1))
            .K1(5) = Val(HMid(baR.Content, 288, 1))
            ' K1_e1 takes 4 characters at 289 to 292 and K1_e2 takes 2 at 293 to 294, so K1(6)
            ' starts at 295.
            .K1_e1 = sosuCalculate(HMid(baR.Content, 289, 4), 1)
            .K1_e2 = Val(HMid(baR.Content, 293, 2))

            .K1(6) = Val(HMid(baR.Content, 295, 1))
            .K1(7) = Val(HMid(baR.Content, 296, 1))
            .K1(8) = Val(HMid(baR.Content, 297, 1))
            .K1(9) = Val(HMid(baR.Content, 298, 1))
            .K1(10) = Val(HMid(baR.Content, 299, 1))
            .K1_j1 = Val(HMid(baR.Content, 300, 1))

            .K1_j2 = Val(HMid(baR.Content, 301, 1))

            .K1(11) = Val(HMid(baR.Content, 302, 1))
            .K1(12) = Val(HMid(baR.Content, 303, 1))

            ' K2 at 304 is the last position parsed. Anything after it in Content is not split
            ' into fields, though it is still copied whole into lineText.
            .K2 = Val(HMid(baR.Content, 304, 1))


            .Tester = baR.cons_Name

            .doctorName = baR.wdctr_Name

            ' Trim lets a padded type such as "08 " match. For type 08, the provider number is
            ' WKSREC(Saup).SYoyangNo with "0" appended. Every other type uses Yoyangno. WKSREC is
            ' indexed by Saup, so Saup must be assigned before this point.
            If Trim(.Yuhyung) = "08" Then
                .YoyangKiho = WKSREC(.Saup).SYoyangNo & "0"
            Else
                .YoyangKiho = WKSREC(.Saup).Yoyangno
            End If


            ' YoyangKiho has to be set before this line. The header is built with HLeft widths of
            ' 3, 8, 12, 13 and 8, so when each part fills its width it spans 44 characters. The
            ' full, unsliced Content follows it, including the unparsed positions 1 to 8.
            .lineText = HLeft(.Version, 3) & HLeft(.YoyangKiho, 8) & HLeft(.Suname, 12) & HLeft(.Jumin, 13) & HLeft(.Ibymd, 8) & baR.Content

            .Etc1 = 0
            .Etc2 = baR.orig_inDate

            ' sagoYmd stays empty unless the type is 08, so Etc3 is blank for all other types.
            ' sagoExtra is passed to SagoymdSeek but not stored in the record afterwards.
            Dim sagoYmd As String = ""
            Dim sagoExtra As String = ""
            If Trim(.Yuhyung) = "08" Then
                sagoYmd = SagoymdSeek(sagoExtra, bjR, jrR)
            End If
            .Etc3 = sagoYmd
            .Etc4 = ""
            .Etc5 = ""
            ' Etc11 takes adl_Sum straight from baR; it is not summed from the parsed fields here.
            .Etc11 = baR.adl_Sum


            .inUser = baR.User
            .inDate = baR.write_Date

            ' encType comes from the shared setup record WSREC rather than from any input
            ' argument.
            .encType = WSREC.Setup237

            ' ldlAutoSeek reads Saup, Chart, Yuhyung, Ibymd and Startymd, so this call must stay
            ' after those fields are assigned.
            .Auto = ldlAutoSeek(.Saup, .Chart, .Yuhyung, .Ibymd, .Startymd, "0")

            ' The insert comes last, so every field, Auto included, is filled before the record is
            ' written.
            ldlTableInsert(Record)
        End With
    End Sub

End Class
