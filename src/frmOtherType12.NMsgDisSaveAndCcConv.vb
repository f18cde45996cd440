Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Keeps per-person registration periods in nmsgdis, refreshes insurance (bh), patient (wj) and
    ''' sw rows, and converts symptom names from the SQL Server table select_pre into cc rows.
    ''' Writes go through myCon with WSREC.DBDir, and the REPLACE INTO and LIMIT statements use
    ''' MySQL syntax. nMsgDisSave either closes an open period or parses a fixed-position
    ''' registration string and inserts or adjusts periods. bhUpdate and injukUpdate set jongbl and
    ''' visit dates from one visit. ccConv reports progress on motherForm. The person number is
    ''' matched through Decryptsql and stored through Encryptsql, so lookups compare against the
    ''' plain value.
    ''' </summary>
    Private Sub nMsgDisSave(ndisIndex As String, ndisJumin As String, ndisSuname As String, disRegPrson As String, Inymd As String, Ymd As String, Optional Yuhyung As String = "")
        Dim NDiscdate, NDisSkiNo, NDisgumu, NDisgbun As String
        Dim a(5) As String
        Dim b(14) As String
        Dim i As Integer
        Dim mySql As String
        Dim mydataTable As DataTable
        Dim tmpSymd, tmpEymd, oldSymd As String

        ' With no registration string, the only possible action is to end a period that covers
        ' Inymd.
        If Trim(disRegPrson) = "" Then
            ' Inymd is formatted with dashes so IsDate can check it, and anything that is not a
            ' valid date leaves the method with nothing written.
            If Not IsDate(Format(Val(Inymd), "0000-00-00")) Then Exit Sub

            ' A failing update is ignored and the method still returns normally.
            On Error Resume Next
            Select Case UCase(ndisIndex)
                Case "1", "3"
                    ' For types 1 and 3, a visit with Yuhyung "04" leaves the periods unchanged.
                    If Trim(Yuhyung) = "04" Then
                    Else
                        ' Ends the period containing Inymd at Inymd. The strict eymd > Inymd keeps
                        ' a period that already ends there from being touched.
                        mySql = " UPDATE nmsgdis SET "
                        mySql = mySql & " ndis_eymd = '" & Inymd & "' "
                        mySql = mySql & " WHERE ndis_index = '" & ndisIndex & "' "
                        mySql = mySql & " AND " & Decryptsql("ndis_jumin") & " = '" & ndisJumin & "' "
                        mySql = mySql & " AND ndis_symd <= '" & Inymd & "' "
                        mySql = mySql & " AND ndis_eymd > '" & Inymd & "' "
                        Call My_EXECUTE(myCon, mySql, WSREC.DBDir)
                    End If
            End Select
            On Error GoTo 0

        Else
            For i = 1 To 5
                a(i) = ""
            Next i

            For i = 1 To 14
                b(i) = ""
            Next i

            NDiscdate = ""
            ' The default "0" is written to ndis_gongsang for types that carry no marker in the
            ' string.
            NDisSkiNo = "0"
            NDisgbun = ""
            NDisgumu = ""

            NDisgbun = ""
            ' Each type reads its own fixed-column layout from disRegPrson, and dates are
            ' eight-character slices. Mid returns "" past the end of the string, so short strings
            ' leave fields blank instead of failing.
            Select Case UCase(ndisIndex)
                Case "1"
                    ' Type 1: column 1 is the marker, columns 5–12 the start and 13–20 the end,
                    ' then five 5-character codes. For example, code 3 starts at 21 + 2×5 = 31.
                    NDisSkiNo = UCase(Mid(disRegPrson, 1, 1))
                    tmpSymd = Mid(disRegPrson, 5, 8)
                    tmpEymd = Mid(disRegPrson, 13, 8)
                    ' A blank end means the period stays open, and it gets the far-future end so
                    ' range checks still match.
                    If Trim(tmpEymd) = "" Then tmpEymd = "99991231"
                    For i = 1 To 5
                        a(i) = Mid(disRegPrson, 21 + (i - 1) * 5, 5)
                    Next
                ' Type 2 keeps a blank end as blank, unlike types 1, 3, 4 and 5.
                Case "2"
                    NDiscdate = Mid(disRegPrson, 1, 4)
                    NDisgumu = Mid(disRegPrson, 5, 15)
                    tmpSymd = Mid(disRegPrson, 20, 8)
                    tmpEymd = Mid(disRegPrson, 28, 8)
                Case "3"
                    NDisSkiNo = UCase(Mid(disRegPrson, 1, 1))
                    tmpSymd = Mid(disRegPrson, 5, 8)
                    tmpEymd = Mid(disRegPrson, 13, 8)
                    If Trim(tmpEymd) = "" Then tmpEymd = "99991231"
                    ' Type 3 keeps one classification character at column 21 instead of codes.
                    NDisgbun = Mid(disRegPrson, 21, 1)
                Case "4"
                    NDiscdate = Mid(disRegPrson, 1, 4)
                    NDisgumu = Mid(disRegPrson, 5, 15)
                    tmpSymd = Mid(disRegPrson, 20, 8)
                    tmpEymd = Mid(disRegPrson, 28, 8)
                    If Trim(tmpEymd) = "" Then tmpEymd = "99991231"
                    For i = 1 To 5
                        ' Types 4 and 5 shift the codes to column 36 because the 4-character code
                        ' and 15-character number come first. Code 5 starts at 36 + 20 = 56.
                        a(i) = Mid(disRegPrson, 36 + (i - 1) * 5, 5)
                    Next
                Case "5"
                    NDiscdate = Mid(disRegPrson, 1, 4)
                    NDisgumu = Mid(disRegPrson, 5, 15)
                    tmpSymd = Mid(disRegPrson, 20, 8)
                    tmpEymd = Mid(disRegPrson, 28, 8)
                    If Trim(tmpEymd) = "" Then tmpEymd = "99991231"
                    For i = 1 To 5
                        a(i) = Mid(disRegPrson, 36 + (i - 1) * 5, 5)
                    Next

                Case "6"
                    ' Types 6 and 8 have only a start and are always open-ended. Type 7 also
                    ' carries an end in columns 9–16.
                    tmpSymd = Microsoft.VisualBasic.Left(disRegPrson, 8)
                    tmpEymd = "99991231"

                Case "7"
                    tmpSymd = Microsoft.VisualBasic.Left(disRegPrson, 8)
                    tmpEymd = Mid(disRegPrson, 9, 8)

                Case "8"
                    tmpSymd = Microsoft.VisualBasic.Left(disRegPrson, 8)
                    tmpEymd = "99991231"

                Case Else
                    ' An unknown type writes nothing.
                    Exit Sub
            End Select

            ' An existing period with the same type, person and start date is updated in place
            ' rather than duplicated.
            mySql = " SELECT * FROM nmsgdis "
            mySql = mySql & " WHERE ndis_index = '" & ndisIndex & "' "
            mySql = mySql & " AND " & Decryptsql("ndis_jumin") & " = '" & ndisJumin & "' "
            mySql = mySql & " AND ndis_symd = '" & tmpSymd & "' "
            mydataTable = My_SELECT(myCon, mySql, WSREC.DBDir)

            If mydataTable.Rows.Count < 1 Then
                mydataTable.Dispose()
                mydataTable = Nothing

                ' Without an exact match, a period that covers the new start is found so it can be
                ' ended before the new one is added.
                mySql = " SELECT * FROM nmsgdis "
                mySql = mySql & " WHERE ndis_index = '" & ndisIndex & "' "
                mySql = mySql & " AND " & Decryptsql("ndis_jumin") & " = '" & ndisJumin & "' "
                mySql = mySql & " AND ndis_symd <= '" & tmpSymd & "' "
                mySql = mySql & " AND ndis_eymd > '" & tmpSymd & "' "
                mydataTable = My_SELECT(myCon, mySql, WSREC.DBDir)

                If mydataTable.Rows.Count < 1 Then
                    ' REPLACE INTO inserts the row, or replaces any row that collides with it on a
                    ' unique key.
                    mySql = " REPLACE INTO nmsgdis "
                    mySql = mySql & " ( ndis_index, ndis_jumin, ndis_symd, ndis_eymd, ndis_suname, ndis_specialkiho, ndis_gongsang, ndis_jongbl, ndis_number, ndis_skcode1, ndis_skcode2, ndis_skcode3, "
                    mySql = mySql & " ndis_skcode4, ndis_skcode5, ndis_jymd01, ndis_jymd02, ndis_jymd03, ndis_jymd04, ndis_jymd05, ndis_jymd06, ndis_jymd07, ndis_jymd08, ndis_jymd09, ndis_jymd10, "
                    mySql = mySql & " ndis_jymd11, ndis_jymd12, ndis_jymd13, ndis_jymd14, ndis_etc1, ndis_etc2, ndis_etc3, ndis_etc4, ndis_etc5 )  "
                    mySql = mySql & " VALUES ( "
                    mySql = mySql & " '" & ndisIndex & "', " & Encryptsql(ndisJumin) & ", '" & tmpSymd & "', '" & tmpEymd & "', '" & ndisSuname & "', "
                    mySql = mySql & " '" & NDiscdate & "', '" & NDisSkiNo & "', '" & NDisgbun & "', '" & NDisgumu & "', '" & a(1) & "', '" & a(2) & "', '" & a(3) & "', "
                    mySql = mySql & " '" & a(4) & "', '" & a(5) & "', '" & b(1) & "', '" & b(2) & "', '" & b(3) & "', '" & b(4) & "', '" & b(5) & "', '" & b(6) & "', "
                    mySql = mySql & " '" & b(7) & "', '" & b(8) & "', '" & b(9) & "', '" & b(10) & "', '" & b(11) & "', '" & b(12) & "', '" & b(13) & "', '" & b(14) & "', "
                    mySql = mySql & " '', '', '', '', '' ) "
                    Call My_EXECUTE(myCon, mySql, WSREC.DBDir)
                Else
                    On Error Resume Next

                    ' Only the first covering row is closed, at the new start date, so the old and
                    ' new periods meet without overlapping.
                    oldSymd = Trim(mydataTable.Rows(0).Item("ndis_symd") & "")

                    ' The stored start is matched instead of tmpSymd, because the covering row
                    ' starts earlier than the new period.
                    mySql = " UPDATE nmsgdis SET "
                    mySql = mySql & " ndis_eymd = '" & tmpSymd & "', "
                    mySql = mySql & " ndis_suname = '" & ndisSuname & "' "
                    mySql = mySql & " WHERE ndis_index = '" & ndisIndex & "' "
                    mySql = mySql & " AND " & Decryptsql("ndis_jumin") & " = '" & ndisJumin & "' "
                    mySql = mySql & " AND ndis_symd = '" & oldSymd & "' "
                    Call My_EXECUTE(myCon, mySql, WSREC.DBDir)

                    ' Same column list and values as the insert above. The closing update must run
                    ' first, or the old period would still overlap the new one.
                    mySql = " REPLACE INTO nmsgdis "
                    mySql = mySql & " ( ndis_index, ndis_jumin, ndis_symd, ndis_eymd, ndis_suname, ndis_specialkiho, ndis_gongsang, ndis_jongbl, ndis_number, ndis_skcode1, ndis_skcode2, ndis_skcode3, "
                    mySql = mySql & " ndis_skcode4, ndis_skcode5, ndis_jymd01, ndis_jymd02, ndis_jymd03, ndis_jymd04, ndis_jymd05, ndis_jymd06, ndis_jymd07, ndis_jymd08, ndis_jymd09, ndis_jymd10, "
                    mySql = mySql & " ndis_jymd11, ndis_jymd12, ndis_jymd13, ndis_jymd14, ndis_etc1, ndis_etc2, ndis_etc3, ndis_etc4, ndis_etc5 )  "
                    mySql = mySql & " VALUES ( "
                    mySql = mySql & " '" & ndisIndex & "', " & Encryptsql(ndisJumin) & ", '" & tmpSymd & "', '" & tmpEymd & "', '" & ndisSuname & "', "
                    mySql = mySql & " '" & NDiscdate & "', '" & NDisSkiNo & "', '" & NDisgbun & "', '" & NDisgumu & "', '" & a(1) & "', '" & a(2) & "', '" & a(3) & "', "
                    mySql = mySql & " '" & a(4) & "', '" & a(5) & "', '" & b(1) & "', '" & b(2) & "', '" & b(3) & "', '" & b(4) & "', '" & b(5) & "', '" & b(6) & "', "
                    mySql = mySql & " '" & b(7) & "', '" & b(8) & "', '" & b(9) & "', '" & b(10) & "', '" & b(11) & "', '" & b(12) & "', '" & b(13) & "', '" & b(14) & "', "
                    mySql = mySql & " '', '', '', '', '' ) "
                    Call My_EXECUTE(myCon, mySql, WSREC.DBDir)
                    On Error GoTo 0
                End If
            Else
                On Error Resume Next
                ' The start date stays the key, so only the descriptive fields, the end and the
                ' name change.
                mySql = " UPDATE nmsgdis SET "
                mySql = mySql & " ndis_specialkiho = '" & NDiscdate & "', "
                mySql = mySql & " ndis_gongsang = '" & NDisSkiNo & "', "
                mySql = mySql & " ndis_jongbl = '" & NDisgbun & "', "
                mySql = mySql & " ndis_number = '" & NDisgumu & "', "
                mySql = mySql & " ndis_eymd = '" & tmpEymd & "', "
                mySql = mySql & " ndis_suname = '" & ndisSuname & "' "
                mySql = mySql & " WHERE ndis_index = '" & ndisIndex & "' "
                mySql = mySql & " AND " & Decryptsql("ndis_jumin") & " = '" & ndisJumin & "' "
                mySql = mySql & " AND ndis_symd = '" & tmpSymd & "' "
                Call My_EXECUTE(myCon, mySql, WSREC.DBDir)
                On Error GoTo 0
            End If
            mydataTable.Dispose()
            mydataTable = Nothing
        End If
    End Sub

    ''' <summary>
    ''' For each chart of the person, finds the type "05" bh row with the latest bh_chymd before Ymd
    ''' and sets its bh_jongbl.
    ''' </summary>
    Private Sub bhUpdate(Jumin As String, Ymd As String, Jongbl As String)
        Dim bhDtb As DataTable
        Dim mySql As String
        Dim MyChart, beforeChart As String
        Dim Myauto As Double

        beforeChart = ""
        mySql = " SELECT wj_chart, bh_auto FROM wj, bh "
        mySql = mySql & " WHERE wj_chart = bh_chart "
        mySql = mySql & " AND " & Decryptsql("wj_jumin") & " = '" & Jumin & "' "
        mySql = mySql & " AND bh_yuhyung = '05' "
        ' The subquery picks, per chart, the newest type "05" date strictly before Ymd, so a row
        ' on Ymd itself is never chosen.
        mySql = mySql & " AND bh_chymd = ( SELECT bh_chymd FROM bh WHERE bh_chart = wj_chart AND bh_yuhyung = '05' AND bh_chymd < '" & Ymd & "' ORDER BY bh_chymd DESC LIMIT 1 ) "
        ' Rows arrive grouped by chart, which the change check below depends on.
        mySql = mySql & " ORDER BY wj_chart ASC, bh_chymd DESC "
        bhDtb = My_SELECT(myCon, mySql, WSREC.DBDir)

        If bhDtb.Rows.Count < 1 Then
            bhDtb.Dispose()
            bhDtb = Nothing
            Exit Sub
        End If

        For Each bhDR As DataRow In bhDtb.Rows
            MyChart = Trim(bhDR.Item("wj_chart") & "")
            Myauto = bhDR.Item("bh_auto")

            ' Only the first row of each chart is updated. A second row on the same date for that
            ' chart is skipped.
            If Trim(beforeChart) <> Trim(MyChart) Then
                mySql = " UPDATE bh SET "
                mySql = mySql & " bh_jongbl = '" & Jongbl & "' "
                ' bh_auto is numeric, so it is written without quotes.
                mySql = mySql & " WHERE bh_auto = " & Myauto & " "
                Call My_EXECUTE(myCon, mySql, WSREC.DBDir)

                beforeChart = Trim(MyChart)
            End If
        Next

        bhDtb.Dispose()
        bhDtb = Nothing
    End Sub

    ''' <summary>
    ''' Reads every select_pre row from SQL Server and inserts one cc record per row, with group
    ''' "01" and no category.
    ''' </summary>
    Private Sub ccConv(msCon As SqlConnection)
        Dim mssql As String
        Dim cctable As DataTable

        Dim totCnt, procCnt As Integer
        Dim ccR As modOtherStructure.ccRecord

        ccR = New modOtherStructure.ccRecord

        motherForm.barsub.value = 0
        motherForm.lblinfomain.text = ""
        motherForm.lblinfosub.text = ""
        Call TableExist(myCon, "", WSREC.DBDir, "cc", True)

        mssql = " SELECT * FROM select_pre "
        cctable = MSSQL_SELECT(msCon, mssql)

        ' An empty source shows a notice and returns before any insert.
        If cctable.Rows.Count < 1 Then
            MsgBox("주요증상 자료가 없습니다.!!", vbInformation, "예시 회사 (주)")
            cctable = Nothing
            Exit Sub
        End If

        totCnt = cctable.Rows.Count
        procCnt = 0
        For Each ccDTR As DataRow In cctable.Rows
            Application.DoEvents()
            procCnt = procCnt + 1
            ' ccR is reused, so it is cleared for every row.
            ccR.Initialize()

            ccR.Gubun = "01"
            ccR.Code = Trim(ccDTR.Item("code") & "")
            ccR.Bunryu = ""
            ccR.Myung = SqlStr(Trim(ccDTR.Item("nm") & ""), 0)

            motherForm.lblinfosub.text = "증상 변환 (" & procCnt & "/" & totCnt & ") "
            Call ccTableInsert(ccR)
            With motherForm.barsub
                ' Whole-percent progress: 1 of 3 rows gives 33.3, which CLng rounds to 33.
                .value = CLng(procCnt / totCnt * 100)
                .text = .value & " %"
            End With
        Next

        cctable = Nothing
        MsgBox("증상 변환이 완료되었습니다.!!", vbInformation, "예시 회사 (주)")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Moves the chart's first and last visit dates, and the sw and bh dates, to take in this
    ''' visit. Every update's failure is ignored.
    ''' </summary>
    Private Sub injukUpdate(jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        Dim mySql As String

        On Error Resume Next
        ' The first-visit date is set when it still holds the placeholder value or is later than
        ' this visit. The string comparison orders dates only when all values share one
        ' fixed-width form.
        mySql = " UPDATE wj SET "
        mySql = mySql & " wj_fymd = '" & jrR.Ymd & "' "
        mySql = mySql & " WHERE wj_chart = '" & jrR.Chart & "' "
        mySql = mySql & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & jrR.Ymd & "' ) "
        Call My_EXECUTE(myCon, mySql, WSREC.DBDir)

        ' Jinchal and kwamok follow the last visit, so they change only when this visit is newer
        ' or no last visit is recorded.
        mySql = " UPDATE wj SET "
        mySql = mySql & " wj_jinchal = '" & jrR.Jinchal & "', "
        mySql = mySql & " wj_kwamok = '" & jrR.Kwamok & "', "
        mySql = mySql & " wj_lymd = '" & jrR.Ymd & "' "
        mySql = mySql & " WHERE wj_chart = '" & jrR.Chart & "' "
        mySql = mySql & " AND ( wj_lymd < '" & jrR.Ymd & "' OR wj_lymd = '') "
        Call My_EXECUTE(myCon, mySql, WSREC.DBDir)

        mySql = " UPDATE wj SET "
        mySql = mySql & " wj_lymd = '" & jrR.Ymd & "' "
        mySql = mySql & " WHERE wj_chart = '" & jrR.Chart & "' "
        mySql = mySql & " AND ( wj_lymd = '' OR wj_lymd < '" & jrR.Ymd & "' ) "
        Call My_EXECUTE(myCon, mySql, WSREC.DBDir)

        ' sw takes this visit's insurance type, jongbl and insured name under the same newer-visit
        ' condition.
        mySql = " UPDATE sw SET "
        mySql = mySql & " bh_yuhyung = '" & jrR.Yuhyung & "', "
        mySql = mySql & " bh_jongbl = '" & jrR.Jongbl & "', "
        mySql = mySql & " bh_piboname = '" & jrR.Piboname & "', "
        mySql = mySql & " wj_lymd = '" & jrR.Ymd & "' "
        mySql = mySql & " WHERE wj_chart = '" & jrR.Chart & "' "
        mySql = mySql & " AND ( wj_lymd < '" & jrR.Ymd & "' OR wj_lymd = '' ) "
        Call My_EXECUTE(myCon, mySql, WSREC.DBDir)

        ' Within the same insurance type, bh_chymd moves earlier to this visit, or replaces the
        ' placeholder value.
        mySql = " UPDATE bh SET "
        mySql = mySql & " bh_chymd = '" & jrR.Ymd & "' "
        mySql = mySql & " WHERE bh_chart = '" & jrR.Chart & "' "
        mySql = mySql & " AND bh_yuhyung = '" & jrR.Yuhyung & "' "
        mySql = mySql & " AND ( bh_chymd > '" & jrR.Ymd & "' OR bh_chymd = '19990101') "
        Call My_EXECUTE(myCon, mySql, WSREC.DBDir)
        On Error GoTo 0
    End Sub

End Class
