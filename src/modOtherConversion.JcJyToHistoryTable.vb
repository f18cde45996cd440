Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports pelnodexCalculateStructure
Imports pelnodexModCommon

Partial Module modOtherConversion

    ''' <summary>
    ''' Builds one REPLACE INTO statement for the table named by jyTable and runs it against dbName
    ''' through My_EXECUTE. The statement takes its values from jyR. With REPLACE, a row that
    ''' collides on a primary or unique key is deleted and reinserted rather than duplicated. This
    ''' variant also writes the jy_basis, jy_secode, jy_chim and jy_hyul1 to jy_hyul3 columns and
    ''' their jy_o counterparts, which jyTableInsert leaves out.
    ''' </summary>
    Public Sub hjyTableInsert(ByVal dbName As String, ByVal jyTable As String, ByVal jyR As clsCalculateStructure.jyRecord)

        Dim jsql As String = " REPLACE INTO " & jyTable & " "

        ' The column list and the VALUES list are matched by position only. Adding, removing or
        ' reordering a column means making the same change at the same place in the value lines
        ' below, or every later value lands in the wrong column.
        jsql = jsql & " ( jy_auto, jy_jrauto, jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_dd, jy_ymd, jy_dup, jy_mcauto, jy_yscode, jy_basis, jy_secode, jy_myung, jy_gu, jy_wecode, "
        jsql = jsql & " jy_hcode, jy_mcode, jy_danga, jy_jumsu, jy_ilto, jy_haesu, jy_chongto, jy_htoyak, jy_yongbup, jy_chim, jy_hyul1, jy_hyul2, jy_hyul3, jy_simya, jy_extendcode, jy_gyobu, "
        jsql = jsql & " jy_kumak, jy_gumymd, jy_changeymd, jy_gschk, jy_username, jy_giwang, jy_dpgubun, jy_dpcode, jy_sutakkiho, jy_send, jy_bcode, jy_jcode, jy_chamgo, jy_bs, jy_rilto, jy_milto, "
        jsql = jsql & " jy_lilto, jy_dilto, jy_bilto, jy_ybchasu, jy_etc1, jy_etc2, jy_etc3, jy_etc4, jy_etc5, jy_dc, jy_orderday, jy_orderchongto, jy_tewonyak, jy_obasis, jy_osecode, jy_ogu, jy_owecode, "
        jsql = jsql & " jy_oilto, jy_ohaesu, jy_ochongto, jy_oyongbup, jy_ochim, jy_ohyul1, jy_ohyul2, jy_ohyul3, jy_osimya, jy_ogonghyu, jy_ostat, jy_ogschk, jy_oextendcode, jy_ochamgo, jy_ogiwang, jy_odpgubun, jy_odpcode, jy_osend, jy_docdate, "
        jsql = jsql & " jy_dcdate, jy_pudate, jy_actdate, jy_docuser, jy_upuser, jy_dcuser, jy_puuser, jy_actuser, jy_insign, jy_docsign, jy_upsign, jy_dcsign, jy_pusign, jy_actsign, jy_incert, "
        jsql = jsql & " jy_doccert, jy_upcert, jy_dccert, jy_pucert, jy_actcert, jy_etc6, jy_etc7, jy_etc8, jy_etc9, jy_etc10, jy_etc11, jy_etc12, jy_etc13, jy_etc14, jy_etc15, jy_ordernumber, "
        jsql = jsql & " jy_durnumber, jy_etc16, jy_etc17, jy_etc18, jy_etc19, jy_etc20 ) "

        jsql = jsql & " VALUES ( "

        ' Numeric members such as Auto, jrAuto, Dup, mcAuto and Danga are concatenated unquoted,
        ' and text members are wrapped in single quotes. Only Myung, Yongbup and Chamgo go through
        ' modCommon.SqlStr first; every other text member goes in exactly as stored in jyR.
        jsql = jsql & " " & jyR.Auto & ", " & jyR.jrAuto & ", '" & jyR.Saup & "', '" & jyR.Weibgu & "', '" & jyR.Chart & "', '" & jyR.Yuhyung & "', '" & jyR.Jinchal & "', '" & jyR.Dd & "', '" & jyR.Ymd & "', "
        jsql = jsql & " " & jyR.Dup & ", " & jyR.mcAuto & ", '" & jyR.ysCode & "', '" & jyR.Basis & "', '" & jyR.seCode & "', '" & modCommon.SqlStr(jyR.Myung, 0) & "', '" & jyR.Gu & "', '" & jyR.Wecode & "', '" & jyR.hCode & "', '" & jyR.mCode & "', " & jyR.Danga & ", "
        jsql = jsql & " " & jyR.Jumsu & ", " & jyR.Ilto & ", " & jyR.Haesu & ", " & jyR.Chongto & ", " & jyR.Htoyak & ", '" & modCommon.SqlStr(jyR.Yongbup, 0) & "', '" & jyR.Chim & "', '" & jyR.Hyul1 & "', '" & jyR.Hyul2 & "', '" & jyR.Hyul3 & "', '" & jyR.Simya & "', '" & jyR.Extendcode & "', " & jyR.Gyobu & ", "
        jsql = jsql & " " & jyR.Kumak & ", '" & jyR.Gumsaymd & "', '" & jyR.Changeymd & "', '" & jyR.gsChk & "', '" & jyR.Username & "', '" & jyR.Giwang & "', '" & jyR.dpGubun & "', '" & jyR.dpCode & "', "
        jsql = jsql & " '" & jyR.SutakKiho & "', '" & jyR.Send & "', '" & jyR.bCode & "', '" & jyR.jCode & "', '" & modCommon.SqlStr(jyR.Chamgo, 0) & "', '" & jyR.Bs & "', " & jyR.rIlto & ", " & jyR.mIlto & ", " & jyR.lIlto & ", "
        ' jy_etc1 is filled from jyR.mcCode, not from jyR.Etc1, and jy_dc is always written as the
        ' literal '0'.
        jsql = jsql & " " & jyR.dIlto & ", " & jyR.bIlto & ", '" & jyR.ybChasu & "', '" & jyR.mcCode & "', '" & jyR.Etc2 & "', '" & jyR.Etc3 & "', '" & jyR.Etc4 & "', '" & jyR.Etc5 & "', '0', '" & jyR.OrderDay & "', "
        ' The 22 jy_o columns, from jy_obasis to jy_osend, are all reset on every write. jy_oilto,
        ' jy_ohaesu and jy_ochongto get 0 and the other 19 get an empty string, so any earlier
        ' values in those columns are lost on replace.
        jsql = jsql & " " & jyR.OrderChongto & ", '" & jyR.TewonYak & "', '', '', '', '', 0, 0, 0, '', '', '', '', '', '', '', '', '', '', '', '', '', '', '', '" & jyR.docDate & "', '" & jyR.dcDate & "', '" & jyR.puDate & "', "
        ' The six sign columns, jy_insign through jy_actsign, are always written as SQL NULL,
        ' whatever jyR holds.
        jsql = jsql & " '" & jyR.actDate & "', '" & jyR.docUser & "', '" & jyR.upUser & "', '" & jyR.dcUser & "', '" & jyR.puUser & "', '" & jyR.actUser & "', NULL, NULL, NULL, NULL, NULL, NULL, "
        jsql = jsql & " '" & jyR.inCert & "', '" & jyR.docCert & "', '" & jyR.upCert & "', '" & jyR.dcCert & "', '" & jyR.puCert & "', '" & jyR.actCert & "', '" & jyR.Etc6 & "', '" & jyR.Etc7 & "', "
        jsql = jsql & " '" & jyR.Etc8 & "', '" & jyR.Etc9 & "', '" & jyR.Etc10 & "', '" & jyR.Etc11 & "', '" & jyR.Etc12 & "', '" & jyR.Etc13 & "', '" & jyR.Etc14 & "', '" & jyR.Etc15 & "', "
        jsql = jsql & " '" & jyR.orderNumber & "', '" & jyR.durNumber & "', '" & jyR.Etc16 & "', '" & jyR.Etc17 & "', '" & jyR.Etc18 & "', '" & jyR.Etc19 & "', '" & jyR.Etc20 & "' ) "

        My_EXECUTE(myCon, jsql, dbName)

    End Sub

    ''' <summary>
    ''' Looks up mc_hmcode for one mc_code in the mc table of WSREC.DBDir. When no row matches it
    ''' returns "99". When rows match, it takes the first row returned, which is unordered, and
    ''' appending "" turns a DBNull into an empty string. So a matching row with a null mc_hmcode
    ''' yields "" rather than "99".
    ''' </summary>
    Public Function mcGubunSeek(ByVal mcCode As String) As String

        Dim tSql As String = " SELECT mc_hmcode FROM mc "
        tSql = tSql & " WHERE mc_code = '" & mcCode & "' "
        Dim mcTemp As DataTable = My_SELECT(myCon, tSql, WSREC.DBDir)
        If mcTemp.Rows.Count < 1 Then
            mcGubunSeek = "99"
        Else
            mcGubunSeek = Trim(mcTemp.Rows(0)("mc_hmcode") & "")
        End If
        mcTemp = Nothing

    End Function

    ''' <summary>
    ''' Returns the remainder of Num1 divided by Num2, with the sign following Num1. Integral values
    ''' use the plain Mod operator. CInt throws OverflowException for a Num1 outside the Integer
    ''' range. A value in [0, 1) is returned as is. Any other value uses Num1 - Num2 * Fix(Num1 /
    ''' Num2), with the multiplication done in Decimal. Example: 7.5 and 2 gives Fix(3.75) = 3, so
    ''' 7.5 - 6 = 1.5. For -7.5 and 2, Fix gives -3, so the result is -1.5.
    ''' </summary>
    Public Function myMod(ByVal Num1 As Double, ByVal Num2 As Integer) As Double

        If Num1 - CInt(Num1) = 0 Then myMod = Num1 Mod Num2 : Exit Function
        If Num1 >= 0 AndAlso Num1 < 1 Then myMod = Num1 : Exit Function

        myMod = Num1 - CDbl(CDec(Num2) * CDec(Fix(Num1 / Num2)))

    End Function

    ''' <summary>
    ''' Copies one dd row into a new ddHistoryRecord. Text columns are trimmed, and appending ""
    ''' turns a DBNull into an empty string. dd_dup, dd_seq and dd_mcseq are converted with CInt or
    ''' CLng and have no such guard, so a DBNull in any of them raises InvalidCastException.
    ''' </summary>
    Public Function historyReadFromDr(ByVal dR As DataRow, Optional tHanbang As Boolean = False) As modOtherStructure.ddHistoryRecord

        Dim ddR As New modOtherStructure.ddHistoryRecord
        ddR.Initialize()

        ddR.Saup = Trim(dR("dd_saup") & "")
        ddR.Weibgu = Trim(dR("dd_weibgu") & "")
        ddR.Chart = Trim(dR("dd_chart") & "")
        ddR.Yuhyung = Trim(dR("dd_yuhyung") & "")
        ddR.Jinchal = Trim(dR("dd_jinchal") & "")
        ddR.Ymd = Trim(dR("dd_ymd") & "")
        ddR.Dup = CInt(dR("dd_dup"))
        ddR.Chojae = Trim(dR("dd_chojae") & "")
        ddR.Gubun = Trim(dR("dd_gubun") & "")
        ddR.Code = Trim(dR("dd_code") & "")
        ddR.Myung = Trim(dR("dd_myung") & "")
        ddR.Ilto = Trim(dR("dd_ilto") & "")
        ddR.Haesu = Trim(dR("dd_haesu") & "")
        ddR.Chongto = Trim(dR("dd_chongto") & "")
        ddR.Yongbup = Trim(dR("dd_yongbup") & "")
        ddR.Gupyeo = Trim(dR("dd_gupyeo") & "")
        ddR.Yewe = Trim(dR("dd_yewe") & "")
        ddR.Gyobu = Trim(dR("dd_gyobu") & "")
        ddR.Username = Trim(dR("dd_username") & "")
        ddR.Chamgo = Trim(dR("dd_chamgo") & "")
        ddR.hCode = Trim(dR("dd_hcode") & "")
        ddR.mCode = Trim(dR("dd_mcode") & "")
        ddR.Seq = CLng(dR("dd_seq"))
        ddR.mcSeq = CLng(dR("dd_mcseq"))
        ddR.Etc1 = Trim(dR("dd_etc1") & "")
        ddR.Etc2 = Trim(dR("dd_etc2") & "")
        ddR.Etc3 = Trim(dR("dd_etc3") & "")
        ddR.Etc4 = Trim(dR("dd_etc4") & "")
        ddR.Etc5 = Trim(dR("dd_etc5") & "")

        ' The six extra columns are read only when tHanbang is set, and the row must then contain
        ' them or the column lookup throws. Otherwise those members keep whatever Initialize gave
        ' them. Pass the same flag used when the table was written by ddTableInsert.
        If tHanbang Then
            ddR.Basis = Trim(dR("dd_basis") & "")
            ddR.seCode = Trim(dR("dd_secode") & "")
            ddR.Chim = Trim(dR("dd_chim") & "")
            ddR.Hyul1 = Trim(dR("dd_hyul1") & "")
            ddR.Hyul2 = Trim(dR("dd_hyul2") & "")
            ddR.Hyul3 = Trim(dR("dd_hyul3") & "")
        End If

        historyReadFromDr = ddR

    End Function

    ''' <summary>
    ''' Writes one history record into ddTable with REPLACE, always against WSREC.DBDir rather than
    ''' a caller-given database. Text values are quoted exactly as held in ddR, so callers must run
    ''' SqlStr on free-text members beforehand, as jcToHistoryTable and jyToHistoryTable do. Dup,
    ''' Seq and mcSeq go in unquoted.
    ''' </summary>
    Public Sub ddTableInsert(ByVal ddTable As String, ByVal ddR As modOtherStructure.ddHistoryRecord, Optional tHanbang As Boolean = False)

        Dim jsql As String = " REPLACE INTO " & ddTable & " "
        jsql = jsql & " ( dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, dd_ymd, dd_dup, dd_chojae, dd_gubun, dd_code, dd_myung, dd_ilto, dd_haesu, dd_chongto, dd_yongbup, dd_gupyeo, "
        jsql = jsql & " dd_yewe, dd_gyobu, dd_username, dd_chamgo, dd_hcode, dd_mcode, dd_seq, dd_mcseq, dd_etc1, dd_etc2, dd_etc3, dd_etc4, dd_etc5 "
        ' The same tHanbang test extends both the column list and, below, the value list by six
        ' entries. Keep the two in step so the counts match: 29 without the flag and 35 with it.
        If tHanbang Then jsql = jsql & " , dd_basis, dd_secode, dd_chim, dd_hyul1, dd_hyul2, dd_hyul3 "
        jsql = jsql & " ) "
        jsql = jsql & " VALUES ( "

        jsql = jsql & " '" & ddR.Saup & "', '" & ddR.Weibgu & "', '" & ddR.Chart & "', '" & ddR.Yuhyung & "', '" & ddR.Jinchal & "', '" & ddR.Ymd & "', " & ddR.Dup & ", '" & ddR.Chojae & "', '" & ddR.Gubun & "', "
        jsql = jsql & " '" & ddR.Code & "', '" & ddR.Myung & "', '" & ddR.Ilto & "', '" & ddR.Haesu & "', '" & ddR.Chongto & "', '" & ddR.Yongbup & "', '" & ddR.Gupyeo & "', '" & ddR.Yewe & "', '" & ddR.Gyobu & "', "
        jsql = jsql & " '" & ddR.Username & "', '" & ddR.Chamgo & "', '" & ddR.hCode & "', '" & ddR.mCode & "', " & ddR.Seq & ", " & ddR.mcSeq & ", '" & ddR.Etc1 & "', '" & ddR.Etc2 & "', '" & ddR.Etc3 & "', "
        jsql = jsql & " '" & ddR.Etc4 & "', '" & ddR.Etc5 & "' "

        If tHanbang Then jsql = jsql & " , '" & ddR.Basis & "', '" & ddR.seCode & "', '" & ddR.Chim & "', '" & ddR.Hyul1 & "', '" & ddR.Hyul2 & "', '" & ddR.Hyul3 & "' "

        jsql = jsql & " ) "

        My_EXECUTE(myCon, jsql, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Reads every jc row that shares jrR's six key values from jinryoDbName, skipping jc_chgubun
    ''' '2', and turns each into a dd history record. Each record is written through ddTableInsert.
    ''' ddDup is ByRef and is raised once per row, so successive calls on the same counter continue
    ''' the numbering. Example: with ddDup = 0 and two jc rows, dd_dup becomes 1 and 2, and ddDup
    ''' ends at 2. If a jy call then follows with three rows, it writes 3, 4 and 5. With no matching
    ''' rows it returns False and leaves ddDup unchanged.
    ''' </summary>
    Private Function jcToHistoryTable(ByVal jinryoDbName As String, ByVal ddTable As String, ByVal jcTable As String, ByVal jrR As clsCalculateStructure.jrRecord,
                                      ByVal clsCalculate As Object, ByRef ddDup As Integer, Optional tHanbang As Boolean = False) As Boolean

        Dim jcR As New clsCalculateStructure.jcRecord
        Dim ddR As New modOtherStructure.ddHistoryRecord
        Dim jSql As String = " SELECT * FROM " & jcTable & " "
        jSql = jSql & " WHERE jc_saup = '" & jrR.Saup & "' "
        jSql = jSql & " AND jc_weibgu = '" & jrR.Weibgu & "' "
        jSql = jSql & " AND jc_chart = '" & jrR.Chart & "' "
        jSql = jSql & " AND jc_yuhyung = '" & jrR.Yuhyung & "' "
        jSql = jSql & " AND jc_jinchal = '" & jrR.Jinchal & "' "
        jSql = jSql & " AND jc_ymd = '" & jrR.Ymd & "' "
        jSql = jSql & " AND jc_chgubun <> '2' "
        ' The text sort on jc_chgubun, then jc_dup, sets the order in which dd_dup numbers are
        ' handed out.
        jSql = jSql & " ORDER BY jc_chgubun ASC, jc_dup ASC "
        Dim jcTemp As DataTable = My_SELECT(myCon, jSql, jinryoDbName)

        If jcTemp.Rows.Count < 1 Then
            jcTemp = Nothing
            jcToHistoryTable = False
            Exit Function
        End If

        For Each dR As DataRow In jcTemp.Rows()

            ddDup = ddDup + 1

            ' clsCalculate is typed Object, so jcReadFromRs is bound late at run time, which
            ' Option Strict Off allows. Passing an object without that method fails with a
            ' run-time exception, not a compile error.
            jcR = clsCalculate.jcReadFromRs(dR)
            ' Initialize is called at the start of every pass because ddR is set to Nothing at the
            ' end of the previous one.
            ddR.Initialize()
            ddR.Saup = jrR.Saup
            ddR.Weibgu = jrR.Weibgu
            ddR.Chart = jrR.Chart
            ddR.Yuhyung = jrR.Yuhyung
            ddR.Jinchal = jrR.Jinchal
            ddR.Ymd = jrR.Ymd
            ddR.Dup = ddDup
            ddR.Chojae = jrR.Chojae

            ddR.Gubun = "A"
            ' Rows whose trimmed jc_chgubun is "1" become Gubun "A". Every other row that survived
            ' the query filter becomes "D".
            If Trim(jcR.chGubun) <> "1" Then ddR.Gubun = "D"
            ' SqlStr is applied here because ddTableInsert quotes its values without further
            ' processing.
            ddR.Code = modCommon.SqlStr(jcR.spCode, 0)
            ddR.Myung = modCommon.SqlStr(jcR.Chamgo, 0)
            ddR.Ilto = ""
            ddR.Haesu = ""
            ddR.Chongto = ""
            ddR.Yongbup = ""
            ddR.Gupyeo = ""
            ddR.Yewe = ""
            ddR.Gyobu = ""
            ddR.Username = jcR.Username
            ddR.Chamgo = ""
            ddR.hCode = ""
            ddR.mCode = ""
            ddR.Seq = 0
            ddR.mcSeq = 0
            ddR.Etc1 = ""
            ddR.Etc2 = ""
            ddR.Etc3 = ""
            ddR.Etc4 = ""
            ddR.Etc5 = ""

            ' The six extra members are blanked only when tHanbang is set, which matches the extra
            ' columns ddTableInsert adds under the same flag.
            If tHanbang Then
                ddR.Basis = ""
                ddR.seCode = ""
                ddR.Chim = ""
                ddR.Hyul1 = ""
                ddR.Hyul2 = ""
                ddR.Hyul3 = ""
            End If

            Call ddTableInsert(ddTable, ddR, tHanbang)

            jcR = Nothing
            ddR = Nothing
        Next

        jcTemp = Nothing

        jcToHistoryTable = True

    End Function

    ''' <summary>
    ''' Does the same for jy rows: every row matching jrR's keys, taken in jy_dup order with no
    ''' chgubun filter, becomes a Gubun "B" history record. It shares the ByRef ddDup counter in the
    ''' same way. When tHanbang is set, rows are read with jyReadFromRsH and the extra columns are
    ''' copied across.
    ''' </summary>
    Private Function jyToHistoryTable(ByVal jinryoDbName As String, ByVal ddTable As String, ByVal jyTable As String, ByVal jrR As clsCalculateStructure.jrRecord,
                                     ByVal clsCalculate As Object, ByRef ddDup As Integer, Optional tHanbang As Boolean = False) As Boolean

        Dim jyR As New clsCalculateStructure.jyRecord
        Dim ddR As New modOtherStructure.ddHistoryRecord
        Dim jSql As String = " SELECT * FROM " & jyTable & " "
        jSql = jSql & " WHERE jy_saup = '" & jrR.Saup & "' "
        jSql = jSql & " AND jy_weibgu = '" & jrR.Weibgu & "' "
        jSql = jSql & " AND jy_chart = '" & jrR.Chart & "' "
        jSql = jSql & " AND jy_yuhyung = '" & jrR.Yuhyung & "' "
        jSql = jSql & " AND jy_jinchal = '" & jrR.Jinchal & "' "
        jSql = jSql & " AND jy_ymd = '" & jrR.Ymd & "' "
        jSql = jSql & " ORDER BY jy_dup ASC "
        Dim jyTemp As DataTable = My_SELECT(myCon, jSql, jinryoDbName)

        If jyTemp.Rows.Count < 1 Then
            jyTemp = Nothing
            jyToHistoryTable = False
            Exit Function
        End If

        For Each dR As DataRow In jyTemp.Rows()

            ddDup = ddDup + 1

            If tHanbang Then
                jyR = clsCalculate.jyReadFromRsH(dR)
            Else
                jyR = clsCalculate.jyReadFromRs(dR)
            End If
            ddR.Initialize()
            ddR.Saup = jrR.Saup
            ddR.Weibgu = jrR.Weibgu
            ddR.Chart = jrR.Chart
            ddR.Yuhyung = jrR.Yuhyung
            ddR.Jinchal = jrR.Jinchal
            ddR.Ymd = jrR.Ymd
            ddR.Dup = ddDup
            ddR.Chojae = jrR.Chojae

            ddR.Gubun = "B"
            ddR.Code = jyR.ysCode
            ddR.Myung = modCommon.SqlStr(jyR.Myung, 0)
            ' Numeric jy values are stored as text in the history record through CStr.
            ddR.Ilto = CStr(jyR.Ilto)
            ddR.Haesu = CStr(jyR.Haesu)
            ddR.Chongto = CStr(jyR.Chongto)
            ddR.Yongbup = modCommon.SqlStr(jyR.Yongbup, 0)
            ddR.Gupyeo = jyR.Gu
            ddR.Yewe = jyR.Wecode
            ddR.Gyobu = CStr(jyR.Gyobu)
            ddR.Username = jyR.Username
            ddR.Chamgo = modCommon.SqlStr(jyR.Chamgo, 0)
            ddR.hCode = jyR.hCode
            ddR.mCode = jyR.mCode
            ' CLng rounds to the nearest even integer at .5, so an mIlto of 2.5 is stored as Seq 2
            ' and 3.5 as 4.
            ddR.Seq = CLng(jyR.mIlto)
            ddR.mcSeq = CLng(jyR.mcAuto)
            ' Etc1 takes the visit's bohunGubun from jrR, not anything from the jy row.
            ddR.Etc1 = jrR.bohunGubun
            ddR.Etc2 = ""
            ddR.Etc3 = ""
            ddR.Etc4 = ""
            ddR.Etc5 = ""

            If tHanbang Then
                ddR.Basis = jyR.Basis
                ddR.seCode = jyR.seCode
                ddR.Chim = jyR.Chim
                ddR.Hyul1 = jyR.Hyul1
                ddR.Hyul2 = jyR.Hyul2
                ddR.Hyul3 = jyR.Hyul3
            End If

            Call ddTableInsert(ddTable, ddR, tHanbang)

            jyR = Nothing
            ddR = Nothing
        Next

        jyTemp = Nothing

        jyToHistoryTable = True

    End Function


End Module
