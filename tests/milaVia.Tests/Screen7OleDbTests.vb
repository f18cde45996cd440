' Screen 7's Access path through the program's own mbLoad/mbSelect/mbExecute
' (modOtherConversion.CaptureInsertsAndDbConnect.vb) on the SQLite stand-ins of data/oledb (made by its make.sh), at the
' paths the screen builds from its data folder. OleDbConnection is held As Object: the name is also
' System.Data.dll's here.
Imports System.IO

Public Class Screen7OleDbTests

    ''' <summary>
    ''' The folder of prebuilt files; the tests only read from it, except for the copy taken in
    ''' Jet_LEFT_is_read_and_mbExecute_writes_the_file.
    ''' </summary>
    Private ReadOnly dataDir As String = Path.Combine(AppDir, "data", "oledb")

    ''' <summary>
    ''' Builds the path with a backslash, as the screen does, and closes the connection in Finally
    ''' even when mbSelect throws.
    ''' </summary>
    Private Function Query(relative As String, sql As String) As DataTable
        Dim con As Object = Nothing
        modOtherDatabaseConnect.mbLoad(con, dataDir & "\" & relative)
        Try
            Return modOtherDatabaseConnect.mbSelect(con, sql)
        Finally
            con.Close()
        End Try
    End Function

    <Fact>
    Public Sub mbSelect_reads_the_settings_file_with_its_Hangul_names()
        ' The spaces around the statement are kept as the screen writes it.
        Dim settings = Query("환경\환경설정.mdb", " SELECT * FROM 환경설정 ")
        Assert.Equal({"설정명칭", "설정값"}, settings.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' The settings file holds nine rows.
        Assert.Equal(9, settings.Rows.Count)
        Assert.Equal("예시의원", settings.Select("설정명칭 = '병원명'")(0)("설정값"))
    End Sub

    <Fact>
    Public Sub A_join_names_the_columns_both_tables_hold_by_their_alias()
        ' Both tables have 챠트번호 and 조합구분. In the result those columns are named with their alias,
        ' for example "a.챠트번호", while 수진자명, found in one table only, keeps its plain name.
        Dim patients = Query("진료자료\환자정보.mdb", " SELECT * FROM 환자정보 a, 보험정보 b " & vbLf & " WHERE a.챠트번호 = b.챠트번호 " & vbLf & " ORDER BY a.최초접수일 ASC ")
        Assert.Equal({"00002", "00001"}, patients.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("a.챠트번호"))))
        Assert.Equal("이두리", patients.Rows(0)("수진자명"))
        Assert.Equal("5", patients.Rows(0)("b.조합구분"))
        ' The same column name reads differently through each alias: 5 from 보험정보, empty from 환자정보.
        Assert.Equal("", patients.Rows(0)("a.조합구분"))
    End Sub

    <Fact>
    Public Sub Jet_LEFT_is_read_and_mbExecute_writes_the_file()
        ' The INSERT goes into a copy under a fresh name in the temp folder, so the file in
        ' data/oledb stays unchanged for the other tests.
        Dim copy As String = Path.Combine(Path.GetTempPath(), "screen7_" & Guid.NewGuid().ToString("N") & ".mdb")
        File.Copy(Path.Combine(dataDir, "기초자료", "처방자료.mdb"), copy)
        Try
            Dim con As Object = Nothing
            modOtherDatabaseConnect.mbLoad(con, copy)
            modOtherDatabaseConnect.mbExecute(con, "INSERT INTO 처방자료 VALUES ('C3030', '주사')")
            ' LEFT(처방코드, 3) drops the codes that begin with "zbc"; the row just inserted must come
            ' back, which shows that mbExecute wrote it.
            Dim codes = modOtherDatabaseConnect.mbSelect(con, " SELECT * FROM 처방자료  WHERE LEFT(처방코드, 3) <> 'zbc'  ORDER BY 처방코드")
            con.Close()
            Assert.Equal({"AA100", "B2020", "C3030"}, codes.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("처방코드"))))
        Finally
            File.Delete(copy)
        End Try
    End Sub

    ''' <summary>
    ''' The screen is placed in the main window by hand, without OpenInMainWindow; firstSetting runs
    ''' before it is shown.
    ''' </summary>
    <Fact>
    Public Sub A_missing_file_stops_the_screen_with_Jets_error()
        Connect()
        Using main As New frmOtherConversion, screen As New frmOtherType7
            screen.TopLevel = False
            screen.motherForm = main
            screen.firstSetting()
            screen.Show()
            main.pnlRight.Controls.Add(screen)
            main.Show()
            ' The data folder holds no 공용환경.mdb under 환경, so the doctor job fails when it opens
            ' that file.
            screen.txtDataDir.Text = dataDir
            Dim ex = Assert.ThrowsAny(Of Exception)(Sub() screen.cmdConv2.PerformClick())
            ' The type is compared by its full name, because OleDbException is not referenced
            ' directly here.
            Assert.Equal("System.Data.OleDb.OleDbException", ex.GetType().FullName)
            Assert.Equal("Could not find file '" & dataDir & "\환경\공용환경.mdb'.", ex.Message)
        End Using
        Reopen()
    End Sub

End Class
