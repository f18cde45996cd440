Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb
Imports pelnodexFileGdbAccess
Imports DevComponents.DotNetBar

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Copies the thirty numbered item slots of one slip row into an array, where item N of the row
    ''' lands at index N. Every slot is read whether or not it holds an item, so the result always
    ''' has thirty filled entries. Callers tell empty slots apart by their blank Code and Nm, not by
    ''' how many entries there are.
    ''' </summary>
    Private Function nixSlipSubReadFromDr(ByVal dR As DataRow) As nixSlipSubRecord()
        Dim nr As Integer
        ' The upper bound 30 gives 31 elements, 0 through 30. Index 0 is never assigned here, so
        ' readers must walk 1 to 30. To support more items, this bound, the loop limit and the
        ' Select Case must all grow together.
        Dim nixSlipSubreCar(30) As nixSlipSubRecord
        Dim nixSlipSubreoneCar As nixSlipSubRecord
        ' A single record variable is created once and reused for all thirty items. Initialize at
        ' the top of each pass resets it before the next slot is read.
        nixSlipSubreoneCar = New nixSlipSubRecord

        nr = 1
        ' The loop counter is both the array index and the numeric suffix of the column names, so
        ' "code1" goes to index 1 and "code30" to index 30.
        Do While nr <= 30
            ' Every case below sets the same eight fields. Any other field of the record keeps
            ' whatever Initialize leaves in it.
            Call nixSlipSubreoneCar.Initialize()
            ' There is no Case Else. A value of nr outside 1 to 30 would store the freshly
            ' initialised record unchanged. Each case differs only in the suffix, and the DataRow
            ' indexer throws ArgumentException if a named column is missing from the row's table.
            ' A typo in any one suffix therefore fails only when that slot is read.
            Select Case nr
                Case 1
                    ' Concatenating "" turns a DBNull or Nothing cell into an empty string before
                    ' Trim. Blank slots then come back as "" instead of raising a cast error.
                    ' Surrounding spaces are dropped, so " A01 " is stored as "A01". Code, Nm, Yb
                    ' and Sw_a are all read this way in every case.
                    nixSlipSubreoneCar.Code = Trim(dR("code1") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm1") & "")
                    ' Val reads only the leading numeric part of the text and skips embedded
                    ' spaces. For example, "2.5 mg" gives 2.5, "1 5" gives 15, and text with no
                    ' leading digits gives 0. Val always uses a period as the decimal separator,
                    ' whatever the machine culture.
                    nixSlipSubreoneCar.Dos = Val(dR("dos1"))
                    ' Day, Sw and Bun are assigned straight from the cell, with no Trim, Val or ""
                    ' concatenation. How a value converts, and what happens when the cell is
                    ' DBNull, depends on the declared types of these record fields and of the
                    ' columns. Any change to either must be checked against all thirty cases.
                    nixSlipSubreoneCar.Day = dR("day1")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb1") & "")
                    nixSlipSubreoneCar.Sw = dR("sw1")
                    nixSlipSubreoneCar.Bun = dR("bun1")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a1") & "")
                Case 2
                    nixSlipSubreoneCar.Code = Trim(dR("code2") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm2") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos2"))
                    nixSlipSubreoneCar.Day = dR("day2")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb2") & "")
                    nixSlipSubreoneCar.Sw = dR("sw2")
                    nixSlipSubreoneCar.Bun = dR("bun2")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a2") & "")
                Case 3
                    nixSlipSubreoneCar.Code = Trim(dR("code3") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm3") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos3"))
                    nixSlipSubreoneCar.Day = dR("day3")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb3") & "")
                    nixSlipSubreoneCar.Sw = dR("sw3")
                    nixSlipSubreoneCar.Bun = dR("bun3")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a3") & "")
                Case 4
                    nixSlipSubreoneCar.Code = Trim(dR("code4") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm4") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos4"))
                    nixSlipSubreoneCar.Day = dR("day4")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb4") & "")
                    nixSlipSubreoneCar.Sw = dR("sw4")
                    nixSlipSubreoneCar.Bun = dR("bun4")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a4") & "")
                Case 5
                    nixSlipSubreoneCar.Code = Trim(dR("code5") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm5") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos5"))
                    nixSlipSubreoneCar.Day = dR("day5")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb5") & "")
                    nixSlipSubreoneCar.Sw = dR("sw5")
                    nixSlipSubreoneCar.Bun = dR("bun5")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a5") & "")
                Case 6
                    nixSlipSubreoneCar.Code = Trim(dR("code6") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm6") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos6"))
                    nixSlipSubreoneCar.Day = dR("day6")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb6") & "")
                    nixSlipSubreoneCar.Sw = dR("sw6")
                    nixSlipSubreoneCar.Bun = dR("bun6")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a6") & "")
                Case 7
                    nixSlipSubreoneCar.Code = Trim(dR("code7") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm7") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos7"))
                    nixSlipSubreoneCar.Day = dR("day7")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb7") & "")
                    nixSlipSubreoneCar.Sw = dR("sw7")
                    nixSlipSubreoneCar.Bun = dR("bun7")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a7") & "")
                Case 8
                    nixSlipSubreoneCar.Code = Trim(dR("code8") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm8") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos8"))
                    nixSlipSubreoneCar.Day = dR("day8")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb8") & "")
                    nixSlipSubreoneCar.Sw = dR("sw8")
                    nixSlipSubreoneCar.Bun = dR("bun8")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a8") & "")
                Case 9
                    nixSlipSubreoneCar.Code = Trim(dR("code9") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm9") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos9"))
                    nixSlipSubreoneCar.Day = dR("day9")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb9") & "")
                    nixSlipSubreoneCar.Sw = dR("sw9")
                    nixSlipSubreoneCar.Bun = dR("bun9")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a9") & "")
                Case 10
                    nixSlipSubreoneCar.Code = Trim(dR("code10") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm10") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos10"))
                    nixSlipSubreoneCar.Day = dR("day10")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb10") & "")
                    nixSlipSubreoneCar.Sw = dR("sw10")
                    nixSlipSubreoneCar.Bun = dR("bun10")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a10") & "")
                Case 11
                    nixSlipSubreoneCar.Code = Trim(dR("code11") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm11") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos11"))
                    nixSlipSubreoneCar.Day = dR("day11")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb11") & "")
                    nixSlipSubreoneCar.Sw = dR("sw11")
                    nixSlipSubreoneCar.Bun = dR("bun11")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a11") & "")
                Case 12
                    nixSlipSubreoneCar.Code = Trim(dR("code12") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm12") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos12"))
                    nixSlipSubreoneCar.Day = dR("day12")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb12") & "")
                    nixSlipSubreoneCar.Sw = dR("sw12")
                    nixSlipSubreoneCar.Bun = dR("bun12")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a12") & "")
                Case 13
                    nixSlipSubreoneCar.Code = Trim(dR("code13") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm13") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos13"))
                    nixSlipSubreoneCar.Day = dR("day13")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb13") & "")
                    nixSlipSubreoneCar.Sw = dR("sw13")
                    nixSlipSubreoneCar.Bun = dR("bun13")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a13") & "")
                Case 14
                    nixSlipSubreoneCar.Code = Trim(dR("code14") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm14") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos14"))
                    nixSlipSubreoneCar.Day = dR("day14")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb14") & "")
                    nixSlipSubreoneCar.Sw = dR("sw14")
                    nixSlipSubreoneCar.Bun = dR("bun14")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a14") & "")
                Case 15
                    nixSlipSubreoneCar.Code = Trim(dR("code15") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm15") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos15"))
                    nixSlipSubreoneCar.Day = dR("day15")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb15") & "")
                    nixSlipSubreoneCar.Sw = dR("sw15")
                    nixSlipSubreoneCar.Bun = dR("bun15")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a15") & "")
                Case 16
                    nixSlipSubreoneCar.Code = Trim(dR("code16") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm16") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos16"))
                    nixSlipSubreoneCar.Day = dR("day16")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb16") & "")
                    nixSlipSubreoneCar.Sw = dR("sw16")
                    nixSlipSubreoneCar.Bun = dR("bun16")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a16") & "")
                Case 17
                    nixSlipSubreoneCar.Code = Trim(dR("code17") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm17") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos17"))
                    nixSlipSubreoneCar.Day = dR("day17")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb17") & "")
                    nixSlipSubreoneCar.Sw = dR("sw17")
                    nixSlipSubreoneCar.Bun = dR("bun17")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a17") & "")
                Case 18
                    nixSlipSubreoneCar.Code = Trim(dR("code18") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm18") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos18"))
                    nixSlipSubreoneCar.Day = dR("day18")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb18") & "")
                    nixSlipSubreoneCar.Sw = dR("sw18")
                    nixSlipSubreoneCar.Bun = dR("bun18")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a18") & "")
                Case 19
                    nixSlipSubreoneCar.Code = Trim(dR("code19") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm19") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos19"))
                    nixSlipSubreoneCar.Day = dR("day19")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb19") & "")
                    nixSlipSubreoneCar.Sw = dR("sw19")
                    nixSlipSubreoneCar.Bun = dR("bun19")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a19") & "")
                Case 20
                    nixSlipSubreoneCar.Code = Trim(dR("code20") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm20") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos20"))
                    nixSlipSubreoneCar.Day = dR("day20")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb20") & "")
                    nixSlipSubreoneCar.Sw = dR("sw20")
                    nixSlipSubreoneCar.Bun = dR("bun20")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a20") & "")
                Case 21
                    nixSlipSubreoneCar.Code = Trim(dR("code21") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm21") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos21"))
                    nixSlipSubreoneCar.Day = dR("day21")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb21") & "")
                    nixSlipSubreoneCar.Sw = dR("sw21")
                    nixSlipSubreoneCar.Bun = dR("bun21")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a21") & "")
                Case 22
                    nixSlipSubreoneCar.Code = Trim(dR("code22") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm22") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos22"))
                    nixSlipSubreoneCar.Day = dR("day22")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb22") & "")
                    nixSlipSubreoneCar.Sw = dR("sw22")
                    nixSlipSubreoneCar.Bun = dR("bun22")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a22") & "")
                Case 23
                    nixSlipSubreoneCar.Code = Trim(dR("code23") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm23") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos23"))
                    nixSlipSubreoneCar.Day = dR("day23")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb23") & "")
                    nixSlipSubreoneCar.Sw = dR("sw23")
                    nixSlipSubreoneCar.Bun = dR("bun23")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a23") & "")
                Case 24
                    nixSlipSubreoneCar.Code = Trim(dR("code24") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm24") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos24"))
                    nixSlipSubreoneCar.Day = dR("day24")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb24") & "")
                    nixSlipSubreoneCar.Sw = dR("sw24")
                    nixSlipSubreoneCar.Bun = dR("bun24")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a24") & "")
                Case 25
                    nixSlipSubreoneCar.Code = Trim(dR("code25") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm25") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos25"))
                    nixSlipSubreoneCar.Day = dR("day25")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb25") & "")
                    nixSlipSubreoneCar.Sw = dR("sw25")
                    nixSlipSubreoneCar.Bun = dR("bun25")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a25") & "")
                Case 26
                    nixSlipSubreoneCar.Code = Trim(dR("code26") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm26") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos26"))
                    nixSlipSubreoneCar.Day = dR("day26")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb26") & "")
                    nixSlipSubreoneCar.Sw = dR("sw26")
                    nixSlipSubreoneCar.Bun = dR("bun26")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a26") & "")
                Case 27
                    nixSlipSubreoneCar.Code = Trim(dR("code27") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm27") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos27"))
                    nixSlipSubreoneCar.Day = dR("day27")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb27") & "")
                    nixSlipSubreoneCar.Sw = dR("sw27")
                    nixSlipSubreoneCar.Bun = dR("bun27")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a27") & "")
                Case 28
                    nixSlipSubreoneCar.Code = Trim(dR("code28") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm28") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos28"))
                    nixSlipSubreoneCar.Day = dR("day28")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb28") & "")
                    nixSlipSubreoneCar.Sw = dR("sw28")
                    nixSlipSubreoneCar.Bun = dR("bun28")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a28") & "")
                Case 29
                    nixSlipSubreoneCar.Code = Trim(dR("code29") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm29") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos29"))
                    nixSlipSubreoneCar.Day = dR("day29")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb29") & "")
                    nixSlipSubreoneCar.Sw = dR("sw29")
                    nixSlipSubreoneCar.Bun = dR("bun29")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a29") & "")
                Case 30
                    nixSlipSubreoneCar.Code = Trim(dR("code30") & "")
                    nixSlipSubreoneCar.Nm = Trim(dR("nm30") & "")
                    nixSlipSubreoneCar.Dos = Val(dR("dos30"))
                    nixSlipSubreoneCar.Day = dR("day30")
                    nixSlipSubreoneCar.Yb = Trim(dR("yb30") & "")
                    nixSlipSubreoneCar.Sw = dR("sw30")
                    nixSlipSubreoneCar.Bun = dR("bun30")
                    nixSlipSubreoneCar.Sw_a = Trim(dR("sw_a30") & "")

            End Select
            ' The item is stored at the index equal to its suffix, so the array order matches the
            ' column numbering of the row. The counter is advanced only after the store.
            nixSlipSubreCar(nr) = nixSlipSubreoneCar
            nr = nr + 1
        Loop
        ' Assigning to the function name sets the return value. The whole array is returned,
        ' including the unused slot 0.
        nixSlipSubReadFromDr = nixSlipSubreCar


    End Function

End Class
