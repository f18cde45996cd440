' Opens MySQL connections from a server name, a port read from a client INI file and fixed
' credentials, and offers helpers for schema checks and string cleanup. Connection and Connect
' read the port through ClientSetupRead from SuClient.ini under an application folder. When the
' server is neither "localhost" nor numeric, they resolve it to its first IPv4 address, build a
' key=value connection string and open the shared Con field. Con is the only state kept between
' calls. TableSchema_SetDataTable builds a table of field, type and index names that FieldExist,
' IndexExist and FieldTypeExist filter by column name, while the ODBC variants query GetSchema
' directly.
Imports MySql.Data.MySqlClient
Imports System.Text
Imports System.Net ' IPAddress를 사용하기 위함.
Imports System.Net.Sockets ' AddressFamily.InterNetwork을 사용하기 위함.

<System.Runtime.InteropServices.ProgId("clsConnection_NET.clsConnection")>
Partial Public Class clsConnection
    ''' <summary>
    ''' Connection and Connect set its connection string and open it, and callers use it directly
    ''' because it is public. A failed connector-3 Connection swaps in a new object, while Connect
    ''' leaves it as it is.
    ''' </summary>
    Public Con As MySqlConnection = New MySqlConnection ' MySqlConnection으로 바꿈
    'MySQL 클래스

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function GetModuleFileName% Lib "kernel32" Alias "GetModuleFileNameA" (ByVal hModule%, ByVal lpFileName$, ByVal nSize%)

    ''' <summary>
    ''' Gets the running module's full path through GetModuleFileName with a 260-character buffer,
    ''' cuts it at the first null and uses Dir to get the bare file name. Stripping that name leaves
    ''' the folder with its trailing backslash, so "C:\App\client.exe" minus "client.exe" (10
    ''' characters) gives "C:\App\". If the API returns 0, or the file name starts with "VB" in any
    ''' case, oldPath comes back unchanged.
    ''' </summary>
    Private Function loadPathSeek(ByRef oldPath As String) As String
        On Error Resume Next

        Dim temp As String
        Dim lLen As Long
        Dim AppPath As String
        Dim TestPath As String

        temp = Space$(260)
        lLen = GetModuleFileName(0, temp, Len(temp))
        If lLen Then
            AppPath = Left$(temp, InStr(temp, Chr(0)) - 1)
            TestPath = Dir(AppPath)
            If Left(UCase(TestPath), 2) = "VB" Then
                loadPathSeek = oldPath
            Else
                loadPathSeek = Left$(AppPath, Len(AppPath) - Len(TestPath))
            End If

        Else
            loadPathSeek = oldPath
        End If

        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Resolves the name through DNS, keeps only IPv4 addresses and returns the first as text.
    ''' GetHostEntry throws for a name it cannot resolve, and a host with only IPv6 addresses leaves
    ''' an empty list, so the index raises an error. Inside Connection, either error goes to ErrTrap
    ''' and the result is False.
    ''' </summary>
    Public Function ComputerIPSeek(ByRef eComputer As String) As String
        Dim entry As IPHostEntry = Dns.GetHostEntry(eComputer)
        If Not IsNothing(entry) Then
            entry.AddressList = Array.FindAll(entry.AddressList, Function(a) a.AddressFamily = AddressFamily.InterNetwork)
        End If

        Return entry.AddressList(0).ToString()

    End Function

    ''' <summary>
    ''' Dispatches on the trimmed Connector. "1" and "2" return True without touching Con, "3" and
    ''' "4" open Con against MySQL, and any other value returns False. UserDir, Port, dbID and
    ''' dbPass are ByRef, so the resolved address, port and credentials are written back into the
    ''' caller's variables.
    ''' </summary>
    Public Function Connection(ByRef Connector As String, ByRef UserDir As String, _
          ByRef DbDir As String, Optional ByRef DataDir As String = "", _
          Optional ByRef DBName As String = "", Optional ByRef tMode As Integer = Nothing, _
          Optional ByRef Port As String = "", _
          Optional ByRef dbID As String = "", Optional ByRef dbPass As String = "", Optional ByRef tappPath As String = "") As Boolean

        Dim tResult As Boolean

        Dim mido As String = ""
        Dim mid As String = ""
        Dim mPass As String = ""

        Dim appPath As String
        appPath = tappPath
        On Error GoTo ErrTrap

        Select Case Trim(Connector)
            Case "1" 'MS-SQL
                tResult = True
            Case "2" ' Access2007, MS-Access에서 Access2007로 변경.
                tResult = True

            Case "3" 'MySQL
                ' With no folder given, the INI file is looked for beside the executable.
                If Trim(appPath) = "" Then appPath = Application.StartupPath

                ' The port is stored as key "106" in section "0002". When the file or key is
                ' missing, ClientSetupRead returns " ", which is not numeric, so Port becomes
                ' "3306".
                Port = ClientSetupRead(appPath, "0002", "106")
                If Not (IsNumeric(Port)) Then Port = 3306

                If (Trim(dbID) = "") Then dbID = "root"

                dbID = "csuser"
                dbPass = "<DB_PASSWORD>"

                If UCase(UserDir) <> "LOCALHOST" And Not (IsNumeric(Replace(UserDir, ".", ""))) Then
                    UserDir = DoGetHostAddresses(UserDir)
                End If

                mido = "SERVER=" & UserDir & ";"
                mido = mido & "PORT=" & Port & ";" ' 3306은 디폴트 포트임.
                mido = mido & "UID=" & dbID & ";"
                mido = mido & "PWD=" & dbPass & ";"
                ' Connector 3 selects the database by its lower-cased name, unlike connector 4,
                ' whose string names no database.
                mido = mido & "DATABASE=" & LCase(DbDir) & ";"

                Con.ConnectionString = mido
                Con.Open()
                tResult = True

            Case "4" 'MySQL.Data

                If Trim(appPath) = "" Then appPath = Application.StartupPath


                Port = ClientSetupRead(appPath, "0002", "106")
                ' The fallback port for this connector is 3106, not 3306.
                If Not (IsNumeric(Port)) Then Port = 3106 ' 일단 그냥 이렇게 해놓음.

                If (Trim(dbID) = "") Then dbID = "root"
                dbID = "csuser"
                dbPass = "<DB_PASSWORD>"

                If UCase(UserDir) <> "LOCALHOST" And Not (IsNumeric(Replace(UserDir, ".", ""))) Then
                    UserDir = ComputerIPSeek(UserDir)
                End If

                mido = "SERVER=" & UserDir & ";"
                mido = mido & "PORT=" & Port & ";" ' 3106은 디폴트 포트임.
                mido = mido & "UID=" & dbID & ";"
                mido = mido & "PWD=" & dbPass & ";"
                ' This MySql.Data option lets the SQL text use @name session variables without the
                ' driver reading them as command parameters.
                mido = mido & "ALLOW USER VARIABLES=TRUE;"


                Con.ConnectionString = mido
                Con.Open()
                tResult = True
            Case Else
                tResult = False
        End Select
        Connection = tResult
        Exit Function

