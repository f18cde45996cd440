' Screen 11 (frmOtherType11, 전능 스마트NC): each job run from the screen as the main window opens it.
' The sources are made by the tests in the SQL Server databases Almighty (patients, this part's own)
' and kcomdb1 (treatments; shared with screen 10: only rows of chart number 11 are this part's), served
' by the SQL Server stand-in. The target is pointed at this part's own databases s11milavia and
' s11jinryo01, made afresh for every test. Charts are 119....
Public Class Screen11Tests
    Implements IDisposable

    Private Const Target As String = "s11milavia"
    Private Const Jinryo As String = "s11jinryo01"
    Private ReadOnly saved As pelnodexVarSetup.clsVarSetup.SuRec
    Private ReadOnly made As New List(Of String)
    Private ReadOnly madeKcom As Boolean
    Private ReadOnly used As New List(Of String)
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType11

    Public Sub New()
        Connect()
        ComNameSeek()
        saved = WSREC
        For Each db In {Target, Jinryo, "almighty"}
            Exec("DROP DATABASE IF EXISTS " & db, "test")
            Exec("CREATE DATABASE " & db, "test")
        Next
        madeKcom = Rows("SELECT 1 FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = 'kcomdb1'", "test").Length = 0
        Exec("CREATE DATABASE IF NOT EXISTS kcomdb1", "test")
        WSREC.DBDir = Target
        WSREC.JinryoDir = "s11jinryo"
        WSREC.MisDir = "s11hjinryo"
        main = New frmOtherConversion
        screen = New frmOtherType11
        OpenInMainWindow(main, screen)
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Release(main)
        WSREC = saved
        For Each t In made
            Exec("DROP TABLE IF EXISTS " & t, "kcomdb1")
        Next
        For Each t In used.Except(made)
            Exec("DELETE FROM " & t & " WHERE " & ChartColumn(t) & " = 11", "kcomdb1")
        Next
        For Each db In {Target, Jinryo, "almighty"}
            Exec("DROP DATABASE IF EXISTS " & db, "test")
        Next
        If madeKcom AndAlso Rows("SELECT 1 FROM information_schema.TABLES WHERE TABLE_SCHEMA = 'kcomdb1'", "test").Length = 0 Then
            Exec("DROP DATABASE kcomdb1", "test")
        End If
    End Sub

    Private Shared Sub Exec(sql As String, db As String)
        Assert.NotEqual(-1, My_EXECUTE(myCon, sql, db))
    End Sub

    Private Shared Function Rows(sql As String, Optional db As String = Target) As String()
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Trim(v & "")))).ToArray()
    End Function

    Private Shared Function ChartColumn(table As String) As String
        If table.StartsWith("mdh_ipchung") Then Return "ipc_chno1"
        If table.StartsWith("mdh_ipwon") Then Return "ip_chno1"
        If table.StartsWith("rec_") OrElse table.StartsWith("ip_") Then Return "chno1"
        Return "chartno1"
    End Function

    ''' <summary>
    ''' Rows of a source table: in Almighty the table is made anew; in kcomdb1 it is made when missing
    ''' (and dropped afterwards), else given the columns it lacks and cleared of this part's rows.
    ''' Columns are text unless typed.
    ''' </summary>
    Private Sub Source(db As String, table As String, columns As String, ParamArray values As String())
        Dim cols = columns.Split(","c).Select(Function(c) c.Trim()).Select(Function(c) If(c.Contains(" "), c, c & " VARCHAR(40)")).ToArray()
        Dim names = cols.Select(Function(c) "`" & c.Split(" "c)(0) & "`").ToArray()
        Dim defs = cols.Select(Function(c) "`" & c.Split(" "c)(0) & "` " & c.Substring(c.IndexOf(" "c) + 1)).ToArray()
        If db = "kcomdb1" Then
            If Not used.Contains(table) Then
                used.Add(table)
                If Not TableExist(myCon, "", db, table) Then made.Add(table)
            End If
            Exec("CREATE TABLE IF NOT EXISTS " & table & " (" & String.Join(", ", defs) & ")", db)
            For Each d In defs
                Exec("ALTER TABLE " & table & " ADD COLUMN IF NOT EXISTS " & d, db)
            Next
            Exec("DELETE FROM " & table & " WHERE " & ChartColumn(table) & " = 11", db)
        Else
            Exec("CREATE TABLE " & table & " (" & String.Join(", ", defs) & ")", db)
        End If
        For Each v In values
            Exec("INSERT INTO " & table & " (" & String.Join(", ", names) & ") VALUES (" & v & ")", db)
        Next
    End Sub

    Private Function Click(button As DevComponents.DotNetBar.ButtonX) As List(Of String)
        Return Answer(Sub() button.PerformClick())
    End Function

    ' Two patients of Almighty with their insurance; cust_no X119 is no number and is left out.
    Private Sub Patients()
        Source("almighty", "cust_info", "cust_no, ctzn_no, name, tel_no, zip_cd, addr1, addr2, entr_day, mdfy_day, memo, cell_phone, email, rcpt_memo, entr_user_id",
               "'11900001', '8501011119001', '김일일', '02-119-0001', '119-01', '서울 일일로', '1동', '20100101', '', '메모', '010-119-0001', 'a@119', '접수', 'u119'",
               "'11900002', '0501013119002', '이일이', '', '', '', '', '', '20110101', '', '', '', '', ''",
               "'X119', '8501011119003', '문자', '', '', '', '', '', '', '', '', '', '', ''")
        Source("almighty", "insr_info", "cust_no, insr_kind, insr_kind_type, acqr_day, accd_day, entr_day, insrd_ctzn_no, insrd_name, unon_no, car_insr_kind, insrd_rlt, insr_certi_no, accd_no, guarantee_no, entr_user_id",
               "'11900001', '1', '', '20100101', '', '20100101', '8501011119001', '', '', 'SK119', '0', '119-1', '', '', 'u119'",
               "'11900002', 'J', '', '20110101', '20110102', '', '', '박보호', 'UN119', '', '2', '', 'AC119', 'GU119', ''")
    End Sub

    ' Doctor 11 with licence 1190001.
    Private Sub Doctor()
        TableExist(myCon, "", Target, "doctor", True)
        Exec("INSERT INTO doctor (doctor_code, doctor_ymd, doctor_saup, doctor_name, doctor_meonheo, doctor_kwamok, doctor_kind, doctor_jungji) VALUES ('11', '20000101', '01', '최일일', '1190001', '01', '1', '')", Target)
    End Sub

    ' Doctor 11, and the drug A119 (내복약 일일정) already in ys and jk.
    Private Sub Codes()
        Doctor()
        For Each t In {"ys", "jk"}
            TableExist(myCon, "", Target, t, True)
        Next
        Exec("INSERT INTO ys (ys_code, ys_hmcode, ys_yakgu, ys_yewe) VALUES ('A119', '0310', '1', '')", Target)
        Exec("INSERT INTO jk (jk_code, jk_ymd, jk_ycode, jk_kormyung, jk_bogu) VALUES ('A119', '20000101', '6411900', '일일정', '1')", Target)
    End Sub

    ''' <summary>The visit columns of mdh_treatment, and one visit of chart 11 900001 (in- or outpatient, on a day).</summary>
    Private Const Treatment As String = "hosptialgb, chartno1 INT, chartno2 INT, treatdate, insurangb, treatgb, treatresult, condition, claimmemo, gwa, jintime, hcchk"
    Private Shared Function Visit(weibgu As String, ymd As String, Optional condition As String = "", Optional claim As String = "") As String
        Return "'" & weibgu & "', 11, 900001, '" & ymd & "', '1', '01', '', '" & condition & "', '" & claim & "', '1190001', '0930', '0'"
    End Function

    ' The treatment jobs sit on the second tab (진료자료), which is shown first.
    Private Sub Dates(symd As Date, eymd As Date)
        screen.tabConv.SelectedTabIndex = 1
        screen.dtpSymd.Value = symd
        screen.dtpEymd.Value = eymd
    End Sub

    <Fact>
    Public Sub Hospital_info_writes_the_setup_keys_of_the_chosen_institution_type()
        Source("almighty", "orga_info", "care_org_id, care_org_name", "'11900119', '일일요양병원'")
        screen.optLongterm.Checked = True
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        Assert.Equal({"00|001|일일요양병원", "00|003|Y", "00|111|Y,20071231", "00|171|Y", "01|001|11900119", "01|003|일일요양병원", "01|005|일일요양병원",
                      "01|013|병원", "01|014|2", "01|017|23", "01|026|Y", "01|027|10100101", "01|031|M", "01|032|", "01|043|Y"},
                     Rows("SELECT su_kwamok, su_no, su_value FROM setup ORDER BY su_kwamok, su_no"))
    End Sub

    <Fact>
    Public Sub Patients_become_wj_and_bh_rows()
        Patients()
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
        Assert.Equal(100, main.barSub.Value)
        ' cust_no is padded to eight digits, the century of the birthday comes from the 7th digit,
        ' a missing first day falls back to 19950101 and a missing last day to the first.
        Assert.Equal({"11900001|김일일|8501011119001|19850101|M|02-119-0001|11901|서울 일일로 1동|20100101|20100101|010-119-0001|접수",
                      "11900002|이일이|0501013119002|20050101|M||||19950101|20110101||"},
                     Rows("SELECT wj_chart, wj_suname, " & Decryptsql("wj_jumin") & ", wj_birthday, wj_sex, wj_tel, wj_post, wj_juso, wj_fymd, wj_lymd, wj_hptel, wj_memo FROM wj ORDER BY wj_chart"))
        ' Kind 1 is 04 with the car_insr_kind as its number; J is 산재 (07): accident day, union number
        ' and accident and guarantee numbers; relation 0 is 5.
        Assert.Equal({"11900001|04|20100101|SK119|5|김일일|119-1||",
                      "11900002|07|20110102|UN119|2|박보호||AC119|GU119"},
                     Rows("SELECT bh_chart, bh_yuhyung, bh_chymd, bh_saupkiho, bh_kwange, bh_piboname, bh_jungno, bh_acceptno, bh_vouchno FROM bh ORDER BY bh_chart"))
    End Sub

    <Fact>
    Public Sub Treatments_become_the_months_jr_jn_jc_js_jy_kb_and_history_rows()
        Patients()
        Click(screen.cmdConv6)
        ' No ys, jk or yj yet: the drug A119 (내복약 일일정) is only in bs_prescribe (chartno1 marks this part's rows).
        Doctor()
        Source("kcomdb1", "bs_prescribe", "chartno1 INT, maincd, unioncd, gubuncd, trustgb, codegb, unit, maincd1, corpname, trustjin, ordate, hanname, engname, groupcnt, eyoecd, imbec",
               "11, 'A119', '6411900', '05', '', '1', '', '', '', '', '20000101', '일일정', '', '1', '', ''")
        Source("kcomdb1", "mdh_treatment", Treatment, Visit("2", "20110905", "두통 호소", "청구메모"))
        Source("kcomdb1", "mdh_disease", "treatdate, chartno1 INT, chartno2 INT, insurangb, sequnccnt INT, discd, discd2, disname, specialmark",
               "'20110905', 11, 900001, '1', 1, 'J00.0', '', '01감기', ''", "'20110905', 11, 900001, '1', 2, '', 'R51', '', 'V119'")
        Source("kcomdb1", "mdh_prescribe", "treatdate, chartno1 INT, chartno2 INT, insurangb, sequnccnt INT, maincd, unioncd, presqty, prescnt, presday, uses",
               "'20110905', 11, 900001, '1', 1, 'A119', '6411900', '1', '3', '3', 'U1'")
        Source("kcomdb1", "mdh_imbec", "chgmonth, chartno1 INT, chartno2 INT, unioncd, day1, rst1, day2, rst2, day3, rst3", "'201109', 11, 900001, '6411900', '20110901', '7', '20110902', '3', '', ''")
        Source("kcomdb1", "rec_docorder", "treatdate, chno1 INT, chno2 INT, codecnt INT, ordername", "'20110905', 11, 900001, 1, '안정'")
        Source("kcomdb1", "mdh_balgup", "treatdate, chartno1 INT, chartno2 INT, insurangb, jomemo, balno INT, useday", "'20110905', 11, 900001, '1', '조제메모', 7, '3'")
        Source("kcomdb1", "mdh_prescribeout", "treatdate, chartno1 INT, chartno2 INT, insurangb, sequnccnt INT, maincd, unioncd, presqty, prescnt, presday, uses",
               "'20110905', 11, 900001, '1', 1, 'A119', '6411900', '1', '2', '5', 'U1'")
        Dates(#9/1/2011#, #9/30/2011#)

        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal(100, main.barMain.Value)
        Assert.Equal("2011년 09월 데이터변환...", main.lblInfoMain.Text)
        Assert.True(screen.tabConv.Enabled)

        ' The patient's number and insurance come from wj and bh, the doctor from the licence in gwa.
        Assert.Equal({"01|2|11900001|04|11|20110905|05|1|0930|김일일|8501011119001|SK119|01"},
                     Rows("SELECT jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_jinchal, jr_ymd, jr_dd, jr_chojae, jr_time, jr_suname, " & Decryptsql("jr_jumin") & ", jr_saupkiho, jr_kwamok FROM jr201109", Jinryo))
        Assert.Equal({"11900001|04|11|김일일"}, Rows("SELECT jn_chart, jn_yuhyung, jn_jinchal, jn_suname FROM jn201109", Jinryo))
        ' The claim memo first, then the dispensing memo of the outside prescription.
        Assert.Equal({"1|MX999|청구메모", "2||조제메모"}, Rows("SELECT jc_dup, jc_spcode, jc_chamgo FROM jc201109 ORDER BY jc_dup", Jinryo))
        ' Dots leave the code; a missing code takes discd2, a missing name the visit's department.
        Assert.Equal({"1|J000|01|감기|", "2|R51|01||V119"}, Rows("SELECT js_dup, js_skcode, js_kwamok, js_etc4, js_specialcode FROM js201109 ORDER BY js_dup", Jinryo))
        ' Orders (A119 converted from bs_prescribe on the way; usage 13 + uses, the month's results of
        ' mdh_imbec as the note), the doctor's note, then the outside prescription under its slip number.
        Assert.Equal({"1|A119|일일정|03|10|1|3|3|0|13U1|07/20110901/3.0/20110902//", "2||안정|||0|0|0|0||", "3|A119|일일정|03|10|1|2|5|7|13U1|07/20110901/3.0/20110902//"},
                     Rows("SELECT jy_dup, jy_yscode, jy_myung, jy_hcode, jy_mcode, jy_ilto, jy_haesu, jy_chongto, jy_gyobu, jy_yongbup, jy_chamgo FROM jy201109 ORDER BY jy_dup", Jinryo))
        Assert.Equal({"7|3|5"}, Rows("SELECT kb_gyobu, kb_gigan, kb_chongto FROM kb201109", Jinryo))
        Assert.Equal({"11900001|20110905|두통 호소"}, Rows("SELECT prog_chart, prog_ymd, prog_progress FROM progressnote"))
        Assert.Equal({"11900001|20110905|11"}, Rows("SELECT DISTINCT dd_chart, dd_ymd, dd_jinchal FROM dd"))
        ' The patient's last visit (the first stays the earlier one).
        Assert.Equal({"20100101|20110905"}, Rows("SELECT wj_fymd, wj_lymd FROM wj WHERE wj_chart = '11900001'"))
    End Sub

    ' A newer visit gives the patient its doctor and department in wj along with the last visit.
    <Fact>
    Public Sub A_newer_visit_gives_wj_its_doctor_and_department()
        Patients()
        Click(screen.cmdConv6)
        Doctor()
        Source("kcomdb1", "mdh_treatment", Treatment, Visit("2", "20110905"))
        Dates(#9/1/2011#, #9/30/2011#)

        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal({"11|01|20110905"}, Rows("SELECT wj_jinchal, wj_kwamok, wj_lymd FROM wj WHERE wj_chart = '11900001'"))
    End Sub

    ''' <summary>A stay of chart 11900001 in it, with one claim period per start day (ADRG kind 3, no 자보).</summary>
    Private Sub Stay(ibymd As String, ParamArray starts As String())
        For Each t In {"it", "ich", "itlog", "ichlog", "wj"}
            TableExist(myCon, "", Target, t, True)
        Next
        Dim itR As New pelnodexCalculateStructure.clsCalculateStructure.itRecord
        itR.Initialize()
        itR.Chart = "11900001" : itR.Ibymd = ibymd : itR.Fymd = ibymd : itR.Saup = "01" : itR.Jinchal = "11"
        itR.Suname = "김일일" : itR.Jumin = "8501011119001" : itR.encType = "Y" : itR.bsCode = "300030100"
        itTableInsert(itR)
        For Each st In starts
            Dim chR As New pelnodexCalculateStructure.clsCalculateStructure.ichRecord
            chR.Initialize()
            chR.itAuto = itR.Auto : chR.Chart = itR.Chart : chR.Ibymd = ibymd : chR.Saup = "01" : chR.Yuhyung = "04"
            chR.Startymd = st : chR.Jabo = "0" : chR.Kwamok = "01" : chR.Etc4 = "3"
            ichTableInsert(chR)
        Next
    End Sub

    <Fact>
    Public Sub An_inpatient_day_takes_its_stay_nursing_notes_and_vital_signs()
        Patients()
        Click(screen.cmdConv6)
        Codes()
        Stay("20110901", "20110901")
        Source("kcomdb1", "mdh_treatment", Treatment, Visit("1", "20110906"))
        Source("kcomdb1", "mdh_prescribe", "treatdate, chartno1 INT, chartno2 INT, insurangb, sequnccnt INT, maincd, unioncd, presqty, prescnt, presday, uses",
               "'20110906', 11, 900001, '1', 1, 'A119', '6411900', '1', '3', '1', ''")
        Source("kcomdb1", "rec_nurses", "treatdate, chno1 INT, chno2 INT, time, actions, signid, sign", "'20110906', 11, 900001, '09:30', '활력징후 측정', 'n119', '간호일'")
        Source("kcomdb1", "ip_vital", "chkdate, chno1 INT, chno2 INT, chkdatetime, sign, hyulb, hyula, t, p, r, weight", "'20110906', 11, 900001, '2011090614:30:00', '간호일', '120', '80', '36.5', '72', '18', '60'")
        Source("kcomdb1", "ip_hyuldang", "chkdate, chno1 INT, chno2 INT, chkdatetime, sign, sugar", "'20110906', 11, 900001, '2011090607:00:00', '간호일', '110'")
        Dates(#9/6/2011#, #9/6/2011#)
        screen.optIb.Checked = True

        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal({"1|11900001|20110906|1|*"}, Rows("SELECT jr_weibgu, jr_chart, jr_ymd, jr_chojae, jr_yewe FROM jr201109", Jinryo))
        ' An inpatient order without an exception code is marked "*".
        Assert.Equal({"1|A119|*"}, Rows("SELECT jy_dup, jy_yscode, jy_wecode FROM jy201109", Jinryo))
        Assert.Equal({"11900001|20110901|20110906|0930|간호일|활력징후 측정"}, Rows("SELECT ns_chart, ns_ibymd, ns_ymd, ns_time, ns_nurse, ns_neyong2 FROM ns"))
        Assert.Equal({"0700|||110", "1430|120|36.5|"}, Rows("SELECT vs_time, vs_hulap1, vs_cheon, vs_blood FROM vs ORDER BY vs_time"))
    End Sub

    <Fact>
    Public Sub A_range_over_two_months_converts_each_month_within_its_days()
        Source("kcomdb1", "mdh_treatment", Treatment, Visit("2", "20110829"), Visit("2", "20110830"), Visit("2", "20110905"), Visit("2", "20110906"))
        Dates(#8/30/2011#, #9/5/2011#)

        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal(100, main.barMain.Value)
        ' The months go newest first, so the label ends on the first month.
        Assert.Equal("2011년 08월 데이터변환...", main.lblInfoMain.Text)
        Assert.Equal({"20110830"}, Rows("SELECT jr_ymd FROM jr201108", Jinryo))
        Assert.Equal({"20110905"}, Rows("SELECT jr_ymd FROM jr201109", Jinryo))
    End Sub

    ' The answers of the long-term care classification (mdh_pyung), after chyymm, the chart and a_1.
    Private Shared ReadOnly PyungColumns As String =
        "a_3, a_4, a_5, a_6, a_7, a_8, a_9a, a_9b, b_1, b_2, c_1, c_2, c_3, c_4, " & Letters("c_5", 14) & ", c_6a, c_6b1, c_6b2, " &
        String.Join(", ", Enumerable.Range(1, 11).Select(Function(i) "d_" & i)) & ", d_12a, d_12b, d_12c, e_1, e_2, " & Letters("e_3", 8) & ", " &
        Letters("f_1", 21) & ", f_1v1, f_1v, f_1a1a, f_1a1b1, f_1a1b2, f_1a2a, f_1a2b1, f_1a2b2, " & Letters("f_2", 8) & ", " & Letters("g_1", 5) & ", " &
        Letters("g_2", 3) & ", g_3a, g_3b, g_4, h_1, h_21a, h_21b1, h_21b2, h_22, h_3a, h_3b, h_4a, h_4b, i_1a1, i_1b1, i_1c1, i_1d1, i_1a2, i_1b2, i_1c2, i_1d2, " &
        "i_2a, i_2b, i_3, " & Letters("i_4", 5) & ", i_4b1, i_4b2, " & Letters("i_5", 7) & ", i_5d1, i_5d2, i_5e1, i_5e2, j_1, " & Letters("k_1", 12) & ", jk_name"

    Private Shared Function Letters(prefix As String, count As Integer) As String
        Return String.Join(", ", Enumerable.Range(0, count).Select(Function(i) prefix & ChrW(AscW("a"c) + i)))
    End Function

    <Fact>
    Public Sub Patient_evaluations_go_to_ltcdrglist_and_before_201911_to_the_pneumonia_and_sepsis_lists()
        Patients()
        Click(screen.cmdConv6)
        Stay("20191001", "20191001", "20191101")
        Source("kcomdb1", "mdh_ipwon", "ip_chno1 INT, ip_chno2 INT, ip_chnoseq INT, ip_inday, ip_gubun", "11, 900001, 1, '20191001', '1'")
        ' Short columns keep the row within MariaDB's row size.
        Source("kcomdb1", "mdh_pyung", "chyymm, chartno1 INT, chartno2 INT, insurangb, a_1, " & String.Join(", ", PyungColumns.Split(","c).Select(Function(c) c.Trim() & " VARCHAR(8)")),
               "'201910', 11, 900001, '1', '김일일', '20191001', '20191001', '1', '20191003', '2', '3', '130', '85', '2', 'Y', '1', '2', '3', '4', 'Y', 'N'" &
               String.Concat(Enumerable.Repeat(", ''", PyungColumns.Split(","c).Length - 16)))
        Source("kcomdb1", "mdh_pyungjg", "chyymm, chartno1 INT, chartno2 INT, chartnoseq INT, chktype, insurangb, jindate, tp1, tp2, tp3, tp4, tp5, tp6, wdoc, wdocid",
               "'201910', 11, 900001, 1, '1', '1', '20191015', 'Y', 'N', 'Y', '', '', 'Y', '의일', 'd119'",
               "'201910', 11, 900001, 1, '2', '1', '20191016', 'N', 'Y', '', '', 'Y', '', '의일', 'd119'",
               "'201910', 11, 900001, 1, '9', '1', '20191017', 'Y', '', '', '', '', '', '의일', 'd119'",
               "'201911', 11, 900001, 1, '3', '1', '20191115', 'Y', 'N', 'Y', '', '', '', '의일', 'd119'")
        screen.optLongterm.Checked = True
        Dates(#10/1/2019#, #11/30/2019#)

        Assert.Equal({"환자평가표 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdLDRG))
        Assert.Equal(100, main.barMain.Value)
        ' 201910 from mdh_pyung; 201911 from the evaluation of kind 3, its answers joined with its day.
        Assert.Equal({"|0|20191001|김일일|1|20191003|2|3|130|85|2|Y|1|Y|N|",
                      "090|3|20191101|김일일||20191115|||0|0|0|||||Y/N/Y/20191115"},
                     Rows("SELECT ldl_version, ldl_index, ldl_startymd, ldl_suname, ldl_gubun, ldl_ymd, ldl_stay, ldl_career, ldl_bphigh, ldl_bplow, ldl_b1, ldl_b2, ldl_c1, ldl_c5_a, ldl_c5_b, ldl_linetext FROM ltcdrglist ORDER BY ldl_startymd"))
        Assert.Equal({"20191001|20191015|1|0|1|0|0|1"}, Rows("SELECT pne_startymd, pne_ymd, pne_q1, pne_q2, pne_q3, pne_q4, pne_q5, pne_q6 FROM pnelist"))
        Assert.Equal({"20191001|20191016|0|1|0|0|1"}, Rows("SELECT sep_startymd, sep_ymd, sep_q1, sep_q21, sep_q22, sep_q23, sep_q24 FROM seplist"))
    End Sub

    ' The sheet of 20191101 (mdh_pyungga): the answers of mdh_pyung and the items added since, F1 running to f_1ab.
    Private Shared ReadOnly PyunggaColumns As String =
        "a_3, a_4, a_5, a_6, a_7, a_8, a_9a, a_9b, " & Letters("a_10", 4) & ", a_11, a_12a, " & String.Join(", ", Enumerable.Range(1, 8).Select(Function(i) "a_12b" & i)) & ", a_13, " &
        Letters("a_14", 7) & ", b_1, b_2, c_1, c_2, c_3, c_4, " & Letters("c_5", 14) & ", c_6a, c_6b1, c_6b2, c_7a, c_7b1, c_7b2, c_7c, c_7d1, c_7d2, " &
        String.Join(", ", Enumerable.Range(1, 11).Select(Function(i) "d_" & i)) & ", e_1, e_2, " & Letters("e_3", 8) & ", e_3g1, e_4, " & Letters("f_1", 26) & ", f_1aa, f_1ab, " &
        "f_1a1a, f_1a1b1, f_1a1b2, f_1a2a, f_1a2b1, f_1a2b2, " & Letters("f_2", 8) & ", " & Letters("g_1", 7) & ", g_1a1, g_1a2, g_2a, g_2b1, g_2b2, g_2b3, g_2c, g_3a, g_3b, g_4, " &
        "h_1, h_21a, h_21b1, h_21b2, h_22, h_23a, h_23b1, h_23b2, h_3a, h_3b, h_4a, h_4b, i_1a1, i_1b1, i_1c1, i_1d1, i_1a2, i_1b2, i_1c2, i_1d2, i_2a, i_2b, i_3, " &
        Letters("i_4", 5) & ", " & Letters("i_5", 7) & ", i_5d1, i_5d2, i_5e1, i_5e2, j_1, j_2, j_3, j_4, " & Letters("k_1", 12) & ", k_1e1, k_1e2, k_1j1, k_1j2, k_2, jk_name"

    <Fact>
    Public Sub From_201911_the_sheet_of_mdh_pyungga_goes_to_ltcdrglist_as_version_090()
        Stay("20191101", "20191101")
        Source("kcomdb1", "mdh_pyungga", "chyymm, chartno1 INT, chartno2 INT, insurangb, a_1, " & String.Join(", ", PyunggaColumns.Split(","c).Select(Function(c) c.Trim() & " VARCHAR(8)")))
        Exec("INSERT INTO mdh_pyungga (chyymm, chartno1, chartno2, insurangb, a_1, a_3, a_4, a_5, a_6, a_9a, a_10a, c_7b1, f_1ab, k_2, jk_name) " &
             "VALUES ('201911', 11, 900001, '1', '김일일', '20191101', '20191101', '1', '20191105', '130', '2', '1.25', '1', '3', '박평가')", "kcomdb1")
        screen.optLongterm.Checked = True
        Dates(#11/1/2019#, #11/30/2019#)

        Assert.Equal({"환자평가표 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdLDRG))
        Assert.Equal({"0|090|11900001|04|20191101|김일일|1|20191105|130|2|1.25|1|3|박평가"},
                     Rows("SELECT ldl_index, ldl_version, ldl_chart, ldl_yuhyung, ldl_startymd, ldl_suname, ldl_gubun, ldl_ymd, ldl_bphigh, ldl_a10_a, ldl_c7_b1, ldl_f1_ab, ldl_k2, ldl_tester FROM ltcdrglist"))
    End Sub

    <Fact>
    Public Sub A_start_after_the_end_is_refused_before_anything_is_written()
        Source("kcomdb1", "mdh_treatment", Treatment, Visit("2", "20110905"))
        Dates(#9/30/2011#, #9/1/2011#)
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdLDRG))
        Assert.True(screen.tabConv.Enabled)
        Assert.Empty(Rows("SHOW TABLES", Jinryo))
    End Sub

    <Fact>
    Public Sub An_empty_source_is_reported_or_leaves_the_month_empty()
        Source("almighty", "cust_info", "cust_no, ctzn_no, name")
        Source("kcomdb1", "mdh_treatment", Treatment, Visit("2", "20110905"))
        Assert.Equal({"변환할 인적사항이 없습니다.!!"}, Click(screen.cmdConv6))
        Assert.Empty(Rows("SELECT wj_chart FROM wj"))
        ' A month without visits still gets its tables, and nothing in them.
        Dates(#10/1/2011#, #10/31/2011#)
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Empty(Rows("SELECT jr_chart FROM jr201110", Jinryo))
    End Sub

    <Fact>
    Public Sub A_source_database_that_cannot_be_opened_stops_the_job()
        Exec("DROP DATABASE almighty", "test")
        ' A connection that earlier tests left in the pool would still hold the database...
        SqlClient.SqlConnection.ClearAllPools()
        Assert.Equal({"Ms SQL Server 연결에 실패하였습니다.!!"}, Click(screen.cmdConv1))
        ' Nor may the failure stay in the pool for the tests after this one.
        SqlClient.SqlConnection.ClearAllPools()
        Assert.True(screen.tabConv.Enabled)
        Assert.False(TableExist(myCon, "", Target, "setup"))
    End Sub

End Class
