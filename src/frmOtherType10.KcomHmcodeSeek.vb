' Maps a category code, plus a unit string and a main code, to a four-character code string, and
' normalises two caller-owned values passed by reference along the way. The single function works
' as one lookup table: the trimmed category picks a branch, and some branches refine the result
' from the first characters of mainCD1, the leading digits of Unit, or the current Yakgu value.
' Every matched branch leaves Yakgu with a value that trims to "1", "2", "3", "4" or "8". Callers
' must read Yakgu and Gasan back after the call, since both may be rewritten; Gasan is only ever
' set to "2" and otherwise keeps whatever the caller passed.
Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "kcomHmcodeSeek"
    ''' <summary>
    ''' Yakgu and Gasan are ByRef, so assignments below are visible to the caller. An unmatched
    ''' category, for example "27", "33" or an empty string, falls through every Case, returns an
    ''' empty string and leaves both ByRef values untouched. Unit is read only by categories "10",
    ''' "17" and "18", and mainCD1 only by "14" and "15".
    ''' </summary>
    Private Function kcomHmcodeSeek(ByVal gubunCD As String, ByRef Yakgu As String, ByRef Gasan As String, ByVal Unit As String, ByVal mainCD1 As String) As String
        Dim tempHmcode As String = ""
        Dim Mdivide As String, mainCD As String

        ' Trim lets padded input such as " 01" match, but the comparison is against exact
        ' two-digit strings, so "1" does not match "01".
        Select Case Trim(gubunCD)
            Case "01"
                tempHmcode = "0110"
                ' Each branch repeats this guard: a Yakgu that trims to 1, 2, 3, 4 or 8 is kept
                ' exactly as passed, including any surrounding spaces, and anything else,
                ' including empty, is replaced by the branch's default. Defaults differ by
                ' category: 1 here, 3 for "05" to "13", and 8 for "19", "30", "31", "32", "34" and
                ' "35".
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        ' Yakgu is a String, so assigning the integer 1 stores the text "1"
                        ' through implicit conversion.
                        Yakgu = 1
                End Select
            Case "02"
                tempHmcode = "0120"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            Case "03"
                tempHmcode = "0130"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            Case "04"
                tempHmcode = "0140"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            Case "05"
                tempHmcode = "0310"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "06"
                tempHmcode = "0320"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "07"
                tempHmcode = "0442"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select

            Case "08"
                tempHmcode = "0410"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "09"
                tempHmcode = "0420"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "10"
                ' Unit's leading digits choose among four codes. Val reads the leading number and
                ' stops at the first non-numeric character, returning 0 when there is none. For
                ' example, Unit "1500mg" gives Val("1500") = 1500 and "0432"; "250ml" gives
                ' Val("250m") = 250 for this test, then Val("250") = 250 below and "0431".
                If Val(Microsoft.VisualBasic.Left(Unit, 4)) >= 1000 Then
                    tempHmcode = "0432"
                ElseIf Val(Microsoft.VisualBasic.Left(Unit, 3)) >= 100 And Val(Microsoft.VisualBasic.Left(Unit, 3)) <= 500 Then
                    tempHmcode = "0431"
                ElseIf Val(Microsoft.VisualBasic.Left(Unit, 3)) >= 0 And Val(Microsoft.VisualBasic.Left(Unit, 3)) < 100 Then
                    tempHmcode = "0430"
                Else
                    ' Reached for three-digit values 501 to 999 and for negative leading numbers
                    ' such as "-5".
                    tempHmcode = "0450"
                End If

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "11"
                tempHmcode = "0450"

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "12"
                tempHmcode = "0440"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "13"
                tempHmcode = "0460"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select

            Case "14"
                ' Only the first character of mainCD1 is checked, so "L123" takes the "0511" path
                ' with Gasan set to "2" and a default Yakgu of 1, while any other first character,
                ' or an empty string, takes "0510" with a default of 3.
                Mdivide = Microsoft.VisualBasic.Left(mainCD1, 1)
                If Mdivide = "L" Then
                    Gasan = "2"
                    tempHmcode = "0511"

                    Select Case Trim(Yakgu)
                        Case "1", "2", "3", "4", "8"
                        Case Else
                            Yakgu = 1
                    End Select
                Else
                    tempHmcode = "0510"
                    Select Case Trim(Yakgu)
                        Case "1", "2", "3", "4", "8"
                        Case Else
                            Yakgu = 3
                    End Select
                End If

            Case "15"
                ' Same pattern keyed on the first two characters: only a prefix of exactly "MM"
                ' selects "0611" and sets Gasan, so a one-character mainCD1 such as "M" cannot
                ' match.
                mainCD = Microsoft.VisualBasic.Left(mainCD1, 2)
                If mainCD = "MM" Then
                    Gasan = "2"
                    tempHmcode = "0611"

                    Select Case Trim(Yakgu)
                        Case "1", "2", "3", "4", "8"
                        Case Else
                            Yakgu = 1
                    End Select
                Else
                    tempHmcode = "0610"

                    Select Case Trim(Yakgu)
                        Case "1", "2", "3", "4", "8"
                        Case Else
                            Yakgu = 3
                    End Select
                End If

            Case "16"
                tempHmcode = "0710"

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select

                ' Category "16" sets Gasan to "2" whatever the inputs, after the Yakgu check,
                ' unlike categories where it depends on another value.
                Gasan = "2"
            Case "17"
                ' For "17" and "18", Yakgu is tested before Unit, so a Yakgu of "8" selects the
                ' first code even when Unit is blank. The inner guard here sees a Yakgu already
                ' trimming to "8" and leaves it as is.
                Select Case Trim(Yakgu)
                    Case "8"
                        tempHmcode = "0810"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        ' A non-blank Unit keeps the "0810" code; Yakgu values 1 to 4 pass through
                        ' unchanged and others, such as empty, become 8. Only a blank or
                        ' whitespace-only Unit reaches the Else, which sets Gasan and defaults
                        ' Yakgu to 1.
                        If Not Trim(Unit) = "" Then
                            tempHmcode = "0810"

                            Select Case Trim(Yakgu)
                                Case "1", "2", "3", "4", "8"
                                Case Else
                                    Yakgu = 8
                            End Select
                        Else
                            Gasan = "2"
                            tempHmcode = "0811"

                            Select Case Trim(Yakgu)
                                Case "1", "2", "3", "4", "8"
                                Case Else
                                    Yakgu = 1
                            End Select
                        End If
                End Select
            Case "18"
                ' Mirrors "17" with the "0820" and "0821" pair, using the same Yakgu-then-Unit
                ' order.
                Select Case Trim(Yakgu)
                    Case "8"
                        tempHmcode = "0820"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        If Not Trim(Unit) = "" Then
                            tempHmcode = "0820"

                            Select Case Trim(Yakgu)
                                Case "1", "2", "3", "4", "8"
                                Case Else
                                    Yakgu = 8
                            End Select
                        Else
                            Gasan = "2"
                            tempHmcode = "0821"

                            Select Case Trim(Yakgu)
                                Case "1", "2", "3", "4", "8"
                                Case Else
                                    Yakgu = 1
                            End Select
                        End If
                End Select
            ' Category "19" has no split on Yakgu or Unit; an invalid Yakgu defaults to 8.
            Case "19"
                tempHmcode = "0830"

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "20"
                ' Here, and in "23" to "26", only Yakgu decides: "8" gives the base code, while
                ' any other value, including a valid "1" to "4", gives the code ending in 1, sets
                ' Gasan to "2" and defaults an invalid Yakgu to 1.
                Select Case Trim(Yakgu)
                    Case "8"
                        tempHmcode = "0840"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        tempHmcode = "0841"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select

            Case "21"
                tempHmcode = "0911"

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
                ' As in "16", Gasan is set for "21" and "22" regardless of Yakgu.
                Gasan = "2"
            Case "22"
                tempHmcode = "0923"

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
                Gasan = "2"
            Case "23"
                Select Case Trim(Yakgu)
                    Case "8"
                        tempHmcode = "1010"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        tempHmcode = "1011"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select
            Case "24"
                Select Case Trim(Yakgu)
                    Case "8"
                        tempHmcode = "1020"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        tempHmcode = "1021"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select

            Case "25"
                Select Case Trim(Yakgu)
                    Case "8"
                        tempHmcode = "1110"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        tempHmcode = "1111"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select
            Case "26"
                Select Case Trim(Yakgu)
                    Case "8"
                        tempHmcode = "1210"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        tempHmcode = "1211"

                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select
            Case "28"
                tempHmcode = "0280"

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            Case "29"
                tempHmcode = "0290"

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            ' Categories from "30" onward default an invalid Yakgu to 8, except "36", which
            ' defaults to 1.
            Case "30"
                tempHmcode = "0470"

                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "31"
                tempHmcode = "1520"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "32"
                tempHmcode = "1540"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "34"
                tempHmcode = "0930"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "35"
                tempHmcode = "0210"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select

            Case "36"
                tempHmcode = "1570"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select

        End Select

        ' Assigning to the function name sets the return value: a four-character code from the
        ' matched branch, or an empty string when no Case matched.
        kcomHmcodeSeek = tempHmcode
    End Function

#End Region

End Class
