' Converts one wide DataRow into a nixDisRecord for the frmOtherType12 form. The row holds a few
' header columns plus twelve numbered column groups (code1 to code12, nm1 to nm12 and so on) that
' fill the record's ndsR slots 1 to 12. The onDay flag decides which columns of each group are
' read: when False, dayeN is read for every slot and sang7 to sang12 are skipped; when True, it is
' the reverse. Text values are made null-safe with & "" and trimmed, and every slot field but Code
' also goes through SqlStr with a 0 argument. The row must carry every column the chosen mode
' names, because the DataRow indexer throws on an unknown column name.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.ModComRecord
Imports GrapeCity.Spreadsheet
Imports DevComponents.DotNetBar
Partial Public Class frmOtherType12
    Inherits OfficeForm

    ''' <summary>
    ''' Returns a new nixDisRecord filled from dR, writing only to that new record. onDay defaults
    ''' to False, which reads dayeN for every slot and reads sang only for slots 1 to 6. Passing
    ''' True flips both choices. So a caller whose query lacks the daye columns must pass True, and
    ''' one lacking sang7 to sang12 must leave it False.
    ''' </summary>
    Private Function nixDisReadFromDr(ByVal dR As DataRow, Optional ByVal onDay As Boolean = False) As nixDisRecord
        ' The result is built by assigning to the function name, and there is no early exit or
        ' Try. An exception from a missing column or a failed conversion therefore propagates, and
        ' no partly filled record is returned.
        nixDisReadFromDr = New nixDisRecord
        With nixDisReadFromDr
            ' Initialize runs before any field is assigned. Each field the loop skips keeps
            ' whatever Initialize leaves in it: tempText for slots 7 to 12, Daye when onDay is
            ' True, and Sang for slots 7 to 12 when onDay is False.
            .Initialize()
            ' Appending "" turns a DBNull or Nothing column into an empty string before Trim, so a
            ' null text column yields "" instead of an exception; every text column below uses the
            ' same pattern.
            .Key = Trim(dR("key") & "")
            .Code = Trim(dR("code") & "")
            .Sw = Trim(dR("sw") & "")
            ' No, Tn1 and Tn2 take the raw column value with no & "" guard and no Trim. A null in
            ' these columns is passed straight to the properties, and what happens then depends on
            ' their declared types.
            .No = dR("no")
            .Tn1 = dR("tn1")
            .Tn2 = dR("tn2")
            .Tt1 = Trim(dR("tt1") & "")
            .Tt2 = Trim(dR("tt2") & "")
            .License = Trim(dR("license") & "")
            ' J runs from 1 to 12 and names both the ndsR slot and the numeric suffix of its
            ' column group, so slot 3 is read from code3, nm3, tuk3 and so on; no slot below 1 is
            ' written here.
            For J As Integer = 1 To 12
                ' Every Case has the same shape, so a change to how one field is read must be
                ' repeated in all twelve Cases. Slots 1 to 6 differ from slots 7 to 12 only in how
                ' tempText and Sang are read.
                Select Case J
                    Case 1
                        ' Code is trimmed but, unlike every other slot field, it is not passed
                        ' through SqlStr.
                        .ndsR(J).Code = Trim(dR("code1") & "")
                        ' The remaining slot fields go through SqlStr with a second argument of 0
                        ' after the null guard and Trim, so the stored value is whatever SqlStr
                        ' returns for that trimmed text.
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm1") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk1") & ""), 0)
                        .ndsR(J).Sang = SqlStr(Trim(dR("sang1") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb1") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul1") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa1") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day1") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way1") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka1") & ""), 0)
                        ' tempText is read only in slots 1 to 6; Cases 7 to 12 have no temptext
                        ' line, so the row needs temptext1 to temptext6 but never temptext7 to
                        ' temptext12.
                        .ndsR(J).tempText = SqlStr(Trim(dR("temptext1") & ""), 0)
                        ' Daye is read only when onDay is False, and this holds in every slot;
                        ' with onDay True the dayeN columns are never touched and may be absent
                        ' from the row.
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye1") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro1") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid1") & ""), 0)
                    Case 2
                        .ndsR(J).Code = Trim(dR("code2") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm2") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk2") & ""), 0)
                        .ndsR(J).Sang = SqlStr(Trim(dR("sang2") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb2") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul2") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa2") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day2") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way2") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka2") & ""), 0)
                        .ndsR(J).tempText = SqlStr(Trim(dR("temptext2") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye2") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro2") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid2") & ""), 0)
                    Case 3
                        .ndsR(J).Code = Trim(dR("code3") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm3") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk3") & ""), 0)
                        .ndsR(J).Sang = SqlStr(Trim(dR("sang3") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb3") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul3") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa3") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day3") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way3") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka3") & ""), 0)
                        .ndsR(J).tempText = SqlStr(Trim(dR("temptext3") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye3") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro3") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid3") & ""), 0)
                    Case 4
                        .ndsR(J).Code = Trim(dR("code4") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm4") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk4") & ""), 0)
                        .ndsR(J).Sang = SqlStr(Trim(dR("sang4") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb4") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul4") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa4") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day4") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way4") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka4") & ""), 0)
                        .ndsR(J).tempText = SqlStr(Trim(dR("temptext4") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye4") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro4") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid4") & ""), 0)
                    Case 5
                        .ndsR(J).Code = Trim(dR("code5") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm5") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk5") & ""), 0)
                        .ndsR(J).Sang = SqlStr(Trim(dR("sang5") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb5") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul5") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa5") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day5") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way5") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka5") & ""), 0)
                        .ndsR(J).tempText = SqlStr(Trim(dR("temptext5") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye5") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro5") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid5") & ""), 0)
                    Case 6
                        .ndsR(J).Code = Trim(dR("code6") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm6") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk6") & ""), 0)
                        .ndsR(J).Sang = SqlStr(Trim(dR("sang6") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb6") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul6") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa6") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day6") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way6") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka6") & ""), 0)
                        .ndsR(J).tempText = SqlStr(Trim(dR("temptext6") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye6") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro6") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid6") & ""), 0)
                    ' Slots 7 to 12 never read tempText, and they read Sang only when onDay is
                    ' True, whereas slots 1 to 6 always read it.
                    Case 7
                        .ndsR(J).Code = Trim(dR("code7") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm7") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk7") & ""), 0)
                        ' Worked example for J = 7: with onDay False, the Case reads code7, nm7,
                        ' tuk7, gb7, susul7, kwa7, day7, way7, kulka7, daye7, ro7 and disid7, and
                        ' leaves Sang as Initialize set it. With onDay True, it reads sang7 in
                        ' place of daye7.
                        If onDay Then .ndsR(J).Sang = SqlStr(Trim(dR("sang7") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb7") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul7") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa7") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day7") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way7") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka7") & ""), 0)
                        ' This test is the reverse of the Sang test above, so for slots 7 to 12
                        ' each call reads exactly one of sangN and dayeN.
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye7") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro7") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid7") & ""), 0)
                    Case 8
                        .ndsR(J).Code = Trim(dR("code8") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm8") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk8") & ""), 0)
                        If onDay Then .ndsR(J).Sang = SqlStr(Trim(dR("sang8") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb8") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul8") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa8") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day8") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way8") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka8") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye8") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro8") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid8") & ""), 0)
                    Case 9
                        .ndsR(J).Code = Trim(dR("code9") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm9") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk9") & ""), 0)
                        If onDay Then .ndsR(J).Sang = SqlStr(Trim(dR("sang9") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb9") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul9") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa9") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day9") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way9") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka9") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye9") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro9") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid9") & ""), 0)
                    Case 10
                        .ndsR(J).Code = Trim(dR("code10") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm10") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk10") & ""), 0)
                        If onDay Then .ndsR(J).Sang = SqlStr(Trim(dR("sang10") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb10") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul10") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa10") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day10") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way10") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka10") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye10") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro10") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid10") & ""), 0)
                    Case 11
                        .ndsR(J).Code = Trim(dR("code11") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm11") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk11") & ""), 0)
                        If onDay Then .ndsR(J).Sang = SqlStr(Trim(dR("sang11") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb11") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul11") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa11") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day11") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way11") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka11") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye11") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro11") & ""), 0)
                        .ndsR(J).disID = SqlStr(Trim(dR("disid11") & ""), 0)
                    ' This is the last group; after J = 12 the loop ends, and any columns numbered
                    ' above 12 are ignored.
                    Case 12
                        .ndsR(J).Code = Trim(dR("code12") & "")
                        .ndsR(J).Nm = SqlStr(Trim(dR("nm12") & ""), 0)
                        .ndsR(J).Tuk = SqlStr(Trim(dR("tuk12") & ""), 0)
                        If onDay Then .ndsR(J).Sang = SqlStr(Trim(dR("sang12") & ""), 0)
                        .ndsR(J).Gb = SqlStr(Trim(dR("gb12") & ""), 0)
                        .ndsR(J).Susul = SqlStr(Trim(dR("susul12") & ""), 0)
                        .ndsR(J).Kwa = SqlStr(Trim(dR("kwa12") & ""), 0)
                        .ndsR(J).Day = SqlStr(Trim(dR("day12") & ""), 0)
                        .ndsR(J).Way = SqlStr(Trim(dR("way12") & ""), 0)
                        .ndsR(J).Kulka = SqlStr(Trim(dR("kulka12") & ""), 0)
                        If Not onDay Then .ndsR(J).Daye = SqlStr(Trim(dR("daye12") & ""), 0)
                        .ndsR(J).Ro = SqlStr(Trim(dR("ro12") & ""), 0)
                        ' ro and disid are read in every slot and in both modes, so ro1 to ro12
                        ' and disid1 to disid12 must always be present in the row.
                        .ndsR(J).disID = SqlStr(Trim(dR("disid12") & ""), 0)
                End Select
            Next J
        End With
    End Function

End Class
