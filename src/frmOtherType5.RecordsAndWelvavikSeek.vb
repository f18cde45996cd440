' Holds the record structures this form fills and a set of code-translation helpers. Three pure
' functions convert raw values into other code forms: a category/subcategory pair becomes a
' four-character code, a first-or-revisit code plus a night flag becomes one character, and a
' dosage string becomes a count. welvavikJinryoMasterSeek reads one row of 진료마스터 into a
' welvavikJinryoRecord passed by reference. The caller must set aChart and inNumber on that record
' first, because they form the WHERE clause; the function fills the other fields from the row.
Imports System.Data.SqlClient
Imports cspModCommon
Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Passed ByRef to welvavikJinryoMasterSeek. aChart and inNumber are inputs there, while vCode
    ''' through User are overwritten from the row. Weibgu and Ymd are never touched by that lookup
    ''' and keep whatever the caller put in them.
    ''' </summary>
    Private Structure welvavikJinryoRecord
        Dim aChart As String '환자번호
        Dim inNumber As String '내원번호
        Dim Weibgu As String '외래구분코드
        Dim Ymd As String '일자
        Dim Time As String '시간 DB에서 읽은 값에서 시분만 추출
        Dim vCode As String '특정기호
        Dim Kwamok As String '진료과목
        Dim Jinchal As String '진찰실
        Dim Yuhyung As String '보험구분
        Dim Chojae As String '초재진구분
        Dim Night As String '주야공구분
        Dim Yewe As String '예외코드
        Dim lastNumber As String '증번호
        Dim User As String '사용자
        ''' <summary>
        ''' Call this before reusing a record for another patient so fields from the previous lookup
        ''' do not carry over. That matters most for Weibgu and Ymd, which the master lookup leaves
        ''' as they are.
        ''' </summary>
        Public Sub Initialize()
            aChart = "" : inNumber = "" : Weibgu = "" : Ymd = "" : Time = "" : vCode = ""
            Kwamok = "" : Jinchal = "" : Yuhyung = "" : Chojae = "" : Night = "" : Yewe = ""
            lastNumber = "" : User = ""
        End Sub
    End Structure

    Private Structure chamgoRecord
        Dim spGubun As String
        Dim spCode As String
        Dim Chamgo As String
        Public Sub Initialize()
            spGubun = "" : spCode = "" : Chamgo = ""
        End Sub
    End Structure

    Private Structure monthSelectRecord
        Dim Ym As String 'YYYYMM
        Dim Fymd As String 'YYYYMM01
        Dim Lymd As String 'YYYYMM31
        Dim jrTable As String 'jRegxx
        Dim jcTable As String 'jCHUL00
        Dim jnTable As String 'JinryoNo00
        Dim jsTable As String 'SANJOOu
        Dim jyTable As String 'JK대상자
        Dim kbTable As String '특정기호등록
        Dim jinryoDbName As String 'a_pc
        Dim syTable As String 'SangbyungIaa
        Public Sub Initialize()
            Ym = "" : Fymd = "" : Lymd = "" : jrTable = "" : jcTable = "" : jnTable = ""
            jsTable = "" : jyTable = "" : kbTable = "" : syTable = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Builds the result as hCode &amp; mCode. Hang picks the two-digit hCode and Mok refines it
    ''' into mCode. For example, Hang "4" with Mok "33" gives "0432". An unmatched Hang returns "".
    ''' A matched Hang whose Mok falls outside a Select with no Case Else returns only two
    ''' characters, e.g. Hang "2" with Mok "1" gives "02". Yakgu is not read.
    ''' </summary>
    Private Function welvavikHmCodeSeek(ByVal Hang As String, ByVal Mok As String, ByVal Yakgu As String) As String
        Dim aReturn As String = ""
        Dim hCode As String = "" : Dim mCode As String = ""

        Select Case Trim(Hang)
            Case "1"
                hCode = "01"
                Select Case Trim(Mok)
                    Case "1"
                        mCode = "10"
                    Case "2"
                        mCode = "20"
                    Case "3", "32"
                        mCode = "30"
                    Case "33"
                        mCode = "40"
                End Select
            Case "2"
                hCode = "02"
                Select Case Trim(Mok)
                    Case "73"
                        mCode = "90"
                    Case "77"
                        mCode = "91"
                    Case "78"
                        mCode = "95"
                End Select
            Case "3"
                hCode = "03"
                Select Case Trim(Mok)
                    Case "1", "11"
                        mCode = "10"
                    Case "2"
                        mCode = "20"
                    Case "21"
                        mCode = "22"
                    Case "3"
                        mCode = "30"
                    Case "6"
                        mCode = "10"
                End Select
            Case "4"
                hCode = "04"
                Select Case Trim(Mok)
                    Case "1"
                        mCode = "10"
                    Case "2"
                        mCode = "20"
                    Case "3"
                        mCode = "50"
                    Case "31"
                        mCode = "30"
                    Case "32"
                        mCode = "31"
                    Case "33"
                        mCode = "32"
                    Case "34"
                        mCode = "40"
                    ' Under Hang "4", these lists, Mok "3" and the Case Else all produce "50". As
                    ' a result, every Mok not explicitly listed above also ends up as "0450".
                    Case "4", "41", "42", "43", "44", "45", "46", "47", "48", "49", "4A"
                        mCode = "50"
                    Case "5"
                        mCode = "60"
                    Case "6", "61", "62", "63", "64", "65", "66", "67"
                        mCode = "50"
                    Case Else
                        mCode = "50"
                End Select
            Case "5"
                hCode = "05"
                Select Case Trim(Mok)
                    Case "1", "2", "3", "4"
                        mCode = "10"
                    Case "5", "6", "7", "8", "9"
                        mCode = "11"
                End Select
            Case "6"
                hCode = "06"
                Select Case Trim(Mok)
                    Case "1", "2", "3", "4"
                        mCode = "11"
                    Case "21", "22"
                        mCode = "10"
                End Select
            Case "7"
                hCode = "07"
                mCode = "11"
            Case "8"
                hCode = "08"
                Select Case Trim(Mok)
                    ' These exact matches are tried before the prefix rule below, so "1D1" gives
                    ' "0811" even though it starts with "1".
                    Case "1", "1D1", "1D2"
                        mCode = "11"
                    Case "2"
                        mCode = "21"
                    Case "4"
                        mCode = "40"
                    Case Else
                        ' This prefix check uses the untrimmed Mok, unlike the cases above. "15"
                        ' gives "0810" and "39" gives "0830". A Mok with a leading space matches
                        ' nothing here, leaving mCode empty and the result "08".
                        Select Case Strings.Left(Mok, 1)
                            Case "1"
                                mCode = "10"
                            Case "2"
                                mCode = "20"
                            Case "3"
                                mCode = "30"
                            Case "4"
                                mCode = "40"
                        End Select
                End Select
            Case "9"
                hCode = "09"
                mCode = "23"
            Case "A"
                hCode = "10"
                Select Case Trim(Mok)
                    Case "2"
                        mCode = "20"
                    Case "13"
                        mCode = "14"
                    Case "14"
                        mCode = "10"
                    Case Else
                        mCode = "10"
                End Select
            Case "B"
                hCode = "15"
                Select Case Trim(Mok)
                    Case "2"
                        mCode = "30"
                    Case "3"
                        ' This is the only branch that replaces hCode after it was set. Hang "B"
                        ' with Mok "3" returns "0930" instead of a "15" prefix.
                        hCode = "09"
                        mCode = "30"
                    Case "4"
                        mCode = "60"
                    Case "5"
                        mCode = "40"
                    Case "6"
                        mCode = "70"
                    Case "7"
                        mCode = "80"
                End Select
            Case "C"
                hCode = "11"
                mCode = "10"
            Case "M"
                hCode = "12"
                mCode = "10"
            Case "X"
                hCode = "15"
                Select Case Trim(Mok)
                    Case "8"
                        mCode = "40"
                    Case Else
                        mCode = "10"
                End Select
        End Select

        aReturn = hCode & mCode

        Return aReturn

    End Function
    '아담스 초재진 변환
    Private Function welvavikChojaeSeek(ByVal Chojae As String, ByVal Night As String) As String
        Dim aReturn As String = ""

        Select Case Trim(Chojae)
            Case "0"
                aReturn = "7"
            Case "11"
                If Trim(Night) = "2" Then
                    aReturn = "3"
                Else
                    aReturn = "1"
                End If
            Case "21", "22", "23", "24"
                If Trim(Night) = "2" Then
                    aReturn = "4"
                Else
                    aReturn = "2"
                End If
            Case "5"
                If Trim(Night) = "2" Then
                    aReturn = "3"
                Else
                    aReturn = "1"
                End If
            Case "3"
                aReturn = "A"
            Case Else
                aReturn = "7"
        End Select

        Return aReturn

    End Function
    ''' <summary>
    ''' Returns the number before the first "/" when the string contains at least one "/" and that
    ''' number is nonzero; otherwise it returns 1. Examples: "3/1" gives 3; "3" gives 1 because the
    ''' split has only one element; "abc/2" gives 1 because Val is 0. Val reads only the leading
    ''' numeric part, and CInt rounds, so "2.7/1" gives 3.
    ''' </summary>
    Private Function welvavikYongbupHaesuSeek(ByVal Yongbup As String) As Integer
        Dim aReturn As Integer = 0

        Dim strA() As String = Split(Yongbup, "/", -1)
        If IsArray(strA) Then

            ' Split on an empty string yields a zero-length array with UBound -1, so an empty
            ' dosage also falls into this branch and returns 1.
            If UBound(strA) < 1 Then
                aReturn = 1
            Else
                If Val(strA(0)) = 0 Then
                    aReturn = 1
                Else
                    aReturn = CInt(Val(strA(0)))
                End If
            End If
        Else
            aReturn = 1
        End If

        Return aReturn

    End Function
    ''' <summary>
    ''' Returns True and overwrites the record's fields when a matching row exists. It returns False
    ''' and leaves the record unchanged when none does. TOP 1 has no ORDER BY, so if several rows
    ''' share the same patient and visit keys, the query does not fix which row is read.
    ''' </summary>
    Private Function welvavikJinryoMasterSeek(ByVal msCon As SqlConnection, ByRef ajR As welvavikJinryoRecord) As Boolean
        Dim aReturn As Boolean
        Dim sQuery As String = ""

        sQuery = " SELECT top 1 * FROM 진료마스터 "
        ' Appending "" turns a Nothing key into an empty string before Replace. Doubling each
        ' single quote keeps the key inside the SQL string literal.
        sQuery = sQuery & " WHERE 환자번호 = '" & Replace(ajR.aChart & "", "'", "''") & "' "
        sQuery = sQuery & " AND 내원번호 = '" & Replace(ajR.inNumber & "", "'", "''") & "' "

        Dim dtList As DataTable = MSSQL_SELECT(msCon, sQuery, "")
        ' With no matching row, control jumps straight to the return, so none of the assignments
        ' below run.
        If dtList.Rows.Count < 1 Then
            aReturn = False
            GoTo aFunctionEnd
        End If

        With dtList.Rows(0)
            ' "1200" stays when 진료일시 is null or unparseable. Otherwise the time is reformatted to
            ' 24-hour hours and minutes, so 14:05:30 becomes "1405".
            ajR.Time = "1200"
            If IsDate(Trim(.Item("진료일시") & "")) Then
                ajR.Time = Format(CDate(Trim(.Item("진료일시") & "")), "HHmm")
            End If
            ' Each column is concatenated with "" so a DBNull value becomes an empty string before
            ' Trim. The fields below are therefore never Nothing after a successful lookup.
            ajR.vCode = Trim(.Item("특정기호") & "")
            ajR.Kwamok = Trim(.Item("진료과목") & "")
            ajR.Jinchal = Trim(.Item("진료실") & "")
            ajR.Yuhyung = Trim(.Item("보험구분") & "")
            ajR.Chojae = Trim(.Item("초재진및입원구분코드") & "")
            ajR.Night = Trim(.Item("주야공구분") & "")
            ajR.Yewe = Trim(.Item("예외코드") & "")
            ajR.lastNumber = Trim(.Item("보험최종번호") & "")
            ajR.User = Trim(.Item("사용자") & "")
        End With

        dtList = Nothing
        aReturn = True

aFunctionEnd:
        Return aReturn
    End Function

End Class
