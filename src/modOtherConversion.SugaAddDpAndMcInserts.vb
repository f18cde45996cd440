' Copies billing-code data between MySQL tables under a new code, looks up related price and dp
' rows, and writes records into the dp and mc-family tables. Every write builds a REPLACE INTO
' statement, passing each value through SqlStr inside single quotes, and runs it with My_EXECUTE
' on the shared myCon connection and WSREC.DBDir. sugaAdd and sugaAddH follow the same path: read
' the source ys/hys row, rewrite its code and dosage fields, save it, then copy each jk/hjk row
' under the new code, and finally write one yj/hyj row from the results. dpCodeSeek can fall
' through to dpCodeInsert, which numbers the new row with maxDpCodeSeek and saves it with
' dpTableInsert. dpGasanSeek turns two-character slices of a dp row's dp_chamgo into a percentage
' surcharge.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports MySql.Data.MySqlClient

Partial Module modOtherConversion

    ''' <summary>
    ''' Concatenating with "" first turns Nothing or DBNull into an empty string, so CStr never sees
    ''' a null. MySqlHelper.EscapeString then escapes quotes and backslashes so the value can sit
    ''' between the single quotes the callers add.
    ''' </summary>
    Private Function SqlStr(v As Object) As String
        Return MySqlHelper.EscapeString(CStr(v & ""))
    End Function

    ''' <summary>
    ''' REPLACE INTO makes MySQL delete any row with the same primary or unique key and insert this
    ''' one, so running the conversion again overwrites rows instead of failing on duplicates.
    ''' </summary>
    Public Sub hjkTableInsert(hjkR As hjkRecord)
        Dim SQL As String = " REPLACE INTO hjk "

        SQL &= " ( jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_engmyung, jk_tejang, jk_bogu, jk_bogasan, jk_jbgu, jk_jbgasan, jk_sjgu, jk_sjgasan, jk_gHcheck, jk_smcheck, "
        SQL &= " jk_naicheck, jk_xraycheck, jk_macheck, jk_ycodecheck, jk_bodanga, jk_bokdanga, jk_bosdanga, jk_jbdanga, jk_jbkdanga, jk_jbsdanga, jk_ildanga, "
        SQL &= " jk_noincheck, jk_extend, jk_daeche, jk_username, jk_addPct, jk_minusPct, jk_dur, jk_age, jk_agedanwi, jk_etc1, jk_etc2, jk_etc3 ) "

        SQL &= " VALUES ( "
        SQL &= " '" & SqlStr(hjkR.Code) & "', '" & SqlStr(hjkR.Ymd) & "', '" & SqlStr(hjkR.yCode) & "', '" & SqlStr(hjkR.korMyung) & "', '" & SqlStr(hjkR.engMyung) & "', '" & SqlStr(hjkR.Tejang) & "', '" & SqlStr(hjkR.boGu) & "', '" & SqlStr(hjkR.boGasan) & "', "
        SQL &= " '" & SqlStr(hjkR.jbGu) & "', '" & SqlStr(hjkR.jbGasan) & "', '" & SqlStr(hjkR.sjGu) & "', '" & SqlStr(hjkR.sjGasan) & "', '" & SqlStr(hjkR.GhCheck) & "', '" & SqlStr(hjkR.SmCheck) & "', '" & SqlStr(hjkR.NaiCheck) & "', "
        ' jk_bokdanga, jk_bosdanga, jk_jbkdanga and jk_jbsdanga are written as the literal '0'
        ' whatever the record holds, so only the base, jb and il prices are carried over.
        SQL &= " '" & SqlStr(hjkR.XrayCheck) & "', '" & SqlStr(hjkR.MaCheck) & "', '" & SqlStr(hjkR.yCodeCheck) & "', '" & SqlStr(hjkR.BoDanga) & "', '0', '0', '" & SqlStr(hjkR.jbDanga) & "', '0', '0', '" & SqlStr(hjkR.IlDanga) & "', "
        SQL &= " '" & SqlStr(hjkR.NoinCheck) & "', '" & SqlStr(hjkR.Extend) & "', '" & SqlStr(hjkR.Daeche) & "', '" & SqlStr(hjkR.Username) & "', '" & SqlStr(hjkR.AddPct) & "', '" & SqlStr(hjkR.MinusPct) & "', '" & SqlStr(hjkR.Dur) & "', "
        SQL &= " '" & SqlStr(hjkR.Age) & "', '" & SqlStr(hjkR.ageDanwi) & "', '" & SqlStr(hjkR.Etc1) & "', '" & SqlStr(hjkR.Etc2) & "', '" & SqlStr(hjkR.Etc3) & "' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Builds the hyj row from two sources: code, dosage and classification fields come from the
    ''' hys record, and name, price and date fields come from the hjk record, which sugaAddH passes
    ''' as the last hjk row it copied.
    ''' </summary>
    Public Sub hyjTableInsert(hysR As hysRecord, hjkR As hjkRecord)
        Dim SQL As String = " REPLACE INTO hyj "

        SQL &= " ( ys_code, jk_ycode, jk_kormyung, ys_hcode, ys_mcode, jk_bodanga, jk_tejang, ys_yewe, jk_bogu, jk_bogasan, jk_ymd, ys_jungji, ys_bunryu, ys_yakgu, ys_wechk, ys_hchk, "
        SQL &= " ys_notldrg, ys_bigup, ys_bohoon, ys_jinchal, ys_notjumsu, ys_basis, ys_etc1, ys_etc2, ys_etc3 ) "

        SQL &= " VALUES ( "
        ' hmCode is split by position: the first two characters go to ys_hcode and characters 3–4
        ' go to ys_mcode, so "AB12" gives "AB" and "12". A shorter hmCode leaves ys_mcode empty or
        ' short.
        SQL &= " '" & SqlStr(hysR.Code) & "', '" & SqlStr(hjkR.yCode) & "', '" & SqlStr(hjkR.korMyung) & "', '" & SqlStr(Left(hysR.hmCode, 2)) & "', '" & SqlStr(Mid(hysR.hmCode, 3, 2)) & "', '" & SqlStr(hjkR.BoDanga) & "', "
        SQL &= " '" & SqlStr(hjkR.Tejang) & "', '" & SqlStr(hysR.Yewe) & "', '" & SqlStr(hjkR.boGu) & "', '" & SqlStr(hjkR.boGasan) & "', '" & SqlStr(hjkR.Ymd) & "', '" & SqlStr(hysR.Jungji) & "', '" & SqlStr(hysR.Bunryu) & "', "
        SQL &= " '" & SqlStr(hysR.Yakgu) & "', '" & SqlStr(hysR.WeChk) & "', '" & SqlStr(hysR.hChk) & "', '" & SqlStr(hysR.notLDRG) & "', '" & SqlStr(hysR.Bigup) & "', '" & SqlStr(hysR.boHoon) & "', '" & SqlStr(hysR.Jinchal) & "', "
        ' ys_etc1 to ys_etc3 are always written empty.
        SQL &= " '" & SqlStr(hysR.notJumsu) & "', '" & SqlStr(hysR.Basis) & "', '', '', '' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Copies the ys row and every jk row found under yCode to the code ysCode, then writes one yj
    ''' row. Sutakgu, Sutakkiho, Ilto, Haesu and Chongto replace the copied ys values. boGu replaces
    ''' the three category fields only when not blank, while Gasan always replaces the three add-on
    ''' fields, even when blank.
    ''' </summary>
    Public Sub sugaAdd(ysCode As String, yCode As String, Sutakgu As String, Sutakkiho As String, boGu As String, Gasan As String, Ilto As String, Haesu As String, Chongto As String)

        Dim SQL As String
        Dim mySet As DataTable
        Dim ysR As YsRecord = Nothing
        Dim jkR As JkRecord = Nothing

        SQL = " SELECT * FROM ys "
        SQL &= " WHERE ys_code = '" & SqlStr(yCode) & "' "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        ' Without a source ys row nothing is written at all, not even the jk copies, because the
        ' sub returns here.
        If mySet.Rows.Count < 1 Then
            mySet = Nothing
            Exit Sub
        Else
            ysR = ysReadFromDr(mySet.Rows(0))

            ' Code, Sutakgu and Sutakkiho are trimmed, while Ilto, Haesu and Chongto are stored
            ' exactly as passed.
            ysR.Code = Trim(ysCode)
            ysR.Sutakgu = Trim(Sutakgu)
            ysR.Yoyangno = Trim(Sutakkiho)
            ysR.Ilto = Ilto
            ysR.Haesu = Haesu
            ysR.Day = Chongto

            ysTableInsert(ysR)
        End If
        mySet = Nothing

        ' jkR is initialized before the lookup, so if yCode has no jk rows, yjTableInsert still
        ' gets an empty, initialized jk record.
        jkR.Initialize()

        SQL = " SELECT * FROM jk "
        SQL &= " WHERE jk_code = '" & SqlStr(yCode) & "' "
        SQL &= " ORDER BY jk_ymd ASC "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        If mySet.Rows.Count < 1 Then
            mySet = Nothing
        Else
            ' Rows come in ascending jk_ymd order, so after the loop jkR holds the latest-dated jk
            ' row. That is the row yjTableInsert uses.
            For Each mokRow As DataRow In mySet.Rows
                jkR = jkReadFromDr(mokRow)

                jkR.Code = ysCode
                ' Blank or whitespace-only boGu keeps the category copied from the source row, but
                ' the Gasan lines below have no such check and always overwrite.
                If Trim(boGu) <> "" Then jkR.boGu = Trim(boGu)
                jkR.BoGasan = Trim(Gasan)
                If Trim(boGu) <> "" Then jkR.jbGu = Trim(boGu)
                jkR.JbGasan = Trim(Gasan)
                If Trim(boGu) <> "" Then jkR.sjGu = Trim(boGu)
                jkR.SjGasan = Trim(Gasan)

                jkTableInsert(jkR)
            Next
            mySet = Nothing
        End If

        ' ysR here is always the rewritten ys record, because the sub has already returned when no
        ' ys row was found.
        yjTableInsert(ysR, jkR)

    End Sub

    ''' <summary>
    ''' Does the same copy as sugaAdd on the hys/hjk/hyj tables. A numeric yCode is matched as an
    ''' eight-digit zero-padded string, so "123" looks up "00000123". Any other yCode is escaped and
    ''' matched as given.
    ''' </summary>
    Public Sub sugaAddH(ysCode As String, yCode As String, Sutakgu As String, Sutakkiho As String, boGu As String, Gasan As String, Ilto As String, Haesu As String, Chongto As String)

        Dim SQL As String
        Dim mySet As DataTable
        Dim hysR As hysRecord = Nothing
        Dim hjkR As hjkRecord = Nothing

        SQL = " SELECT * FROM hys "
        ' Val drops any surrounding spaces and Format pads to at least eight digits. The padded
        ' value is built only from digits, so it is not passed through SqlStr.
        If IsNumeric(yCode) Then
            SQL &= " WHERE ys_code = '" & Format(Val(yCode), "00000000") & "' "
        Else
            SQL &= " WHERE ys_code = '" & SqlStr(yCode) & "' "
        End If


        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        If mySet.Rows.Count < 1 Then
            mySet = Nothing
            Exit Sub
        Else
            ' The hys row keeps every field read by hysReadFromDr except the six overwritten
            ' below, and it is saved before any hjk row is touched.
            hysR = hysReadFromDr(mySet.Rows(0))

            hysR.Code = Trim(ysCode)
            hysR.sutakGu = Trim(Sutakgu)
            hysR.Yoyangno = Trim(Sutakkiho)
            hysR.Ilto = Ilto
            hysR.Haesu = Haesu
            hysR.Day = Chongto

            hysTableInsert(hysR)
        End If
        mySet = Nothing

        ' hjkR is initialized for the same reason as in sugaAdd: with no hjk rows, hyjTableInsert
        ' gets the empty record.
        hjkR.Initialize()

        SQL = " SELECT * FROM hjk "
        If IsNumeric(yCode) Then
            SQL &= " WHERE jk_code = '" & Format(Val(yCode), "00000000") & "' "
        Else
            SQL &= " WHERE jk_code = '" & SqlStr(yCode) & "' "
        End If

        SQL &= " ORDER BY jk_ymd ASC "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        If mySet.Rows.Count < 1 Then
            mySet = Nothing
        Else
            ' Each hjk row is written back under ysCode with hjkTableInsert. Because of the
            ' ascending date order, the last one also supplies the price and date fields of the
            ' hyj row.
            For Each mokRow As DataRow In mySet.Rows
                hjkR = hjkReadFromDr(mokRow)

                hjkR.Code = ysCode
                If Trim(boGu) <> "" Then hjkR.boGu = Trim(boGu)
                hjkR.boGasan = Trim(Gasan)
                If Trim(boGu) <> "" Then hjkR.jbGu = Trim(boGu)
                hjkR.jbGasan = Trim(Gasan)
                If Trim(boGu) <> "" Then hjkR.sjGu = Trim(boGu)
                hjkR.sjGasan = Trim(Gasan)

                hjkTableInsert(hjkR)
            Next
            mySet = Nothing
        End If

        ' hysR is the rewritten hys record, and hjkR is the latest-dated hjk row or the empty
        ' record from Initialize.
        hyjTableInsert(hysR, hjkR)

    End Sub

    ''' <summary>
    ''' Returns, through its ByRef arguments, the classification, ingredient and site of the latest
    ''' yakga row for yCode, whatever its date. All three become empty strings when no row exists.
    ''' </summary>
    Public Sub yakgaSeekFromYs(yCode As String, ByRef Bunryu As String, ByRef Sungbun As String, ByRef siteCode As String)
        Dim SQL As String
        Dim mySet As DataTable

        SQL = " SELECT ya_bunryu, ya_sungbun, ya_site FROM yakga "
        SQL &= " WHERE ya_code = '" & SqlStr(yCode) & "' "
        ' Sorting by ya_ymd descending with LIMIT 1 keeps only the most recent row.
        SQL &= " ORDER BY ya_ymd DESC "
        SQL &= " LIMIT 1 "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        If mySet.Rows.Count < 1 Then
            Bunryu = ""
            Sungbun = ""
            siteCode = ""
        Else
            Bunryu = Trim(mySet.Rows(0)("ya_bunryu") & "")
            Sungbun = Trim(mySet.Rows(0)("ya_sungbun") & "")
            siteCode = Trim(mySet.Rows(0)("ya_site") & "")
        End If

        mySet = Nothing
    End Sub

    ''' <summary>
    ''' Returns, through its ByRef arguments, the values of the most recent yakga row whose ya_ymd
    ''' is on or before Ymd. For example, with rows dated 20200101 and 20220101 and Ymd 20210615,
    ''' the 20200101 row is used.
    ''' </summary>
    Public Sub yakgaSeekFromJk(yCode As String, Ymd As String, ByRef Tejang As String, ByRef Dur As String, ByRef Age As String, ByRef ageDanwi As String, ByRef boKDanga As String)
        Dim SQL As String
        Dim mySet As DataTable

        SQL = " SELECT ya_danga, ya_tejang, ya_dur, ya_age, ya_agedanwi FROM yakga "
        SQL &= " WHERE ya_code = '" & SqlStr(yCode) & "' "
        SQL &= " AND ya_ymd <= '" & SqlStr(Ymd) & "' "
        SQL &= " ORDER BY ya_ymd DESC "
        SQL &= " LIMIT 1 "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        ' Tejang and boKDanga are String parameters, and with Option Strict off the number 0 is
        ' stored as "0".
        If mySet.Rows.Count < 1 Then
            Tejang = 0
            Dur = ""
            Age = ""
            ageDanwi = ""
            boKDanga = 0
        Else
            Tejang = 0
            ' A non-numeric or empty ya_tejang stays "0". A numeric one is converted to Double and
            ' back to its string form, so "05" becomes "5".
            If IsNumeric(Trim(mySet.Rows(0)("ya_tejang") & "")) Then
                Tejang = CDbl(Trim(mySet.Rows(0)("ya_tejang") & ""))
            End If
            Dur = Trim(mySet.Rows(0)("ya_dur") & "")
            Age = Trim(mySet.Rows(0)("ya_age") & "")
            ageDanwi = Trim(mySet.Rows(0)("ya_agedanwi") & "")
            ' Unlike the other fields, ya_danga is not trimmed. A null becomes an empty string
            ' through the concatenation.
            boKDanga = mySet.Rows(0)("ya_danga") & ""
        End If

        mySet = Nothing
    End Sub
    ''' <summary>
    ''' Returns the trimmed dp_yoyangkiho of the dp row for the given gubun and code, or an empty
    ''' string when there is no such row. It does the reverse lookup of dpCodeSeek.
    ''' </summary>
    Public Function dpYoyangkihoSeek(dpGubun As String, dpCode As String) As String
        Dim SQL As String
        Dim mySet As DataTable

        SQL = " SELECT * FROM dp "
        SQL &= " WHERE dp_gubun= '" & SqlStr(dpGubun) & "' "
        SQL &= " AND dp_code = '" & SqlStr(dpCode) & "' "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        If mySet.Rows.Count < 1 Then
            dpYoyangkihoSeek = ""
        Else
            dpYoyangkihoSeek = Trim(mySet.Rows(0)("dp_yoyangkiho") & "")

        End If

        mySet = Nothing

    End Function

    ''' <summary>
    ''' Finds the dp_code registered for a gubun and yoyangkiho. If there is none and isAdd is True,
    ''' it creates the row through dpCodeInsert and returns the new code instead of "".
    ''' </summary>
    Public Function dpCodeSeek(dpGubun As String, Yoyangkiho As String, Optional isAdd As Boolean = False) As String
        Dim SQL As String
        Dim mySet As DataTable

        SQL = " SELECT * FROM dp "
        SQL &= " WHERE dp_gubun= '" & SqlStr(dpGubun) & "' "
        SQL &= " AND dp_yoyangkiho = '" & SqlStr(Yoyangkiho) & "' "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        ' With several matching rows, the first row returned is used.
        If mySet.Rows.Count < 1 Then
            If Not isAdd Then
                dpCodeSeek = ""
            Else
                dpCodeSeek = dpCodeInsert(dpGubun, Yoyangkiho)
            End If
        Else
            dpCodeSeek = Trim(mySet.Rows(0)("dp_code") & "")
        End If

        mySet = Nothing
    End Function
    ''' <summary>
    ''' Creates a dp row under the next free code for dpGubun and returns that code. Only the gubun,
    ''' code, yoyangkiho, name and, for some gubuns, chamgo fields are set. Everything else keeps
    ''' its Initialize value.
    ''' </summary>
    Public Function dpCodeInsert(dpGubun As String, dpYoyangkiho As String, Optional dpMyung As String = "", Optional hosGubun As String = "", Optional Ymd As String = "") As String
        Dim dpR As dpRecord

        dpR = Nothing

        ' When no hosGubun is given, the third character of the yoyangkiho is used. For example,
        ' "12345678" gives "3".
        If Trim(hosGubun) = "" Then hosGubun = Mid(dpYoyangkiho, 3, 1)

        dpR.Initialize()

        dpR.Gubun = dpGubun
        ' The code comes from the current maximum plus one. Two inserts for the same gubun between
        ' this read and the REPLACE would get the same code, and the second would overwrite the
        ' first.
        dpR.Code = maxDpCodeSeek(dpGubun)
        dpR.Yoyangkiho = dpYoyangkiho
        dpR.Myung = dpMyung
        ' This is a string comparison, so two-digit gubuns "04" and above, such as "05" or "10",
        ' get a chamgo from baseJumsuSeek, while "01" to "03" leave it at its initialized value.
        If Trim(dpR.Gubun) >= "04" Then dpR.Chamgo = baseJumsuSeek(hosGubun)
        dpTableInsert(dpR)
        dpCodeInsert = dpR.Code

    End Function
    ''' <summary>
    ''' Returns the next dp_code for a gubun as at least two digits: the highest existing code plus
    ''' one, or "01" when the gubun has no rows.
    ''' </summary>
    Public Function maxDpCodeSeek(dpGubun As String) As String
        Dim SQL As String
        Dim mySet As DataTable

        ' IFNULL makes the query return 0 instead of NULL when the gubun has no rows, so the query
        ' always yields one row and the "01" branch below is only a fallback.
        SQL = " SELECT IFNULL(MAX(dp_code), 0) AS dpcode FROM dp "
        SQL &= " WHERE dp_gubun = '" & SqlStr(dpGubun) & "' "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        If mySet.Rows.Count < 1 Then
            maxDpCodeSeek = "01"
        Else
            ' Val reads the leading number of the text and Format pads to two digits. For example,
            ' a maximum of "07" gives "08" and a maximum of 0 gives "01". "99" gives "100",
            ' because "00" sets only the minimum width.
            maxDpCodeSeek = Format(Val(Trim(mySet.Rows(0)("dpcode") & "")) + 1, "00")
        End If

    End Function

    ''' <summary>
    ''' True when at least one dp row has the given gubun and code.
    ''' </summary>
    Public Function dpExist(dpGubun As String, dpCode As String) As Boolean
        Dim SQL As String

        SQL = " SELECT * FROM dp "
        SQL &= " WHERE dp_gubun= '" & SqlStr(dpGubun) & "' "
        SQL &= " AND dp_code = '" & SqlStr(dpCode) & "' "

        If My_SELECT(myCon, SQL, WSREC.DBDir).Rows.Count < 1 Then
            dpExist = False
        Else
            dpExist = True
        End If

    End Function

    ''' <summary>
    ''' Writes all twelve dp columns from the record. REPLACE INTO overwrites any row with the same
    ''' key, which dpCodeInsert relies on when it saves new rows.
    ''' </summary>
    Public Sub dpTableInsert(dpR As dpRecord)
        Dim SQL As String = " REPLACE INTO dp "

        SQL &= " ( dp_gubun, dp_code, dp_yoyangkiho, dp_myung, dp_chamgo, dp_autoseek, dp_homepage, dp_id, dp_password, dp_etc1, dp_etc2, dp_etc3 ) "

        SQL &= " VALUES ( "
        SQL &= " '" & SqlStr(dpR.Gubun) & "', '" & SqlStr(dpR.Code) & "', '" & SqlStr(dpR.Yoyangkiho) & "', '" & SqlStr(dpR.Myung) & "', '" & SqlStr(dpR.Chamgo) & "', '" & SqlStr(dpR.autoSeek) & "', '" & SqlStr(dpR.Homepage) & "', "
        SQL &= " '" & SqlStr(dpR.ID) & "', '" & SqlStr(dpR.Password) & "', '" & SqlStr(dpR.Etc1) & "', '" & SqlStr(dpR.Etc2) & "', '" & SqlStr(dpR.Etc3) & "' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Returns Ilto raised by a whole-number percentage stored in the dp row's dp_chamgo. Only
    ''' gubuns "04", "05" and "06" are looked up; for any other gubun, or when no row or no numeric
    ''' slice is found, the surcharge is 0 and Ilto comes back unchanged.
    ''' </summary>
    Public Function dpGasanSeek(dpGubun As String, dpCode As String, Ilto As Double, Yuhyung As String) As Double
        Dim SQL As String
        Dim mySet As DataTable
        Dim Gasan As Integer = 0


        SQL = " SELECT dp_chamgo FROM dp "
        SQL &= " WHERE dp_gubun = '" & SqlStr(dpGubun) & "' "
        SQL &= " AND dp_code = '" & SqlStr(dpCode) & "' "

        mySet = My_SELECT(myCon, SQL, WSREC.DBDir)

        If mySet.Rows.Count > 0 Then
            ' dp_chamgo is read as a row of two-character percentages, and Yuhyung picks which
            ' one. For example, with chamgo "1020304050" and Yuhyung "06", characters 5–6 give
            ' "30", so an Ilto of 100 returns 100 * (1 + 30/100) = 130.
            If Trim(dpGubun) = "04" Or Trim(dpGubun) = "05" Or Trim(dpGubun) = "06" Then
                Dim Jumsu As String

                Jumsu = Trim(mySet.Rows(0)("dp_chamgo") & "")

                ' Yuhyung "05" to "08" select characters 3–4, 5–6, 7–8 and 9–10. Any other value,
                ' including blank, uses the first two characters.
                If Trim(Yuhyung) = "05" Then
                    Jumsu = Mid(Jumsu, 3, 2)
                ElseIf Trim(Yuhyung) = "06" Then
                    Jumsu = Mid(Jumsu, 5, 2)
                ElseIf Trim(Yuhyung) = "07" Then
                    Jumsu = Mid(Jumsu, 7, 2)
                ElseIf Trim(Yuhyung) = "08" Then
                    Jumsu = Mid(Jumsu, 9, 2)
                Else
                    Jumsu = Left(Jumsu, 2)
                End If

                ' A slice that is too short or not a number, such as "" from a short chamgo,
                ' leaves Gasan at 0. A numeric slice is converted to the Integer Gasan.
                If IsNumeric(Jumsu) Then

                    Gasan = Trim(Jumsu)

                End If

            End If
        End If

        mySet.Dispose()
        mySet = Nothing

        ' Gasan / 100 is floating-point division, so a Gasan of 15 multiplies Ilto by 1.15.
        dpGasanSeek = Ilto * (1 + Gasan / 100)

    End Function

    ''' <summary>
    ''' Writes an mc record to the mc table with all 25 columns, including mc_etc4 to mc_etc10.
    ''' hmcTableInsert uses the same record type for hmc but writes mc_chejil and mc_bigo and only
    ''' mc_etc4 to mc_etc6.
    ''' </summary>
    Public Sub mcTableInsert(mcR As mcRecord)
        Dim SQL As String = " REPLACE INTO mc "

        SQL &= " ( mc_code, mc_jinchal, mc_hmcode, mc_jungji, mc_myung, mc_username, mc_chk, mc_bu, mc_etc1, mc_etc2, mc_etc3, mc_grpcheck, mc_lgroup, mc_lgroupname, mc_mgroup, "
        SQL &= " mc_mgroupname, mc_sgroup, mc_sgroupname, mc_etc4, mc_etc5, mc_etc6, mc_etc7, mc_etc8, mc_etc9, mc_etc10 ) "

        SQL &= " VALUES ( "
        SQL &= " '" & SqlStr(mcR.Code) & "', '" & SqlStr(mcR.Jinchal) & "', '" & SqlStr(mcR.HmCode) & "', '" & SqlStr(mcR.Jungji) & "', '" & SqlStr(mcR.Myung) & "', '" & SqlStr(mcR.UserName) & "', '" & SqlStr(mcR.Chk) & "', '" & SqlStr(mcR.Bu) & "', '" & SqlStr(mcR.Etc1) & "', "
        SQL &= " '" & SqlStr(mcR.Etc2) & "', '" & SqlStr(mcR.Etc3) & "', '" & SqlStr(mcR.grpCheck) & "', '" & SqlStr(mcR.Lgroup) & "', '" & SqlStr(mcR.LgroupName) & "', '" & SqlStr(mcR.Mgroup) & "', '" & SqlStr(mcR.MgroupName) & "', '" & SqlStr(mcR.Sgroup) & "', "
        SQL &= " '" & SqlStr(mcR.SgroupName) & "', '" & SqlStr(mcR.Etc4) & "', '" & SqlStr(mcR.Etc5) & "', '" & SqlStr(mcR.Etc6) & "', '" & SqlStr(mcR.Etc7) & "', '" & SqlStr(mcR.Etc8) & "', '" & SqlStr(mcR.Etc9) & "', '" & SqlStr(mcR.Etc10) & "' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Dup is written as a bare value outside quotes and without SqlStr, so its text must already
    ''' be a valid SQL number. The other three columns are quoted and escaped.
    ''' </summary>
    Public Sub mccTableInsert(mccR As mccRecord)
        Dim SQL As String = " REPLACE INTO mcc "

        SQL &= " ( cc_mccode, cc_gubun, cc_dup, cc_myung ) "

        SQL &= " VALUES ( "
        SQL &= " '" & SqlStr(mccR.mcCode) & "', '" & SqlStr(mccR.Gubun) & "', " & mccR.Dup & ", '" & SqlStr(mccR.Myung) & "' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' mce_dup is written without quotes like cc_dup in mccTableInsert, and every other column is
    ''' quoted and escaped. Compared with hmceTableInsert, this table has no basis, secode, chim or
    ''' hyul columns.
    ''' </summary>
    Public Sub mceTableInsert(mceR As mceRecord)
        Dim SQL As String = " REPLACE INTO mce "

        SQL &= " ( mce_code, mce_index, mce_yscode, mce_dup, mce_yewe, mce_gupyeo, mce_ilto, mce_chongto, mce_haesu, mce_yongbup, mce_username, mce_etc1, mce_etc2, mce_etc3, mce_chamgo, "
        SQL &= " mce_etc4, mce_etc5, mce_etc6 ) "

        SQL &= " VALUES ( "
        SQL &= " '" & SqlStr(mceR.Code) & "', '" & SqlStr(mceR.Index) & "', '" & SqlStr(mceR.ysCode) & "', " & mceR.Dup & ", '" & SqlStr(mceR.Yewe) & "', '" & SqlStr(mceR.Gupyeo) & "', '" & SqlStr(mceR.ilto) & "', '" & SqlStr(mceR.chongto) & "', '" & SqlStr(mceR.Haesu) & "', '" & SqlStr(mceR.Yongbup) & "', "
        SQL &= " '" & SqlStr(mceR.UserName) & "', '" & SqlStr(mceR.Etc1) & "', '" & SqlStr(mceR.Etc2) & "', '" & SqlStr(mceR.Etc3) & "', '" & SqlStr(mceR.Chamgo) & "', '" & SqlStr(mceR.Etc4) & "', '" & SqlStr(mceR.Etc5) & "', '" & SqlStr(mceR.Etc6) & "' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Takes the same mcRecord as mcTableInsert but targets hmc, so Chejil and Bigo must be filled
    ''' for this table, and Etc7 to Etc10 are not stored.
    ''' </summary>
    Public Sub hmcTableInsert(mcR As mcRecord)
        Dim SQL As String = " REPLACE INTO hmc "

        SQL &= " ( mc_code, mc_jinchal, mc_hmcode, mc_jungji, mc_myung, mc_username, mc_chk, mc_bu, mc_etc1, mc_etc2, mc_etc3, mc_grpcheck, mc_lgroup, mc_lgroupname, mc_mgroup, mc_mgroupname, "
        SQL &= " mc_sgroup, mc_sgroupname, mc_chejil, mc_bigo, mc_etc4, mc_etc5, mc_etc6 ) "

        SQL &= " VALUES ( "
        SQL &= " '" & SqlStr(mcR.Code) & "', '" & SqlStr(mcR.Jinchal) & "', '" & SqlStr(mcR.HmCode) & "', '" & SqlStr(mcR.Jungji) & "', '" & SqlStr(mcR.Myung) & "', '" & SqlStr(mcR.UserName) & "', '" & SqlStr(mcR.Chk) & "', '" & SqlStr(mcR.Bu) & "', '" & SqlStr(mcR.Etc1) & "', "
        SQL &= " '" & SqlStr(mcR.Etc2) & "', '" & SqlStr(mcR.Etc3) & "', '" & SqlStr(mcR.grpCheck) & "', '" & SqlStr(mcR.Lgroup) & "', '" & SqlStr(mcR.LgroupName) & "', '" & SqlStr(mcR.Mgroup) & "', '" & SqlStr(mcR.MgroupName) & "', '" & SqlStr(mcR.Sgroup) & "', "
        SQL &= " '" & SqlStr(mcR.SgroupName) & "', '" & SqlStr(mcR.Chejil) & "', '" & SqlStr(mcR.Bigo) & "', '" & SqlStr(mcR.Etc4) & "', '" & SqlStr(mcR.Etc5) & "', '" & SqlStr(mcR.Etc6) & "' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Same as mccTableInsert but writes to hmcc. Dup again goes in unquoted, so it must be numeric
    ''' text.
    ''' </summary>
    Public Sub hmccTableInsert(mccR As mccRecord)
        Dim SQL As String = " REPLACE INTO hmcc "

        SQL &= " ( cc_mccode, cc_gubun, cc_dup, cc_myung ) "

        SQL &= " VALUES ( "
        SQL &= " '" & SqlStr(mccR.mcCode) & "', '" & SqlStr(mccR.Gubun) & "', " & mccR.Dup & ", '" & SqlStr(mccR.Myung) & "' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Writes an mce record to hmce. Besides the mce columns it stores Basis, Secode, Chim and
    ''' Hyul1 to Hyul3, with Dup unquoted as in mceTableInsert.
    ''' </summary>
    Public Sub hmceTableInsert(mceR As mceRecord)
        Dim SQL As String = " REPLACE INTO hmce "

        SQL &= " ( mce_code, mce_index, mce_yscode, mce_dup, mce_basis, mce_secode, mce_yewe, mce_gupyeo, mce_ilto, mce_chongto, mce_haesu, mce_yongbup, mce_chim, mce_hyul1, mce_hyul2, mce_hyul3, "
        SQL &= " mce_username, mce_etc1, mce_etc2, mce_etc3, mce_chamgo, mce_etc4, mce_etc5, mce_etc6 ) "

        SQL &= " VALUES ( "
        SQL &= " '" & SqlStr(mceR.Code) & "', '" & SqlStr(mceR.Index) & "', '" & SqlStr(mceR.ysCode) & "', " & mceR.Dup & ", '" & SqlStr(mceR.Basis) & "', '" & SqlStr(mceR.Secode) & "', '" & SqlStr(mceR.Yewe) & "', '" & SqlStr(mceR.Gupyeo) & "', '" & SqlStr(mceR.ilto) & "', '" & SqlStr(mceR.chongto) & "', "
        SQL &= " '" & SqlStr(mceR.Haesu) & "', '" & SqlStr(mceR.Yongbup) & "', '" & SqlStr(mceR.Chim) & "', '" & SqlStr(mceR.Hyul1) & "', '" & SqlStr(mceR.Hyul2) & "', '" & SqlStr(mceR.Hyul3) & "', '" & SqlStr(mceR.UserName) & "', '" & SqlStr(mceR.Etc1) & "', '" & SqlStr(mceR.Etc2) & "', '" & SqlStr(mceR.Etc3) & "', "
        SQL &= " '" & SqlStr(mceR.Chamgo) & "', '" & SqlStr(mceR.Etc4) & "', '" & SqlStr(mceR.Etc5) & "', '" & SqlStr(mceR.Etc6) & "' ) "

        My_EXECUTE(myCon, SQL, WSREC.DBDir)
    End Sub


End Module
