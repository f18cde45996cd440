' Looks up single values in MySQL tables and converts rows into records. Each lookup builds a
' SELECT by joining escaped string literals, runs it with My_SELECT on the shared myCon connection
' and WSREC.DBDir, and reads only the first returned row. When nothing matches, it returns 0 or an
' empty string instead of raising an error. Two helpers need no query: birthDaySeek builds an
' eight-digit date from an ID string, and ysReadFromDr copies a DataRow that the caller has
' already fetched into a YsRecord.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports MySql.Data.MySqlClient

Partial Module modOtherConversion
    ''' <summary>
    ''' Turns Nothing into an empty string, then escapes quote and backslash characters with
    ''' MySqlHelper.EscapeString. Every lookup below wraps its string arguments in this call so that
    ''' each value stays a single literal inside the surrounding single quotes.
    ''' </summary>
    Private Function SqlLiteral(ByVal value As String) As String
        Return MySqlHelper.EscapeString(If(value, ""))
    End Function

    ''' <summary>
    ''' Returns the trimmed pt_myung of the first pt row whose pt_post equals Post, or an empty
    ''' string when no row matches. The query has no ORDER BY, so when several rows match, the row
    ''' returned is not fixed.
    ''' </summary>
    Public Function ptMyungSeek(ByVal Post As String) As String
        Dim mySql As String
        Dim mydt As DataTable
        mySql = " SELECT pt_myung FROM pt "
        mySql = mySql & " WHERE pt_post = '" & SqlLiteral(Post) & "' "
        mydt = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mydt.Rows.Count < 1 Then
            ptMyungSeek = ""
        Else
            ' Concatenating with "" turns a DBNull column into an empty string before CStr, so a
            ' NULL pt_myung also yields "".
            ptMyungSeek = Trim(CStr(mydt.Rows(0)("pt_myung") & ""))
        End If
        mydt = Nothing
    End Function

    '20130711 수정(8자리 오류수정)
    Public Function birthDaySeek(ByVal Jumin As String) As String
        Dim Chk As String
        Dim gu As String
        ' The first six characters are the date digits, and the seventh character picks the
        ' century. For example, "850101" with a seventh character of "1" gives "19850101", and
        ' "030101" with "3" gives "20030101". With fewer than seven characters, the seventh
        ' character is empty and falls through to "19".
        Chk = Left(Jumin, 6)
        gu = Trim(Mid(Jumin, 7, 1))
        '내외국인구분 숫자일때
        If gu <> "0" AndAlso gu <> "9" Then
            ' The characters 3, 4, 7 and 8 select the 2000s, and every other value except 0 and 9
            ' selects the 1900s.
            If gu = "3" OrElse gu = "4" OrElse gu = "7" OrElse gu = "8" Then
                birthDaySeek = "20" & Chk
            Else
                birthDaySeek = "19" & Chk
            End If
        Else
            ' The characters 0 and 9 select the "18" prefix.
            birthDaySeek = "18" & Chk
        End If
    End Function

    ''' <summary>
    ''' Returns wj_auto for the first wj row with this chart value, or 0 when there is none. Callers
    ''' therefore cannot tell a real value of 0 from a missing row.
    ''' </summary>
    Public Function wjAutoSeek(ByVal Chart As String) As Double
        Dim mySql As String
        Dim mydt As DataTable
        mySql = " SELECT wj_auto FROM wj "
        mySql = mySql & " WHERE wj_chart = '" & SqlLiteral(Chart) & "' "
        mydt = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mydt.Rows.Count < 1 Then
            wjAutoSeek = 0
        Else
            wjAutoSeek = CDbl(mydt.Rows(0)("wj_auto"))
        End If
        mydt = Nothing
    End Function

    ''' <summary>
    ''' Returns wj_suname and also fills the ByRef Sex and birthDay arguments from the same row, so
    ''' a single query supplies all three values.
    ''' </summary>
    Public Function wjSunameSeek(ByVal Chart As String, Optional ByRef Sex As String = "",
                                                        Optional ByRef birthDay As String = "") As String
        Dim mySql As String
        Dim mydt As DataTable
        mySql = " SELECT wj_suname, wj_sex, wj_birthday FROM wj "
        mySql = mySql & " WHERE wj_chart = '" & SqlLiteral(Chart) & "' "
        mydt = My_SELECT(myCon, mySql, WSREC.DBDir)
        ' On a miss, the ByRef outputs are set to "" so that the caller does not keep values from
        ' an earlier lookup.
        If mydt.Rows.Count < 1 Then
            Sex = ""
            birthDay = ""
            wjSunameSeek = ""
        Else
            Sex = Trim(CStr(mydt.Rows(0)("wj_sex") & ""))
            birthDay = Trim(CStr(mydt.Rows(0)("wj_birthday") & ""))
            wjSunameSeek = Trim(CStr(mydt.Rows(0)("wj_suname") & ""))
        End If
        mydt = Nothing
    End Function


    ''' <summary>
    ''' All three conditions must match: chart, chymd and yuhyung. The first matching bh_auto is
    ''' returned, or 0 when no row matches.
    ''' </summary>
    Public Function bhAutoSeek(ByVal Chart As String, ByVal Chymd As String, ByVal Yuhyung As String) As Double
        Dim mySql As String
        Dim mydt As DataTable
        mySql = " SELECT bh_auto FROM bh "
        mySql = mySql & " WHERE bh_chart = '" & SqlLiteral(Chart) & "' "
        mySql = mySql & " AND bh_chymd = '" & SqlLiteral(Chymd) & "' "
        mySql = mySql & " AND bh_yuhyung = '" & SqlLiteral(Yuhyung) & "' "
        mydt = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mydt.Rows.Count < 1 Then
            bhAutoSeek = 0
        Else
            ' Option Strict Off lets the column value convert to Double implicitly here and in the
            ' similar lookups below.
            bhAutoSeek = mydt.Rows(0)("bh_auto")
        End If
        mydt = Nothing
    End Function

    ''' <summary>
    ''' Finds it_auto by chart and ibymd together, returning 0 when there is no match.
    ''' </summary>
    Public Function itAutoSeek(ByVal Chart As String, ByVal Ibymd As String) As Double
        Dim mySql As String
        Dim mydt As DataTable
        mySql = " SELECT it_auto FROM it "
        mySql = mySql & " WHERE it_chart = '" & SqlLiteral(Chart) & "' "
        mySql = mySql & " AND it_ibymd = '" & SqlLiteral(Ibymd) & "' "
        mydt = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mydt.Rows.Count < 1 Then
            itAutoSeek = 0
        Else
            itAutoSeek = mydt.Rows(0)("it_auto")
        End If
        mydt = Nothing
    End Function

    ''' <summary>
    ''' Finds ch_auto in ich by matching itAuto together with five string keys. It returns 0 when
    ''' any one of them fails to match.
    ''' </summary>
    Public Function ichAutoSeek(ByVal itAuto As Double, ByVal Saup As String,
                                                        ByVal Chart As String, ByVal Ibymd As String,
                                                        ByVal Yuhyung As String, ByVal Startymd As String) As Double
        Dim mySql As String
        Dim mydt As DataTable
        mySql = " SELECT ch_auto FROM ich "
        ' itAuto is written into the SQL as an unquoted number, so it is compared numerically
        ' rather than as text.
        mySql = mySql & " WHERE ch_itauto = " & itAuto & " "
        mySql = mySql & " AND ch_chart = '" & SqlLiteral(Chart) & "' "
        mySql = mySql & " AND ch_ibymd = '" & SqlLiteral(Ibymd) & "' "
        mySql = mySql & " AND ch_saup = '" & SqlLiteral(Saup) & "' "
        mySql = mySql & " AND ch_yuhyung = '" & SqlLiteral(Yuhyung) & "' "
        mySql = mySql & " AND ch_startymd = '" & SqlLiteral(Startymd) & "' "
        mydt = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mydt.Rows.Count < 1 Then
            ichAutoSeek = 0
        Else
            ichAutoSeek = mydt.Rows(0)("ch_auto")
        End If
        mydt = Nothing
    End Function

    ''' <summary>
    ''' Finds bsh_auto by itAuto, chart, ibymd and ymd. The itAuto value is compared as an unquoted
    ''' number, and 0 means there is no match.
    ''' </summary>
    Public Function bshAutoSeek(ByVal itAuto As Double,
                                                        ByVal Chart As String, ByVal Ibymd As String,
                                                        ByVal Ymd As String) As Double
        Dim mySql As String
        Dim mydt As DataTable
        mySql = " SELECT bsh_auto FROM bsh "
        mySql = mySql & " WHERE bsh_itauto = " & itAuto & " "
        mySql = mySql & " AND bsh_chart = '" & SqlLiteral(Chart) & "' "
        mySql = mySql & " AND bsh_ibymd = '" & SqlLiteral(Ibymd) & "' "
        mySql = mySql & " AND bsh_ymd = '" & SqlLiteral(Ymd) & "' "
        mydt = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mydt.Rows.Count < 1 Then
            bshAutoSeek = 0
        Else
            bshAutoSeek = mydt.Rows(0)("bsh_auto")
        End If
        mydt = Nothing
    End Function

    ''' <summary>
    ''' Finds ldl_auto in ltcdrglist by six string keys and returns 0 when no row qualifies.
    ''' </summary>
    Public Function ldlAutoSeek(ByVal Saup As String, ByVal Chart As String, ByVal Yuhyung As String,
                                                    ByVal Ibymd As String, ByVal Startymd As String, ByVal Index As String) As Double
        Dim mySql As String
        Dim mydt As DataTable
        mySql = " SELECT ldl_auto FROM ltcdrglist"
        mySql = mySql & " WHERE ldl_saup = '" & SqlLiteral(Saup) & "' "
        mySql = mySql & " AND ldl_chart = '" & SqlLiteral(Chart) & "' "
        mySql = mySql & " AND ldl_yuhyung = '" & SqlLiteral(Yuhyung) & "' "
        mySql = mySql & " AND ldl_ibymd = '" & SqlLiteral(Ibymd) & "' "
        mySql = mySql & " AND ldl_startymd = '" & SqlLiteral(Startymd) & "' "
        mySql = mySql & " AND ldl_index = '" & SqlLiteral(Index) & "' "
        ' Rows with ldl_dc equal to '1' are skipped. Under SQL comparison rules, rows with a NULL
        ' ldl_dc also fail this test and are skipped as well.
        mySql = mySql & " AND ldl_dc <> '1' "
        mydt = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mydt.Rows.Count < 1 Then
            ldlAutoSeek = 0
        Else
            ldlAutoSeek = mydt.Rows(0)("ldl_auto")
        End If
        mydt = Nothing
    End Function

    ''' <summary>
    ''' Builds a YsRecord from a row that must contain every ys_ column named below. The DataRow
    ''' indexer throws when a named column is absent, so the source query has to select all of them.
    ''' </summary>
    Public Function ysReadFromDr(dR As DataRow) As YsRecord
        Dim YSRd As YsRecord
        YSRd = New YsRecord
        ' Initialize runs before any field is assigned, so the values read from the row overwrite
        ' whatever defaults it sets.
        YSRd.Initialize()
        ' Each field uses the same pattern: concatenating with "" turns DBNull into an empty
        ' string, and Trim then removes padding, so every field ends up a string even for numeric
        ' columns.
        YSRd.Code = Trim(CStr(dR("ys_code") & ""))
        YSRd.hmCode = Trim(CStr(dR("ys_HmCode") & ""))
        YSRd.Yakgu = Trim(CStr(dR("ys_yakgu") & ""))
        YSRd.Sutakgu = Trim(CStr(dR("ys_Sutakgu") & ""))
        YSRd.Yoyangno = Trim(CStr(dR("ys_yoyangno") & ""))
        YSRd.Bunryu = Trim(CStr(dR("ys_bunryu") & ""))
        YSRd.Danwi = Trim(CStr(dR("ys_danwi") & ""))
        YSRd.DCode = Trim(CStr(dR("ys_dcode") & ""))
        YSRd.Haesu = Trim(CStr(dR("ys_haesu") & ""))
        YSRd.Ilto = Trim(CStr(dR("ys_ilto") & ""))
        YSRd.Day = Trim(CStr(dR("ys_day") & ""))
        YSRd.buCode = Trim(CStr(dR("ys_bucode") & ""))
        YSRd.skCode = Trim(CStr(dR("ys_skcode") & ""))
        YSRd.Jungji = Trim(CStr(dR("ys_jungji") & ""))
        YSRd.Yewe = Trim(CStr(dR("ys_yewe") & ""))
        YSRd.gmCode = Trim(CStr(dR("ys_gmcode") & ""))
        YSRd.Amp = Trim(CStr(dR("ys_amp") & ""))
        YSRd.DayCheck = Trim(CStr(dR("ys_daycheck") & ""))
        YSRd.HaesuCheck = Trim(CStr(dR("ys_haesucheck") & ""))
        YSRd.Yongbup = Trim(CStr(dR("ys_yongbup") & ""))
        YSRd.Jobang = Trim(CStr(dR("ys_jobang") & ""))
        YSRd.Chamgo = Trim(CStr(dR("ys_chamgo") & ""))
        YSRd.Sungbun = Trim(CStr(dR("ys_sungbun") & ""))
        YSRd.UserName = Trim(CStr(dR("ys_username") & ""))
        YSRd.Minwg = Trim(CStr(dR("ys_minwg") & ""))
        YSRd.Maxwg = Trim(CStr(dR("ys_maxwg") & ""))
        YSRd.Addwg = Trim(CStr(dR("ys_addwg") & ""))
        YSRd.MinIlto = Trim(CStr(dR("ys_minilto") & ""))
        YSRd.AddIlto = Trim(CStr(dR("ys_addilto") & ""))
        YSRd.WeChk = Trim(CStr(dR("ys_wechk") & ""))
        YSRd.Jinchal = Trim(CStr(dR("ys_jinchal") & ""))
        YSRd.MaxIlto = Trim(CStr(dR("ys_maxilto") & ""))
        YSRd.Etc1 = Trim(CStr(dR("ys_etc1") & ""))
        YSRd.Etc2 = Trim(CStr(dR("ys_etc2") & ""))
        YSRd.Etc3 = Trim(CStr(dR("ys_etc3") & ""))
        YSRd.Etc4 = Trim(CStr(dR("ys_etc4") & ""))
        YSRd.Etc5 = Trim(CStr(dR("ys_etc5") & ""))
        YSRd.Etc6 = Trim(CStr(dR("ys_etc6") & ""))
        YSRd.AcctDept = Trim(CStr(dR("ys_acctdept") & ""))
        YSRd.AcctMyung = Trim(CStr(dR("ys_acctmyung") & ""))
        YSRd.Etc7 = Trim(CStr(dR("ys_etc7") & ""))
        YSRd.Etc8 = Trim(CStr(dR("ys_etc8") & ""))
        YSRd.Etc9 = Trim(CStr(dR("ys_etc9") & ""))
        YSRd.Etc10 = Trim(CStr(dR("ys_etc10") & ""))
        YSRd.ProductCode = Trim(CStr(dR("ys_productcode") & ""))
        YSRd.Special = Trim(CStr(dR("ys_special") & ""))
        YSRd.notBatch = Trim(CStr(dR("ys_notbatch") & ""))
        YSRd.Etc11 = Trim(CStr(dR("ys_etc11") & ""))
        YSRd.Etc12 = Trim(CStr(dR("ys_etc12") & ""))
        YSRd.Etc13 = Trim(CStr(dR("ys_etc13") & ""))
        YSRd.Etc14 = Trim(CStr(dR("ys_etc14") & ""))
        YSRd.Etc15 = Trim(CStr(dR("ys_etc15") & ""))

        ' A new record is built on every call, so the caller owns the returned object and no state
        ' is shared between calls.
        ysReadFromDr = YSRd
    End Function
End Module
