' Translates a pair of integer selectors into a four-character code and, as side effects, fills in
' two caller-supplied text values. The single function checks Br3 first. When Br3 is 0, Br1 alone
' picks a row from a long table. For any other Br3 the branch is fixed by Br3, and Br1 only
' refines the second half of the code in a few branches. Each path sets both two-character halves
' and overwrites Gasan with 1 or 2; Yakgu is replaced with a default of 1, 3 or 8 only when
' Val(Yakgu) is below 1.
Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns Bunya1 followed by Bunya2. Every branch assigns both, each as a two-digit literal,
    ''' so the result is always four characters, such as "0310". Both ByRef arguments are written
    ''' back to the caller. Gasan is overwritten unconditionally, so its incoming value is never
    ''' used. Yakgu is replaced only when its numeric value is under 1: a Yakgu of "5" is kept,
    ''' while "0", "-2", "0.5" or text that does not start with a number is replaced.
    ''' </summary>
    Private Function nixHmCodeSeek(ByVal Br1 As Integer, ByVal Br3 As Integer, ByRef Yakgu As String, ByRef Gasan As String) As String
        Dim Bunya1 As String
        Dim Bunya2 As String
        ' Br3 takes priority and only the value 0 consults the Br1 table. For Br3 from 1 to 28,
        ' Br1 is ignored except in branches 1, 2, 5 and 18. Every other Br3 falls to the final
        ' Case Else.
        Select Case Br3
            Case 0
                ' Each Br1 row sets Bunya1, Bunya2, Gasan and the Yakgu default together. Several
                ' rows share a code, so a result cannot be mapped back to a single Br1. For
                ' example, 10 and 11 both give "0250", 12 and 14 give "0310", 13 and 15 give
                ' "0320", and 52, 53, 56 to 64 and 66 give the same "1570" as unlisted values.
                Select Case Br1
                    ' Worked example: Br1 = 2 with Yakgu "0" sets Bunya1 "01", Bunya2 "30", Gasan
                    ' "1" and Yakgu "1", and returns "0130". A Yakgu of "4" would be left as it
                    ' is.
                    Case 2
                        Bunya1 = "01"
                        Bunya2 = "30"
                        Gasan = 1
                        ' Val reads only the leading numeric part of the text, so "2abc" counts as
                        ' 2 and stays unchanged. Anything evaluating below 1 is overwritten with
                        ' the integer 1 converted to its text form.
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 3
                        Bunya1 = "01"
                        Bunya2 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 4
                        Bunya1 = "01"
                        Bunya2 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 5
                        Bunya1 = "02"
                        Bunya2 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 6
                        Bunya1 = "02"
                        Bunya2 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 7
                        Bunya1 = "02"
                        Bunya2 = "30"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 8
                        Bunya1 = "02"
                        Bunya2 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 9
                        Bunya1 = "02"
                        Bunya2 = "60"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 10
                        Bunya1 = "02"
                        Bunya2 = "50"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 11
                        Bunya1 = "02"
                        Bunya2 = "50"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Rows 12 to 22 use 3 as the Yakgu default instead of 1, as Br3 branches 3, 4
                    ' and 5 do. For example, Br1 = 19 with Yakgu "0" returns "0431" and sets Yakgu
                    ' to "3".
                    Case 12
                        Bunya1 = "03"
                        Bunya2 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 13
                        Bunya1 = "03"
                        Bunya2 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 14
                        Bunya1 = "03"
                        Bunya2 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 15
                        Bunya1 = "03"
                        Bunya2 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 16
                        Bunya1 = "04"
                        Bunya2 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 17
                        Bunya1 = "04"
                        Bunya2 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 18
                        Bunya1 = "04"
                        Bunya2 = "30"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 19
                        Bunya1 = "04"
                        Bunya2 = "31"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 20
                        Bunya1 = "04"
                        Bunya2 = "32"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 21
                        Bunya1 = "04"
                        Bunya2 = "50"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 22
                        Bunya1 = "04"
                        Bunya2 = "60"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    ' Most rows from 23 to 39 set Gasan to 2 and return the same codes as Br3
                    ' branches 6 to 17. For example, Br1 23 and Br3 6 both give "0511" with Gasan
                    ' "2".
                    Case 23
                        Bunya1 = "05"
                        Bunya2 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 24
                        Bunya1 = "06"
                        Bunya2 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 25
                        Bunya1 = "07"
                        Bunya2 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 26
                        Bunya1 = "08"
                        Bunya2 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 27
                        Bunya1 = "08"
                        Bunya2 = "21"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 28
                        Bunya1 = "08"
                        Bunya2 = "31"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 29
                        Bunya1 = "08"
                        Bunya2 = "41"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 30
                        Bunya1 = "09"
                        Bunya2 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 31
                        Bunya1 = "09"
                        Bunya2 = "23"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Br1 32 and 33 are grouped and give the same "1011". Rows 34, 36 and 37 keep
                    ' Bunya1 "10" but vary the second half.
                    Case 32, 33
                        Bunya1 = "10"
                        Bunya2 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 34
                        Bunya1 = "10"
                        Bunya2 = "12"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Row 35 differs from its neighbours: Gasan is 1 rather than 2 and the Yakgu
                    ' default is 8. So Br1 = 35 with Yakgu "0" returns "1010" and sets Yakgu to
                    ' "8".
                    Case 35
                        Bunya1 = "10"
                        Bunya2 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 8
                    Case 36
                        Bunya1 = "10"
                        Bunya2 = "20"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 37
                        Bunya1 = "10"
                        Bunya2 = "13"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 38
                        Bunya1 = "11"
                        Bunya2 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 39
                        Bunya1 = "12"
                        Bunya2 = "11"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Row 40 gives "0290", the same code that Br3 = 18 produces only when Br1 is
                    ' also 40.
                    Case 40
                        Bunya1 = "02"
                        Bunya2 = "90"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Gasan here depends on the path taken, not on the code. "1580" comes with
                    ' Gasan 1 from Br1 41 or 46 under Br3 0, but with Gasan 2 from Br3 19 or 22.
                    Case 41
                        Bunya1 = "15"
                        Bunya2 = "80"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 42
                        Bunya1 = "15"
                        Bunya2 = "20"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Br1 43, 44 and 45 share "0516", a code no Br3 branch produces.
                    Case 43, 44, 45
                        Bunya1 = "05"
                        Bunya2 = "16"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 46
                        Bunya1 = "15"
                        Bunya2 = "80"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 47
                        Bunya1 = "15"
                        Bunya2 = "60"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 48
                        Bunya1 = "15"
                        Bunya2 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 49
                        Bunya1 = "01"
                        Bunya2 = "32"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 50
                        Bunya1 = "15"
                        Bunya2 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 51
                        Bunya1 = "03"
                        Bunya2 = "22"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 3
                    Case 52
                        Bunya1 = "15"
                        Bunya2 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 53
                        Bunya1 = "15"
                        Bunya2 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Rows 54 and 55 both return "0840" and, like row 35 and the catch-all,
                    ' default Yakgu to 8.
                    Case 54
                        Bunya1 = "08"
                        Bunya2 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 8
                    Case 55
                        Bunya1 = "08"
                        Bunya2 = "40"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 8
                    ' Nine Br1 values, 56 to 64, collapse onto the same "1570" code with a Yakgu
                    ' default of 1.
                    Case 56, 57, 58, 59, 60, 61, 62, 63, 64
                        Bunya1 = "15"
                        Bunya2 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 65
                        Bunya1 = "12"
                        Bunya2 = "21"
                        Gasan = 2
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 66
                        Bunya1 = "15"
                        Bunya2 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    Case 67
                        Bunya1 = "14"
                        Bunya2 = "10"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 1
                    ' Any Br1 not listed returns "1570", including 0, 1, negatives and values
                    ' above 67. Unlike the rows that name "1570" explicitly, this arm defaults
                    ' Yakgu to 8. So Br1 = 99 with Yakgu "0" leaves Yakgu as "8", while Br1 = 50
                    ' would leave "1".
                    Case Else
                        Bunya1 = "15"
                        Bunya2 = "70"
                        Gasan = 1
                        If Val(Yakgu) < 1 Then Yakgu = 8
                End Select
            ' From here on, branches set Yakgu before Gasan. The order has no effect because
            ' neither assignment reads the other.
            Case 1
                Bunya1 = "01"
                ' Only the second half depends on Br1 here. Br1 41 or 46 gives "0170", Br1 49
                ' gives "0132", and any other unlisted value, such as 4, gives "0120".
                Select Case Br1
                    Case 2
                        Bunya2 = "30"
                    Case 3
                        Bunya2 = "40"
                    Case 41, 46
                        Bunya2 = "70"
                    Case 49
                        Bunya2 = "32"
                    Case Else
                        Bunya2 = "20"
                End Select
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Br1 values 5 to 11 repeat the second halves of the matching Br3 0 rows. Any other
            ' Br1 produces "0299", a code the Br3 0 table never returns.
            Case 2
                Bunya1 = "02"
                Select Case Br1
                    Case 5
                        Bunya2 = "10"
                    Case 6
                        Bunya2 = "20"
                    Case 7
                        Bunya2 = "30"
                    Case 8
                        Bunya2 = "40"
                    Case 9
                        Bunya2 = "60"
                    Case 10
                        Bunya2 = "50"
                    Case 11
                        Bunya2 = "50"
                    Case Else
                        Bunya2 = "99"
                End Select
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Branches 3 and 4 ignore Br1 entirely and match Br3 0 rows 12 and 13, including the
            ' Yakgu default of 3.
            Case 3
                Bunya1 = "03"
                Bunya2 = "10"
                If Val(Yakgu) < 1 Then Yakgu = 3
                Gasan = 1
            Case 4
                Bunya1 = "03"
                Bunya2 = "20"
                If Val(Yakgu) < 1 Then Yakgu = 3
                Gasan = 1
            ' For Br1 16 to 22 this repeats the Br3 0 rows. Any other Br1 falls back to "0450",
            ' the same result as Br1 21. So Br3 = 5 with Br1 = 2 returns "0450" rather than
            ' "0130".
            Case 5
                Bunya1 = "04"
                Select Case Br1
                    Case 16
                        Bunya2 = "10"
                    Case 17
                        Bunya2 = "20"
                    Case 18
                        Bunya2 = "30"
                    Case 19
                        Bunya2 = "31"
                    Case 20
                        Bunya2 = "32"
                    Case 21
                        Bunya2 = "50"
                    Case 22
                        Bunya2 = "60"
                    Case Else
                        Bunya2 = "50"
                End Select
                If Val(Yakgu) < 1 Then Yakgu = 3
                Gasan = 1
            ' Branches 6 to 17 take no input from Br1; each gives Gasan 2 with a Yakgu default of
            ' 1.
            Case 6
                Bunya1 = "05"
                Bunya2 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 7
                Bunya1 = "06"
                Bunya2 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 8
                Bunya1 = "07"
                Bunya2 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 9
                Bunya1 = "08"
                Bunya2 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 10
                Bunya1 = "08"
                Bunya2 = "21"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 11
                Bunya1 = "08"
                Bunya2 = "31"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 12
                Bunya1 = "08"
                Bunya2 = "41"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 13
                Bunya1 = "09"
                Bunya2 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 14
                Bunya1 = "09"
                Bunya2 = "23"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 15
                Bunya1 = "10"
                Bunya2 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 16
                Bunya1 = "11"
                Bunya2 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 17
                Bunya1 = "12"
                Bunya2 = "11"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            ' Br1 40 selects "0290"; every other Br1 gives "0291".
            Case 18
                Bunya1 = "02"
                Select Case Br1
                    Case 40
                        Bunya2 = "90"
                    Case Else
                        Bunya2 = "91"
                End Select
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Branches 19 and 22 both return "1580" with Gasan 2. Branches 25 and 26 both return
            ' "1540".
            Case 19
                Bunya1 = "15"
                Bunya2 = "80"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 20
                Bunya1 = "15"
                Bunya2 = "20"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Branch 21 returns "0213" and branch 27 returns "0930", codes the Br3 0 table never
            ' produces.
            Case 21
                Bunya1 = "02"
                Bunya2 = "13"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 22
                Bunya1 = "15"
                Bunya2 = "80"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 2
            Case 23
                Bunya1 = "15"
                Bunya2 = "60"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 24
                Bunya1 = "15"
                Bunya2 = "70"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 25
                Bunya1 = "15"
                Bunya2 = "40"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 26
                Bunya1 = "15"
                Bunya2 = "40"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 27
                Bunya1 = "09"
                Bunya2 = "30"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            Case 28
                Bunya1 = "15"
                Bunya2 = "70"
                If Val(Yakgu) < 1 Then Yakgu = 1
                Gasan = 1
            ' Br3 values outside 0 to 28, including negatives, land here. They give the same
            ' output as the Br1 catch-all: "1570", Gasan 1 and a Yakgu default of 8. Branches 24
            ' and 28 also return "1570", but with a default of 1.
            Case Else
                Bunya1 = "15"
                Bunya2 = "70"
                If Val(Yakgu) < 1 Then Yakgu = 8
                Gasan = 1
        End Select
        ' String concatenation keeps any leading zero: "01" + "30" gives "0130" as text rather
        ' than a number.
        nixHmCodeSeek = Bunya1 + Bunya2
    End Function

End Class
