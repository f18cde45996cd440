' Normalizes user-entered codes and remaps pairs of h and m codes into new pairs with a matching
' bu code, all in place through ByRef arguments. A separate routine alters the ys table's ys_etc15
' column and adds a composite index on it. The three routines share no state here; usrCodeSeek
' only reads selR.replaceChar.
Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm



    ''' <summary>
    ''' Returns the reshaped code. Numeric results are left-padded with zeros to eight digits;
    ''' anything else is returned as built.
    ''' </summary>
    Private Function usrCodeSeek(usrCode As String) As String
        Dim rtnStr As String = usrCode
        ' Dots become slashes before the numeric test, so a dotted input never reaches the padding
        ' as a decimal number.
        rtnStr = Replace(rtnStr, ".", "/")
        ' The leading zero is swapped out before the numeric test. Whether "0123" still gets
        ' padded therefore depends on what selR.replaceChar holds.
        If Strings.Left(rtnStr, 1) = "0" Then rtnStr = selR.replaceChar & Mid(rtnStr, 2)
        ' Numeric results of up to eight characters are padded, so "123" becomes "00000123". A
        ' nine-digit value is returned unchanged.
        If IsNumeric(rtnStr) AndAlso Len(rtnStr) <= 8 Then
            rtnStr = Format(Val(rtnStr), "00000000")
        End If
        Return rtnStr

    End Function
    ''' <summary>
    ''' Rewrites hCode and mCode in place and sets buCode. Inputs are compared trimmed, and uGasan
    ''' "2" selects the alternate m code, usually the next number up. An unlisted hCode leaves
    ''' everything as given except buCode, which is then empty.
    ''' </summary>
    Private Sub hmCodeSeek(ByRef hCode As String, ByRef mCode As String, ByRef uGasan As String, ByRef autoCode As String, ByRef buCode As String)
        ' Cleared first, so buCode stays empty unless the matched branch sets it.
        buCode = ""
        Select Case Trim(hCode)
            ' Any m code is replaced here, because mCode is not checked.
            Case "00"
                hCode = "15"
                mCode = "10"

            Case "01"
                Select Case Trim(mCode)
                    Case "01"
                        mCode = "10"
                    Case "02"
                        mCode = "20"
                    Case "03"
                        ' This pairing moves to the h code "08" instead of keeping "01".
                        hCode = "08"
                        mCode = "11"
                    Case "04"
                        mCode = "30"
                    Case "05"
                        mCode = "70"
                    Case Else
                        Exit Sub
                End Select



            Case "02"

                Select Case Trim(mCode)
                    Case "01"
                        mCode = "10"
                    Case "02"
                        mCode = "20"
                    Case "03"
                        mCode = "30"
                    Case "04"
                        mCode = "40"
                    ' "06" and "07" fold onto the same m code as "01".
                    Case "06"
                        mCode = "10"
                    Case "07"
                        mCode = "10"
                    Case "08"
                        mCode = "90"
                    Case "12"
                        mCode = "91"
                    Case "13"
                        mCode = "92"
                    Case Else
                        Exit Sub
                End Select

            Case "03"
                ' buCode is set before the m code is matched, so an unlisted m code exits with
                ' buCode "01" and mCode unchanged.
                buCode = "01"
                Select Case Trim(mCode)
                    Case "01"
                        mCode = "10"
                    Case "02"
                        mCode = "20"
                    Case "03"
                        mCode = "21"
                    Case "04"
                        mCode = "30"
                    Case Else
                        Exit Sub
                End Select


            Case "04"
                buCode = "02"
                ' This block has no Case Else, so an unlisted m code keeps its value, and buCode
                ' is already "02".
                Select Case Trim(mCode)
                    Case "01"
                        mCode = "10"
                    Case "02"
                        mCode = "20"
                    Case "03"
                        ' The comparison ignores case, so "$k052" gives "31". Any other value
                        ' falls back to uGasan: "2" gives "41", anything else gives "50".
                        Select Case UCase(Trim(autoCode))
                            Case "$K051"
                                mCode = "30"
                            Case "$K052"
                                mCode = "31"
                            Case "$K053"
                                mCode = "32"
                            Case Else
                                If Trim(uGasan) = "2" Then
                                    mCode = "41"
                                Else
                                    mCode = "50"
                                End If
                        End Select


                    Case "04"
                        mCode = "40"
                    Case "05"
                        mCode = "50"

                End Select

            Case "05"
                If Trim(uGasan) = "2" Then
                    mCode = "11"
                Else
                    mCode = "10"
                End If

            Case "06"
                buCode = "04"
                If Trim(uGasan) = "2" Then
                    mCode = "11"
                Else
                    mCode = "10"
                End If

            Case "07"

                If Trim(uGasan) = "2" Then
                    mCode = "11"
                Else
                    mCode = "10"
                End If

            Case "08"
                Select Case Trim(mCode)
                    Case "01"
                        If Trim(uGasan) = "2" Then
                            mCode = "11"
                        Else
                            mCode = "10"
                        End If
                    Case "02"
                        If Trim(uGasan) = "2" Then
                            mCode = "21"
                        Else
                            mCode = "20"
                        End If
                    Case "03"
                        If Trim(uGasan) = "2" Then
                            mCode = "31"
                        Else
                            mCode = "30"
                        End If
                    Case "04"
                        If Trim(uGasan) = "2" Then
                            mCode = "41"
                        Else
                            mCode = "40"
                        End If
                    Case Else
                        Exit Sub
                End Select

            Case "09"
                buCode = "03"
                If Trim(uGasan) = "2" Then
                    ' Unlike the other uGasan branches, "2" maps to "23" here, not "11".
                    mCode = "23"
                Else

                    mCode = "10"

                End If

            Case "10"
                buCode = "05"
                If Trim(uGasan) = "2" Then
                    mCode = "11"
                Else
                    mCode = "10"
                End If
            Case "11"

                ' m code "03" is moved to h code "09" with buCode "03". For example, "11"/"02"
                ' with uGasan "2" becomes "12"/"11" with buCode "05".
                If Trim(mCode) = "03" Then
                    buCode = "03"
                    hCode = "09"
                    mCode = "30"
                Else
                    buCode = "05"
                    If Trim(uGasan) = "2" Then
                        If Trim(mCode) = "01" Then
                            mCode = "11"
                        Else
                            hCode = "12"
                            mCode = "11"
                        End If
                    Else
                        If Trim(mCode) = "01" Then
                            mCode = "10"
                        Else
                            hCode = "12"
                            mCode = "10"
                        End If

                    End If
                End If

            Case "12"
                ' Every m code moves to h code "15": "01" gives "40", and anything else, blank
                ' included, gives "70".
                Select Case Trim(mCode)
                    Case "01"
                        hCode = "15"
                        mCode = "40"
                    Case Else
                        hCode = "15"
                        mCode = "70"
                End Select

            Case Else
                Exit Sub
        End Select

    End Sub
    Private Sub ysAlter()
        ' Any error from the statement is ignored and the caller gets no signal. A repeated run
        ' would, by MySQL rules, fail on the existing index name and pass silently.
        On Error Resume Next
        Dim SQL As String
        SQL = " ALTER TABLE ys "
        ' MODIFY and ADD INDEX in one ALTER are MySQL syntax. The column is made NOT NULL before
        ' the index is built over ys_code and ys_etc15.
        SQL = SQL & " MODIFY ys_etc15 VARCHAR(20) NOT NULL, "
        SQL = SQL & " ADD INDEX ysotherindex ( ys_code, ys_etc15 ) "
        pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, pelnodexModCommon.modCommon.WSREC.DBDir)
        ' Restores normal error handling so the Resume Next setting does not carry past the
        ' statement.
        On Error GoTo 0
    End Sub
End Class
