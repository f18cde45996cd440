' pelnodexCalculate.dll: each reader, loaded from the program's folder by DllReflection and called
' late-bound as the screens do, fills its record from a row of the table that clsConnection's own
' create routine makes. Tables named *calc* belong to these tests; in the shared it, ich, ys, jk,
' hys and hjk tables they touch only rows with chart / code CALC*.
Public Class CalculateTests

    ''' <summary>
    ''' Every test starts here, so Connect() has run before Create and Exec use myCon and WSREC; the
    ''' object comes back as Object, so the reader calls on it below are late-bound.
    ''' </summary>
    Private Function Calc() As Object
        Connect()
        Return DllReflection("pelnodexCalculate.dll", "clsCalculate")
    End Function

    ''' <summary>
    ''' Area comes first here but goes last to TableCreate; the table is made in WSREC.DBDir, the
    ''' database Exec switches to.
    ''' </summary>
    Private Sub Create(area As String, table As String)
        Call New clsConnection().TableCreate(WSREC, myCon, WSREC.DBDir, table, area)
    End Sub

    ''' <summary>Runs sql on the main database with values bound to @p0, @p1, ...</summary>
    Private Function Exec(sql As String, ParamArray values() As Object) As DataTable
        ' The shared connection may have been left on another database, so it is moved back to
        ' WSREC.DBDir before each statement; without this the tables TableCreate made and the rows
        ' written here could be in different databases.
        If myCon.Database <> WSREC.DBDir Then myCon.ChangeDatabase(WSREC.DBDir)
        Dim dt As New DataTable
        Using cmd As New MySqlCommand(sql, myCon)
            For i As Integer = 0 To values.Length - 1
                ' Placeholders are numbered by position: the first extra argument binds @p0, as
                ' the it/ich join below does with its chart.
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            ' One DataAdapter serves both reads and writes: an INSERT, DELETE or DROP just leaves
            ' the returned table empty.
            Call New MySqlDataAdapter(cmd).Fill(dt)
        End Using
        Return dt
    End Function

    <Fact>
    Public Sub jrReadFromDr_reads_a_visit_and_prefers_the_decrypted_jumin()
        Dim cal = Calc()
        ' The jinryo area picks the layout by the name's prefix, so jrcalc gets the jr visit
        ' columns while its own name keeps it apart from the shared month tables; it is dropped in
        ' Finally.
        Create("jinryo", "jrcalc")
        Try
            Exec("INSERT INTO jrcalc (jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_jinchal, jr_dd, jr_ymd, jr_jumin, jr_bon, jr_age, jr_techongto, jr_bohungubun) " &
                 "VALUES ('01', '2', 'C0001', '04', '01', '00', '20240105', 'stored', 1500, 42, 3, 'B1')")
            Dim jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord = cal.jrReadFromDr(Exec("SELECT * FROM jrcalc").Rows(0))
            Assert.Equal("C0001", jrR.Chart)
            Assert.Equal("20240105", jrR.Ymd)
            Assert.Equal("04", jrR.Yuhyung)
            Assert.Equal(1500, jrR.Bon)
            Assert.Equal("42", jrR.Age)
            Assert.Equal(3, jrR.teChongto)
            Assert.Equal("B1", jrR.bohunGubun)
            ' jr_auto is not in the INSERT, so a positive Auto shows the reader took the key the
            ' table generated.
            Assert.True(jrR.Auto > 0)
            Assert.Equal("stored", jrR.Jumin)
            ' With an extra jrjumin column in the row, the reader is expected to take it over
            ' jr_jumin ("stored"); the test name calls this one the decrypted number.
            jrR = cal.jrReadFromDr(Exec("SELECT *, '8001011234567' AS jrjumin FROM jrcalc").Rows(0))
            Assert.Equal("8001011234567", jrR.Jumin)
        Finally
            Exec("DROP TABLE jrcalc")
        End Try
    End Sub

    <Fact>
    Public Sub jcReadFromRs_reads_a_contrast_row()
        Dim cal = Calc()
        Create("jinryo", "jccalc")
        Try
            Exec("INSERT INTO jccalc (jc_jrauto, jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_dd, jc_ymd, jc_dup, jc_chgubun, jc_spcode, jc_jydup, jc_chamgo, jc_username) " &
                 "VALUES (7, '01', '2', 'C0001', '04', '01', '00', '20240105', 2, '1', 'SP01', 5, 'note', 'kim')")
            Dim jcR As pelnodexCalculateStructure.clsCalculateStructure.jcRecord = cal.jcReadFromRs(Exec("SELECT * FROM jccalc").Rows(0))
            ' jc_jrauto was inserted as 7, so jrAuto checks the link back to the visit, not the
            ' row's own key.
            Assert.Equal(7, jcR.jrAuto)
            Assert.Equal(2, jcR.Dup)
            Assert.Equal("1", jcR.chGubun)
            Assert.Equal("SP01", jcR.spCode)
            Assert.Equal(5, jcR.jyDup)
            Assert.Equal("note", jcR.Chamgo)
            Assert.Equal("kim", jcR.Username)
        Finally
            Exec("DROP TABLE jccalc")
        End Try
    End Sub

    <Fact>
    Public Sub jyReadFromRs_reads_an_order_row()
        Dim cal = Calc()
        Create("jinryo", "jycalc")
        Try
            Exec("INSERT INTO jycalc (jy_jrauto, jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_dd, jy_ymd, jy_dup, jy_mcauto, jy_yscode, jy_myung, jy_gu, jy_hcode, jy_mcode, jy_danga, jy_ilto, jy_haesu, jy_chongto, jy_milto, jy_gumymd, jy_etc20) " &
                 "VALUES (7, '01', '2', 'C0001', '04', '01', '00', '20240105', 3, 11, 'AA100', 'drug', '1', '03', '16', 120.5, 1.5, 3, 5, 9, '20240106', 'e20')")
            Dim jyR As pelnodexCalculateStructure.clsCalculateStructure.jyRecord = cal.jyReadFromRs(Exec("SELECT * FROM jycalc").Rows(0))
            Assert.Equal(3, jyR.Dup)
            Assert.Equal(11, jyR.mcAuto)
            Assert.Equal("AA100", jyR.ysCode)
            Assert.Equal("drug", jyR.Myung)
            Assert.Equal("03", jyR.hCode)
            Assert.Equal("16", jyR.mCode)
            ' Danga and Ilto carry fractions (120.5, 1.5), so the reader has to keep them as
            ' non-integer numbers.
            Assert.Equal(120.5, jyR.Danga)
            Assert.Equal(1.5, jyR.Ilto)
            Assert.Equal(5, jyR.Chongto)
            Assert.Equal(9, jyR.mIlto)
            ' Gumsaymd is filled from jy_gumymd; the field and column names differ.
            Assert.Equal("20240106", jyR.Gumsaymd)
            Assert.Equal("e20", jyR.Etc20)
        Finally
            Exec("DROP TABLE jycalc")
        End Try
    End Sub

    <Fact>
    Public Sub jyReadFromRsH_reads_the_hanbang_columns_too()
        Dim cal = Calc()
        ' Under the hjinryo area a jy name gets the hanbang layout with jy_basis, which the jinryo
        ' jy tables lack (see the routing cases in ConnectionTests).
        Create("hjinryo", "jycalch")
        Try
            Exec("INSERT INTO jycalch (jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_dd, jy_ymd, jy_dup, jy_yscode, jy_basis, jy_secode, jy_chim, jy_hyul1, jy_hyul3) " &
                 "VALUES ('01', '2', 'C0001', '04', '01', '00', '20240105', 1, 'H100', 'B', 'SE01', '1', 'LI4', 'ST36')")
            ' jyReadFromRsH, not jyReadFromRs, is the reader expected to fill Basis, seCode, Chim
            ' and the Hyul fields.
            Dim jyR As pelnodexCalculateStructure.clsCalculateStructure.jyRecord = cal.jyReadFromRsH(Exec("SELECT * FROM jycalch").Rows(0))
            Assert.Equal("H100", jyR.ysCode)
            Assert.Equal("B", jyR.Basis)
            Assert.Equal("SE01", jyR.seCode)
            Assert.Equal("1", jyR.Chim)
            Assert.Equal("LI4", jyR.Hyul1)
            Assert.Equal("ST36", jyR.Hyul3)
        Finally
            Exec("DROP TABLE jycalch")
        End Try
    End Sub

    <Fact>
    Public Sub jsReadFromRs_reads_a_claim_detail_row()
        Dim cal = Calc()
        Create("jinryo", "jscalc")
        Try
            Exec("INSERT INTO jscalc (js_jrauto, js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_dd, js_ymd, js_dup, js_skcode, js_kwamok, js_sanghae, js_specialcode, js_result, js_dockind, js_docmeonheo) " &
                 "VALUES (7, '01', '2', 'C0001', '04', '01', '00', '20240105', 4, 'SK0001', '12', '1', 'V001', '2', '1', 'M123')")
            Dim jsR As pelnodexCalculateStructure.clsCalculateStructure.jsRecord = cal.jsReadFromRs(Exec("SELECT * FROM jscalc").Rows(0))
            Assert.Equal(4, jsR.Dup)
            Assert.Equal("SK0001", jsR.skCode)
            Assert.Equal("12", jsR.Kwamok)
            Assert.Equal("V001", jsR.SpecialCode)
            Assert.Equal("2", jsR.Result)
            Assert.Equal("M123", jsR.docMeonheo)
        Finally
            Exec("DROP TABLE jscalc")
        End Try
    End Sub

    <Fact>
    Public Sub itReadFromRs_and_ichReadFromRs_read_one_joined_admission_row()
        Dim cal = Calc()
        ' it and ich are shared tables (a blank area routes by the whole name), so they are never
        ' dropped; the test writes and later deletes only chart CALC0001.
        Create("", "it")
        Create("", "ich")
        Try
            Exec("INSERT INTO it (it_chart, it_ibymd, it_saup, it_fymd, it_suname, it_jumin, it_teymd, it_sangkumak, it_guardianname, it_etc19) " &
                 "VALUES ('CALC0001', '20240101', '01', '20240101', 'Hong', 'stored', '20240110', 12.5, 'Kim', '4')")
            Exec("INSERT INTO ich (ch_itauto, ch_chart, ch_ibymd, ch_saup, ch_yuhyung, ch_startymd, ch_endymd, ch_kwamok, ch_toyakilsu, ch_bonkumak) " &
                 "SELECT it_auto, it_chart, it_ibymd, it_saup, '05', '20240101', '20240110', '01', 9, 3000 FROM it WHERE it_chart = 'CALC0001'")
            ' Both readers get this one joined row; the extra itjumin column is expected to win
            ' over it_jumin ("stored").
            Dim row As DataRow = Exec("SELECT *, '8001011234567' AS itjumin FROM it, ich WHERE it_auto = ch_itauto AND it_chart = @p0", "CALC0001").Rows(0)
            Dim itR As pelnodexCalculateStructure.clsCalculateStructure.itRecord = cal.itReadFromRs(row)
            Dim ichR As pelnodexCalculateStructure.clsCalculateStructure.ichRecord = cal.ichReadFromRs(row)
            Assert.Equal("CALC0001", itR.Chart)
            Assert.Equal("Hong", itR.Suname)
            Assert.Equal("8001011234567", itR.Jumin)
            Assert.Equal("20240110", itR.Teymd)
            Assert.Equal(12.5, itR.sangKumak)
            Assert.Equal("Kim", itR.GuardianName)
            Assert.Equal(4, itR.Etc19)
            ' itR.Auto is the generated it_auto and ichR.itAuto must equal it, so each reader has
            ' to pick its own column out of the shared row.
            Assert.Equal(itR.Auto, ichR.itAuto)
            Assert.Equal("05", ichR.Yuhyung)
            Assert.Equal("20240101", ichR.Startymd)
            Assert.Equal(9, ichR.ToyakIlsu)
            Assert.Equal(3000, ichR.bonKumak)
        Finally
            ' Only the CALC0001 rows go; ich is cleared before it, the reverse of the insert
            ' order.
            Exec("DELETE FROM ich WHERE ch_chart = 'CALC0001'")
            Exec("DELETE FROM it WHERE it_chart = 'CALC0001'")
        End Try
    End Sub

    ''' <summary>Writes code CALC01 into ysTable / jkTable with two price rows, 2023 and 2024.</summary>
    Private Sub WriteCode(ysTable As String, jkTable As String, hmCode As String)
        ' These tables are shared; TableCreate on an existing table keeps its rows (as the hsuga
        ' case in ConnectionTests shows), so only the CALC01 rows below are new.
        Create("", ysTable)
        Create("", jkTable)
        ' The reader splits ys_hmcode into hCode and mCode: "0316" gives "03" and "16", "1410"
        ' gives "14" and "10".
        Exec("INSERT INTO " & ysTable & " (ys_code, ys_hmcode, ys_yakgu, ys_sutakgu, ys_yewe) VALUES ('CALC01', @p0, '3', '01', '52')", hmCode)
        ' Two price rows: 20230101 with classes 1/1/1 and 20240101 with 3/4/5 in jk_bogu, jk_jbgu
        ' and jk_sjgu; the tests read each class back through Gu.
        Exec("INSERT INTO " & jkTable & " (jk_code, jk_ymd, jk_kormyung, jk_bogu, jk_jbgu, jk_sjgu) VALUES " &
             "('CALC01', '20230101', 'old name', '1', '1', '1'), ('CALC01', '20240101', 'new name', '3', '4', '5')")
    End Sub

    Private Sub DeleteCode(ysTable As String, jkTable As String)
        ' The jk price rows go first, then the ys row they belong to.
        Exec("DELETE FROM " & jkTable & " WHERE jk_code = 'CALC01'")
        Exec("DELETE FROM " & ysTable & " WHERE ys_code = 'CALC01'")
    End Sub

    <Fact>
    Public Sub ysReadFromCode_reads_the_code_with_its_price_row_in_force()
        Dim cal = Calc()
        Try
            WriteCode("ys", "jk", "0316")
            ' 20240301 is on or after 20240101, so the 2024 row is in force: "new name" and, for
            ' type 04, Gu "3" from jk_bogu.
            Dim wysR As pelnodexCalculateStructure.clsCalculateStructure.wysRecord = cal.ysReadFromCode("CALC01", "20240301", "04", "")
            Assert.Equal("03", wysR.hCode)
            Assert.Equal("16", wysR.mCode)
            Assert.Equal("3", wysR.Yakgu)
            Assert.Equal("01", wysR.Sutakgu)
            Assert.Equal("52", wysR.Yewe)
            Assert.Equal("new name", wysR.korMyung)
            Assert.Equal("3", wysR.Gu)
            ' 20231231 falls before the 2024 row, so the 2023 row answers with "old name".
            Assert.Equal("old name", cal.ysReadFromCode("CALC01", "20231231", "04", "").korMyung)
        Finally
            DeleteCode("ys", "jk")
        End Try
    End Sub

    <Fact>
    Public Sub ysReadFromCode_takes_the_pay_class_of_the_insurance_type()
        Dim cal = Calc()
        Try
            WriteCode("ys", "jk", "0316")
            ' Same date, same 2024 row; type 07 takes jk_jbgu ("4") and type 08 jk_sjgu ("5") in
            ' place of jk_bogu.
            Assert.Equal("4", cal.ysReadFromCode("CALC01", "20240301", "07", "").Gu)
            Assert.Equal("5", cal.ysReadFromCode("CALC01", "20240301", "08", "").Gu)
        Finally
            DeleteCode("ys", "jk")
        End Try
    End Sub

    <Fact>
    Public Sub ysReadFromCode_gives_an_empty_record_for_a_code_without_a_price_row_yet()
        Dim cal = Calc()
        Try
            WriteCode("ys", "jk", "0316")
            ' 20221231 predates both price rows and CALC99 has no ys row at all; either way the
            ' record comes back with an empty hCode instead of an exception.
            Assert.Equal("", cal.ysReadFromCode("CALC01", "20221231", "04", "").hCode)
            Assert.Equal("", cal.ysReadFromCode("CALC99", "20240301", "04", "").hCode)
        Finally
            DeleteCode("ys", "jk")
        End Try
    End Sub

    <Fact>
    Public Sub ysReadFromCodeH_reads_the_hanbang_tables()
        Dim cal = Calc()
        Try
            WriteCode("hys", "hjk", "1410")
            ' The ys CALC01 row was deleted by the previous test's Finally, so "14" and "10" can
            ' only come from the hys row.
            Dim wysR As pelnodexCalculateStructure.clsCalculateStructure.wysRecord = cal.ysReadFromCodeH("CALC01", "20240301", "04", "")
            Assert.Equal("14", wysR.hCode)
            Assert.Equal("10", wysR.mCode)
            Assert.Equal("new name", wysR.korMyung)
        Finally
            DeleteCode("hys", "hjk")
        End Try
    End Sub

End Class
