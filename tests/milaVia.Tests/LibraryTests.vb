' The maker's library (pelnodexModCommon.modCommon) on the rules the conversions rest on. Tables are made in
' the database lib_test, which LibraryDb creates and drops; WSREC.DBDir points there during each test.
Public Class LibraryDb
    Implements IDisposable

    Public Const Db As String = "lib_test"

    ''' <summary>
    ''' Runs once, before the first LibraryTests instance, while WSREC.DBDir still names the main
    ''' database; dropping first leaves lib_test empty even after an aborted run.
    ''' </summary>
    Public Sub New()
        Connect()
        My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & Db, WSREC.DBDir)
        My_EXECUTE(myCon, "CREATE DATABASE " & Db, WSREC.DBDir)
    End Sub

    ''' <summary>
    ''' Runs after the class's last test, from milavia, since lib_test is the database being
    ''' dropped.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        My_EXECUTE(myCon, "DROP DATABASE IF EXISTS " & Db, "milavia")
    End Sub

End Class

''' <summary>
''' Each test's instance points WSREC.DBDir at lib_test, and its Dispose puts the saved value back.
''' </summary>
Public Class LibraryTests
    Implements IClassFixture(Of LibraryDb), IDisposable

    Private ReadOnly mainDb As String

    Public Sub New(fixture As LibraryDb)
        mainDb = WSREC.DBDir
        WSREC.DBDir = LibraryDb.Db
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WSREC.DBDir = mainDb
    End Sub

    ' "12" + 가 + 나 + "ab": bytes 1-2, 3-4, 5-6, 7-8 in CP949.
    Private Const Line As String = "12가나ab"

    <Fact>
    Public Sub HMid_and_HLeft_count_CP949_bytes_and_drop_a_cut_Hangul_character()
        Assert.Equal(8, HLen(Line))
        Assert.Equal("가", HMid(Line, 3, 2))
        ' Bytes 5 to 7 hold 나 (5-6) and a (7).
        Assert.Equal("나a", HMid(Line, 5, 3))
        Assert.Equal("", HMid(Line, 4, 2))              ' both halves cut
        ' Byte 3 is half of 가, so only "12" is kept; by default spaces pad it back to the 3 bytes
        ' asked for.
        Assert.Equal("12", HLeft(Line, 3, False))
        Assert.Equal("12 ", HLeft(Line, 3))              ' padded to the field's width
        Assert.Equal("7  ", HLeft(7, 3))
        ' With False the spaces stay; by default the result is trimmed.
        Assert.Equal(" a", HMid(" a ", 1, 2, False))
        Assert.Equal("a", HMid(" a ", 1, 2))
    End Sub

    <Fact>
    Public Sub SqlStr_and_GetStr_make_text_safe_inside_quotes()
        Dim text As String = "O'Neil \ C:\x"
        My_EXECUTE(myCon, "CREATE TABLE quoting (v VARCHAR(40))", LibraryDb.Db)
        ' The escaped text must read back unchanged, and DBNull must store as "".
        My_EXECUTE(myCon, "INSERT INTO quoting VALUES ('" & SqlStr(text, 0) & "'), ('" & SqlStr(DBNull.Value) & "')", LibraryDb.Db)
        Dim dt = My_SELECT(myCon, "SELECT v FROM quoting", LibraryDb.Db)
        Assert.Equal(text, dt.Rows(0)(0))
        Assert.Equal("", dt.Rows(1)(0))
        ' The cut to 3 characters comes before escaping, giving "O\'N".
        Assert.Equal("O\'N", SqlStr(text, 3))
        Assert.Equal("it`s", GetStr("it's" & Chr(0), 0))
        Assert.Equal("ab", GetStr("abc", 2))
    End Sub

    <Fact>
    Public Sub TableExist_creates_a_missing_table_from_its_layout()
        Assert.False(TableExist(myCon, "", LibraryDb.Db, "bsh", False))
        Assert.True(TableExist(myCon, "", LibraryDb.Db, "bsh", True))
        ' The first argument names the layout when the table name differs from it, as jr202401
        ' from jinryo.
        Assert.True(TableExist(myCon, "jinryo", LibraryDb.Db, "jr202401", True))
        Dim made = My_SELECT(myCon, "SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = 'lib_test' AND TABLE_NAME IN ('bsh', 'jr202401')", LibraryDb.Db)
        Assert.Equal(2, made.Rows.Count)
        Assert.False(TableExist(myCon, "", LibraryDb.Db, "nosuchlayout", True))
    End Sub

    <Fact>
    Public Sub My_EXECUTE_returns_the_rows_affected_and_minus_one_on_error()
        My_EXECUTE(myCon, "CREATE TABLE counted (n INT)", LibraryDb.Db)
        ' The result counts affected rows: 3 inserted, then 2 updated, since only n = 2 and n = 3
        ' pass n > 1.
        Assert.Equal(3, My_EXECUTE(myCon, "INSERT INTO counted VALUES (1), (2), (3)", LibraryDb.Db))
        Assert.Equal(2, My_EXECUTE(myCon, "UPDATE counted SET n = n + 10 WHERE n > 1", LibraryDb.Db))
        Assert.Equal(-1, My_EXECUTE(myCon, "INSERT INTO no_such_table VALUES (1)", LibraryDb.Db))
    End Sub

    <Fact>
    Public Sub Resident_number_round_trip_through_MariaDB()
        My_EXECUTE(myCon, "CREATE TABLE people (p_chart VARCHAR(8), p_jumin VARCHAR(48), p_enctype VARCHAR(1) DEFAULT 'Y')", LibraryDb.Db)
        ' Encryptsql returns an SQL expression, so it is joined in without quotes.
        My_EXECUTE(myCon, "INSERT INTO people (p_chart, p_jumin, p_enctype) VALUES ('1', " & Encryptsql("8001011234567") & ", '" & WSREC.Setup237 & "')", LibraryDb.Db)

        Dim stored As String = My_SELECT(myCon, "SELECT p_jumin FROM people", LibraryDb.Db).Rows(0)(0)
        Assert.NotEqual("8001011234567", stored)
        ' Decryptsql with a name gives the column back under that name; without one it can be
        ' compared in a WHERE clause.
        Dim row = My_SELECT(myCon, "SELECT " & Decryptsql("p_jumin", "p_jumin") & ", p_enctype FROM people WHERE " & Decryptsql("p_jumin") & " = '8001011234567'", LibraryDb.Db).Rows(0)
        Assert.Equal("8001011234567", DecryptValue(Trim(row("p_jumin") & ""), Trim(row("p_enctype") & "")))
        Assert.Equal("8001011234567", DecryptValue(stored, "H"))
    End Sub

    <Fact>
    Public Sub Ages_and_sex_from_dates_and_resident_numbers()
        ' One day before the birthday gives 043 and on it 044; an empty birth date gives 000.
        Assert.Equal("043", AgeCalculate("20240229", "19800301"))
        Assert.Equal("044", AgeCalculate("20240301", "19800301"))
        Assert.Equal("000", AgeCalculate("20240301", ""))
        Assert.Equal("003", NaiGaesan("20231231", "2001013123456"))
        ' A seventh digit of 1 gives M and 4 gives F; a number too short to have one gives "".
        Assert.Equal("M", sexSeek("8001011234567"))
        Assert.Equal("F", sexSeek("0101014123456"))
        Assert.Equal("", sexSeek("800101"))
    End Sub

End Class
