Imports System.Data.OleDb
Imports FarPoint.Win.Spread.CellType
Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm
#Region "코드관리관련 함수들"
    ''' <summary>
    ''' Maps gubunCD to a claim classification code and, through ByRef, rewrites Yakgu and Gasan for
    ''' the caller. An unlisted gubunCD, such as "27" or "33", returns "" and leaves both untouched.
    ''' gubunCD is only trimmed, never padded, so "1" does not match "01".
    ''' </summary>
    Private Function kcomHmcodeSeek(ByVal gubunCD As String, ByRef Yakgu As String, ByRef Gasan As String, ByVal Unit As String, ByVal mainCD1 As String) As String
        ' Every Case below assigns a non-empty four-character code on each of its paths, so
        ' returnValue stays "" only when gubunCD matches no Case. Unit is read only by categories
        ' "10", "17" and "18", and mainCD1 only by "14" and "15". Gasan is only ever written,
        ' never read, so its value on entry matters only to the caller.
        Dim returnValue As String = ""
        ' Trim runs once here, so " 05 " selects "05" and returns "0310". A Nothing gubunCD trims
        ' to "" and, like any unlisted value, falls through every Case.
        Select Case Trim(gubunCD)
            ' Categories "01" to "04" share one Yakgu rule with default 1 and differ only in the
            ' code they return, "0110" to "0140"; none of them changes Gasan.
            Case "01"
                returnValue = "0110"
                ' Every category repeats this test and varies only the default written in Case
                ' Else: 1 for "01" to "04", "16", "21", "22", "28", "29" and "36"; 3 for "05" to
                ' "13"; 8 for "19", "30" to "32", "34" and "35". In the branched categories, each
                ' branch that sets Gasan defaults Yakgu to 1.
                Select Case Trim(Yakgu)
                    ' Yakgu values "1", "2", "3", "4" and "8" are kept; anything else, including
                    ' blank, gets this category's default.
                    Case "1", "2", "3", "4", "8"
                    ' The empty Case above is what keeps a valid value; without it Case Else would
                    ' catch every Yakgu and overwrite it with the default.
                    Case Else
                        ' Yakgu is a String, so the integer default reaches the caller as "1". A
                        ' valid value is left exactly as passed, surrounding spaces included,
                        ' because only the comparison is trimmed.
                        Yakgu = 1
                End Select
            Case "02"
                returnValue = "0120"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            Case "03"
                returnValue = "0130"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            Case "04"
                returnValue = "0140"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            ' From "05" to "13" an invalid Yakgu defaults to 3, not 1, so a blank Yakgu in "05"
            ' leaves as "3" with the code "0310".
            Case "05"
                returnValue = "0310"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "06"
                returnValue = "0320"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            ' The codes do not follow gubunCD in order: "07" returns "0442" while "08" and "09"
            ' return "0410" and "0420", so the table cannot be replaced by arithmetic on gubunCD.
            Case "07"
                returnValue = "0442"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "08"
                returnValue = "0410"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "09"
                returnValue = "0420"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "10"
                ' Val reads only the leading number, so the prefix length decides the code:
                ' "1500ml" gives 1500 and "0432"; "250mg" gives 250 from "250" and "0431"; "50ml"
                ' gives 50 and "0430"; "600ml" or "800" match no range and fall to "0450". An
                ' empty or non-numeric Unit gives 0 and so "0430".
                If Val(Strings.Left(Unit, 4)) >= 1000 Then
                    returnValue = "0432"
                ElseIf Val(Strings.Left(Unit, 3)) >= 100 And Val(Strings.Left(Unit, 3)) <= 500 Then
                    returnValue = "0431"
                ElseIf Val(Strings.Left(Unit, 3)) >= 0 And Val(Strings.Left(Unit, 3)) < 100 Then
                    returnValue = "0430"
                Else
                    returnValue = "0450"
                End If
                ' The Yakgu default for "10" is 3 whichever of the four codes Unit chose.
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            ' "11" returns "0450", the same code "10" gives when Unit falls outside both ranges,
            ' so the returned code alone does not tell these two categories apart.
            Case "11"
                returnValue = "0450"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "12"
                returnValue = "0440"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            Case "13"
                returnValue = "0460"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 3
                End Select
            ' Here mainCD1 decides both the code and the Yakgu default. "L123" with a blank Yakgu
            ' gives "0511", Yakgu "1" and Gasan "2". "A123" with a blank Yakgu gives "0510", Yakgu
            ' "3" and Gasan unchanged.
            Case "14"
                ' The prefix test uses the untrimmed mainCD1, so a leading space sends an "L" code
                ' to "0510".
                Select Case Strings.Left(mainCD1, 1)
                    Case "L"
                        ' Gasan is only ever set to "2" and never cleared, so a value the caller
                        ' passed in survives every branch that does not set it.
                        Gasan = "2"
                        returnValue = "0511"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                    ' Case Else also takes an empty mainCD1, since Left then yields "".
                    Case Else
                        returnValue = "0510"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 3
                        End Select
                End Select



            Case "15"
                ' As in category "14", mainCD1 is not trimmed, so a leading space sends an "MM"
                ' code to "0610".
                Select Case Strings.Left(mainCD1, 2)
                    ' Both leading characters must be "MM"; "M1" or a one-character "M" falls to
                    ' Case Else and "0610".
                    Case "MM"
                        Gasan = "2"
                        returnValue = "0611"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                    ' This branch defaults an invalid Yakgu to 3 and leaves Gasan as the caller
                    ' passed it.
                    Case Else
                        returnValue = "0610"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 3
                        End Select
                End Select


            Case "16"
                returnValue = "0710"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
                ' Categories "16", "21" and "22" set Gasan whatever Yakgu holds.
                Gasan = "2"
            Case "17"
                ' Yakgu is tested before any default is applied, so an invalid value cannot reach
                ' this Case "8": it goes by Unit instead, ending as "8" with a non-blank Unit and
                ' as "1" with a blank one. A valid "1" to "4" with a non-blank Unit gets "0810"
                ' and keeps its value.
                Select Case Trim(Yakgu)
                    ' A Yakgu of "8", padded or not, chooses "0810" whatever Unit holds and leaves
                    ' Gasan alone.
                    Case "8"
                        returnValue = "0810"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        ' Only a blank Unit, after trimming, selects "0811" and sets Gasan.
                        If Not Trim(Unit) = "" Then
                            returnValue = "0810"
                            Select Case Trim(Yakgu)
                                Case "1", "2", "3", "4", "8"
                                Case Else
                                    Yakgu = 8
                            End Select
                        Else
                            ' A valid Yakgu such as "2" with a blank Unit also lands here, and the
                            ' result is "0811", Gasan "2" and Yakgu still "2".
                            Gasan = "2"
                            returnValue = "0811"
                            Select Case Trim(Yakgu)
                                Case "1", "2", "3", "4", "8"
                                Case Else
                                    Yakgu = 1
                            End Select
                        End If
                End Select
            ' "18" repeats the rule of "17". It returns "0820" for a Yakgu of "8" or a non-blank
            ' Unit, and "0821", with Gasan "2", for a blank Unit.
            Case "18"
                Select Case Trim(Yakgu)
                    Case "8"
                        returnValue = "0820"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        If Not Trim(Unit) = "" Then
                            returnValue = "0820"
                            Select Case Trim(Yakgu)
                                Case "1", "2", "3", "4", "8"
                                Case Else
                                    Yakgu = 8
                            End Select
                        Else
                            ' With Yakgu and Unit both blank the result is "0821", Gasan "2" and
                            ' Yakgu "1".
                            Gasan = "2"
                            returnValue = "0821"
                            Select Case Trim(Yakgu)
                                Case "1", "2", "3", "4", "8"
                                Case Else
                                    Yakgu = 1
                            End Select
                        End If
                End Select
            ' "19" is the only category among the "08" codes with no branch; an invalid Yakgu
            ' defaults to 8 and Gasan is left alone.
            Case "19"
                returnValue = "0830"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select


            Case "20"
                ' Any Yakgu other than "8", including a valid "1" to "4", takes "0841" and sets
                ' Gasan to "2"; categories "23" to "26" follow the same rule.
                Select Case Trim(Yakgu)
                    ' Traces: Yakgu "8" gives "0840" with Gasan unchanged. "3" gives "0841", Gasan
                    ' "2" and Yakgu kept as "3". A blank Yakgu gives "0841", Gasan "2" and Yakgu
                    ' "1".
                    Case "8"
                        returnValue = "0840"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        returnValue = "0841"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select
            Case "21"

                ' "21" and "22" differ from "16" only in the code they return, "0911" and "0923".
                returnValue = "0911"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
                ' Gasan is set after the Yakgu check, but the two steps touch separate variables,
                ' so their order does not change the outcome.
                Gasan = "2"
            Case "22"
                returnValue = "0923"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
                Gasan = "2"
            ' Unlike "17" and "18", categories "23" to "26" never read Unit, so only Yakgu picks
            ' between each pair of codes: "1010" or "1011" here, then "1020"/"1021", "1110"/"1111"
            ' and "1210"/"1211" below.
            Case "23"
                Select Case Trim(Yakgu)
                    Case "8"
                        returnValue = "1010"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        returnValue = "1011"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select

            Case "24"
                Select Case Trim(Yakgu)
                    Case "8"
                        returnValue = "1020"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        returnValue = "1021"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select
            Case "25"
                Select Case Trim(Yakgu)
                    Case "8"
                        returnValue = "1110"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        returnValue = "1111"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select
            Case "26"
                Select Case Trim(Yakgu)
                    Case "8"
                        returnValue = "1210"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 8
                        End Select
                    Case Else
                        Gasan = "2"
                        returnValue = "1211"
                        Select Case Trim(Yakgu)
                            Case "1", "2", "3", "4", "8"
                            Case Else
                                Yakgu = 1
                        End Select
                End Select
            ' "28" and "29" return "0280" and "0290", default an invalid Yakgu to 1 and leave
            ' Gasan untouched.
            Case "28"
                returnValue = "0280"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            Case "29"
                returnValue = "0290"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
            ' From "30" to "35" every listed category defaults an invalid Yakgu to 8 and never
            ' touches Gasan; "33" has no Case at all.
            Case "30"
                returnValue = "0470"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "31"
                returnValue = "1520"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "32"
                returnValue = "1540"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "34"
                returnValue = "0930"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            Case "35"
                returnValue = "0210"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 8
                End Select
            ' "36" is the last Case and returns to the default of 1. A larger gubunCD, such as
            ' "37", matches nothing and returns "".
            Case "36"
                returnValue = "1570"
                Select Case Trim(Yakgu)
                    Case "1", "2", "3", "4", "8"
                    Case Else
                        Yakgu = 1
                End Select
        End Select
        ' Returns "" when gubunCD matched no Case.
        kcomHmcodeSeek = returnValue
    End Function
#End Region

End Class
