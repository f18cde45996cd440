' Copies care records from an SQL Server source into local tables, driven by buttons on the form.
' vsConvOne reads one treatment day's vital-sign rows and weekly blood-sugar rows. It hands each
' row to vsConvFromDr or bstConvFromDr, which fill a vsRecord and pass it to
' modOtherConversion.vsTableInsert. itDataSeek looks up a patient's name and two other values from
' the it and ich tables on the MySQL connection. The two click handlers open an SQL Server
' connection and check a fixed list of local tables. They then walk month by month from the end
' month back to the start month, running conversions for each month and advancing the parent
' form's progress bar.
Imports cspCalculateStructure
Imports cspModCommon
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "활력징후"
    ''' <summary>
    ''' Runs two queries for the same date and chart pair, each ordered by chkdatetime so records
    ''' are inserted in time order. chno1 and chno2 are appended unquoted, so kChart1 and kChart2
    ''' must hold numeric text for the query to parse.
    ''' </summary>
    Private Sub vsConvOne(ByVal msCon As SqlClient.SqlConnection, ByVal ktrR As kcomTreatmentRecord,
                         ByVal jrR As clsCalculateStructure.jrRecord)
        Dim mySQL As String
        Dim oDr As DataTable
        mySQL = " SELECT * FROM ip_vital "
        ' Single quotes in treatDate are doubled so the date literal stays closed inside the SQL
        ' string.
        mySQL += " WHERE chkdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        mySQL += " AND chno1 = " & ktrR.kChart1 & " "
        mySQL += " AND chno2 = " & ktrR.kChart2 & " "
        mySQL += " ORDER BY chkdatetime ASC "
        oDr = modCommon.MSSQL_SELECT(msCon, mySQL, "")
        Dim mySign As String
        If oDr.Rows.Count > 0 Then
            For Each oR2 As DataRow In oDr.Rows
                ' Appending "" turns a DBNull sign into an empty string before Trim; this value
                ' becomes the record's Nurse.
                mySign = Trim(oR2("sign") & "")
                vsConvFromDr(oR2, ktrR, jrR, mySign)
            Next
        End If
        ' The same variable is reused for the blood-sugar query, so the first table is released
        ' here.
        oDr.Dispose()
        oDr = Nothing

        '주별 혈당체크를 조회한다.
        mySQL = " SELECT * FROM ip_hyuldang "
        mySQL += " WHERE chkdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        mySQL += " AND chno1 = " & ktrR.kChart1 & " "
        mySQL += " AND chno2 = " & ktrR.kChart2 & " "
        mySQL += " ORDER BY chkdatetime ASC "
        oDr = modCommon.MSSQL_SELECT(msCon, mySQL, "")
        If oDr.Rows.Count > 0 Then
            For Each oR2 As DataRow In oDr.Rows
                mySign = Trim(oR2("sign") & "")
                bstConvFromDr(oR2, ktrR, jrR, mySign)
            Next
        End If
        oDr.Dispose()
        oDr = Nothing
    End Sub

    '활력징후 TABLE로 INSERT
    Private Sub vsConvFromDr(ByVal dR As DataRow, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByVal Nurse As String)
        ' Builds one vital-sign record per source row, taking ownership fields from jrR and the
        ' admission and treatment dates from ktrR.
        Dim vsR As New modOtherStructure.vsRecord
        vsR.Initialize()

        With vsR
            ' Every converted row gets Auto 0, an empty Username and inDate, and the fixed shift
            ' "D", whatever time the reading was taken.
            .Auto = 0
            .Saup = jrR.Saup
            .Chart = jrR.Chart
            .Ibymd = ktrR.FIbymd
            .Ymd = ktrR.treatDate
            ' Colons are stripped and characters 9 to 12 kept; if the stripped value is
            ' 202001051430..., this yields 1430.
            .Time = Mid(Replace(Trim(dR("chkdatetime") & ""), ":", ""), 9, 4)
            .Nurse = Nurse
            ' hyulb fills Hulap1 and hyula fills Hulap2; t, p, r and weight map to Cheon, Maekbak,
            ' Hohup and Weight.
            .Hulap1 = modCommon.SqlStr(Trim(dR("hyulb") & ""), 0)
            .Hulap2 = modCommon.SqlStr(Trim(dR("hyula") & ""), 0)
            .Cheon = modCommon.SqlStr(Trim(dR("t") & ""), 0)
            .Maekbak = modCommon.SqlStr(Trim(dR("p") & ""), 0)
            .Hohup = modCommon.SqlStr(Trim(dR("r") & ""), 0)
            .Weight = modCommon.SqlStr(Trim(dR("weight") & ""), 0)
            .Username = ""
            .Shift = "D"
            .Suname = jrR.Suname
            .Yuhyung = jrR.Yuhyung
            .Jinchal = jrR.Jinchal
            .inDate = ""
        End With

        modOtherConversion.vsTableInsert(vsR)
    End Sub

    '주별 혈당
    Private Sub bstConvFromDr(ByVal dR As DataRow, ByVal ktrR As kcomTreatmentRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByVal Nurse As String)
        ' Fills the same record type as vsConvFromDr and inserts through the same routine, but
        ' sets only Blood among the measurements.
        Dim vsR As New modOtherStructure.vsRecord
        vsR.Initialize()

        With vsR
            .Auto = 0
            .Saup = jrR.Saup
            .Chart = jrR.Chart
            .Ibymd = ktrR.FIbymd
            .Ymd = ktrR.treatDate
            .Time = Mid(Replace(Trim(dR("chkdatetime") & ""), ":", ""), 9, 4)
            .Nurse = Nurse
            ' The sugar value is stored as trimmed text without passing through modCommon.SqlStr,
            ' unlike the vital measurements.
            .Blood = Trim(dR("sugar") & "")
            .Username = ""
            .Shift = "D"
            .Suname = jrR.Suname
            .Yuhyung = jrR.Yuhyung
            .Jinchal = jrR.Jinchal
            .inDate = ""
        End With

        modOtherConversion.vsTableInsert(vsR)
    End Sub

    '''환자정보 조회
    Private Sub itDataSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Ymd As String,
                  ByRef Suname As String, ByRef Yuhyung As String, ByRef Jinchal As String)
        ' Returns its results through the three ByRef arguments rather than a return value.
        Dim mySQL As String
        Dim oDr As DataTable
        mySQL = " SELECT * FROM it, ich "
        mySQL += " WHERE it_auto = ch_itauto "
        ' Backslashes are doubled before quotes are doubled, so both characters stay literal in
        ' the MySQL string.
        mySQL += " AND it_chart = '" & Replace(Replace(Chart, "\", "\\"), "'", "''") & "' "
        mySQL += " AND it_ibymd = '" & Replace(Replace(Ibymd, "\", "\\"), "'", "''") & "' "
        mySQL += " AND ch_startymd <= '" & Replace(Replace(Ymd, "\", "\\"), "'", "''") & "' "
        ' An empty ch_endymd counts as an open period, so a row matches when it starts on or
        ' before Ymd and has no end date or ends on or after Ymd.
        mySQL += " AND ( ch_endymd = '' OR ( ch_endymd <> '' AND ch_endymd >= '" & Replace(Replace(Ymd, "\", "\\"), "'", "''") & "' ) ) "
        mySQL += " AND ch_jabo < '1' "
        ' Newest start date first, so row 0 is the latest matching period.
        mySQL += " ORDER BY ch_startymd DESC "
        oDr = modCommon.My_SELECT(modCommon.myCon, mySQL, modCommon.WSREC.DBDir)
        ' With no match all three outputs are set to empty strings, so callers never keep earlier
        ' values.
        If oDr.Rows.Count < 1 Then
            Suname = ""
            Yuhyung = ""
            Jinchal = ""
        Else
            Suname = Trim(oDr.Rows(0)("it_suname") & "")
            Yuhyung = Trim(oDr.Rows(0)("ch_yuhyung") & "")
            Jinchal = Trim(oDr.Rows(0)("it_jinchal") & "")
        End If
        oDr = Nothing
    End Sub
#End Region

#Region "어르신 노인장기요양 재가급여 수급자 건강 및 욕구사정 점검표"
    ''' <summary>
    ''' Converts the home-care health and needs checklist data for each month in the selected range,
    ''' newest month first.
    ''' </summary>
    Private Sub cmdLDRG_Click(sender As Object, e As EventArgs) Handles cmdLDRG.Click
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        selectRecordSetting()
        If Trim(selR.Saup) = "" Then MsgBox("사업자를 선택하세요.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)") : Exit Sub
        ' Dates are compared as strings, which orders them correctly only when both are
        ' same-length yyyyMMdd text.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then MsgBox("시작일자가 종료일자 보다 큽니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)") : Exit Sub

        Dim msCon As SqlConnection = Nothing

        ' If the connection fails, the handler exits before the buttons are disabled, so nothing
        ' needs restoring.
        If SQLConnection(msCon, selR.Server, "kcomdb1", selR.ID, selR.Password) = False Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        ' The same table list is checked on the local connection in both handlers before any
        ' conversion runs.
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)

        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        TableExist(myCon, "", WSREC.DBDir, "seplist", True)

        TableExist(myCon, "", WSREC.DBDir, "ns", True)
        TableExist(myCon, "", WSREC.DBDir, "nslogs", True)

        TableExist(myCon, "", WSREC.DBDir, "vs", True)
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)
        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)

        ' Buttons are disabled before Try, and Finally re-enables them and closes msCon even if a
        ' conversion throws.
        buttonEnabled(False)
        Try

        Dim toYear, toMonth As Integer
        ' Counts months inclusively: Symd 20190115 and Eymd 20190320 give DateDiff 2, plus 1, so
        ' 3.
        Dim mCnt As Integer = DateDiff("m", CDate(Format(Val(selR.Symd), "0000-00-00")),
                                       CDate(Format(Val(selR.Eymd), "0000-00-00"))) + 1
        Dim mCount As Integer = 0
        ' The loop starts at the end month in yyyyMM form and runs while it is not below the start
        ' month, compared as strings.
        Dim monthDate As String = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        Dim monthSelectRecord As monthSelectRecord = Nothing
        While Trim(monthDate) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' Lets the window repaint so the label and progress bar update during the loop.
            System.Windows.Forms.Application.DoEvents()

            toYear = Val(Microsoft.VisualBasic.Left(monthDate, 4))
            toMonth = Val(Mid(monthDate, 5, 2))

            ' mCount grows only when monthSelectRecordSetting returns True, so skipped months
            ' leave the bar below 100.
            If monthSelectRecordSetting(monthSelectRecord, monthDate, selR.hanGubun) = True Then
                mCount = mCount + 1
                motherForm.lblInfoMain.Text = Format(modCommon.myVal(monthSelectRecord.Ym), "0000년 00월") & " 데이터변환..."

                ' Conversion runs only when hosGubun is "2", the month is 200801 or later and
                ' Weibgu is not "2".
                If selR.hosGubun = "2" And Microsoft.VisualBasic.Left(monthSelectRecord.Ym, 6) >= "200801" And Trim(selR.Weibgu) <> "2" Then        '재가

                    ' Months before 201911 use LDRGListConv and later months use LDRGListConv090;
                    ' specifyLIstConv runs in either case.
                    If Trim(monthSelectRecord.Ym) < "201911" Then
                        '어르신 노인장기요양 재가급여 수급자 건강 및 욕구사정 점검표
                        LDRGListConv(msCon, selR.Saup, monthSelectRecord.Ym)
                    Else
                        '어르신 노인장기요양 재가급여 수급자 건강 및 욕구사정 점검표_20191101
                        LDRGListConv090(msCon, selR.Saup, monthSelectRecord.Ym)
                    End If

                    '욕창위험요인사정(방문요양)'특이사항기록지(방문요양)
                    specifyLIstConv(msCon, selR.Saup, monthSelectRecord.Ym)

                End If

                monthSelectRecord = Nothing

            End If

            With motherForm.barMain
                ' With mCnt 3, after the first converted month the bar shows 33 %.
                .Value = CLng((mCount / mCnt) * 100)
                .Text = .Value & " %"
            End With

            ' Steps back one month and rolls the year over, so 202001 becomes 201912.
            toMonth = toMonth - 1
            If toMonth < 1 Then
                toYear = toYear - 1
                toMonth = 12
            End If

            monthDate = Format(toYear, "0000") & Format(toMonth, "00")
        End While

        Finally
        buttonEnabled(True)
        msCon.Close()
        msCon = Nothing
        End Try

        ' Reached only when the loop finishes without an exception, since an error leaves through
        ' Finally.
        MsgBox("환자평가표 변환 작업이 완료되었습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
    End Sub
#End Region

    ''' <summary>
    ''' Follows the same validation, connection, table checks and month loop as cmdLDRG_Click. Each
    ''' month goes to progressConvStart, with no hosGubun, date or Weibgu filter in this handler.
    ''' </summary>
    Private Sub cmdProgress_Click(sender As Object, e As EventArgs) Handles cmdProgress.Click
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        selectRecordSetting()
        If Trim(selR.Saup) = "" Then MsgBox("사업자를 선택하세요.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)") : Exit Sub
        If Trim(selR.Symd) > Trim(selR.Eymd) Then MsgBox("시작일자가 종료일자 보다 큽니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)") : Exit Sub

        Dim msCon As SqlConnection = Nothing

        If SQLConnection(msCon, selR.Server, "kcomdb1", selR.ID, selR.Password) = False Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)

        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        TableExist(myCon, "", WSREC.DBDir, "seplist", True)

        TableExist(myCon, "", WSREC.DBDir, "ns", True)
        TableExist(myCon, "", WSREC.DBDir, "nslogs", True)

        TableExist(myCon, "", WSREC.DBDir, "vs", True)
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)
        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)

        buttonEnabled(False)
        Try

        Dim toYear, toMonth As Integer
        Dim mCnt As Integer = DateDiff("m", CDate(Format(Val(selR.Symd), "0000-00-00")),
                                       CDate(Format(Val(selR.Eymd), "0000-00-00"))) + 1
        Dim mCount As Integer = 0
        Dim monthDate As String = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        Dim monthSelectRecord As monthSelectRecord = Nothing
        While Trim(monthDate) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            System.Windows.Forms.Application.DoEvents()

            toYear = Val(Microsoft.VisualBasic.Left(monthDate, 4))
            toMonth = Val(Mid(monthDate, 5, 2))

            If monthSelectRecordSetting(monthSelectRecord, monthDate, selR.hanGubun) = True Then
                mCount = mCount + 1
                motherForm.lblInfoMain.Text = Format(modCommon.myVal(monthSelectRecord.Ym), "0000년 00월") & " 데이터변환..."

                ' Weibgu is passed through, and the last argument is always False from this
                ' handler.
                progressConvStart(msCon, monthSelectRecord, selR.Weibgu, False)

                monthSelectRecord = Nothing

            End If

            With motherForm.barMain
                .Value = CLng((mCount / mCnt) * 100)
                .Text = .Value & " %"
            End With

            toMonth = toMonth - 1
            If toMonth < 1 Then
                toYear = toYear - 1
                toMonth = 12
            End If

            monthDate = Format(toYear, "0000") & Format(toMonth, "00")
        End While

        Finally
        buttonEnabled(True)
        msCon.Close()
        msCon = Nothing
        End Try

        MsgBox("경과기록 변환 작업이 완료되었습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")

    End Sub

End Class
