' Converts records from a source database into target tables, one chart and date at a time, and
' adds the form's capture-folder and capture-run button handlers. The converters follow one
' pattern. Each builds a SELECT against a table whose database and table name come from msR, using
' the chart code and date in nlR. It then turns each returned row into a record, copies the header
' fields from jrR into it, and passes it to an insert helper. Counters such as jcDup and Dup are
' passed ByRef, so numbering carries across calls. nixPsSlipSeek must set jyR.Gyobu before
' nixPsSlipMemoConv runs, because the memo query filters on it.
Imports pelnodexModCommon
Imports pelnodexCalculateStructure

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' The text columns are concatenated with "" before Trim, so a DBNull becomes an empty string.
    ''' The gb, tn, johap_bun and gb6 columns are assigned without that step, so they rely on the
    ''' column holding a value convertible to the field's type.
    ''' </summary>
    Private Function nixSlipReadFromDr(ByVal dR As DataRow) As nixSlipRecord
        Dim nsR As New nixSlipRecord

        nsR.Key = Trim(dR.Item("key") & "")
        nsR.Code = Trim(dR.Item("code") & "")
        nsR.Ymd = Trim(dR.Item("ymd") & "")
        nsR.No = Trim(dR.Item("no") & "")
        nsR.Gb1 = dR.Item("gb1")
        nsR.Gb2 = dR.Item("gb2")
        nsR.Gb3 = dR.Item("gb3")
        nsR.Gb4 = dR.Item("gb4")
        nsR.Gb5 = dR.Item("gb5")
        nsR.Tn1 = dR.Item("tn1")
        nsR.Tn2 = dR.Item("tn2")
        nsR.Tt1 = Trim(dR.Item("tt1") & "")
        nsR.Tt2 = Trim(dR.Item("tt2") & "")
        nsR.joHap_Bun = dR.Item("johap_bun")
        nsR.Johap = Trim(dR.Item("johap") & "")
        nsR.kwanGe = Trim(dR.Item("kwange") & "")
        nsR.boho_Sung = Trim(dR.Item("boho_sung") & "")
        nsR.Jumin = Trim(dR.Item("jumin") & "")
        nsR.Yulyek = Trim(dR.Item("yulyek") & "")
        nsR.Nm = Trim(dR.Item("nm") & "")
        nsR.pNm = Trim(dR.Item("pnm") & "")

        nsR.Gb6 = dR.Item("gb6")

        ' The sub-record is filled from the same DataRow, so the source query must also return the
        ' columns that nixSlipSubReadFromDr reads.
        nsR.nssR = nixSlipSubReadFromDr(dR)

        Return nsR
    End Function

    ''' <summary>
    ''' Finds the latest slip row for this chart, date and nssR.Code (matched against tt1) and
    ''' writes its seq, mdos and mcap into the caller's jyR, which is passed ByRef. It then converts
    ''' that row's memos. When no slip row matches, jyR is left as it was and nothing is inserted.
    ''' </summary>
    Private Sub nixPsSlipSeek(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord, ByVal nssR As nixSlipSubRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByRef jyR As clsCalculateStructure.jyRecord, ByRef jcDup As Integer)
        Dim SqlStr As String
        Dim dTable As DataTable
        Dim Rno As Integer
        Dim Seq As Integer

        SqlStr = " SELECT rowno, seq, mday, mdos, mcap FROM " & msR.nixJDbName & ".." & msR.nixPsSlpTbl & " "
        SqlStr = SqlStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        SqlStr = SqlStr & " AND ymd =  '" & Replace(nlR.Ymd, "'", "''") & "' "
        SqlStr = SqlStr & " AND tt1 = '" & Replace(nssR.Code, "'", "''") & "' "
        ' Sorting rowno descending makes Rows(0) the highest row number. For example, rows 3, 7
        ' and 5 yield row 7.
        SqlStr = SqlStr & " ORDER BY rowno DESC "

        dTable = modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Exit Sub
        End If

        ' Val turns leading numeric text into a number and yields 0 for text with no leading
        ' digits. For example, a seq of "00012" becomes 12.
        jyR.Gyobu = Val(dTable.Rows(0).Item("seq"))
        jyR.Haesu = Val(dTable.Rows(0).Item("mdos"))
        jyR.Htoyak = Val(dTable.Rows(0).Item("mcap"))

        Rno = dTable.Rows(0).Item("rowNo")

        ' This call has to come after Gyobu is set, because the memo query formats Gyobu into its
        ' seq filter.
        nixPsSlipMemoConv(msCon, msR, nlR, jrR, jyR, Rno, jcDup)

        dTable.Dispose()
        dTable = Nothing
    End Sub

    ''' <summary>
    ''' Inserts one jc record per memo row stored for the slip's date, sequence and row number.
    ''' Every record gets the same ysCode and mIlto from jyR, and jcDup is handed on to jcInsertOne
    ''' by reference.
    ''' </summary>
    Private Sub nixPsSlipMemoConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByRef nlR As nixListRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByVal jyR As clsCalculateStructure.jyRecord, ByVal rowNo As Integer, ByRef jcDup As Integer)
        Dim SqlStr As String
        Dim dTable As DataTable
        Dim tjcode As String
        Dim tjMemo As String

        SqlStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixPsMemTbl & " "
        SqlStr = SqlStr & " WHERE ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        ' The seq column is compared as five-digit zero-padded text. For example, a Gyobu of 12
        ' becomes '00012', which reverses the Val conversion done in nixPsSlipSeek.
        SqlStr = SqlStr & " AND seq = '" & Format(jyR.Gyobu, "00000") & "' "
        SqlStr = SqlStr & " AND rowno = " & rowNo & " "

        dTable = modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Exit Sub
        End If

        For Each dR As DataRow In dTable.Rows
            tjcode = modCommon.SqlStr(Trim(dR.Item("tjcode") & ""), 0)
            tjMemo = modCommon.SqlStr(Trim(dR.Item("Memo") & ""), 0)

            ' The literals "1" and "2" are fixed for every memo row, in this converter and in
            ' nixChSlipMemoConv alike.
            jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "2", tjcode, tjMemo, jyR.ysCode, jyR.mIlto, False)
        Next

        dTable.Dispose()
        dTable = Nothing
    End Sub

    ''' <summary>
    ''' Works like nixPsSlipMemoConv, but reads nixChMemTbl keyed by chart, date and column number
    ''' Col. Because of the ascending sort on no, memos are inserted in source order.
    ''' </summary>
    Private Sub nixChSlipMemoConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByRef nlR As nixListRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByVal jyR As clsCalculateStructure.jyRecord, ByVal Col As Integer, ByRef jcDup As Integer)
        Dim SqlStr As String
        Dim dTable As DataTable
        Dim tjcode As String
        Dim tjMemo As String

        SqlStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixChMemTbl & " "
        SqlStr = SqlStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        SqlStr = SqlStr & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        SqlStr = SqlStr & " AND colno = " & Col & " "
        SqlStr = SqlStr & " ORDER BY no ASC "

        dTable = modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If dTable.Rows.Count < 1 Then
            dTable.Dispose()
            dTable = Nothing
            Exit Sub
        End If

        For Each dR As DataRow In dTable.Rows
            tjcode = modCommon.SqlStr(Trim(dR.Item("tjcode") & ""), 0)
            tjMemo = modCommon.SqlStr(Trim(dR.Item("Memo") & ""), 0)

            jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "2", tjcode, tjMemo, jyR.ysCode, jyR.mIlto, False)
        Next

        dTable.Dispose()
        dTable = Nothing
    End Sub

    ''' <summary>
    ''' Writes one jy row for a fixed item code, name and category codes. Its total comes from
    ''' jrR.teChongto, and it is numbered with the next value of the caller's Dup counter.
    ''' </summary>
    Private Sub tewonTalmeroInsert(ByVal msR As monthSelectRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByRef Dup As Integer)
        Dim jyR As New clsCalculateStructure.jyRecord

        jyR = Nothing

        ' Dup is incremented before it is used, so each call advances the caller's counter by one.
        ' For example, an incoming 4 gives this row a Dup of 5 and an rIlto of 5.
        Dup = Dup + 1

        jyR.Initialize()

        jyR.Auto = 0
        jyR.jrAuto = jrR.Auto
        jyR.Saup = jrR.Saup
        jyR.Weibgu = jrR.Weibgu
        jyR.Chart = jrR.Chart
        jyR.Yuhyung = jrR.Yuhyung
        jyR.Jinchal = jrR.Jinchal
        jyR.Dd = Trim(jrR.Dd)
        jyR.Ymd = Trim(jrR.Ymd)
        jyR.Dup = Dup

        jyR.ysCode = "00001000"
        jyR.Myung = "퇴원약조제료"
        jyR.Wecode = "*"
        jyR.hCode = "03"
        jyR.mCode = "22"
        jyR.Ilto = 1
        jyR.Haesu = 1
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1

        jyR.OrderDay = jyR.Ymd
        ' OrderChongto repeats Chongto, and OrderDay repeats the visit date.
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"

        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11

        jyR.rIlto = jyR.Dup

        jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

        jyR = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when at least one slip row exists for this chart, date and sequence text. The
    ''' seq value is compared as text, exactly as it was read from the header row.
    ''' </summary>
    Private Function nixPsSlipExist(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord, ByVal nixSeq As String) As Boolean
        Dim SqlStr As String
        Dim dTable As DataTable

        SqlStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixPsSlpTbl & " "
        SqlStr = SqlStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        SqlStr = SqlStr & " AND ymd =  '" & Replace(nlR.Ymd, "'", "''") & "' "
        SqlStr = SqlStr & " AND seq = '" & Replace(nixSeq, "'", "''") & "' "

        dTable = modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If dTable.Rows.Count < 1 Then
            nixPsSlipExist = False
        Else
            nixPsSlipExist = True
        End If

        dTable.Dispose()
    End Function

    ''' <summary>
    ''' Scans the header rows for this chart and date in seq order and writes one kb record per
    ''' header whose seq has slip rows. Each record gets Gyobu = Val(seq), Gigan 3 and Chongto from
    ''' uday. The function returns False only when there are no header rows at all, and True even if
    ''' no header had slips. For example, with headers 00001 and 00002 where only 00002 has slips,
    ''' it writes one record with Gyobu 2.
    ''' </summary>
    Private Function kbConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord, ByVal jrR As clsCalculateStructure.jrRecord) As Boolean
        Dim SqlStr As String
        Dim dTable As DataTable
        Dim Seq As String
        Dim kbR As New clsCalculateStructure.kbRecord
        Dim tjDay As Integer

        kbR = Nothing

        SqlStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixPsHedTbl & " "
        SqlStr = SqlStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        SqlStr = SqlStr & " AND ymd  = '" & Replace(nlR.Ymd, "'", "''") & "' "
        SqlStr = SqlStr & " ORDER BY seq ASC "

        dTable = modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If

        For Each dR As DataRow In dTable.Rows
            Seq = Trim(dR.Item("seq") & "")
            If nixPsSlipExist(msCon, msR, nlR, Seq) = True Then
                ' kbR is reused on every pass, so Initialize must reset it before the fields for
                ' the next header are copied in.
                kbR.Initialize()

                kbR.jrAuto = jrR.Auto
                kbR.Saup = jrR.Saup
                kbR.Weibgu = jrR.Weibgu
                kbR.Chart = jrR.Chart
                kbR.Yuhyung = jrR.Yuhyung
                kbR.Jinchal = jrR.Jinchal
                kbR.Dd = Trim(jrR.Dd)
                kbR.Ymd = Trim(jrR.Ymd)

                kbR.Gyobu = Val(Seq)
                kbR.Gigan = 3
                kbR.Chongto = dR.Item("uday")

                kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)
            End If
        Next

        dTable.Dispose()
        dTable = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Copies each lab row for this chart and date into an input record marked Gubun "S". The row's
    ''' no becomes Dup, sw becomes RL and nm1 becomes Section. Rows are processed in key order, then
    ''' by no. The function returns False when no rows are found.
    ''' </summary>
    Private Function nixEyeLabConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord, ByVal jrR As clsCalculateStructure.jrRecord) As Boolean
        Dim SqlStr As String
        Dim dTable As DataTable
        Dim inR As New inputRecord

        inR = Nothing

        SqlStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixLabEtcTbl & " "
        SqlStr = SqlStr & " WHERE code = '" & Replace(nlR.Code, "'", "''") & "' "
        SqlStr = SqlStr & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        SqlStr = SqlStr & " ORDER BY [key] ASC, no ASC "

        dTable = modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If

        For Each dR As DataRow In dTable.Rows
            inR.Initialize()

            inR.Gubun = "S"
            inR.Header = "0"

            inR.Chart = Trim(jrR.Chart)
            inR.Ymd = Trim(jrR.Ymd)
            inR.Time = ""
            inR.Dup = Val(Trim(dR.Item("no") & ""))
            inR.RL = modCommon.SqlStr(Trim(dR.Item("sw") & ""), 0)
            inR.Section = modCommon.SqlStr(Trim(dR.Item("nm1") & ""), 0)
            inR.User = ""

            ' When sw equals "우", the row number is lowered by two before insertion. For example,
            ' no 3 gives a Dup of 1.
            If Trim(inR.RL) = "우" Then
                inR.Dup = inR.Dup - 2
            End If

            ' Column nmN is stored in Var(N-1), covering nm2 through nm20 in Var(1) through
            ' Var(19).
            inR.Var(1) = modCommon.SqlStr(Trim(dR.Item("nm2") & ""), 0)
            inR.Var(2) = modCommon.SqlStr(Trim(dR.Item("nm3") & ""), 0)
            inR.Var(3) = modCommon.SqlStr(Trim(dR.Item("nm4") & ""), 0)
            inR.Var(4) = modCommon.SqlStr(Trim(dR.Item("nm5") & ""), 0)
            inR.Var(5) = modCommon.SqlStr(Trim(dR.Item("nm6") & ""), 0)

            inR.Var(6) = modCommon.SqlStr(Trim(dR.Item("nm7") & ""), 0)
            inR.Var(7) = modCommon.SqlStr(Trim(dR.Item("nm8") & ""), 0)
            inR.Var(8) = modCommon.SqlStr(Trim(dR.Item("nm9") & ""), 0)
            inR.Var(9) = modCommon.SqlStr(Trim(dR.Item("nm10") & ""), 0)
            inR.Var(10) = modCommon.SqlStr(Trim(dR.Item("nm11") & ""), 0)

            inR.Var(11) = modCommon.SqlStr(Trim(dR.Item("nm12") & ""), 0)
            inR.Var(12) = modCommon.SqlStr(Trim(dR.Item("nm13") & ""), 0)
            inR.Var(13) = modCommon.SqlStr(Trim(dR.Item("nm14") & ""), 0)
            inR.Var(14) = modCommon.SqlStr(Trim(dR.Item("nm15") & ""), 0)
            inR.Var(15) = modCommon.SqlStr(Trim(dR.Item("nm16") & ""), 0)

            inR.Var(16) = modCommon.SqlStr(Trim(dR.Item("nm17") & ""), 0)
            inR.Var(17) = modCommon.SqlStr(Trim(dR.Item("nm18") & ""), 0)
            inR.Var(18) = modCommon.SqlStr(Trim(dR.Item("nm19") & ""), 0)
            inR.Var(19) = modCommon.SqlStr(Trim(dR.Item("nm20") & ""), 0)

            inputTableInsert(inR)
        Next

        dTable.Dispose()
        dTable = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Reads historynew without a database prefix, so the table is resolved in msCon's current
    ''' database. All tx values for the chart and date are joined, in row order, into one progress
    ''' note with Dup 1 and an empty time. The function returns False when there are no rows.
    ''' </summary>
    Private Function progressNoteConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord, ByVal jrR As clsCalculateStructure.jrRecord) As Boolean
        Dim SqlStr As String
        Dim dTable As DataTable
        Dim Tx As String
        Dim txS As String

        Tx = ""
        SqlStr = " SELECT * FROM historynew "
        SqlStr = SqlStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        SqlStr = SqlStr & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        SqlStr = SqlStr & " ORDER BY row ASC "

        dTable = modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return False
        End If


        For Each dR As DataRow In dTable.Rows
            txS = Trim(dR.Item("tx") & "")
            ' A blank is only dropped while the text built so far is still blank. For example,
            ' rows "", "A", "", "B" give "A", then "A"+CRLF, then "A"+CRLF+CRLF+"B". In that case
            ' the leading blank row disappears, but the middle blank row leaves an empty line.
            Tx = If(Trim(Tx) = "", txS, Tx & Chr(13) & Chr(10) & txS)
        Next

        dTable.Dispose()
        dTable = Nothing

        progConvOne(jrR, 1, "", Tx)

        Return True
    End Function

    ''' <summary>
    ''' Builds one progress note with Gubun "A" and the header fields from jrR. The text and RTF
    ''' pass through modCommon.SqlStr. inUser fills both Username and inUser, and the update, DC,
    ''' sign, cert and extra fields are set to empty strings.
    ''' </summary>
    Private Sub progConvOne(ByVal jrR As clsCalculateStructure.jrRecord, ByRef progDup As Integer, ByVal progTime As String, ByVal Progress As String, Optional ByVal progressRTF As String = "", Optional ByVal inUser As String = "", Optional ByVal inDate As String = "")
        Dim pgR As New progressNoteRecord

        pgR.Initialize()

        pgR.Auto = 0
        pgR.Gubun = "A"

        pgR.Saup = jrR.Saup
        pgR.Weibgu = jrR.Weibgu
        pgR.Chart = jrR.Chart
        pgR.Yuhyung = jrR.Yuhyung
        pgR.Jinchal = jrR.Jinchal

        pgR.Ymd = jrR.Ymd
        pgR.Dup = progDup

        pgR.Time = progTime

        pgR.Progess = modCommon.SqlStr(Progress, 0)
        pgR.Rtf = modCommon.SqlStr(progressRTF, 0)

        pgR.Username = inUser
        pgR.Etc1 = ""
        pgR.Etc2 = ""
        pgR.Etc3 = ""
        pgR.Etc4 = ""
        pgR.Etc5 = ""
        pgR.Dc = ""
        pgR.inDate = inDate
        pgR.upDate = ""
        pgR.dcDate = ""
        pgR.inUser = inUser
        pgR.upUser = ""
        pgR.dcUser = ""

        pgR.inSign = ""
        pgR.upSign = ""
        pgR.dcSign = ""

        pgR.inCert = ""
        pgR.upCert = ""
        pgR.dcCert = ""
        pgR.Etc6 = ""
        pgR.Etc7 = ""
        pgR.Etc8 = ""
        pgR.Etc9 = ""
        pgR.Etc10 = ""

        progressNoteTableInsert(pgR)
    End Sub

    ''' <summary>
    ''' The text box changes only when the dialog returns OK, so cancelling keeps the previous
    ''' folder.
    ''' </summary>
    Private Sub cmdIDir_Click(sender As Object, e As EventArgs) Handles cmdIDir.Click
        With fbdlgConv
            If .ShowDialog() = DialogResult.OK Then
                txtIDir.Text = .SelectedPath
            End If
        End With
    End Sub

    ''' <summary>
    ''' Formats both dates as yyyyMMdd, loads selR through selectRecordSetting, and connects to
    ''' database "nix". It then checks the capture folder and the date order. Each failed check
    ''' closes the connection before leaving.
    ''' </summary>
    Private Sub cmdCapture_Click(sender As Object, e As EventArgs) Handles cmdCapture.Click
        Dim msCon As SqlClient.SqlConnection = Nothing

        Dim Cymd As String
        Dim ceYmd As String

        Cymd = Format(Me.dtpCSymd.Value, "yyyyMMdd")
        ceYmd = Format(Me.dtpCEymd.Value, "yyyyMMdd")

        selectRecordSetting()

        If SQLConnection(msCon, selR.Server, "nix", selR.ID, selR.Password) = False Then
            Call modCommon.Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        selR.imageDir = Trim(txtIDir.Text)
        If Trim(selR.imageDir) = "" Or System.IO.Directory.Exists(selR.imageDir) = False Then
            MsgBox("닉스 캡쳐 디렉토리를 선택하세요.!!", MsgBoxStyle.Information, "샘 플 시 스 템 (주)")
            msCon.Close()
            Exit Sub
        End If

        ' Comparing yyyyMMdd strings as text gives the same order as comparing the dates
        ' themselves, because both strings have fixed width and run from the largest unit to the
        ' smallest.
        If Trim(Cymd) > Trim(ceYmd) Then
            Call modCommon.Msg("시작일자가 종료일자 보다 큽니다.!!", MessageBoxButtons.OK, 1, "")
            msCon.Close()
            Exit Sub
        End If
        '캡쳐 테이블 확인
        Call modCommon.TableExist(modCommon.myCon, "cap", modCommon.WSREC.DBDir, "ca", True)

        ' The buttons stay disabled while captureConv runs. The Finally block re-enables them and
        ' closes the connection even if the conversion throws, while the completion message
        ' appears only after a normal return.
        buttonEnabled(False)
        Try
            captureConv(msCon, Cymd, ceYmd)
        Finally
            buttonEnabled(True)

            msCon.Close()
            msCon = Nothing
        End Try

        MsgBox("캡쳐자료변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘 플 시 스 템 (주)")
    End Sub
End Class
