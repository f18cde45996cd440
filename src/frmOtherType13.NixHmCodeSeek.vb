' Translates two integer selectors into a four-character code made of a two-character group prefix
' and a two-character suffix. It also rewrites two caller-owned values passed by reference. When
' Br3 is 0, Br1 alone picks the entry from a long table. Otherwise Br3 picks the group, and for a
' few groups Br1 narrows the suffix. Every path sets Gasan to 1 or 2 and replaces Yakgu with a
' default of 1, 3 or 8 only when it doesn't parse to at least 1. Callers should read both ByRef
' arguments after the call, along with the returned code.
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Gasan and Yakgu are Strings, but the branches assign integers to them, so they arrive back
    ''' as text such as "1" or "3". Example: Br3 = 0, Br1 = 19, Yakgu = "0" returns "0431", with
    ''' Yakgu set to "3" and Gasan to "1". Example: Br3 = 9, Yakgu = "2" returns "0811", keeps Yakgu
    ''' as "2" and sets Gasan to "2".
    ''' </summary>
    Private Function nixHmCodeSeek(Br1 As Integer, Br3 As Integer, ByRef Yakgu As String, ByRef Gasan As String) As String
        ' Prefix of the result; every branch below assigns it before the concatenation at the end.
        Dim HmCode1 As String
        ' Suffix of the result; every branch assigns exactly one two-character value, so the
        ' returned code is always four characters long.
        Dim HmCode3 As String
        Dim HmCode As String

        ' Br3 = 0 means Br1 is the only key; any other Br3 value chooses the group directly, and
        ' Br1 is consulted only inside groups 1, 2, 5 and 18.
        Select Case Br3
            ' Table keyed by Br1 alone. Several Br1 values share one code, such as 10 and 11 for
            ' "0250", or 56 through 64 for "1570", so the mapping can't be inverted back to Br1.
            Case 0
                Select Case Br1
                    Case 2
                        HmCode1 = "01" : HmCode3 = "30"
                        Gasan = 1
                        ' Val reads the leading numeric part of the text, so non-numeric text,
                        ' zero, negatives and fractions such as "0.5" all count as below 1 and get
                        ' the default; values of 1 or more are left exactly as the caller passed
                        ' them.
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 3
                        HmCode1 = "01" : HmCode3 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 4
                        HmCode1 = "01" : HmCode3 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 5
                        HmCode1 = "02" : HmCode3 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 6
                        HmCode1 = "02" : HmCode3 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 7
                        HmCode1 = "02" : HmCode3 = "30"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 8
                        HmCode1 = "02" : HmCode3 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 9
                        HmCode1 = "02" : HmCode3 = "60"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 10
                        HmCode1 = "02" : HmCode3 = "50"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 11
                        HmCode1 = "02" : HmCode3 = "50"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 12
                        ' Prefix "03" entries, and the "04" entries that follow, default Yakgu to
                        ' 3 instead of 1; the Br3 = 3, 4 and 5 groups below keep the same default
                        ' of 3.
                        HmCode1 = "03" : HmCode3 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 13
                        HmCode1 = "03" : HmCode3 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 14
                        HmCode1 = "03" : HmCode3 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 15
                        HmCode1 = "03" : HmCode3 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 16
                        HmCode1 = "04" : HmCode3 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 17
                        HmCode1 = "04" : HmCode3 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 18
                        HmCode1 = "04" : HmCode3 = "30"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 19
                        HmCode1 = "04" : HmCode3 = "31"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 20
                        HmCode1 = "04" : HmCode3 = "32"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 21
                        HmCode1 = "04" : HmCode3 = "50"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 22
                        HmCode1 = "04" : HmCode3 = "60"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 23
                        HmCode1 = "05" : HmCode3 = "11"
                        ' Prefixes "05" through "12" with suffixes ending in 1 or 3 set Gasan to
                        ' 2; the other entries in this table set it to 1.
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 24
                        HmCode1 = "06" : HmCode3 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 25
                        HmCode1 = "07" : HmCode3 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 26
                        HmCode1 = "08" : HmCode3 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 27
                        HmCode1 = "08" : HmCode3 = "21"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 28
                        HmCode1 = "08" : HmCode3 = "31"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 29
                        HmCode1 = "08" : HmCode3 = "41"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 30
                        HmCode1 = "09" : HmCode3 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 31
                        HmCode1 = "09" : HmCode3 = "23"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Br1 32 and 33 both yield "1011".
                    Case 32, 33
                        HmCode1 = "10" : HmCode3 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 34
                        HmCode1 = "10" : HmCode3 = "12"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 35
                        ' This entry shares prefix "10" with its neighbours but takes Gasan 1 and
                        ' a Yakgu default of 8, unlike the Gasan 2 and default 1 used around it.
                        HmCode1 = "10" : HmCode3 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 8
                    Case 36
                        HmCode1 = "10" : HmCode3 = "20"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 37
                        HmCode1 = "10" : HmCode3 = "13"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 38
                        HmCode1 = "11" : HmCode3 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 39
                        HmCode1 = "12" : HmCode3 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 40
                        HmCode1 = "02" : HmCode3 = "90"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 41
                        HmCode1 = "15" : HmCode3 = "80"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 42
                        HmCode1 = "15" : HmCode3 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Three Br1 values collapse onto "0516", which is reachable only through this
                    ' table; no Br3 group produces it.
                    Case 43, 44, 45
                        HmCode1 = "05" : HmCode3 = "16"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 46
                        HmCode1 = "15" : HmCode3 = "80"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 47
                        HmCode1 = "15" : HmCode3 = "60"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 48
                        HmCode1 = "15" : HmCode3 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 49
                        HmCode1 = "01" : HmCode3 = "32"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 50
                        HmCode1 = "15" : HmCode3 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 51
                        HmCode1 = "03" : HmCode3 = "22"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 52
                        HmCode1 = "15" : HmCode3 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 53
                        HmCode1 = "15" : HmCode3 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 54
                        ' Br1 54 and 55 both give "0840" with a Yakgu default of 8. The Br3 = 12
                        ' group uses the same prefix but yields "0841".
                        HmCode1 = "08" : HmCode3 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 8
                    Case 55
                        HmCode1 = "08" : HmCode3 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 8
                    Case 56 To 64
                        HmCode1 = "15" : HmCode3 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 65
                        HmCode1 = "12" : HmCode3 = "21"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 66
                        HmCode1 = "15" : HmCode3 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 67
                        HmCode1 = "14" : HmCode3 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Any Br1 not listed, including 0, 1 and values above 67, falls back to "1570"
                    ' with Gasan 1 and a Yakgu default of 8. Explicit entries such as 50 or 56 to
                    ' 64 give the same code but default Yakgu to 1.
                    Case Else
                        HmCode1 = "15" : HmCode3 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 8
                End Select
            ' From here on, the value of Br3 decides the group; the Yakgu and Gasan defaults are
            ' set after the suffix choice but are the same for the whole group.
            Case 1
                HmCode1 = "01"
                Select Case Br1
                    Case 2
                        HmCode3 = "30"
                    Case 3
                        HmCode3 = "40"
                    ' Within this group, Br1 41 or 46 gives "0170", whereas the Br3 = 0 table maps
                    ' those same Br1 values to "1580".
                    Case 41, 46
                        HmCode3 = "70"
                    Case 49
                        HmCode3 = "32"
                    ' Any other Br1 gives "0120", matching the Br3 = 0 entry for Br1 4.
                    Case Else
                        HmCode3 = "20"
                End Select
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 2
                ' Suffixes match the Br3 = 0 table for Br1 5 through 11, so Br3 = 2 with Br1 = 7
                ' and Br3 = 0 with Br1 = 7 both return "0230".
                HmCode1 = "02"
                Select Case Br1
                    Case 5
                        HmCode3 = "10"
                    Case 6
                        HmCode3 = "20"
                    Case 7
                        HmCode3 = "30"
                    Case 8
                        HmCode3 = "40"
                    Case 9
                        HmCode3 = "60"
                    Case 10
                        HmCode3 = "50"
                    Case 11
                        HmCode3 = "50"
                    Case Else
                        ' Unmatched Br1 gives "0299", a code the Br3 = 0 table never produces.
                        HmCode3 = "99"
                End Select
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Groups 3 and 4 ignore Br1 entirely and return fixed codes "0310" and "0320".
            Case 3
                HmCode1 = "03"
                HmCode3 = "10"
                If Val(Yakgu) < 1 Then Yakgu = 3
                Gasan = 1
            Case 4
                HmCode1 = "03"
                HmCode3 = "20"
                If Val(Yakgu) < 1 Then Yakgu = 3
                Gasan = 1
            Case 5
                HmCode1 = "04"
                ' Same suffixes as the Br3 = 0 entries for Br1 16 through 22; any other Br1 falls
                ' back to "0450", the same code as Br1 21.
                Select Case Br1
                    Case 16
                        HmCode3 = "10"
                    Case 17
                        HmCode3 = "20"
                    Case 18
                        HmCode3 = "30"
                    Case 19
                        HmCode3 = "31"
                    Case 20
                        HmCode3 = "32"
                    Case 21
                        HmCode3 = "50"
                    Case 22
                        HmCode3 = "60"
                    Case Else
                        HmCode3 = "50"
                End Select
                If Val(Yakgu) < 1 Then Yakgu = 3
                Gasan = 1
            ' Groups 6 through 17 ignore Br1 and map one-to-one onto the "05" to "12" prefixes
            ' with suffixes ending in 1 or 3, all with Gasan 2 and a Yakgu default of 1.
            Case 6
                HmCode1 = "05"
                HmCode3 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 7
                HmCode1 = "06"
                HmCode3 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 8
                HmCode1 = "07"
                HmCode3 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 9
                HmCode1 = "08"
                HmCode3 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 10
                HmCode1 = "08"
                HmCode3 = "21"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 11
                HmCode1 = "08"
                HmCode3 = "31"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 12
                HmCode1 = "08"
                HmCode3 = "41"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 13
                HmCode1 = "09"
                HmCode3 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 14
                HmCode1 = "09"
                HmCode3 = "23"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 15
                HmCode1 = "10"
                HmCode3 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 16
                HmCode1 = "11"
                HmCode3 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 17
                HmCode1 = "12"
                HmCode3 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            ' Br1 40 gives "0290", as it does in the Br3 = 0 table; any other Br1 gives "0291",
            ' which only this group produces.
            Case 18
                HmCode1 = "02"
                Select Case Br1
                    Case 40
                        HmCode3 = "90"
                    Case Else
                        HmCode3 = "91"
                End Select
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Groups 19 and 22 return "1580" with Gasan 2, while the Br3 = 0 table returns the
            ' same code for Br1 41 and 46 with Gasan 1. The same code can therefore carry a
            ' different Gasan depending on which selector was used.
            Case 19
                HmCode1 = "15" : HmCode3 = "80"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 20
                HmCode1 = "15" : HmCode3 = "20"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 21
                ' "0213" comes only from this group; no Br1 value in the Br3 = 0 table reaches it.
                HmCode1 = "02" : HmCode3 = "13"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 22
                HmCode1 = "15" : HmCode3 = "80"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 23
                HmCode1 = "15" : HmCode3 = "60"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 24
                HmCode1 = "15" : HmCode3 = "70"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Groups 25 and 26 both return "1540", so the result can't tell them apart.
            Case 25
                HmCode1 = "15" : HmCode3 = "40"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 26
                HmCode1 = "15" : HmCode3 = "40"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 27
                ' "0930" comes only from this group.
                HmCode1 = "09" : HmCode3 = "30"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 28
                HmCode1 = "15" : HmCode3 = "70"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Any Br3 outside 0 to 28, including negatives, gives "1570" with a Yakgu default of
            ' 8. Groups 24 and 28 return the same code but default Yakgu to 1.
            Case Else
                HmCode1 = "15" : HmCode3 = "70"
                If Val(Yakgu) < 1 Then Yakgu = 8
                Gasan = 1
        End Select
        ' Prefix first, then suffix; for example, "08" and "41" give "0841".
        HmCode = HmCode1 & HmCode3
        Return HmCode
    End Function
End Class
