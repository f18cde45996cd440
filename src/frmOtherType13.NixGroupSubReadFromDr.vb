' Turns one wide data row holding thirty numbered groups of columns into an array of thirty
' records, one record for each column suffix. The single function loops over the slot numbers,
' resets a working record, copies into it the seven columns whose names end in that number, and
' stores it at the same index in the result. Text columns are trimmed and tolerate database nulls.
' Numeric columns are converted strictly, so one null or unconvertible number in any slot aborts
' the whole read. Slot n of the row lands at index n of the returned array, and index 0 is left
' untouched.
Imports pelnodexCalculateStructure.Calculate
Imports pelnodexCalculateStructure.CalculateStructureRecord
Imports pelnodexModCommon.CommonConstants
Imports pelnodexModCommon.CommonConvert
Imports pelnodexModCommon.CommonDateFunction
Imports pelnodexModCommon.CommonFunction
Imports pelnodexModCommon.CommonSetFunction
Imports pelnodexModCommon.CommonVariable
Imports pelnodexModCommon.Database
Imports pelnodexModCommon.DataSelect
Imports pelnodexModCommon.DateEdit
Imports pelnodexModCommon.ModTypeTable
Imports pelnodexModCommon.NumberEdit
Imports pelnodexModCommon.ScreenFunction
Imports pelnodexModCommon.StringEdit
Imports pelnodexModComRecord.DeclareRecord
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports System.Data.OleDb
Imports pelnodexVarSetup.VarCommon
Imports FarPoint.Win.Spread.CellType
Imports System.Diagnostics.Debug
Imports pelnodexModCommon
Imports pelnodexVarSetup
Imports MySql.Data.MySqlClient

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "Read Data From Record"

    ''' <summary>
    ''' Expects the row to carry every column from Code1 through bun30. A missing column name makes
    ''' the DataRow indexer throw ArgumentException. Nothing here catches exceptions, so a
    ''' half-built array never reaches the caller. Passing Nothing for dR fails with
    ''' NullReferenceException on the first column access.
    ''' </summary>
    Private Function nixGroupSubReadFromDr(ByVal dR As DataRow) As nixGroupSubRecord()
        ' In Visual Basic the 30 is the upper index, so this allocates 31 elements numbered 0 to
        ' 30. The loop below starts at 1, so element 0 keeps its default value and the returned
        ' array's Length is 31, not 30.
        Dim rtData(30) As nixGroupSubRecord
        ' One working record is declared outside the loop and reused for all thirty slots. The
        ' Initialize call at the top of each pass is what resets it between slots.
        Dim rData As nixGroupSubRecord = Nothing
        ' The loop range matches the column suffixes 1 to 30 exactly. Adding slots means raising
        ' this bound and the array bound above, and adding a matching Case branch, all together.
        For CntX As Integer = 1 To 30
            ' Resets the working record before each slot is filled. Every Case below assigns the
            ' same seven fields, so whatever Initialize gives those fields is overwritten. Only
            ' members not assigned below keep their initialized values.
            rData.Initialize()

            ' Each branch is identical apart from the number in the column names, so slot n reads
            ' CodeN, nmN, DosN, DayN, ybN, swN and bunN. The loop counter only selects which set
            ' of names to use.
            Select Case CntX
                Case 1
                    ' Appending an empty string before Trim turns a DBNull into "" instead of
                    ' throwing. A null code therefore yields an empty string, and a stored "  A12
                    ' " becomes "A12".
                    rData.Code = Trim(dR("Code1") & "")
                    ' Nm uses the same null-tolerant trimming as Code, so an empty or null name
                    ' column gives an empty string rather than an error.
                    rData.Nm = Trim(dR("nm1") & "")
                    ' CDbl has no null guard, so a DBNull here throws InvalidCastException. Every
                    ' Dos column, including those for unused slots, must therefore hold a value
                    ' that converts to Double.
                    rData.Dos = CDbl(dR("Dos1"))
                    ' CInt rounds a fractional value to the nearest even integer, so 2.5 becomes 2
                    ' and 3.5 becomes 4. A value beyond the Integer range throws
                    ' OverflowException, and a DBNull throws just as it does for Dos.
                    rData.Day = CInt(dR("Day1"))
                    ' Yb is trimmed text with the same null handling as Code and Nm.
                    rData.Yb = Trim(dR("yb1") & "")
                    ' Sw and Bun use the same strict integer conversion as Day, so a null in
                    ' either column also aborts the read.
                    rData.Sw = CInt(dR("sw1"))
                    rData.Bun = CInt(dR("bun1"))
                ' From here on, each branch repeats the slot 1 pattern with a new suffix. A change
                ' to how one field is read has to be made in all thirty branches to keep the slots
                ' consistent.
                Case 2
                    rData.Code = Trim(dR("Code2") & "")
                    rData.Nm = Trim(dR("nm2") & "")
                    rData.Dos = CDbl(dR("Dos2"))
                    rData.Day = CInt(dR("Day2"))
                    rData.Yb = Trim(dR("yb2") & "")
                    rData.Sw = CInt(dR("sw2"))
                    rData.Bun = CInt(dR("bun2"))
                Case 3
                    rData.Code = Trim(dR("Code3") & "")
                    rData.Nm = Trim(dR("nm3") & "")
                    rData.Dos = CDbl(dR("Dos3"))
                    rData.Day = CInt(dR("Day3"))
                    rData.Yb = Trim(dR("yb3") & "")
                    rData.Sw = CInt(dR("sw3"))
                    rData.Bun = CInt(dR("bun3"))
                Case 4
                    rData.Code = Trim(dR("Code4") & "")
                    rData.Nm = Trim(dR("nm4") & "")
                    rData.Dos = CDbl(dR("Dos4"))
                    rData.Day = CInt(dR("Day4"))
                    rData.Yb = Trim(dR("yb4") & "")
                    rData.Sw = CInt(dR("sw4"))
                    rData.Bun = CInt(dR("bun4"))
                Case 5
                    rData.Code = Trim(dR("Code5") & "")
                    rData.Nm = Trim(dR("nm5") & "")
                    rData.Dos = CDbl(dR("Dos5"))
                    rData.Day = CInt(dR("Day5"))
                    rData.Yb = Trim(dR("yb5") & "")
                    rData.Sw = CInt(dR("sw5"))
                    rData.Bun = CInt(dR("bun5"))
                Case 6
                    rData.Code = Trim(dR("Code6") & "")
                    rData.Nm = Trim(dR("nm6") & "")
                    rData.Dos = CDbl(dR("Dos6"))
                    rData.Day = CInt(dR("Day6"))
                    rData.Yb = Trim(dR("yb6") & "")
                    rData.Sw = CInt(dR("sw6"))
                    rData.Bun = CInt(dR("bun6"))
                Case 7
                    rData.Code = Trim(dR("Code7") & "")
                    rData.Nm = Trim(dR("nm7") & "")
                    rData.Dos = CDbl(dR("Dos7"))
                    rData.Day = CInt(dR("Day7"))
                    rData.Yb = Trim(dR("yb7") & "")
                    rData.Sw = CInt(dR("sw7"))
                    rData.Bun = CInt(dR("bun7"))
                Case 8
                    rData.Code = Trim(dR("Code8") & "")
                    rData.Nm = Trim(dR("nm8") & "")
                    rData.Dos = CDbl(dR("Dos8"))
                    rData.Day = CInt(dR("Day8"))
                    rData.Yb = Trim(dR("yb8") & "")
                    rData.Sw = CInt(dR("sw8"))
                    rData.Bun = CInt(dR("bun8"))
                Case 9
                    rData.Code = Trim(dR("Code9") & "")
                    rData.Nm = Trim(dR("nm9") & "")
                    rData.Dos = CDbl(dR("Dos9"))
                    rData.Day = CInt(dR("Day9"))
                    rData.Yb = Trim(dR("yb9") & "")
                    rData.Sw = CInt(dR("sw9"))
                    rData.Bun = CInt(dR("bun9"))
                Case 10
                    rData.Code = Trim(dR("Code10") & "")
                    rData.Nm = Trim(dR("nm10") & "")
                    rData.Dos = CDbl(dR("Dos10"))
                    rData.Day = CInt(dR("Day10"))
                    rData.Yb = Trim(dR("yb10") & "")
                    rData.Sw = CInt(dR("sw10"))
                    rData.Bun = CInt(dR("bun10"))
                Case 11
                    rData.Code = Trim(dR("Code11") & "")
                    rData.Nm = Trim(dR("nm11") & "")
                    rData.Dos = CDbl(dR("Dos11"))
                    rData.Day = CInt(dR("Day11"))
                    rData.Yb = Trim(dR("yb11") & "")
                    rData.Sw = CInt(dR("sw11"))
                    rData.Bun = CInt(dR("bun11"))
                Case 12
                    rData.Code = Trim(dR("Code12") & "")
                    rData.Nm = Trim(dR("nm12") & "")
                    rData.Dos = CDbl(dR("Dos12"))
                    rData.Day = CInt(dR("Day12"))
                    rData.Yb = Trim(dR("yb12") & "")
                    rData.Sw = CInt(dR("sw12"))
                    rData.Bun = CInt(dR("bun12"))
                Case 13
                    rData.Code = Trim(dR("Code13") & "")
                    rData.Nm = Trim(dR("nm13") & "")
                    rData.Dos = CDbl(dR("Dos13"))
                    rData.Day = CInt(dR("Day13"))
                    rData.Yb = Trim(dR("yb13") & "")
                    rData.Sw = CInt(dR("sw13"))
                    rData.Bun = CInt(dR("bun13"))
                Case 14
                    rData.Code = Trim(dR("Code14") & "")
                    rData.Nm = Trim(dR("nm14") & "")
                    rData.Dos = CDbl(dR("Dos14"))
                    rData.Day = CInt(dR("Day14"))
                    rData.Yb = Trim(dR("yb14") & "")
                    rData.Sw = CInt(dR("sw14"))
                    rData.Bun = CInt(dR("bun14"))
                Case 15
                    rData.Code = Trim(dR("Code15") & "")
                    rData.Nm = Trim(dR("nm15") & "")
                    rData.Dos = CDbl(dR("Dos15"))
                    rData.Day = CInt(dR("Day15"))
                    rData.Yb = Trim(dR("yb15") & "")
                    rData.Sw = CInt(dR("sw15"))
                    rData.Bun = CInt(dR("bun15"))
                Case 16
                    rData.Code = Trim(dR("Code16") & "")
                    rData.Nm = Trim(dR("nm16") & "")
                    rData.Dos = CDbl(dR("Dos16"))
                    rData.Day = CInt(dR("Day16"))
                    rData.Yb = Trim(dR("yb16") & "")
                    rData.Sw = CInt(dR("sw16"))
                    rData.Bun = CInt(dR("bun16"))
                Case 17
                    rData.Code = Trim(dR("Code17") & "")
                    rData.Nm = Trim(dR("nm17") & "")
                    rData.Dos = CDbl(dR("Dos17"))
                    rData.Day = CInt(dR("Day17"))
                    rData.Yb = Trim(dR("yb17") & "")
                    rData.Sw = CInt(dR("sw17"))
                    rData.Bun = CInt(dR("bun17"))
                Case 18
                    rData.Code = Trim(dR("Code18") & "")
                    rData.Nm = Trim(dR("nm18") & "")
                    rData.Dos = CDbl(dR("Dos18"))
                    rData.Day = CInt(dR("Day18"))
                    rData.Yb = Trim(dR("yb18") & "")
                    rData.Sw = CInt(dR("sw18"))
                    rData.Bun = CInt(dR("bun18"))
                Case 19
                    rData.Code = Trim(dR("Code19") & "")
                    rData.Nm = Trim(dR("nm19") & "")
                    rData.Dos = CDbl(dR("Dos19"))
                    rData.Day = CInt(dR("Day19"))
                    rData.Yb = Trim(dR("yb19") & "")
                    rData.Sw = CInt(dR("sw19"))
                    rData.Bun = CInt(dR("bun19"))
                Case 20
                    rData.Code = Trim(dR("Code20") & "")
                    rData.Nm = Trim(dR("nm20") & "")
                    rData.Dos = CDbl(dR("Dos20"))
                    rData.Day = CInt(dR("Day20"))
                    rData.Yb = Trim(dR("yb20") & "")
                    rData.Sw = CInt(dR("sw20"))
                    rData.Bun = CInt(dR("bun20"))
                Case 21
                    rData.Code = Trim(dR("Code21") & "")
                    rData.Nm = Trim(dR("nm21") & "")
                    rData.Dos = CDbl(dR("Dos21"))
                    rData.Day = CInt(dR("Day21"))
                    rData.Yb = Trim(dR("yb21") & "")
                    rData.Sw = CInt(dR("sw21"))
                    rData.Bun = CInt(dR("bun21"))
                Case 22
                    rData.Code = Trim(dR("Code22") & "")
                    rData.Nm = Trim(dR("nm22") & "")
                    rData.Dos = CDbl(dR("Dos22"))
                    rData.Day = CInt(dR("Day22"))
                    rData.Yb = Trim(dR("yb22") & "")
                    rData.Sw = CInt(dR("sw22"))
                    rData.Bun = CInt(dR("bun22"))
                Case 23
                    rData.Code = Trim(dR("Code23") & "")
                    rData.Nm = Trim(dR("nm23") & "")
                    rData.Dos = CDbl(dR("Dos23"))
                    rData.Day = CInt(dR("Day23"))
                    rData.Yb = Trim(dR("yb23") & "")
                    rData.Sw = CInt(dR("sw23"))
                    rData.Bun = CInt(dR("bun23"))
                Case 24
                    rData.Code = Trim(dR("Code24") & "")
                    rData.Nm = Trim(dR("nm24") & "")
                    rData.Dos = CDbl(dR("Dos24"))
                    rData.Day = CInt(dR("Day24"))
                    rData.Yb = Trim(dR("yb24") & "")
                    rData.Sw = CInt(dR("sw24"))
                    rData.Bun = CInt(dR("bun24"))
                Case 25
                    rData.Code = Trim(dR("Code25") & "")
                    rData.Nm = Trim(dR("nm25") & "")
                    rData.Dos = CDbl(dR("Dos25"))
                    rData.Day = CInt(dR("Day25"))
                    rData.Yb = Trim(dR("yb25") & "")
                    rData.Sw = CInt(dR("sw25"))
                    rData.Bun = CInt(dR("bun25"))
                Case 26
                    rData.Code = Trim(dR("Code26") & "")
                    rData.Nm = Trim(dR("nm26") & "")
                    rData.Dos = CDbl(dR("Dos26"))
                    rData.Day = CInt(dR("Day26"))
                    rData.Yb = Trim(dR("yb26") & "")
                    rData.Sw = CInt(dR("sw26"))
                    rData.Bun = CInt(dR("bun26"))
                Case 27
                    rData.Code = Trim(dR("Code27") & "")
                    rData.Nm = Trim(dR("nm27") & "")
                    rData.Dos = CDbl(dR("Dos27"))
                    rData.Day = CInt(dR("Day27"))
                    rData.Yb = Trim(dR("yb27") & "")
                    rData.Sw = CInt(dR("sw27"))
                    rData.Bun = CInt(dR("bun27"))
                Case 28
                    rData.Code = Trim(dR("Code28") & "")
                    rData.Nm = Trim(dR("nm28") & "")
                    rData.Dos = CDbl(dR("Dos28"))
                    rData.Day = CInt(dR("Day28"))
                    rData.Yb = Trim(dR("yb28") & "")
                    rData.Sw = CInt(dR("sw28"))
                    rData.Bun = CInt(dR("bun28"))
                Case 29
                    rData.Code = Trim(dR("Code29") & "")
                    rData.Nm = Trim(dR("nm29") & "")
                    rData.Dos = CDbl(dR("Dos29"))
                    rData.Day = CInt(dR("Day29"))
                    rData.Yb = Trim(dR("yb29") & "")
                    rData.Sw = CInt(dR("sw29"))
                    rData.Bun = CInt(dR("bun29"))
                ' This is the last branch, and there is no Case Else. If the loop were extended
                ' past 30 without a matching branch, the extra index would receive the record
                ' exactly as Initialize left it.
                Case 30
                    rData.Code = Trim(dR("Code30") & "")
                    rData.Nm = Trim(dR("nm30") & "")
                    rData.Dos = CDbl(dR("Dos30"))
                    rData.Day = CInt(dR("Day30"))
                    rData.Yb = Trim(dR("yb30") & "")
                    rData.Sw = CInt(dR("sw30"))
                    ' bun30 is the final column this function reads. A row whose table ends before
                    ' it fails here, after the first 29 slots have already been converted.
                    rData.Bun = CInt(dR("bun30"))
            End Select
            ' Stores the working record at the index equal to its column suffix. So rtData(1)
            ' comes from the columns ending in 1, and rtData(30) from those ending in 30.
            rtData(CntX) = rData
        Next CntX

        ' The array is returned only after all thirty slots have converted. The first failing
        ' conversion throws out of the function, so the caller gets either a fully filled array or
        ' an exception.
        Return rtData
    End Function
#End Region


End Class
