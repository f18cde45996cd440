' Turns one DataRow into a new nixDisRecord for the frmOtherType13 form by copying header columns
' and then twelve numbered slot groups whose column names end in the slot number. The record is
' initialized before any field is set, so every field this method does not read keeps its
' initialized value. The onDay flag picks which optional columns are read: daye1 to daye12 only
' when onDay is False, and sang7 to sang12 only when onDay is True. Header text fields are only
' trimmed, while every slot field except Code is trimmed and then passed through SqlStr with 0 as
' its second argument.
Imports VB = Microsoft.VisualBasic
Imports pelnodexModCommon.modCommon
Imports color = System.Drawing.Color
Imports GrapeCity.Spreadsheet
Imports GrapeCity.Documents.Excel

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds and returns a fresh record and only reads dR. Reading a DataRow by column name throws
    ''' when that column is missing, so the row must hold every column touched here. The set of
    ''' columns depends on onDay: with onDay False the row needs daye1 to daye12 but not sang7 to
    ''' sang12, and with onDay True it needs sang7 to sang12 but not the daye columns.
    ''' </summary>
    Private Function nixDisReadFromDr(ByVal dR As DataRow, Optional ByVal onDay As Boolean = False) As nixDisRecord
        Dim readFromDr = New nixDisRecord
        With readFromDr
            ' Initialize runs before any assignment. The code below indexes ndsR from 1 to 12, so
            ' after Initialize that array must reach index 12. The fields skipped below (tempText
            ' in slots 7 to 12, and Daye or Sang depending on onDay) keep the values Initialize
            ' gives them.
            .Initialize()

            ' In Visual Basic, concatenating DBNull with an empty string yields "", so Trim never
            ' receives a null here. A column holding "  A1 " becomes "A1", and a null column
            ' becomes "".
            .Key = Trim(dR!key & "")
            .Code = Trim(dR!code & "")
            .Sw = Trim(dR!sw & "")
            ' No, Tn1 and Tn2 skip the concatenation and Trim, so each column value goes straight
            ' into the field's own type conversion. A DBNull in these columns is not turned into
            ' an empty string first.
            .No = dR!no
            .Tn1 = dR!tn1
            .Tn2 = dR!tn2
            .Tt1 = Trim(dR!tt1 & "")
            .Tt2 = Trim(dR!tt2 & "")
            ' License is the last header field, and like Key, Code, Sw, Tt1 and Tt2 it is trimmed
            ' but not passed through SqlStr.
            .License = Trim(dR!license & "")
            ' Each pass matches exactly one Case, so the loop runs the twelve slot blocks once
            ' each, in order 1 to 12. Slot n reads columns named by a base name plus n; for
            ' example, slot 3 reads code3, nm3, tuk3 and so on through disid3.
            For i As Integer = 1 To 12
                Select Case i
                    Case 1
                        ' Code is the only slot field that is trimmed but not passed through
                        ' SqlStr.
                        .ndsR(1).Code = Trim(dR!code1 & "")
                        ' Every other slot field is trimmed first and then given to SqlStr with 0
                        ' as its second argument. A null column therefore reaches SqlStr as an
                        ' empty string.
                        .ndsR(1).Nm = SqlStr(Trim(dR!nm1 & ""), 0)
                        .ndsR(1).Tuk = SqlStr(Trim(dR!tuk1 & ""), 0)
                        .ndsR(1).Sang = SqlStr(Trim(dR!sang1 & ""), 0)
                        .ndsR(1).Gb = SqlStr(Trim(dR!gb1 & ""), 0)
                        .ndsR(1).Susul = SqlStr(Trim(dR!susul1 & ""), 0)
                        .ndsR(1).Kwa = SqlStr(Trim(dR!kwa1 & ""), 0)
                        .ndsR(1).Day = SqlStr(Trim(dR!day1 & ""), 0)
                        .ndsR(1).Way = SqlStr(Trim(dR!way1 & ""), 0)
                        .ndsR(1).Kulka = SqlStr(Trim(dR!kulka1 & ""), 0)
                        ' Only slots 1 to 6 read a temptext column. Slots 7 to 12 have no tempText
                        ' line, so their tempText stays as Initialize set it.
                        .ndsR(1).tempText = SqlStr(Trim(dR!temptext1 & ""), 0)
                        ' Daye is read only when onDay is False. With onDay True, no daye column
                        ' is accessed in any slot, and every slot's Daye keeps its initialized
                        ' value.
                        If Not onDay Then
                            .ndsR(1).Daye = SqlStr(Trim(dR!daye1 & ""), 0)
                        End If
                        ' Ro and disID follow the Daye check in every slot and are read whatever
                        ' onDay is.
                        .ndsR(1).Ro = SqlStr(Trim(dR!ro1 & ""), 0)
                        .ndsR(1).disID = SqlStr(Trim(dR!disid1 & ""), 0)
                    Case 2
                        .ndsR(2).Code = Trim(dR!code2 & "")
                        .ndsR(2).Nm = SqlStr(Trim(dR!nm2 & ""), 0)
                        .ndsR(2).Tuk = SqlStr(Trim(dR!tuk2 & ""), 0)
                        .ndsR(2).Sang = SqlStr(Trim(dR!sang2 & ""), 0)
                        .ndsR(2).Gb = SqlStr(Trim(dR!gb2 & ""), 0)
                        .ndsR(2).Susul = SqlStr(Trim(dR!susul2 & ""), 0)
                        .ndsR(2).Kwa = SqlStr(Trim(dR!kwa2 & ""), 0)
                        .ndsR(2).Day = SqlStr(Trim(dR!day2 & ""), 0)
                        .ndsR(2).Way = SqlStr(Trim(dR!way2 & ""), 0)
                        .ndsR(2).Kulka = SqlStr(Trim(dR!kulka2 & ""), 0)
                        .ndsR(2).tempText = SqlStr(Trim(dR!temptext2 & ""), 0)
                        If Not onDay Then
                            .ndsR(2).Daye = SqlStr(Trim(dR!daye2 & ""), 0)
                        End If
                        .ndsR(2).Ro = SqlStr(Trim(dR!ro2 & ""), 0)
                        .ndsR(2).disID = SqlStr(Trim(dR!disid2 & ""), 0)
                    Case 3
                        .ndsR(3).Code = Trim(dR!code3 & "")
                        .ndsR(3).Nm = SqlStr(Trim(dR!nm3 & ""), 0)
                        .ndsR(3).Tuk = SqlStr(Trim(dR!tuk3 & ""), 0)
                        .ndsR(3).Sang = SqlStr(Trim(dR!sang3 & ""), 0)
                        .ndsR(3).Gb = SqlStr(Trim(dR!gb3 & ""), 0)
                        .ndsR(3).Susul = SqlStr(Trim(dR!susul3 & ""), 0)
                        .ndsR(3).Kwa = SqlStr(Trim(dR!kwa3 & ""), 0)
                        .ndsR(3).Day = SqlStr(Trim(dR!day3 & ""), 0)
                        .ndsR(3).Way = SqlStr(Trim(dR!way3 & ""), 0)
                        .ndsR(3).Kulka = SqlStr(Trim(dR!kulka3 & ""), 0)
                        .ndsR(3).tempText = SqlStr(Trim(dR!temptext3 & ""), 0)
                        If Not onDay Then
                            .ndsR(3).Daye = SqlStr(Trim(dR!daye3 & ""), 0)
                        End If
                        .ndsR(3).Ro = SqlStr(Trim(dR!ro3 & ""), 0)
                        .ndsR(3).disID = SqlStr(Trim(dR!disid3 & ""), 0)
                    Case 4
                        .ndsR(4).Code = Trim(dR!code4 & "")
                        .ndsR(4).Nm = SqlStr(Trim(dR!nm4 & ""), 0)
                        .ndsR(4).Tuk = SqlStr(Trim(dR!tuk4 & ""), 0)
                        .ndsR(4).Sang = SqlStr(Trim(dR!sang4 & ""), 0)
                        .ndsR(4).Gb = SqlStr(Trim(dR!gb4 & ""), 0)
                        .ndsR(4).Susul = SqlStr(Trim(dR!susul4 & ""), 0)
                        .ndsR(4).Kwa = SqlStr(Trim(dR!kwa4 & ""), 0)
                        .ndsR(4).Day = SqlStr(Trim(dR!day4 & ""), 0)
                        .ndsR(4).Way = SqlStr(Trim(dR!way4 & ""), 0)
                        .ndsR(4).Kulka = SqlStr(Trim(dR!kulka4 & ""), 0)
                        .ndsR(4).tempText = SqlStr(Trim(dR!temptext4 & ""), 0)
                        If Not onDay Then
                            .ndsR(4).Daye = SqlStr(Trim(dR!daye4 & ""), 0)
                        End If
                        .ndsR(4).Ro = SqlStr(Trim(dR!ro4 & ""), 0)
                        .ndsR(4).disID = SqlStr(Trim(dR!disid4 & ""), 0)
                    Case 5
                        .ndsR(5).Code = Trim(dR!code5 & "")
                        .ndsR(5).Nm = SqlStr(Trim(dR!nm5 & ""), 0)
                        .ndsR(5).Tuk = SqlStr(Trim(dR!tuk5 & ""), 0)
                        .ndsR(5).Sang = SqlStr(Trim(dR!sang5 & ""), 0)
                        .ndsR(5).Gb = SqlStr(Trim(dR!gb5 & ""), 0)
                        .ndsR(5).Susul = SqlStr(Trim(dR!susul5 & ""), 0)
                        .ndsR(5).Kwa = SqlStr(Trim(dR!kwa5 & ""), 0)
                        .ndsR(5).Day = SqlStr(Trim(dR!day5 & ""), 0)
                        .ndsR(5).Way = SqlStr(Trim(dR!way5 & ""), 0)
                        .ndsR(5).Kulka = SqlStr(Trim(dR!kulka5 & ""), 0)
                        ' Slot 6 is the last slot that reads tempText and the last one that reads
                        ' Sang without a condition.
                        .ndsR(5).tempText = SqlStr(Trim(dR!temptext5 & ""), 0)
                        If Not onDay Then
                            .ndsR(5).Daye = SqlStr(Trim(dR!daye5 & ""), 0)
                        End If
                        .ndsR(5).Ro = SqlStr(Trim(dR!ro5 & ""), 0)
                        .ndsR(5).disID = SqlStr(Trim(dR!disid5 & ""), 0)
                    Case 6
                        .ndsR(6).Code = Trim(dR!code6 & "")
                        .ndsR(6).Nm = SqlStr(Trim(dR!nm6 & ""), 0)
                        .ndsR(6).Tuk = SqlStr(Trim(dR!tuk6 & ""), 0)
                        .ndsR(6).Sang = SqlStr(Trim(dR!sang6 & ""), 0)
                        .ndsR(6).Gb = SqlStr(Trim(dR!gb6 & ""), 0)
                        .ndsR(6).Susul = SqlStr(Trim(dR!susul6 & ""), 0)
                        .ndsR(6).Kwa = SqlStr(Trim(dR!kwa6 & ""), 0)
                        .ndsR(6).Day = SqlStr(Trim(dR!day6 & ""), 0)
                        .ndsR(6).Way = SqlStr(Trim(dR!way6 & ""), 0)
                        .ndsR(6).Kulka = SqlStr(Trim(dR!kulka6 & ""), 0)
                        .ndsR(6).tempText = SqlStr(Trim(dR!temptext6 & ""), 0)
                        If Not onDay Then
                            .ndsR(6).Daye = SqlStr(Trim(dR!daye6 & ""), 0)
                        End If
                        .ndsR(6).Ro = SqlStr(Trim(dR!ro6 & ""), 0)
                        .ndsR(6).disID = SqlStr(Trim(dR!disid6 & ""), 0)
                    Case 7
                        .ndsR(7).Code = Trim(dR!code7 & "")
                        .ndsR(7).Nm = SqlStr(Trim(dR!nm7 & ""), 0)
                        .ndsR(7).Tuk = SqlStr(Trim(dR!tuk7 & ""), 0)
                        ' From slot 7 on, the Sang rule changes: slots 1 to 6 always read Sang,
                        ' but slots 7 to 12 read it only when onDay is True. Example for slot 7:
                        ' with onDay False, Daye comes from daye7 and Sang is left alone; with
                        ' onDay True, Sang comes from sang7 and Daye is left alone. So in slots 7
                        ' to 12 exactly one of the two is filled.
                        If onDay Then
                            .ndsR(7).Sang = SqlStr(Trim(dR!sang7 & ""), 0)
                        End If
                        .ndsR(7).Gb = SqlStr(Trim(dR!gb7 & ""), 0)
                        .ndsR(7).Susul = SqlStr(Trim(dR!susul7 & ""), 0)
                        .ndsR(7).Kwa = SqlStr(Trim(dR!kwa7 & ""), 0)
                        .ndsR(7).Day = SqlStr(Trim(dR!day7 & ""), 0)
                        .ndsR(7).Way = SqlStr(Trim(dR!way7 & ""), 0)
                        .ndsR(7).Kulka = SqlStr(Trim(dR!kulka7 & ""), 0)
                        ' This check matches the one in slots 1 to 6, so the onDay choice between
                        ' Sang and Daye in this slot depends only on the flag, not on the row's
                        ' contents.
                        If Not onDay Then
                            .ndsR(7).Daye = SqlStr(Trim(dR!daye7 & ""), 0)
                        End If
                        .ndsR(7).Ro = SqlStr(Trim(dR!ro7 & ""), 0)
                        .ndsR(7).disID = SqlStr(Trim(dR!disid7 & ""), 0)
                    Case 8
                        .ndsR(8).Code = Trim(dR!code8 & "")
                        .ndsR(8).Nm = SqlStr(Trim(dR!nm8 & ""), 0)
                        .ndsR(8).Tuk = SqlStr(Trim(dR!tuk8 & ""), 0)
                        If onDay Then
                            .ndsR(8).Sang = SqlStr(Trim(dR!sang8 & ""), 0)
                        End If
                        .ndsR(8).Gb = SqlStr(Trim(dR!gb8 & ""), 0)
                        .ndsR(8).Susul = SqlStr(Trim(dR!susul8 & ""), 0)
                        .ndsR(8).Kwa = SqlStr(Trim(dR!kwa8 & ""), 0)
                        .ndsR(8).Day = SqlStr(Trim(dR!day8 & ""), 0)
                        .ndsR(8).Way = SqlStr(Trim(dR!way8 & ""), 0)
                        .ndsR(8).Kulka = SqlStr(Trim(dR!kulka8 & ""), 0)
                        If Not onDay Then
                            .ndsR(8).Daye = SqlStr(Trim(dR!daye8 & ""), 0)
                        End If
                        .ndsR(8).Ro = SqlStr(Trim(dR!ro8 & ""), 0)
                        .ndsR(8).disID = SqlStr(Trim(dR!disid8 & ""), 0)
                    Case 9
                        .ndsR(9).Code = Trim(dR!code9 & "")
                        .ndsR(9).Nm = SqlStr(Trim(dR!nm9 & ""), 0)
                        .ndsR(9).Tuk = SqlStr(Trim(dR!tuk9 & ""), 0)
                        If onDay Then
                            .ndsR(9).Sang = SqlStr(Trim(dR!sang9 & ""), 0)
                        End If
                        .ndsR(9).Gb = SqlStr(Trim(dR!gb9 & ""), 0)
                        .ndsR(9).Susul = SqlStr(Trim(dR!susul9 & ""), 0)
                        .ndsR(9).Kwa = SqlStr(Trim(dR!kwa9 & ""), 0)
                        .ndsR(9).Day = SqlStr(Trim(dR!day9 & ""), 0)
                        .ndsR(9).Way = SqlStr(Trim(dR!way9 & ""), 0)
                        .ndsR(9).Kulka = SqlStr(Trim(dR!kulka9 & ""), 0)
                        If Not onDay Then
                            .ndsR(9).Daye = SqlStr(Trim(dR!daye9 & ""), 0)
                        End If
                        .ndsR(9).Ro = SqlStr(Trim(dR!ro9 & ""), 0)
                        .ndsR(9).disID = SqlStr(Trim(dR!disid9 & ""), 0)

                    ' Slots 10 to 12 repeat the pattern of slots 7 to 9: Sang only when onDay is
                    ' True, no tempText, and Daye only when onDay is False.
                    Case 10
                        .ndsR(10).Code = Trim(dR!code10 & "")
                        .ndsR(10).Nm = SqlStr(Trim(dR!nm10 & ""), 0)
                        .ndsR(10).Tuk = SqlStr(Trim(dR!tuk10 & ""), 0)
                        If onDay Then
                            .ndsR(10).Sang = SqlStr(Trim(dR!sang10 & ""), 0)
                        End If
                        .ndsR(10).Gb = SqlStr(Trim(dR!gb10 & ""), 0)
                        .ndsR(10).Susul = SqlStr(Trim(dR!susul10 & ""), 0)
                        .ndsR(10).Kwa = SqlStr(Trim(dR!kwa10 & ""), 0)
                        .ndsR(10).Day = SqlStr(Trim(dR!day10 & ""), 0)
                        .ndsR(10).Way = SqlStr(Trim(dR!way10 & ""), 0)
                        .ndsR(10).Kulka = SqlStr(Trim(dR!kulka10 & ""), 0)
                        If Not onDay Then
                            .ndsR(10).Daye = SqlStr(Trim(dR!daye10 & ""), 0)
                        End If
                        .ndsR(10).Ro = SqlStr(Trim(dR!ro10 & ""), 0)
                        .ndsR(10).disID = SqlStr(Trim(dR!disid10 & ""), 0)

                    Case 11
                        .ndsR(11).Code = Trim(dR!code11 & "")
                        .ndsR(11).Nm = SqlStr(Trim(dR!nm11 & ""), 0)
                        .ndsR(11).Tuk = SqlStr(Trim(dR!tuk11 & ""), 0)
                        If onDay Then
                            .ndsR(11).Sang = SqlStr(Trim(dR!sang11 & ""), 0)
                        End If
                        .ndsR(11).Gb = SqlStr(Trim(dR!gb11 & ""), 0)
                        .ndsR(11).Susul = SqlStr(Trim(dR!susul11 & ""), 0)
                        .ndsR(11).Kwa = SqlStr(Trim(dR!kwa11 & ""), 0)
                        .ndsR(11).Day = SqlStr(Trim(dR!day11 & ""), 0)
                        .ndsR(11).Way = SqlStr(Trim(dR!way11 & ""), 0)
                        .ndsR(11).Kulka = SqlStr(Trim(dR!kulka11 & ""), 0)
                        If Not onDay Then
                            .ndsR(11).Daye = SqlStr(Trim(dR!daye11 & ""), 0)
                        End If
                        .ndsR(11).Ro = SqlStr(Trim(dR!ro11 & ""), 0)
                        .ndsR(11).disID = SqlStr(Trim(dR!disid11 & ""), 0)
                    ' Slot 12 is the last. The loop bound and these Case labels must change
                    ' together, because a number with no Case is skipped silently. Any ndsR
                    ' entries above 12 are never filled by this method.
                    Case 12
                        .ndsR(12).Code = Trim(dR!code12 & "")
                        .ndsR(12).Nm = SqlStr(Trim(dR!nm12 & ""), 0)
                        .ndsR(12).Tuk = SqlStr(Trim(dR!tuk12 & ""), 0)
                        If onDay Then
                            .ndsR(12).Sang = SqlStr(Trim(dR!sang12 & ""), 0)
                        End If
                        .ndsR(12).Gb = SqlStr(Trim(dR!gb12 & ""), 0)
                        .ndsR(12).Susul = SqlStr(Trim(dR!susul12 & ""), 0)
                        .ndsR(12).Kwa = SqlStr(Trim(dR!kwa12 & ""), 0)
                        .ndsR(12).Day = SqlStr(Trim(dR!day12 & ""), 0)
                        .ndsR(12).Way = SqlStr(Trim(dR!way12 & ""), 0)
                        .ndsR(12).Kulka = SqlStr(Trim(dR!kulka12 & ""), 0)
                        If Not onDay Then
                            .ndsR(12).Daye = SqlStr(Trim(dR!daye12 & ""), 0)
                        End If
                        .ndsR(12).Ro = SqlStr(Trim(dR!ro12 & ""), 0)
                        .ndsR(12).disID = SqlStr(Trim(dR!disid12 & ""), 0)
                End Select
            Next
        End With
        ' Each call creates its own record with New, so records returned by separate calls do not
        ' share field values.
        Return readFromDr
    End Function


End Class
