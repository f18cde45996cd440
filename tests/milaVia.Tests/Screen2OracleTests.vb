' The Oracle path through the program's own code (modOtherDatabaseConnect), with screen 2's
' defaults as firstSetting fills them, on the Oracle stand-in (database orahan, table s2oracle).
Public Class Screen2OracleTests
    Implements IDisposable

    Private ReadOnly selR As modOtherStructure.selectRecord
    Private orCon As OracleClient.OracleConnection

    Public Sub New()
        Connect()
        Using screen As New frmOtherType2()
            screen.firstSetting()
            selR.Server = screen.txtServer.Text
            selR.Database = screen.txtDataBase.Text
            selR.ID = screen.txtID.Text
            selR.Password = screen.txtPassword.Text
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If orCon IsNot Nothing AndAlso orCon.State = ConnectionState.Open Then
            or_Execute(orCon, "DROP TABLE IF EXISTS s2oracle")
            orCon.Close()
        End If
    End Sub

    <Fact>
    Public Sub Defaults_open_the_source_and_Oracle_SQL_reads_and_changes_rows()
        ' Dialogs.Answer returns the messages shown while the action runs, so the empty list means
        ' oracleConnect both returned True and showed no dialog.
        Assert.Equal(New List(Of String), Dialogs.Answer(Sub() Assert.True(oracleConnect(selR, orCon))))
        or_Execute(orCon, "CREATE TABLE s2oracle (code VARCHAR2(4), name VARCHAR2(20))")
        ' Row 2's NULL name is there for the NVL in the select below; the update only changes code
        ' '1', so row 2 stays NULL.
        or_Execute(orCon, "INSERT INTO s2oracle VALUES ('1', '이구'), ('2', NULL)")
        or_Execute(orCon, "UPDATE s2oracle SET name = name || '상사' WHERE code = '1'")

        ' The label is built in SQL, so both || and NVL are checked: row 1 gives "1" + ":" + the
        ' updated name, and row 2's NULL name becomes '없음'.
        Dim dt As DataTable = or_Select(orCon, "SELECT code || ':' || NVL(name, '없음') AS label FROM s2oracle ORDER BY code")
        Assert.Equal({"1:이구상사", "2:없음"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("label").ToString()))
    End Sub

    <Fact>
    Public Sub A_wrong_SID_shows_the_error_and_returns_False()
        Dim wrong As modOtherStructure.selectRecord = selR
        wrong.Database = "S2NOSUCH"
        ' Starting at True makes Assert.False prove that oracleConnect returned False instead of
        ' leaving result as it was.
        Dim result As Boolean = True
        Dim shown = Dialogs.Answer(Sub() result = oracleConnect(wrong, orCon))
        Assert.False(result)
        Assert.Single(shown)
        ' The single message must name the wrong SID; lowering the case lets the error report it
        ' in any case.
        Assert.Contains("s2nosuch", shown(0).ToLower())
    End Sub

End Class
