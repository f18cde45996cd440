' Builds a fixed-width text line for a long-term-care assessment and stores patient assessment
' rows. LtcDRGMakingString090 picks a version code, then appends every field of an
' ltcDrgListRecord through HLeft with a set width, so each field's position depends on all the
' widths before it. pneSave and SEPSave copy patient and admission fields from jrR and njR, and
' cut answers out of naR.평가표내용(1) at fixed offsets. Each then gets Auto from a seek call keyed on
' Chart, Yuhyung, Ibymd and Startymd before inserting the record.
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Sections that do not apply still write blanks or zero filler of the same width. This keeps
    ''' every later field at a fixed offset, so changing any width or order shifts everything after
    ''' it.
    ''' </summary>
    Private Function LtcDRGMakingString090(ByVal ldlR As ltcDrgListRecord) As String

        Dim varString As String = ""
        '추가 신버전=090, 구버전=011
        If Trim(ldlR.Yuhyung) = "07" Then
            ' Only a trimmed Yuhyung of "07" gets 011; every other value gets 090. The chosen code
            ' becomes the first three characters of the line.
            ldlR.Version = "011"
        Else
            ldlR.Version = "090"
        End If
        varString = HLeft(ldlR.Version, 3)
        varString += HLeft(ldlR.YoyangKiho, 8)
        varString += HLeft(ldlR.Suname, 12)
        varString += HLeft(ldlR.Jumin, 13)
        varString += HLeft(ldlR.Fibymd, 8)
        varString += HLeft(ldlR.Startymd, 8)
        varString += HLeft(ldlR.Gubun, 1)
        varString += HLeft(ldlR.Ymd, 8)
        ' Stay and Career are written only when Gubun is "1"; otherwise an empty string goes to
        ' the one-character slot.
        varString += HLeft(IIf(ldlR.Gubun = "1", ldlR.Stay, ""), 1)
        varString += HLeft(IIf(ldlR.Gubun = "1", ldlR.Career, ""), 1)
        ' Val then Format "000" pads the value, so "95" becomes "095", and a non-numeric value
        ' becomes "000".
        varString += HLeft(Format(Val(ldlR.BPHigh), "000"), 3)
        varString += HLeft(Format(Val(ldlR.BPLow), "000"), 3)
        '현황
        If ldlR.Gubun = "1" Then
            For i As Integer = 1 To 4
                varString += HLeft(ldlR.A10(i), 1)
            Next
            varString += HLeft(ldlR.A11, 1)
            ' An A12_a of zero is written as empty rather than "0".
            varString += HLeft(IIf(ldlR.A12_a = 0, "", ldlR.A12_a), 1)
        Else
            ' Six spaces equal the width of the other branch: four A10 characters, then A11 and
            ' A12_a.
            varString += Space(6)
        End If

        If ldlR.A11 = 5 Then
            Dim k As Integer
            Dim z As Integer
            For k = 1 To 8
                ' Each A12_b item passes through an Integer before being written into one of eight
                ' one-character slots; any other A11 gets eight spaces instead.
                z = ldlR.A12_b(k).ToString
                varString += HLeft(z, 1)
            Next
        Else
            varString += Space(8)
        End If
        ' A13 is written only when A11 is 2 or 4.
        If ldlR.A11 = 2 Or ldlR.A11 = 4 Then
            varString += HLeft(ldlR.A13, 1)
        Else
            varString += Space(1)
        End If


        If ldlR.Gubun = "1" Then
            ' A14(1) is appended through CStr without HLeft. A value of 1 blanks the six following
            ' slots; otherwise items 2 to 7 follow.
            varString += CStr(ldlR.A14(1))
            If ldlR.A14(1) = 1 Then
                varString += Space(6)
            Else
                For i As Integer = 2 To 7
                    varString += HLeft(ldlR.A14(i), 1)
                Next
            End If
        Else
            ' Seven spaces cover A14(1) plus its six follow-up slots.
            varString += Space(7)
        End If
        '추가
        'LTC 이용이력
        varString += HLeft(ldlR.B1, 1)
        ' When B1 is not "0", every field from B2 to C7_d2 is written as empty or as zero filler
        ' of the same width.
        varString += HLeft(IIf(ldlR.B1 = "0", ldlR.B2, ""), 1)
        varString += HLeft(IIf(ldlR.B1 = "0", ldlR.C1, ""), 1)
        varString += HLeft(IIf(ldlR.B1 = "0", ldlR.C2, ""), 1)
        varString += HLeft(IIf(ldlR.B1 = "0", ldlR.C3, ""), 1)
        varString += HLeft(IIf(ldlR.B1 = "0", ldlR.C4, ""), 1)

        For i As Integer = 1 To 14
            varString += HLeft(IIf(ldlR.B1 = "0", ldlR.C5(i), ""), 1)
        Next

        varString += HLeft(IIf(ldlR.B1 = "0", ldlR.C6_a, ""), 1)
        varString += HLeft(IIf(ldlR.B1 = "0" And ldlR.C6_a = "1", Format(Val(ldlR.C6_b1), "00"), "00"), 2)
        varString += HLeft(IIf(ldlR.B1 = "0" And ldlR.C6_a = "1", ldlR.C6_b2, "00000000"), 8)
        varString += HLeft(IIf(ldlR.B1 = "0", ldlR.C7_a, ""), 1)
        ' The value is formatted "0.0" and the dot removed, so 3.5 becomes "35".
        varString += HLeft(IIf(ldlR.B1 = "0" And ldlR.C7_a = "1", Replace(Format(Val(ldlR.C7_b1), "0.0"), ".", ""), "00"), 2)

        varString += HLeft(IIf(ldlR.B1 = "0" And ldlR.C7_a = "1", ldlR.C7_b2, "00000000"), 8)

        varString += HLeft(IIf(ldlR.B1 = "0", ldlR.C7_c, ""), 1)
        varString += HLeft(IIf(ldlR.B1 = "0" And ldlR.C7_c = "1", ldlR.C7_d1, "0"), 1)
        varString += HLeft(IIf(ldlR.B1 = "0" And ldlR.C7_c = "1", ldlR.C7_d2, "00000000"), 8)

        For i As Integer = 1 To 10
            varString += HLeft(ldlR.D(i), 1)
        Next

        varString += HLeft(ldlR.D11, 1)
        varString += HLeft(ldlR.E1, 1)
        varString += HLeft(ldlR.E2, 1)

        For i As Integer = 1 To 8
            varString += HLeft(ldlR.E3(i), 1)
            If i = 7 Then
                ' E3_g1 sits between E3 items 7 and 8; an empty value becomes "00000000".
                varString += HLeft(IIf(ldlR.E3_g1 = "", "00000000", ldlR.E3_g1), 8)
            End If
        Next
        varString += HLeft(ldlR.E4, 1)

        For i As Integer = 1 To 28
            varString += HLeft(ldlR.F1(i), 1)
            With ldlR
                If i = 1 Then
                    varString += HLeft(IIf(.F1(1) = "1", .F1_a1_a, ""), 1)
                    ' Only F1 item 1 has sub-fields, and they follow it directly. When F1(1) or
                    ' the sub-flag is not "1", they fall back to filler.
                    varString += HLeft(IIf(.F1(1) = "1" And .F1_a1_a = "1", Format(Val(.F1_a1_b1), "000"), "000"), 3)
                    varString += HLeft(IIf(.F1(1) = "1" And .F1_a1_a = "1", Format(Val(.F1_a1_b2), "000"), "000"), 3)

                    varString += HLeft(IIf(.F1(1) = "1", .F1_a2_a, ""), 1)
                    ' With "00.0" and the dot removed, 36.5 gives "365".
                    varString += HLeft(IIf(.F1(1) = "1" And .F1_a2_a = "1", Replace(Format(Val(.F1_a2_b1), "00.0"), ".", ""), "000"), 3)
                    varString += HLeft(IIf(.F1(1) = "1" And .F1_a2_a = "1", .F1_a2_b2, "00000000"), 8)

                End If
            End With
        Next

        For i As Integer = 1 To 8
            varString += HLeft(ldlR.F2(i), 1)
        Next


        For i As Integer = 1 To 7
            varString += HLeft(ldlR.G1(i), 1)
            If i = 1 Then
                ' G1_a1 is formatted without Val, so 5.2 gives "05.2", then "052".
                varString += HLeft(Replace(Format(ldlR.G1_a1, "00.0"), ".", ""), 3)
                If ldlR.G1(1) = 1 Then
                    ' G1_a2 is written only when G1(1) is 1; otherwise one space fills its place.
                    varString += HLeft(ldlR.G1_a2, 1)
                Else
                    varString += Space(1)
                End If
            End If
        Next

        varString += HLeft(ldlR.G2_a, 1)
        varString += HLeft(Format(ldlR.G2_b1, "00"), 2)
        varString += HLeft(Format(ldlR.G2_b2, "00"), 2)
        varString += HLeft(ldlR.G2_b3, 1)
        varString += HLeft(ldlR.G2_c, 1)
        varString += HLeft(ldlR.G3_a, 1)
        varString += HLeft(ldlR.G3_b, 1)
        varString += HLeft(ldlR.G4, 1)
        varString += HLeft(ldlR.H1, 1)
        varString += HLeft(ldlR.H21_a, 1)
        ' With "000.0" and the dot removed, 72.5 gives "0725" in four characters.
        varString += HLeft(Replace(Format(ldlR.H21_b1, "000.0"), ".", ""), 4)
        varString += HLeft(Format(Val(ldlR.H21_b2), "00000000"), 8)
        varString += HLeft(ldlR.H22, 1)
        varString += HLeft(ldlR.H23_a, 1)
        varString += HLeft(Replace(Format(ldlR.H23_b1, "000.0"), ".", ""), 4)
        varString += HLeft(Format(Val(ldlR.H23_b2), "00000000"), 8)
        varString += HLeft(ldlR.H3_a, 1)
        varString += HLeft(ldlR.H3_b, 1)
        ' H4_a and H4_b appear only if H3_a or H3_b is 1; otherwise two spaces.
        If ldlR.H3_a = 1 Or ldlR.H3_b = 1 Then
            varString += HLeft(Val(ldlR.H4_a), 1)
            varString += HLeft(Val(ldlR.H4_b), 1)
        Else
            varString += Space(2)
        End If


        For i As Integer = 1 To 4
            ' Four two-digit I1_a values come first, then four I1_b values.
            varString += HLeft(Format(ldlR.I1_a(i), "00"), 2)
        Next

        For i As Integer = 1 To 4
            varString += HLeft(Format(ldlR.I1_b(i), "00"), 2)
        Next

        varString += HLeft(ldlR.I2_a, 1)
        varString += HLeft(Format(Val(ldlR.I2_b), "00000000"), 8)
        varString += HLeft(ldlR.I3, 1)

        For i As Integer = 1 To 5
            varString += HLeft(ldlR.I4(i), 1)
        Next

        For i As Integer = 1 To 7
            varString += HLeft(ldlR.I5(i), 1)
            ' Items 4 and 5 of I5 are each followed by two extra one-character fields.
            If i = 4 Then
                varString += HLeft(ldlR.I5_d1, 1)
                varString += HLeft(ldlR.I5_d2, 1)
            End If

            If i = 5 Then
                varString += HLeft(ldlR.I5_e1, 1)
                varString += HLeft(ldlR.I5_e2, 1)
            End If
        Next

        varString += HLeft(ldlR.J1, 1)
        varString += HLeft(ldlR.J2, 1)
        varString += HLeft(ldlR.J3, 1)
        varString += HLeft(ldlR.J4, 1)

        For i As Integer = 1 To 12
            varString += HLeft(ldlR.K1(i), 1)
            If i = 5 Then
                ' After K1 item 5 come a four-digit "000.0" value without its dot and a two-digit
                ' value. Item 10 is followed by two one-character fields.
                varString += HLeft(Replace(Format(ldlR.K1_e1, "000.0"), ".", ""), 4)
                varString += HLeft(Format(ldlR.K1_e2, "00"), 2)
            End If
            If i = 10 Then
                varString += HLeft(ldlR.K1_j1, 1)
                varString += HLeft(ldlR.K1_j2, 1)
            End If
        Next
        varString += HLeft(ldlR.K2, 1)

        ' The two names close the line, twelve characters each.
        varString += HLeft(ldlR.doctorName, 12)
        varString += HLeft(ldlR.Tester, 12)

        LtcDRGMakingString090 = varString
    End Function

    Private Sub pneSave(ByVal naR As neoADRGRecord, ByVal njR As neoJinryoRecord, ByVal jrR As jrRecord)
        Dim pneR As New pneRecord
        ' Initialize runs before any field is set. Auto is set to 0 here and replaced by the seek
        ' result just before insert.
        pneR.Initialize()
        pneR.Auto = 0
        pneR.Chart = jrR.Chart
        pneR.Yuhyung = jrR.Yuhyung
        pneR.Ibymd = njR.Ibymd
        pneR.Startymd = njR.Startymd
        pneR.Suname = jrR.Suname
        pneR.Sex = jrR.Sex
        pneR.Nai = jrR.Age
        pneR.Jumin = jrR.Jumin
        pneR.Byungsil = njR.bsCode

        ' 평가표내용(1) is read by position: date at 1–8, Q1 to Q6 at 9–14, Doctor at 15, and Tester as
        ' 20 characters from 16.
        pneR.Ymd = HMid(naR.평가표내용(1), 1, 8)
        pneR.Q1 = HMid(naR.평가표내용(1), 9, 1)
        pneR.Q2 = HMid(naR.평가표내용(1), 10, 1)
        pneR.Q3 = HMid(naR.평가표내용(1), 11, 1)
        pneR.Q4 = HMid(naR.평가표내용(1), 12, 1)
        pneR.Q5 = HMid(naR.평가표내용(1), 13, 1)
        pneR.Q6 = HMid(naR.평가표내용(1), 14, 1)
        pneR.Doctor = HMid(naR.평가표내용(1), 15, 1)
        pneR.Tester = HMid(naR.평가표내용(1), 16, 20)

        pneR.inUser = naR.수정자
        pneR.inDate = naR.작성일자
        pneR.encType = WSREC.Setup237
        ' The seek uses Chart, Yuhyung, Ibymd and Startymd, so those must already be filled in.
        pneR.Auto = modOtherConversion.pneAutoSeek(pneR.Chart, pneR.Yuhyung, pneR.Ibymd, pneR.Startymd)
        modOtherConversion.pneTableInsert(pneR)


    End Sub

    Private Sub SEPSave(ByVal naR As neoADRGRecord, ByVal njR As neoJinryoRecord, ByVal jrR As jrRecord)
        Dim sepR As New sepRecord
        sepR.Auto = 0
        sepR.Chart = jrR.Chart
        sepR.Yuhyung = jrR.Yuhyung
        sepR.Ibymd = njR.Ibymd
        sepR.Startymd = njR.Startymd
        sepR.Suname = jrR.Suname
        sepR.Sex = jrR.Sex
        sepR.Nai = jrR.Age
        sepR.Jumin = jrR.Jumin
        sepR.Byungsil = njR.bsCode

        ' This layout differs from pneSave: Q1 at 10 is followed by four Q2x slots at 10–13,
        ' Doctor at 14, and Tester from 15.
        sepR.Ymd = HMid(naR.평가표내용(1), 1, 8)
        sepR.Q1 = HMid(naR.평가표내용(1), 9, 1)
        sepR.Q21 = HMid(naR.평가표내용(1), 10, 1)
        sepR.Q22 = HMid(naR.평가표내용(1), 11, 1)
        sepR.Q23 = HMid(naR.평가표내용(1), 12, 1)
        sepR.Q24 = HMid(naR.평가표내용(1), 13, 1)
        sepR.Doctor = HMid(naR.평가표내용(1), 14, 1)
        sepR.Tester = HMid(naR.평가표내용(1), 15, 20)

        sepR.inUser = naR.수정자
        sepR.inDate = naR.작성일자
        sepR.encType = WSREC.Setup237
        ' As in pneSave, Auto comes from the seek on the four key fields, and is set only after
        ' those fields are assigned.
        sepR.Auto = modOtherConversion.sepAutoSeek(sepR.Chart, sepR.Yuhyung, sepR.Ibymd, sepR.Startymd)
        modOtherConversion.sepTableInsert(sepR)

    End Sub


End Class
