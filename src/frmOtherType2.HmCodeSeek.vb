Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Imports pelnodexModCommon
Imports VB = Microsoft.VisualBasic

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "uChartSeekFromJinryo - 홈케어,재가, / 전화 사례관리 매칭 임시조치"
    ''' <summary>
    ''' Looks up one 필드3 value for a given number and returns its trimmed text. It returns an empty
    ''' string when no row matches, or when the value reads as a number above 999999.
    ''' </summary>
    Private Function uChartSeekFromJinryo(ByVal iNumber As Int64, ByVal inDate As String) As String
        Dim myDt As DataTable
        Dim RtnStr As String
        Dim jsiTbl As String
        Dim mySql As String

        '진료 테이블에서 상병 하나 가져온다.

        jsiTbl = "jsi" & VB.Left(inDate, 4)
        ' The table is picked by year: an inDate of "20230115" reads jsi2023.
        mySql = " SELECT 필드3 FROM " & jsiTbl & " "
        ' iNumber is an Int64, so it goes into the SQL text as bare digits with no quotes.
        mySql = mySql & " WHERE 필드2 = " & iNumber & " "
        ' With no ORDER BY, the row taken when several match is whatever the database returns
        ' first.
        myDt = modCommon.My_SELECT(modCommon.myCon, mySql, "test")
        If myDt.Rows.Count < 1 Then
            RtnStr = ""
        ElseIf Val(Trim(myDt.Rows(0).Item("필드3") & "")) > 999999 Then
            RtnStr = ""
        Else
            RtnStr = Trim(myDt.Rows(0).Item("필드3") & "")
        End If
        myDt = Nothing
        Return RtnStr
    End Function
#End Region
#Region "friposCodeSeek"
    ''' <summary>
    ''' Normalizes a code before it is used as a key. The resulting width matches the 8-character
    ''' fy_yscode column created in tempTableCreate.
    ''' </summary>
    Private Function friposCodeSeek(ByVal maCode As String) As String

        Dim RtnStr As String
        Dim tmpMacode As String

        tmpMacode = maCode

        ' Numeric codes of up to 8 characters are left-padded with zeros to 8, for example "1234"
        ' gives "00001234". Longer or non-numeric codes pass unchanged.
        If IsNumeric(tmpMacode) = True Then
            If Len(tmpMacode) <= 8 Then
                ' The value goes through Val and a whole-number format, so a numeric code written
                ' with an exponent comes out as its value. For example, "1E3" gives "00001000",
                ' not its text.
                RtnStr = Format(Val(tmpMacode), "00000000")
            Else
                RtnStr = tmpMacode
            End If
        Else
            RtnStr = tmpMacode
        End If

        Return RtnStr
    End Function
#End Region

