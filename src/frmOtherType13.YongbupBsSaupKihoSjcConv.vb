' Copies several kinds of source data read through a SqlClient connection into local tables
' reached through the shared myCon connection and WSREC.DBDir. Each conversion routine follows the
' same path: it calls TableExist on the target table, selects the source rows, and stops with a
' message box if there are none. It then loops with Application.DoEvents, updates motherForm's
' label and progress bar, and writes each record through a TableInsert helper. bsBaseAdd and
' sjcConvOne are per-record helpers called from bsConv and sjcConv. mcConvSub works on a single
' bundle and returns how many rows it wrote.
Imports pelnodexCalculateStructure.modCalculate
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports pelnodexVarSetup.modVariable
Imports System.Data.OleDb

Imports GrapeCity.Spreadsheet
Imports GrapeCity.Documents.Excel


Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Writes one mce record under mcR.Code for each bs_bundleaddorder row of the given bundle and
    ''' returns how many it wrote. The return value doubles as the running Dup number, so three
    ''' order rows give Dup values 1, 2 and 3 and a result of 3. An unmatched bundle returns 0.
    ''' </summary>
    Private Function mcConvSub(ByVal msCon As SqlClient.SqlConnection, ByVal mcR As mcRecord, ByVal bundCD As String) As Integer
        '** 원무 > 묶음 추가 소스 > 참고:[I:\원무\원무_묶음추가소스.sql] 참조

        mcConvSub = 0

        Dim myTable As DataTable
        Dim sqlstr As String

        Dim mceR As New mceRecord
        Dim subCP As String

        '** [bs_bundleaddorder] 자료 Loop >> 'Bundle_SubDetail2.cs' => 'BundleSetSub2()' 참조
        sqlstr = " SELECT * FROM bs_bundleaddorder "
        ' Single quotes are doubled so a bundle code containing an apostrophe stays inside the SQL
        ' string literal.
        sqlstr = sqlstr & " WHERE bundcd = '" & Replace(bundCD, "'", "''") & "' "
        ' Ordering by ordercnt fixes the sequence in which Dup numbers are handed out.
        sqlstr = sqlstr & " ORDER BY bundcd ASC, ordercnt ASC "
        myTable = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, sqlstr, "")

        If myTable.Rows.Count > 0 Then
            For Each msR As DataRow In myTable.Rows
                ' bundCD is passed ByVal, so overwriting it with the row's value leaves the
                ' caller's variable unchanged.
                bundCD = Trim(msR.Item("BundCD") & "")
                '수가명칭
                subCP = pelnodexModCommon.modCommon.GetStr(Trim(msR.Item("BundName") & ""), 0)
                Dim nix As Integer = msR.Item("ordercnt")
                ' sqlstr is reused here to carry the cleaned order name, which becomes the
                ' record's Chamgo below.
                sqlstr = pelnodexModCommon.modCommon.GetStr(Trim(msR.Item("ordername") & ""), 0)
                Dim bundcd1, bundcd2, bungubun As String
                bundcd1 = Trim(msR.Item("BundCD1") & "")
                bundcd2 = Trim(msR.Item("BundCD2") & "")

                bungubun = Microsoft.VisualBasic.Left(Trim(msR.Item("BundGubun") & ""), 2)

                mcConvSub = mcConvSub + 1

                'code 코드
                'index A,B
                'dup 번호
                mceR.Initialize()
                mceR.Code = mcR.Code
                mceR.Index = "A"
                mceR.Dup = mcConvSub
                mceR.ysCode = ""
                mceR.Chamgo = sqlstr
                mceTableInsert(mceR)

            Next
        End If
        myTable = Nothing
    End Function

    ''' <summary>
    ''' Loads slipyb_sel into the br table. Each source code is stored twice, once with the prefix
    ''' "13" and once with "04", under the same text.
    ''' </summary>
    Private Sub yongbupConv(ByVal msCon As SqlClient.SqlConnection)

        Dim myTable As DataTable
        Dim sqlstr As String
        Dim nbr, nlimit As Long
        Dim brR As New brRecord
        Dim bIO As String = ""
        Dim nixCode As String = ""

        ' The passed True is meant to have TableExist create the br table when it is missing,
        ' before the DELETE below runs against it.
        Call pelnodexModCommon.modCommon.TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "br", True)

        sqlstr = " SELECT * From slipyb_sel "
        myTable = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, sqlstr, "")
        If myTable.Rows.Count < 1 Then
            myTable = Nothing
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            Exit Sub
        End If

        '기존의 byongSang 코드는 삭제, 입력 변환값이 정수이므로, 접두사 추가 처리
        sqlstr = " DELETE FROM br "
        ' Only br rows whose code starts with "04" or "13" are removed, which are the two prefixes
        ' this routine writes. Codes with other prefixes are kept.
        sqlstr = sqlstr & " WHERE LEFT(br_code, 2) IN ( '04', '13' ) "
        pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, sqlstr, pelnodexModCommon.modCommon.WSREC.DBDir)


        Dim usecode, ussetext As String

        nlimit = myTable.Rows.Count
        nbr = 0
        For Each sdrX As DataRow In myTable.Rows
            Application.DoEvents()

            nbr = nbr + 1
            usecode = Trim(sdrX.Item("code") & "")
            ussetext = pelnodexModCommon.modCommon.GetStr(Trim(sdrX.Item("usetext") & ""), 0)

            bIO = "13"
            ' The prefix keeps the numeric source codes apart from other br codes. For example,
            ' source code "7" becomes "137" here and "047" on the second insert.
            nixCode = bIO & usecode
            brR.Initialize()
            brR.Code = nixCode
            brR.Myung = pelnodexModCommon.modCommon.SqlStr(ussetext, 0)
            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & nixCode & " 용법내용:" & brR.Myung

            Call brTableInsert(brR)
            ' bIO is set to "13" just above, so this branch runs for every row. brR keeps its name
            ' and only its code is changed before the second insert.
            If Trim(bIO) = "13" Then
                bIO = "04"
                brR.Code = bIO & usecode
                Call brTableInsert(brR)
            End If


            With motherForm.barSub
                ' The percentage is rounded by CLng. For example, row 3 of 8 gives 37.5, which
                ' becomes 38.
                .Value = CLng(nbr / nlimit * 100)
                .Text = .Value & " %"
            End With
        Next
        MsgBox("용법변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 상 사 (주)")

    End Sub


    ''' <summary>
    ''' Adds one ward header row to bsbase. The default name is the first character of the ward code
    ''' plus "병동", and a non-blank dongName replaces it.
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String, Optional ByVal dongName As String = "")
        Dim bsR As New bsBaseRecord

        bsR.Index = "0"
        bsR.Station = Dong
        bsR.Dup = 0
        bsR.Ward = ""
        bsR.stationName = Microsoft.VisualBasic.Left(Dong, 1) & "병동"
        If Trim(dongName) <> "" Then
            bsR.stationName = dongName
        End If
        bsR.wardName = ""
        bsR.Etc1 = ""
        bsR.Etc2 = ""
        bsR.Etc3 = ""
        Call bsBaseTableInsert(bsR)
    End Sub

    ''' <summary>
    ''' Rebuilds bs from roomsetup, one record per room and bed. It adds a bsbase ward header
    ''' whenever the ward differs from the previous row's.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlClient.SqlConnection)
        Dim myTable As DataTable
        Dim sqlstr As String
        Dim nbr, nlimit As Integer
        Dim bsR As New bsRecord

        Dim OldDong As String = ""
        Dim DongName As String = ""
        Dim Bang As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Both bs and bsbase are ensured here, but only bs is emptied below. bsbase rows are added
        ' without a delete in this routine.
        Call pelnodexModCommon.modCommon.TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "bs", True)

        Call pelnodexModCommon.modCommon.TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "bsbase", True)

        '**병실 추출 => "roomsetup" 참조
        sqlstr = " SELECT * FROM roomsetup "
        ' The ward header logic compares each row only with the previous one, so it relies on this
        ' ordering to keep rooms of one ward together.
        sqlstr = sqlstr & " ORDER BY room ASC, Bed ASC "
        myTable = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, sqlstr, "")
        If myTable.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            myTable = Nothing
            Exit Sub
        End If
        sqlstr = " DELETE FROM bs "
        pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, sqlstr, pelnodexModCommon.modCommon.WSREC.DBDir)

        nlimit = myTable.Rows.Count
        nbr = 0
        For Each sdrX As DataRow In myTable.Rows
            Application.DoEvents()

            nbr = nbr + 1
            Bang = Trim(sdrX.Item("room") & "")

            bsR.Initialize()
            ' The ward is the numeric value of the room's first character followed by "00". For
            ' example, room "305" gives "300", and a non-digit first character gives "000".
            bsR.Dong = Val(Microsoft.VisualBasic.Left(Bang, 1)) & "00"
            If Trim(OldDong) <> Trim(bsR.Dong) Then
                DongName = Microsoft.VisualBasic.Left(bsR.Dong, 1) & "병동"
                Call bsBaseAdd(bsR.Dong, DongName)
                OldDong = bsR.Dong
            End If
            ' The room is zero-padded to four digits, so "305" becomes "0305". The raw room text
            ' is kept in Etc3.
            bsR.Sil = Format(Val(Bang), "0000")
            bsR.Bed = Val(Trim(sdrX.Item("bed") & ""))

            bsR.Symd = "19950101"
            bsR.Eymd = "99991231"
            bsR.Sex = ""
            bsR.Chamgo = ""
            bsR.Username = ""
            bsR.Gubun = ""
            bsR.Yewe = ""
            bsR.ysCode = ""
            bsR.Etc1 = ""
            bsR.Etc2 = DongName
            bsR.Etc3 = Bang
            motherForm.lblInfoSub.Text = "병실자료 변환 (" & nbr & "/" & nlimit & ") => 병동:" & bsR.Dong & " 병실:" & bsR.Sil

            Call bsTableInsert(bsR)

            With motherForm.barSub
                .Value = CLng(nbr / nlimit * 100)
                .Text = .Value & " %"
            End With
        Next
        myTable = Nothing

        MsgBox("병실변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
    End Sub

    ''' <summary>
    ''' Copies bs_society into jh and maps the socgb group to a Yuhyung code. Rows whose group has
    ''' no mapping are not inserted.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim myTable As DataTable
        Dim sqlstr As String
        Dim nbr, nlimit As Integer
        Dim jhR As New jhRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call pelnodexModCommon.modCommon.TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "jh", True)

        '** 업소 추출 => "bs_society" 참조
        sqlstr = " SELECT * FROM bs_society "
        sqlstr = sqlstr & " ORDER BY socgb ASC, soccd ASC  "
        myTable = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, sqlstr, "")
        If myTable.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            myTable = Nothing
            Exit Sub
        End If

        '*** => jhtable에 옮기는 작업
        nlimit = myTable.Rows.Count
        nbr = 0
        For Each sdr As DataRow In myTable.Rows
            Application.DoEvents()

            nbr = nbr + 1
            jhR.Initialize()
            jhR.saupKiho = Trim(sdr.Item("soccd") & "")
            jhR.saupMyung = pelnodexModCommon.modCommon.SqlStr(Trim(sdr.Item("socname") & ""), 0)
            ' sqlstr is reused to hold the group value that drives the Select Case.
            sqlstr = Trim(Trim(sdr.Item("socgb") & ""))   '구분

            Select Case sqlstr
                Case "1", "2"
                    jhR.Yuhyung = "04"
                Case "3"
                    jhR.Yuhyung = "05"
                Case "4"
                    ' In group "4", only the code "100" gets "09". Every other code in that group
                    ' gets "08".
                    If Trim(jhR.saupKiho) = "100" Then
                        jhR.Yuhyung = "09"
                    Else
                        jhR.Yuhyung = "08"
                    End If
                Case Else : jhR.Yuhyung = ""
            End Select

            jhR.Hal = ""
            jhR.Username = ""
            jhR.Fax = ""
            jhR.Etc1 = ""
            If Trim(jhR.Yuhyung) = "07" Then
                jhR.Etc1 = jhR.saupKiho
            End If
            jhR.Etc2 = ""
            jhR.Etc3 = ""

            motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & nbr & "/" & nlimit & ") => 사업기호:" & jhR.saupKiho & " 사업명칭:" & jhR.saupMyung

            If Trim(jhR.Yuhyung) <> "" Then
                ' Group "3" rows (Yuhyung "05") are written only when their code is exactly 7
                ' characters long. The jump to Skip still lets the progress bar advance for
                ' skipped rows.
                If Trim(jhR.Yuhyung) = "05" And jhR.saupKiho.Length <> 7 Then GoTo Skip
                Call jhTableInsert(jhR)
            End If
