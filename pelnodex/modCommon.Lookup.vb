Namespace pelnodexModCommon

    Partial Public Module modCommon

        ' A query on database dbName (blank: WSREC.DBDir) through myCon, with the values as @p0, @p1, ...
        Private Function SelectWith(ByVal con As MySqlConnection, ByVal sql As String, ByVal dbName As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            If Trim(dbName) = "" Then dbName = WSREC.DBDir
            If UCase(con.Database) <> UCase(dbName) Then con.ChangeDatabase(dbName)
            Try
                Using cmd As New MySqlCommand(sql, con)
                    For i As Integer = 0 To values.Length - 1
                        cmd.Parameters.AddWithValue("@p" & i, values(i) & "")
                    Next
                    Call New MySqlDataAdapter(cmd).Fill(dt)
                End Using
            Catch ex As Exception
                ErrLog2(ex.Message & "/ Query => " & sql)
            End Try
            Return dt
        End Function

        ' The first column of the first row, trimmed; "" when there is none.
        Private Function FirstValue(ByVal dt As DataTable) As String
            If dt.Rows.Count < 1 Then Return ""
            Return Trim(dt.Rows(0)(0) & "")
        End Function

        ''' <summary>A setting of the setup table (what setupTableInsert writes): su_value of site saup, item code.</summary>
        Public Function ServerSetupRead(ByVal saup As String, ByVal code As String) As String
            Return FirstValue(SelectWith(myCon, "SELECT su_value FROM setup WHERE su_kwamok = @p0 AND su_no = @p1", WSREC.DBDir, saup, code))
        End Function

        ''' <summary>
        ''' The setup of one site (saup "01", "02", ... or its number), read from the setup table:
        ''' Yoyangno item 001 (institution code), SYoyangNo item 002, kSetup11 item 011.
        ''' </summary>
        Public Function WKSREC(ByVal saup As Object) As pelnodexVarSetup.clsVarSetup.SpRec
            Dim site As String = Trim(saup & "")
            If IsNumeric(site) Then site = Format(Val(site), "00")
            WKSREC.Yoyangno = ServerSetupRead(site, "001")
            WKSREC.SYoyangNo = ServerSetupRead(site, "002")
            WKSREC.kSetup11 = ServerSetupRead(site, "011")
        End Function

        ' One column of the doctor jinchal's row valid on ymd (the newest that started by then and has not stopped).
        Private Function DoctorColumn(ByVal column As String, ByVal jinchal As String, ByVal ymd As String) As String
            Dim sql As String = "SELECT " & column & " FROM doctor WHERE doctor_code = @p0 AND doctor_ymd <= @p1 " &
                                "AND (doctor_jungji = '' OR doctor_jungji >= @p1) ORDER BY doctor_ymd DESC LIMIT 1"
            Return FirstValue(SelectWith(myCon, sql, WSREC.DBDir, jinchal, ymd))
        End Function

        ''' <summary>Department (doctor_kwamok) of doctor jinchal on ymd.</summary>
        Public Function doctorKwamokSeek(ByVal jinchal As String, ByVal ymd As String) As String
            Return DoctorColumn("doctor_kwamok", jinchal, ymd)
        End Function

        ''' <summary>Site (doctor_saup) of doctor jinchal on ymd.</summary>
        Public Function DoctorSaupSeek3(ByVal jinchal As String, ByVal ymd As String) As String
            Return DoctorColumn("doctor_saup", jinchal, ymd)
        End Function

        ''' <summary>Name (doctor_name) of doctor jinchal on ymd.</summary>
        Public Function doctorNameSeek(ByVal jinchal As String, ByVal ymd As String, Optional ByVal kind As String = "") As String
            Return DoctorColumn("doctor_name", jinchal, ymd)
        End Function

        ''' <summary>
        ''' Ward code of the admission (chart, ibymd) on ymd: the last ward move (bsh) up to that day, else
        ''' the admission's own ward (it).
        ''' </summary>
        Public Function bsCodeSeek(ByVal con As MySqlConnection, ByVal chart As String, ByVal ibymd As String, ByVal ymd As String, Optional ByVal jinchal As String = "") As String
            bsCodeSeek = FirstValue(SelectWith(con, "SELECT bsh_bscode FROM bsh WHERE bsh_chart = @p0 AND bsh_ibymd = @p1 AND bsh_ymd <= @p2 AND bsh_dc <> '1' ORDER BY bsh_ymd DESC LIMIT 1", WSREC.DBDir, chart, ibymd, ymd))
            If bsCodeSeek = "" Then bsCodeSeek = FirstValue(SelectWith(con, "SELECT it_bscode FROM it WHERE it_chart = @p0 AND it_ibymd = @p1 ORDER BY it_auto DESC LIMIT 1", WSREC.DBDir, chart, ibymd))
        End Function

        ''' <summary>
        ''' The history table of a chart: one table for all charts, "dd" ("hdd" for hanbang, whose names
        ''' start with h as clsConnection's hDdCreate requires).
        ''' </summary>
        Public Function HistoryTableNameSeek(ByVal chart As String, Optional ByVal hanbang As Boolean = False) As String
            Return If(hanbang, "hdd", "dd")
        End Function

    End Module

End Namespace