ErrTrap:
        ' Any error returns False instead of raising. Only connector 3 replaces Con with a new,
        ' closed connection, so a later call can open it; for connector 4 the failed Con object is kept.
        tResult = False

        Select Case Connector
            Case "1"
            Case "2"
            Case "3"
                Con = New MySqlConnection
            Case Else

        End Select
        Connection = tResult
    End Function

    ''' <summary>
    ''' Performs the same lookup as ComputerIPSeek, but takes the name ByVal, so the caller's string
    ''' is not changed by the call itself. Connector 3 uses this method and connector 4 uses
    ''' ComputerIPSeek.
    ''' </summary>
    Public Function DoGetHostAddresses(ByVal hostName As String) As String
        Dim entry As IPHostEntry = Dns.GetHostEntry(hostName)
        If Not IsNothing(entry) Then
            entry.AddressList = Array.FindAll(entry.AddressList, Function(a) a.AddressFamily = AddressFamily.InterNetwork)
        End If

        Return entry.AddressList(0).ToString()
    End Function


    Public Function ClientSetupRead(ByRef appPath As String, ByRef Section As String, ByRef ID As String) As String
        Dim retLong As Integer
        Dim retVal As New StringBuilder(80)
        Dim IniHeader As String

        IniHeader = appPath + "\SuClient.ini"
        ' Reads SuClient.ini in appPath. The result is at most 79 characters, and a missing key
        ' gives the default " ".
        ' A managed read of the same file: section and key compare without case, the value is trimmed.
        Dim inSection As Boolean = False
        ' Seeding the builder with " " makes a missing file, section or key all return a single
        ' space.
        retVal.Append(" ")
        If IO.File.Exists(IniHeader) Then
            For Each line As String In IO.File.ReadAllLines(IniHeader)
                line = Trim(line)
                If line.StartsWith("[") Then
                    ' Every header line resets inSection, so a key is matched only under the most
                    ' recent header that equals the section name.
                    inSection = (StrComp(line, "[" & Section & "]", CompareMethod.Text) = 0)
                ElseIf inSection AndAlso InStr(line, "=") > 0 AndAlso StrComp(Trim(Left(line, InStr(line, "=") - 1)), ID, CompareMethod.Text) = 0 Then
                    retVal = New StringBuilder(Left(Trim(Mid(line, InStr(line, "=") + 1)), 79))
                    Exit For
                End If
            Next
        End If

        ClientSetupRead = retVal.ToString()

    End Function

    ''' <summary>
    ''' When StrSize is 0 the caller's own variable is set to the string length, because it is
    ''' ByRef. StrSize must not exceed Len(Myung): past the end Mid yields an empty string and Asc
    ''' raises an ArgumentException. For example, "a'b" gives "a`b", and an empty string with size 0
    ''' skips the loop and gives "".
    ''' </summary>
    Public Function GetStr(ByRef Myung As String, Optional ByRef StrSize As Short = 0) As String
        ' 이 함수는 주어진 Myung에서 StrSize의 길이만큼의 문자열을 되돌려준다
        ' 만일 StrSize 가 0이거나 생략되었다면 문자열의 길이만큼 되돌려 준다
        ' 만일 문자열 안에 NULL 값이나 작은 따옴표 값이 있다면 아래와 같이 변환
        ' NULL 값 - 빈문자열
        ' 작은 따옴표 - `문자로 변환
        Dim Count As Short
        Dim No As Short
        Dim Data(1) As String ' 배열을 선언하고

        If StrSize = 0 Then
            StrSize = Len(Myung) ' StrSize 가 0 이면 Myung의 길이만큼 한다
        End If

        ' Slot 0 is never filled, because the loop indexes characters from 1.
        ReDim Data(StrSize) ' 배열을 재선언한다
        Dim Buf As String = ""
        For Count = 1 To StrSize ' 문자열의 길이만큼 Loop 돈다
            Data(Count) = Mid(Myung, Count, 1)
            No = Asc(Data(Count))
            If No = 0 Then
                Data(Count) = ""
            ElseIf Data(Count) = "'" Then
                Data(Count) = "`"
            End If
            Buf = Buf & Data(Count)
        Next Count
        GetStr = Buf
        Exit Function
    End Function

    ''' <summary>
    ''' Only connector "3" does anything: it finds the executable's folder through loadPathSeek,
    ''' reads the port and opens Con with USER ID/PASSWORD keys and no database. Connector is
    ''' compared untrimmed here. Errors are absorbed without a result, so callers can only learn the
    ''' outcome from Con's state.
    ''' </summary>
    Public Sub Connect(ByRef Connector As String, ByRef UserDir As String, _
          ByRef DbDir As String, Optional ByRef DataDir As String = "", _
          Optional ByRef DBName As String = "", Optional ByRef tMode As Short = Nothing)

        Dim Port As String = ""
        Dim mido As String = ""
        Dim mid As String = ""
        Dim mPass As String = ""

        Dim appPath As String = ""

        On Error GoTo ErrTrap

        Select Case Connector

            Case "3"  ' open the connection.
                appPath = loadPathSeek(My.Application.Info.DirectoryPath + "\")

                Port = ClientSetupRead(appPath, "0002", "106")
                If Not (IsNumeric(Port)) Then Port = 3306

                If (Trim(mid) = "") Then mid = "root"
                mid = "csuser"
                mPass = "<DB_PASSWORD>"


                ' Defines the connection string, with userid and password.
                mido = "SERVER=" & UserDir & ";" & _
                            "USER ID=" & mid & ";" & _
                            "PASSWORD=" & mPass & ";" & _
                            "PORT=" & Port & ";"

                Con.ConnectionString = mido
                Con.Open()


            Case "2" 'MS-Access2007

            Case "1" 'MS-SQL


        End Select
        Exit Sub

ErrTrap:
        ' Unlike Connection, no branch replaces Con after a failure.
        Select Case Connector
            Case "1"
            Case "2"

            Case "3"

        End Select

    End Sub

    ''' <summary>
    ''' Sets up and opens the caller's SqlConnection. There is no error handler, so a failed Open
    ''' throws to the caller, and True is returned only after Open succeeds.
    ''' </summary>
    Public Function MSSQLConnection(ByRef MSSQLCon As System.Data.SqlClient.SqlConnection, ByRef ServerIP As String, ByRef DBName As String, ByRef ID As String, ByRef PW As String) As Boolean

        Dim mido As String
        mido = "Data Source= " + ServerIP + ";" & _
                    "Initial Catalog=" + DBName + ";" & _
                    "User Id=" + ID + ";Password=" + PW + ";"

        MSSQLCon.ConnectionString = mido
        MSSQLCon.Open()
        Return True

    End Function

    ''' <summary>
    ''' Returns a table with the columns 필드명, 타입 and 인덱스명. It has one row per column with a blank
    ''' index name, followed by one row per index entry with blank field and type. A table with
    ''' columns id and name and a primary key gives (id,int,''), (name,varchar,'') and
    ''' ('','',PRIMARY). Both branches produce this layout: one through SHOW statements, the other
    ''' through one INFORMATION_SCHEMA query.
    ''' </summary>
    Private Function TableSchema_SetDataTable(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String) As DataTable


        ' 테이블 스키마 보다 더 이상적으로 필드,타입,인덱스 명을 한번에 뽑아냄. 2016-11-10....
        Dim DBStringType = WSREC.DBEtc

        Dim retDT As New DataTable()
        Dim SQL As String

        ' 문자열 리터럴에 넣을 값은 따옴표와 역슬래시를 이스케이프 합니다.
        Dim litDbName As String = Replace(Replace(DbName, "\", "\\"), "'", "''")
        ' A value such as O'Brien becomes O''Brien, so it stays inside the single-quoted literal.
        Dim litTbName As String = Replace(Replace(tbName, "\", "\\"), "'", "''")

        If DBStringType = "3" Then

            ' 먼저 파라미터에 빈 Column을 생성합니다.
            retDT.Columns.Add("필드명", GetType(String))
            retDT.Columns.Add("타입", GetType(String))
            retDT.Columns.Add("인덱스명", GetType(String))

            ' DB 가 존재하는지 체크 합니다.
            SQL = " SHOW TABLES FROM " & DbName & " LIKE '" & litTbName & "' "
            'DB명 변환없이 사용하기 위해 쿼리 문자열 수정(2018.04.24)

            Dim DT As DataTable = DB_SELECT(myCon, SQL, DbName) ' 기존에 이 라인이 없었음....

            ' 존재하지 않으면 Exit Function 하면 됩니다.
            If DT.Rows.Count = 0 Then
                ' Returning the empty three-column table keeps later Select calls on these column
                ' names working, and they find nothing.
                TableSchema_SetDataTable = retDT
                Exit Function
            End If

            ' SQL문 변경 해줘야 함. - 테이블이 백틱 안에 들어가 있으면 에러남.
            SQL = " SHOW COLUMNS FROM " & tbName

            DT = DB_SELECT(myCon, SQL, DbName)

            If DT.Rows.Count > 0 Then

                For Each DR As DataRow In DT.Rows

                    Dim NewDR As DataRow = retDT.NewRow()

                    NewDR("필드명") = DR("Field")
                    NewDR("타입") = DR("Type")
                    NewDR("인덱스명") = ""

                    retDT.Rows.Add(NewDR)
                Next

            End If
            ' SHOW INDEX yields one row per indexed column, so an index over two columns adds two
            ' rows with the same name.
            SQL = " SHOW INDEX FROM " & tbName
            DT = DB_SELECT(myCon, SQL, DbName)

            If DT.Rows.Count > 0 Then

                For Each DR As DataRow In DT.Rows

                    Dim NewDR As DataRow = retDT.NewRow()
                    NewDR("필드명") = ""
                    NewDR("타입") = ""
                    NewDR("인덱스명") = DR("Key_Name")

                    retDT.Rows.Add(NewDR)

                Next

            End If

        Else

            SQL = " SELECT * FROM ( "

            SQL = SQL & " SELECT COLUMN_NAME 필드명, COLUMN_TYPE 타입, '' AS 인덱스명 "
            SQL = SQL & " FROM INFORMATION_SCHEMA.COLUMNS "
            SQL = SQL & " WHERE TABLE_SCHEMA = '" & litDbName & "' AND TABLE_NAME = '" & litTbName & "' "
            SQL = SQL & " UNION ALL "
            ' IFNULL keeps the index column non-null, so filters comparing it with a string still
            ' match.
            SQL = SQL & " SELECT '', '', IFNULL(INDEX_NAME, '') "
            SQL = SQL & " FROM INFORMATION_SCHEMA.STATISTICS "
            SQL = SQL & " WHERE TABLE_SCHEMA = '" & litDbName & "' AND TABLE_NAME = '" & litTbName & "') SchemaInfo "

            ' The query result replaces retDT, and its column names come from the aliases in the
            ' SELECT.
            retDT = DB_SELECT(myCon, SQL, DbName)

        End If

        TableSchema_SetDataTable = retDT

    End Function

    ''' <summary>
    ''' True when at least one row matches. The filter follows the table's CaseSensitive setting,
    ''' which is off by default, so "ID" also matches "id".
    ''' </summary>
    Private Function FieldExist(ByVal dT As DataTable, ByVal FieldName As String) As Boolean

        ' DataTable에서 해당 필드가 있는지 확인.

        FieldExist = IIf(dT.Select("필드명 = '" & FieldName & "' ").Length = 0, False, True)


    End Function


    ''' <summary>
    ''' Field rows carry an empty index name, so an empty IndexName is found whenever the table
    ''' lists any field.
    ''' </summary>
    Private Function IndexExist(ByVal dT As DataTable, ByVal IndexName As String) As Boolean

        ' DataTable에서 해당 인덱스가 있는지 확인.

        IndexExist = IIf(dT.Select("인덱스명 = '" & IndexName & "' ").Length = 0, False, True)

    End Function

    ''' <summary>
    ''' TypeName must equal the type text that MySQL reports, so "int" does not match a field shown
    ''' as "int(11)".
    ''' </summary>
    Private Function FieldTypeExist(ByVal dT As DataTable, ByVal FieldName As String, ByVal TypeName As String) As Boolean

        ' DataTable에서 해당 필드와 타입이 있는지 확인.

        FieldTypeExist = IIf(dT.Select("필드명 = '" & FieldName & "' AND 타입 = '" & TypeName & "' ").Length = 0, False, True)


    End Function

    Private Function FieldExist_ODBC(ByVal dbdir As String, ByVal myCon As System.Data.Odbc.OdbcConnection, ByRef tblName As String, ByRef Field As String) As Short
        ' MySQL 용 Field Exist
        ' Returns
        ' 0 = No Table
        ' 1 = Table(Field), 2 = Table(No Field)

        Dim TheTbDir() As String = {dbdir, Nothing, tblName, Nothing}

        ' The restriction order is catalog, schema, table and column, so this limits the search to
        ' table tblName in catalog dbdir.
        Dim tbDT As DataTable = myCon.GetSchema("Columns", TheTbDir)

        ' Zero rows is read as "no table", because an existing table always has at least one
        ' column.
        If tbDT.Rows.Count = 0 Then
            FieldExist_ODBC = 0
        Else
            For Each tbDR As DataRow In tbDT.Rows
                If tbDR("Column_Name") = Trim(Field) Then
                    FieldExist_ODBC = 1
                    Exit Function
                End If
            Next
            FieldExist_ODBC = 2
        End If

    End Function

    ''' <summary>
    ''' Only the table name is restricted, so a same-named table in another catalog can match. A
    ''' table that exists but has no indexes also returns no rows and yields 0.
    ''' </summary>
    Private Function IndexExist_ODBC(ByVal myCon As System.Data.Odbc.OdbcConnection, ByRef tblName As String, ByRef Index As String) As Short
        'MySQL 용
        ' Returns
        ' 0 = no table
        ' 1 = Index
        ' 2 = No indeX
        Dim tbDT As DataTable = myCon.GetSchema("Indexes", New String() {Nothing, Nothing, tblName, Nothing})

        If tbDT.Rows.Count = 0 Then
            IndexExist_ODBC = 0
        Else
            For Each tbDR As DataRow In tbDT.Rows
                If tbDR("Index_Name") = Trim(Index) Then
                    IndexExist_ODBC = 1
                    Exit Function
                End If
            Next
            IndexExist_ODBC = 2
        End If
    End Function



End Class
