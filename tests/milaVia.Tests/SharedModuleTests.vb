Imports System.Reflection

' The shared modules (modOtherConversion, modOtherStructure) as the screens call them. Rows go to the
' database lib_test (LibraryDb in LibraryTests.vb), where WSREC.DBDir points during each test.
Public Class SharedModuleTests
    Implements IClassFixture(Of LibraryDb), IDisposable

    ''' <summary>
    ''' Holds the WSREC.DBDir value from before the test, so Dispose can put it back for the tests
    ''' that follow.
    ''' </summary>
    Private ReadOnly mainDb As String

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it after, so this constructor and
    ''' Dispose bracket every test with the switch to the LibraryDb database.
    ''' </summary>
    Public Sub New(fixture As LibraryDb)
        mainDb = WSREC.DBDir
        WSREC.DBDir = LibraryDb.Db
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs whether or not the test failed, so a failing test cannot leave WSREC.DBDir pointing
        ' at the test database.
        WSREC.DBDir = mainDb
    End Sub

    <Fact>
    Public Sub setupTableInsert_writes_the_settings_that_ServerSetupRead_and_WKSREC_read()
        TableExist(myCon, "", WSREC.DBDir, "setup", True)
        setupTableInsert("01", "001", "11111111")
        ' A second insert under the same keys "01"/"001": the reads below return "12345678", so
        ' the later value is the one that is kept.
        setupTableInsert("01", "001", "12345678")
        ' A quote, a backslash and Korean text together check that the value reaches the database
        ' and comes back unchanged.
        setupTableInsert("01", "005", "O'Neil \ 의원")
        Assert.Equal("12345678", ServerSetupRead("01", "001"))
        Assert.Equal("O'Neil \ 의원", ServerSetupRead("01", "005"))
        ' WKSREC gives the same record whether it is indexed by the string "01" or the number 1.
        Assert.Equal("12345678", WKSREC("01").Yoyangno)
        Assert.Equal("12345678", WKSREC(1).Yoyangno)
        ' A key that was never written gives an empty Yoyangno.
        Assert.Equal("", WKSREC("02").Yoyangno)
    End Sub

    <Fact>
    Public Sub doctorTableInsert_writes_doctors_that_the_lookups_find_by_date()
        TableExist(myCon, "", WSREC.DBDir, "doctor", True)
        Dim docR As New modOtherStructure.doctorRecord
        docR.Initialize()
        docR.Code = "01" : docR.Ymd = "20200101" : docR.Saup = "01" : docR.Kwamok = "01" : docR.Name = "Kim"
        doctorTableInsert(docR)
        ' The same record is reused, so the second row has code "01" and becomes valid from
        ' 20230101.
        docR.Ymd = "20230101" : docR.Saup = "02" : docR.Kwamok = "23" : docR.Name = "Lee's \ 이"
        doctorTableInsert(docR)

        ' 20221231 falls before the second row's 20230101, so the first row's kwamok "01" is
        ' found.
        Assert.Equal("01", doctorKwamokSeek("01", "20221231"))
        Assert.Equal("23", doctorKwamokSeek("01", "20240101"))
        Assert.Equal("02", DoctorSaupSeek3("01", "20240101"))
        Assert.Equal("Lee's \ 이", doctorNameSeek("01", "20240101", ""))
        ' 20191231 falls before either row starts, so the lookup finds nothing and returns "".
        Assert.Equal("", doctorKwamokSeek("01", "20191231"))
    End Sub

    ' An order's name, usage and remark are free text, and may hold a quote or a backslash.
    <Theory>
    <InlineData("hjinryo", "jy209901")>
    <InlineData("jinryo", "jy209902")>
    Public Sub Order_inserts_keep_quotes_in_the_name_usage_and_remark(area As String, table As String)
        TableExist(myCon, area, WSREC.DBDir, table, True)
        Dim jyR As New pelnodexCalculateStructure.clsCalculateStructure.jyRecord
        jyR.Initialize()
        jyR.Saup = "01" : jyR.Weibgu = "2" : jyR.Chart = "00000001" : jyR.Yuhyung = "04" : jyR.Jinchal = "01" : jyR.Ymd = "20240105" : jyR.Dup = 1
        jyR.Myung = "O'Neil \ 탕" : jyR.Yongbup = "식후 '30분'" : jyR.Chamgo = "Lee's"
        ' hjinryo rows go through hjyTableInsert and jinryo rows through jyTableInsert, both into
        ' the table named by the case.
        If area = "hjinryo" Then hjyTableInsert(WSREC.DBDir, table, jyR) Else jyTableInsert(WSREC.DBDir, table, jyR)
        Dim row = My_SELECT(myCon, "SELECT jy_myung, jy_yongbup, jy_chamgo FROM " & table, WSREC.DBDir).Rows(0)
        Assert.Equal({"O'Neil \ 탕", "식후 '30분'", "Lee's"}, {CStr(row(0)), CStr(row(1)), CStr(row(2))})
    End Sub

    ' Screen 1's scanned forms: each page goes compressed into emr.emrf<form code> (emrflibtest is this test's).
    <Fact>
    Public Sub emrFormTableInsert_stores_the_compressed_page()
        Dim image As String = IO.Path.GetTempFileName()
        Try
            TableExist(myCon, "emrform", "emr", "emrflibtest", True)
            ' 5000 bytes that repeat 0 to 6 compress well and can be checked byte for byte.
            Dim data As Byte() = Enumerable.Range(0, 5000).Select(Function(i) CByte(i Mod 7)).ToArray()
            IO.File.WriteAllBytes(image, data)
            Dim emrfR As New modOtherStructure.emrFormRecord
            emrfR.Initialize()
            emrfR.ecfAuto = 1 : emrfR.Dup = 1 : emrfR.Saup = "01" : emrfR.Chart = "00000001" : emrfR.Ymd = "20240105" : emrfR.Status = "0"
            ' The test decompresses the stored value with GZipStream, so CompressByte must give
            ' GZip data of the file's bytes.
            emrfR.imgBuffer = CompressByte(image)
            emrFormTableInsert("emrflibtest", emrfR)

            Dim stored As Byte() = My_SELECT(myCon, "SELECT emrf_image FROM emrflibtest", "emr").Rows(0)(0)
            Using unzip As New IO.Compression.GZipStream(New IO.MemoryStream(stored), IO.Compression.CompressionMode.Decompress), back As New IO.MemoryStream()
                unzip.CopyTo(back)
                Assert.Equal(data, back.ToArray())
            End Using
        Finally
            IO.File.Delete(image)
            ' Runs in Finally, so the emr database is left without the test's table even when an
            ' assertion fails.
            My_EXECUTE(myCon, "DROP TABLE IF EXISTS emrflibtest", "emr")
        End Try
    End Sub

    <Fact>
    Public Sub Ward_code_follows_the_admission_and_its_moves()
        For Each table In {"it", "itlog", "bsh", "bshlog"}
            TableExist(myCon, "", WSREC.DBDir, table, True)
        Next
        Dim itR As New pelnodexCalculateStructure.clsCalculateStructure.itRecord
        itR.Initialize()
        itR.Chart = "00000007" : itR.Ibymd = "20240101" : itR.Saup = "01" : itR.bsCode = "101" : itR.Jumin = "8001011234567"
        itTableInsert(itR)
        Dim bshR As New pelnodexCalculateStructure.clsCalculateStructure.bshRecord
        bshR.Initialize()
        bshR.itAuto = itR.Auto : bshR.Chart = itR.Chart : bshR.Ibymd = itR.Ibymd : bshR.Ymd = "20240110" : bshR.bsCode = "205"
        bshTableInsert(bshR)

        Assert.True(itR.Auto > 0)
        ' 20240105 falls before the move on 20240110, so the admission's ward "101" applies;
        ' 20240115 falls after it, so the move's "205" applies.
        Assert.Equal("101", bsCodeSeek(myCon, "00000007", "20240101", "20240105", ""))
        Assert.Equal("205", bsCodeSeek(myCon, "00000007", "20240101", "20240115", ""))
    End Sub

    ' The copies built of the module's twice-written helpers take DBNull and Nothing.
    <Theory>
    <InlineData("SqlText")>
    <InlineData("SqlStr")>
    Public Sub Quoting_helpers_escape_quotes_and_backslashes_and_take_DBNull(name As String)
        ' The helpers are Private Shared, so the test reaches them through reflection.
        Dim helper As MethodInfo = GetType(modOtherConversion).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static)
        ' A quote becomes \' and a backslash becomes \\, the escaping that MySQL and MariaDB
        ' string literals use.
        Assert.Equal("O\'Neil \\ x", helper.Invoke(Nothing, {"O'Neil \ x"}))
        Assert.Equal("", helper.Invoke(Nothing, {DBNull.Value}))
        Assert.Equal("", helper.Invoke(Nothing, {Nothing}))
    End Sub

    ' New chart numbers start at the limit, or follow the highest chart at or above it.
    <Fact>
    Public Sub maxChartSeek_starts_at_the_limit_then_follows_the_highest_chart()
        TableExist(myCon, "", WSREC.DBDir, "wj", True)
        ' Chart 00000005 lies below the limit 00002000, so it is ignored and the limit itself is
        ' returned.
        My_EXECUTE(myCon, "INSERT INTO wj (wj_chart) VALUES ('00000005')", WSREC.DBDir)
        Assert.Equal("00002000", maxChartSeek("00002000"))
        My_EXECUTE(myCon, "INSERT INTO wj (wj_chart) VALUES ('00002003')", WSREC.DBDir)
        ' 00002003 is at or above the limit, so the next chart is one more, padded to eight
        ' digits: 00002004.
        Assert.Equal("00002004", maxChartSeek("00002000"))
    End Sub

    ' The conversion loops walk month by month; each month ends on Ym & NalsuGaesan2(year, month).
    <Fact>
    Public Sub Month_ends_across_a_year_end()
        ' NalsuGaesan2 gives the month's last day, so "202402" becomes "20240229" because 2024 is
        ' a leap year, and "202312" becomes "20231231" across the year end.
        Dim ends = {"202311", "202312", "202401", "202402"}.Select(Function(Ym) Ym & NalsuGaesan2(Val(Left(Ym, 4)), Val(Mid(Ym, 5, 2))))
        Assert.Equal({"20231130", "20231231", "20240131", "20240229"}, ends)
        ' myVal turns "202312" into the number 202312, and the format fills its six zeros from
        ' that number, which gives "2023년 12월".
        Assert.Equal("2023년 12월", Format(myVal("202312"), "0000년 00월"))
    End Sub

End Class
