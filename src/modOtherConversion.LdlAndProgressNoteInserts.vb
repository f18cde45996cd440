' Writes two record structures into MySQL tables by building one REPLACE INTO statement for each
' from the record's fields and running it through modCommon.My_EXECUTE on the shared myCon
' connection with WSREC.DBDir. Text fields pass through EscapeSqlText and are wrapped in single
' quotes, while numeric fields are joined into the SQL bare. ldlTableInsert looks up the row key
' with ldlAutoSeek before writing, looks it up again afterward when that key was 0, and writes it
' back into the caller's record. progressNoteTableInsert writes its record's Auto as given.
' Because REPLACE is used, a row that matches on a primary or unique key is deleted and written
' again rather than rejected.
Imports pelnodexModCommon
Imports MySql.Data.MySqlClient

Partial Module modOtherConversion
    ''' <summary>
    ''' Turns any field value into escaped text for use inside single quotes. Convert.ToString gives
    ''' an empty string for Nothing, so a missing value becomes '' in the SQL rather than an error.
    ''' MySqlHelper.EscapeString escapes quotes and backslashes, so a value such as O'Neil keeps its
    ''' quote as data and does not end the literal.
    ''' </summary>
    Private Function EscapeSqlText(ByVal value As Object) As String
        Return MySqlHelper.EscapeString(Convert.ToString(value))
    End Function

    ''' <summary>
    ''' Takes the record ByRef because it changes ldlR.Auto, both before and possibly after the
    ''' write, and the caller sees that value.
    ''' </summary>
    Public Sub ldlTableInsert(ByRef ldlR As modOtherStructure.ltcDrgListRecord)
        ' The key comes from the six fields saup, chart, yuhyung, ibymd, startymd and index, not
        ' from any value the caller put in Auto. Saving the same six fields again should therefore
        ' reuse the key that ldlAutoSeek finds, and REPLACE then overwrites that row.
        ldlR.Auto = ldlAutoSeek(ldlR.Saup, ldlR.Chart, ldlR.Yuhyung, ldlR.Ibymd, ldlR.Startymd, ldlR.Index)
        Dim strQuery As String = " REPLACE INTO ltcdrglist "
        ' Values are matched to columns by position only. Any column added, removed or moved in
        ' this list must be changed at the same place in the VALUES part below, or every later
        ' value shifts into the wrong column.
        strQuery = strQuery & " ( ldl_auto, ldl_version, ldl_ymd, ldl_saup, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_jinchal, ldl_index, ldl_change, ldl_beginymd, ldl_yoyangkiho, ldl_suname, ldl_sex, ldl_nai, ldl_jumin, ldl_byungsil, "
        strQuery = strQuery & " ldl_gubun, ldl_stay, ldl_career, ldl_bphigh, ldl_bplow, ldl_a10_a, ldl_a10_b, ldl_a10_c, ldl_a10_d, ldl_a11, ldl_a12_a, ldl_a12_b1, ldl_a12_b2, ldl_a12_b3, ldl_a12_b4, ldl_a12_b5, "
        strQuery = strQuery & " ldl_a12_b6, ldl_a12_b7, ldl_a12_b8, ldl_a13, ldl_a14_a, ldl_a14_b, ldl_a14_c, ldl_a14_d, ldl_a14_e, ldl_a14_f, ldl_a14_g, ldl_b1, ldl_b2, ldl_c1, ldl_c2, ldl_c3, ldl_c4, ldl_c5_a, "
        strQuery = strQuery & " ldl_c5_b, ldl_c5_c, ldl_c5_d, ldl_c5_e, ldl_c5_f, ldl_c5_g, ldl_c5_h, ldl_c5_i, ldl_c5_j, ldl_c5_k, ldl_c5_l, ldl_c5_m, ldl_c5_n, ldl_c6_a, ldl_c6_b1, ldl_c6_b2, ldl_c7_a, ldl_c7_b1, "
        strQuery = strQuery & " ldl_c7_b2, ldl_c7_c, ldl_c7_d1, ldl_c7_d2, ldl_d1, ldl_d2, ldl_d3, ldl_d4, ldl_d5, ldl_d6, ldl_d7, ldl_d8, ldl_d9, ldl_d10, ldl_d11, ldl_d12_a, ldl_d12_b, ldl_d12_c, ldl_e1, ldl_e2, "
        strQuery = strQuery & " ldl_e3_a, ldl_e3_b, ldl_e3_c, ldl_e3_d, ldl_e3_e, ldl_e3_f, ldl_e3_g, ldl_e3_g1, ldl_e3_h, ldl_e4, ldl_f1_a, ldl_f1_a1_a , ldl_f1_a1_b1, ldl_f1_a1_b2, ldl_f1_a2_a, ldl_f1_a2_b1, "
        strQuery = strQuery & " ldl_f1_a2_b2, ldl_f1_b, ldl_f1_c, ldl_f1_d, ldl_f1_e, ldl_f1_f, ldl_f1_g, ldl_f1_h, ldl_f1_i, ldl_f1_j, ldl_f1_k, ldl_f1_l, ldl_f1_m, ldl_f1_n, ldl_f1_o, ldl_f1_p, ldl_f1_q, ldl_f1_r, "
        strQuery = strQuery & " ldl_f1_s, ldl_f1_t, ldl_f1_u, ldl_f1_v, ldl_f1_w, ldl_f1_x, ldl_f1_y, ldl_f1_z, ldl_f1_aa, ldl_f1_ab, ldl_f2_a, ldl_f2_b, ldl_f2_c, ldl_f2_d, ldl_f2_e, ldl_f2_f, ldl_f2_g, ldl_f2_h, "
        strQuery = strQuery & " ldl_g1_a, ldl_g1_a1, ldl_g1_a2, ldl_g1_b, ldl_g1_c, ldl_g1_d, ldl_g1_e, ldl_g1_f, ldl_g1_g, ldl_g2_a, ldl_g2_b, ldl_g2_b1, ldl_g2_b2, ldl_g2_b3, ldl_g2_c, ldl_g3_a, ldl_g3_b, ldl_g4, "
        strQuery = strQuery & " ldl_h1, ldl_h21_a, ldl_h21_b1, ldl_h21_b2, ldl_h22, ldl_h23_a, ldl_h23_b1, ldl_h23_b2, ldl_h3_a, ldl_h3_b, ldl_h4_a, ldl_h4_b, ldl_i1_a1, ldl_i1_a2, ldl_i1_a3, ldl_i1_a4, ldl_i1_b1, "
        strQuery = strQuery & " ldl_i1_b2, ldl_i1_b3, ldl_i1_b4, ldl_i2_a, ldl_i2_b, ldl_i3, ldl_i4_a, ldl_i4_b, ldl_i4_b1, ldl_i4_b2, ldl_i4_c, ldl_i4_d, ldl_i4_e, ldl_i5_a, ldl_i5_b, ldl_i5_c, ldl_i5_d, ldl_i5_d1, "
        strQuery = strQuery & " ldl_i5_d2, ldl_i5_e, ldl_i5_e1, ldl_i5_e2, ldl_i5_f, ldl_i5_g, ldl_j1, ldl_j2, ldl_j3, ldl_j4, ldl_k1_a, ldl_k1_b, ldl_k1_c, ldl_k1_d, ldl_k1_e, ldl_k1_e1, ldl_k1_e2, ldl_k1_f, ldl_k1_g, "
        strQuery = strQuery & " ldl_k1_h, ldl_k1_i, ldl_k1_j, ldl_k1_j1, ldl_k1_j2, ldl_k1_k, ldl_k1_l, ldl_k2, ldl_adl, ldl_doctor, ldl_doctorname, ldl_tester, ldl_username, ldl_insertdate, ldl_updateuser, ldl_updatedate, "
        strQuery = strQuery & " ldl_docdate, ldl_nurdate, ldl_etc1, ldl_etc2, ldl_etc3, ldl_etc4, ldl_etc5, ldl_etc6, ldl_etc7, ldl_etc8, ldl_etc9, ldl_etc10, ldl_dc, ldl_dcdate, ldl_dcuser, ldl_docuser, ldl_nuruser, "
        strQuery = strQuery & " ldl_insign, ldl_upsign, ldl_dcsign, ldl_docsign, ldl_nursign, ldl_incert, ldl_upcert, ldl_dccert, ldl_doccert, ldl_nurcert, ldl_etc11, ldl_etc12, ldl_etc13, ldl_etc14, ldl_etc15, ldl_enctype, "
        strQuery = strQuery & " ldl_linetext, ldl_etc16, ldl_etc17, ldl_etc18, ldl_etc19, ldl_etc20 ) "
        strQuery = strQuery & " VALUES ( "
        ' Auto is the one value here written without quotes, so it goes in as a number.
        strQuery = strQuery & " " & ldlR.Auto & ", '" & EscapeSqlText(ldlR.Version) & "', '" & EscapeSqlText(ldlR.Ymd) & "', '" & EscapeSqlText(ldlR.Saup) & "', '" & EscapeSqlText(ldlR.Chart) & "', '" & EscapeSqlText(ldlR.Yuhyung) & "', '" & EscapeSqlText(ldlR.Ibymd) & "', '" & EscapeSqlText(ldlR.Startymd) & "', '" & EscapeSqlText(ldlR.Jinchal) & "', '" & EscapeSqlText(ldlR.Index) & "', '" & EscapeSqlText(ldlR.Change) & "', "
        ' Jumin is not quoted or escaped here. Whatever modCommon.Encryptsql returns is pasted in
        ' as-is, so it must already be a complete SQL expression.
        strQuery = strQuery & " '" & EscapeSqlText(ldlR.Beginymd) & "', '" & EscapeSqlText(ldlR.YoyangKiho) & "', '" & EscapeSqlText(ldlR.Suname) & "', '" & EscapeSqlText(ldlR.Sex) & "', '" & EscapeSqlText(ldlR.Nai) & "', " & modCommon.Encryptsql(ldlR.Jumin) & ", '" & EscapeSqlText(ldlR.Byungsil) & "', '" & EscapeSqlText(ldlR.Gubun) & "', "
        ' From here on, fields without quotes go in bare and must each print as a numeric literal.
        ' Arrays are read from index 1 upward, for example A10(1) to A10(4) for ldl_a10_a to
        ' ldl_a10_d, and index 0 is never read.
        strQuery = strQuery & " '" & EscapeSqlText(ldlR.Stay) & "', '" & EscapeSqlText(ldlR.Career) & "', " & ldlR.BPHigh & ", " & ldlR.BPLow & ", " & ldlR.A10(1) & ", " & ldlR.A10(2) & ", " & ldlR.A10(3) & ", " & ldlR.A10(4) & ", " & ldlR.A11 & ", " & ldlR.A12_a & ", "
        strQuery = strQuery & " " & ldlR.A12_b(1) & ", " & ldlR.A12_b(2) & ", " & ldlR.A12_b(3) & ", " & ldlR.A12_b(4) & ", " & ldlR.A12_b(5) & ", " & ldlR.A12_b(6) & ", " & ldlR.A12_b(7) & ", " & ldlR.A12_b(8) & ", " & ldlR.A13 & ", "
        strQuery = strQuery & " " & ldlR.A14(1) & ", " & ldlR.A14(2) & ", " & ldlR.A14(3) & ", " & ldlR.A14(4) & ", " & ldlR.A14(5) & ", " & ldlR.A14(6) & ", " & ldlR.A14(7) & ", " & ldlR.B1 & ", '" & EscapeSqlText(ldlR.B2) & "', '" & EscapeSqlText(ldlR.C1) & "', '" & EscapeSqlText(ldlR.C2) & "', "
        strQuery = strQuery & " '" & EscapeSqlText(ldlR.C3) & "', '" & EscapeSqlText(ldlR.C4) & "', '" & EscapeSqlText(ldlR.C5(1)) & "', '" & EscapeSqlText(ldlR.C5(2)) & "', '" & EscapeSqlText(ldlR.C5(3)) & "', '" & EscapeSqlText(ldlR.C5(4)) & "', '" & EscapeSqlText(ldlR.C5(5)) & "', '" & EscapeSqlText(ldlR.C5(6)) & "', '" & EscapeSqlText(ldlR.C5(7)) & "', '" & EscapeSqlText(ldlR.C5(8)) & "', '" & EscapeSqlText(ldlR.C5(9)) & "', "
        strQuery = strQuery & " '" & EscapeSqlText(ldlR.C5(10)) & "', '" & EscapeSqlText(ldlR.C5(11)) & "', '" & EscapeSqlText(ldlR.C5(12)) & "', '" & EscapeSqlText(ldlR.C5(13)) & "', '" & EscapeSqlText(ldlR.C5(14)) & "', '" & EscapeSqlText(ldlR.C6_a) & "', " & ldlR.C6_b1 & ", '" & EscapeSqlText(ldlR.C6_b2) & "', " & ldlR.C7_a & ", '" & EscapeSqlText(ldlR.C7_b1) & "', "
        strQuery = strQuery & " '" & EscapeSqlText(ldlR.C7_b2) & "', " & ldlR.C7_c & ", " & ldlR.C7_d1 & ", '" & EscapeSqlText(ldlR.C7_d2) & "', " & ldlR.D(1) & ", " & ldlR.D(2) & ", " & ldlR.D(3) & ", " & ldlR.D(4) & ", " & ldlR.D(5) & ", " & ldlR.D(6) & ", " & ldlR.D(7) & ", " & ldlR.D(8) & ", "
        strQuery = strQuery & " " & ldlR.D(9) & ", " & ldlR.D(10) & ", " & ldlR.D11 & ", " & ldlR.D12_a & ", " & ldlR.D12_b & ", " & ldlR.D12_c & ", " & ldlR.E1 & ", " & ldlR.E2 & ", " & ldlR.E3(1) & ", " & ldlR.E3(2) & ", " & ldlR.E3(3) & ", " & ldlR.E3(4) & ", "
        ' Scalar sub-fields are placed between array elements to follow the column list. E3(7)
        ' fills ldl_e3_g, E3_g1 fills ldl_e3_g1, then E3(8) fills ldl_e3_h. Likewise F1(1) fills
        ' ldl_f1_a, the five F1_a1/F1_a2 fields follow, and F1(2) fills ldl_f1_b.
        strQuery = strQuery & " " & ldlR.E3(5) & ", " & ldlR.E3(6) & ", " & ldlR.E3(7) & ", '" & EscapeSqlText(ldlR.E3_g1) & "', " & ldlR.E3(8) & ", " & ldlR.E4 & ", " & ldlR.F1(1) & ", '" & EscapeSqlText(ldlR.F1_a1_a) & "', " & ldlR.F1_a1_b1 & ", " & ldlR.F1_a1_b2 & ", '" & EscapeSqlText(ldlR.F1_a2_a) & "', "
        strQuery = strQuery & " " & ldlR.F1_a2_b1 & ", '" & EscapeSqlText(ldlR.F1_a2_b2) & "', " & ldlR.F1(2) & ", " & ldlR.F1(3) & ", " & ldlR.F1(4) & ", " & ldlR.F1(5) & ", " & ldlR.F1(6) & ", " & ldlR.F1(7) & ", " & ldlR.F1(8) & ", " & ldlR.F1(9) & ", " & ldlR.F1(10) & ", "
        strQuery = strQuery & " " & ldlR.F1(11) & ", " & ldlR.F1(12) & ", " & ldlR.F1(13) & ", " & ldlR.F1(14) & ", " & ldlR.F1(15) & ", " & ldlR.F1(16) & ", " & ldlR.F1(17) & ", " & ldlR.F1(18) & ", " & ldlR.F1(19) & ", " & ldlR.F1(20) & ", " & ldlR.F1(21) & ", "
        strQuery = strQuery & " " & ldlR.F1(22) & ", " & ldlR.F1(23) & ", " & ldlR.F1(24) & ", " & ldlR.F1(25) & ", " & ldlR.F1(26) & ", " & ldlR.F1(27) & ", " & ldlR.F1(28) & ", " & ldlR.F2(1) & ", " & ldlR.F2(2) & ", " & ldlR.F2(3) & ", " & ldlR.F2(4) & ", "
        ' The same interleaving applies to G1: G1(1) fills ldl_g1_a, then G1_a1 and G1_a2, then
        ' G1(2) fills ldl_g1_b.
        strQuery = strQuery & " " & ldlR.F2(5) & ", " & ldlR.F2(6) & ", " & ldlR.F2(7) & ", " & ldlR.F2(8) & ", " & ldlR.G1(1) & ", " & ldlR.G1_a1 & ", " & ldlR.G1_a2 & ", " & ldlR.G1(2) & ", " & ldlR.G1(3) & ", " & ldlR.G1(4) & ", " & ldlR.G1(5) & ", "
        strQuery = strQuery & " " & ldlR.G1(6) & ", " & ldlR.G1(7) & ", " & ldlR.G2_a & ", " & ldlR.G2_b & ", " & ldlR.G2_b1 & ", " & ldlR.G2_b2 & ", " & ldlR.G2_b3 & ", " & ldlR.G2_c & ", " & ldlR.G3_a & ", " & ldlR.G3_b & ", " & ldlR.G4 & ", " & ldlR.H1 & ", "
        strQuery = strQuery & " " & ldlR.H21_a & ", " & ldlR.H21_b1 & ", '" & EscapeSqlText(ldlR.H21_b2) & "', " & ldlR.H22 & ", " & ldlR.H23_a & ", " & ldlR.H23_b1 & ", '" & EscapeSqlText(ldlR.H23_b2) & "', " & ldlR.H3_a & ", " & ldlR.H3_b & ", '" & EscapeSqlText(ldlR.H4_a) & "', '" & EscapeSqlText(ldlR.H4_b) & "', "
        strQuery = strQuery & " " & ldlR.I1_a(1) & ", " & ldlR.I1_a(2) & ", " & ldlR.I1_a(3) & ", " & ldlR.I1_a(4) & ", " & ldlR.I1_b(1) & ", " & ldlR.I1_b(2) & ", " & ldlR.I1_b(3) & ", " & ldlR.I1_b(4) & ", " & ldlR.I2_a & ", '" & EscapeSqlText(ldlR.I2_b) & "', " & ldlR.I3 & ", "
        ' I4(2) fills ldl_i4_b, then I4_b1 and I4_b2, then I4(3) fills ldl_i4_c. I5 and K1 below
        ' follow the same pattern, with their _d1/_d2, _e1/_e2 and _j1/_j2 fields placed after the
        ' element of the matching letter.
        strQuery = strQuery & " " & ldlR.I4(1) & ", " & ldlR.I4(2) & ", " & ldlR.I4_b1 & ", " & ldlR.I4_b2 & ", " & ldlR.I4(3) & ", " & ldlR.I4(4) & ", " & ldlR.I4(5) & ", " & ldlR.I5(1) & ", " & ldlR.I5(2) & ", " & ldlR.I5(3) & ", " & ldlR.I5(4) & ", " & ldlR.I5_d1 & ", "
        strQuery = strQuery & " " & ldlR.I5_d2 & ", " & ldlR.I5(5) & ", " & ldlR.I5_e1 & ", " & ldlR.I5_e2 & ", " & ldlR.I5(6) & ", " & ldlR.I5(7) & ", " & ldlR.J1 & ", " & ldlR.J2 & ", " & ldlR.J3 & ", " & ldlR.J4 & ", " & ldlR.K1(1) & ", " & ldlR.K1(2) & ", "
        strQuery = strQuery & " " & ldlR.K1(3) & ", " & ldlR.K1(4) & ", " & ldlR.K1(5) & ", " & ldlR.K1_e1 & ", " & ldlR.K1_e2 & ", " & ldlR.K1(6) & ", " & ldlR.K1(7) & ", " & ldlR.K1(8) & ", " & ldlR.K1(9) & ", " & ldlR.K1(10) & ", " & ldlR.K1_j1 & ", "
        ' ldl_username comes from the global USERNAME, not from the record, so it always holds the
        ' user running this call.
        strQuery = strQuery & " " & ldlR.K1_j2 & ", " & ldlR.K1(11) & ", " & ldlR.K1(12) & ", " & ldlR.K2 & ", " & ldlR.ADL & ", '" & EscapeSqlText(ldlR.Doctor) & "', '" & EscapeSqlText(ldlR.doctorName) & "', '" & EscapeSqlText(ldlR.Tester) & "', '" & EscapeSqlText(USERNAME) & "', "
        ' ldl_insertdate is stamped by the database clock as a 14-digit string of year, month,
        ' day, hour, minute and second. Any insert date held in the record is ignored, and
        ' ldl_updateuser and ldl_updatedate are cleared.
        strQuery = strQuery & " DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '', '" & EscapeSqlText(ldlR.docDate) & "', '" & EscapeSqlText(ldlR.nurDate) & "', '" & EscapeSqlText(ldlR.Etc1) & "', '" & EscapeSqlText(ldlR.Etc2) & "', '" & EscapeSqlText(ldlR.Etc3) & "', '" & EscapeSqlText(ldlR.Etc4) & "', '" & EscapeSqlText(ldlR.Etc5) & "', '" & EscapeSqlText(ldlR.Etc6) & "', "
        ' Each write resets the discontinue state: ldl_dc becomes '0' and its date and user are
        ' blanked. ldl_upsign and ldl_dcsign become NULL, while the record's inSign, docSign and
        ' nurSign are kept.
        strQuery = strQuery & " '" & EscapeSqlText(ldlR.Etc7) & "', '" & EscapeSqlText(ldlR.Etc8) & "', '" & EscapeSqlText(ldlR.Etc9) & "', '" & EscapeSqlText(ldlR.Etc10) & "', '0', '', '', '" & EscapeSqlText(ldlR.docUser) & "', '" & EscapeSqlText(ldlR.nurUser) & "', '" & EscapeSqlText(ldlR.inSign) & "', NULL, NULL, '" & EscapeSqlText(ldlR.docSign) & "', '" & EscapeSqlText(ldlR.nurSign) & "', "
        ' ldl_upcert, ldl_dccert, ldl_doccert and ldl_nurcert are written as empty strings.
        ' ldl_enctype comes from the setting WSREC.Setup237 rather than from the record.
        strQuery = strQuery & " '" & EscapeSqlText(ldlR.inCert) & "', '', '', '', '', '" & EscapeSqlText(ldlR.Etc11) & "', '" & EscapeSqlText(ldlR.Etc12) & "', '" & EscapeSqlText(ldlR.Etc13) & "', '" & EscapeSqlText(ldlR.Etc14) & "', '" & EscapeSqlText(ldlR.Etc15) & "', '" & EscapeSqlText(WSREC.Setup237) & "', '" & EscapeSqlText(ldlR.lineText) & "', '" & EscapeSqlText(ldlR.Etc16) & "', "
        strQuery = strQuery & " '" & EscapeSqlText(ldlR.Etc17) & "', '" & EscapeSqlText(ldlR.Etc18) & "', '" & EscapeSqlText(ldlR.Etc19) & "', '" & EscapeSqlText(ldlR.Etc20) & "' ) "
        ' The statement runs on the shared myCon connection. No error handling or transaction
        ' appears here, so a failure is left to My_EXECUTE.
        modCommon.My_EXECUTE(myCon, strQuery, WSREC.DBDir)

        '저장후 디비에서 sequence 시퀀스 번호를 알아옴..
        If ldlR.Auto = 0 Then
            ' The lookup runs again only when the first one gave 0. This is the only point where
            ' the caller's Auto can change after the write, so callers that need the stored key
            ' should read ldlR.Auto after this sub returns.
            ldlR.Auto = ldlAutoSeek(ldlR.Saup, ldlR.Chart, ldlR.Yuhyung, ldlR.Ibymd, ldlR.Startymd, ldlR.Index)
        End If
    End Sub

    '경과기록지를 디비에 쓴다.
    Public Sub progressNoteTableInsert(ByVal progR As modOtherStructure.progressNoteRecord)
        ' Unlike ldlTableInsert, the record is taken ByVal and is not changed. Auto, the dates and
        ' the users are all written exactly as the caller set them, with no key lookup and no
        ' server timestamp.
        Dim strQuery As String
        strQuery = " REPLACE INTO progressnote "
        strQuery = strQuery & " ( prog_auto, prog_gubun, prog_saup, prog_weibgu, prog_chart, prog_yuhyung, prog_jinchal, prog_ymd, prog_dup, prog_time, prog_progress, prog_rtf, prog_username, prog_etc1, "
        strQuery = strQuery & " prog_etc2, prog_etc3, prog_etc4, prog_etc5, prog_dc, prog_indate, prog_update, prog_dcdate, prog_inuser, prog_upuser, prog_dcuser, prog_insign, prog_upsign, prog_dcsign, "
        strQuery = strQuery & " prog_incert, prog_upcert, prog_dccert, prog_etc6, prog_etc7, prog_etc8, prog_etc9, prog_etc10 )   "
        strQuery = strQuery & " VALUES ( "
        ' Auto and Dup are written without quotes, so each must print as a numeric literal. The
        ' rest of the text fields are escaped and quoted.
        strQuery = strQuery & " " & progR.Auto & ", '" & EscapeSqlText(progR.Gubun) & "', '" & EscapeSqlText(progR.Saup) & "', '" & EscapeSqlText(progR.Weibgu) & "', '" & EscapeSqlText(progR.Chart) & "', '" & EscapeSqlText(progR.Yuhyung) & "', '" & EscapeSqlText(progR.Jinchal) & "', '" & EscapeSqlText(progR.Ymd) & "', " & progR.Dup & ", '" & EscapeSqlText(progR.Time) & "', "
        strQuery = strQuery & " '" & EscapeSqlText(progR.Progess) & "', '" & EscapeSqlText(progR.Rtf) & "', '" & EscapeSqlText(progR.Username) & "', '" & EscapeSqlText(progR.Etc1) & "', '" & EscapeSqlText(progR.Etc2) & "', '" & EscapeSqlText(progR.Etc3) & "', '" & EscapeSqlText(progR.Etc4) & "', '" & EscapeSqlText(progR.Etc5) & "', '" & EscapeSqlText(progR.Dc) & "', "
        ' prog_insign, prog_upsign and prog_dcsign are always written as NULL, while the three
        ' cert columns keep the record's values.
        strQuery = strQuery & " '" & EscapeSqlText(progR.inDate) & "', '" & EscapeSqlText(progR.upDate) & "', '" & EscapeSqlText(progR.dcDate) & "', '" & EscapeSqlText(progR.inUser) & "', '" & EscapeSqlText(progR.upUser) & "', '" & EscapeSqlText(progR.dcUser) & "', NULL, NULL, NULL, '" & EscapeSqlText(progR.inCert) & "', '" & EscapeSqlText(progR.upCert) & "', '" & EscapeSqlText(progR.dcCert) & "', "
        strQuery = strQuery & " '" & EscapeSqlText(progR.Etc6) & "', '" & EscapeSqlText(progR.Etc7) & "', '" & EscapeSqlText(progR.Etc8) & "', '" & EscapeSqlText(progR.Etc9) & "', '" & EscapeSqlText(progR.Etc10) & "' ) "
        ' The statement runs on the same shared connection and DBDir setting as the ldl insert.
        ' Auto is not read back afterward.
        modCommon.My_EXECUTE(myCon, strQuery, WSREC.DBDir)
    End Sub

End Module
