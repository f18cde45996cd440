' Screen 14 (frmOtherType14, 명의_보령제약): each job run from the screen as the main window opens it, on
' the SQL Server database hospital (data/screen14/hospital.sql, served by the TDS stand-in) into this
' part's own target databases (s14milavia, s14jinryo01, s14hjinryo01), where WSREC points during each test.
Public Class Screen14Db
    Implements IDisposable

    Public Const Source As String = "hospital"
    Public Const Target As String = "s14milavia"
    Public Shared ReadOnly Targets As String() = {Target, "s14jinryo01", "s14hjinryo01"}

    Public Sub New()
        Connect()
        Load(True)
    End Sub

    ''' <summary>Makes the source afresh: with its rows, or only its tables.</summary>
    Public Sub Load(withRows As Boolean)
        My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & Source, "milavia")
        My_EXECUTE(myCon, "CREATE DATABASE " & Source, "milavia")
        Dim script As String = IO.File.ReadAllText(IO.Path.Combine(AppDir, "data", "screen14", "hospital.sql"))
        For Each statement As String In script.Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim sql As String = String.Join(vbLf, statement.Split({vbLf}, StringSplitOptions.None).Where(Function(l) Not l.StartsWith("--")))
            If Trim(sql) = "" Or (Not withRows And Not sql.TrimStart().StartsWith("CREATE")) Then Continue For
            Assert.NotEqual(-1, My_EXECUTE(myCon, sql, Source))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each db As String In Targets.Concat({Source})
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "milavia")
        Next
    End Sub

End Class

Public Class Screen14Tests
    Implements IClassFixture(Of Screen14Db), IDisposable

    Private ReadOnly fixture As Screen14Db
    Private ReadOnly saved As pelnodexVarSetup.clsVarSetup.SuRec
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType14

    Public Sub New(fixture As Screen14Db)
        Me.fixture = fixture
        saved = WSREC
        WSREC.DBDir = Screen14Db.Target
        WSREC.JinryoDir = "s14jinryo"
        WSREC.MisDir = "s14hjinryo"
        For Each db As String In Screen14Db.Targets
            My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & db, "milavia")
            My_EXECUTE(myCon, "CREATE DATABASE " & db, "milavia")
        Next
        ComNameSeek()
        ' As frmOtherConversion.subFormLoad opens the screen.
        main = New frmOtherConversion()
        main.Show()
        screen = New frmOtherType14()
        OpenInMainWindow(main, screen)
        screen.dtpSymd.Value = New Date(2024, 1, 1)
        screen.dtpEymd.Value = New Date(2024, 1, 31)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Release(main)
        WSREC = saved
    End Sub

    ''' <summary>Clicks the buttons in turn; returns the texts of the message boxes the last one showed.</summary>
    Private Function Click(ParamArray buttons As Button()) As List(Of String)
        Dim shown As List(Of String) = Nothing
        For Each button As Button In buttons
            ' The treatment button sits on the second tab.
            screen.tabConv.SelectedTab = If(button Is screen.cmdJinryoConv, screen.SuperTabItem2, screen.SuperTabItem1)
            shown = Dialogs.Answer(Sub() button.PerformClick())
        Next
        Return shown
    End Function

    Private Function Rows(sql As String, Optional db As String = Screen14Db.Target) As String()
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    <Fact>
    Public Sub Hospital_information_goes_into_setup()
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv1))
        Assert.Equal("일사구의원", ServerSetupRead("00", "001"))
        Assert.Equal("홍일사", ServerSetupRead("01", "001"))
        Assert.Equal("02-149-1490", ServerSetupRead("01", "002"))
        ' optMedical (병원) is the screen's default.
        Assert.Equal("병원", ServerSetupRead("01", "013"))
    End Sub

    <Fact>
    Public Sub Doctors_go_into_doctor()
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(screen.cmdConv2))
        ' Only 직종 02; 과목 80 and above is a 한의사 of 사업자 02; a blank 입사일 is 19950101.
        Assert.Equal({"01|김일사|01|01|20200101|1|14901|", "02|박한의|02|80|19950101|3|14902|20231231"},
                     Rows("SELECT doctor_code, doctor_name, doctor_saup, doctor_kwamok, doctor_ymd, doctor_kind, doctor_meonheo, doctor_jungji FROM doctor ORDER BY doctor_code"))
        Assert.Equal(100, main.barSub.Value)
    End Sub

    <Fact>
    Public Sub Wards_go_into_bs_and_bsbase()
        Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(screen.cmdConv3))
        ' A room that is not a number follows the one before it.
        Assert.Equal({"300|0301|04|301", "300|0302|02|302", "500|0501|06|501", "500|0502|01|특실"},
                     Rows("SELECT bs_dong, bs_sil, bs_bed, bs_etc3 FROM bs ORDER BY bs_dong, bs_sil"))
        Assert.Equal({"300|3병동", "500|5병동"}, Rows("SELECT bsb_station, bsb_stationname FROM bsbase ORDER BY bsb_station"))
    End Sub

    <Fact>
    Public Sub Insurers_go_into_jh()
        Assert.Equal({"변환이 완료되었습니다.!!"}, Click(screen.cmdConv4))
        ' A 의료급여 (05) code must have 7 characters; a 지역 (07) code of two digits is kept in etc1.
        Assert.Equal({"1490001|05|일사구구청|", "14900011|04|일사구회사|", "49|07|일사구지역|49"},
                     Rows("SELECT jh_saupkiho, jh_yuhyung, jh_saupmyung, jh_etc1 FROM jh ORDER BY jh_saupkiho"))
    End Sub

    <Fact>
    Public Sub Patients_go_into_wj_and_bh()
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
        Assert.Equal({"14900001|김일사|14900001|20230501|20240105|19800101|M|8001011490001", "14900002|이일사|14900002|19950101|19950101|19500505|F|5005052490002"},
                     Rows("SELECT wj_chart, wj_suname, wj_xray, wj_fymd, wj_lymd, wj_birthday, wj_sex, " & Decryptsql("wj_jumin", "") & " FROM wj ORDER BY wj_chart"))
        ' 관계 0 is 5; with no insurance row the patient gets a 일반 (06) one.
        Assert.Equal({"14900001|04|20230501|14900011|5|149111", "14900002|06|19950101|1|1|"},
                     Rows("SELECT bh_chart, bh_yuhyung, bh_chymd, bh_saupkiho, bh_kwange, bh_jungno FROM bh ORDER BY bh_chart"))
    End Sub

    ' The stay runs from January into February: ich gets one row a month, bsh one a move; without a
    ' 진료과목 the stay takes the doctor's.
    <Fact>
    Public Sub Admissions_go_into_it_ich_and_bsh()
        Click(screen.cmdConv2, screen.cmdConv3, screen.cmdConv6)
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
        Assert.Equal({"14900002|20240103|0930|20240210|1100|2|01|300030102|이일사"},
                     Rows("SELECT it_chart, it_ibymd, it_ibtime, it_teymd, it_tetime, it_gubun, it_saup, it_bscode, it_suname FROM it"))
        Assert.Equal({"14900002|04|20240103|20240131|1|01", "14900002|04|20240201|20240210|2|01"},
                     Rows("SELECT ch_chart, ch_yuhyung, ch_startymd, ch_endymd, ch_gubun, ch_kwamok FROM ich ORDER BY ch_auto"))
        Assert.Equal({"14900002|20240103|300030102|0930", "14900002|20240120|500050101|1400"},
                     Rows("SELECT bsh_chart, bsh_ymd, bsh_bscode, bsh_time FROM bsh ORDER BY bsh_ymd"))
    End Sub

    <Fact>
    Public Sub Fees_go_into_ys_jk_and_yj()
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv9))
        ' A numeric code is padded to eight digits; 구분코드 maps to the item code.
        Assert.Equal({"00649001|0310|649001", "00649002|0410|649002", "AA157|0110|AA157", "B1490|0911|B1490"},
                     Rows("SELECT ys_code, ys_hmcode, ys_etc15 FROM ys ORDER BY ys_code"))
        ' One code's rows, by 적용일자.
        Assert.Equal({"00649001|20230101|649001490|100", "00649001|20240101|649001490|110"},
                     Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_bodanga FROM jk WHERE jk_code = '00649001' ORDER BY jk_ymd"))
        Assert.Equal({"00649001|20240101|110"}, Rows("SELECT ys_code, jk_ymd, jk_bodanga FROM yj WHERE ys_code = '00649001'"))
    End Sub

    ' The bundles' slips and their fee codes are looked up through SqlCommand parameters (sp_executesql).
    <Fact>
    Public Sub Bundles_go_into_mc_and_mce()
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(screen.cmdConv10))
        ' Slip 1 (지원코드 52) is 03; slip 5 is 35 and is added to kt.
        Assert.Equal({"GR149|03|감기묶음", "P149|35|물리묶음"}, Rows("SELECT mc_code, mc_hmcode, mc_myung FROM mc ORDER BY mc_code"))
        Assert.Equal({"GR149|1|00649001|3|3|3|식후30분", "GR149|2|00649002|1|1|1|", "P149|1|B1490|1|1|1|"},
                     Rows("SELECT mce_code, mce_dup, mce_yscode, mce_ilto, mce_chongto, mce_haesu, mce_yongbup FROM mce ORDER BY mce_code, mce_dup"))
        Assert.Equal({"1935|물리치료"}, Rows("SELECT kt_code, kt_myung FROM kt"))
        ' Codes not yet in ys are converted from tb_수가 on the way.
        Assert.Equal({"00649001", "00649002", "B1490"}, Rows("SELECT DISTINCT ys_code FROM ys ORDER BY ys_code"))
    End Sub

    <Fact>
    Public Sub Usages_go_into_br()
        Assert.Equal({"용법변환이 완료되었습니다.!!!"}, Click(screen.cmdConv11))
        Assert.Equal({"041|1일3회", "132|식후30분"}, Rows("SELECT br_code, br_myung FROM br ORDER BY br_code"))
    End Sub

    <Fact>
    Public Sub Dementia_results_go_into_dementiaresultlist()
        Click(screen.cmdConv6)
        Assert.Equal({"변환이 완료되었습니다.!!"}, Click(screen.cmdConv13))
        ' Without an MMSE date the CDR date is the day; 00000000 is no date.
        Assert.Equal({"14900001|20240105|20240705|김일사||0.5|", "14900001|20240110|20240710|김일사|24||"},
                     Rows("SELECT drl_chart, drl_symd, drl_eymd, drl_suname, drl_mmse, drl_cdr, drl_gds FROM dementiaresultlist ORDER BY drl_symd"))
    End Sub

    ' 2024-01, 양방, 외래/입원 전체: visit 1 (외래 01-05, 처방전 5) and visit 2 (입원 01-03).
    <Fact>
    Public Sub Treatments_go_into_the_month_tables()
        Click(screen.cmdConv2, screen.cmdConv3, screen.cmdConv6, screen.cmdConv9, screen.cmdConv7)
        Assert.Equal({"진료자료 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Equal(100, main.barMain.Value)
        Assert.Equal("2024년 01월 데이터변환...", main.lblInfoMain.Text)

        Const J As String = "s14jinryo01"
        Assert.Equal({"1|14900002|20240103|01|*|0930|이일사", "2|14900001|20240105|01||1020|김일사"},
                     Rows("SELECT jr_weibgu, jr_chart, jr_ymd, jr_jinchal, jr_yewe, jr_time, jr_suname FROM jr202401 ORDER BY jr_ymd", J))
        ' The main diagnosis first; the inpatient's on the admission day.
        Assert.Equal({"14900001|1|J00|", "14900001|2|R05|", "14900002|1|J189|3"},
                     Rows("SELECT js_chart, js_dup, js_skcode, js_etc1 FROM js202401 ORDER BY js_chart, js_dup", J))
        Assert.Equal({"14900001|1|MX999|심사 참고|0", "14900002|1|JX999|야간 투약|1"},
                     Rows("SELECT jc_chart, jc_dup, jc_spcode, jc_chamgo, jc_jydup FROM jc202401 ORDER BY jc_chart", J))
        ' jyConv: 진찰료 (자동산정) is left out; the outpatient's drug line is dispensed outside on
        ' prescription 5.
        Assert.Equal({"14900001|1|00649001|일사구정|03|10||3|3|3|5|990",
                      "14900001|2|B1490|혈액검사|09|11|*|1|1|1|0|2000",
                      "14900002|1|00649001|일사구정|03|10|*|3|3|1|0|330",
                      "14900002|2|B1490|혈액검사|09|11|*|1|1|1|0|2000"},
                     Rows("SELECT jy_chart, jy_dup, jy_yscode, jy_myung, jy_hcode, jy_mcode, jy_wecode, jy_ilto, jy_haesu, jy_chongto, jy_gyobu, jy_kumak FROM jy202401 ORDER BY jy_chart, jy_dup", J))
        Assert.Equal({"14900001|5|3|3"}, Rows("SELECT kb_chart, kb_gyobu, kb_gigan, kb_chongto FROM kb202401", J))
        Assert.Equal(2, Rows("SELECT jn_chart FROM jn202401", J).Length)
    End Sub

    <Fact>
    Public Sub Treatments_outside_the_dates_are_left_out()
        Click(screen.cmdConv6, screen.cmdConv9)
        screen.dtpSymd.Value = New Date(2024, 1, 4)
        screen.dtpEymd.Value = New Date(2024, 1, 10)
        Click(screen.cmdJinryoConv)
        Assert.Equal({"14900001|20240105"}, Rows("SELECT jr_chart, jr_ymd FROM jr202401", "s14jinryo01"))
    End Sub

    <Fact>
    Public Sub A_start_date_after_the_end_date_converts_nothing()
        screen.dtpSymd.Value = New Date(2024, 2, 1)
        Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(screen.cmdJinryoConv))
        Assert.Empty(Rows("SHOW TABLES", "s14jinryo01"))
    End Sub

    <Fact>
    Public Sub A_server_that_does_not_answer_converts_nothing()
        screen.txtServer.Text = "localhost,1"
        Assert.Equal({"Sql Server에 연결할 수 없습니다."}, Click(screen.cmdConv2))
        Assert.Equal({"Sql Server에 연결할 수 없습니다."}, Click(screen.cmdJinryoConv))
        Assert.Empty(Rows("SHOW TABLES"))
        Assert.True(screen.tabConv.Enabled)
    End Sub

    <Fact>
    Public Sub An_empty_source_keeps_the_target_rows()
        Click(screen.cmdConv2, screen.cmdConv3)
        Try
            fixture.Load(False)
            Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(screen.cmdConv2))
            Assert.Equal({"병실 자료가 없습니다.!!"}, Click(screen.cmdConv3))
            Assert.Equal({"진료자료 변환 작업이 완료되었습니다.!!"}, Click(screen.cmdJinryoConv))
            Assert.Equal(2, Rows("SELECT doctor_code FROM doctor").Length)
            Assert.Equal(4, Rows("SELECT bs_dong FROM bs").Length)
            Assert.Empty(Rows("SELECT jr_chart FROM jr202401", "s14jinryo01"))
        Finally
            fixture.Load(True)
        End Try
    End Sub

End Class
