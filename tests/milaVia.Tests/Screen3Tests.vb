' Screen 3 (frmOtherType3, 브레인 ASP): each job run from the screen as the main window opens it, on
' source tables that the tests make in the SQL Server database ASP (MariaDB database asp, through the
' SQL Server stand-in); the rows written to the target are checked. Charts and codes start with 39.
Public Class Screen3Tests
    Implements IDisposable

    ''' <summary>
    ''' Names of every source table Source has made, in order, so Dispose can drop them; a table
    ''' sourced twice appears twice, which is harmless because the drop uses IF EXISTS.
    ''' </summary>
    Private ReadOnly made As New List(Of String)
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType3

    Public Sub New()
        ' Connect and ComNameSeek run before anything else, so every later Exec, Rows and
        ' My_SELECT call has myCon to work with.
        Connect()
        ComNameSeek()
        ' The statement is run against database test because asp may not exist yet; every Source
        ' call afterwards writes into asp.
        Exec("CREATE DATABASE IF NOT EXISTS asp", "test")
        main = New frmOtherConversion
        screen = New frmOtherType3
        ' The screen is opened inside the main window before the main window is shown, so each job
        ' runs with the same parent that barMain and the message boxes belong to.
        OpenInMainWindow(main, screen)
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Each source table is dropped on teardown, including those left behind by a test that
        ' failed halfway; rows written to the target tables are removed by each test's own Finally
        ' block instead.
        For Each t In made
            Exec("DROP TABLE IF EXISTS " & t, "asp")
        Next
        Release(main)
    End Sub

    Private Shared Sub Exec(sql As String, db As String)
        ' A return value of -1 from My_EXECUTE fails the test at once, so a setup or cleanup
        ' statement cannot fail silently.
        Assert.NotEqual(-1, My_EXECUTE(myCon, sql, db))
    End Sub

    Private Shared Function Rows(sql As String, Optional db As String = "milavia") As String()
        ' Each row becomes one string of its trimmed values joined by "|", so a whole result can
        ' be compared with a short array; an empty value leaves nothing between its bars, as in
        ' "S39002||".
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Trim(v & "")))).ToArray()
    End Function

    ''' <summary>A source table of the SQL Server database ASP: columns (all text unless typed) and rows.</summary>
    Private Sub Source(table As String, columns As String, ParamArray values As String())
        ' The table is recorded before it is created, so Dispose still drops it if the CREATE or
        ' an INSERT fails.
        made.Add(table)
        Exec("DROP TABLE IF EXISTS " & table, "asp")
        ' A column given with a type, such as "toma_cnt INT", is kept as written; a bare name,
        ' such as "toma_key", becomes "toma_key VARCHAR(40)".
        Exec("CREATE TABLE " & table & " (" & String.Join(", ", columns.Split(","c).Select(Function(c) If(c.Trim().Contains(" "), c, c.Trim() & " VARCHAR(40)"))) & ")", "asp")
        For Each v In values
            ' Each value string is pasted into the INSERT as raw SQL, so text must carry its own
            ' quotes; with no values the table is created empty.
            Exec("INSERT INTO " & table & " VALUES (" & v & ")", "asp")
        Next
    End Sub

    ''' <summary>Clicks a button of the screen; returns the texts of the message boxes it showed.</summary>
    Private Function Click(button As DevComponents.DotNetBar.ButtonX) As List(Of String)
        Return Answer(Sub() button.PerformClick())
    End Function

    <Fact>
    Public Sub Hospital_info_writes_the_setup_keys()
        Source("aspmedm", "medm_key, medm_san_no, medm_h_name, medm_owner, medm_mk_no, medm_tel, medm_fax, medm_posm, medm_juso, medm_jumin, medm_f_date",
               "'39001', '3900111', '삼구의원', '홍길동', '39-77', '02-390-0001', '02-390-0002', '03900', '서울 삼구로 1', '700101-1234567', '20390101'")
        ' The setup rows of kwamok 00 and 01 are read before the job overwrites them and are put
        ' back in the Finally block, because these keys are shared settings and are not test-only
        ' codes.
        Dim saved = My_SELECT(myCon, "SELECT * FROM setup WHERE su_kwamok IN ('00', '01')", "milavia")
        Try
            Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
            ' The expected values come from the single source row: the name goes to both 00/001
            ' and 01/003, the owner to 01/006, and only the first six characters of
            ' "700101-1234567" to 01/025.
            Assert.Equal({"00|001|삼구의원", "01|003|삼구의원", "01|006|홍길동", "01|013|의원", "01|025|700101"},
                         Rows("SELECT su_kwamok, su_no, su_value FROM setup WHERE (su_kwamok, su_no) IN (('00','001'),('01','003'),('01','006'),('01','013'),('01','025')) ORDER BY 1, 2"))
        Finally
            Exec("DELETE FROM setup WHERE su_kwamok IN ('00', '01')", "milavia")
            For Each r As DataRow In saved.Rows
                setupTableInsert(r("su_kwamok"), r("su_no"), r("su_value") & "")
            Next
        End Try
    End Sub

    ' Doctors 39 (의사) and 38 (한의사) through the doctor job; the other jobs look them up by source key.
    Private Sub Doctors()
        ' Two doctors, keyed 39 and 38; the second has alias 한의 and gwam 80, which should make it
        ' the 한의사 row. Cleanup finds them by doctor_etc10, which holds the source key.
        Source("aspdctr", "dctr_hid, dctr_key, dctr_name, dctr_alias, dctr_lics, dctr_gwam, dctr_close",
               "'H39', '39', '김삼구', '', '39001', '01', '0'", "'H39', '38', '이삼팔', '한의', '39002', '80', '0'")
        ' The message from the doctor job is not checked here; callers use this only to make
        ' doctors 38 and 39 exist for later lookups.
        Click(screen.cmdConv2)
    End Sub

    <Fact>
    Public Sub Doctor_info_rebuilds_the_doctors()
        Try
            Doctors()
            ' The doctor code equals the source key. The 한의 row gets saup 02 and kind 한의사, and the
            ' other gets 01 and 의사.
            Assert.Equal({"38|02|한의|80|한의사", "39|01|김삼구|01|의사"},
                         Rows("SELECT doctor_code, doctor_saup, doctor_myung, doctor_kwamok, doctor_jong FROM doctor WHERE doctor_etc10 IN ('38', '39') ORDER BY 1"))
        Finally
            Exec("DELETE FROM doctor WHERE doctor_etc10 IN ('38', '39')", "milavia")
        End Try
    End Sub

    <Fact>
    Public Sub Room_info_writes_rooms_and_their_ward()
        ' Room 901 has two bed rows and room 902 has one bed with no patient; the rooms are
        ' counted whether or not a patient occupies them.
        Source("aspbedm", "bedm_cham, bedm_in_date, bedm_room, bedm_key",
               "'39000001', '20390301', '901', '1'", "'39000002', '20390301', '901', '2'", "'', '', '902', '1'")
        Try
            Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(screen.cmdConv3))
            ' Room 901 becomes sil 0901 with a bed value of 02 (its two rows), and 902 becomes
            ' 0902 with 01. Both fall under ward 900, which is named 9병동 in bsbase.
            Assert.Equal({"900|0901|02", "900|0902|01"}, Rows("SELECT bs_dong, bs_sil, bs_bed FROM bs WHERE bs_dong = '900' ORDER BY 2"))
            Assert.Equal({"9병동"}, Rows("SELECT bsb_stationname FROM bsbase WHERE bsb_station = '900'"))
        Finally
            Exec("DELETE FROM bs WHERE bs_dong = '900'", "milavia")
            Exec("DELETE FROM bsbase WHERE bsb_station = '900'", "milavia")
        End Try
    End Sub

    ' A 지역(5) code is kept only with seven characters.
    <Fact>
    Public Sub Business_codes_go_to_jh_by_insurance_type()
        ' '3900001' (seven characters, part 5) is kept as type 05; '39002' (five characters, part
        ' 5) is dropped; '39003' (part 1) is kept as type 04.
        Source("asporgm", "orgm_key, orgm_name, orgm_part", "'3900001', '삼구공단', '5'", "'39002', '짧은기호', '5'", "'39003', '삼구회사', '1'")
        Try
            Assert.Equal({"변환이 완료되었습니다.!!"}, Click(screen.cmdConv4))
            Assert.Equal({"3900001|삼구공단|05", "39003|삼구회사|04"}, Rows("SELECT jh_saupkiho, jh_saupmyung, jh_yuhyung FROM jh WHERE jh_saupkiho LIKE '39%' ORDER BY 1"))
        Finally
            Exec("DELETE FROM jh WHERE jh_saupkiho LIKE '39%'", "milavia")
        End Try
    End Sub

    ''' <summary>Clicks a button and answers the file dialog it opens with path.</summary>
    Private Function ClickWithFile(button As DevComponents.DotNetBar.ButtonX, path As String) As List(Of String)
        ' The file name is set before the click, so the dialog answered with OK hands the job this
        ' path.
        screen.fdlgConv.FileName = path
        Dim shown As List(Of String) = Nothing
        ' Click runs inside the callback that WithFileDialog receives, so its message list is
        ' captured in shown and returned after the dialog has been handled.
        WithFileDialog(Sub() shown = Click(button), DialogResult.OK)
        Return shown
    End Function

    <Fact>
    Public Sub Patient_sheet_upload_stages_resident_numbers()
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "screen3-injuk.xlsx")
        ' The first row holds the headers. The second has a chart number padded with leading zeros
        ' and a hyphenated resident number; the third has no resident number and should not be
        ' staged.
        WriteXlsx(path, "yyyy-mm-dd", {New Object() {"차트번호", "성명", "주민번호"}, New Object() {"0039000001", "김삼구", "390101-1234567"}, New Object() {"39000002", "박없음", ""}})
        Try
            ' A successful upload is expected to show no message box at all.
            Assert.Empty(ClickWithFile(screen.cmdConv5, path))
            ' The staged chart loses its leading zeros ("0039000001" becomes "39000001"), and the
            ' resident number, read through the expression Decryptsql builds, has no hyphen.
            Assert.Equal({"39000001|김삼구|3901011234567"}, Rows("SELECT bchart, suname, " & Decryptsql("jumin") & " FROM brainwj WHERE bchart LIKE '39%'", "test"))
        Finally
            Exec("DELETE FROM brainwj WHERE bchart LIKE '39%'", "test")
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub Patients_write_wj_and_bh()
        ' The last-visit date is empty and the first-visit date is hyphenated, so both wj dates
        ' are expected to be 20390301.
        Source("aspcham", "cham_key, cham_whanja, cham_jumin1, cham_jumin2, cham_tel, cham_posm, cham_juso, cham_f_date, cham_l_date, cham_hphone, cham_email, cham_birth, cham_memo, cham_bohoja, cham_gwan",
               "'39000001', '김삼구', '390101', '1234567', '02-390-0001', '039-00', '삼구로 1', '2039-03-01', '', '010-3900-0001', '', '', '메모', '', '2'")
        Source("aspchametc", "chametc_key, chametc_memo", "'39000001', '추가메모'")
        ' The insurance row points at business 39003, whose part 1 is what makes bh_yuhyung 04, as
        ' in the business-code job.
        Source("aspchao", "chao_cham, chao_dae, chao_orgm, chao_jeung, chao_tprt", "'39000001', '0', '39003', '12345', '0'")
        Source("asporgm", "orgm_key, orgm_name, orgm_part", "'39003', '삼구회사', '1'")
        Try
            Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
            ' The post code "039-00" loses its hyphen. The memo from aspcham and the memo from
            ' aspchametc are joined with CR LF, and wj_xray repeats the chart number.
            Assert.Equal({"39000001|김삼구|3901011234567|03900|20390301|20390301|메모" & vbCrLf & "추가메모|39000001"},
                         Rows("SELECT wj_chart, wj_suname, " & Decryptsql("wj_jumin") & ", wj_post, wj_fymd, wj_lymd, wj_chamgo, wj_xray FROM wj WHERE wj_chart LIKE '39%'"))
            Assert.Equal({"39000001|20390301|04|39003|12345|1"},
                         Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_jungno, bh_kwange FROM bh WHERE bh_chart LIKE '39%'"))
        Finally
            Exec("DELETE FROM wj WHERE wj_chart LIKE '39%'", "milavia")
            Exec("DELETE FROM bh WHERE bh_chart LIKE '39%'", "milavia")
        End Try
    End Sub

    <Fact>
    Public Sub Admissions_write_it_ich_and_bed_history()
        ' Times are given as "10:30" and "11:00"; the it row is expected to hold them without the
        ' colon, as 1030 and 1100.
        Source("aspiinf", "iinf_cham, iinf_in_date, iinf_in_time, iinf_chojae, iinf_out_date, iinf_out_time, iinf_ar_route, iinf_in_route",
               "'39000001', '20390301', '10:30', '1', '20390310', '11:00', '1', '2'")
        Source("aspiinfs", "iinfs_cham, iinfs_in_date, iinfs_begin_date, iinfs_part, iinfs_orgm, iinfs_dctr, iinfs_g_gong, iinfs_dae",
               "'39000001', '20390301', '20390301', '0', '39003', '39', '2', '0'")
        Source("aspbhis", "bhis_cham, bhis_s_date, bhis_room, bhis_bedm", "'39000001', '20390301', '901', '2'")
        Source("aspbedm", "bedm_cham, bedm_in_date, bedm_room, bedm_key", "'39000001', '20390301', '901', '2'")
        Source("asporgm", "orgm_key, orgm_name, orgm_part", "'39003', '삼구회사', '1'")
        Try
            ' The doctors must exist before the admission job runs, because it looks up doctor 39
            ' by its source key to fill it_jinchal.
            Doctors()
            Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
            ' The bed code 900090102 joins ward 900, room 0901 and bed 02, so room 901 bed 2 of
            ' the source maps onto the room job's numbering.
            Assert.Equal({"39000001|20390301|1030|20390310|1100|2|39|C|900090102"},
                         Rows("SELECT it_chart, it_ibymd, it_ibtime, it_teymd, it_tetime, it_gubun, it_jinchal, it_gongsang, it_bscode FROM it WHERE it_chart LIKE '39%'"))
            Assert.Equal({"39000001|04|01|20390301|20390310"}, Rows("SELECT ch_chart, ch_yuhyung, ch_kwamok, ch_startymd, ch_endymd FROM ich WHERE ch_chart LIKE '39%'"))
            Assert.Equal({"39000001|20390301|900090102"}, Rows("SELECT bsh_chart, bsh_ymd, bsh_bscode FROM bsh WHERE bsh_chart LIKE '39%'"))
        Finally
            ' Each entry is "table|column prefix", so one loop clears it, ich and bsh together
            ' with their log tables through the matching _chart column.
            For Each t In {"it|it", "itlog|it", "ich|ch", "ichlog|ch", "bsh|bsh", "bshlog|bsh"}
                Exec("DELETE FROM " & t.Split("|"c)(0) & " WHERE " & t.Split("|"c)(1) & "_chart LIKE '39%'", "milavia")
            Next
            Exec("DELETE FROM doctor WHERE doctor_etc10 IN ('38', '39')", "milavia")
        End Try
    End Sub

    <Fact>
    Public Sub Outside_labs_replace_the_dp_entries()
        Source("aspsuor", "suor_key, suor_id, suor_name", "'39', '39390001', '삼구검사'")
        Try
            Assert.Equal({"위탁검사요양기관 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv8))
            Assert.Equal({"01|39|39390001|삼구검사"}, Rows("SELECT dp_gubun, dp_code, dp_yoyangkiho, dp_myung FROM dp WHERE dp_code = '39'"))
        Finally
            Exec("DELETE FROM dp WHERE dp_code = '39'", "milavia")
        End Try
    End Sub

    ' Drug S39001 (투약, 보험 점수) with its price from 2039-01-01, through the ASP drug job.
    Private Function Drugs() As List(Of String)
        ' momm_bigub_print is an INT column, so its value is written unquoted; all other columns
        ' are text. The 99991231 end date keeps the drug current.
        Source("aspmomm", "momm_key, momm_connect, momm_i_ii_gubun, momm_code_gubun, momm_hang, momm_mok, momm_susul, momm_sour_key, momm_bun, momm_unit, momm_exce, momm_e_date, momm_bigub_print INT, momm_h_name",
               "'B39', '', '', '2', '3', '1', '', '', '', 'T', '', '99991231', 0, '삼구정'")
        Source("aspmomu", "momu_key, momu_momm, momu_dism", "'S39001', 'B39', ''")
        ' The prices are DOUBLE. Of the four values, point 80.5, j_danga 1200 and i_danga 1500 are
        ' expected to reach jk, and b_danga 1000 does not appear in any checked column.
        Source("aspmomd", "momd_key, momd_date, momd_b_danga DOUBLE, momd_point DOUBLE, momd_j_danga DOUBLE, momd_i_danga DOUBLE", "'B39', '20390101', 1000, 80.5, 1200, 1500")
        Return Click(screen.cmdConv9)
    End Function

    Private Shared Sub DeleteDrugs()
        Exec("DELETE FROM ys WHERE ys_code LIKE 'S39%'", "milavia")
        Exec("DELETE FROM jk WHERE jk_code LIKE 'S39%'", "milavia")
        ' yj is keyed by a column named ys_code, not by one with a yj_ prefix.
        Exec("DELETE FROM yj WHERE ys_code LIKE 'S39%'", "milavia")
    End Sub

    <Fact>
    Public Sub Drug_prices_write_ys_jk_and_yj()
        Try
            Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Drugs())
            Assert.Equal({"S39001|0310|2"}, Rows("SELECT ys_code, ys_hmcode, ys_yakgu FROM ys WHERE ys_code LIKE 'S39%'"))
            ' The jk row takes the price date 20390101, the B39 key as jk_ycode, and the three
            ' prices in the order point, j_danga, i_danga.
            Assert.Equal({"S39001|20390101|B39|삼구정|80.5|1200|1500"}, Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bodanga, jk_jbdanga, jk_ildanga FROM jk WHERE jk_code LIKE 'S39%'"))
            ' Exactly one yj row is expected for the one converted drug.
            Assert.Single(Rows("SELECT * FROM yj WHERE ys_code LIKE 'S39%'"))
        Finally
            DeleteDrugs()
        End Try
    End Sub

    ' A drug with no price rows, converted after one with prices, gets no price of the other in yj.
    <Fact>
    Public Sub A_drug_without_prices_takes_none_from_the_drug_before_it()
        Source("aspmomm", "momm_key, momm_connect, momm_i_ii_gubun, momm_code_gubun, momm_hang, momm_mok, momm_susul, momm_sour_key, momm_bun, momm_unit, momm_exce, momm_e_date, momm_bigub_print INT, momm_h_name",
               "'B39', '', '', '2', '3', '1', '', '', '', 'T', '', '99991231', 0, '삼구정'",
               "'B40', '', '', '2', '3', '1', '', '', '', 'T', '', '99991231', 0, '사공정'")
        Source("aspmomu", "momu_key, momu_momm, momu_dism", "'S39001', 'B39', ''", "'S39002', 'B40', ''")
        Source("aspmomd", "momd_key, momd_date, momd_b_danga DOUBLE, momd_point DOUBLE, momd_j_danga DOUBLE, momd_i_danga DOUBLE", "'B39', '20390101', 1000, 80.5, 1200, 1500")
        Try
            Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
            ' S39002 must come out with an empty price key and price, not with B39 and 80.5
            ' carried over from S39001.
            Assert.Equal({"S39001|B39|80.5", "S39002||"}, Rows("SELECT ys_code, jk_ycode, jk_bodanga FROM yj WHERE ys_code LIKE 'S39%' ORDER BY 1"))
        Finally
            DeleteDrugs()
        End Try
    End Sub

    <Fact>
    Public Sub Bundles_write_mc_and_mce_from_the_four_sources()
        Source("asptoia", "toia_key, toia_name", "'T39', '삼구묶음'")
        ' The four kinds of bundle are tested together: asptoia with asptoma, aspslab with
        ' aspslabs, aspsradp, and asphotkey with asphotkeys.
        Source("asptoma", "toma_key, toma_cnt INT, toma_momu, toma_dosage, toma_day, toma_times, toma_bigub, toma_usag", "'T39', 1, 'S39001', '2', '3', '2', '1', '39'")
        Source("aspslab", "slab_gubun, slab_bunru, slab_key, slab_name", "'1', '1', 'L39', '삼구검사'")
        ' The second lab line has slabs_use '0' and must not reach mce; only S39002 is listed
        ' under L39.
        Source("aspslabs", "slabs_gubun, slabs_key, slabs_momu, slabs_dosage, slabs_use, slabs_edate", "'1', 'L39', 'S39002', '1', '1', '99991231'", "'1', 'L39', 'S39009', '1', '0', '99991231'")
        Source("aspsradp", "sradp_bunru1, sradp_bunru2, sradp_key, sradp_name, sradp_e_date, sradp_momu, sradp_dosage", "'1', '1', 'X39', '삼구촬영', '99991231', 'S39003', '1'")
        Source("asphotkey", "hotkey_gubun, hotkey_cnt INT, hotkey_key INT, hotkey_dept, hotkey_code, hotkey_name", "'1', 1, 39, '39', 'K39', '삼구약속'")
        Source("asphotkeys", "hotkeys_dept, hotkeys_key INT, hotkeys_code, hotkeys_edate, hotkeys_cnt INT, hotkeys_gubun, hotkeys_momu, hotkeys_name, hotkeys_dosage, hotkeys_day, hotkeys_times, hotkeys_bigub, hotkeys_usag",
               "'39', 39, 'K39', '99991231', 1, '1', 'S39004', '', '1', '5', '3', '2', '39'", "'39', 39, 'K39', '99991231', 2, '8', '', '식후 복용', '', '', '', '', ''")
        Try
            Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
            ' The hotkey bundle is stored under the generated code H039_001. Labs get hmcode 01
            ' and radiology gets 05, while the hotkey and toia bundles get 99.
            Assert.Equal({"H039_001|99|삼구약속", "L39|01|삼구검사", "T39|99|삼구묶음", "X39|05|삼구촬영"},
                         Rows("SELECT mc_code, mc_hmcode, mc_myung FROM mc WHERE mc_code IN ('T39', 'L39', 'X39', 'H039_001') ORDER BY 1"))
            ' For T39, the dosage 2, day 3 and times 2 of asptoma come out as gupyeo 2, chongto 3
            ' and haesu 2. The lab and radiology lines have no gupyeo and get 1 and 1.
            Assert.Equal({"H039_001|1|S39004|3|5|3", "H039_001|2|||0|0", "L39|1|S39002||1|1", "T39|1|S39001|2|3|2", "X39|1|S39003||1|1"},
                         Rows("SELECT mce_code, mce_dup, mce_yscode, mce_gupyeo, mce_chongto, mce_haesu FROM mce WHERE mce_code IN ('T39', 'L39', 'X39', 'H039_001') ORDER BY 1, 2"))
        Finally
            Exec("DELETE FROM mc WHERE mc_code IN ('T39', 'L39', 'X39', 'H039_001')", "milavia")
            Exec("DELETE FROM mce WHERE mce_code IN ('T39', 'L39', 'X39', 'H039_001')", "milavia")
        End Try
    End Sub

    <Fact>
    Public Sub Usages_write_br_by_level()
        ' Level 1 writes key 39 under two prefixes, level 3 with connect KK010 writes key 38 with
        ' a mcode, and level 9 writes nothing.
        Source("aspusag", "usag_gubun1, usag_key, usag_connect, usag_name", "'1', '39', '', '하루 세번'", "'3', '38', 'KK010', '내복'", "'9', '37', '', '안씀'")
        Try
            Assert.Equal({"용법변환이 완료되었습니다.!!!"}, Click(screen.cmdConv11))
            ' The query also asks for the three codes key 37 could have produced, so any row for
            ' the level-9 usage would show up as an extra element.
            Assert.Equal({"0439|하루 세번|", "1339|하루 세번|", "1438|내복|10"}, Rows("SELECT br_code, br_myung, br_mcode FROM br WHERE br_code IN ('1339', '0439', '1438', '1437', '0437', '1337') ORDER BY 1"))
        Finally
            Exec("DELETE FROM br WHERE br_code IN ('1339', '0439', '1438')", "milavia")
        End Try
    End Sub

    ' The 한방 fee H39001 with its two price kinds merged through test.fyaksuga, through the 한방 fee job.
    Private Function HanbangFees() As List(Of String)
        Source("bas510t", "maCode, stdrdcode, edpscode, bilClsFlag, codeflag, actCode, endDate, makorname, startDate, priceflag, codetype1, codetype2, incomeflag",
               "'H39001', '', 'E39001', '03011', 'C', '', '', '삼구탕', '20390101', '1', '1', '', '01'")
        ' Two price rows share one date and differ only in pricechk (1 and 2), so the job has to
        ' merge them into a single hjk row.
        Source("bas515t", "macode, startdate, pricechk, maprice DOUBLE", "'H39001', '20390101', '1', 500", "'H39001', '20390101', '2', 700")
        Return Click(screen.cmdConv12)
    End Function

    Private Shared Sub DeleteHanbangFees()
        For Each t In {"hys|ys", "hjk|jk", "hyj|ys"}
            Exec("DELETE FROM " & t.Split("|"c)(0) & " WHERE " & t.Split("|"c)(1) & "_code LIKE 'H39%'", "milavia")
        Next
    End Sub

    <Fact>
    Public Sub Hanbang_fees_write_hys_hjk_and_hyj()
        Try
            Assert.Equal({"한방약수가코드 변환이 완료되었습니다.!!!"}, HanbangFees())
            Assert.Equal({"H39001|0310|3"}, Rows("SELECT ys_code, ys_hmcode, ys_yakgu FROM hys WHERE ys_code LIKE 'H39%'"))
            ' The merged row carries 500 from pricechk 1 as both bodanga and jbdanga, and 700 from
            ' pricechk 2 as ildanga; edpscode E39001 becomes jk_ycode.
            Assert.Equal({"H39001|20390101|E39001|삼구탕|500|500|700"}, Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bodanga, jk_jbdanga, jk_ildanga FROM hjk WHERE jk_code LIKE 'H39%'"))
            Assert.Single(Rows("SELECT * FROM hyj WHERE ys_code LIKE 'H39%'"))
        Finally
            DeleteHanbangFees()
        End Try
    End Sub

    ''' <summary>
    ''' Prefixes of the monthly 진료 tables; each real table name is a prefix followed by yyyymm, e.g.
    ''' "jr203903".
    ''' </summary>
    Private Shared ReadOnly JinryoTables As String() = {"jr", "jc", "jn", "js", "jy", "kb"}

    ''' <summary>Sets the 진료 tab's inputs and clicks 진료내역변환.</summary>
    Private Function ConvertTreatments(fromDay As Date, toDay As Date, yh As String) As List(Of String)
        ' The 진료 tab is selected before the inputs are set, so the button is clicked with the tab
        ' that holds these controls active.
        screen.tabConv.SelectedTabIndex = 1
        screen.dtpSymd.Value = fromDay
        screen.dtpEymd.Value = toDay
        ' The leading digit of the text chooses the kind of data: "0 양방자료" writes to jinryo01, and
        ' "1 한방자료" writes to hjinryo01 and hdd.
        screen.cmbYh.Text = yh
        Return Click(screen.cmdJinryoConv)
    End Function

    Private Shared Sub DeleteTreatments(db As String, ParamArray months As String())
        For Each ym In months
            For Each t In JinryoTables
                ' My_EXECUTE is called directly rather than through Exec, so a monthly table that
                ' was never created does not fail cleanup.
                My_EXECUTE(myCon, "DELETE FROM " & t & ym & " WHERE " & t & "_chart LIKE '39%'", db)
            Next
        Next
        ' A database name starting with "h" selects hdd; any other selects dd.
        Exec("DELETE FROM " & If(db.StartsWith("h"), "hdd", "dd") & " WHERE dd_chart LIKE '39%'", "milavia")
        Exec("DELETE FROM doctor WHERE doctor_etc10 IN ('38', '39')", "milavia")
    End Sub

    ' One stay (admitted 3/5, discharged 3/6 with three days of medicine) and two visits in March and April.
    <Fact>
    Public Sub Treatments_write_jr_jc_js_jy_and_kb_per_month()
        Source("aspijub", "ijub_hid, ijub_cham, ijub_date, ijub_in_date, ijub_dctr, ijub_orgm, ijub_jeung, ijub_dae, ijub_tprt, ijub_part, ijub_Bohoja, ijub_Juya, ijub_time, ijub_vcod, ijub_Preg, ijub_out_yak INT",
               "'H39', '39000001', '20390305', '20390305', '39', '39003', '', '0', '0', '1', '', '0', '1000', '', '', 0",
               "'H39', '39000001', '20390306', '20390305', '39', '39003', '', '0', '0', '1', '', '0', '1000', '', '', 3")
        Source("aspichb", "ichb_hid, ichb_cham, ichb_in_date, ichb_tprt, ichb_ref1", "'H39', '39000001', '20390305', '0', '입원 메모'")
        Source("aspidis", "idis_hid, idis_cham, idis_in_date, idis_date, idis_tprt, idis_dctr, idis_cnt INT, idis_dism", "'H39', '39000001', '20390305', '20390305', '0', '39', 1, 'J390^1'")
        Source("aspidam", "idam_hid, idam_cham, idam_in_date, idam_date, idam_tprt, idam_dctr, idam_cnt INT, idam_code, idam_dosage, idam_times, idam_day, idam_bigub, idam_usag, idam_remark",
               "'H39', '39000001', '20390305', '20390305', '0', '39', 1, 'S39001', '1', '3', '1', '0', '39', ''",
               "'H39', '39000001', '20390305', '20390306', '0', '39', 1, 'S39001', '1', '3', '3', '0', '39', ''")
        Source("aspojub", "ojub_hid, ojub_cham, ojub_date, ojub_dctr, ojub_orgm, ojub_jeung, ojub_dae, ojub_tprt, ojub_part, ojub_Bohoja, ojub_chojae, ojub_Juya, ojub_time, ojub_exce, ojub_Mcode, ojub_Preg, ojub_home_tend",
               "'H39', '39000002', '20390320', '39', '39003', '', '0', '0', '1', '', '1', '0', '1000', '', '', '', '0'",
               "'H39', '39000002', '20390402', '39', '39003', '', '0', '0', '1', '', '2', '0', '1000', '', '', '', '0'")
        Source("aspochb", "ochb_hid, ochb_cham, ochb_date, ochb_tprt, ochb_dctr, ochb_ref1", "'H39', '39000002', '20390320', '0', '39', '외래 메모'")
        Source("aspodis", "odis_hid, odis_cham, odis_date, odis_tprt, odis_dctr, odis_cnt INT, odis_dism", "'H39', '39000002', '20390320', '0', '39', 1, 'K39'")
        Source("aspodam", "odam_hid, odam_cham, odam_date, odam_tprt, odam_dctr, odam_cnt INT, odam_code, odam_dosage, odam_times, odam_day, odam_bigub, odam_usag, odam_remark",
               "'H39', '39000002', '20390320', '0', '39', 1, 'S39001', '1', '3', '5', '0', '39', '식후'",
               "'H39', '39000002', '20390402', '0', '39', 1, 'S39001', '1', '1', '1', '1', '', ''")
        ' The prescription row gives number 3901 and 7 valid days for the March visit; the
        ' expected jy and kb rows take both values from it.
        Source("aspcbang", "cbang_hid, cbang_cham, cbang_date, cbang_tprt, cbang_dctr, cbang_inout_gubun INT, cbang_no INT, cbang_validay", "'H39', '39000002', '20390320', '0', '39', 1, 3901, '7'")
        Try
            Doctors()
            ' The doctors and drug S39001 must be converted first, because the treatment job looks
            ' them up to fill doctor and drug fields.
            Drugs()
            Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, ConvertTreatments(#3/1/2039#, #4/30/2039#, "0 양방자료"))
            ' Inpatient days get weibgu 1 and the outpatient visit gets 2; all three fall in
            ' March, so they land in jr203903.
            Assert.Equal({"1|39000001|20390305|04|39|01", "1|39000001|20390306|04|39|01", "2|39000002|20390320|04|39|01"},
                         Rows("SELECT jr_weibgu, jr_chart, jr_ymd, jr_yuhyung, jr_jinchal, jr_kwamok FROM jr203903 WHERE jr_chart LIKE '39%' ORDER BY 2, 3", "jinryo01"))
            ' The April visit goes to the April table, jr203904, with chojae 2 taken from
            ' ojub_chojae.
            Assert.Equal({"2|39000002|20390402|2"}, Rows("SELECT jr_weibgu, jr_chart, jr_ymd, jr_chojae FROM jr203904 WHERE jr_chart LIKE '39%'", "jinryo01"))
            Assert.Equal({"39000001|20390305|1|S39001|삼구정|03|*|1|80.5|0|0439",
                          "39000001|20390306|1|00001000|퇴원약조제료|03|*|3|0|0|",
                          "39000001|20390306|2|S39001|삼구정|03|*|3|80.5|0|0439",
                          "39000002|20390320|1|S39001|삼구정|03||5|80.5|3901|1339"},
                         Rows("SELECT jy_chart, jy_ymd, jy_dup, jy_yscode, jy_myung, jy_hcode, jy_wecode, jy_chongto, jy_danga, jy_gyobu, jy_yongbup FROM jy203903 WHERE jy_chart LIKE '39%' ORDER BY 1, 2, 3", "jinryo01"))
            ' The April line has bigub '1' and is expected as gu 2 with price 1500, the drug's
            ' i_danga, instead of 80.5.
            Assert.Equal({"39000002|20390402|S39001|2|1500"}, Rows("SELECT jy_chart, jy_ymd, jy_yscode, jy_gu, jy_danga FROM jy203904 WHERE jy_chart LIKE '39%'", "jinryo01"))
            Assert.Equal({"39000001|J390", "39000002|K39"}, Rows("SELECT js_chart, js_skcode FROM js203903 WHERE js_chart LIKE '39%' ORDER BY 1", "jinryo01"))
            Assert.Equal({"39000001|입원 메모", "39000002|외래 메모"}, Rows("SELECT jc_chart, jc_chamgo FROM jc203903 WHERE jc_chart LIKE '39%' ORDER BY 1", "jinryo01"))
            ' kb takes number 3901 and 7 days from aspcbang and chongto 5 from the March
            ' outpatient drug line.
            Assert.Equal({"39000002|3901|7|5"}, Rows("SELECT kb_chart, kb_gyobu, kb_gigan, kb_chongto FROM kb203903 WHERE kb_chart LIKE '39%'", "jinryo01"))
            Assert.NotEmpty(Rows("SELECT dd_chart FROM dd WHERE dd_chart LIKE '39%'"))
            ' After a finished run the main window's progress bar is expected at 100.
            Assert.Equal(100, main.barMain.Value)
        Finally
            DeleteTreatments("jinryo01", "203903", "203904")
            DeleteDrugs()
        End Try
    End Sub

    ' Diagnoses prepared for a stay in tempjs (database test) go to js in place of the source's: a lone row, then each row of several.
    <Fact>
    Public Sub Prepared_diagnoses_of_a_stay_go_to_js()
        ' The job's record types and the ibwonJsConv method are not public, so they are reached
        ' through reflection on frmOtherType3.
        Dim t = GetType(frmOtherType3), nonPublic = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' The records are held as ValueType, that is, as one boxed object each, so the SetValue
        ' calls below change the same box that is later passed to Invoke; with a typed structure
        ' variable, each SetValue would change only a copy.
        Dim msR As ValueType = Activator.CreateInstance(t.GetNestedType("monthSelectRecord", nonPublic)), bjR As ValueType = Activator.CreateInstance(t.GetNestedType("brainJinryoRecord", nonPublic))
        msR.GetType().GetField("jsTable").SetValue(msR, "js203903")
        msR.GetType().GetField("jinryoDbName").SetValue(msR, "jinryo01")
        bjR.GetType().GetField("Ibymd").SetValue(bjR, "20390305")
        Dim jrR As New pelnodexCalculateStructure.clsCalculateStructure.jrRecord With {.Chart = "39000004", .Weibgu = "1"}
        ' The call passes Nothing as the first argument, followed by the month, source and jr
        ' records built above, so the job sees only the values set on them.
        Dim conv = Sub() t.GetMethod("ibwonJsConv", nonPublic).Invoke(screen, {Nothing, msR, bjR, jrR})
        ' The month table js203903 in jinryo01 is checked with the last argument True before the
        ' job is asked to write to it.
        TableExist(myCon, "jinryo", "jinryo01", "js203903", True)
        ' tempjs is created through the screen's own TempJsCreate only when it is missing, so an
        ' existing table and its rows are left in place.
        If Not TableExist(myCon, "", "test", "tempjs") Then t.GetMethod("TempJsCreate", nonPublic).Invoke(screen, Nothing)
        Try
            Exec("INSERT INTO tempjs VALUES ('39000004', '20390305', '39', '1', '20390305', '1', 'J39', '', '', '')", "test")
            conv()
            ' With a lone row in tempjs, js gets J39; the source diagnoses are not used.
            Assert.Equal({"J39"}, Rows("SELECT js_skcode FROM js203903 WHERE js_chart LIKE '39%'", "jinryo01"))
            Exec("INSERT INTO tempjs VALUES ('39000004', '20390305', '39', '1', '20390305', '2', 'K39', '', '', '')", "test")
            conv()
            ' After a second row is added and the job runs again, js holds exactly two rows.
            ' Rerunning therefore replaces the earlier J39 instead of adding it a second time, and
            ' each row keeps its own dup.
            Assert.Equal({"39000004|20390305|1|J39|39|01", "39000004|20390305|2|K39|39|01"},
                         Rows("SELECT js_chart, js_ymd, js_dup, js_skcode, js_jinchal, js_kwamok FROM js203903 WHERE js_chart LIKE '39%' ORDER BY js_dup", "jinryo01"))
        Finally
            Exec("DELETE FROM tempjs WHERE tjs_chart LIKE '39%'", "test")
            DeleteTreatments("jinryo01", "203903")
        End Try
    End Sub

    ' 한방 (doctor 38): an inpatient day whose order lines stand in the ijub row, and an outpatient visit.
    <Fact>
    Public Sub Hanbang_treatments_go_to_the_hanbang_database()
        ' The extra typed and untyped columns after ijub_out_yak carry the 한방 order line itself:
        ' code H39001, quantity 2, count 2, 1 day and price 500.
        Source("aspijub", "ijub_hid, ijub_cham, ijub_date, ijub_in_date, ijub_dctr, ijub_orgm, ijub_jeung, ijub_dae, ijub_tprt, ijub_part, ijub_Bohoja, ijub_Juya, ijub_time, ijub_vcod, ijub_Preg, ijub_out_yak INT, " &
               "Jung_Vcode, ijub_Mcode, bilClsFlag, maCode, edpscode, orderqty, ordercnt, orderday, priceflag, actCode, maprice DOUBLE, point1, point2, point3",
               "'H39', '39000003', '20390310', '20390310', '38', '', '', '0', '1', '1', '', '0', '1000', '', '', 0, '', '', '03011', 'H39001', 'E39001', '2', '2', '1', '1', '', 500, '', '', ''")
        Source("aspojub", "ojub_hid, ojub_cham, ojub_date, ojub_dctr, ojub_orgm, ojub_jeung, ojub_dae, ojub_tprt, ojub_part, ojub_Bohoja, ojub_chojae, ojub_Juya, ojub_time, ojub_exce, ojub_Mcode, ojub_Preg, ojub_home_tend",
               "'H39', '39000004', '20390315', '38', '', '', '0', '1', '1', '', '1', '0', '1000', '', '', '', '0'")
        Source("aspodam", "odam_hid, odam_cham, odam_date, odam_tprt, odam_dctr, odam_cnt INT, odam_code, odam_dosage, odam_times, odam_day, odam_bigub, odam_usag, odam_remark",
               "'H39', '39000004', '20390315', '1', '38', 1, 'H39001', '1', '2', '3', '0', '', ''")
        Try
            Doctors()
            HanbangFees()
            Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, ConvertTreatments(#3/1/2039#, #3/31/2039#, "1 한방자료"))
            Assert.Equal({"1|39000003|20390310|38", "2|39000004|20390315|38"},
                         Rows("SELECT jr_weibgu, jr_chart, jr_ymd, jr_jinchal FROM jr203903 WHERE jr_chart LIKE '39%' ORDER BY 2", "hjinryo01"))
            ' The inpatient line is expected with ilto 2, chongto 1 and price 500 from the row.
            ' The outpatient line from aspodam (times 2, day 3) is expected with ilto 1, chongto 3
            ' and price 0.
            Assert.Equal({"39000003|1|H39001|삼구탕|03|10|2|1|500", "39000004|1|H39001|삼구탕|03|10|1|3|0"},
                         Rows("SELECT jy_chart, jy_dup, jy_yscode, jy_myung, jy_hcode, jy_mcode, jy_ilto, jy_chongto, jy_danga FROM jy203903 WHERE jy_chart LIKE '39%' ORDER BY 1", "hjinryo01"))
            ' 한방 runs fill hdd instead of dd.
            Assert.NotEmpty(Rows("SELECT dd_chart FROM hdd WHERE dd_chart LIKE '39%'"))
        Finally
            DeleteTreatments("hjinryo01", "203903")
            DeleteHanbangFees()
        End Try
    End Sub

    ' Without ASP ticked the drug job reads the w* tables, with its prices staged in test.wdanb.
    <Fact>
    Public Sub Drug_prices_without_ASP_read_the_w_tables()
        Source("wmomm", "momm_key, momm_momn, momm_connect, momm_i_ii_gubun, momm_hang, momm_mok, momm_suor_key, momm_dism, momm_usag, momm_hy_gubun, momm_e_date",
               "'S39005', 'N39', '', '', '3', '1', '', '', '', '0', '99991231'")
        Source("wmomn", "momn_key, momn_code_gubun1, momn_susul, momn_bun, momn_unit, momn_exce, momn_e_date, momn_bigub INT, momn_h_name", "'N39', '2', '', '', 'T', '', '99991231', 0, '삼구환'")
        Source("wdanj", "danj_momn, danj_date, danj_danga DOUBLE, danj_point DOUBLE", "'N39', '20390101', 1100, 95")
        ' wdani is created with no rows, so the only prices come from wdanj and the staged wdanb.
        Source("wdani", "dani_momn, dani_date, dani_danga DOUBLE, dani_point DOUBLE")
        ' staged is True only when wdanb did not exist in database test, and it decides whether
        ' cleanup drops the table or deletes only the N39 row.
        Dim staged As Boolean = My_SELECT(myCon, "SHOW TABLES LIKE 'wdanb'", "test").Rows.Count = 0
        If staged Then Exec("CREATE TABLE wdanb (danb_momn VARCHAR(40), danb_date VARCHAR(8), danb_danga DOUBLE, danb_point DOUBLE)", "test")
        Exec("INSERT INTO wdanb (danb_momn, danb_date, danb_danga, danb_point) VALUES ('N39', '20390101', 1000, 90)", "test")
        Try
            ' Unticking ASP before the click makes the drug job read the w* tables instead of
            ' aspmomm, aspmomu and aspmomd.
            screen.chkASP.Checked = False
            Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
            Assert.Equal({"S39005|0310|2"}, Rows("SELECT ys_code, ys_hmcode, ys_yakgu FROM ys WHERE ys_code LIKE 'S39%'"))
            ' bodanga and ildanga take 90, the point of wdanb, and jbdanga takes 95, the point of
            ' wdanj; neither danga, 1000 or 1100, is expected.
            Assert.Equal({"S39005|20390101|N39|삼구환|90|95|90"}, Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bodanga, jk_jbdanga, jk_ildanga FROM jk WHERE jk_code LIKE 'S39%'"))
        Finally
            Exec(If(staged, "DROP TABLE wdanb", "DELETE FROM wdanb WHERE danb_momn = 'N39'"), "test")
            DeleteDrugs()
        End Try
    End Sub

    ' The rules the jobs rest on: the screen's checks of its inputs, an empty source.
    <Fact>
    Public Sub A_period_that_ends_before_it_starts_is_refused()
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, ConvertTreatments(#4/1/2039#, #3/1/2039#, "0 양방자료"))
        ' After the refusal the tab must still be enabled, so the user can correct the dates.
        Assert.True(screen.tabConv.Enabled)
    End Sub

    <Fact>
    Public Sub Treatments_need_a_business()
        ' With no business chosen, the job stops with its message before it converts anything.
        screen.cmbSaup.Text = ""
        Assert.Equal({"사업자를 선택하세요.!!"}, ConvertTreatments(#3/1/2039#, #3/31/2039#, "0 양방자료"))
    End Sub

    <Fact>
    Public Sub An_empty_source_keeps_the_doctors()
        Try
            Doctors()
            ' Redefining aspdctr with no values leaves the table empty, so the doctor job finds
            ' nothing to convert.
            Source("aspdctr", "dctr_hid, dctr_key, dctr_name, dctr_alias, dctr_lics, dctr_gwam, dctr_close")
            Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(screen.cmdConv2))
            ' The two doctors made before remain, so an empty source does not clear the doctor
            ' table.
            Assert.Equal({"38", "39"}, Rows("SELECT doctor_code FROM doctor WHERE doctor_etc10 IN ('38', '39') ORDER BY 1"))
        Finally
            Exec("DELETE FROM doctor WHERE doctor_etc10 IN ('38', '39')", "milavia")
        End Try
    End Sub

End Class
