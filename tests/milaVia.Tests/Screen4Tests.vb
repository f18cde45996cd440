' Screen 4 (frmOtherType4, 브레인변환): each job run from the screen as the main window opens it, on
' source tables made here in the SQL Server databases brwonmu and brocs (MariaDB databases of the
' same name behind the SQL Server stand-in). The target is this part's own databases s4milavia and
' s4jinryo01 (WSREC.DBDir and WSREC.JinryoDir pointed there for the class), so that the jobs that
' clear whole tables touch no other part's rows. Charts are 49xx (brainChartSeek: 00004901).
Imports System.Data.SqlClient

Public Class Screen4Source
    Implements IDisposable

    ''' <summary>
    ''' Name of this part's own target database. The constructor points WSREC.DBDir and the shared
    ''' connection at it, and Rows reads from it unless it is given another database.
    ''' </summary>
    Public Const Target As String = "s4milavia"
    ''' <summary>
    ''' The treatment database that the 진료 tests read jy202403, jr202403 and the other monthly
    ''' tables from. WSREC.JinryoDir itself is set to the prefix "s4jinryo", not to this name.
    ''' </summary>
    Public Const Jinryo As String = "s4jinryo01"
    ''' <summary>
    ''' The directory settings found on construction, so that Dispose can put them back for the
    ''' fixtures that run after this one.
    ''' </summary>
    Private ReadOnly savedDir, savedJinryo, savedMis As String
    ''' <summary>
    ''' Every database in this list is dropped and created afresh on construction and dropped again
    ''' on dispose. The first two are the sources, the other three the targets.
    ''' </summary>
    Private ReadOnly dbs() As String = {"brwonmu", "brocs", Target, Jinryo, "s4hjinryo01"}

    ''' <summary>
    ''' Connect comes first because Exec runs on myCon. The current directories are saved before
    ''' anything changes them.
    ''' </summary>
    Public Sub New()
        Connect()
        savedDir = WSREC.DBDir : savedJinryo = WSREC.JinryoDir : savedMis = WSREC.MisDir
        For Each db As String In dbs
            ' Dropping before creating gives empty databases even when an earlier run stopped
            ' before its Dispose.
            Exec("DROP DATABASE IF EXISTS " & db)
            Exec("CREATE DATABASE " & db)
        Next
        WSREC.DBDir = Target : WSREC.JinryoDir = "s4jinryo" : WSREC.MisDir = "s4hjinryo"
        ' Unqualified statements from the tests, such as DROP TABLE IF EXISTS ns or DELETE FROM
        ' ltcdrglist, now act on the target database.
        myCon.ChangeDatabase(Target)
        MakeSource()
    End Sub

    ''' <summary>
    ''' Reverses the constructor: it restores the three directories and returns the shared
    ''' connection to the saved database before dropping this part's databases.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        WSREC.DBDir = savedDir : WSREC.JinryoDir = savedJinryo : WSREC.MisDir = savedMis
        myCon.ChangeDatabase(savedDir)
        For Each db As String In dbs
            Exec("DROP DATABASE IF EXISTS " & db)
        Next
        ' test.brainwj is not in dbs, so its 49xx rows, written by the upload and patient tests,
        ' are removed by chart prefix instead.
        Exec("DELETE FROM test.brainwj WHERE bchart LIKE '49%'")
    End Sub

    Public Shared Sub Exec(sql As String, ParamArray values() As Object)
        Using cmd As New MySqlCommand(sql, myCon)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' A source table db.name, every column text as the code reads it ("name:0" has the default '0',
    ''' others ''), and its rows; a row may give only its first columns.
    ''' </summary>
    Public Shared Sub Table(db As String, name As String, columns As String, ParamArray rows()() As String)
        ' Each space-separated entry becomes {name} or {name, default}. For example
        ' "ijub_auto_ib:1" becomes {"ijub_auto_ib", "1"}, and repeated spaces give no empty
        ' columns.
        Dim cols = columns.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(c) c.Split(":"c)).ToArray()
        ' Every column is TEXT NOT NULL with a default, so columns a row leaves out hold '' or the
        ' given default rather than NULL.
        Exec("CREATE TABLE " & db & "." & name & " (" & String.Join(", ", cols.Select(Function(c) c(0) & " TEXT NOT NULL DEFAULT '" & If(c.Length > 1, c(1), "") & "'")) & ")")
        For Each r As String() In rows
            ' Take(r.Length) pairs the row's values with the first columns in order, and the
            ' placeholders @p0… match Exec's binding. For example the wbedm row {"3", "301", "2"}
            ' fills bedm_dong, bedm_room and bedm_key, and leaves '' in bedm_cham and
            ' bedm_in_date. A row must not give more values than there are columns.
            Exec("INSERT INTO " & db & "." & name & " (" & String.Join(", ", cols.Take(r.Length).Select(Function(c) c(0))) & ") VALUES (" &
                 String.Join(", ", r.Select(Function(v, i) "@p" & i)) & ")", r)
        Next
    End Sub

    ''' <summary>A fixed-width 점검표 line (wadlr.adlr_content): date at 10, blood pressure at 20, answers "1" to 304.</summary>
    Public Shared ReadOnly Content As String = "00000000" & "1" & "20240301" & "11" & "120080" & New String("1"c, 279)

    ''' <summary>
    ''' Builds the source rows that all tests share: chart 4901 is the inpatient admitted on
    ''' 20240301 and 4902 the outpatient seen on 20240305. Every table is qualified by its database,
    ''' so the current database does not matter here.
    ''' </summary>
    Private Sub MakeSource()
        Const W As String = "brwonmu", O As String = "brocs"
        Table(W, "wmedm", "medm_key medm_sanjisa medm_h_name medm_owner medm_mk_no medm_tel medm_fax medm_posm medm_juso medm_jumin medm_s_date",
              {"12345678", "1", "밀라병원", "홍원장", "1234567890", "02-111-2222", "02-111-3333", "12345", "서울시", "7001011234567", "20200101"})
        Table(W, "wdctr", "dctr_key dctr_close dctr_gwam dctr_name dctr_alias dctr_lics", {"1", "0", "01", "김의사", "", "11111"}, {"2", "0", "80", "이한의", "이원장", "22222"})
        Table(W, "worgm", "orgm_key orgm_name orgm_part", {"1234567", "밀라상사", "1"}, {"88", "기타검진", "9"})
        ' Room 301 of ward 3 has two bed rows and room 501 of ward 5 has one, which the room test
        ' expects as bed counts 02 and 01. Bed 1 of room 301 holds chart 4901.
        Table(W, "wbedm", "bedm_dong bedm_room bedm_key bedm_cham bedm_in_date", {"3", "301", "1", "4901", "20240301"}, {"3", "301", "2"}, {"5", "501", "1"})
        ' 4902 has no cham_birth but has a 보호자 name. The patient test expects its birthday
        ' 19800202 and 박부모 as its insured person.
        Table(W, "wcham", "cham_key cham_whanja cham_jumin1 cham_jumin2 cham_tel cham_posm cham_juso cham_f_date cham_birth cham_bohoja cham_gwan " &
                          "cham_hphone cham_email cham_sp_memo1 cham_sp_memo2 cham_memo1 cham_memo2",
              {"4901", "김입원", "700101", "1234567", "02-1", "123-45", "서울", "20240101", "19700101", "", "1"},
              {"4902", "박외래", "800202", "2345678", "02-2", "", "부산", "20240102", "", "박부모", "2"})
        Table(W, "wmemo", "memo_cham memo_ref", {"4901", "알레르기"})
        Table(W, "wchametc", "chametc_cham chametc_memo")
        Table(W, "wchao", "chao_cham chao_dae chao_orgm chao_jeung chao_tprt", {"4901", "0", "1234567", "11111111111", "0"}, {"4902", "0", "1234567", "22222222222", "0"})
        Table(W, "wiinf", "iinf_cham iinf_in_date iinf_in_time iinf_chojae iinf_out_date iinf_out_time iinf_ar_route iinf_in_route", {"4901", "20240301", "0930", "1", "", "", "1", "1"})
        Table(W, "wiinfs", "iinfs_cham iinfs_in_date iinfs_begin_date iinfs_tprt iinfs_orgm iinfs_dctr iinfs_g_gong iinfs_dae", {"4901", "20240301", "20240301", "0", "1234567", "1", "2", "0"})
        Table(W, "wbhis", "bhis_cham bhis_date bhis_dong bhis_room bhis_bedm")
        ' The admission layout shared by brwonmu.wijub and brocs.oijub. The first twelve columns
        ' come from the row; the last five take their defaults.
        Const ijub As String = "ijub_cham ijub_in_date ijub_date ijub_dctr ijub_orgm ijub_jeung ijub_dae ijub_tprt ijub_Bohoja ijub_Juya ijub_time ijub_Preg " &
                               "ijub_out_yak:0 ijub_ltcdrg:0 ijub_ltcdrg_gubun:0 ijub_auto_hyub:0 ijub_auto_ib:1"
        ' Twelve values, one for each column without a default, so ijub_out_yak through
        ' ijub_auto_hyub get '0' and ijub_auto_ib gets '1'.
        Dim ibwon() As String = {"4901", "20240301", "20240301", "1", "1234567", "11111111111", "0", "0", "", "0", "1000", ""}
        Table(W, "wijub", ijub, ibwon)
        Table(W, "wichb", "ichb_cham ichb_in_date ichb_tprt ichb_hy_gubun ichb_ref1", {"4901", "20240301", "0", "1", "입원 경과 양호"})
        ' The test expects js_skcode J189, the part of idis_dism before "^".
        Table(W, "widis", "idis_cham idis_in_date idis_s_date idis_e_date idis_cnt idis_dism", {"4901", "20240301", "20240301", "", "1", "J189^폐렴"})
        ' The order lines, laid out as screen 3's aspidam/aspodam (the inpatient ones also by admission date).
        Const dam As String = "_cham _date _tprt _dctr _cnt _gubun _code _dosage _times _day _bigub _usag _remark"
        ' Replacing each "_" in dam with "idam_" gives idam_cham, idam_date and so on. The three
        ' lines are a drug, the SET1 bundle (gubun 3) and a remark-only line (gubun 8). The
        ' treatment test expects the remark line with code "." and the remark also in jy_chamgo.
        Table(W, "widam", dam.Replace("_", "idam_") & " idam_in_date", {"4901", "20240301", "0", "1", "1", "1", "123", "1", "3", "3", "", "1", "", "20240301"},
              {"4901", "20240301", "0", "1", "2", "3", "SET1", "1", "1", "1", "", "", "", "20240301"},
              {"4901", "20240301", "0", "1", "3", "8", "", "", "", "", "", "", "2시간마다 관찰", "20240301"})
        ' Prescription numbers 7 and 8, each valid 3 days, match the kb rows 7|3 and 8|3 that the
        ' treatment test expects.
        Table(W, "wcbang", "cbang_cham cbang_date cbang_dctr cbang_inout_gubun cbang_no cbang_validay", {"4901", "20240301", "1", "0", "7", "3"}, {"4902", "20240305", "1", "1", "8", "3"})
        Table(W, "wojub", "ojub_cham ojub_date ojub_dctr ojub_orgm ojub_jeung ojub_dae ojub_tprt ojub_Bohoja ojub_chojae ojub_Juya ojub_time ojub_exce ojub_Mcode ojub_Preg",
              {"4902", "20240305", "1", "1234567", "22222222222", "0", "0", "", "2", "0", "1000", "0", "", ""})
        Table(W, "wochb", "ochb_cham ochb_yymm ochb_tprt ochb_hy_gubun ochb_ref1", {"4902", "20240305", "0", "1", "외래 메모"})
        Table(W, "wodis", "odis_cham odis_date odis_dctr odis_cnt odis_dism", {"4902", "20240305", "1", "1", "J00^감기"})
        Table(W, "wodam", dam.Replace("_", "odam_"), {"4902", "20240305", "0", "1", "1", "1", "123", "1", "3", "3", "", "1", ""})
        Table(W, "wself", "self_cham self_in_date self_s_date self_e_date self_cnt self_name self_dosage self_times self_usag", {"4901", "20240301", "20240301", "20240310", "1", "지참 혈압약", "1", "1", "아침"})
        ' Each row fills only its first five columns. H01 has hy_gubun 2, and it is with 124 in
        ' the 한방 fee code test's expected rows.
        Table(W, "wmomm", "momm_key momm_momn momm_hang momm_mok momm_hy_gubun momm_suor_key:0 momm_connect momm_i_ii_gubun momm_dism momm_usag momm_e_date",
              {"123", "M123", "3", "1", "1"}, {"124", "M124", "1", "1", "0"}, {"H01", "MH01", "4", "1", "2"})
        Table(W, "wmomn", "momn_key momn_h_name momn_code_gubun1 momn_bigub:0 momn_susul momn_bun momn_unit momn_exce momn_e_date",
              {"M123", "타이레놀정", "2"}, {"M124", "혈액검사", "2"}, {"MH01", "침술", "2"})
        ' The danb_point values 50, 1000 and 3000 appear as jk_bodanga in the fee code tests.
        ' wdanj and wdani stay empty.
        Table(W, "wdanb", "danb_momn danb_date danb_danga danb_point", {"M123", "20200101", "100", "50"}, {"M124", "20200101", "2000", "1000"}, {"MH01", "20200101", "3000", "3000"})
        Table(W, "wdanj", "danj_momn danj_date danj_danga danj_point")
        Table(W, "wdani", "dani_momn dani_date dani_danga dani_point dani_h_danga")
        ' The bundle of commissioned labs expects dp rows only for group L (dp_gubun 01) and group
        ' T (dp_gubun 04). The X row with no id has no dp row.
        Table(W, "wsuor", "suor_key suor_group suor_id suor_name", {"7", "L", "11359999", "검사센터"}, {"12", "T", "12500001", "위탁병원"}, {"3", "X", "", "기타"})
        ' The usage test expects codes 041, 042, 131 and 143 from keys 1, 2, 1 and 3. Key 9 has
        ' none.
        Table(W, "wusag", "usag_key usag_io_gubun usag_connect usag_name", {"1", "1", "", "1일3회"}, {"2", "2", "", "입원 1일2회"}, {"3", "3", "KK020", "주사"}, {"9", "9", "", "없음"})
        ' Results 1 and 2 on 20240310 are expected together in one dementiaresultlist row (mmse
        ' 24, cdr 0.5). The 20240311 row with no user has no row in that expectation.
        Table(W, "wdemen", "demen_cham demen_date demen_gubun demen_result demen_user demen_mdt",
              {"4901", "20240310", "1", "24", "간호사", "20240310"}, {"4901", "20240310", "2", "0.5", "간호사", "20240310"}, {"4901", "20240311", "7", "1", "", ""})
        ' SET1 is a bundle with one component, fee code 124 at dosage 2, expected as mce row
        ' SET1|1|00000124|2|1|1.
        Table(W, "wtoia", "toia_key toia_name", {"SET1", "기본세트"})
        Table(W, "wtoma", "toma_key toma_cnt toma_momm toma_bigub toma_dosage toma_day toma_times toma_usag", {"SET1", "1", "124", "1", "2", "1", "1", ""})
        ' The row stops at adlr_adl_sum = "12". The checklist test expects blood pressure 120 and
        ' 80, the six characters "120080" placed at position 20 of Content.
        Table(W, "wadlr", "adlr_cham adlr_in_date adlr_date adlr_kind adlr_ver adlr_content adlr_tprt adlr_cons_dctr adlr_cons_name adlr_user adlr_write_date " &
                          "adlr_edit_date adlr_orig_indate adlr_adl_sum:0 adlr_acode adlr_trans_date adlr_close_date adlr_close_user adlr_fcode adlr_desc adlr_1 " &
                          "adlr_2 adlr_3 adlr_mmse_yn adlr_h_foley adlr_l_foley adlr_hba1c adlr_d_adl adlr_n_adl adlr_l_urine adlr_h_new_bedsore adlr_l_new_bedsore " &
                          "adlr_h_bad_bedsore adlr_weight adlr_d_outroom adlr_n_outroom adlr_h_good_bedsore adlr_cons_id adlr_low_pain adlr_good_adl adlr_same_adl " &
                          "adlr_long_patient adlr_edate adlr_wdctr_name adlr_wdctr_id",
              {"4901", "20240301", "20240301", "6", "3", Content, "0", "1", "최평가", "nurse", "20240302", "20240301", "20240301", "12"})

        ' LAB1 has two oslabs components. Only 124 has slabs_use 1, and the bundle test expects
        ' LAB1 to hold only 00000124.
        Table(O, "oslab", "slab_hy_gubun slab_gubun slab_bunru slab_key slab_name slab_e_date", {"1", "1", "2", "LAB1", "일반혈액", ""})
        Table(O, "oslabpart", "slabpart_gubun slabpart_bunru slabpart_name", {"1", "2", "혈액학"})
        Table(O, "oslabs", "slabs_gubun slabs_key slabs_momu slabs_dosage slabs_use slabs_edate", {"1", "LAB1", "124", "1", "1", "99991231"}, {"1", "LAB1", "125", "1", "0", "99991231"})
        ' The X-ray bundle XR1 with component 126 is expected in mc as hmcode 05.
        Table(O, "osradp", "sradp_bunru1 sradp_bunru2 sradp_key sradp_name sradp_e_date sradp_momu sradp_dosage", {"0", "8", "XR1", "흉부촬영", "", "126", "1"})
        ' Hotkey HK1 with its ohotkeys line on drug 123 is expected as bundle H001_001.
        Table(O, "ohotkey", "hotkey_gubun hotkey_cnt hotkey_key hotkey_hy_gubun hotkey_dept hotkey_code hotkey_name", {"1", "1", "1", "1", "10", "HK1", "약속처방"})
        Table(O, "ohotkeys", "hotkeys_dept hotkeys_key hotkeys_code hotkeys_edate hotkeys_cnt hotkeys_gubun hotkeys_momu hotkeys_blom_con hotkeys_name " &
                             "hotkeys_dosage hotkeys_day hotkeys_times hotkeys_bigub hotkeys_usag", {"10", "1", "HK1", "99991231", "1", "1", "123", "", "", "1", "3", "3", "", "1"})
        ' The same admission row as wijub, so the EMR conversion sees the same stay as the plain
        ' one.
        Table(O, "oijub", ijub, ibwon)
        Table(O, "oijam", "ijam_cham ijam_in_date ijam_date ijam_dctr ijam_cnt:0 ijam_gubun ijam_code ijam_dosage:0 ijam_times:0 ijam_day:0 ijam_bigub ijam_usag " &
                          "ijam_remark ijam_tprt ijam_dept ijam_act ijam_act_dosage:0 ijam_act_user ijam_order_date ijam_dctr_day:0 ijam_left_day:0 ijam_sign " &
                          "ijam_time ijam_user ijam_yakjusa ijam_act_time ijam_add_dept ijam_dc:0 ijam_inout ijam_dc_remark ijam_dept_cdatetime ijam_order_cnt:0",
              {"4901", "20240301", "20240301", "1", "1", "1", "123", "1", "3", "2", "", "1", ""}, {"4901", "20240301", "20240301", "1", "2", "3", "SET1", "1", "1", "1"})
        ' The EMR day's nursing note, vital sign and progress note (contents after a six-character prefix).
        Table(O, "oirecord", "irecord_gubun irecord_cham irecord_in_date irecord_tprt irecord_date irecord_cnt irecord_time irecord_user irecord_contents",
              {"1", "4901", "20240301", "0", "20240301", "1", "1000", "간호사", "000000욕창 관찰"})
        ' The temperature 36.5 at 1000 is expected in vs_cheon.
        Table(O, "obasec", "basec_cham basec_date basec_cnt basec_base basec_result basec_time basec_user", {"4901", "20240301", "1", "T", "36.5", "1000", "간호사"})
        Table(O, "onote", "note_cham note_tprt note_in_date note_date note_gubun note_time note_cnt note_contents note_contentsrtf note_user",
              {"4901", "0", "20240301", "20240301", "1", "1000", "1", "000000경과 양호", "", "김의사"})

        ' Created only if missing, in the test database, which this fixture never drops. The
        ' upload and patient tests write their 49xx rows here.
        Exec("CREATE TABLE IF NOT EXISTS test.brainwj ( bchart VARCHAR(10) NOT NULL, suname VARCHAR(50) NOT NULL, jumin VARCHAR(48) NOT NULL, PRIMARY KEY ( bchart ))")
    End Sub

End Class

''' <summary>
''' The class fixture builds one Screen4Source for every test of the class. Tests that change source
''' rows put them back in Finally blocks. xUnit makes a new instance for each test and disposes it
''' afterwards.
''' </summary>
Public Class Screen4Tests
    Implements IClassFixture(Of Screen4Source), IDisposable

    ''' <summary>
    ''' Set by Open. Dispose releases it, and tests read barMain and lblInfoMain from it.
    ''' </summary>
    Private main As frmOtherConversion

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Tests that never call Open leave main as Nothing.
        If main IsNot Nothing Then Release(main)
    End Sub

    ''' <summary>The screen as the main window's subFormLoad opens it.</summary>
    Private Function Open() As frmOtherType4
        ' The screen is hosted in a shown main window, the way the main window's own loading opens
        ' it, rather than alone.
        main = New frmOtherConversion
        main.Show()
        Dim screen As New frmOtherType4
        OpenInMainWindow(main, screen)
        Return screen
    End Function

    ''' <summary>
    ''' The default database is the target. Treatment tables need Screen4Source.Jinryo, and brainwj
    ''' needs "test".
    ''' </summary>
    Private Shared Function Rows(sql As String, Optional db As String = Screen4Source.Target) As DataTable
        Return My_SELECT(myCon, sql, db)
    End Function

    Private Shared Function Values(dt As DataTable) As String()
        ' One string per row, fields joined with "|" and trimmed. v & "" turns DBNull into "", so
        ' a jy row with no jy_chamgo ends in "|".
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Trim(v & "")))).ToArray()
    End Function

    Private Shared Function Click(button As Button) As List(Of String)
        ' The tests compare the result with the messages they expect the click to show, usually
        ' one completion message per job.
        Return Dialogs.Answer(Sub() button.PerformClick())
    End Function

    ''' <summary>The 진료 tab, from symd (1 March 2024 when not given) to 31 March 2024.</summary>
    Private Function OpenJinryo(Optional symd As Date = Nothing) As frmOtherType4
        ' Tab 1 is the 진료 tab. A Date parameter left out equals Nothing, so the range starts on 1
        ' March. OpenJinryo(New Date(2024, 3, 2)) gives 2–31 March, which leaves out 4901's 1
        ' March day.
        Dim screen = Open()
        screen.tabConv.SelectedTabIndex = 1
        screen.dtpSymd.Value = If(symd = Nothing, New Date(2024, 3, 1), symd)
        screen.dtpEymd.Value = New Date(2024, 3, 31)
        Return screen
    End Function

    ''' <summary>What the treatment conversion reads from the target: hospital, doctors, patients, stays, fee codes and bundles.</summary>
    Private Sub ConvertMasters(screen As frmOtherType4)
        ' Runs hospital, doctors, patients, admissions, fee codes and bundles in that order on tab
        ' 0, then returns to the 진료 tab for cmdJinryoConv.
        screen.tabConv.SelectedTabIndex = 0
        For Each b As Button In {screen.cmdConv1, screen.cmdConv2, screen.cmdConv6, screen.cmdConv7, screen.cmdConv9, screen.cmdConv10}
            Click(b)
        Next
        screen.tabConv.SelectedTabIndex = 1
    End Sub

    <Fact>
    Public Sub HospitalInfo_writes_the_setup_keys()
        Dim screen = Open()
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        ' AND binds before OR, so this reads 00/001 and the three keys of 01.
        Dim setup = Rows("SELECT su_kwamok, su_no, su_value FROM setup WHERE su_kwamok = '00' AND su_no = '001' OR su_kwamok = '01' AND su_no IN ('001', '025', '026') ORDER BY su_kwamok, su_no")
        ' 요양병원 (the default option) marks 01/026.
        Assert.Equal({"00|001|밀라병원", "01|001|12345678", "01|025|700101", "01|026|Y"}, Values(setup))
    End Sub

    <Fact>
    Public Sub Doctors_replace_the_doctor_table()
        Dim screen = Open()
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
        ' The 80 doctor becomes 한의사 with saup 02. The alias 이원장 is not among the columns read.
        Assert.Equal({"01|01|김의사|01|의사|1", "02|02|이한의|80|한의사|2"},
                     Values(Rows("SELECT doctor_code, doctor_saup, doctor_name, doctor_kwamok, doctor_jong, doctor_etc10 FROM doctor ORDER BY doctor_code")))
    End Sub

    <Fact>
    Public Sub Rooms_count_the_beds_of_each_room()
        Dim screen = Open()
        Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(screen.cmdConv3))
        ' Ward 3 becomes station 300 and room 301 becomes 0301, with its two beds counted as 02.
        Assert.Equal({"300|0301|02", "500|0501|01"}, Values(Rows("SELECT bs_dong, bs_sil, bs_bed FROM bs ORDER BY bs_dong, bs_sil")))
        Assert.Equal({"300|3병동", "500|5병동"}, Values(Rows("SELECT bsb_station, bsb_stationname FROM bsbase ORDER BY bsb_station")))
    End Sub

    <Fact>
    Public Sub Company_codes_take_the_insurance_type_of_their_part()
        Dim screen = Open()
        Assert.Equal({"변환이 완료되었습니다.!!"}, Click(screen.cmdConv4))
        ' orgm_part 1 becomes type 04 and part 9 becomes 06.
        Assert.Equal({"1234567|밀라상사|04", "88|기타검진|06"}, Values(Rows("SELECT jh_saupkiho, jh_saupmyung, jh_yuhyung FROM jh ORDER BY jh_saupkiho")))
    End Sub

    <Fact>
    Public Sub Excel_upload_keeps_the_rows_that_have_a_resident_number()
        Dim screen = Open()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "s4injuk.csv")
        ' The CSV is written in code page 949. "04903" is expected back as 4903 with the hyphen
        ' taken out of its number. "4904" has an empty number and is expected to be skipped.
        IO.File.WriteAllText(file, "차트번호,성명,주민번호" & vbCrLf & "04903,최엑셀,900303-1234567" & vbCrLf & "4904,정빈칸," & vbCrLf, Text.Encoding.GetEncoding(949))
        screen.fdlgConv.FileName = file
        Dim shown As List(Of String) = Nothing
        ' The file dialog is answered OK, so the screen reads fdlgConv.FileName.
        WithFileDialog(Sub() shown = Click(screen.cmdConv5), DialogResult.OK)
        Assert.Equal({"인적사항파일 업로드가 완료되었습니다.!!"}, shown)
        Assert.Equal({"4903|최엑셀|9003031234567"}, Values(Rows("SELECT bchart, suname, " & Decryptsql("jumin") & " FROM brainwj WHERE bchart IN ('4903', '4904')", "test")))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub Excel_upload_without_a_chosen_file_asks_for_one()
        Dim screen = Open()
        screen.fdlgConv.FileName = ""
        Dim shown As List(Of String) = Nothing
        ' With Cancel and no file name the job stops at the prompt.
        WithFileDialog(Sub() shown = Click(screen.cmdConv5), DialogResult.Cancel)
        Assert.Equal({"인적사항 엑셀파일을 선택하세요.!!"}, shown)
    End Sub

    <Fact>
    Public Sub Patients_take_the_uploaded_resident_number_or_build_one()
        Dim screen = Open()
        ' REPLACE keeps a rerun from clashing with brainwj's bchart primary key. The number is
        ' encrypted the same way the upload stores it.
        Screen4Source.Exec("REPLACE INTO test.brainwj VALUES ('4902', '박외래', " & Encryptsql("8002022345678") & ")")
        screen.chkPerson.Checked = True
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
        ' 4902 takes its uploaded number, while 4901, with no upload row, is expected with
        ' 7001011000000. Charts are padded to eight digits and wj_xray keeps the source key.
        Assert.Equal({"00004901|김입원|7001011000000|4901|19700101", "00004902|박외래|8002022345678|4902|19800202"},
                     Values(Rows("SELECT wj_chart, wj_suname, " & Decryptsql("wj_jumin") & ", wj_xray, wj_birthday FROM wj ORDER BY wj_chart")))
        ' The wmemo note 알레르기 is expected inside wj_chamgo.
        Assert.Contains("알레르기", Rows("SELECT wj_chamgo FROM wj WHERE wj_chart = '00004901'").Rows(0)(0))
        Assert.Equal({"00004901|04|1234567|11111111111|김입원", "00004902|04|1234567|22222222222|박부모"},
                     Values(Rows("SELECT bh_chart, bh_yuhyung, bh_saupkiho, bh_jungno, bh_piboname FROM bh ORDER BY bh_chart")))
        Assert.Equal({"7001011000000", "8002022345678"}, Values(Rows("SELECT " & Decryptsql("pi_jumin") & " FROM piinformation ORDER BY 1")))
    End Sub

    <Fact>
    Public Sub Admissions_write_it_ich_and_bsh()
        Dim screen = Open()
        ' Doctors and patients go first, so the target holds the rows the admission job reads.
        Click(screen.cmdConv2) : Click(screen.cmdConv6)
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
        ' Only 4901 has an admission, and its bed code is expected the same in it and bsh.
        Assert.Equal({"00004901|20240301|0930|01|01|C|1|0|김입원|3030101"},
                     Values(Rows("SELECT it_chart, it_ibymd, it_ibtime, it_saup, it_jinchal, it_gongsang, it_chojae, it_gubun, it_suname, it_bscode FROM it")))
        ' wiinfs has no end date, so ch_endymd is expected empty.
        Assert.Equal({"00004901|20240301|01|04|20240301||01"}, Values(Rows("SELECT ch_chart, ch_ibymd, ch_saup, ch_yuhyung, ch_startymd, ch_endymd, ch_kwamok FROM ich")))
        Assert.Equal({"00004901|20240301|3030101|01"}, Values(Rows("SELECT bsh_chart, bsh_ymd, bsh_bscode, bsh_jinchal FROM bsh")))
    End Sub

    <Fact>
    Public Sub Commissioned_labs_go_to_dp_by_group()
        Dim screen = Open()
        Assert.Equal({"위탁검사요양기관 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv8))
        Assert.Equal({"01|07|11359999|검사센터|00", "04|12|12500001|위탁병원|0000000000"},
                     Values(Rows("SELECT dp_gubun, dp_code, dp_yoyangkiho, dp_myung, dp_chamgo FROM dp ORDER BY dp_gubun, dp_code")))
    End Sub

    <Fact>
    Public Sub Fee_codes_write_ys_jk_and_yj()
        Dim screen = Open()
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
        Assert.Equal({"00000123|0310|2", "00000124|0110|2"}, Values(Rows("SELECT ys_code, ys_hmcode, ys_yakgu FROM ys ORDER BY ys_code")))
        Assert.Equal({"00000123|20200101|M123|타이레놀정|50|50", "00000124|20200101|M124|혈액검사|1000|1000"},
                     Values(Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bodanga, jk_ildanga FROM jk ORDER BY jk_code")))
        Assert.Equal({"00000123", "00000124"}, Values(Rows("SELECT ys_code FROM yj ORDER BY ys_code")))
    End Sub

    <Fact>
    Public Sub Bundles_come_from_both_databases()
        Dim screen = Open()
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
        ' One bundle from each source: a hotkey and an oslab from brocs, SET1 from brwonmu.wtoia,
        ' and XR1 from brocs.osradp.
        Assert.Equal({"H001_001|99|약속처방", "LAB1|01|일반혈액", "SET1|99|기본세트", "XR1|05|흉부촬영"},
                     Values(Rows("SELECT mc_code, mc_hmcode, mc_myung FROM mc ORDER BY mc_code")))
        Assert.Equal({"H001_001|1|00000123|1|3|3", "LAB1|1|00000124|1|1|1", "SET1|1|00000124|2|1|1", "XR1|1|00000126|1|1|1"},
                     Values(Rows("SELECT mce_code, mce_dup, mce_yscode, mce_ilto, mce_chongto, mce_haesu FROM mce ORDER BY mce_code, mce_dup")))
        ' The lab part 혈액학 and the X-ray section are expected as group names.
        Assert.Equal({"00|01|0|2|혈액학", "00|05|0|0|일반촬영", "00|05|1|8|Chest"},
                     Values(Rows("SELECT gb_section, gb_gubun, gb_index, gb_group, gb_groupname FROM groupbase ORDER BY gb_gubun, gb_index")))
    End Sub

    <Fact>
    Public Sub Usages_take_the_prefix_of_their_kind()
        Dim screen = Open()
        Assert.Equal({"용법변환이 완료되었습니다.!!!"}, Click(screen.cmdConv11))
        Assert.Equal({"041|1일3회|", "042|입원 1일2회|", "131|1일3회|", "143|주사|20"}, Values(Rows("SELECT br_code, br_myung, br_mcode FROM br ORDER BY br_code")))
    End Sub

    <Fact>
    Public Sub Hanbang_fee_codes_write_hys_and_hjk()
        Dim screen = Open()
        Assert.Equal({"한방약수가코드 변환이 완료되었습니다.!!!"}, Click(screen.cmdConv12))
        Assert.Equal({"00000124|0110", "H01|0411"}, Values(Rows("SELECT ys_code, ys_hmcode FROM hys ORDER BY ys_code")))
        Assert.Equal({"00000124|1000", "H01|3000"}, Values(Rows("SELECT jk_code, jk_bodanga FROM hjk ORDER BY jk_code")))
    End Sub

    <Fact>
    Public Sub Dementia_results_of_one_day_share_a_row()
        Dim screen = Open()
        Assert.Equal({"변환이 완료되었습니다.!!"}, Click(screen.cmdConv13))
        ' The end date 20240910 is six months after the 20240310 start.
        Assert.Equal({"00004901|20240310|20240910|24|0.5|"},
                     Values(Rows("SELECT drl_chart, drl_symd, drl_eymd, drl_mmse, drl_cdr, drl_gds FROM dementiaresultlist")))
    End Sub

    <Fact>
    Public Sub An_empty_source_keeps_the_doctor_table()
        Dim screen = Open()
        ' Fills doctor with its two rows first, so the empty run below has something it could
        ' clear.
        Click(screen.cmdConv2)
        ' The full table is set aside and an empty copy with the same columns takes its name.
        ' Finally restores it even when the assertion fails, since the fixture is shared.
        Screen4Source.Exec("RENAME TABLE brwonmu.wdctr TO brwonmu.wdctr_full")
        Try
            Screen4Source.Exec("CREATE TABLE brwonmu.wdctr LIKE brwonmu.wdctr_full")
            Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(screen.cmdConv2))
        Finally
            Screen4Source.Exec("DROP TABLE IF EXISTS brwonmu.wdctr")
            Screen4Source.Exec("RENAME TABLE brwonmu.wdctr_full TO brwonmu.wdctr")
        End Try
        ' The empty run only reports that there is no data; the two doctors converted before
        ' remain.
        Assert.Equal(2, Rows("SELECT * FROM doctor").Rows.Count)
    End Sub

    ''' <summary>A fresh treatment database, so that each 진료 test sees only its own rows.</summary>
    Private Shared Sub EmptyJinryo()
        ' The monthly treatment tables would otherwise keep the rows of earlier 진료 tests that used
        ' the same fixture.
        Screen4Source.Exec("DROP DATABASE IF EXISTS " & Screen4Source.Jinryo)
        Screen4Source.Exec("CREATE DATABASE " & Screen4Source.Jinryo)
    End Sub

    Private Shared Function Jy(Optional where As String = "") As String()
        ' where, if given, goes before ORDER BY. The columns match the fields of each expected jy
        ' line.
        Return Values(Rows("SELECT jy_chart, jy_ymd, jy_dup, jy_yscode, jy_myung, jy_gu, jy_wecode, jy_hcode, jy_ilto, jy_haesu, jy_chongto, jy_yongbup, jy_gyobu, jy_chamgo " &
                           "FROM jy202403 " & where & " ORDER BY jy_chart, jy_ymd, jy_dup", Screen4Source.Jinryo))
    End Function

    <Fact>
    Public Sub Treatment_converts_inpatient_and_outpatient_days()
        EmptyJinryo()
        Dim screen = OpenJinryo()
        ConvertMasters(screen)
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        ' The main window's progress bar is expected full once the job ends.
        Assert.Equal(100, main.barMain.Value)
        Assert.Equal({"00004901|1|20240301|01|04|1", "00004902|2|20240305|01|04|2"},
                     Values(Rows("SELECT jr_chart, jr_weibgu, jr_ymd, jr_jinchal, jr_yuhyung, jr_chojae FROM jr202403 ORDER BY jr_chart", Screen4Source.Jinryo)))
        ' The day's lines, a bundle with its component, a note; the outpatient drug gets the prescription number.
        Assert.Equal({"00004901|20240301|1|00000123|타이레놀정||*|03|1|3|3|041|0|",
                      "00004901|20240301|2|SET1|기본세트||*||1|1|1||0|",
                      "00004901|20240301|3|00000124|혈액검사|2|*|01|2|1|1||0|",
                      "00004901|20240301|4|.|2시간마다 관찰||*||1|1|1||0|2시간마다 관찰",
                      "00004902|20240305|1|00000123|타이레놀정|||03|1|3|3|131|8|"}, Jy())
        Assert.Equal({"00004901|J189", "00004902|J00"}, Values(Rows("SELECT js_chart, js_skcode FROM js202403 ORDER BY js_chart", Screen4Source.Jinryo)))
        Assert.Equal({"00004901|입원 경과 양호", "00004902|외래 메모"}, Values(Rows("SELECT jc_chart, jc_chamgo FROM jc202403 ORDER BY jc_chart", Screen4Source.Jinryo)))
        ' Each day's prescription number with its valid days, 7|3 and 8|3 from wcbang.
        Assert.Equal({"00004901|7|3", "00004902|8|3"}, Values(Rows("SELECT kb_chart, kb_gyobu, kb_chongto FROM kb202403 ORDER BY kb_chart", Screen4Source.Jinryo)))
    End Sub

    <Fact>
    Public Sub Treatment_from_Brain_EMR_repeats_the_orders_over_their_days()
        EmptyJinryo()
        Dim screen = OpenJinryo()
        ConvertMasters(screen)
        ' chkBrainEMR with optIb converts the inpatient EMR orders from brocs (oijam, oirecord,
        ' obasec, onote) instead of the brwonmu order tables.
        screen.chkBrainEMR.Checked = True
        screen.optIb.Checked = True
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal({"00004901|20240301", "00004901|20240302"}, Values(Rows("SELECT jr_chart, jr_ymd FROM jr202403 ORDER BY jr_ymd", Screen4Source.Jinryo)))
        ' The patient's own medicine only on the order day; the two-day drug again on the next day.
        Assert.Equal({"00004901|20240301|1|00000123|타이레놀정||*|03|1|3|1|041|0|",
                      "00004901|20240301|2|SET1|기본세트||*||1|1|1||0|",
                      "00004901|20240301|3|00000124|혈액검사|2|*|01|2|1|1||0|",
                      "00004901|20240301|4||지참 혈압약|8|*||1|1|1||0|아침",
                      "00004901|20240302|1|00000123|타이레놀정||*|03|1|3|1|041|0|"}, Jy())
        ' The day's prescription number with the longest days of its drug lines.
        Assert.Equal({"00004901|7|2"}, Values(Rows("SELECT kb_chart, kb_gyobu, kb_chongto FROM kb202403", Screen4Source.Jinryo)))
    End Sub

    <Fact>
    Public Sub Treatment_from_Brain_EMR_gives_the_last_day_what_the_discontinued_amount_leaves()
        EmptyJinryo()
        ' 2 a day for 2 days with 1 discontinued leaves 2 on the first day and 1 on the second.
        Screen4Source.Exec("UPDATE brocs.oijam SET ijam_dosage = '2', ijam_dc = '1' WHERE ijam_cnt = '1'")
        Try
            Dim screen = OpenJinryo()
            ConvertMasters(screen)
            screen.chkBrainEMR.Checked = True
            screen.optIb.Checked = True
            Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            Assert.Equal({"20240301|2", "20240302|1"},
                         Values(Rows("SELECT jy_ymd, jy_ilto FROM jy202403 WHERE jy_yscode = '00000123' ORDER BY jy_ymd", Screen4Source.Jinryo)))
        Finally
            Screen4Source.Exec("UPDATE brocs.oijam SET ijam_dosage = '1', ijam_dc = '0' WHERE ijam_cnt = '1'")
        End Try
    End Sub

    <Fact>
    Public Sub Treatment_from_Brain_EMR_makes_the_nursing_tables_it_writes()
        EmptyJinryo()
        ' These are unqualified, so they are dropped from the target database, and the test then
        ' checks the conversion has made them again.
        Screen4Source.Exec("DROP TABLE IF EXISTS ns, nslogs, vs, vslog, progressnote")
        Dim screen = OpenJinryo()
        ConvertMasters(screen)
        screen.chkBrainEMR.Checked = True
        screen.optIb.Checked = True
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal({"00004901|20240301|1000|욕창 관찰"}, Values(Rows("SELECT ns_chart, ns_ymd, ns_time, ns_neyong1 FROM ns")))
        Assert.Equal({"00004901|20240301|1000|36.5"}, Values(Rows("SELECT vs_chart, vs_ymd, vs_time, vs_cheon FROM vs")))
        Assert.Equal({"00004901|20240301|1000|경과 양호"}, Values(Rows("SELECT prog_chart, prog_ymd, prog_time, prog_progress FROM progressnote")))
    End Sub

    ''' <summary>
    ''' The EMR day's progress notes (time|text|RTF) when notes (time, number, text, RTF) are added
    ''' to the day's 1000 note 경과 양호.
    ''' </summary>
    Private Function ProgressNotes(ParamArray notes()() As String) As String()
        ' Each note is time, number, text and RTF, bound to @p0–@p3. Finally deletes every onote
        ' row except the fixture's 1000/1 note, restoring the source for later tests.
        EmptyJinryo()
        Screen4Source.Exec("DROP TABLE IF EXISTS progressnote")
        For Each n As String() In notes
            Screen4Source.Exec("INSERT INTO brocs.onote VALUES ('4901', '0', '20240301', '20240301', '1', @p0, @p1, @p2, @p3, '김의사')", n)
        Next
        Try
            Dim screen = OpenJinryo()
            ConvertMasters(screen)
            screen.chkBrainEMR.Checked = True
            screen.optIb.Checked = True
            Click(screen.cmdJinryoConv)
            Return Values(Rows("SELECT prog_time, prog_progress, prog_rtf FROM progressnote ORDER BY prog_time, prog_dup"))
        Finally
            Screen4Source.Exec("DELETE FROM brocs.onote WHERE NOT (note_time = '1000' AND note_cnt = '1')")
        End Try
    End Function

    <Fact>
    Public Sub Progress_notes_of_one_time_share_a_row_under_that_time()
        ' The fixture's note 1 and the added note 2 at 1000 are expected joined in one row, 경과 양호
        ' then 식사 양호. The 1100 note gets its own row.
        Assert.Equal({"1000|경과 양호식사 양호|", "1100|수면 양호|"}, ProgressNotes({"1000", "2", "000000식사 양호", ""}, {"1100", "1", "000000수면 양호", ""}))
    End Sub

    <Fact>
    Public Sub Progress_notes_keep_the_text_notes_of_a_day_with_an_RTF_note()
        ' The RTF-only note at 1100 keeps its RTF with empty text, and the 1000 text note is still
        ' there.
        Assert.Equal({"1000|경과 양호|", "1100||{rtf 수면 양호}"}, ProgressNotes({"1100", "1", "", "{rtf 수면 양호}"}))
    End Sub

    <Fact>
    Public Sub Treatment_converts_only_the_days_in_the_range()
        EmptyJinryo()
        Dim screen = OpenJinryo(New Date(2024, 3, 2))
        ConvertMasters(screen)
        Click(screen.cmdJinryoConv)
        ' With the range starting 2 March only 4902's 5 March visit converts.
        Assert.Equal({"00004902|20240305"}, Values(Rows("SELECT jr_chart, jr_ymd FROM jr202403", Screen4Source.Jinryo)))
    End Sub

    <Fact>
    Public Sub Medical_aid_outpatient_day_saves_its_card_approval_with_the_approval_date()
        EmptyJinryo()
        ' Organisation part 5 makes the 20240305 visit 의료급여 (05); its M3 row approves at 10:15.
        Screen4Source.Table("brwonmu", "wojsu", "ojsu_cham ojsu_date ojsu_tprt ojsu_dctr ojsu_mtype ojsu_mcode ojsu_cframt:0 ojsu_client_info ojsu_user_jumin " &
                            "ojsu_send_date ojsu_nae_days:0 ojsu_tuyak_days:0 ojsu_iramt:0 ojsu_cfdamt:0 ojsu_mramt:0 ojsu_dism ojsu_cfno",
                            {"4902", "20240305", "0", "1", "M1", "", "0", "", "", "20240305100000"},
                            {"4902", "20240305", "0", "1", "M3", "", "0", "", "", "20240305101500", "3", "3", "0", "0", "0", "J00", "A123456789"})
        ' Organisation 55 with part 5 is added and wojub is pointed at it. Finally points wojub
        ' back to 1234567, deletes organisation 55 and drops wojsu, which exists only for this
        ' test.
        Screen4Source.Exec("INSERT INTO brwonmu.worgm (orgm_key, orgm_name, orgm_part) VALUES ('55', '의료급여', '5')")
        Screen4Source.Exec("UPDATE brwonmu.wojub SET ojub_orgm = '55'")
        Try
            Screen4Source.Exec("DROP TABLE IF EXISTS nmessage4") ' the conversion makes it
            Dim screen = OpenJinryo()
            ConvertMasters(screen)
            Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            ' Of the two wojsu rows, only the M3 row is expected: its ojsu_cfno as the approval
            ' number and its send time as the approval date.
            Assert.Equal({"00004902|A123456789|20240305101500"}, Values(Rows("SELECT msg4_chart, msg4_admnumber, msg4_admdate FROM nmessage4")))
        Finally
            Screen4Source.Exec("UPDATE brwonmu.wojub SET ojub_orgm = '1234567'")
            Screen4Source.Exec("DELETE FROM brwonmu.worgm WHERE orgm_key = '55'")
            Screen4Source.Exec("DROP TABLE brwonmu.wojsu")
        End Try
    End Sub

    <Fact>
    Public Sub Treatment_checks_the_dates_and_the_site()
        Dim screen = OpenJinryo()
        ' 1 April is after the 31 March end, so the date check is expected first.
        screen.dtpSymd.Value = New Date(2024, 4, 1)
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
        screen.dtpSymd.Value = New Date(2024, 3, 1)
        screen.cmbSaup.Text = ""
        Assert.Equal({"사업자를 선택하세요.!!"}, Click(screen.cmdJinryoConv))
        ' Both checks stop the job before it writes anything to the main window's info label.
        Assert.Equal("", main.lblInfoMain.Text)
    End Sub

    <Fact>
    Public Sub Checklists_write_ltcdrglist_and_no_treatment_rows()
        EmptyJinryo()
        Dim screen = OpenJinryo()
        ConvertMasters(screen)
        ' Unqualified, so it clears the target's ltcdrglist and the check below sees only this
        ' run's rows.
        Screen4Source.Exec("DELETE FROM ltcdrglist")
        Assert.Equal({"점검표변환 작업이 완료되었습니다.!!"}, Click(screen.cmdLDRG))
        ' ldl_yoyangkiho is wmedm's medm_key, and the blood pressures come from Content.
        Assert.Equal({"090|00004901|04|20240301|20240301|20240301|12345678|김입원|120|80"},
                     Values(Rows("SELECT ldl_version, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_ymd, ldl_yoyangkiho, ldl_suname, ldl_bphigh, ldl_bplow FROM ltcdrglist")))
        ' The checklist job is expected to write no jr202403 rows in the freshly emptied treatment
        ' database.
        Assert.Equal(0, Rows("SELECT * FROM jr202403", Screen4Source.Jinryo).Rows.Count)
    End Sub

End Class
