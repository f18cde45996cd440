Namespace pelnodexModCommon

    Partial Public Module modCommon

        ' The code page of the fixed-width exports and records: one byte per Latin character, two per Hangul.
        Private ReadOnly Cp949 As Text.Encoding = Text.Encoding.GetEncoding(949)

        ''' <summary>Length of s in CP949 bytes.</summary>
        Public Function HLen(ByVal s As Object) As Integer
            Return Cp949.GetByteCount(s & "")
        End Function

        ' The characters of s whose CP949 bytes lie wholly within byte positions start .. start + length - 1
        ' (from 1): a double-byte character cut by either edge is left out.
        Private Function HBytes(ByVal s As String, ByVal start As Integer, ByVal length As Integer) As String
            Dim piece As New Text.StringBuilder
            Dim pos As Integer = 1
            For Each c As Char In s
                Dim width As Integer = Cp949.GetByteCount(c.ToString())
                If pos >= start AndAlso pos + width <= start + length Then piece.Append(c)
                pos += width
                If pos >= start + length Then Exit For
            Next
            Return piece.ToString()
        End Function

        ''' <summary>
        ''' Mid by CP949 byte positions: length bytes from byte start (from 1), trimmed unless trimResult is False.
        ''' </summary>
        Public Function HMid(ByVal s As Object, ByVal start As Integer, ByVal length As Integer, Optional ByVal trimResult As Boolean = True) As String
            HMid = HBytes(s & "", start, length)
            If trimResult Then HMid = Trim(HMid)
        End Function

        ''' <summary>
        ''' Left by CP949 bytes: the first length bytes of s, padded with spaces to exactly length bytes
        ''' (a fixed-width field) unless pad is False.
        ''' </summary>
        Public Function HLeft(ByVal s As Object, ByVal length As Integer, Optional ByVal pad As Boolean = True) As String
            HLeft = HBytes(s & "", 1, length)
            If pad Then HLeft = HLeft & Space(length - HLen(HLeft))
        End Function

        ''' <summary>
        ''' Text for the inside of a single-quoted SQL literal (quotes and backslashes escaped), cut to
        ''' its first size characters first when size is above 0. Nothing and DBNull give "".
        ''' </summary>
        Public Function SqlStr(ByVal value As Object, Optional ByVal size As Integer = 0) As String
            Dim text As String = value & ""
            If size > 0 Then text = Left(text, size)
            Return MySqlHelper.EscapeString(text)
        End Function

        ''' <summary>clsConnection.GetStr: NUL characters dropped, quotes turned into backquotes, first size characters (all when 0).</summary>
        Public Function GetStr(ByVal value As Object, Optional ByVal size As Integer = 0) As String
            Return Cls().GetStr(value & "", size)
        End Function

        ''' <summary>Val of any value; blank, Nothing and DBNull give 0.</summary>
        Public Function myVal(ByVal value As Object) As Double
            Return Val(value & "")
        End Function

        ''' <summary>value rounded to digits decimals, halves away from zero.</summary>
        Public Function RoundD(ByVal value As Object, ByVal digits As Integer) As Double
            Return Math.Round(CDec(Val(value & "")), digits, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>Number of days of the month, two digits ("28" .. "31"), to follow "yyyyMM" as the month's last date.</summary>
        Public Function NalsuGaesan2(ByVal year As Integer, ByVal month As Integer) As String
            Return Format(Date.DaysInMonth(year, month), "00")
        End Function

        ''' <summary>
        ''' Age in full years on ymd of someone born on birthDay (both yyyyMMdd), as three digits ("045");
        ''' "000" when either date is missing.
        ''' </summary>
        Public Function AgeCalculate(ByVal ymd As String, ByVal birthDay As String) As String
            ymd = Trim(ymd & "") : birthDay = Trim(birthDay & "")
            If Len(ymd) < 8 OrElse Len(birthDay) < 8 OrElse Not IsNumeric(Left(ymd, 8)) OrElse Not IsNumeric(Left(birthDay, 8)) Then Return "000"
            Dim age As Integer = CInt(Val(Left(ymd, 4)) - Val(Left(birthDay, 4)))
            If Mid(ymd, 5, 4) < Mid(birthDay, 5, 4) Then age -= 1
            If age < 0 Then age = 0
            Return Format(age, "000")
        End Function

        ''' <summary>
        ''' AgeCalculate from a resident number: its 7th digit gives the century of the birth date in
        ''' its first six (3, 4, 7, 8: 2000s; 0, 9: 1800s; else 1900s).
        ''' </summary>
        Public Function NaiGaesan(ByVal ymd As String, ByVal jumin As String) As String
            Dim century As String
            Select Case Mid(Trim(jumin & ""), 7, 1)
                Case "3", "4", "7", "8" : century = "20"
                Case "0", "9" : century = "18"
                Case Else : century = "19"
            End Select
            Return AgeCalculate(ymd, century & Left(Trim(jumin & ""), 6))
        End Function

        ''' <summary>Sex from the 7th digit of a resident number: odd "M", even "F", "" without a digit there.</summary>
        Public Function sexSeek(ByVal jumin As String) As String
            Dim digit As String = Mid(Trim(jumin & ""), 7, 1)
            If digit = "" OrElse Not IsNumeric(digit) Then Return ""
            Return If(CInt(digit) Mod 2 = 1, "M", "F")
        End Function

        ''' <summary>A message box; icon 1 is the information sign.</summary>
        Public Function Msg(ByVal text As String, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As Integer = 0, Optional ByVal caption As String = "") As DialogResult
            Return MessageBox.Show(text, caption, buttons, If(icon = 1, MessageBoxIcon.Information, MessageBoxIcon.None))
        End Function

    End Module

End Namespace
