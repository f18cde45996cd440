' Unpacks one data row that stores thirty numbered groups of columns into an array of
' nixSlipSubRecord values, one element per group. A loop counts the group number from 1 to 30, and
' a Select Case maps each number to that group's eight column names, from code1 through sw_a1 up
' to code30 through sw_a30. The text columns are trimmed and have nulls turned into empty text,
' the dos columns are parsed with Val, and the rest are assigned as stored. The filled entries sit
' at indexes 1 to 30 of the returned array, and index 0 is never written.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb
Imports pelnodexFileGdbAccess
Imports DevComponents.DotNetBar

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds the whole thirty-slot result from the single row dR in one pass, with no database
    ''' access of its own. Group n always lands in Ret(n), so group 3 is found in Ret(3). Every one
    ''' of the 240 suffixed columns must exist in dR's table, because the DataRow indexer throws
    ''' ArgumentException for an unknown column name, and the function has no error handling to stop
    ''' that exception.
    ''' </summary>
    Private Function nixSlipSubReadFromDr(ByVal dR As DataRow) As nixSlipSubRecord()
        Dim nr As Integer
        ' Declared with upper bound 30, so the array has 31 elements, 0 through 30; the loop fills
        ' only 1 to 30, which keeps the array index equal to the column suffix.
        Dim Ret(30) As nixSlipSubRecord
        Dim R As nixSlipSubRecord
        ' R is created once, before the loop, and each pass refills it and stores it into the next
        ' slot of Ret.
        R = New nixSlipSubRecord

        ' Counting starts at 1 because the column suffixes start at 1; no code0 column is read.
        nr = 1
        ' The loop runs exactly thirty times, for nr equal to 1 through 30, matching the thirty
        ' Case branches below, so no value of nr falls through the Select Case.
        Do While nr <= 30
            ' R.Initialize runs at the start of every pass, before any of that group's columns are
            ' read.
            Call R.Initialize()
            ' The thirty branches differ only in the numeric suffix of the column names, so Case
            ' 12 reads code12, nm12, dos12, day12, yb12, sw12, bun12 and sw_a12. Adding a
            ' thirty-first group would need a new Case, a larger Ret bound and a higher loop
            ' limit, all kept in step.
            Select Case nr
                Case 1
                    ' Appending an empty string before Trim turns a DBNull column into empty text,
                    ' so a stored value of "  A12 " becomes "A12" and a null becomes "".
                    R.Code = Trim(dR("code1") & "")
                    R.Nm = Trim(dR("nm1") & "")
                    ' Val reads only the leading numeric part of text, so "2.5" gives 2.5, "3x"
                    ' gives 3, and text with no leading number gives 0.
                    R.Dos = Val(dR("dos1"))
                    ' Day is assigned with neither the empty-string append nor Val, so its column
                    ' value must convert directly to the type of R.Day.
                    R.Day = dR("day1")
                    R.Yb = Trim(dR("yb1") & "")
                    ' Sw and Bun are also taken straight from their columns, unlike Code, Nm, Yb
                    ' and Sw_a, which go through Trim.
                    R.Sw = dR("sw1")
                    R.Bun = dR("bun1")
                    ' Sw_a gets the same trim and null-to-empty handling as Code and Nm.
                    R.Sw_a = Trim(dR("sw_a1") & "")
                Case 2
                    R.Code = Trim(dR("code2") & "")
                    R.Nm = Trim(dR("nm2") & "")
                    R.Dos = Val(dR("dos2"))
                    R.Day = dR("day2")
                    R.Yb = Trim(dR("yb2") & "")
                    R.Sw = dR("sw2")
                    R.Bun = dR("bun2")
                    R.Sw_a = Trim(dR("sw_a2") & "")
                Case 3
                    R.Code = Trim(dR("code3") & "")
                    R.Nm = Trim(dR("nm3") & "")
                    R.Dos = Val(dR("dos3"))
                    R.Day = dR("day3")
                    R.Yb = Trim(dR("yb3") & "")
                    R.Sw = dR("sw3")
                    R.Bun = dR("bun3")
                    R.Sw_a = Trim(dR("sw_a3") & "")
                Case 4
                    R.Code = Trim(dR("code4") & "")
                    R.Nm = Trim(dR("nm4") & "")
                    R.Dos = Val(dR("dos4"))
                    R.Day = dR("day4")
                    R.Yb = Trim(dR("yb4") & "")
                    R.Sw = dR("sw4")
                    R.Bun = dR("bun4")
                    R.Sw_a = Trim(dR("sw_a4") & "")
                Case 5
                    R.Code = Trim(dR("code5") & "")
                    R.Nm = Trim(dR("nm5") & "")
                    R.Dos = Val(dR("dos5"))
                    R.Day = dR("day5")
                    R.Yb = Trim(dR("yb5") & "")
                    R.Sw = dR("sw5")
                    R.Bun = dR("bun5")
                    R.Sw_a = Trim(dR("sw_a5") & "")
                Case 6
                    R.Code = Trim(dR("code6") & "")
                    R.Nm = Trim(dR("nm6") & "")
                    R.Dos = Val(dR("dos6"))
                    R.Day = dR("day6")
                    R.Yb = Trim(dR("yb6") & "")
                    R.Sw = dR("sw6")
                    R.Bun = dR("bun6")
                    R.Sw_a = Trim(dR("sw_a6") & "")
                Case 7
                    R.Code = Trim(dR("code7") & "")
                    R.Nm = Trim(dR("nm7") & "")
                    R.Dos = Val(dR("dos7"))
                    R.Day = dR("day7")
                    R.Yb = Trim(dR("yb7") & "")
                    R.Sw = dR("sw7")
                    R.Bun = dR("bun7")
                    R.Sw_a = Trim(dR("sw_a7") & "")
                Case 8
                    R.Code = Trim(dR("code8") & "")
                    R.Nm = Trim(dR("nm8") & "")
                    R.Dos = Val(dR("dos8"))
                    R.Day = dR("day8")
                    R.Yb = Trim(dR("yb8") & "")
                    R.Sw = dR("sw8")
                    R.Bun = dR("bun8")
                    R.Sw_a = Trim(dR("sw_a8") & "")
                Case 9
                    R.Code = Trim(dR("code9") & "")
                    R.Nm = Trim(dR("nm9") & "")
                    R.Dos = Val(dR("dos9"))
                    R.Day = dR("day9")
                    R.Yb = Trim(dR("yb9") & "")
                    R.Sw = dR("sw9")
                    R.Bun = dR("bun9")
                    R.Sw_a = Trim(dR("sw_a9") & "")
                Case 10
                    R.Code = Trim(dR("code10") & "")
                    R.Nm = Trim(dR("nm10") & "")
                    R.Dos = Val(dR("dos10"))
                    R.Day = dR("day10")
                    R.Yb = Trim(dR("yb10") & "")
                    R.Sw = dR("sw10")
                    R.Bun = dR("bun10")
                    R.Sw_a = Trim(dR("sw_a10") & "")
                Case 11
                    R.Code = Trim(dR("code11") & "")
                    R.Nm = Trim(dR("nm11") & "")
                    R.Dos = Val(dR("dos11"))
                    R.Day = dR("day11")
                    R.Yb = Trim(dR("yb11") & "")
                    R.Sw = dR("sw11")
                    R.Bun = dR("bun11")
                    R.Sw_a = Trim(dR("sw_a11") & "")
                Case 12
                    R.Code = Trim(dR("code12") & "")
                    R.Nm = Trim(dR("nm12") & "")
                    R.Dos = Val(dR("dos12"))
                    R.Day = dR("day12")
                    R.Yb = Trim(dR("yb12") & "")
                    R.Sw = dR("sw12")
                    R.Bun = dR("bun12")
                    R.Sw_a = Trim(dR("sw_a12") & "")
                Case 13
                    R.Code = Trim(dR("code13") & "")
                    R.Nm = Trim(dR("nm13") & "")
                    R.Dos = Val(dR("dos13"))
                    R.Day = dR("day13")
                    R.Yb = Trim(dR("yb13") & "")
                    R.Sw = dR("sw13")
                    R.Bun = dR("bun13")
                    R.Sw_a = Trim(dR("sw_a13") & "")
                Case 14
                    R.Code = Trim(dR("code14") & "")
                    R.Nm = Trim(dR("nm14") & "")
                    R.Dos = Val(dR("dos14"))
                    R.Day = dR("day14")
                    R.Yb = Trim(dR("yb14") & "")
                    R.Sw = dR("sw14")
                    R.Bun = dR("bun14")
                    R.Sw_a = Trim(dR("sw_a14") & "")
                Case 15
                    R.Code = Trim(dR("code15") & "")
                    R.Nm = Trim(dR("nm15") & "")
                    R.Dos = Val(dR("dos15"))
                    R.Day = dR("day15")
                    R.Yb = Trim(dR("yb15") & "")
                    R.Sw = dR("sw15")
                    R.Bun = dR("bun15")
                    R.Sw_a = Trim(dR("sw_a15") & "")
                Case 16
                    R.Code = Trim(dR("code16") & "")
                    R.Nm = Trim(dR("nm16") & "")
                    R.Dos = Val(dR("dos16"))
                    R.Day = dR("day16")
                    R.Yb = Trim(dR("yb16") & "")
                    R.Sw = dR("sw16")
                    R.Bun = dR("bun16")
                    R.Sw_a = Trim(dR("sw_a16") & "")
                Case 17
                    R.Code = Trim(dR("code17") & "")
                    R.Nm = Trim(dR("nm17") & "")
                    R.Dos = Val(dR("dos17"))
                    R.Day = dR("day17")
                    R.Yb = Trim(dR("yb17") & "")
                    R.Sw = dR("sw17")
                    R.Bun = dR("bun17")
                    R.Sw_a = Trim(dR("sw_a17") & "")
                Case 18
                    R.Code = Trim(dR("code18") & "")
                    R.Nm = Trim(dR("nm18") & "")
                    R.Dos = Val(dR("dos18"))
                    R.Day = dR("day18")
                    R.Yb = Trim(dR("yb18") & "")
                    R.Sw = dR("sw18")
                    R.Bun = dR("bun18")
                    R.Sw_a = Trim(dR("sw_a18") & "")
                Case 19
                    R.Code = Trim(dR("code19") & "")
                    R.Nm = Trim(dR("nm19") & "")
                    R.Dos = Val(dR("dos19"))
                    R.Day = dR("day19")
                    R.Yb = Trim(dR("yb19") & "")
                    R.Sw = dR("sw19")
                    R.Bun = dR("bun19")
                    R.Sw_a = Trim(dR("sw_a19") & "")
                Case 20
                    R.Code = Trim(dR("code20") & "")
                    R.Nm = Trim(dR("nm20") & "")
                    R.Dos = Val(dR("dos20"))
                    R.Day = dR("day20")
                    R.Yb = Trim(dR("yb20") & "")
                    R.Sw = dR("sw20")
                    R.Bun = dR("bun20")
                    R.Sw_a = Trim(dR("sw_a20") & "")
                Case 21
                    R.Code = Trim(dR("code21") & "")
                    R.Nm = Trim(dR("nm21") & "")
                    R.Dos = Val(dR("dos21"))
                    R.Day = dR("day21")
                    R.Yb = Trim(dR("yb21") & "")
                    R.Sw = dR("sw21")
                    R.Bun = dR("bun21")
                    R.Sw_a = Trim(dR("sw_a21") & "")
                Case 22
                    R.Code = Trim(dR("code22") & "")
                    R.Nm = Trim(dR("nm22") & "")
                    R.Dos = Val(dR("dos22"))
                    R.Day = dR("day22")
                    R.Yb = Trim(dR("yb22") & "")
                    R.Sw = dR("sw22")
                    R.Bun = dR("bun22")
                    R.Sw_a = Trim(dR("sw_a22") & "")
                Case 23
                    R.Code = Trim(dR("code23") & "")
                    R.Nm = Trim(dR("nm23") & "")
                    R.Dos = Val(dR("dos23"))
                    R.Day = dR("day23")
                    R.Yb = Trim(dR("yb23") & "")
                    R.Sw = dR("sw23")
                    R.Bun = dR("bun23")
                    R.Sw_a = Trim(dR("sw_a23") & "")
                Case 24
                    R.Code = Trim(dR("code24") & "")
                    R.Nm = Trim(dR("nm24") & "")
                    R.Dos = Val(dR("dos24"))
                    R.Day = dR("day24")
                    R.Yb = Trim(dR("yb24") & "")
                    R.Sw = dR("sw24")
                    R.Bun = dR("bun24")
                    R.Sw_a = Trim(dR("sw_a24") & "")
                Case 25
                    R.Code = Trim(dR("code25") & "")
                    R.Nm = Trim(dR("nm25") & "")
                    R.Dos = Val(dR("dos25"))
                    R.Day = dR("day25")
                    R.Yb = Trim(dR("yb25") & "")
                    R.Sw = dR("sw25")
                    R.Bun = dR("bun25")
                    R.Sw_a = Trim(dR("sw_a25") & "")
                Case 26
                    R.Code = Trim(dR("code26") & "")
                    R.Nm = Trim(dR("nm26") & "")
                    R.Dos = Val(dR("dos26"))
                    R.Day = dR("day26")
                    R.Yb = Trim(dR("yb26") & "")
                    R.Sw = dR("sw26")
                    R.Bun = dR("bun26")
                    R.Sw_a = Trim(dR("sw_a26") & "")
                Case 27
                    R.Code = Trim(dR("code27") & "")
                    R.Nm = Trim(dR("nm27") & "")
                    R.Dos = Val(dR("dos27"))
                    R.Day = dR("day27")
                    R.Yb = Trim(dR("yb27") & "")
                    R.Sw = dR("sw27")
                    R.Bun = dR("bun27")
                    R.Sw_a = Trim(dR("sw_a27") & "")
                Case 28
                    R.Code = Trim(dR("code28") & "")
                    R.Nm = Trim(dR("nm28") & "")
                    R.Dos = Val(dR("dos28"))
                    R.Day = dR("day28")
                    R.Yb = Trim(dR("yb28") & "")
                    R.Sw = dR("sw28")
                    R.Bun = dR("bun28")
                    R.Sw_a = Trim(dR("sw_a28") & "")
                Case 29
                    R.Code = Trim(dR("code29") & "")
                    R.Nm = Trim(dR("nm29") & "")
                    R.Dos = Val(dR("dos29"))
                    R.Day = dR("day29")
                    R.Yb = Trim(dR("yb29") & "")
                    R.Sw = dR("sw29")
                    R.Bun = dR("bun29")
                    R.Sw_a = Trim(dR("sw_a29") & "")
                Case 30
                    R.Code = Trim(dR("code30") & "")
                    R.Nm = Trim(dR("nm30") & "")
                    R.Dos = Val(dR("dos30"))
                    R.Day = dR("day30")
                    R.Yb = Trim(dR("yb30") & "")
                    R.Sw = dR("sw30")
                    R.Bun = dR("bun30")
                    R.Sw_a = Trim(dR("sw_a30") & "")

            End Select
            ' The record is stored at the index equal to its group number, which keeps Ret(nr)
            ' aligned with the columns ending in nr.
            Ret(nr) = R
            ' When nr reaches 31 the Do While test fails and the loop ends, after slot 30 has been
            ' filled.
            nr = nr + 1
        Loop
        ' Returns the full 31-element array. Callers should read indexes 1 to 30, since index 0
        ' holds whatever default the array element type has.
        nixSlipSubReadFromDr = Ret


    End Function

End Class
