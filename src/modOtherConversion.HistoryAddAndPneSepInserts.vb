' Converts visit records from a jr table into per-chart history tables, and supplies lookup and
' insert helpers for other converted tables (sjc, bs, bsbase, cc, pnelist, seplist, ys, yj).
' HistoryAdd reads every jr row for a site, chooses the history table for the chart, and deletes
' that visit's old history rows. It then lets the jc, jy and js converters append rows that share
' one ByRef ddDup counter, and adds a blank row when none of them wrote anything. The pne and sep
' inserts first look up an existing auto key, so that REPLACE overwrites the same row. Option
' Strict Off is what allows the late-bound calls on clsCalculate, barHis and lblInfo.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon

Partial Module modOtherConversion

    ''' <summary>
    ''' Copies the js rows of one visit into the history table, one row with Gubun "C" per js row.
    ''' ddDup is ByRef and continues from whatever jc and jy already wrote. Returns False when the
    ''' visit has no js rows, which HistoryAdd uses to decide on a blank row, and True otherwise.
    ''' </summary>
    Private Function jsToHistoryTable(ByVal jinryoDbName As String, ByVal ddTable As String, ByVal jsTable As String, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByVal clsCalculate As Object, ByRef ddDup As Integer, Optional ByVal tHanbang As Boolean = False) As Boolean
        Dim jsR As pelnodexCalculateStructure.clsCalculateStructure.jsRecord = New pelnodexCalculateStructure.clsCalculateStructure.jsRecord
        Dim ddR As ddHistoryRecord = New ddHistoryRecord

        Dim Sql As String
        Dim jr As DataTable

        jsToHistoryTable = False

        ' The six filter columns are the same visit key HistoryAdd deletes by, and ordering by
        ' js_dup keeps the history Dup sequence in source order.
        Sql = " SELECT * FROM " & jsTable & " "
        Sql = Sql & " WHERE js_saup = '" & EscapeValue(jrR.Saup) & "' "
        Sql = Sql & " AND js_weibgu = '" & EscapeValue(jrR.Weibgu) & "' "
        Sql = Sql & " AND js_chart = '" & EscapeValue(jrR.Chart) & "' "
        Sql = Sql & " AND js_yuhyung = '" & EscapeValue(jrR.Yuhyung) & "' "
        Sql = Sql & " AND js_jinchal = '" & EscapeValue(jrR.Jinchal) & "' "
        Sql = Sql & " AND js_ymd = '" & EscapeValue(jrR.Ymd) & "' "
        Sql = Sql & " ORDER BY js_dup ASC "
        jr = My_SELECT(myCon, Sql, jinryoDbName)

        ' With no rows the function leaves early, still returning False from the assignment above,
        ' with ddDup untouched.
        If jr.Rows.Count < 1 Then
            jr = Nothing
            Exit Function
        End If


        For Each jRow As DataRow In jr.Rows

            ' Incremented before use, so if jc and jy already wrote 3 rows for this visit, the
            ' first js row gets Dup 4.
            ddDup = ddDup + 1

            ' Late-bound call on the reflected object; it turns the DataRow into a typed jsRecord.
            jsR = clsCalculate.jsReadFromRs(jRow)

            With ddR
                .Initialize()
                .Saup = jrR.Saup
                .Weibgu = jrR.Weibgu
                .Chart = jrR.Chart
                .Yuhyung = jrR.Yuhyung
                .Jinchal = jrR.Jinchal
                .Ymd = jrR.Ymd
                .Dup = ddDup
                .Chojae = jrR.Chojae
                .Gubun = "C"
                .Code = jsR.skCode
                .Myung = modCommon.SqlStr(jsR.skMyung, 0)
                ' Splits the js Ymd: for an eight-character value "abcdefgh", Ilto gets "abcdef"
                ' and Haesu gets "gh".
                .Ilto = Left(jsR.Ymd, 6)
                .Haesu = Mid(jsR.Ymd, 7, 2)
                .Chongto = jsR.Kwamok
                .Yongbup = jsR.Result
                .Gupyeo = jsR.Sanghae
                .Yewe = jsR.SpecialCode
                .Gyobu = ""
                .Username = jsR.Username
                .Chamgo = ""
                .hCode = ""
                .mCode = ""
                .Seq = 0
                .mcSeq = 0
                .Etc1 = jrR.bohunGubun
                .Etc2 = ""
                .Etc3 = ""
                .Etc4 = ""
                .Etc5 = ""
                ' The extra fields are cleared only when tHanbang is True, matching the flag
                ' passed to ddTableInsert and the hhistory template HistoryAdd picks for that
                ' case.
                If tHanbang = True Then
                    .Basis = ""
                    .seCode = ""
                    .Chim = ""
                    .Hyul1 = ""
                    .Hyul2 = ""
                    .Hyul3 = ""
                End If
            End With

            ddTableInsert(ddTable, ddR, tHanbang)

            jsR = Nothing
            ddR = Nothing

        Next

        jr = Nothing

        jsToHistoryTable = True

    End Function

    ''' <summary>
    ''' Writes a placeholder history row so a visit with no jc, jy or js detail still appears. Only
    ''' the visit key, Dup, Chojae and the jr Username are filled, and Gubun stays empty. It
    ''' advances the same ByRef ddDup counter as the converters.
    ''' </summary>
    Private Sub ddBlankAdd(ByVal ddTable As String, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef ddDup As Integer, Optional ByVal tHanbang As Boolean = False)
        Dim ddR As ddHistoryRecord = New ddHistoryRecord

        ddDup = ddDup + 1

        With ddR
            .Initialize()
            .Saup = jrR.Saup
            .Weibgu = jrR.Weibgu
            .Chart = jrR.Chart
            .Yuhyung = jrR.Yuhyung
            .Jinchal = jrR.Jinchal
            .Ymd = jrR.Ymd
            .Dup = ddDup
            .Chojae = jrR.Chojae
            .Gubun = ""
            .Code = ""
            .Myung = ""
            .Ilto = ""
            .Haesu = ""
            .Chongto = ""
            .Yongbup = ""
            .Gupyeo = ""
            .Yewe = ""
            .Gyobu = ""
            .Username = jrR.Username
            .Chamgo = ""
            .hCode = ""
            .mCode = ""
            .Seq = 0
            .mcSeq = 0
            .Etc1 = ""
            .Etc2 = ""
            .Etc3 = ""
            .Etc4 = ""
            .Etc5 = ""
            If tHanbang = True Then
                .Basis = ""
                .seCode = ""
                .Chim = ""
                .Hyul1 = ""
                .Hyul2 = ""
                .Hyul3 = ""
            End If
        End With

        ddTableInsert(ddTable, ddR, tHanbang)

        ddR = Nothing

    End Sub

    ''' <summary>
    ''' Main entry point: for each jr row of the site, optionally filtered by weibgu, it rebuilds
    ''' that visit's history rows. barHis and lblInfo are late-bound and must expose Value/Text and
    ''' Text respectively.
    ''' </summary>
    Public Sub HistoryAdd(ByVal jinryoDbName As String, ByVal Saup As String, ByVal sWeibgu As String, ByVal Ym As String, ByVal jrTable As String, ByVal jcTable As String, ByVal jsTable As String, ByVal jyTable As String, ByVal barHis As Object, ByVal lblInfo As Object, Optional ByVal tHanbang As Boolean = False)
        Dim Startymd As String
        Dim Sql As String

        Dim jr As DataTable = Nothing
        Dim jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord = New pelnodexCalculateStructure.clsCalculateStructure.jrRecord

        Dim totCount As Integer
        Dim perCount As Integer

        Dim nTableName As String
        Dim oTableName As String
        Dim ddDup As Integer
        Dim clsCalculate As Object = Nothing

        Dim jRow As DataRow
        Dim rePerson As Boolean

        Dim nowTable As String = ""

        Dim tblHistory As String
        ' tblHistory is the template name handed to TableExist when a new per-chart table is
        ' needed.
        tblHistory = IIf(tHanbang = True, "hhistory", "history")
        barHis.Value = 0
        lblInfo.Text = ""

        ' Startymd here is only the label text shown in lblInfo, not a date.
        Select Case Trim(sWeibgu)
            Case "1"
                Startymd = "입원"

            Case "2"
                Startymd = "외래"

            Case Else
                Startymd = "외래/입원 전체"

        End Select

        ' Besides all jr columns, the query adds a column aliased jrjumin produced by Decryptsql.
        Sql = " SELECT *, " & Decryptsql("jr_jumin", "jrjumin") & " FROM " & jrTable & " "
        Sql = Sql & " WHERE jr_saup = '" & EscapeValue(Saup) & "' "
        ' Only the value "0" drops the weibgu filter; any other value is matched exactly.
        If Trim(sWeibgu) <> "0" Then
            Sql = Sql & " AND jr_weibgu = '" & EscapeValue(sWeibgu) & "' "
        End If

        ' Sorting by chart first keeps rows of one chart together, so the nowTable check below
        ' rarely has to call TableExist again.
        Sql = Sql & " ORDER BY jr_chart ASC, jr_weibgu ASC, jr_yuhyung ASC, jr_jinchal ASC, jr_ymd ASC "
        jr = My_SELECT(myCon, Sql, jinryoDbName)

        If jr.Rows.Count < 1 Then
            jr = Nothing
            Exit Sub
        End If

        ' The calculation class is loaded by reflection and used late-bound through Object for
        ' reading jr, jc, jy and js rows.
        clsCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        totCount = jr.Rows.Count
        perCount = 0

        For Each jRow In jr.Rows

            ' Lets the form repaint the label and progress bar during the long loop.
            System.Windows.Forms.Application.DoEvents()

            perCount = perCount + 1

            ' Reset per visit, so Dup numbering restarts at 1 for each jr row and is shared by the
            ' three converters and the blank row.
            ddDup = 0

            jrR = clsCalculate.jrReadFromDr(jRow)

            lblInfo.Text = "과거내역 변환 (" & Startymd & ")" & " =>  " & Format(Val(Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & "-" & jrR.Yuhyung & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일")

            ' 동일한 차트번호가 있으면 동일한 테이블에 Insert 한다.
            nTableName = HistoryTableNameSeek(jrR.Chart, tHanbang)

            ' TableExist runs only when the target table name changes from the previous row's.
            If Trim(nowTable) <> Trim(nTableName) Then
                TableExist(myCon, tblHistory, WSREC.DBDir, nTableName, True)
                nowTable = nTableName
            End If

            oTableName = nTableName

            ' Removes the visit's existing history rows first, so running the conversion again
            ' does not duplicate them.
            Sql = " DELETE FROM " & oTableName & " "
            Sql = Sql & " WHERE dd_saup = '" & EscapeValue(jrR.Saup) & "' "
            Sql = Sql & " AND dd_weibgu = '" & EscapeValue(jrR.Weibgu) & "' "
            Sql = Sql & " AND dd_chart = '" & EscapeValue(jrR.Chart) & "' "
            Sql = Sql & " AND dd_yuhyung = '" & EscapeValue(jrR.Yuhyung) & "' "
            Sql = Sql & " AND dd_jinchal = '" & EscapeValue(jrR.Jinchal) & "' "
            Sql = Sql & " AND dd_ymd = '" & EscapeValue(jrR.Ymd) & "' "
            My_EXECUTE(myCon, Sql, WSREC.DBDir)


            rePerson = False

            ' All three converters always run; their order (jc, jy, js) fixes the Dup order of the
            ' rows they write.
            If jcToHistoryTable(jinryoDbName, oTableName, jcTable, jrR, clsCalculate, ddDup, tHanbang) = True Then
                rePerson = True
            End If

            If jyToHistoryTable(jinryoDbName, oTableName, jyTable, jrR, clsCalculate, ddDup, tHanbang) = True Then
                rePerson = True
            End If

            If jsToHistoryTable(jinryoDbName, oTableName, jsTable, jrR, clsCalculate, ddDup, tHanbang) = True Then
                rePerson = True
            End If

            ' The blank row is added only when all three converters returned False.
            If rePerson = False Then
                ddBlankAdd(oTableName, jrR, ddDup, tHanbang)
            End If


            jrR = Nothing

            With barHis
                ' For example, row 37 of 200 gives 18.5, which CLng rounds to the even value 18.
                .Value = CLng(perCount / totCount * 100)
                .Text = .Value & " %"
            End With

        Next

        jr = Nothing
        clsCalculate = Nothing

    End Sub

    ''' <summary>
    ''' Appending "" turns Nothing into an empty string before escaping. The result is meant to sit
    ''' inside a quoted SQL literal.
    ''' </summary>
    Private Function EscapeValue(ByVal value As Object) As String
        Return MySqlHelper.EscapeString(value & "")
    End Function

    ''' <summary>
    ''' Maps an external code stored in ys_etc15 to the internal ys_code, using the first row if
    ''' several match and returning "" when none do.
    ''' </summary>
    Public Function ysOtherCodeSeek(ByVal otherCode As String) As String
        Dim Sql As String
        Dim ys As DataTable

        Sql = " SELECT ys_code FROM ys "
        Sql = Sql & " WHERE ys_etc15 = '" & EscapeValue(otherCode) & "' "
        ys = My_SELECT(myCon, Sql, WSREC.DBDir)

        If ys.Rows.Count < 1 Then
            ysOtherCodeSeek = ""
        Else
            ysOtherCodeSeek = Trim(ys.Rows(0).Item("ys_code") & "")
        End If

        ys = Nothing

    End Function

    ''' <summary>
    ''' Counts ys rows whose ys_etc15 starts with ysCode.
    ''' </summary>
    Public Function ysOtherCodeCount(usrCode As String, ysCode As String) As Integer
        Dim Sql As String
        Dim ys As DataTable

        Sql = " SELECT COUNT(*) AS cnt FROM ys "
        ' % and _ are backslash-escaped after EscapeString, so they match literally instead of
        ' acting as LIKE wildcards.
        Sql = Sql & " WHERE ys_etc15 LIKE '" & EscapeValue(ysCode).Replace("%", "\%").Replace("_", "\_") & "%' "
        ys = My_SELECT(myCon, Sql, WSREC.DBDir)

        If ys.Rows.Count < 1 Then
            ysOtherCodeCount = 0
        Else
            ysOtherCodeCount = CInt(ys.Rows(0).Item("cnt"))
        End If

        ys = Nothing
    End Function

    ''' <summary>
    ''' REPLACE INTO makes MySQL delete any row with the same primary or unique key before
    ''' inserting, so repeated conversion overwrites rather than failing on duplicates.
    ''' </summary>
    Public Sub sjcTableInsert(ByVal sjcR As sjcRecord)
        Dim Sql As String

        Sql = " REPLACE INTO sjc "
        Sql = Sql & " ( sjc_index, sjc_chart, sjc_jc, sjc_rtf, sjc_etc1, sjc_etc2, sjc_etc3 )  "
        Sql = Sql & " VALUES ( "
        Sql = Sql & " '" & EscapeValue(sjcR.Index) & "', "
        Sql = Sql & " '" & EscapeValue(sjcR.Chart) & "', "
        Sql = Sql & " '" & EscapeValue(sjcR.Jc) & "', "
        Sql = Sql & " '" & EscapeValue(sjcR.Rtf) & "', "
        Sql = Sql & " '" & EscapeValue(sjcR.Etc1) & "', "
        Sql = Sql & " '" & EscapeValue(sjcR.Etc2) & "', "
        Sql = Sql & " '" & EscapeValue(sjcR.Etc3) & "' ) "
        My_EXECUTE(myCon, Sql, WSREC.DBDir)

    End Sub
    Public Sub bsTableInsert(ByVal bsR As bsRecord)
        Dim Sql As String

        Sql = " REPLACE INTO bs "
        Sql = Sql & " ( bs_dong, bs_sil, bs_symd, bs_eymd, bs_bed, bs_sex, bs_chamgo, bs_username, bs_gubun, bs_yewe, bs_yscode, bs_etc1, bs_etc2, bs_etc3 ) "
        Sql = Sql & " VALUES ( "
        Sql = Sql & " '" & EscapeValue(bsR.Dong) & "', '" & EscapeValue(bsR.Sil) & "', '" & EscapeValue(bsR.Symd) & "', '" & EscapeValue(bsR.Eymd) & "', "
        ' Bed is stored as two digits (3 becomes "03"), the same format otherBsCodeSeek appends.
        Sql = Sql & " '" & EscapeValue(Format(bsR.Bed, "00")) & "', '" & EscapeValue(bsR.Sex) & "', '" & EscapeValue(bsR.Chamgo) & "', '" & EscapeValue(bsR.Username) & "', '" & EscapeValue(bsR.Gubun) & "', "
        Sql = Sql & " '" & EscapeValue(bsR.Yewe) & "', '" & EscapeValue(bsR.ysCode) & "', '" & EscapeValue(bsR.Etc1) & "', '" & EscapeValue(bsR.Etc2) & "', '" & EscapeValue(bsR.Etc3) & "' ) "
        My_EXECUTE(myCon, Sql, WSREC.DBDir)
    End Sub

    Public Sub bsBaseTableInsert(ByVal bbR As bsBaseRecord)
        Dim Sql As String

        Sql = " REPLACE INTO bsbase "
        Sql = Sql & " ( bsb_index, bsb_station, bsb_dup, bsb_ward, bsb_stationname, bsb_wardname, bsb_etc1, bsb_etc2, bsb_etc3 ) "
        Sql = Sql & " VALUES ( "
        Sql = Sql & " '" & EscapeValue(bbR.Index) & "', "
        Sql = Sql & " '" & EscapeValue(bbR.Station) & "', "
        ' Dup goes in unquoted as a numeric literal.
        Sql = Sql & bbR.Dup & ", "
        Sql = Sql & " '" & EscapeValue(bbR.Ward) & "', "
        Sql = Sql & " '" & EscapeValue(bbR.stationName) & "', "
        Sql = Sql & " '" & EscapeValue(bbR.wardName) & "', "
        Sql = Sql & " '" & EscapeValue(bbR.Etc1) & "', "
        Sql = Sql & " '" & EscapeValue(bbR.Etc2) & "', "
        Sql = Sql & " '" & EscapeValue(bbR.Etc3) & "' ) "
        My_EXECUTE(myCon, Sql, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Finds the bs row whose bs_etc3 holds the external room and builds dong + sil + two-digit
    ''' bed. For example, dong "A", sil "101" and oBed "7" give "A10107". Returns "" for an unknown
    ''' room and uses the first row if several match.
    ''' </summary>
    Public Function otherBsCodeSeek(ByVal oRoom As String, ByVal oBed As String) As String
        Dim Sql As String
        Dim bs As DataTable

        Sql = " SELECT * FROM bs "
        Sql = Sql & " WHERE bs_etc3 = '" & EscapeValue(oRoom) & "' "
        bs = My_SELECT(myCon, Sql, WSREC.DBDir)

        If bs.Rows.Count < 1 Then
            otherBsCodeSeek = ""
        Else
            otherBsCodeSeek = Trim(bs.Rows(0).Item("bs_dong") & "") & Trim(bs.Rows(0).Item("bs_sil") & "") & Format(Val(oBed), "00")
        End If

        bs = Nothing

    End Function
    Public Sub ccTableInsert(ByVal ccR As ccRecord)
        Dim Sql As String

        Sql = " REPLACE INTO cc "
        Sql = Sql & " ( cc_gubun, cc_code, cc_bunryu, cc_myung, cc_jinchal, cc_username, cc_etc1, cc_etc2, cc_etc3, cc_etc4, cc_etc5 )   "
        Sql = Sql & " VALUES ( "
        Sql = Sql & " '" & EscapeValue(ccR.Gubun) & "', '" & EscapeValue(ccR.Code) & "', '" & EscapeValue(ccR.Bunryu) & "', '" & EscapeValue(ccR.Myung) & "', "
        Sql = Sql & " '" & EscapeValue(ccR.Jinchal) & "', '" & EscapeValue(ccR.Username) & "', '" & EscapeValue(ccR.Etc1) & "', '" & EscapeValue(ccR.Etc2) & "', "
        Sql = Sql & " '" & EscapeValue(ccR.Etc3) & "', '" & EscapeValue(ccR.Etc4) & "', '" & EscapeValue(ccR.Etc5) & "' ) "
        My_EXECUTE(myCon, Sql, WSREC.DBDir)
    End Sub
    ''' <summary>
    ''' Returns pne_auto of the matching row that is not marked pne_dc = '1', or 0 when there is
    ''' none.
    ''' </summary>
    Public Function pneAutoSeek(ByVal Chart As String, ByVal Yuhyung As String, ByVal Ibymd As String, ByVal Startymd As String) As Double
        Dim Sql As String
        Dim pne As DataTable

        Sql = " SELECT pne_auto, pne_inuser, pne_indate, pne_insign FROM pnelist"
        Sql = Sql & " WHERE pne_chart = '" & EscapeValue(Chart) & "' "
        Sql = Sql & " AND pne_yuhyung = '" & EscapeValue(Yuhyung) & "' "
        Sql = Sql & " AND pne_ibymd = '" & EscapeValue(Ibymd) & "' "
        Sql = Sql & " AND pne_startymd = '" & EscapeValue(Startymd) & "' "
        Sql = Sql & " AND pne_dc <> '1' "

        pne = My_SELECT(myCon, Sql, WSREC.DBDir)

        If pne.Rows.Count < 1 Then
            pneAutoSeek = 0
        Else
            pneAutoSeek = CDbl(pne.Rows(0).Item("pne_auto"))
        End If

        pne = Nothing
    End Function
    Public Sub pneTableInsert(ByRef pneR As pneRecord)
        Dim Sql As String

        ' Looking up the key first lets REPLACE carry the existing auto value and overwrite that
        ' row instead of adding another.
        pneR.Auto = pneAutoSeek(pneR.Chart, pneR.Yuhyung, pneR.Ibymd, pneR.Startymd)

        Sql = " REPLACE INTO pnelist "
        Sql = Sql & " ( pne_auto, pne_ymd, pne_chart, pne_yuhyung, pne_ibymd, pne_startymd, pne_suname, pne_sex, pne_nai, pne_jumin, pne_byungsil, pne_q1, pne_q2, pne_q3, pne_q4, pne_q5, pne_q6, "
        Sql = Sql & " pne_doctor, pne_tester, pne_etc1, pne_etc2, pne_etc3, pne_etc4, pne_etc5, pne_dc, pne_indate, pne_update, pne_dcdate, pne_inuser, pne_upuser, pne_dcuser, pne_insign, pne_upsign, "
        Sql = Sql & " pne_dcsign, pne_incert, pne_upcert, pne_dccert, pne_etc6, pne_etc7, pne_etc8, pne_etc9, pne_etc10, pne_enctype ) "
        Sql = Sql & " VALUES ( "
        Sql = Sql & " " & pneR.Auto & ", '" & EscapeValue(pneR.Ymd) & "', '" & EscapeValue(pneR.Chart) & "', '" & EscapeValue(pneR.Yuhyung) & "', '" & EscapeValue(pneR.Ibymd) & "', '" & EscapeValue(pneR.Startymd) & "', '" & EscapeValue(pneR.Suname) & "', '" & EscapeValue(pneR.Sex) & "', '" & EscapeValue(pneR.Nai) & "', "
        ' Jumin is passed through Encryptsql and is not wrapped in quotes here.
        Sql = Sql & " " & Encryptsql(EscapeValue(pneR.Jumin)) & ", '" & EscapeValue(pneR.Byungsil) & "', '" & EscapeValue(pneR.Q1) & "', '" & EscapeValue(pneR.Q2) & "', '" & EscapeValue(pneR.Q3) & "', '" & EscapeValue(pneR.Q4) & "', '" & EscapeValue(pneR.Q5) & "', '" & EscapeValue(pneR.Q6) & "', '" & EscapeValue(pneR.Doctor) & "', '" & EscapeValue(pneR.Tester) & "', "
        ' pne_dc is always written as '0', so the stored row passes the pne_dc <> '1' filter used
        ' by pneAutoSeek.
        Sql = Sql & " '" & EscapeValue(pneR.Etc1) & "', '" & EscapeValue(pneR.Etc2) & "', '" & EscapeValue(pneR.Etc3) & "', '" & EscapeValue(pneR.Etc4) & "', '" & EscapeValue(pneR.Etc5) & "', '0', '" & EscapeValue(pneR.inDate) & "', '" & EscapeValue(pneR.upDate) & "', '" & EscapeValue(pneR.dcDate) & "', '" & EscapeValue(pneR.inUser) & "', "
        ' The three sign columns are always written as NULL.
        Sql = Sql & " '" & EscapeValue(pneR.upUser) & "', '" & EscapeValue(pneR.dcUser) & "', NULL, NULL, NULL, '" & EscapeValue(pneR.inCert) & "', '" & EscapeValue(pneR.upCert) & "', '" & EscapeValue(pneR.dcCert) & "', '" & EscapeValue(pneR.Etc6) & "', '" & EscapeValue(pneR.Etc7) & "', '" & EscapeValue(pneR.Etc8) & "', "
        Sql = Sql & " '" & EscapeValue(pneR.Etc9) & "', '" & EscapeValue(pneR.Etc10) & "', '" & EscapeValue(pneR.encType) & "' ) "
        My_EXECUTE(myCon, Sql, WSREC.DBDir)

        ' When no row existed, the key is read back with the same lookup, so the caller's ByRef
        ' pneR holds the stored key afterwards.
        If pneR.Auto = 0 Then
            pneR.Auto = pneAutoSeek(pneR.Chart, pneR.Yuhyung, pneR.Ibymd, pneR.Startymd)
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as pneAutoSeek against seplist: the auto key of the matching row not marked
    ''' sep_dc = '1', or 0.
    ''' </summary>
    Public Function sepAutoSeek(ByVal Chart As String, ByVal Yuhyung As String, ByVal Ibymd As String, ByVal Startymd As String) As Double
        Dim Sql As String
        Dim sep As DataTable

        Sql = " SELECT sep_auto, sep_inuser, sep_indate, sep_insign FROM seplist"
        Sql = Sql & " WHERE sep_chart = '" & EscapeValue(Chart) & "' "
        Sql = Sql & " AND sep_yuhyung = '" & EscapeValue(Yuhyung) & "' "
        Sql = Sql & " AND sep_ibymd = '" & EscapeValue(Ibymd) & "' "
        Sql = Sql & " AND sep_startymd = '" & EscapeValue(Startymd) & "' "
        Sql = Sql & " AND sep_dc <> '1' "

        sep = My_SELECT(myCon, Sql, WSREC.DBDir)

        If sep.Rows.Count < 1 Then
            sepAutoSeek = 0
        Else
            sepAutoSeek = CDbl(sep.Rows(0).Item("sep_auto"))
        End If

        sep = Nothing

    End Function

    Public Sub sepTableInsert(ByRef sepR As sepRecord)
        Dim Sql As String

        ' As in pneTableInsert, reusing an existing key makes REPLACE overwrite that row.
        sepR.Auto = sepAutoSeek(sepR.Chart, sepR.Yuhyung, sepR.Ibymd, sepR.Startymd)


        Sql = " REPLACE INTO seplist "
        Sql = Sql & " ( sep_auto, sep_ymd, sep_chart, sep_yuhyung, sep_ibymd, sep_startymd, sep_suname, sep_sex, sep_nai, sep_jumin, sep_byungsil, sep_q1, sep_q21, sep_q22, sep_q23, sep_q24, "
        Sql = Sql & " sep_doctor, sep_tester, sep_etc1, sep_etc2, sep_etc3, sep_etc4, sep_etc5, sep_dc, sep_indate, sep_update, sep_dcdate, sep_inuser, sep_upuser, sep_dcuser, sep_insign, sep_upsign, "
        Sql = Sql & " sep_dcsign, sep_incert, sep_upcert, sep_dccert, sep_etc6, sep_etc7, sep_etc8, sep_etc9, sep_etc10, sep_enctype ) "
        Sql = Sql & " VALUES ( "
        Sql = Sql & " " & sepR.Auto & ", '" & EscapeValue(sepR.Ymd) & "', '" & EscapeValue(sepR.Chart) & "', '" & EscapeValue(sepR.Yuhyung) & "', '" & EscapeValue(sepR.Ibymd) & "', '" & EscapeValue(sepR.Startymd) & "', '" & EscapeValue(sepR.Suname) & "', '" & EscapeValue(sepR.Sex) & "', '" & EscapeValue(sepR.Nai) & "', "
        ' The sep question columns are q1 and q21 to q24, unlike the six pne_q columns.
        Sql = Sql & " " & Encryptsql(EscapeValue(sepR.Jumin)) & ", '" & EscapeValue(sepR.Byungsil) & "', '" & EscapeValue(sepR.Q1) & "', '" & EscapeValue(sepR.Q21) & "', '" & EscapeValue(sepR.Q22) & "', '" & EscapeValue(sepR.Q23) & "', '" & EscapeValue(sepR.Q24) & "', '" & EscapeValue(sepR.Doctor) & "', '" & EscapeValue(sepR.Tester) & "', "
        ' sep_dc is written as '0', keeping the row visible to sepAutoSeek.
        Sql = Sql & " '" & EscapeValue(sepR.Etc1) & "', '" & EscapeValue(sepR.Etc2) & "', '" & EscapeValue(sepR.Etc3) & "', '" & EscapeValue(sepR.Etc4) & "', '" & EscapeValue(sepR.Etc5) & "', '0', '" & EscapeValue(sepR.inDate) & "', '" & EscapeValue(sepR.upDate) & "', '" & EscapeValue(sepR.dcDate) & "', '" & EscapeValue(sepR.inUser) & "', "
        Sql = Sql & " '" & EscapeValue(sepR.upUser) & "', '" & EscapeValue(sepR.dcUser) & "', NULL, NULL, NULL, '" & EscapeValue(sepR.inCert) & "', '" & EscapeValue(sepR.upCert) & "', '" & EscapeValue(sepR.dcCert) & "', '" & EscapeValue(sepR.Etc6) & "', '" & EscapeValue(sepR.Etc7) & "', '" & EscapeValue(sepR.Etc8) & "', "
        Sql = Sql & " '" & EscapeValue(sepR.Etc9) & "', '" & EscapeValue(sepR.Etc10) & "', '" & EscapeValue(sepR.encType) & "' ) "
        My_EXECUTE(myCon, Sql, WSREC.DBDir)

        ' Reads back the key when none existed, so the ByRef sepR carries it to the caller.
        If sepR.Auto = 0 Then
            sepR.Auto = sepAutoSeek(sepR.Chart, sepR.Yuhyung, sepR.Ibymd, sepR.Startymd)
        End If

    End Sub

    Public Function ysMyungSeek(ByVal ysCode As String) As String
        '약물 코드로 한글명을 가져온다
        Dim Sql As String
        Dim yj As DataTable

        ' Looks the code up in yj. When no row matches, the fixed text "미등록" is returned instead
        ' of an empty string; otherwise the first row's name is returned trimmed.
        Sql = " SELECT jk_kormyung FROM yj "
        Sql = Sql & " WHERE ys_code = '" & EscapeValue(ysCode) & "' "
        yj = My_SELECT(myCon, Sql, WSREC.DBDir)

        If yj.Rows.Count < 1 Then
            ysMyungSeek = "미등록"
        Else
            ysMyungSeek = Trim(yj.Rows(0).Item("jk_kormyung") & "")
        End If

        yj = Nothing
    End Function

End Module
