' Fetches one stay's row from the joined it and ich tables by chart, admission date and start
' date, keeping only rows whose ch_jabo is below '1', and fills the ByRef outputs from it. Returns
' False with every output untouched when nothing matches.
Option Strict Off
Option Explicit On

Imports cspModCommon
Imports cspModCommon.modCommon
Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Function LDRGIbwonSeek(ByVal Chart As String, ByVal Ibymd As String, ByRef Yuhyung As String, ByVal Startymd As String, Optional ByRef FIbymd As String = "", Optional ByRef Jumin As String = "", Optional ByRef Sex As String = "", Optional ByRef Nai As String = "", Optional ByRef Byungsil As String = "", Optional ByRef Jinchal As String = "", Optional ByRef Suname As String = "") As Boolean
        Dim SQL As String
        Dim Dt As DataTable

        ' The extra column that Decryptsql adds is read back below under the name itjumin.
        SQL = " SELECT *, " & Decryptsql("it_jumin", "itjumin") & " FROM it, ich "
        SQL = SQL & " WHERE it_chart = ch_chart "
        SQL = SQL & " AND it_ibymd = ch_ibymd "
        ' Doubling single quotes keeps each value inside its string literal.
        SQL = SQL & " AND it_chart = '" & Replace(Chart, "'", "''") & "' "
        SQL = SQL & " AND it_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        SQL = SQL & " AND ch_startymd = '" & Replace(Startymd, "'", "''") & "' "
        SQL = SQL & " AND ch_jabo < '1' "
        Dt = modCommon.My_SELECT(myCon, SQL, WSREC.DBDir)
        If Dt.Rows.Count < 1 Then
            Dt.Dispose()
            Dt = Nothing
            LDRGIbwonSeek = False
            Exit Function
        End If

        ' Only the first row is used; appending "" turns a DBNull into an empty string before
        ' Trim.
        Yuhyung = Trim(Dt.Rows(0).Item("ch_yuhyung") & "")
        Suname = Trim(Dt.Rows(0).Item("it_suname") & "")
        Jumin = DecryptValue(Trim(Dt.Rows(0).Item("itjumin") & ""), Trim(Dt.Rows(0).Item("it_enctype") & ""))
        Sex = sexSeek(Jumin)
        ' Val parses the leading digits of the first three characters, so "045x" gives 45.
        Nai = Val(Strings.Left(NaiGaesan(Startymd, Jumin), 3))
        FIbymd = Trim(Dt.Rows(0).Item("it_fymd") & "")
        Byungsil = modCommon.bsCodeSeek(myCon, Chart, Ibymd, Startymd, Jinchal)

        Dt.Dispose()
        Dt = Nothing
        LDRGIbwonSeek = True
    End Function

End Class
