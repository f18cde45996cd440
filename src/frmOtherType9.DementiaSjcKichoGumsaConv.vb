' Copies rows from SQL Server tables (dbchart, dbinfor) into MySQL tables on the shared myCon
' connection: dementia test scores, per-patient memos and basic vital measurements. Each
' conversion method resets motherForm's progress bar and labels, calls TableExist for its target
' table, reads every source row ordered by 등록번호, and maps that number to a chart through
' epChartSeek. Rows with no chart are skipped. The rest go to a table-specific insert helper while
' DoEvents keeps the form responsive. injukUpdate separately pushes first and last visit dates and
' related fields from a jrRecord into the wj, sw and bh tables.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure
Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts KMMSE rows not marked deleted into dementiaresultlist records. Each record is fixed
    ''' to Saup "01" and Weibgu "1", and an admission date and bsCode are filled in when one matches
    ''' the test date.
    ''' </summary>
    Private Sub dementiaResultListConv(ByVal msCon As SqlConnection)
        Dim SqlStr As String
        Dim sT As DataTable
        Dim i As Integer, rCount As Integer
        Dim myRec As modOtherStructure.dementiaResultList
        Dim vPno As String = ""
        Dim vGubun As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        pelnodexModCommon.modCommon.TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "dementiaresultlist", True)

        SqlStr = " SELECT * FROM dbchart..KMMSE "
        SqlStr = SqlStr & " WHERE 삭제 = '' "
        SqlStr = SqlStr & " ORDER BY 등록번호 ASC, 작성일 ASC "
        sT = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        ' With no source rows the user is told and the method returns before any insert; the
        ' progress bar stays at the zero set above.
        If sT.Rows.Count < 1 Then
            MsgBox("치매검사결과 자료가 없습니다.!!", vbOKOnly + vbInformation, "한 빛 메 디 (주)")
            sT = Nothing
            Exit Sub
        End If
        rCount = sT.Rows.Count
        i = 0
        For Each rs As DataRow In sT.Rows
            Application.DoEvents()
            i = i + 1
            vPno = Trim(rs("등록번호") & "")
            ' A blank registration number or an unknown chart skips the row, but the counter and
            ' the progress bar still advance for it.
            If Trim(vPno) <> "" Then
                myRec.Initialize()
                myRec.Auto = 0
                myRec.jrAuto = 0
                myRec.Check = ""
                myRec.Saup = "01"
                myRec.Weibgu = "1"
                myRec.Chart = epChartSeek(vPno)
                If Trim(myRec.Chart) <> "" Then
                    myRec.Symd = Replace(Trim(rs("작성일") & ""), "-", "")
                    ' Symd is the dashed 작성일 with its dashes removed, e.g. YYYYMMDD. Val and the
                    ' "0000-00-00" mask rebuild the dashed form so IsDate can validate it, and
                    ' only valid dates are converted.
                    If IsDate(Format(Val(myRec.Symd), "0000-00-00")) = True Then
                        ' The end date is six calendar months after the test date, written back in
                        ' yyyyMMdd form.
                        myRec.Eymd = Format(DateAdd("m", 6, Format(Val(myRec.Symd), "0000-00-00")), "yyyyMMdd")
                        ' The same vGubun variable is passed here and to AgeCalculate below, so
                        ' the age calculation sees whatever value this lookup leaves in it.
                        myRec.Suname = wjSunameSeek(myRec.Chart, myRec.Sex, vGubun)
                        ' Only the first three characters of AgeCalculate's result are kept, and
                        ' Val reads their leading digits. A result such as "45 ..." therefore
                        ' gives 45.
                        myRec.Age = Val(Strings.Left(pelnodexModCommon.modCommon.AgeCalculate(myRec.Symd, vGubun), 3))
                        myRec.bsCode = ""
                        myRec.MMSE = Trim(rs("KMMSE총점") & "")
                        myRec.CDR = Trim(rs("CDR") & "")
                        myRec.GDS = Trim(rs("GDS") & "")
                        myRec.Nurse = ""
                        myRec.Dc = "0"
                        myRec.inDate = Format(CDate(Trim(rs("등록일시") & "")), "yyyyMMddHHmmss")
                        myRec.inUser = Trim(rs("등록") & "")
                        ' bsCode is looked up only when an admission date matching Symd is found;
                        ' otherwise it keeps the empty value set above.
                        myRec.Ibymd = ibymdSeekFromDate(myRec.Chart, myRec.Symd, "", myRec.itAuto, "")
                        If Trim(myRec.Ibymd) <> "" Then
                            myRec.bsCode = pelnodexModCommon.modCommon.bsCodeSeek(pelnodexModCommon.modCommon.myCon, myRec.Chart, myRec.Ibymd, myRec.Symd, "")
                        End If
                        motherForm.lblInfoSub.Text = "치매검사결과 자료변환 (" & i & "/" & rCount & ") => 차트번호:" & myRec.Chart & " 수진자명:" & myRec.Suname & " 입력일자" & myRec.Symd
                        drlTableInsert(myRec)
                    End If
                End If
            End If
            With motherForm.barSub
                ' Percentage of rows processed, rounded by CLng: row 1 of 3 gives 33.33, stored as
                ' 33, and the last row gives 100.
                .Value = CLng(i / rCount * 100)
                .Text = .Value & " %"
            End With
        Next
        sT = Nothing
        MsgBox("변환이 완료되었습니다.!!", vbOKOnly + vbInformation, "한 빛 메 디 (주)")
    End Sub

    ''' <summary>
    ''' Converts each per-patient common memo into an sjc record with an empty Rtf and empty extra
    ''' fields. Only rows whose registration number maps to a chart are inserted.
    ''' </summary>
    Private Sub sjcConv(ByVal msCon As SqlConnection)
        Dim SqlStr As String
        Dim sT As DataTable
        Dim i As Integer, rCount As Integer
        Dim myRec As modOtherStructure.sjcRecord
        Dim vPno As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        pelnodexModCommon.modCommon.TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "sjc", True)

        SqlStr = " SELECT * FROM dbinfor..환자별공통메모 "
        SqlStr = SqlStr & " ORDER BY 등록번호 ASC "
        sT = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If sT.Rows.Count < 1 Then
            MsgBox("주요증상 자료가 없습니다.!!", vbOKOnly + vbInformation, "한 빛 메 디 (주)")
            sT = Nothing
            Exit Sub
        End If
        rCount = sT.Rows.Count
        i = 0
        For Each rs As DataRow In sT.Rows
            Application.DoEvents()
            i = i + 1
            vPno = Trim(rs("등록번호") & "")
            ' The record is re-initialized on every row, so no field carries over from the
            ' previous patient.
            myRec.Initialize()
            myRec.Index = "0"
            myRec.Chart = epChartSeek(vPno)
            myRec.Jc = pelnodexModCommon.modCommon.GetStr(Trim(rs("메모") & ""), 0)
            myRec.Rtf = ""
            myRec.Etc1 = ""
            myRec.Etc2 = ""
            myRec.Etc3 = ""
            ' Unlike the dementia conversion, the progress bar moves only for rows with a chart,
            ' so it can stop below 100 when trailing rows have none.
            If Trim(myRec.Chart) <> "" Then
                motherForm.lblInfoSub.Text = "주요증상 변환 (" & i & "/" & rCount & ") => 차트번호:" & myRec.Chart
                sjcTableInsert(myRec)
                With motherForm.barSub
                    .Value = CLng(i / rCount * 100)
                    .Text = .Value & " %"
                End With
            End If
        Next
        sT = Nothing
        MsgBox("주요증상 변환이 완료되었습니다.!!", vbOKOnly + vbInformation, "한 빛 메 디 (주)")
    End Sub

    ''' <summary>
    ''' Each source row holds a single 항목/값 pair. Rows for the same chart and 입력일 are merged into
    ''' one kc row, with the item deciding which of kc_1 to kc_6 receives the value.
    ''' </summary>
    Private Sub kichoGumsaConv(ByVal msCon As SqlConnection)
        Dim SqlStr As String
        Dim nUpdate As String = ""
        Dim myRec As modOtherStructure.kichoRecord
        Dim vPno As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        pelnodexModCommon.modCommon.TableExist(pelnodexModCommon.modCommon.myCon, "", pelnodexModCommon.modCommon.WSREC.DBDir, "kc", True)

        SqlStr = " SELECT * FROM dbchart..기초검사자료 "
        SqlStr = SqlStr & " ORDER BY 등록번호 ASC, 순번 ASC "
        Dim sT As DataTable = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, SqlStr, "")
        If sT.Rows.Count < 1 Then
            MsgBox("기초검사 자료가 없습니다.!!", vbOKOnly + vbInformation, "한 빛 메 디 (주)")
            sT = Nothing
            Exit Sub
        End If
        Dim rCount As Integer = sT.Rows.Count
        Dim i As Integer = 0
        For Each rs As DataRow In sT.Rows
            Application.DoEvents()
            Dim vJong As String
            i = i + 1
            vPno = Trim(rs("등록번호") & "")
            vJong = Trim(rs("항목") & "")
            Dim Kc_Data As String = Trim(rs("값") & "")

            myRec.Initialize()
            myRec.Chart = epChartSeek(vPno)
            ' Dashes and colons are stripped so the date and time are stored as plain digit
            ' strings; the date also forms part of the lookup key below.
            myRec.Ymd = Replace(Trim(rs("입력일") & ""), "-", "")
            myRec.kcTime = Replace(Trim(rs("입력시각") & ""), ":", "")

            ' An item name outside these six leaves every Kc field at its initialized value.
            Select Case Trim(vJong)
                Case "몸무게"
                    myRec.Kc_1 = Kc_Data
                Case "체온"
                    myRec.Kc_2 = Kc_Data
                Case "혈압"
                    myRec.Kc_3 = Kc_Data
                Case "BST"
                    myRec.Kc_4 = Kc_Data
                Case "키"
                    myRec.Kc_5 = Kc_Data
                Case "맥박"
                    myRec.Kc_6 = Kc_Data
            End Select
            myRec.Username = Trim(rs("등록") & "")
            ' Rows are processed in 등록번호 then 순번 order. When the same item appears twice on one
            ' date, the later 순번 value overwrites the earlier one.
            If Trim(myRec.Chart) <> "" Then
                motherForm.lblInfoSub.Text = "주요증상 변환 (" & i & "/" & rCount & ") => 차트번호:" & myRec.Chart
                'kc_chart, kc_ymd
                If milaVia.modOtherConversion.kcExist(myRec.Chart, myRec.Ymd) = True Then
                    ' For an existing chart and date row, only the column for this item is set, so
                    ' earlier items on that row are kept. kcTime and Username from this source row
                    ' are not written here.
                    nUpdate = " UPDATE kc SET "
                    Select Case Trim(vJong)
                        Case "몸무게"
                            nUpdate = nUpdate & " kc_1 = '" & MySqlHelper.EscapeString(myRec.Kc_1 & "") & "' "
                        Case "체온"
                            nUpdate = nUpdate & " kc_2 = '" & MySqlHelper.EscapeString(myRec.Kc_2 & "") & "' "
                        Case "혈압"
                            nUpdate = nUpdate & " kc_3 = '" & MySqlHelper.EscapeString(myRec.Kc_3 & "") & "' "
                        Case "BST"
                            nUpdate = nUpdate & " kc_4 = '" & MySqlHelper.EscapeString(myRec.Kc_4 & "") & "' "
                        Case "키"
                            nUpdate = nUpdate & " kc_5 = '" & MySqlHelper.EscapeString(myRec.Kc_5 & "") & "' "
                        Case "맥박"
                            nUpdate = nUpdate & " kc_6 = '" & MySqlHelper.EscapeString(myRec.Kc_6 & "") & "' "
                        Case Else
                            ' An unrecognized item assigns kc_chart to itself, which keeps the
                            ' statement valid while changing nothing.
                            nUpdate = nUpdate & " kc_chart = kc_chart "
                    End Select
                    nUpdate = nUpdate & " WHERE kc_chart = '" & MySqlHelper.EscapeString(myRec.Chart & "") & "' "
                    nUpdate = nUpdate & " AND kc_ymd = '" & MySqlHelper.EscapeString(myRec.Ymd & "") & "' "
                    pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, nUpdate, pelnodexModCommon.modCommon.WSREC.DBDir)
                Else
                    ' The first row for a chart and date is inserted with only its own Kc field
                    ' filled; later items for that date reach it through the UPDATE branch.
                    kcTableInsert(myRec)
                End If
                With motherForm.barSub
                    .Value = CLng(i / rCount * 100)
                    .Text = .Value & " %"
                End With
            End If
        Next
        sT = Nothing
        MsgBox("주요증상 변환이 완료되었습니다.!!", vbOKOnly + vbInformation, "한 빛 메 디 (주)")
    End Sub

    ''' <summary>
    ''' Updates a patient's summary rows from one jrRecord so that earliest dates move earlier and
    ''' latest dates move later. Date strings are compared as text, which orders yyyyMMdd values
    ''' correctly.
    ''' </summary>
    Private Sub injukUpdate(ByVal jrR As clsCalculateStructure.jrRecord)

        ' Any failing statement is skipped and the following updates still run; no error reaches
        ' the caller.
        On Error Resume Next

        ' wj_fymd is replaced when it still holds '19990101' or is later than this record's date,
        ' so it ends at the earliest date seen.
        Dim nUpdate As String = " UPDATE wj SET "
        nUpdate = nUpdate & " wj_fymd = '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' "
        nUpdate = nUpdate & " WHERE wj_chart = '" & MySqlHelper.EscapeString(jrR.Chart & "") & "' "
        nUpdate = nUpdate & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' ) "
        pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, nUpdate, pelnodexModCommon.modCommon.WSREC.DBDir)

        ' Jinchal, Kwamok and the last date are taken from this record only when wj_lymd is empty
        ' or older, so they reflect the most recent visit.
        nUpdate = " UPDATE wj SET "
        nUpdate = nUpdate & " wj_jinchal = '" & MySqlHelper.EscapeString(jrR.Jinchal & "") & "', "
        nUpdate = nUpdate & " wj_kwamok = '" & MySqlHelper.EscapeString(jrR.Kwamok & "") & "', "
        nUpdate = nUpdate & " wj_lymd = '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' "
        nUpdate = nUpdate & " WHERE wj_chart = '" & MySqlHelper.EscapeString(jrR.Chart & "") & "' "
        nUpdate = nUpdate & " AND ( wj_lymd = '' OR wj_lymd < '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' ) "
        pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, nUpdate, pelnodexModCommon.modCommon.WSREC.DBDir)

        nUpdate = " UPDATE wj SET "
        nUpdate = nUpdate & " wj_lymd = '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' "
        nUpdate = nUpdate & " WHERE wj_chart = '" & MySqlHelper.EscapeString(jrR.Chart & "") & "' "
        nUpdate = nUpdate & " AND ( wj_lymd < '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' OR wj_lymd = '') "
        pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, nUpdate, pelnodexModCommon.modCommon.WSREC.DBDir)

        ' The sw row receives this record's Yuhyung, Jongbl and Piboname under the same
        ' most-recent-date condition used for wj.
        nUpdate = " UPDATE sw SET "
        nUpdate = nUpdate & " bh_yuhyung = '" & MySqlHelper.EscapeString(jrR.Yuhyung & "") & "', "
        nUpdate = nUpdate & " bh_jongbl = '" & MySqlHelper.EscapeString(jrR.Jongbl & "") & "', "
        nUpdate = nUpdate & " bh_piboname = '" & MySqlHelper.EscapeString(jrR.Piboname & "") & "', "
        nUpdate = nUpdate & " wj_lymd = '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' "
        nUpdate = nUpdate & " WHERE wj_chart = '" & MySqlHelper.EscapeString(jrR.Chart & "") & "' "
        nUpdate = nUpdate & " AND ( wj_lymd < '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' OR wj_lymd = '' ) "
        pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, nUpdate, pelnodexModCommon.modCommon.WSREC.DBDir)

        ' bh_chymd moves earlier for the chart's row with the matching Yuhyung only, and it also
        ' replaces the '19990101' value.
        nUpdate = " UPDATE bh SET "
        nUpdate = nUpdate & " bh_chymd = '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' "
        nUpdate = nUpdate & " WHERE bh_chart = '" & MySqlHelper.EscapeString(jrR.Chart & "") & "' "
        nUpdate = nUpdate & " AND bh_yuhyung = '" & MySqlHelper.EscapeString(jrR.Yuhyung & "") & "' "
        nUpdate = nUpdate & " AND ( bh_chymd > '" & MySqlHelper.EscapeString(jrR.Ymd & "") & "' OR bh_chymd = '19990101') "
        pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, nUpdate, pelnodexModCommon.modCommon.WSREC.DBDir)

        ' Restores normal error handling before the method returns.
        On Error GoTo 0

    End Sub

End Class
