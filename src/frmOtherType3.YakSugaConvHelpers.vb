' Builds a scratch MariaDB table, fyaksuga, that holds three unit prices per code and date,
' reading the prices from SQL Server tables, and converts source code values into the forms those
' lookups use. tempTableCreate drops and recreates the table, and tmpTableDelete empties it.
' tempAdd then walks a code's price rows and uses tempCodeSeek to pick between updating one column
' and inserting a new row through tmpTableInsert. IlbanDangaSeek and JaboDangaSeek return the
' latest price on or before a date. brainYscodeSeek, brainHmcodeSeek and friposHYakguSeek only
' reshape strings and touch no database.
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports DevComponents.DotNetBar
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord
Imports pelnodexVarSetup
Imports pelnodexCalculateStructure

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Recreates fyaksuga with a composite primary key, so it can hold at most one row per code and
    ''' date pair.
    ''' </summary>
    Private Sub tempTableCreate()

        ' The DROP fails when the table does not yet exist, and resuming on error lets the CREATE
        ' still run. Any error in the CREATE is also passed over silently.
        On Error Resume Next

        Dim intRow As Integer
        Dim SqlStr As String

        SqlStr = " DROP TABLE fyaksuga "
        intRow = My_EXECUTE(myCon, SqlStr, "test")

        SqlStr = " CREATE TABLE fyaksuga ( "
        SqlStr = SqlStr & " fy_yscode VARCHAR(8) NOT NULL, "
        SqlStr = SqlStr & " fy_ymd VARCHAR(8) NOT NULL, "
        SqlStr = SqlStr & " fy_bodanga DOUBLE DEFAULT 0, "
        SqlStr = SqlStr & " fy_jbdanga DOUBLE DEFAULT 0, "
        SqlStr = SqlStr & " fy_ildanga DOUBLE DEFAULT 0, "
        SqlStr = SqlStr & " PRIMARY KEY ( fy_yscode, fy_ymd )) "
        ' Aria with Transactional=0 makes this a non-transactional table, so rows written to it
        ' cannot be rolled back.
        SqlStr = SqlStr & " ENGINE=Aria, Row_Format=Page, Transactional=0;"

        intRow = My_EXECUTE(myCon, SqlStr, "test")

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Doubles each backslash and then each single quote for use inside a MariaDB string literal,
    ''' so O'B\x becomes O''B\\x.
    ''' </summary>
    Private Function mySqlText(ByVal value As String) As String

        Return Replace(Replace(value, "\", "\\"), "'", "''")

    End Function

    ''' <summary>
    ''' Only quotes are doubled here, because SQL Server does not treat the backslash as an escape
    ''' in string literals.
    ''' </summary>
    Private Function msSqlText(ByVal value As String) As String

        Return Replace(value, "'", "''")

    End Function

    ''' <summary>
    ''' REPLACE INTO deletes any existing row with the same code and date and writes this whole row
    ''' in its place. Columns not given a price therefore go back to zero, which is why tempAdd
    ''' calls this only when tempCodeSeek finds no row.
    ''' </summary>
    Private Sub tmpTableInsert(ByVal ysCode As String, ByVal Ymd As String,
                               ByVal boDanga As Double, ByVal jbDanga As Double, ByVal ilDanga As Double)

        Dim intRow As Integer
        Dim SqlStr As String

        SqlStr = " REPLACE INTO fyaksuga "
        SqlStr = SqlStr & " ( fy_yscode, fy_ymd, fy_bodanga, fy_jbdanga, fy_ildanga ) "
        SqlStr = SqlStr & " VALUES ("
        ' The three doubles are joined into the SQL text through VB's default string conversion
        ' rather than passed as parameters.
        SqlStr = SqlStr & " '" & mySqlText(ysCode) & "', '" & mySqlText(Ymd) & "', " & boDanga & ", " & jbDanga & ", " & ilDanga & " ) "

        intRow = My_EXECUTE(myCon, SqlStr, "test")

    End Sub

    ''' <summary>
    ''' Copies every price row for maCode from the SQL Server table named in BASTbl into fyaksuga
    ''' under ysCode. The pricechk value selects the column that receives the price: 1 goes to
    ''' fy_bodanga, 2 to fy_ildanga and 3 to fy_jbdanga. BASTbl is concatenated into the query
    ''' unescaped.
    ''' </summary>
    Private Sub tempAdd(ByVal msCon As SqlConnection, ByVal ysCode As String, ByVal maCode As String, ByVal BASTbl As String)

        Dim dt As DataTable

        Dim SqlStr As String
        Dim Ymd As String
        Dim maPrice As Double
        Dim maChk As String
        Dim intRow As Integer

        SqlStr = " SELECT * FROM " & BASTbl & " "
        SqlStr = SqlStr & " WHERE macode = '" & msSqlText(maCode) & "' "
        ' Rows are taken in ascending start date. When two rows share a date and a pricechk value,
        ' the later row's UPDATE overwrites the earlier price.
        SqlStr = SqlStr & " ORDER BY startdate ASC "

        dt = MSSQL_SELECT(msCon, SqlStr, "")
        ' With no rows for maCode, nothing is written to fyaksuga.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If

        For Each Dtrow2 As DataRow In dt.Rows
            Ymd = Trim(Dtrow2("startDate") & "")
            maChk = Trim(Dtrow2("pricechk") & "")
            ' A NULL maprice is stored as 0.
            maPrice = 0.0#
            If Not IsDBNull(Dtrow2("maprice")) Then
                maPrice = Dtrow2("maprice")
            End If

            ' Rows whose pricechk is anything other than 1, 2 or 3 after trimming match no case
            ' and are skipped.
            Select Case Trim(maChk)
                Case "1"
                    ' Updating only one column keeps prices that earlier rows wrote for the same
                    ' code and date. For example, a type 1 row followed by a type 3 row on the
                    ' same date leaves both fy_bodanga and fy_jbdanga set.
                    If tempCodeSeek(ysCode, Ymd) = True Then
                        SqlStr = " UPDATE fyaksuga SET "
                        SqlStr = SqlStr & " fy_bodanga = " & maPrice & " "
                        SqlStr = SqlStr & " WHERE fy_yscode = '" & mySqlText(ysCode) & "' "
                        SqlStr = SqlStr & " AND fy_ymd = '" & mySqlText(Ymd) & "' "
                        intRow = My_EXECUTE(myCon, SqlStr, "test")
                    Else
                        tmpTableInsert(ysCode, Ymd, maPrice, 0.0#, 0.0#)
                    End If
                Case "2"
                    If tempCodeSeek(ysCode, Ymd) = True Then
                        SqlStr = " UPDATE fyaksuga SET "
                        SqlStr = SqlStr & " fy_ildanga = " & maPrice & " "
                        SqlStr = SqlStr & " WHERE fy_yscode = '" & mySqlText(ysCode) & "' "
                        SqlStr = SqlStr & " AND fy_ymd = '" & mySqlText(Ymd) & "' "
                        intRow = My_EXECUTE(myCon, SqlStr, "test")
                    Else
                        tmpTableInsert(ysCode, Ymd, 0.0#, 0.0#, maPrice)
                    End If
                Case "3"
                    If tempCodeSeek(ysCode, Ymd) = True Then
                        SqlStr = " UPDATE fyaksuga SET "
                        SqlStr = SqlStr & " fy_jbdanga = " & maPrice & " "
                        SqlStr = SqlStr & " WHERE fy_yscode = '" & mySqlText(ysCode) & "' "
                        SqlStr = SqlStr & " AND fy_ymd = '" & mySqlText(Ymd) & "' "
                        intRow = My_EXECUTE(myCon, SqlStr, "test")
                    Else
                        tmpTableInsert(ysCode, Ymd, 0.0#, maPrice, 0.0#)
                    End If
            End Select

        Next

        dt = Nothing

    End Sub

    ''' <summary>
    ''' Clears all rows but keeps the table, so it can be refilled without calling tempTableCreate
    ''' again.
    ''' </summary>
    Private Sub tmpTableDelete()

        Dim intRow As Integer
        Dim SqlStr As String

        SqlStr = " DELETE FROM fyaksuga "
        intRow = My_EXECUTE(myCon, SqlStr, "test")

    End Sub

    ''' <summary>
    ''' Returns True when fyaksuga already has a row for this exact code and date. The primary key
    ''' means at most one such row can exist.
    ''' </summary>
    Private Function tempCodeSeek(ByVal ysCode As String, ByVal Ymd As String) As Boolean

        Dim dt As DataTable
        Dim SqlStr As String

        SqlStr = " SELECT * FROM fyaksuga "
        SqlStr = SqlStr & " WHERE fy_yscode = '" & mySqlText(ysCode) & "' "
        SqlStr = SqlStr & " AND fy_ymd = '" & mySqlText(Ymd) & "' "

        dt = My_SELECT(myCon, SqlStr, "test")

        If dt.Rows.Count < 1 Then
            tempCodeSeek = False
        Else
            tempCodeSeek = True
        End If

    End Function

    ''' <summary>
    ''' A numeric Yakgu is returned unchanged, so "5" stays "5". Letters map without regard to case:
    ''' "b" becomes "2". Any other non-numeric value, including an empty string, becomes "8".
    ''' </summary>
    Private Function friposHYakguSeek(ByVal Yakgu As String) As String

        If IsNumeric(Yakgu) = True Then
            friposHYakguSeek = Yakgu
        Else
            Select Case UCase(Yakgu)
                Case "A"
                    Yakgu = "1"
                Case "B"
                    Yakgu = "2"
                Case "C"
                    Yakgu = "3"
                Case Else
                    Yakgu = "8"
            End Select
            friposHYakguSeek = Yakgu
        End If

    End Function

    ''' <summary>
    ''' Swaps every dot for selR.replaceChar and does the same to a leading "0" as HMid reads it. If
    ''' the result is numeric and at most eight characters long, it is zero-padded to eight digits,
    ''' so "12345" becomes "00012345". Any other result is returned as it stands.
    ''' </summary>
    Private Function brainYscodeSeek(ByVal mommCode As String) As String

        Dim stTmp As String

        stTmp = Replace(mommCode, ".", selR.replaceChar)
        If HMid(stTmp, 1, 1, False) = "0" Then
            stTmp = selR.replaceChar & HMid(stTmp, 2, HLen(stTmp) - 1, False)
        End If

        If IsNumeric(stTmp) = True AndAlso Len(stTmp) <= 8 Then
            stTmp = Format(Val(stTmp), "00000000")
        Else
            stTmp = stTmp
        End If

        brainYscodeSeek = stTmp

    End Function

    ''' <summary>
    ''' Builds a code from a two-character prefix chosen by Hang and a two-character suffix chosen
    ''' mainly by Mok. For example, Hang "1" with Mok "5" overrides the prefix to give "1540", and
    ''' Hang "21" gives "1110". An unlisted Hang returns "", and an unlisted Mok returns only the
    ''' prefix, such as "03". Connect is never read.
    ''' </summary>
    Private Function brainHmcodeSeek(ByVal Hang As String, ByVal Mok As String, ByVal Yakgu As String,
                                     ByVal Susul As String, ByVal Connect As String) As String

        Dim hmLeft2 As String
        Dim hmRight3 As String

        hmLeft2 = ""
        hmRight3 = ""

        Select Case Trim(Hang)
            Case "1"
                hmLeft2 = "01"
                Select Case Trim(Mok)
                    Case "1"
                        hmRight3 = "10"
                    Case "2"
                        hmRight3 = "20"
                    Case "3"
                        hmRight3 = "30"
                    Case "4"
                        hmRight3 = "40"
                    Case "5"
                        hmLeft2 = "15"
                        hmRight3 = "40"
                    Case "6"
                        hmRight3 = "50"
                    Case "7"
                        hmRight3 = "60"
                End Select
            Case "2"
                hmLeft2 = "02"
                Select Case Trim(Mok)
                    Case "1"
                        hmRight3 = "10"
                    Case "2"
                        hmRight3 = "20"
                    Case "3"
                        hmRight3 = "30"
                    Case "4"
                        hmRight3 = "40"
                    Case "5"
                        hmRight3 = "80"
                    Case "6"
                        hmRight3 = "10"
                    Case "7"
                        hmRight3 = "90"
                    Case "8"
                        hmRight3 = "99"
                    Case "9"
                        hmRight3 = "10"
                    Case "10"
                        hmRight3 = "91"
                    Case "11"
                        hmRight3 = "91"
                End Select
            Case "3"
                hmLeft2 = "03"
                Select Case Trim(Mok)
                    Case "1"
                        hmRight3 = "10"
                    Case "2"
                        hmRight3 = "20"
                    Case "3"
                        hmRight3 = "30"
                End Select
            Case "4"
                hmLeft2 = "04"
                Select Case Trim(Mok)
                    Case "1"
                        hmRight3 = "10"
                    Case "2"
                        hmRight3 = "20"
                    Case "3"
                        hmRight3 = "30"
                    Case "4"
                        hmRight3 = "50"
                    Case "5"
                        hmRight3 = "60"
                    Case "6"
                        ' This "08" is always overwritten just below, so the result depends only
                        ' on Yakgu.
                        hmRight3 = "08"
                        ' These Yakgu tests are string comparisons, so "1", "2", "10" and "" all
                        ' count as less than "3" and give "31".
                        If Trim(Yakgu) < "3" Then
                            hmRight3 = "31"
                        Else
                            hmRight3 = "30"
                        End If
                End Select
            Case "5"
                hmLeft2 = "05"
                If Trim(Yakgu) < "3" Then
                    hmRight3 = "11"
                Else
                    hmRight3 = "10"
                End If
            Case "6"
                hmLeft2 = "06"
                If Trim(Yakgu) < "3" Then
                    hmRight3 = "11"
                Else
                    hmRight3 = "10"
                End If
            Case "7"
                hmLeft2 = "07"
                If Trim(Yakgu) < "3" Then
                    hmRight3 = "11"
                Else
                    hmRight3 = "10"
                End If
            Case "8"
                hmLeft2 = "08"
                Select Case Trim(Mok)
                    Case "1"
                        ' Susul matters only here: "9" gives 0820, and any other value gives 0810.
                        If Trim(Susul) = "9" Then
                            hmRight3 = "20"
                        Else
                            hmRight3 = "10"
                        End If
                    Case "2"
                        hmRight3 = "40"
                End Select
            Case "9"
                hmLeft2 = "09"
                hmRight3 = "23"
            Case "10"
                hmLeft2 = "10"
                Select Case Trim(Mok)
                    Case "1"
                        hmRight3 = "10"
                    Case "2"
                        hmRight3 = "20"
                End Select
            Case "21"
                hmLeft2 = "11"
                hmRight3 = "10"
            Case "22"
                hmLeft2 = "12"
                hmRight3 = "10"
            Case "23"
                hmLeft2 = "14"
                hmRight3 = "10"
            Case "24"
                hmLeft2 = "12"
                hmRight3 = "20"
        End Select

        brainHmcodeSeek = hmLeft2 & hmRight3

    End Function

    ''' <summary>
    ''' Looks in tblR.daniTbl for the newest row on or before Ymd for Ycode. With no such row,
    ''' boDanga is returned. Otherwise Yakgu "1" or "2" takes dani_point and any other Yakgu takes
    ''' dani_danga. For example, a point of 0 with a danga of 1200 returns 1200 and sets notJumsu to
    ''' "1". notJumsu is never cleared, so the caller must reset it.
    ''' </summary>
    Private Function IlbanDangaSeek(ByVal msCon As SqlConnection, ByVal Ycode As String,
                                    ByVal Ymd As String, ByVal Yakgu As String,
                                    ByVal boDanga As Double,
                                    Optional ByRef notJumsu As String = "") As Double

        Dim ilDanga As Double
        Dim SqlStr As String
        Dim dt As DataTable

        SqlStr = " SELECT * FROM " & tblR.daniTbl & " "
        SqlStr = SqlStr & " WHERE dani_momn = '" & msSqlText(Ycode) & "' "
        ' Dates are compared as strings, which orders them correctly only when both sides use the
        ' same fixed-width digit form.
        SqlStr = SqlStr & " AND dani_date <= '" & msSqlText(Ymd) & "' "
        SqlStr = SqlStr & " ORDER BY dani_date DESC "

        dt = MSSQL_SELECT(msCon, SqlStr, "")

        If dt.Rows.Count() < 1 Then
            ilDanga = boDanga
        Else
            ' Rows(0) is the latest qualifying date because of the descending sort. The casts to
            ' Double fail if either column is NULL.
            Dim taJumsu As Double = dt.Rows(0)("dani_danga")
            Dim doJumsu As Double = dt.Rows(0)("dani_point")

            If Trim(Yakgu) = "1" Or Trim(Yakgu) = "2" Then
                ilDanga = doJumsu
                If ilDanga = 0 And taJumsu > 0 Then
                    notJumsu = "1"
                    ilDanga = taJumsu
                End If
            Else
                ilDanga = taJumsu
            End If
        End If

        dt = Nothing

        Return ilDanga

    End Function

    ''' <summary>
    ''' Follows the same rules as IlbanDangaSeek against tblR.danjTbl, using the danj_ columns, with
    ''' the same boDanga fallback and the same notJumsu flag.
    ''' </summary>
    Private Function JaboDangaSeek(ByVal msCon As SqlConnection, ByVal Ycode As String,
                                   ByVal Ymd As String, ByVal Yakgu As String,
                                   ByVal boDanga As Double,
                                   Optional ByRef notJumsu As String = "") As Double

        Dim jbDanga As Double
        Dim SqlStr As String
        Dim dt As DataTable

        SqlStr = " SELECT * FROM " & tblR.danjTbl & " "
        SqlStr = SqlStr & " WHERE danj_momn = '" & msSqlText(Ycode) & "' "
        SqlStr = SqlStr & " AND danj_date <= '" & msSqlText(Ymd) & "' "
        SqlStr = SqlStr & " ORDER BY danj_date DESC "

        dt = MSSQL_SELECT(msCon, SqlStr, "")

        If dt.Rows.Count() < 1 Then
            jbDanga = boDanga
        Else
            Dim taJumsu As Double = dt.Rows(0)("danj_danga")
            Dim doJumsu As Double = dt.Rows(0)("danj_point")

            If Trim(Yakgu) = "1" Or Trim(Yakgu) = "2" Then
                jbDanga = doJumsu
                ' The danga replaces the point only when the point is exactly 0 and the danga is
                ' positive. A zero point with a zero danga returns 0 and leaves notJumsu
                ' unchanged.
                If jbDanga = 0 And taJumsu > 0 Then
                    notJumsu = "1"
                    jbDanga = taJumsu
                End If
            Else
                jbDanga = taJumsu
            End If
        End If

        dt = Nothing

        Return jbDanga

    End Function

End Class
