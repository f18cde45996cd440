' Converts ward and room data, workplace symbol data and nurse memo groups from an SQL Server
' source (msCon) into local tables through myCon, and updates visit and insurance dates for a
' chart. Each converter clears motherForm's progress bar and labels, calls TableExist for its
' target tables, reads every source row in a fixed order and reuses one record object, resetting
' it with Initialize before each row is filled in and inserted. Progress is shown as Cnt of
' overCnt, and Application.DoEvents keeps the form responsive during the loop. injukUpdate runs
' its UPDATE statements for one chart in a fixed order.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices
Imports pelnodexModComRecord

Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Reads rooms sorted by bs_name, empties bs, then inserts one bs record per room, and adds a
    ''' bsbase ward entry each time the derived ward code changes.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlConnection)
        Dim oRs As DataTable
        Dim strQuery As String
        Dim overCnt As Integer
        Dim Cnt As Integer
        Dim bsR As modOtherStructure.bsRecord
        bsR = New modOtherStructure.bsRecord

        Dim beforDong As String
        Dim beforDongName As String
        Dim beforDongNameub As String
        beforDong = ""
        beforDongName = ""
        beforDongNameub = ""
        '---------------------------------------------------------
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        '---------------------------------------------------------
        TableExist(myCon, "", WSREC.DBDir, "bs", True)
        TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        strQuery = " SELECT * FROM bs_byungsil "
        strQuery = strQuery & " ORDER BY bs_name ASC "
        oRs = MSSQL_SELECT(msCon, strQuery, "")
        ' An empty source shows a message and exits before the DELETE runs, so existing bs rows
        ' are kept.
        If oRs.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사")
            oRs = Nothing
            Exit Sub
        End If
        strQuery = " DELETE FROM bs "
        My_EXECUTE(myCon, strQuery, WSREC.DBDir)
        overCnt = oRs.Rows.Count
        Cnt = 0
        For Each row As DataRow In oRs.Rows
            Application.DoEvents()
            Cnt = Cnt + 1
            beforDongNameub = Trim(row.Item("bs_name") & "")
            bsR.Initialize()
            ' The ward code is the numeric value of the name's first character followed by "00".
            ' For example, "305" gives 3, which gives "300". A non-digit first character gives Val
            ' 0, which gives "000".
            bsR.Dong = Val(Strings.Left(beforDongNameub, 1)) & "00"
            ' Sorting by name puts rooms with the same leading character next to each other, so
            ' each run of rooms in one ward calls bsBaseAdd once. beforDong starts empty, so the
            ' first row always adds its ward.
            If Trim(beforDong) <> Trim(bsR.Dong) Then
                ' For example, ward "300" gives "3병동". The name stays in beforDongName and is
                ' written to Etc2 of every room in that ward.
                beforDongName = Strings.Left(bsR.Dong, 1) & "병동"
                bsBaseAdd(bsR.Dong, beforDongName)
                beforDong = bsR.Dong
            End If

            ' Val reads the whole name up to the first non-numeric character and pads it to four
            ' digits. For example, "305" gives "0305", and "305A" also gives "0305".
            bsR.Sil = Format(Val(beforDongNameub), "0000")
            bsR.Bed = Val(Trim(row.Item("bs_bed") & ""))
            ' Every room gets the same fixed validity range. The untrimmed original name is kept
            ' in Etc3.
            bsR.Symd = "19950101"
            bsR.Eymd = "99991231"
            bsR.Sex = ""
            bsR.Chamgo = ""
            bsR.Username = ""
            bsR.Gubun = ""
            bsR.Yewe = ""
            bsR.ysCode = ""
            bsR.Etc1 = ""
            bsR.Etc2 = beforDongName
            bsR.Etc3 = beforDongNameub

            motherForm.lblInfoSub.Text = "병실자료 변환 (" & Cnt & "/" & overCnt & ")" &
                                        " => 병동:" & bsR.Dong &
                                        " 병실:" & bsR.Sil
            bsTableInsert(bsR)
            '--------------------------------------------
            With motherForm.barSub
                ' For example, row 3 of 12 gives 3/12*100 = 25, shown as "25 %".
                .Value = CLng(Cnt / overCnt * 100)
                .Text = .Value & " %"
            End With
        Next
        oRs = Nothing
        MsgBox("병실변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사")
    End Sub

    ''' <summary>
    ''' Maps each bs_society row to a jh record, taking the insurance type from socgb. Existing jh
    ''' rows are not deleted first.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlConnection)
        Dim oRs As DataTable
        Dim strQuery As String
        Dim overCnt As Integer
        Dim Cnt As Integer
        Dim jhR As modOtherStructure.jhRecord
        jhR = New modOtherStructure.jhRecord
        '---------------------------------------------------------
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        '---------------------------------------------------------
        TableExist(myCon, "", WSREC.DBDir, "jh", True)
        strQuery = " SELECT * FROM bs_society "
        strQuery = strQuery & " ORDER BY socgb ASC, soccd ASC  "

        oRs = MSSQL_SELECT(msCon, strQuery, "")
        If oRs.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사")
            oRs = Nothing
            Exit Sub
        End If
        overCnt = oRs.Rows.Count
        Cnt = 0
        For Each row As DataRow In oRs.Rows
            Application.DoEvents()
            Cnt = Cnt + 1
            jhR.Initialize()
            jhR.saupKiho = Trim(row.Item("soccd") & "")
            jhR.saupMyung = SqlStr(Trim(row.Item("socname") & ""), 0)

            ' socgb 1 or 2 gives "04", and 3 gives "05". socgb 4 gives "09" for code "100" and
            ' "08" for any other code. Any other value leaves the type empty, and the row is
            ' skipped below.
            Select Case Trim(Trim(row.Item("socgb") & ""))
                Case "1", "2"
                    jhR.Yuhyung = "04"
                Case "3"
                    jhR.Yuhyung = "05"
                Case "4"
                    If Trim(jhR.saupKiho) = "100" Then
                        jhR.Yuhyung = "09"
                    Else
                        jhR.Yuhyung = "08"
                    End If
                Case Else
                    jhR.Yuhyung = ""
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

            motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & Cnt & "/" & overCnt & ")" &
                                        " => 사업기호:" & jhR.saupKiho &
                                        " 사업명칭:" & jhR.saupMyung
            ' Rows with no type are skipped, and so are type 05 rows whose code is not exactly 7
            ' characters long, such as "123456". Skipped rows jump to nextRecord, so the progress
            ' bar still advances.
            If Trim(jhR.Yuhyung) = "" Then GoTo nextRecord
            If Trim(jhR.Yuhyung) = "05" And jhR.saupKiho.Length <> 7 Then GoTo nextRecord
            jhTableInsert(jhR)
            '--------------------------------------------
