' The screens' SQL Server source through the stand-in (stubs/MssqlServer, started by
' scripts/services.sh): a SqlConnection opened by clsConnection.MSSQLConnection at the server of
' SuClient.ini, read through MSSQL_SELECT; the rows come from a MariaDB database of the same name.
Imports System.Data.SqlClient

''' <summary>
''' xUnit makes a new instance for each test, so the constructor rebuilds mssqltds over myCon and
''' Dispose drops it; each test starts from the same two rows.
''' </summary>
Public Class MssqlTests
    Implements IDisposable

    Private Const Db As String = "mssqltds"

    Public Sub New()
        Connect()
        ' Inside the MariaDB literal '\\' is one backslash, so the key stored is a\b, which the
        ' later queries match.
        For Each sql As String In {"DROP DATABASE IF EXISTS " & Db, "CREATE DATABASE " & Db,
                "CREATE TABLE " & Db & ".환자 (번호 INT, 금액 DECIMAL(10,2), 비율 DOUBLE, 누계 BIGINT, 처방일시 DATETIME, 이름 VARCHAR(20), `key` VARCHAR(10))",
                "INSERT INTO " & Db & ".환자 VALUES (1, 12.50, 0.25, 9000000000, '2024-03-10 13:45:30', '홍길동', 'a\\b'), (2, -3.10, NULL, NULL, NULL, NULL, 'k2')"}
            Call New MySqlCommand(sql, myCon).ExecuteNonQuery()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Call New MySqlCommand("DROP DATABASE IF EXISTS " & Db, myCon).ExecuteNonQuery()
    End Sub

    ' As the screens connect: the server box holds COMNAME, here SuClient.ini's localhost.
    Private Function Open(database As String) As SqlConnection
        ' BasePath is set to AppDir before ComNameSeek, which fills COMNAME, the server name
        ' passed below.
        BasePath = AppDir
        ComNameSeek()
        Dim con As New SqlConnection
        ' User sa with an empty password; a database that does not exist makes this call throw
        ' SqlException.
        Call New clsConnection().MSSQLConnection(con, COMNAME, database, "sa", "")
        Return con
    End Function

    <Fact>
    Public Sub MSSQL_SELECT_fills_the_rows_types_and_NULLs_of_the_table()
        Using con As SqlConnection = Open(Db)
            Dim dt As DataTable = MSSQL_SELECT(con, " SELECT * FROM 환자 ORDER BY 번호 ", "")
            ' The column types must carry through: INT to Integer, DECIMAL to Decimal, DOUBLE to
            ' Double, BIGINT to Long, DATETIME to Date, VARCHAR to String.
            Assert.Equal({GetType(Integer), GetType(Decimal), GetType(Double), GetType(Long), GetType(Date), GetType(String), GetType(String)},
                         dt.Columns.Cast(Of DataColumn)().Select(Function(c) c.DataType).ToArray())
            Assert.Equal(2, dt.Rows.Count)
            Assert.Equal(New Object() {1, 12.5D, 0.25, 9000000000L, New Date(2024, 3, 10, 13, 45, 30), "홍길동", "a\b"}, dt.Rows(0).ItemArray)
            ' Row 2 shows that a NULL arrives as DBNull.Value whatever the column type.
            Assert.Equal(New Object() {2, -3.1D, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, "k2"}, dt.Rows(1).ItemArray)
        End Using
    End Sub

    <Fact>
    Public Sub The_TSql_that_the_screens_send_runs_on_MariaDB()
        Using con As SqlConnection = Open(Db)
            Dim top As DataTable = MSSQL_SELECT(con, " SELECT TOP 1 번호 FROM 환자 ORDER BY 번호 DESC ", "")
            Assert.Equal({2}, top.Rows.Cast(Of DataRow)().Select(Function(r) r(0)).ToArray())
            Dim byDay As DataTable = MSSQL_SELECT(con, " SELECT 번호 FROM 환자 WHERE CONVERT(VARCHAR(10), 처방일시, 23) = '2024-03-10' ", "")
            Assert.Equal({1}, byDay.Rows.Cast(Of DataRow)().Select(Function(r) r(0)).ToArray())
            ' ISNULL, LEN, CONVERT without a style, [names], db.dbo.table and db..table; a backslash stands as it is.
            Dim named As DataTable = MSSQL_SELECT(con, " SELECT ISNULL(이름, '') AS 이름, LEN(이름) AS 길이, CONVERT(VARCHAR, 번호) AS 번호 FROM mssqltds.dbo.환자 WHERE [key] = 'a\b' ", "")
            ' LEN may come back as Integer, so Integers are widened to Long before the comparison
            ' with 3L.
            Assert.Equal(New Object() {"홍길동", 3L, "1"}, named.Rows(0).ItemArray.Select(Function(v) If(TypeOf v Is Integer, CLng(v), v)).ToArray())
            Assert.Equal("", MSSQL_SELECT(con, " SELECT ISNULL(이름, '') FROM mssqltds..환자 WHERE 번호 = 2 ", "").Rows(0)(0))
        End Using
    End Sub

    <Fact>
    Public Sub A_named_database_is_selected_and_a_wrong_one_is_a_SqlException()
        Assert.Throws(Of SqlException)(Sub() Open("mssqltds_none"))
        Using con As SqlConnection = Open("test")
            ' The third argument runs the query in the named database, and con.Database stays on
            ' it afterwards; a missing name throws SqlException.
            Assert.Equal(2, MSSQL_SELECT(con, " SELECT 번호 FROM 환자 ", Db).Rows.Count)
            Assert.Equal(Db, con.Database)
            Assert.Throws(Of SqlException)(Sub() MSSQL_SELECT(con, " SELECT 1 ", "mssqltds_none"))
        End Using
    End Sub

End Class