Skip:
            With motherForm.barSub
                .Value = CLng(nbr / nlimit * 100)
                .Text = .Value & " %"
            End With
        Next

        myTable = Nothing

        MsgBox("변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
    End Sub

    ''' <summary>
    ''' Merges historynew rows into one text per chart. Rows are grouped by chart and then by date,
    ''' and each chart's text is written through sjcConvOne when the next chart begins and once more
    ''' after the loop.
    ''' </summary>
    Private Sub sjcConv(ByVal msCon As SqlClient.SqlConnection)
        Dim myTable As DataTable
        Dim sql As String
        Dim nbr, nlimit As Integer
        Dim sjcR As New sjcRecord

        Dim Bfchart As String = ""
        Dim nixChart As String = ""

        Dim tx As String = ""
        Dim bfTx As String = ""
        Dim ymd As String
        Dim bfYmd As String = ""

        motherForm.barsub.value = 0
        motherForm.lblinfomain.text = ""
        motherForm.lblinfosub.text = ""
        Call pelnodexModCommon.modCommon.TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        'chtno, ymd, row
        sql = " SELECT * FROM historynew "
        ' Grouping depends on this ordering. A chart whose rows were not contiguous would be
        ' written more than once.
        sql = sql & " ORDER BY chtno ASC, ymd ASC, row ASC "

        myTable = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, sql, "")

        If myTable.Rows.Count < 1 Then
            MsgBox("주요증상 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            myTable = Nothing
            Exit Sub
        End If

        nlimit = myTable.Rows.Count
        nbr = 0

        For Each sdrX As DataRow In myTable.Rows
            Application.DoEvents()

            nbr = nbr + 1
            nixChart = Trim(sdrX.Item("chtno") & "")
            tx = Trim(sdrX.Item("tx") & "")   '주요증상내역
            ymd = Trim(sdrX.Item("ymd") & "")

            ' A change of chart flushes the text collected for the previous chart and resets the
            ' buffers. The blank check stops a flush before the first chart.
            If Trim(bfChart) <> Trim(nixChart) Then
                If Trim(bfChart) <> "" Then
                    Call sjcConvOne(bfChart, bfTx)
                End If

                bfChart = Trim(nixChart)
                bfTx = ""
                bfymd = ""
            End If

            motherForm.lblinfosub.text = "주요증상 변환 (" & nbr & "/" & nlimit & ") => 차트번호:" & nixChart

            ' Each new date adds a heading formatted from the eight-digit ymd. For example,
            ' "12345678" becomes "1234-56-78". The first heading ends with ":", and later headings
            ' start on a new line without a colon.
            If Trim(bfymd) <> Trim(ymd) Then
                bftx = If(Trim(bftx) = "", CStr(Format(Val(ymd), "0000-00-00")) & ":", _
                        bftx & vbCrLf & CStr(Format(Val(ymd), "0000-00-00")))
                bfYmd = ymd
            End If
            ' Every row's text is appended after a space, so two rows on one date give
            ' "1234-56-78: a b".
            bfTx = bfTx & " " & tx

            With motherForm.barsub
                .value = CLng(nbr / nlimit * 100)
                .text = .value & " %"
            End With

        Next


        myTable = Nothing

        ' The last chart is never flushed inside the loop, so it is written here.
        If Trim(bfTx) <> "" Then
            Call sjcConvOne(bfChart, bfTx)
        End If
        MsgBox("주요증상 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")

    End Sub
    ''' <summary>
    ''' Returns the trimmed sjc_jc of the index "0" sjc row for a chart, or an empty string when
    ''' none matches. Backslashes are doubled as well as quotes because this query runs on the local
    ''' connection.
    ''' </summary>
    Private Function sjcSeek(ByVal Chart As String) As String
        Dim mySql As String = " SELECT sjc_jc FROM sjc "
        mySql = mySql & " WHERE  sjc_index = '0' "
        mySql = mySql & " AND sjc_chart = '" & Replace(Replace(Chart, "\", "\\"), "'", "''") & "' "
        Dim sTable As DataTable = My_SELECT(myCon, mySql, WSREC.DBDir)
        If sTable.Rows.Count < 1 Then
            sjcSeek = ""
        Else
            sjcSeek = Trim(sTable.Rows(0).Item("sjc_jc") & "")
        End If
        sTable = Nothing

    End Function
    ''' <summary>
    ''' Stores one chart's collected text as an index "0" sjc record. The source chart number is
    ''' first translated by otherChartSeek.
    ''' </summary>
    Private Sub sjcConvOne(ByVal nixChart As String, ByVal Jungsang As String)
        Dim sjcR As New sjcRecord

        sjcR.Initialize()
        sjcR.Index = "0"
        sjcR.Chart = otherChartSeek(nixChart, 0, True)

        sjcR.Jc = pelnodexModCommon.modCommon.SqlStr(Jungsang, 0)
        sjcR.Rtf = ""
        sjcR.Etc1 = ""
        sjcR.Etc2 = ""
        sjcR.Etc3 = ""

        ' When otherChartSeek returns a blank chart, the text is dropped and nothing is inserted.
        If Trim(sjcR.Chart) <> "" Then
            Call sjcTableInsert(sjcR)
        End If

    End Sub

End Class