nextRecord:
            With motherForm.barSub
                .Value = CLng(Cnt / overCnt * 100)
                .Text = .Value & " %"
            End With
        Next
        oRs = Nothing
        MsgBox("변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사")

    End Sub

    ''' <summary>
    ''' Selects only socgb '4' rows sorted by soccd and steps the progress display once per row.
    ''' </summary>
    Private Sub sjcConv(ByVal msCon As SqlConnection)
        Dim oRs As DataTable
        Dim strQuery As String
        Dim overCnt As Integer
        Dim Cnt As Integer
        Dim sjR As modOtherStructure.sjcRecord
        sjR = New modOtherStructure.sjcRecord
        '---------------------------------------------------------
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        '---------------------------------------------------------
        TableExist(myCon, "", WSREC.DBDir, "jh", True)

        strQuery = " SELECT * FROM bs_society "
        strQuery = strQuery & " where socgb = '4' "
        strQuery = strQuery & " ORDER BY soccd ASC  "
        oRs = MSSQL_SELECT(msCon, strQuery, "")
        If oRs.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사")
            oRs = Nothing
            Exit Sub
        End If
        overCnt = oRs.Rows.Count
        Cnt = 0
        For Each row As DataRow In oRs.Rows
            Application.DoEvents()

            Cnt = Cnt + 1
            motherForm.lblInfoSub.Text = "사업장 변환 (" & Cnt & "/" & overCnt & ")"
            ' Option Strict Off lets the Double percentage be assigned to Value without CLng.
            motherForm.barSub.Value = Cnt / overCnt * 100
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next
        oRs = Nothing
        MsgBox("변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사")

    End Sub

    Private Sub kichoGumsaConv(ByVal msCon As SqlConnection)
        Dim oRs As DataTable
        Dim strQuery As String
        Dim overCnt As Integer
        Dim Cnt As Integer
    End Sub

    ''' <summary>
    ''' Runs two passes, first memo headers and then memo details, both into cc. If a pass has no
    ''' rows it is skipped without a message, and the completion message is shown in every case.
    ''' </summary>
    Private Sub nurseMemoConv(ByVal msCon As SqlConnection)
        Dim oRs As DataTable
        Dim strQuery As String
        Dim overCnt As Integer
        Dim Cnt As Integer
        Dim EventCode As String
        Dim bfEventCode As String
        Dim ccR As modOtherStructure.ccRecord
        ccR = New modOtherStructure.ccRecord

        Dim ccM As Integer

        ccM = 0
        '---------------------------------------------------------
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        '---------------------------------------------------------
        TableExist(myCon, "", WSREC.DBDir, "cc", True)
        TableExist(myCon, "", WSREC.DBDir, "groupbase", True)

        strQuery = " SELECT * FROM rec_nursesmemo "
        strQuery = strQuery & " ORDER BY code ASC "

        oRs = MSSQL_SELECT(msCon, strQuery, "")
        If oRs.Rows.Count > 0 Then
            overCnt = oRs.Rows.Count
            Cnt = 0
            For Each row As DataRow In oRs.Rows
                Application.DoEvents()
                Cnt = Cnt + 1
                ' ccM numbers the headers in code order: NR0001, NR0002 and so on. The source code
                ' is kept in Etc1.
                ccM = ccM + 1
                ccR.Initialize()
                ccR.Gubun = "07"
                ccR.Code = "NR" & Format(ccM, "0000")
                ccR.Bunryu = ""
                ccR.Myung = GetStr(Trim(row.Item("nmemo") & ""), 0)
                ccR.Jinchal = "00"
                ccR.Username = ""
                ccR.Etc1 = GetStr(Trim(row.Item("code") & ""), 0)
                ccR.Etc2 = ""
                ccR.Etc3 = ""
                ccR.Etc4 = ""
                ccR.Etc5 = ""
                motherForm.lblInfoSub.Text = "간호묶음 변환 (" & Cnt & "/" & overCnt & ") "
                ccTableInsert(ccR)
                '--------------------------------------------
                With motherForm.barSub
                    .Value = CLng(Cnt / overCnt * 100)
                    .Text = .Value & " %"
                End With
            Next
        End If
        oRs = Nothing

        ' Starting empty makes the first detail row with a non-empty code create its groupbase
        ' entry.
        bfEventCode = ""

        strQuery = " SELECT * FROM rec_nursesmemo_detail "
        strQuery = strQuery & " ORDER BY detail_code ASC, detail_seq ASC "
        oRs = MSSQL_SELECT(msCon, strQuery, "")
        If oRs.Rows.Count > 0 Then
            overCnt = oRs.Rows.Count
            Cnt = 0
            For Each row As DataRow In oRs.Rows
                Application.DoEvents()
                Cnt = Cnt + 1
                EventCode = GetStr(Trim(row.Item("detail_code") & ""), 0)
                ' Details are sorted by detail_code, so groupBaseAdd runs once per distinct code.
                ' The code is passed both as the group key and as its name.
                If Trim(bfEventCode) <> Trim(EventCode) Then
                    groupBaseAdd("07", "00", "0", EventCode, EventCode, "", "", "", "")
                    bfEventCode = EventCode
                End If
                ' The detail's own sequence number replaces the header counter. For example,
                ' detail_seq 12 gives "NT0012".
                ccM = row.Item("detail_seq")
                ccR.Initialize()
                ccR.Gubun = "07"
                ccR.Code = "NT" & Format(ccM, "0000")
                ccR.Bunryu = EventCode
                ccR.Myung = GetStr(Trim(row.Item("detail_memo") & ""), 0)
                ccR.Jinchal = "00"
                ccR.Username = ""
                ccR.Etc1 = ""
                ccR.Etc2 = ""
                ccR.Etc3 = ""
                ccR.Etc4 = ""
                ccR.Etc5 = ""
                motherForm.lblInfoSub.Text = "간호묶음 변환 (" & Cnt & "/" & overCnt & ") "
                ' A detail row is inserted unless both its code and its memo text are blank.
                If Trim(EventCode) <> "" OrElse Trim(ccR.Myung) <> "" Then
                    ccTableInsert(ccR)
                End If

                '--------------------------------------------
                With motherForm.barSub
                    .Value = CLng(Cnt / overCnt * 100)
                    .Text = .Value & " %"
                End With
            Next
        End If
        oRs = Nothing

        MsgBox("간호묶음 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사")
    End Sub

    ''' <summary>
    ''' Escapes quotes and other special characters so the value can be placed inside a MySQL string
    ''' literal. Appending "" turns Nothing into an empty string.
    ''' </summary>
    Private Function EscapeSqlValue(ByVal value As String) As String
        Return MySqlHelper.EscapeString(value & "")
    End Function

    Private Sub injukUpdate(ByVal jrR As clsCalculateStructure.jrRecord)
        ' A failing statement does not stop the later ones, and no error reaches the caller.
        On Error Resume Next
        Dim strQuery As String
        '------------------------------------------------------------------------
        strQuery = " UPDATE wj SET "
        strQuery = strQuery & " wj_fymd = '" & EscapeSqlValue(jrR.Ymd) & "' "
        strQuery = strQuery & " WHERE wj_chart = '" & EscapeSqlValue(jrR.Chart) & "' "
        ' Dates are yyyymmdd strings, so string order is date order. For example, a stored
        ' '20200510' with Ymd '20200301' is moved back to '20200301'. The placeholder '19990101'
        ' is always replaced.
        strQuery = strQuery & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & EscapeSqlValue(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, strQuery, WSREC.DBDir)
        '------------------------------------------------------------------------
        strQuery = " UPDATE wj SET "
        strQuery = strQuery & " wj_jinchal = '" & EscapeSqlValue(jrR.Jinchal) & "', "
        strQuery = strQuery & " wj_kwamok = '" & EscapeSqlValue(jrR.Kwamok) & "', "
        strQuery = strQuery & " wj_lymd = '" & EscapeSqlValue(jrR.Ymd) & "' "
        strQuery = strQuery & " WHERE wj_chart = '" & EscapeSqlValue(jrR.Chart) & "' "
        ' Moves the last visit date, department and visit type forward only when Ymd is later than
        ' the stored date or no date is stored.
        strQuery = strQuery & " AND ( wj_lymd < '" & EscapeSqlValue(jrR.Ymd) & "' OR wj_lymd = '') "
        My_EXECUTE(myCon, strQuery, WSREC.DBDir)
        '------------------------------------------------------------------------
        strQuery = " UPDATE wj SET "
        strQuery = strQuery & " wj_jinchal = '" & EscapeSqlValue(jrR.Jinchal) & "', "
        strQuery = strQuery & " wj_kwamok = '" & EscapeSqlValue(jrR.Kwamok) & "', "
        strQuery = strQuery & " wj_lymd = '" & EscapeSqlValue(jrR.Ymd) & "' "
        strQuery = strQuery & " WHERE wj_chart = '" & EscapeSqlValue(jrR.Chart) & "' "
        ' Uses the same condition as the statement above. Rows that statement updated now hold
        ' wj_lymd = Ymd, so this one only affects rows still older or empty.
        strQuery = strQuery & " AND ( wj_lymd = '' OR wj_lymd < '" & EscapeSqlValue(jrR.Ymd) & "' ) "
        My_EXECUTE(myCon, strQuery, WSREC.DBDir)
        '------------------------------------------------------------------------
        strQuery = " UPDATE sw SET "
        strQuery = strQuery & " bh_yuhyung = '" & EscapeSqlValue(jrR.Yuhyung) & "', "
        strQuery = strQuery & " bh_jongbl = '" & EscapeSqlValue(jrR.Jongbl) & "', "
        strQuery = strQuery & " bh_piboname = '" & EscapeSqlValue(jrR.Piboname) & "', "
        strQuery = strQuery & " wj_lymd = '" & EscapeSqlValue(jrR.Ymd) & "' "
        strQuery = strQuery & " WHERE wj_chart = '" & EscapeSqlValue(jrR.Chart) & "' "
        strQuery = strQuery & " AND ( wj_lymd < '" & EscapeSqlValue(jrR.Ymd) & "' OR wj_lymd = '' ) "
        My_EXECUTE(myCon, strQuery, WSREC.DBDir)
        '------------------------------------------------------------------------
        strQuery = " UPDATE bh SET "
        strQuery = strQuery & " bh_chymd = '" & EscapeSqlValue(jrR.Ymd) & "' "
        strQuery = strQuery & " WHERE bh_chart = '" & EscapeSqlValue(jrR.Chart) & "' "
        strQuery = strQuery & " AND bh_yuhyung = '" & EscapeSqlValue(jrR.Yuhyung) & "' "
        ' Only bh rows with the same insurance type are changed. Their change date moves back to
        ' Ymd when it is earlier, or replaces the '19990101' placeholder.
        strQuery = strQuery & " AND ( bh_chymd > '" & EscapeSqlValue(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        My_EXECUTE(myCon, strQuery, WSREC.DBDir)
        '------------------------------------------------------------------------
        On Error GoTo 0
    End Sub
End Class