#Region "bindCode 에서 대분류 중분류 소분류 부분을 해석한다. "
    ''' <summary>
    ''' Turns a class string, and for some classes an action code, into a four-character code. The
    ''' code is a two-digit big code followed by a two-digit mid code. Any combination not listed
    ''' gives an empty string.
    ''' </summary>
    Private Function hmCodeSeek(ByVal bilClsFlag As String, Optional ByVal actCode As String = "") As String

        Dim RtnStr As String

        Dim BigCode As String
        Dim MidCode As String
        Dim SmallCode As String

        Dim BillBig As String
        Dim BillMid As String
        Dim BillSml As String


        ' Characters 1-2 are the big class, 3-4 the mid class and 5 the small class; a short input
        ' gives empty parts.
        BigCode = VB.Left(bilClsFlag, 2)
        MidCode = VB.Mid(bilClsFlag, 3, 2)
        SmallCode = VB.Mid(bilClsFlag, 5, 1)

        BillBig = ""
        BillMid = ""
        BillSml = ""

        Select Case Trim(BigCode)
            Case "01"
                BillBig = "01"
                ' Mid codes 03 and 04 both give 30. A mid code outside 01 to 07 leaves BillMid
                ' empty, which clears the result.
                Select Case Trim(MidCode)
                    Case "01"
                        BillMid = "10"
                    Case "02"
                        BillMid = "20"
                    Case "03"
                        BillMid = "30"
                    Case "04"
                        BillMid = "30"
                    Case "05"
                        BillMid = "50"
                    Case "06"
                        BillMid = "60"
                    Case "07"
                        BillMid = "99"
                End Select
            Case "02"
                BillBig = "02"
                ' Several mid codes share one value: 01, 02 and 08 give 10, and 07 and 09 give 90.
                Select Case Trim(MidCode)
                    Case "01"
                        BillMid = "10"
                    Case "02"
                        BillMid = "10"
                    Case "03"
                        BillMid = "20"
                    Case "04"
                        BillMid = "30"
                    Case "05"
                        BillMid = "40"
                    Case "06"
                        BillMid = "60"
                    Case "07"
                        BillMid = "90"
                    Case "08"
                        BillMid = "10"
                    Case "09"
                        BillMid = "90"
                End Select
            Case "03"
                BillBig = "03"
                Select Case Trim(MidCode)
                    Case "01"
                        ' Under big code 03, small code 1 gives the round value and any other
                        ' small code, including an empty one, gives that value plus 5. For
                        ' example, "03021" gives "0320" and "03022" gives "0325".
                        If Trim(SmallCode) = "1" Then
                            BillMid = "10"
                        Else
                            BillMid = "15"
                        End If
                    Case "02"    '처치
                        If Trim(SmallCode) = "1" Then
                            BillMid = "20"
                        Else
                            BillMid = "25"
                        End If
                    Case "03"   '검사
                        If Trim(SmallCode) = "1" Then
                            BillMid = "30"
                        Else
                            BillMid = "35"
                        End If
                End Select
            Case "04"
                BillBig = "04"
                Select Case Trim(MidCode)
                    Case "01"
                        If Trim(SmallCode) = "1" Then
                            ' actCode is compared in upper case, so "iv" and "IV" match alike; an
                            ' empty code falls to "50".
                            Select Case UCase(actCode)
                                Case "IM"
                                    BillMid = "10"
                                Case "IV"
                                    BillMid = "20"
                                Case "K1"
                                    BillMid = "30"
                                Case "K2"
                                    BillMid = "31"
                                Case "K3"
                                    BillMid = "32"
                                Case "K4"
                                    BillMid = "41"
                                Case Else
                                    BillMid = "50"
                            End Select
                        Else
                            BillMid = "15"
                        End If
                    ' Mid codes 02 and 03 use the same actCode table as mid 01. They differ only
                    ' in the value used when the small code is not 1: 25 for mid 02 and 41 for mid
                    ' 03.
                    Case "02"

                        If Trim(SmallCode) = "1" Then
                            Select Case UCase(actCode)
                                Case "IM"
                                    BillMid = "10"
                                Case "IV"
                                    BillMid = "20"
                                Case "K1"
                                    BillMid = "30"
                                Case "K2"
                                    BillMid = "31"
                                Case "K3"
                                    BillMid = "32"
                                Case "K4"
                                    BillMid = "41"
                                Case Else
                                    BillMid = "50"
                            End Select
                        Else
                            BillMid = "25"
                        End If
                    Case "03"

                        If Trim(SmallCode) = "1" Then
                            Select Case UCase(actCode)
                                Case "IM"
                                    BillMid = "10"
                                Case "IV"
                                    BillMid = "20"
                                Case "K1"
                                    BillMid = "30"
                                Case "K2"
                                    BillMid = "31"
                                Case "K3"
                                    BillMid = "32"
                                Case "K4"
                                    BillMid = "41"
                                Case Else
                                    BillMid = "50"
                            End Select
                        Else
                            BillMid = "41"
                        End If
                    ' Mid codes 04 and 05 ignore actCode. Their small code 1 gives 50 and 60, and
                    ' any other small code gives 41.
                    Case "04"
                        If Trim(SmallCode) = "1" Then
                            BillMid = "50"
                        Else
                            BillMid = "41"
                        End If
                    Case "05"
                        If Trim(SmallCode) = "1" Then
                            BillMid = "60"
                        Else
                            BillMid = "41"
                        End If
                    ' Mid class 06 moves the item to big code 08 instead of 04.
                    Case "06"
                        BillBig = "08"
                        BillMid = "30"
                End Select
            ' Big codes 05, 06 and 07 ignore the mid part. They give 10 for small code 1 and 11
            ' otherwise, so "05991" gives "0510".
            Case "05"
                BillBig = "05"
                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    BillMid = "11"
                End If
            Case "06"
                BillBig = "06"
                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    BillMid = "11"
                End If
            Case "07"
                BillBig = "07"
                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    BillMid = "11"
                End If
            ' Under big code 08, each mid code has its own pair of values, with 20/21, 30/31 and
            ' 40/41 chosen by the small code. A mid code outside 01 to 03 gives an empty result.
            Case "08"
                BillBig = "08"
                Select Case Trim(MidCode)
                    Case "01"  '요양관리  
                        If Trim(SmallCode) = "1" Then
                            BillMid = "20"
                        Else
                            BillMid = "21"
                        End If
                    Case "02"   '목욕관리
                        If Trim(SmallCode) = "1" Then
                            BillMid = "30"
                        Else
                            BillMid = "31"
                        End If
                    Case "03"   '식사관리
                        If Trim(SmallCode) = "1" Then
                            BillMid = "40"
                        Else
                            BillMid = "41"
                        End If
                End Select
            ' Big code 09 ignores the mid part. "09001" gives "0910", and any other small code
            ' gives "0923".
            Case "09"
                BillBig = "09"

                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    BillMid = "23"
                End If
            ' For big code 10, the mid part matters only when the small code is not 1. "10032"
            ' gives "1013", "10012" gives "1011", and "10031" gives "1010".
            Case "10"
                BillBig = "10"

                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    If Trim(MidCode) = "03" Then
                        BillMid = "13"
                    Else
                        BillMid = "11"
                    End If
                End If
            Case "11"
                BillBig = "11"
                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    BillMid = "11"
                End If
            Case "12"
                BillBig = "12"
                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    BillMid = "11"
                End If
            ' These are string case labels, so the trimmed text must match exactly.
            Case "13"
                ' Big code 13 is reported as 03. It uses the same 10/15 split as mid 01 under 03,
                ' but it does not look at the mid part.
                BillBig = "03"
                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    BillMid = "15"
                End If
            ' Big code 14 is reported as 04. Its mid codes 01 to 04 map straight to one value each
            ' without actCode, and only mid 05 looks at the small code.
            Case "14"
                BillBig = "04"
                Select Case Trim(MidCode)
                    Case "01"
                        BillMid = "12"
                    Case "02"
                        BillMid = "21"
                    Case "03"
                        BillMid = "31"
                    Case "04"
                        BillMid = "41"
                    Case "05"
                        If Trim(SmallCode) = "1" Then
                            BillMid = "50"
                        Else
                            BillMid = "51"
                        End If
                End Select
            ' Big code 15 is reported as 05 in the same way. Mid codes 01 to 03 map directly, and
            ' mid 04 splits on the small code into 40 or 41.
            Case "15"
                BillBig = "05"
                Select Case Trim(MidCode)
                    Case "01"
                        BillMid = "11"
                    Case "02"
                        BillMid = "21"
                    Case "03"
                        BillMid = "31"
                    Case "04"
                        If Trim(SmallCode) = "1" Then
                            BillMid = "40"
                        Else
                            BillMid = "41"
                        End If
                End Select
            Case "16"
                BillBig = "06"
                If Trim(SmallCode) = "1" Then
                    BillMid = "10"
                Else
                    BillMid = "11"
                End If
            ' Big code 17 always gives "0290", whatever mid or small part follows.
            Case "17"
                BillBig = "02"
                BillMid = "90"

            ' Big code 18 is reported as 12, with 20 for small code 1 and 21 otherwise. This keeps
            ' it apart from the 10/11 values of big code 12 itself.
            Case "18"
                BillBig = "12"
                If Trim(SmallCode) = "1" Then
                    BillMid = "20"
                Else
                    BillMid = "21"
                End If
            ' Codes 50 to 86 map by big code alone; mid and small parts are ignored.
            Case "50"
                BillBig = "15"
                BillMid = "40"
            Case "60"
                BillBig = "15"
                BillMid = "70"
            ' Codes 71 to 74 give "1580", while 60 and 81 to 86 give "1570". Other codes in this
            ' range, such as 75 or 80, match no case and give an empty result.
            Case "71"
                BillBig = "15"
                BillMid = "80"
            Case "72"
                BillBig = "15"
                BillMid = "80"
            Case "73"
                BillBig = "15"
                BillMid = "80"
            Case "74"
                BillBig = "15"
                BillMid = "80"
            Case "81"
                BillBig = "15"
                BillMid = "70"
            Case "82"
                BillBig = "15"
                BillMid = "70"
            Case "83"
                BillBig = "15"
                BillMid = "70"
            Case "84"
                BillBig = "15"
                BillMid = "70"
            Case "85"
                BillBig = "15"
                BillMid = "70"
            Case "86"
                BillBig = "15"
                BillMid = "70"
        End Select

        ' An unmapped class leaves BillMid empty, and then the whole result is empty rather than a
        ' big code alone.
        If Trim(BillMid) = "" Then BillBig = ""

        ' Big code then mid code, for example "01021" gives "0120", "04011" with actCode "iv"
        ' gives "0420", and "04062" gives "0830".
        RtnStr = BillBig & BillMid

        Return RtnStr
    End Function

#End Region
#Region "ysAlter"
    ''' <summary>
    ''' Makes ys_etc15 a required 20-character column and adds a combined index on ys_code and
    ''' ys_etc15. Both changes are sent as one ALTER TABLE statement.
    ''' </summary>
    Private Sub ysAlter()
        ' On Error Resume Next lets a rerun pass when the index already exists.
        On Error Resume Next
        Dim mySql As String
        mySql = " ALTER TABLE ys "
        mySql = mySql & " MODIFY ys_etc15 VARCHAR(20) NOT NULL, "
        mySql = mySql & " ADD INDEX ysotherindex ( ys_code, ys_etc15 ) "
        modCommon.My_EXECUTE(modCommon.myCon, mySql, modCommon.WSREC.DBDir)
        On Error GoTo 0
    End Sub

#End Region
#Region "friVaccineFileSearch"

    ''' <summary>
    ''' Rebuilds the fyaksuga work table from nothing, so rows left by an earlier run are gone
    ''' afterwards. tempAdd, tmpTableInsert and tempCodeSeek all work on this table, so it must
    ''' exist before they run.
    ''' </summary>
    Private Sub tempTableCreate()
        On Error Resume Next
        Dim mySql As String

        ' The first run has no table to drop, and On Error Resume Next lets that failure pass so
        ' the create still runs.
        mySql = " DROP TABLE fyaksuga "
        modCommon.My_EXECUTE(modCommon.myCon, mySql, "test")

        mySql = " CREATE TABLE fyaksuga ( "
        mySql = mySql & " fy_yscode VARCHAR(8) NOT NULL, "
        mySql = mySql & " fy_ymd VARCHAR(8) NOT NULL, "
        mySql = mySql & " fy_bodanga DOUBLE DEFAULT 0, "
        mySql = mySql & " fy_jbdanga DOUBLE DEFAULT 0, "
        mySql = mySql & " fy_ildanga DOUBLE DEFAULT 0, "
        ' One row per code and start date. The code width of 8 matches the padding in
        ' friposCodeSeek.
        mySql = mySql & " PRIMARY KEY ( fy_yscode, fy_ymd )) "
        ' ENGINE=Aria with Row_Format and Transactional are MariaDB table options, so this
        ' statement expects a MariaDB server.
        mySql = mySql & " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        modCommon.My_EXECUTE(modCommon.myCon, mySql, "test")
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Writes one fyaksuga row keyed by code and start date. The three prices are taken in the
    ''' order insurance, jb, then general, which is not the order of the pricechk values in tempAdd.
    ''' </summary>
    Private Sub tmpTableInsert(ByVal ysCode As String, ByVal Ymd As String, ByVal boDanga As Double, ByVal jbDanga As Double, ByVal ilDanga As Double)
        Dim mySql As String
        ' REPLACE deletes and rewrites any row with the same code and date, so columns not passed
        ' here go back to 0.
        mySql = " REPLACE INTO fyaksuga "
        mySql = mySql & " ( fy_yscode, fy_ymd, fy_bodanga, fy_jbdanga, fy_ildanga ) "
        mySql = mySql & " VALUES ("
        ' The text keys go through sqlEsc inside quotes, while the three Double prices are joined
        ' into the statement unquoted as numbers.
        mySql = mySql & " '" & sqlEsc(ysCode) & "', '" & sqlEsc(Ymd) & "', " & boDanga & ", " & jbDanga & ", " & ilDanga & " ) "
        modCommon.My_EXECUTE(modCommon.myCon, mySql, "test")
    End Sub

    ''' <summary>
    ''' Reads every price row for one source code from the Oracle table named by BASTbl and folds
    ''' the rows into fyaksuga under ysCode. The result is one row per ysCode and start date, with
    ''' each price placed in the column that pricechk selects.
    ''' </summary>
    Private Sub tempAdd(ByVal orCon As OracleConnection, ByVal ysCode As String, ByVal maCode As String, ByVal BASTbl As String)
        Dim mySql As String
        Dim myDt As DataTable

        Dim sDate As String
        Dim boDanga As Double
        ' BASTbl is placed into the statement as the table name, so it must be a valid Oracle
        ' table name as given.
        mySql = " SELECT * FROM " & BASTbl & " "
        ' This text goes to Oracle, which does not treat a backslash as an escape, so only quotes
        ' are doubled here rather than using sqlEsc.
        mySql = mySql & " WHERE macode = '" & Replace(maCode, "'", "''") & "' "
        ' Rows come in start date order. When two rows share both a start date and a check value,
        ' the one read later overwrites the earlier price through the UPDATE branch.
        mySql = mySql & " ORDER BY startdate ASC "
        myDt = modOtherDatabaseConnect.or_Select(orCon, mySql)

        If myDt.Rows.Count < 1 Then
            myDt = Nothing
            Return
        End If

        For Each mRow As DataRow In myDt.Rows
            ' The start date becomes text through & "". That same text is the key for both the
            ' tempCodeSeek lookup and the write, so the two always agree.
            sDate = Trim(mRow.Item("startDate") & "")
            Dim pricechk As String
            pricechk = Trim(mRow.Item("pricechk") & "")
            ' The price is reset on every row, so a null maprice cannot carry over the value from
            ' the previous row.
            boDanga = 0

            ' A null price is stored as 0.
            If Not IsDBNull(mRow.Item("maprice")) Then boDanga = mRow.Item("maprice")

            ' Check values other than 1, 2 or 3 are skipped and write nothing.
            Select Case Trim(pricechk)
                Case "1"
                    ' REPLACE rewrites the whole row, so an existing row gets an UPDATE of one
                    ' column only. Rows with the same start date but different check values then
                    ' merge into one row.
                    If tempCodeSeek(ysCode, sDate) = True Then
                        mySql = " UPDATE fyaksuga SET "
                        mySql = mySql & " fy_bodanga = " & boDanga & " "
                        mySql = mySql & " WHERE fy_yscode = '" & sqlEsc(ysCode) & "' "
                        mySql = mySql & " AND fy_ymd = '" & sqlEsc(sDate) & "' "
                        modCommon.My_EXECUTE(modCommon.myCon, mySql, "test")
                    Else
                        Call tmpTableInsert(ysCode, sDate, boDanga, 0, 0)
                    End If
                ' Check value 2 fills fy_ildanga and 3 fills fy_jbdanga, while tmpTableInsert
                ' takes jb before il, so the zeros in the two insert calls sit in different
                ' places.
                Case "2"
                    If tempCodeSeek(ysCode, sDate) = True Then
                        mySql = " UPDATE fyaksuga SET "
                        mySql = mySql & " fy_ildanga = " & boDanga & " "
                        mySql = mySql & " WHERE fy_yscode = '" & sqlEsc(ysCode) & "' "
                        mySql = mySql & " AND fy_ymd = '" & sqlEsc(sDate) & "' "
                        modCommon.My_EXECUTE(modCommon.myCon, mySql, "test")
                    Else
                        Call tmpTableInsert(ysCode, sDate, 0, 0, boDanga)
                    End If
                Case "3"
                    If tempCodeSeek(ysCode, sDate) = True Then
                        mySql = " UPDATE fyaksuga SET "
                        mySql = mySql & " fy_jbdanga = " & boDanga & " "
                        mySql = mySql & " WHERE fy_yscode = '" & sqlEsc(ysCode) & "' "
                        mySql = mySql & " AND fy_ymd = '" & sqlEsc(sDate) & "' "
                        modCommon.My_EXECUTE(modCommon.myCon, mySql, "test")
                    Else
                        Call tmpTableInsert(ysCode, sDate, 0, boDanga, 0)
                    End If
            End Select

        Next

        myDt = Nothing
    End Sub

    Private Sub tmpTableDelete()
        Dim mySql As String
        ' Rows are removed but the table and its key stay for the next load.
        mySql = " DELETE FROM fyaksuga "
        modCommon.My_EXECUTE(modCommon.myCon, mySql, "test")
    End Sub
    ''' <summary>
    ''' Reports whether fyaksuga already has a row for this code and start date. tempAdd uses it to
    ''' choose between updating one price column and inserting a full row.
    ''' </summary>
    Private Function tempCodeSeek(ByVal ysCode As String, ByVal Ymd As String) As Boolean
        Dim RtnBool As Boolean

        Dim myDt As DataTable
        Dim mySql As String
        ' The code and date are escaped with sqlEsc in the same way as in the UPDATE and REPLACE
        ' statements. This lets a key written there be found here.
        mySql = " SELECT * FROM fyaksuga "
        mySql = mySql & " WHERE fy_yscode = '" & sqlEsc(ysCode) & "' "
        mySql = mySql & " AND fy_ymd = '" & sqlEsc(Ymd) & "' "
        myDt = modCommon.My_SELECT(modCommon.myCon, mySql, "test")

        ' Only existence counts; the returned columns are not read.
        If myDt.Rows.Count < 1 Then
            RtnBool = False
        Else
            RtnBool = True
        End If

        Return RtnBool
    End Function
    ''' <summary>
    ''' Maps a drug class value to a single character. The numeric branch returns the input as
    ''' given, untrimmed, so text such as " 2" or "1.5" that IsNumeric accepts comes back unchanged.
    ''' </summary>
    Private Function friposHYakguSeek(ByVal Yakgu As String) As String

        Dim RtnStr As String
        RtnStr = ""

        ' Numeric text passes unchanged. A, B and C in either case give 1, 2 and 3. Any other
        ' text, including an empty string, gives "8".
        If IsNumeric(Yakgu) = True Then
            RtnStr = Yakgu
        Else
            Yakgu = UCase(Yakgu)
            Select Case Yakgu
                Case "A"
                    Yakgu = "1"
                Case "B"
                    Yakgu = "2"
                Case "C"
                    Yakgu = "3"
                Case Else
                    Yakgu = "8"

            End Select
            RtnStr = Yakgu
        End If

        Return RtnStr
    End Function

    ''' <summary>
    ''' The result is meant to sit between single quotes, as every caller in this class places it.
    ''' Doubling quotes adds no backslashes, so the order of the two replacements does not change
    ''' the outcome.
    ''' </summary>
    Private Function sqlEsc(ByVal inStr As String) As String
        ' Backslashes are doubled for MySQL escaping and single quotes doubled to stay inside the
        ' literal.
        Return Replace(Replace(inStr, "\", "\\"), "'", "''")
    End Function
#End Region
End Class
