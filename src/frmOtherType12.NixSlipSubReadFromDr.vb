' Converts one database row that holds thirty numbered groups of detail columns into an array of
' nixSlipSubRecord values, one per group. The single function walks slot numbers 1 to 30, resets a
' working record, fills it from the columns whose names end in that slot number, and stores it at
' the matching array index. Text columns tolerate nulls and are trimmed, while the integer columns
' are converted strictly, so a null in any of them makes the whole read fail. The row's column
' names are the only link between this code and its data source.
Imports cspModCommon.CommonConst
Imports cspModCommon.DataBaseModule

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "Read Function.."
    '會員特定療養明細檔
    Private Function nixSlipSubReadFromDr(ByVal dR As DataRow) As nixSlipSubRecord()
        ' An upper bound of 30 gives 31 elements, indices 0 to 30, so group numbers map straight
        ' to indices: group 1 lands in Ret(1) and group 30 in Ret(30). The loop never writes
        ' Ret(0), so that element keeps the element type's default value.
        Dim Ret(30) As nixSlipSubRecord
        ' One working record serves every slot; it is reset at the top of each pass and stored
        ' into Ret at the end of that pass.
        Dim R As New nixSlipSubRecord

        ' The range 1 to 30 must stay in step with the array bound above and the Case labels
        ' below; a slot with no Case label would be stored holding only its reset values.
        For i As Integer = 1 To 30
            ' Resetting before the Select means a field the Case does not assign keeps its reset
            ' value rather than the previous slot's.
            Call R.Initialize() '資料清空
            ' Each group's fields are separate columns named with the group number, so the Case
            ' chooses the column set by suffix: Case 1 reads code1 through sw_a1, Case 2 reads
            ' code2 through sw_a2, and so on.
            Select Case i
                Case 1
                    ' dR!code1 is the bang form of dR("code1"), a lookup by column name, so a
                    ' renamed or missing column raises an ArgumentException. Appending "" turns a
                    ' DBNull value into an empty string before Trim, so a null code yields ""
                    ' instead of an error, and " X1 " becomes "X1".
                    R.Code = Trim(dR!code1 & "")
                    R.Nm = Trim(dR!nm1 & "")
                    ' Val parses the leading numeric part of the value's text with a period as
                    ' decimal separator, so "1.5" gives 1.5 and text with no leading digits gives
                    ' 0 instead of throwing.
                    R.Dos = Val(dR!dos1)
                    ' CInt is strict: DBNull or non-numeric text throws InvalidCastException, a
                    ' value outside the Integer range throws OverflowException, and fractions
                    ' round to the nearest even integer, so 2.5 becomes 2 and 3.5 becomes 4.
                    R.Day = CInt(dR!day1)
                    R.Yb = Trim(dR!yb1 & "")
                    ' Sw and Bun follow the same CInt rules as Day, so all three integer columns
                    ' of a group must be filled for the read to succeed, even when that group's
                    ' code is empty.
                    R.Sw = CInt(dR!sw1)
                    R.Bun = CInt(dR!bun1)
                    ' Sw_a is handled like Code and Nm, so a null here is tolerated while a null
                    ' in sw of the same group is not.
                    R.Sw_a = Trim(dR!sw_a1 & "")
                Case 2
                    R.Code = Trim(dR!code2 & "")
                    R.Nm = Trim(dR!nm2 & "")
                    R.Dos = Val(dR!dos2)
                    R.Day = CInt(dR!day2)
                    R.Yb = Trim(dR!yb2 & "")
                    R.Sw = CInt(dR!sw2)
                    R.Bun = CInt(dR!bun2)
                    R.Sw_a = Trim(dR!sw_a2 & "")
                Case 3
                    R.Code = Trim(dR!code3 & "")
                    R.Nm = Trim(dR!nm3 & "")
                    R.Dos = Val(dR!dos3)
                    R.Day = CInt(dR!day3)
                    R.Yb = Trim(dR!yb3 & "")
                    R.Sw = CInt(dR!sw3)
                    R.Bun = CInt(dR!bun3)
                    R.Sw_a = Trim(dR!sw_a3 & "")
                Case 4
                    R.Code = Trim(dR!code4 & "")
                    R.Nm = Trim(dR!nm4 & "")
                    R.Dos = Val(dR!dos4)
                    R.Day = CInt(dR!day4)
                    R.Yb = Trim(dR!yb4 & "")
                    R.Sw = CInt(dR!sw4)
                    R.Bun = CInt(dR!bun4)
                    R.Sw_a = Trim(dR!sw_a4 & "")
                Case 5
                    R.Code = Trim(dR!code5 & "")
                    R.Nm = Trim(dR!nm5 & "")
                    R.Dos = Val(dR!dos5)
                    R.Day = CInt(dR!day5)
                    R.Yb = Trim(dR!yb5 & "")
                    R.Sw = CInt(dR!sw5)
                    R.Bun = CInt(dR!bun5)
                    R.Sw_a = Trim(dR!sw_a5 & "")
                Case 6
                    R.Code = Trim(dR!code6 & "")
                    R.Nm = Trim(dR!nm6 & "")
                    R.Dos = Val(dR!dos6)
                    R.Day = CInt(dR!day6)
                    R.Yb = Trim(dR!yb6 & "")
                    R.Sw = CInt(dR!sw6)
                    R.Bun = CInt(dR!bun6)
                    R.Sw_a = Trim(dR!sw_a6 & "")
                Case 7
                    R.Code = Trim(dR!code7 & "")
                    R.Nm = Trim(dR!nm7 & "")
                    R.Dos = Val(dR!dos7)
                    R.Day = CInt(dR!day7)
                    R.Yb = Trim(dR!yb7 & "")
                    R.Sw = CInt(dR!sw7)
                    R.Bun = CInt(dR!bun7)
                    R.Sw_a = Trim(dR!sw_a7 & "")
                Case 8
                    R.Code = Trim(dR!code8 & "")
                    R.Nm = Trim(dR!nm8 & "")
                    R.Dos = Val(dR!dos8)
                    R.Day = CInt(dR!day8)
                    R.Yb = Trim(dR!yb8 & "")
                    R.Sw = CInt(dR!sw8)
                    R.Bun = CInt(dR!bun8)
                    R.Sw_a = Trim(dR!sw_a8 & "")
                Case 9
                    R.Code = Trim(dR!code9 & "")
                    R.Nm = Trim(dR!nm9 & "")
                    R.Dos = Val(dR!dos9)
                    R.Day = CInt(dR!day9)
                    R.Yb = Trim(dR!yb9 & "")
                    R.Sw = CInt(dR!sw9)
                    R.Bun = CInt(dR!bun9)
                    R.Sw_a = Trim(dR!sw_a9 & "")
                Case 10
                    ' From slot 10 the suffix has two digits, but the pattern is unchanged: code10
                    ' and nm10 are their own columns, not code1 with a trailing 0.
                    R.Code = Trim(dR!code10 & "")
                    R.Nm = Trim(dR!nm10 & "")
                    R.Dos = Val(dR!dos10)
                    R.Day = CInt(dR!day10)
                    R.Yb = Trim(dR!yb10 & "")
                    R.Sw = CInt(dR!sw10)
                    R.Bun = CInt(dR!bun10)
                    R.Sw_a = Trim(dR!sw_a10 & "")
                Case 11
                    R.Code = Trim(dR!code11 & "")
                    R.Nm = Trim(dR!nm11 & "")
                    R.Dos = Val(dR!dos11)
                    R.Day = CInt(dR!day11)
                    R.Yb = Trim(dR!yb11 & "")
                    R.Sw = CInt(dR!sw11)
                    R.Bun = CInt(dR!bun11)
                    R.Sw_a = Trim(dR!sw_a11 & "")
                Case 12
                    R.Code = Trim(dR!code12 & "")
                    R.Nm = Trim(dR!nm12 & "")
                    R.Dos = Val(dR!dos12)
                    R.Day = CInt(dR!day12)
                    R.Yb = Trim(dR!yb12 & "")
                    R.Sw = CInt(dR!sw12)
                    R.Bun = CInt(dR!bun12)
                    R.Sw_a = Trim(dR!sw_a12 & "")
                Case 13
                    R.Code = Trim(dR!code13 & "")
                    R.Nm = Trim(dR!nm13 & "")
                    R.Dos = Val(dR!dos13)
                    R.Day = CInt(dR!day13)
                    R.Yb = Trim(dR!yb13 & "")
                    R.Sw = CInt(dR!sw13)
                    R.Bun = CInt(dR!bun13)
                    R.Sw_a = Trim(dR!sw_a13 & "")
                Case 14
                    R.Code = Trim(dR!code14 & "")
                    R.Nm = Trim(dR!nm14 & "")
                    R.Dos = Val(dR!dos14)
                    R.Day = CInt(dR!day14)
                    R.Yb = Trim(dR!yb14 & "")
                    R.Sw = CInt(dR!sw14)
                    R.Bun = CInt(dR!bun14)
                    R.Sw_a = Trim(dR!sw_a14 & "")
                Case 15
                    R.Code = Trim(dR!code15 & "")
                    R.Nm = Trim(dR!nm15 & "")
                    R.Dos = Val(dR!dos15)
                    R.Day = CInt(dR!day15)
                    R.Yb = Trim(dR!yb15 & "")
                    R.Sw = CInt(dR!sw15)
                    R.Bun = CInt(dR!bun15)
                    R.Sw_a = Trim(dR!sw_a15 & "")
                Case 16
                    ' Each Case must use its own suffix in all eight fields; nothing checks that a
                    ' suffix matches i, so a field left on another number would quietly store
                    ' another group's value in this slot.
                    R.Code = Trim(dR!code16 & "")
                    R.Nm = Trim(dR!nm16 & "")
                    R.Dos = Val(dR!dos16)
                    R.Day = CInt(dR!day16)
                    R.Yb = Trim(dR!yb16 & "")
                    R.Sw = CInt(dR!sw16)
                    R.Bun = CInt(dR!bun16)
                    R.Sw_a = Trim(dR!sw_a16 & "")
                Case 17
                    R.Code = Trim(dR!code17 & "")
                    R.Nm = Trim(dR!nm17 & "")
                    R.Dos = Val(dR!dos17)
                    R.Day = CInt(dR!day17)
                    R.Yb = Trim(dR!yb17 & "")
                    R.Sw = CInt(dR!sw17)
                    R.Bun = CInt(dR!bun17)
                    R.Sw_a = Trim(dR!sw_a17 & "")
                Case 18
                    R.Code = Trim(dR!code18 & "")
                    R.Nm = Trim(dR!nm18 & "")
                    R.Dos = Val(dR!dos18)
                    R.Day = CInt(dR!day18)
                    R.Yb = Trim(dR!yb18 & "")
                    R.Sw = CInt(dR!sw18)
                    R.Bun = CInt(dR!bun18)
                    R.Sw_a = Trim(dR!sw_a18 & "")
                Case 19
                    R.Code = Trim(dR!code19 & "")
                    R.Nm = Trim(dR!nm19 & "")
                    R.Dos = Val(dR!dos19)
                    R.Day = CInt(dR!day19)
                    R.Yb = Trim(dR!yb19 & "")
                    R.Sw = CInt(dR!sw19)
                    R.Bun = CInt(dR!bun19)
                    R.Sw_a = Trim(dR!sw_a19 & "")
                Case 20
                    R.Code = Trim(dR!code20 & "")
                    R.Nm = Trim(dR!nm20 & "")
                    R.Dos = Val(dR!dos20)
                    R.Day = CInt(dR!day20)
                    R.Yb = Trim(dR!yb20 & "")
                    R.Sw = CInt(dR!sw20)
                    R.Bun = CInt(dR!bun20)
                    R.Sw_a = Trim(dR!sw_a20 & "")
                Case 21
                    R.Code = Trim(dR!code21 & "")
                    R.Nm = Trim(dR!nm21 & "")
                    R.Dos = Val(dR!dos21)
                    R.Day = CInt(dR!day21)
                    R.Yb = Trim(dR!yb21 & "")
                    R.Sw = CInt(dR!sw21)
                    R.Bun = CInt(dR!bun21)
                    R.Sw_a = Trim(dR!sw_a21 & "")
                Case 22
                    R.Code = Trim(dR!code22 & "")
                    R.Nm = Trim(dR!nm22 & "")
                    R.Dos = Val(dR!dos22)
                    R.Day = CInt(dR!day22)
                    R.Yb = Trim(dR!yb22 & "")
                    R.Sw = CInt(dR!sw22)
                    R.Bun = CInt(dR!bun22)
                    R.Sw_a = Trim(dR!sw_a22 & "")
                Case 23
                    R.Code = Trim(dR!code23 & "")
                    R.Nm = Trim(dR!nm23 & "")
                    R.Dos = Val(dR!dos23)
                    R.Day = CInt(dR!day23)
                    R.Yb = Trim(dR!yb23 & "")
                    R.Sw = CInt(dR!sw23)
                    R.Bun = CInt(dR!bun23)
                    R.Sw_a = Trim(dR!sw_a23 & "")
                Case 24
                    R.Code = Trim(dR!code24 & "")
                    R.Nm = Trim(dR!nm24 & "")
                    R.Dos = Val(dR!dos24)
                    R.Day = CInt(dR!day24)
                    R.Yb = Trim(dR!yb24 & "")
                    R.Sw = CInt(dR!sw24)
                    R.Bun = CInt(dR!bun24)
                    R.Sw_a = Trim(dR!sw_a24 & "")
                Case 25
                    R.Code = Trim(dR!code25 & "")
                    R.Nm = Trim(dR!nm25 & "")
                    R.Dos = Val(dR!dos25)
                    R.Day = CInt(dR!day25)
                    R.Yb = Trim(dR!yb25 & "")
                    R.Sw = CInt(dR!sw25)
                    R.Bun = CInt(dR!bun25)
                    R.Sw_a = Trim(dR!sw_a25 & "")
                Case 26
                    R.Code = Trim(dR!code26 & "")
                    R.Nm = Trim(dR!nm26 & "")
                    R.Dos = Val(dR!dos26)
                    R.Day = CInt(dR!day26)
                    R.Yb = Trim(dR!yb26 & "")
                    R.Sw = CInt(dR!sw26)
                    R.Bun = CInt(dR!bun26)
                    R.Sw_a = Trim(dR!sw_a26 & "")
                Case 27
                    R.Code = Trim(dR!code27 & "")
                    R.Nm = Trim(dR!nm27 & "")
                    R.Dos = Val(dR!dos27)
                    R.Day = CInt(dR!day27)
                    R.Yb = Trim(dR!yb27 & "")
                    R.Sw = CInt(dR!sw27)
                    R.Bun = CInt(dR!bun27)
                    R.Sw_a = Trim(dR!sw_a27 & "")
                Case 28
                    R.Code = Trim(dR!code28 & "")
                    R.Nm = Trim(dR!nm28 & "")
                    R.Dos = Val(dR!dos28)
                    R.Day = CInt(dR!day28)
                    R.Yb = Trim(dR!yb28 & "")
                    R.Sw = CInt(dR!sw28)
                    R.Bun = CInt(dR!bun28)
                    R.Sw_a = Trim(dR!sw_a28 & "")
                Case 29
                    R.Code = Trim(dR!code29 & "")
                    R.Nm = Trim(dR!nm29 & "")
                    R.Dos = Val(dR!dos29)
                    R.Day = CInt(dR!day29)
                    R.Yb = Trim(dR!yb29 & "")
                    R.Sw = CInt(dR!sw29)
                    R.Bun = CInt(dR!bun29)
                    R.Sw_a = Trim(dR!sw_a29 & "")
                ' Case 30 is the last slot the array holds; a 31st group needs a larger array
                ' bound, a longer loop and a new Case, or Ret(31) would be out of range.
                Case 30
                    R.Code = Trim(dR!code30 & "")
                    R.Nm = Trim(dR!nm30 & "")
                    R.Dos = Val(dR!dos30)
                    R.Day = CInt(dR!day30)
                    R.Yb = Trim(dR!yb30 & "")
                    R.Sw = CInt(dR!sw30)
                    R.Bun = CInt(dR!bun30)
                    R.Sw_a = Trim(dR!sw_a30 & "")
            End Select

            ' Storing by i keeps array position equal to group number, so Ret(7) traces back to
            ' columns code7 through sw_a7.
            Ret(i) = R
        Next
        ' The full array is returned even when groups are blank; such slots hold empty text fields
        ' and whatever their integer columns contained, so callers wanting only filled groups have
        ' to test the fields themselves.
        Return Ret
    End Function

#End Region

End Class
