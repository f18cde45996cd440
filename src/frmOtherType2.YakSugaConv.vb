' Converts rows of the Oracle table bas040t (filtered by codetype1, a fixed list of bilclsflag
' values and incomeflag) into records for the local ys, jk and yj tables, reached through myCon.
' For each source row it fills a YsRecord and writes it. It then looks up the converted code in
' fyaksuga: if no rows exist it writes one JkRecord dated from startDate with zero prices,
' otherwise one JkRecord per fyaksuga row in date order, carrying prices forward. The jkRecord
' left from the last write is passed with the YsRecord to yjTableInsert. dpAdd separately inserts
' a dpRecord only when dpExist does not already report its Gubun and Code.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherStructure


Partial Public Class frmOtherType2
	Inherits DevComponents.DotNetBar.OfficeForm
    '-----------------------------------------------------------------------
    'OtherDB=>명인(2)
    '-----------------------------------------------------------------------

    Private Sub yakSugaConv(orCon As OracleClient.OracleConnection)
        ' Both records are created once and reused for every source row. Initialize is called
        ' before each fill, so any field not assigned below keeps whatever Initialize leaves in
        ' it.
        Dim yaksuRecord As YsRecord : yaksuRecord = New YsRecord
        Dim jkRecord As JkRecord : jkRecord = New JkRecord

        Dim yaksuTable As DataTable
        Dim Query As String

        Dim tempTable As DataTable
        Dim tqry As String
        Dim tFY_yscode As String, tedpscode As String, tstdrdcode As String
        Dim tFY_ymd As String, tFY_bodanga As String, tFY_jbdanga As String
        Dim tFY_ildanga As String

        Dim tBilClsFlag As String, tPriceFlag As String, tHosp_type As String

        ' Clears the progress bar and both status labels on motherForm before any work starts.
        motherForm.barSub.Value = 0 : motherForm.lblInfoMain.Text = "" : motherForm.lblInfoSub.Text = ""

        ' The ys, jk and yj tables are checked on the MySQL connection myCon before anything is
        ' read from Oracle.
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)

        '/// Temp DB
        tempTableCreate()

        ' The bilclsflag list admits 02070 only with priceflag > '1'. This is a string comparison,
        ' so '2', '3' and '8' pass and '1' does not.
        Query = " SELECT * FROM bas040t "
        Query = Query & " WHERE ( codetype1 = '1' OR codetype1 IS NULL ) " _
            & " AND ( bilclsflag = '02020' OR ( bilclsflag = '02070' AND priceflag > '1' ) OR bilclsflag = '03011' OR bilclsflag = '03021' " _
            & " OR bilclsflag = '03031' OR bilclsflag = '04011' OR bilclsflag = '04021' " _
            & " OR bilclsflag = '04031' OR bilclsflag = '04041' OR bilclsflag = '04051' " _
            & " OR bilclsflag = '05011' OR bilclsflag = '06011' OR bilclsflag = '07011' " _
            & " OR bilclsflag = '08011' OR bilclsflag = '08021' OR bilclsflag = '08031' " _
            & " OR bilclsflag = '08041' OR bilclsflag = '09011' OR bilclsflag = '09021' " _
            & " OR bilclsflag = '09031' OR bilclsflag = '09041' OR bilclsflag = '10011' " _
            & " OR bilclsflag = '10021' OR bilclsflag = '10031' OR bilclsflag = '11011' " _
            & " OR bilclsflag = '12011' OR bilclsflag = '17010' OR bilclsflag = '18011' " _
            & " OR bilclsflag = '50010' OR bilclsflag = '50020' OR bilclsflag = '50030' " _
            & " OR bilclsflag = '50040' OR bilclsflag = '60011' OR bilclsflag = '71010' " _
            & " OR bilclsflag = '72020' OR bilclsflag = '73020' OR bilclsflag = '74010' " _
            & " OR bilclsflag = '82010' OR bilclsflag = '83010' OR bilclsflag = '84010' " _
            & " OR bilclsflag = '85010' OR bilclsflag = '86010' ) "
        ' Under SQL null rules, a row whose incomeflag is NULL also fails this <> test and is
        ' excluded.
        Query = Query & " AND incomeflag <> '52' "
        ' Ordering by macode fixes the order in which codes are converted and shown on the status
        ' label.
        Query = Query & " ORDER BY macode ASC "

        yaksuTable = or_Select(orCon, Query)

        ' An empty result ends the method before the loop, so no completion message appears and
        ' the bar stays at 0.
        If yaksuTable.Rows.Count < 1 Then
            yaksuTable = Nothing
            Exit Sub
        End If

        Dim gauceAllCount As Integer, gauceCount As Integer
        ' gauceAllCount counts every fetched row, including rows later skipped, and is the
        ' denominator for the percentage.
        gauceAllCount = yaksuTable.Rows.Count : gauceCount = 0

        For Each yaksuRow As DataRow In yaksuTable.Rows
            ' Lets the form repaint its labels and bar between rows during this long synchronous
            ' loop.
            System.Windows.Forms.Application.DoEvents()
            gauceCount = gauceCount + 1

            ' Appending "" turns a null column into a blank string before Trim. The same idiom is
            ' used for every column read below.
            tFY_yscode = Trim(yaksuRow.Item("maCode") & "")
            ' stdrdcode is preferred. edpscode is used only when stdrdcode is blank, e.g.
            ' stdrdcode "" and edpscode "A1" gives "A1".
            tedpscode = Trim(yaksuRow.Item("stdrdcode") & "")
            If Trim(tedpscode) = "" Then
                tedpscode = Trim(yaksuRow.Item("edpscode") & "")
            End If
            tBilClsFlag = Trim(yaksuRow.Item("bilClsFlag") & "")

            yaksuRecord.Initialize()
            yaksuRecord.Code = friposCodeSeek(tFY_yscode)               '//약수가코드
            yaksuRecord.Yakgu = Trim(yaksuRow.Item("codeflag") & "")
            ' A blank hmCode jumps straight to NextET. Such a row writes nothing to ys, jk or yj
            ' and does not advance the progress bar.
            yaksuRecord.hmCode = hmCodeSeek(Trim(yaksuRow.Item("bilClsFlag") & ""), Trim(yaksuRow.Item("actCode") & ""))
            If Trim(yaksuRecord.hmCode) = "" Then GoTo NextET

            yaksuRecord.Sutakgu = ""                                    '//수탁구분
            yaksuRecord.Yoyangno = ""
            ' Sutakgu is "01" only for these two bilclsflag values and blank for every other row.
            If Trim(tBilClsFlag) = "09031" Or Trim(tBilClsFlag) = "09032" Then
                yaksuRecord.Sutakgu = "01"
            End If
            yaksuRecord.Bunryu = Trim(yaksuRow.Item("drgclsflag") & "")     '//분류
            yaksuRecord.Danwi = ""                                          '//단위
            yaksuRecord.DCode = ""
            ' hmCode "0310" gets Ilto 3, Haesu 3, Day 1. Every other code gets 1, 1, 1.
            If Trim(yaksuRecord.hmCode) = "0310" Then
                yaksuRecord.Ilto = 3
                yaksuRecord.Haesu = 3
                yaksuRecord.Day = 1
            Else
                yaksuRecord.Ilto = 1
                yaksuRecord.Haesu = 1
                yaksuRecord.Day = 1
            End If

            ' buCode comes from the first two characters of hmCode: 03→01, 04→02, 06→04, 09→03,
            ' 10/11/12→05. Any other prefix leaves the value Initialize set.
            Select Case Strings.Left(yaksuRecord.hmCode, 2)                 '//부구분
                Case "03" : yaksuRecord.buCode = "01"
                Case "04" : yaksuRecord.buCode = "02"
                Case "06" : yaksuRecord.buCode = "04"
                Case "09" : yaksuRecord.buCode = "03"
                Case "10", "11", "12" : yaksuRecord.buCode = "05"
            End Select

            yaksuRecord.skCode = ""
            yaksuRecord.Yewe = Trim(yaksuRow.Item("nosepasq") & "")
            yaksuRecord.gmCode = ""
            yaksuRecord.Amp = ""
            yaksuRecord.DayCheck = 0
            yaksuRecord.HaesuCheck = 0
            yaksuRecord.Yongbup = ""
            yaksuRecord.Jobang = ""
            yaksuRecord.Chamgo = ""
            yaksuRecord.Sungbun = Trim(yaksuRow.Item("ingredient") & "")
            yaksuRecord.UserName = ""
            yaksuRecord.Minwg = 0 : yaksuRecord.Maxwg = 0 : yaksuRecord.Addwg = 0
            yaksuRecord.MinIlto = 0 : yaksuRecord.AddIlto = 0
            yaksuRecord.WeChk = ""
            yaksuRecord.Etc1 = "" : yaksuRecord.Etc2 = "" : yaksuRecord.Etc3 = "000"
            yaksuRecord.Jinchal = ""
            yaksuRecord.MaxIlto = 0
            yaksuRecord.Etc4 = "" : yaksuRecord.Etc5 = "" : yaksuRecord.Etc6 = ""
            ' Jungji keeps endDate exactly as the text Oracle returns.
            yaksuRecord.Jungji = Trim(yaksuRow.Item("endDate") & "")

            '///양약일때 약가정보취득
            If (Trim(Strings.Left(yaksuRecord.hmCode, 2)) = "03" Or Trim(Strings.Left(yaksuRecord.hmCode, 2)) = "04") _
                And Trim(yaksuRecord.Yakgu) = "3" Then
                ' Only hmCode prefixes 03 or 04 with Yakgu "3" reach yakgaSeekFromYs. It is given
                ' tedpscode together with the record's Bunryu, Sungbun and gmCode, before the
                ' record is inserted.
                yakgaSeekFromYs(tedpscode,
                    yaksuRecord.Bunryu,
                    yaksuRecord.Sungbun,
                    yaksuRecord.gmCode)
            End If
            '//*** Ys TABLE INSERT
            ysTableInsert(yaksuRecord)

            ' Shows the converted code and the source name for the row being processed.
            motherForm.lblInfoSub.Text = "약수가 변환 => 약수가코드:" & yaksuRecord.Code & " 약수가명칭:" & Trim(yaksuRow.Item("makorname") & "")
            '//*** 임시테이블 데이타삭제
            tmpTableDelete()
            '//*** 임시 자료 입력
            tempAdd(orCon, yaksuRecord.Code, tFY_yscode, "bas044t")
            ' For every row the temporary data is first deleted and then re-added from bas044t and
            ' bas045t. Both calls are keyed by the converted code and the source maCode.
            tempAdd(orCon, yaksuRecord.Code, tFY_yscode, "bas045t")

            '//존재하는지 체크
            tqry = " SELECT * FROM fyaksuga "
            ' The converted code is escaped with MySqlHelper.EscapeString before being placed
            ' inside the quoted literal.
            tqry = tqry & " WHERE fy_yscode = '" & MySqlHelper.EscapeString(yaksuRecord.Code) & "' "
            ' The ascending fy_ymd order matters: the carry-forward of the last non-zero prices in
            ' the Else branch assumes rows arrive oldest first.
            tqry = tqry & " ORDER BY fy_ymd ASC "

            tempTable = My_SELECT(myCon, tqry, "test")
            ' With no fyaksuga history, exactly one jk row is written, dated from bas040t's
            ' startDate, with all price fields zero.
            If tempTable.Rows.Count < 1 Then
                jkRecord.Initialize()
                jkRecord.Code = Trim(yaksuRecord.Code)
                jkRecord.Ymd = Trim(yaksuRow.Item("startDate") & "")
                jkRecord.yCode = tedpscode
                jkRecord.KorMyung = GetStr(Trim(yaksuRow.Item("makorname") & ""), 0)
                jkRecord.EngMyung = Trim(jkRecord.KorMyung)

                jkRecord.boGu = "0"         '//보험구분
                jkRecord.jbGu = "0"         '//조합구분
                jkRecord.sjGu = "0"         '//심결구분

                ' codetype2 feeds all three Gasan fields. When it is blank, all three default to
                ' "1".
                jkRecord.BoGasan = Trim(yaksuRow.Item("codetype2") & "")
                jkRecord.JbGasan = Trim(yaksuRow.Item("codetype2") & "")
                jkRecord.SjGasan = Trim(yaksuRow.Item("codetype2") & "")
                If Trim(jkRecord.BoGasan) = "" Then
                    jkRecord.BoGasan = "1"
                    jkRecord.JbGasan = "1"
                    jkRecord.SjGasan = "1"
                End If

                ' In this branch only priceflag "2" maps to 3 and "3" maps to 4. Any other value
                ' keeps the 0 set above.
                tPriceFlag = Trim(yaksuRow.Item("priceflag") & "")
                Select Case tPriceFlag
                    Case "2"
                        jkRecord.boGu = "3"         '//보험구분
                        jkRecord.jbGu = "3"         '//조합구분
                        jkRecord.sjGu = "3"         '//심결구분
                    Case "3"
                        jkRecord.boGu = "4"         '//보험구분
                        jkRecord.jbGu = "4"         '//조합구분
                        jkRecord.sjGu = "4"         '//심결구분
                End Select

                jkRecord.GhCheck = ""
                jkRecord.Smcheck = ""
                jkRecord.NaiCheck = ""
                jkRecord.Xraycheck = ""
                jkRecord.MaCheck = ""
                jkRecord.yCodeCheck = ""

                jkRecord.BoDanga = 0
                jkRecord.BoKDanga = 0
                jkRecord.Bosdanga = 0

                jkRecord.jbDanga = 0
                jkRecord.Jbkdanga = 0
                jkRecord.Jbsdanga = 0

                jkRecord.ilDanga = 0

                jkRecord.NoinCheck = ""
                jkRecord.Extend = ""
                jkRecord.Daeche = ""
                jkRecord.UserName = ""

                jkRecord.AddPct = "0"
                jkRecord.MinusPct = "0"

                jkRecord.Etc1 = ""
                jkRecord.Etc2 = ""
                jkRecord.Etc3 = ""

                jkRecord.Dur = ""
                jkRecord.Age = ""
                jkRecord.AgeDanwi = ""
                jkRecord.Tejang = 0

                '****************************
                '//*** 양약일 경우 약가정보 취득
                '****************************
                If (Trim(Strings.Left(yaksuRecord.hmCode, 2)) = "03" Or Trim(Strings.Left(yaksuRecord.hmCode, 2)) = "04") _
                    And Trim(yaksuRecord.Yakgu) = "3" Then
                    ' Only for hmCode 03/04 with Yakgu "3" is yakgaSeekFromJk given yCode, Ymd,
                    ' Tejang and BoKDanga. Otherwise BoKDanga stays 0.
                    yakgaSeekFromJk(jkRecord.yCode, jkRecord.Ymd, jkRecord.Tejang, "", "", "", jkRecord.BoKDanga)
                End If

                '///*** Jk TABLE INSERT
                jkTableInsert(jkRecord)

                '/// fyakauga 존재한다.
            Else

                ' These are declared inside the Else block, so the carried-forward prices start at
                ' 0 for each code and never leak between codes.
                Dim lastBoDanga As String = 0,
                    lastJbDanga As String = 0,
                    lastIlDanga As String = 0

                For Each tempRow As DataRow In tempTable.Rows
                    tFY_ymd = Trim(tempRow.Item("fy_ymd") & "")
                    tFY_bodanga = tempRow.Item("fy_bodanga")
                    tFY_ildanga = tempRow.Item("fy_ildanga")
                    tFY_jbdanga = tempRow.Item("fy_jbdanga")

                    ' A zero price takes the previous row's value. Example: fy_bodanga 1200 on the
                    ' first date and 0 on the next gives 1200 for both.
                    If Val(tFY_bodanga) = 0 And Val(lastBoDanga) <> 0 Then tFY_bodanga = lastBoDanga
                    If Val(tFY_jbdanga) = 0 And Val(lastJbDanga) <> 0 Then tFY_jbdanga = lastJbDanga
                    If Val(tFY_ildanga) = 0 And Val(lastIlDanga) <> 0 Then tFY_ildanga = lastIlDanga

                    ' With Option Strict Off, the trimmed string is compared numerically with 0.
                    ' Example: bodanga 1500, jbdanga 0 and ildanga 0 on the first row make both
                    ' 1500.
                    If Trim(tFY_jbdanga) = 0 Then
                        tFY_jbdanga = tFY_bodanga
                    End If
                    If Trim(tFY_ildanga) = 0 Then
                        tFY_ildanga = tFY_bodanga
                    End If

                    ' Yakgu "1" forces the other two prices to equal bodanga, whatever fyaksuga
                    ' holds for them.
                    If Trim(yaksuRecord.Yakgu) = "1" Then
                        tFY_jbdanga = tFY_bodanga
                        tFY_ildanga = tFY_bodanga
                    End If

                    ' The values stored for the next row are the ones after all substitutions
                    ' above.
                    lastBoDanga = tFY_bodanga
                    lastJbDanga = tFY_jbdanga
                    lastIlDanga = tFY_ildanga

                    jkRecord.Initialize()
                    jkRecord.Code = Trim(yaksuRecord.Code)
                    jkRecord.Ymd = Trim(tFY_ymd)
                    jkRecord.yCode = tedpscode
                    jkRecord.KorMyung = GetStr(Trim(yaksuRow.Item("makorname") & ""), 0)
                    jkRecord.EngMyung = Trim(jkRecord.KorMyung)

                    jkRecord.boGu = "0"         '//보험구분
                    jkRecord.jbGu = "0"         '//조합구분
                    jkRecord.sjGu = "0"         '//심결구분

                    jkRecord.BoGasan = Trim(yaksuRow.Item("codetype2") & "")
                    jkRecord.JbGasan = Trim(yaksuRow.Item("codetype2") & "")
                    jkRecord.SjGasan = Trim(yaksuRow.Item("codetype2") & "")
                    If Trim(jkRecord.BoGasan) = "" Then
                        jkRecord.BoGasan = "1"
                        jkRecord.JbGasan = "1"
                        jkRecord.SjGasan = "1"
                    End If

                    tPriceFlag = Trim(yaksuRow.Item("priceflag") & "")
                    Select Case tPriceFlag
                        ' Unlike the no-history branch, priceflag "8" is mapped to 3 here as well
                        ' as "2".
                        Case "2", "8"
                            jkRecord.boGu = "3"         '//보험구분
                            jkRecord.jbGu = "3"         '//조합구분
                            jkRecord.sjGu = "3"         '//심결구분
                        Case "3"
                            jkRecord.boGu = "4"         '//보험구분
                            jkRecord.jbGu = "4"         '//조합구분
                            jkRecord.sjGu = "4"         '//심결구분
                    End Select

                    jkRecord.GhCheck = ""
                    jkRecord.Smcheck = ""
                    jkRecord.NaiCheck = ""
                    jkRecord.Xraycheck = ""
                    jkRecord.MaCheck = ""
                    jkRecord.yCodeCheck = ""

                    ' The three main prices come from the adjusted fyaksuga values. The K and S
                    ' variants stay 0 unless the lookup below sets BoKDanga.
                    jkRecord.BoDanga = tFY_bodanga
                    jkRecord.BoKDanga = 0
                    jkRecord.Bosdanga = 0

                    jkRecord.jbDanga = tFY_jbdanga
                    jkRecord.Jbkdanga = 0
                    jkRecord.Jbsdanga = 0

                    jkRecord.ilDanga = tFY_ildanga

                    jkRecord.NoinCheck = ""
                    jkRecord.Extend = ""
                    jkRecord.Daeche = ""
                    jkRecord.UserName = ""

                    jkRecord.AddPct = "0"
                    jkRecord.MinusPct = "0"

                    jkRecord.Etc1 = ""
                    jkRecord.Etc2 = ""
                    jkRecord.Etc3 = ""

                    jkRecord.Dur = ""
                    jkRecord.Age = ""
                    jkRecord.AgeDanwi = ""
                    jkRecord.Tejang = 0

                    '****************************
                    '//*** 양약일 경우 약가정보 취득
                    '****************************
                    If (Trim(Strings.Left(yaksuRecord.hmCode, 2)) = "03" Or Trim(Strings.Left(yaksuRecord.hmCode, 2)) = "04") _
                        And Trim(yaksuRecord.Yakgu) = "3" Then
                        yakgaSeekFromJk(jkRecord.yCode, jkRecord.Ymd, jkRecord.Tejang, "", "", "", jkRecord.BoKDanga)
                    End If

                    '///*** Jk TABLE INSERT
                    jkTableInsert(jkRecord)
                Next
            End If
            ' The fyaksuga result is dropped here; a fresh table is fetched for the next code.
            tempTable = Nothing

            '//*** YJ TABLE INSERT
            yjTableInsert(yaksuRecord, jkRecord)

            With motherForm.barSub
                ' Example: row 25 of 200 gives 12.5, and CLng rounds half to even, so the bar
                ' shows 12 and the text reads "12 %".
                .Value = CLng((gauceCount / gauceAllCount) * 100) : .Text = .Value & " %"
            End With

' NextET is the jump target for rows with a blank hmCode.
NextET:
        Next
        yaksuTable = Nothing

        ' Reached only after the loop finishes, including when every row was skipped.
        MsgBox("약수가코드변환이 완료되었습니다.!!!", vbInformation, "샘 플 회 사 (주)")

    End Sub

    ''' <summary>
    ''' dpMyung defaults to "" when omitted. Chamgo is always "00" for records added here.
    ''' </summary>
    Private Sub dpAdd(dpGubun As String, dpCode As String, Yoyangkiho As String, Optional dpMyung As String = "")
        Dim dpRecord As dpRecord : dpRecord = New dpRecord
        dpRecord.Initialize()
        dpRecord.Gubun = dpGubun
        dpRecord.Code = dpCode
        dpRecord.Yoyangkiho = Yoyangkiho
        dpRecord.Myung = dpMyung
        dpRecord.Chamgo = "00"

        ' The existence check uses only Gubun and Code, so a repeated call with a different
        ' Yoyangkiho or Myung leaves the first stored row unchanged.
        If dpExist(dpRecord.Gubun, dpRecord.Code) = True Then Exit Sub
        dpTableInsert(dpRecord)
    End Sub

End Class
