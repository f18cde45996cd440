Imports cspCalculateStructure.clsCalculateStructure
Imports CspModCommon.modCommon
Imports cspModComRecord

Partial Module modOtherConversion
    ''' <summary>
    ''' Replaces one row of the fixed table br in WSREC.DBDir with the eight members of brR. All
    ''' eight are quoted text, and none passes through SqlStr, so any quoting must already be done
    ''' in brR.
    ''' </summary>
    Public Sub brTableInsert(ByVal brR As modOtherStructure.brRecord)
        Dim sysString As String

        sysString = " REPLACE INTO br "
        sysString = sysString & " ( br_code, br_myung, br_username, br_mcode, br_toyak, br_etc1, br_etc2, br_etc3 ) "
        sysString = sysString & " VALUES ( "
        sysString = sysString & " '" & brR.Code & "', '" & brR.Myung & "', '" & brR.Username & "', '" & brR.mCode & "', "
        sysString = sysString & " '" & brR.Toyak & "', '" & brR.Etc1 & "', '" & brR.Etc2 & "',  '" & brR.Etc3 & "' ) "
        Call My_EXECUTE(myCon, sysString, WSREC.DBDir)

    End Sub

    ''' <summary>
    ''' Finds the Kind and Meonheo for doctor code Jinchal that apply on Ymd, and returns them
    ''' through the ByRef arguments. A row qualifies when it has no doctor_jungji and a doctor_ymd
    ''' not after Ymd, or when Ymd falls between doctor_ymd and doctor_jungji inclusive. Returns
    ''' True with the values from the row with the latest doctor_ymd. Otherwise it clears both
    ''' outputs and returns False.
    ''' </summary>
    Public Function docMeonheoSeek(ByVal Jinchal As String, ByVal Ymd As String,
                                   Optional ByRef Kind As String = "",
                                   Optional ByRef Meonheo As String = "") As Boolean
        Dim sysString As String
        Dim dbRead As DataTable

        docMeonheoSeek = False
        sysString = " SELECT doctor_meonheo, doctor_kind FROM doctor "
        sysString = sysString & " WHERE doctor_code = '" & Jinchal & "' "
        ' The range tests compare strings, so doctor_ymd, doctor_jungji and Ymd must share one
        ' fixed-width, most-significant-first format for the comparisons to follow date order.
        sysString = sysString & " AND (( doctor_jungji = '' AND doctor_ymd <= '" & Ymd & "' ) "
        sysString = sysString & " OR ( doctor_jungji <> '' AND doctor_ymd <= '" & Ymd & "' AND doctor_jungji >= '" & Ymd & "' )) "
        sysString = sysString & " ORDER BY doctor_ymd DESC "
        dbRead = My_SELECT(myCon, sysString, WSREC.DBDir)
        If dbRead.Rows.Count < 1 Then
            Kind = ""
            Meonheo = ""
        Else
            Kind = Trim(dbRead.Rows(0)("doctor_kind") & "")
            Meonheo = Trim(dbRead.Rows(0)("doctor_meonheo") & "")
            docMeonheoSeek = True
        End If
        dbRead = Nothing

    End Function
    ''' <summary>
    ''' Joins wj and bh on chart and picks the single bh row for Yuhyung whose bh_chymd is the
    ''' latest not after Ymd. It then fills the ByRef outputs and returns True. If nothing matches
    ''' it returns False without touching the outputs, so callers see whatever they passed in,
    ''' unlike docMeonheoSeek, which clears its outputs.
    ''' </summary>
    Public Function InjukSeek(ByVal Chart As String, ByVal Yuhyung As String, ByVal Ymd As String,
                              Optional ByRef Saupkiho As String = "", Optional ByRef Suname As String = "",
                              Optional ByRef Jumin As String = "", Optional ByRef Jungno As String = "",
                              Optional ByRef Piboname As String = "", Optional ByRef Jongbl As String = "",
                              Optional ByRef Sex As String = "", Optional ByRef birthDay As String = "") As Boolean
        Dim sysString As String
        Dim dbRead As DataTable

        InjukSeek = False
        ' The row is read below by the name wj_jumin, so the expression built by Decryptsql must
        ' yield a column under that name.
        sysString = " SELECT wj_auto, wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", bh_saupkiho , bh_jungno, bh_piboname, bh_jongbl, wj_enctype, wj_sex, wj_birthday FROM wj, bh "
        sysString = sysString & " WHERE wj_chart = bh_chart "
        sysString = sysString & " AND wj_chart = '" & Chart & "' "
        sysString = sysString & " AND bh_yuhyung = '" & Yuhyung & "' "
        sysString = sysString & " AND bh_chymd <= '" & Ymd & "' "
        sysString = sysString & " ORDER BY bh_chymd DESC "
        sysString = sysString & " LIMIT 1 "
        dbRead = My_SELECT(myCon, sysString, WSREC.DBDir)
        If dbRead.Rows.Count < 1 Then
            Exit Function
        End If
        ' Suname, Saupkiho, Sex and birthDay also pass through GetStr with 0. Jungno, Piboname and
        ' Jongbl are only trimmed.
        Suname = GetStr(Trim(dbRead.Rows(0)("wj_suname") & ""), 0)
        ' The SQL-side value is passed again through DecryptValue together with the row's
        ' wj_enctype.
        Jumin = DecryptValue(Trim(dbRead.Rows(0)("wj_jumin") & ""), Trim(dbRead.Rows(0)("wj_enctype") & ""))
        Jungno = Trim(dbRead.Rows(0)("bh_jungno") & "")
        Saupkiho = GetStr(Trim(dbRead.Rows(0)("bh_saupkiho") & ""), 0)
        Piboname = Trim(dbRead.Rows(0)("bh_piboname") & "")
        Jongbl = Trim(dbRead.Rows(0)("bh_jongbl") & "")
        Sex = GetStr(Trim(dbRead.Rows(0)("wj_sex") & ""), 0)
        birthDay = GetStr(Trim(dbRead.Rows(0)("wj_birthday") & ""), 0)
        dbRead = Nothing
        Return True

    End Function
    ''' <summary>
    ''' Returns jr_auto for the visit matching all six keys in JrTbl of dbName. It returns 0 when
    ''' there is no match, and the first returned row when there are several.
    ''' </summary>
    Public Function jrAutoSeek(ByVal dbName As String, ByVal JrTbl As String, ByVal Saup As String, ByVal Weibgu As String,
                               ByVal Chart As String, ByVal Yuhyung As String, ByVal Jinchal As String, ByVal Ymd As String) As Double
        Dim sysString As String
        Dim dbRead As DataTable

        jrAutoSeek = 0
        sysString = " SELECT jr_auto FROM " & JrTbl & " "
        sysString = sysString & " WHERE jr_saup = '" & Saup & "' "
        sysString = sysString & " AND jr_weibgu = '" & Weibgu & "' "
        sysString = sysString & " AND jr_chart = '" & Chart & "' "
        sysString = sysString & " AND jr_yuhyung = '" & Yuhyung & "' "
        sysString = sysString & " AND jr_jinchal = '" & Jinchal & "' "
        sysString = sysString & " AND jr_ymd = '" & Ymd & "' "
        dbRead = My_SELECT(myCon, sysString, dbName)
        If dbRead.Rows.Count < 1 Then
            Exit Function
        End If
        jrAutoSeek = CDbl(dbRead.Rows(0)("jr_auto"))
        dbRead = Nothing

    End Function
    ''' <summary>
    ''' Replaces one visit row in jrTable of dbName from jrR. Toyak, Chong, Bon, Chung, Bigub,
    ''' Gyobu, Chongto, Gigan, Age and teChongto go in unquoted. Jumin is replaced by the expression
    ''' Encryptsql returns, inserted without quotes. Suname, Piboname and Caltext pass through
    ''' SqlStr.
    ''' </summary>
    Public Sub jrTableInsert(ByVal dbName As String, ByVal jrTable As String, ByVal jrR As jrRecord)
        Dim sysString As String

        sysString = " REPLACE INTO " & jrTable & " "
        sysString = sysString & " ( jr_auto, jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_jinchal, jr_dd, jr_ymd, jr_chojae, jr_yewe, jr_time, " &
                                  "jr_jy, jr_gongje, jr_gongsang, jr_toyak, jr_chong, "
        sysString = sysString & " jr_bon, jr_chung, jr_bigupyeo, jr_gyobu, jr_chongto, jr_gigan, jr_chktime, jr_username, jr_suname, jr_jumin, " &
                                "jr_sex, jr_age, jr_saupkiho, jr_jungno, jr_piboname, "
        sysString = sysString & " jr_jongbl, jr_kwamok, jr_sisulkiho, jr_sjhuhyu, jr_sjgubun, jr_stat, jr_simsa, jr_gongdong, jr_caltext, jr_etc1, " &
                                "jr_etc2, jr_etc3, jr_etc4, jr_etc5, jr_dc, "
        sysString = sysString & " jr_vcode, jr_np, jr_disnumber, jr_techongto, jr_indate, jr_docdate, jr_update, jr_dcdate, jr_docuser, jr_upuser, " &
                                "jr_dcuser, jr_insign, jr_docsign, jr_upsign, "
        sysString = sysString & " jr_dcsign, jr_incert, jr_doccert, jr_upcert, jr_dccert, jr_etc6, jr_etc7, jr_etc8, jr_etc9, jr_etc10, " &
                                "jr_etc11, jr_etc12, jr_etc13, jr_etc14, jr_etc15, jr_enctype, "
        sysString = sysString & " jr_birthday, jr_skcode, jr_skkwamok, jr_bohungubun ) "
        sysString = sysString & " VALUES ( "
        sysString = sysString & " " & jrR.Auto & ", '" & jrR.Saup & "', '" & jrR.Weibgu & "', '" & jrR.Chart & "', '" & jrR.Yuhyung & "', " &
                                "'" & jrR.Jinchal & "', '" & jrR.Dd & "', '" & jrR.Ymd & "', '" & jrR.Chojae & "', "
        sysString = sysString & " '" & jrR.Yewe & "', '" & jrR.Time & "', '" & jrR.Jy & "', '" & jrR.Gongje & "', '" & jrR.Gongsang & "', " &
                                "" & jrR.Toyak & ", " & jrR.Chong & ", " & jrR.Bon & ", " & jrR.Chung & ", " & jrR.Bigub & ", "
        sysString = sysString & " " & jrR.Gyobu & ", " & jrR.Chongto & ", " & jrR.Gigan & ", '" & jrR.ChkTime & "', '" & jrR.Username & "', " &
                                "'" & modCommon.SqlStr(jrR.Suname, 0) & "', " & Encryptsql(jrR.Jumin) & ", '" & jrR.Sex & "', " & jrR.Age & ", "
        sysString = sysString & " '" & jrR.SaupKiho & "', '" & jrR.Jungno & "', '" & modCommon.SqlStr(jrR.Piboname, 0) & "', '" & jrR.Jongbl & "', " &
                                "'" & jrR.Kwamok & "', '" & jrR.SisulKiho & "', '" & jrR.sjHuhyu & "', '" & jrR.sjGubun & "', "
        sysString = sysString & " '" & jrR.Stat & "', '" & jrR.Simsa & "', '" & jrR.Gongdong & "', '" & modCommon.SqlStr(jrR.Caltext, 0) & "', '" & jrR.Etc1 & "', " &
                                "'" & jrR.Etc2 & "', '" & jrR.Etc3 & "', '" & jrR.Etc4 & "', '" & jrR.Etc5 & "', '0', "
        ' jr_indate is stamped by the database with now() as a 14-character yyyymmddhhmmss string,
        ' not from jrR. The three date columns and three user columns that follow are written
        ' empty. The four sign columns are set to NULL. jr_dc, just before, is always '0'.
        sysString = sysString & " '" & jrR.Vcode & "', '" & jrR.Np & "', '" & jrR.disNumber & "', " & jrR.teChongto & ", " &
                                "DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', '', '', '', '', NULL, NULL, NULL, NULL, "
        sysString = sysString & " '" & jrR.inCert & "', '" & jrR.docCert & "', '" & jrR.upCert & "', '" & jrR.dcCert & "', " &
                                "'" & jrR.Etc6 & "', '" & jrR.Etc7 & "', '" & jrR.Etc8 & "', '" & jrR.Etc9 & "', '" & jrR.Etc10 & "', "
        sysString = sysString & " '" & jrR.Etc11 & "', '" & jrR.Etc12 & "', '" & jrR.Etc13 & "', '" & jrR.Etc14 & "', '" & jrR.Etc15 & "', " &
                                "'" & jrR.encType & "', '" & jrR.birthDay & "', '" & jrR.skCode & "', '" & jrR.skKwamok & "', "
        sysString = sysString & " '" & jrR.bohunGubun & "' ) "
        Call My_EXECUTE(myCon, sysString, dbName)

    End Sub

    ''' <summary>
    ''' Replaces one row in jnTable of dbName. Jumin is encrypted through Encryptsql, and Suname and
    ''' Piboname pass through SqlStr. jn_enctype is taken from the WSREC.Setup237 setting rather
    ''' than from jnR.
    ''' </summary>
    Public Sub jnTableInsert(ByVal dbName As String, ByVal jnTable As String, ByVal jnR As jnRecord)
        Dim sysString As String

        sysString = " REPLACE INTO " & jnTable & " "
        sysString = sysString & " ( jn_saup, jn_weibgu, jn_chart, jn_yuhyung, jn_jinchal, jn_saupkiho, jn_suname, jn_jumin, jn_jungno, " &
                                  "jn_piboname, jn_jongbl, jn_username, jn_enctype ) "
        sysString = sysString & " VALUES ( "
        sysString = sysString & " '" & jnR.Saup & "', '" & jnR.Weibgu & "', '" & jnR.Chart & "', '" & jnR.Yuhyung & "', " &
                                "'" & jnR.Jinchal & "', '" & jnR.SaupKiho & "', '" & modCommon.SqlStr(jnR.Suname, 0) & "', " & Encryptsql(jnR.Jumin) & ", "
        sysString = sysString & " '" & jnR.Jungno & "', '" & modCommon.SqlStr(jnR.Piboname, 0) & "', '" & jnR.Jongbl & "', '" & jnR.Username & "', " &
                                "'" & WSREC.Setup237 & "' ) "
        Call My_EXECUTE(myCon, sysString, dbName)

    End Sub

    ''' <summary>
    ''' Replaces one row in jsTable of dbName. jrAuto and Dup go in unquoted and everything else as
    ''' quoted text. js_symd is filled from jsR.Ymd, the same value as js_ymd.
    ''' </summary>
    Public Sub jsTableInsert(ByVal dbName As String, ByVal jsTable As String, ByVal jsR As jsRecord)
        Dim sysString As String

        sysString = " REPLACE INTO " & jsTable & " "
        sysString = sysString & " ( js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_dd, js_ymd, js_dup, js_skcode, " &
                                  "js_kwamok, js_symd, js_sanghae, js_specialcode, js_result, "
        sysString = sysString & " js_username, js_part, js_etc1, js_etc2, js_etc3, js_dockind, js_docmeonheo, js_etc4, js_etc5, js_indate, " &
                                "js_etc6, js_etc7, js_etc8, js_etc9, js_etc10 ) "
        sysString = sysString & " VALUES ("
        sysString = sysString & " " & jsR.jrAuto & ", '" & jsR.Saup & "', '" & jsR.Weibgu & "', '" & jsR.Chart & "', '" & jsR.Yuhyung & "', " &
                                "'" & jsR.Jinchal & "', '" & jsR.Dd & "', '" & jsR.Ymd & "', " & jsR.Dup & ", "
        sysString = sysString & " '" & jsR.skCode & "', '" & jsR.Kwamok & "', '" & jsR.Ymd & "', '" & jsR.Sanghae & "', '" & jsR.SpecialCode & "', " &
                                "'" & jsR.Result & "', '" & jsR.Username & "', '" & jsR.Part & "', "
        sysString = sysString & " '" & jsR.Etc1 & "', '" & jsR.Etc2 & "', '" & jsR.Etc3 & "', '" & jsR.docKind & "', '" & jsR.docMeonheo & "', " &
                                "'" & jsR.Etc4 & "', '" & jsR.Etc5 & "', '" & jsR.inDate & "', "
        sysString = sysString & " '" & jsR.Etc6 & "', '" & jsR.Etc7 & "', '" & jsR.Etc8 & "', '" & jsR.Etc9 & "', '" & jsR.Etc10 & "' ) "
        Call My_EXECUTE(myCon, sysString, dbName)

    End Sub

    ''' <summary>
    ''' Replaces one row in jcTable of dbName. jrAuto, Dup and jyDup go in unquoted, and Chamgo is
    ''' quoted without SqlStr. jcToHistoryTable later reads rows by these same key columns and drops
    ''' those whose jc_chgubun is '2'.
    ''' </summary>
    Public Sub jcTableInsert(ByVal dbName As String, ByVal jcTable As String, ByVal jcR As jcRecord)
        Dim sysString As String

        sysString = " REPLACE INTO " & jcTable & " "
        sysString = sysString & " ( jc_jrauto, jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_dd, jc_ymd, jc_dup, " &
                                  "jc_chgubun, jc_spgubun, jc_spcode, jc_yscode, jc_jydup, jc_chamgo, "
        sysString = sysString & " jc_username, jc_indate, jc_etc1, jc_etc2, jc_etc3, jc_etc4, jc_etc5 ) "
        sysString = sysString & " VALUES ( "
        sysString = sysString & " " & jcR.jrAuto & ", '" & jcR.Saup & "', '" & jcR.Weibgu & "', '" & jcR.Chart & "', '" & jcR.Yuhyung & "', " &
                                "'" & jcR.Jinchal & "', '" & jcR.Dd & "', '" & jcR.Ymd & "', " & jcR.Dup & ", "
        sysString = sysString & " '" & jcR.chGubun & "', '" & jcR.spGubun & "', '" & jcR.spCode & "', '" & jcR.ysCode & "', " & jcR.jyDup & ", " &
                                "'" & jcR.Chamgo & "', '" & jcR.Username & "', '" & jcR.inDate & "', "
        sysString = sysString & " '" & jcR.Etc1 & "', '" & jcR.Etc2 & "', '" & jcR.Etc3 & "', '" & jcR.Etc4 & "', '" & jcR.Etc5 & "' ) "
        Call My_EXECUTE(myCon, sysString, dbName)

    End Sub

    ''' <summary>
    ''' Replaces one row in kbTable of dbName. Gyobu, Gigan and Chongto go in unquoted and the rest
    ''' as quoted text.
    ''' </summary>
    Public Sub kbTableInsert(ByVal dbName As String, ByVal kbTable As String, ByVal kbR As kbRecord)
        Dim sysString As String

        sysString = " REPLACE INTO " & kbTable & " "
        sysString = sysString & " ( kb_jrauto, kb_saup, kb_weibgu, kb_chart, kb_yuhyung, kb_jinchal, kb_dd, kb_ymd, kb_gyobu, kb_gigan, " &
                                  "kb_chongto, kb_indate, kb_etc1, kb_etc2, kb_etc3, kb_etc4, kb_etc5 ) "
        sysString = sysString & " VALUES ( "
        sysString = sysString & " " & kbR.jrAuto & ", '" & kbR.Saup & "', '" & kbR.Weibgu & "', '" & kbR.Chart & "', '" & kbR.Yuhyung & "', " &
                                "'" & kbR.Jinchal & "', '" & kbR.Dd & "', '" & kbR.Ymd & "', " & kbR.Gyobu & ",  "
        sysString = sysString & " " & kbR.Gigan & ", " & kbR.Chongto & ", '" & kbR.inDate & "', "
        sysString = sysString & " '" & kbR.Etc1 & "', '" & kbR.Etc2 & "', '" & kbR.Etc3 & "', '" & kbR.Etc4 & "', '" & kbR.Etc5 & "' ) "
        Call My_EXECUTE(myCon, sysString, dbName)

    End Sub


    ''' <summary>
    ''' Writes the same jy row as hjyTableInsert but without the basis, secode, chim and hyul1 to
    ''' hyul3 columns and their jy_o counterparts. The mapping is otherwise identical: jy_etc1 from
    ''' mcCode, jy_dc '0', jy_o columns reset and sign columns NULL.
    ''' </summary>
    Public Sub jyTableInsert(ByVal dbName As String, ByVal jyTable As String, ByVal jyR As jyRecord)
        Dim sysString As String

        sysString = " REPLACE INTO " & jyTable & " "
        sysString = sysString & " ( jy_auto, jy_jrauto, jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_dd, jy_ymd, jy_dup, " &
                                  "jy_mcauto, jy_yscode, jy_myung, jy_gu, jy_wecode, "
        sysString = sysString & " jy_hcode, jy_mcode, jy_danga, jy_jumsu, jy_ilto, jy_haesu, jy_chongto, jy_htoyak, jy_yongbup, jy_simya, " &
                                "jy_extendcode, jy_gyobu, jy_kumak, jy_gumymd, "
        sysString = sysString & " jy_changeymd, jy_gschk, jy_username, jy_giwang, jy_dpgubun, jy_dpcode, jy_sutakkiho, jy_send, jy_bcode, " &
                                "jy_jcode, jy_chamgo, jy_bs, jy_rilto, jy_milto, "
        sysString = sysString & " jy_lilto, jy_dilto, jy_bilto, jy_ybchasu, jy_etc1, jy_etc2, jy_etc3, jy_etc4, jy_etc5, jy_dc, jy_orderday, " &
                                "jy_orderchongto, jy_tewonyak, jy_ogu, "
        sysString = sysString & " jy_owecode, jy_oilto, jy_ohaesu, jy_ochongto, jy_oyongbup, jy_osimya, jy_ogonghyu, jy_ostat, jy_ogschk, " &
                                "jy_oextendcode, jy_ochamgo, jy_ogiwang, "
        sysString = sysString & " jy_odpgubun, jy_odpcode, jy_osend, jy_docdate, jy_dcdate, jy_pudate, jy_actdate, jy_docuser, jy_upuser, " &
                                "jy_dcuser, jy_puuser, jy_actuser, jy_insign, "
        sysString = sysString & " jy_docsign, jy_upsign, jy_dcsign, jy_pusign, jy_actsign, jy_incert, jy_doccert, jy_upcert, jy_dccert, " &
                                "jy_pucert, jy_actcert, jy_etc6, jy_etc7, jy_etc8, "
        sysString = sysString & " jy_etc9, jy_etc10, jy_etc11, jy_etc12, jy_etc13, jy_etc14, jy_etc15, jy_ordernumber, jy_durnumber, jy_etc16, " &
                                "jy_etc17, jy_etc18, jy_etc19, jy_etc20 ) "
        sysString = sysString & " VALUES ( "
        sysString = sysString & " " & jyR.Auto & ", " & jyR.jrAuto & ", '" & jyR.Saup & "', '" & jyR.Weibgu & "', '" & jyR.Chart & "', " &
                                "'" & jyR.Yuhyung & "', '" & jyR.Jinchal & "', '" & jyR.Dd & "', '" & jyR.Ymd & "', "
        sysString = sysString & " " & jyR.Dup & ", " & jyR.mcAuto & ", '" & jyR.ysCode & "', " &
                                "'" & modCommon.SqlStr(jyR.Myung, 0) & "', '" & jyR.Gu & "', '" & jyR.Wecode & "', '" & jyR.hCode & "', " &
                                "'" & jyR.mCode & "', " & jyR.Danga & ", "
        sysString = sysString & " " & jyR.Jumsu & ", " & jyR.Ilto & ", " & jyR.Haesu & ", " & jyR.Chongto & ", " & jyR.Htoyak & ", " &
                                "'" & modCommon.SqlStr(jyR.Yongbup, 0) & "', '" & jyR.Simya & "', '" & jyR.Extendcode & "', " & jyR.Gyobu & ", "
        sysString = sysString & " " & jyR.Kumak & ", '" & jyR.Gumsaymd & "', '" & jyR.Changeymd & "', '" & jyR.gsChk & "', " &
                                "'" & jyR.Username & "', '" & jyR.Giwang & "', '" & jyR.dpGubun & "', '" & jyR.dpCode & "', "
        sysString = sysString & " '" & jyR.SutakKiho & "', '" & jyR.Send & "', '" & jyR.bCode & "', '" & jyR.jCode & "', '" & modCommon.SqlStr(jyR.Chamgo, 0) & "', " &
                                "'" & jyR.Bs & "', " & jyR.rIlto & ", " & jyR.mIlto & ", " & jyR.lIlto & ", "
        sysString = sysString & " " & jyR.dIlto & ", " & jyR.bIlto & ", '" & jyR.ybChasu & "', '" & jyR.mcCode & "', '" & jyR.Etc2 & "', " &
                                "'" & jyR.Etc3 & "', '" & jyR.Etc4 & "', '" & jyR.Etc5 & "', '0', '" & jyR.OrderDay & "', "
        ' Of the 16 jy_o columns here, jy_oilto, jy_ohaesu and jy_ochongto get 0 and the other 13
        ' get an empty string. This list must stay aligned with the shorter column list above.
        sysString = sysString & " " & jyR.OrderChongto & ", '" & jyR.TewonYak & "', '', '', 0, 0, 0, '', '', '', '', '', '', '', '', '', '', '', " &
                                "'" & jyR.docDate & "', '" & jyR.dcDate & "', '" & jyR.puDate & "', "
        sysString = sysString & " '" & jyR.actDate & "', '" & jyR.docUser & "', '" & jyR.upUser & "', '" & jyR.dcUser & "', '" & jyR.puUser & "', " &
                                "'" & jyR.actUser & "', NULL, NULL, NULL, NULL, NULL, NULL, "
        sysString = sysString & " '" & jyR.inCert & "', '" & jyR.docCert & "', '" & jyR.upCert & "', '" & jyR.dcCert & "', '" & jyR.puCert & "', " &
                                "'" & jyR.actCert & "', '" & jyR.Etc6 & "', '" & jyR.Etc7 & "', "
        sysString = sysString & " '" & jyR.Etc8 & "', '" & jyR.Etc9 & "', '" & jyR.Etc10 & "', '" & jyR.Etc11 & "', '" & jyR.Etc12 & "', " &
                                "'" & jyR.Etc13 & "', '" & jyR.Etc14 & "', '" & jyR.Etc15 & "', "
        sysString = sysString & " '" & jyR.orderNumber & "', '" & jyR.durNumber & "', '" & jyR.Etc16 & "', '" & jyR.Etc17 & "', '" & jyR.Etc18 & "', " &
                                "'" & jyR.Etc19 & "', '" & jyR.Etc20 & "' ) "
        Call My_EXECUTE(myCon, sysString, dbName)

    End Sub


End Module
