' Converts two order-bundle source tables into bundle header records and numbered bundle entry
' records. mcConvXray reads osradp, sorted so that rows sharing a key are adjacent, writes one
' header per key run and one entry per row. mcConvHotkey reads Ohotkey and writes one header per
' row. It then writes either a single entry or one entry per matching active Ohotkeys detail row,
' sending hy_gubun "2" rows to the hmc/hmce inserts and filling up to three codes via HyulSearch
' and brainHyCodeSeek. Both loops update motherForm's progress bar and sub label and call DoEvents
' on every row so the form stays responsive.
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.modCalculateStructure
Imports pelnodexModComRecord.modComRecord

Imports pelnodexModCommon.modCommon
Imports GrapeCity.Spreadsheet

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "방사선 묶음코드 변환"
    ''' <summary>
    ''' A header is written only when the normalized key differs from the previous row's key, so the
    ''' ORDER BY determines grouping: the same key appearing in two non-adjacent positions of the
    ''' sort produces two header inserts.
    ''' </summary>
    Private Sub mcConvXray(ByVal ocsCon As SqlConnection)
        Dim data_set As DataTable
        Dim strQuery As String
        Dim mcRecord As mcRecord
        mcRecord = New mcRecord
        Dim mceRecord As mceRecord
        mceRecord = New mceRecord
        Dim rtCode As String
        Dim recCnt As Integer
        Dim increCnt As Integer
        ' mxCode remembers the last header code written; if a row's key normalizes to an empty
        ' string it compares equal to this initial value, so no header is written for it and its
        ' entry reuses whatever Code mcRecord already holds.
        Dim mxCode As String = ""
        ' Counts entries under the current header; it is reset to 0 whenever a new header is
        ' written, so Dup runs 1, 2, 3 within each bundle.
        Dim dupOldCnt As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        strQuery = " SELECT * FROM osradp "
        strQuery = strQuery + " ORDER BY sradp_bunru1 ASC, sradp_bunru2 ASC, sradp_key ASC "
        data_set = MSSQL_SELECT(ocsCon, strQuery, "")
        ' An empty source table shows a message and leaves without resetting anything beyond the
        ' cleared labels and bar.
        If data_set.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            data_set = Nothing
            Exit Sub
        End If
        recCnt = data_set.Rows.Count
        increCnt = 0

        Dim bunru1 As Integer
        Dim bunru2 As Integer

        Dim momu As String
        For Each table_row As DataRow In data_set.Rows
            System.Windows.Forms.Application.DoEvents()
            increCnt += 1

            bunru1 = table_row("sradp_bunru1")
            bunru2 = table_row("sradp_bunru2")
            ' Only keys longer than 8 characters lose spaces and hyphens: "AB-12 345" (9
            ' characters) becomes "AB12345", while the 8-character "AB-12345" is kept as is.
            rtCode = Trim(Trim(table_row("sradp_key") & ""))
            If Len(rtCode) > 8 Then
                rtCode = Replace(Replace(rtCode, " ", ""), "-", "")
            End If

            If Trim(mxCode) <> Trim(rtCode) Then
                mcRecord.Initialize()
                mcRecord.Code = rtCode

                mcRecord.Jinchal = "00"
                mcRecord.HmCode = "05"

                mcRecord.Myung = GetStr(Trim(table_row("sradp_name") & ""), 0)
                mcRecord.grpCheck = "0"
                mcRecord.Jungji = Trim(table_row("sradp_e_date") & "")
                ' The classification pair read from this row is used for the whole bundle; later
                ' rows of the same key do not revisit the group fields.
                Call xrayMcGroupSave(bunru1, bunru2, mcRecord.Lgroup, mcRecord.LgroupName, mcRecord.Mgroup, mcRecord.MgroupName, mcRecord.Sgroup, mcRecord.SgroupName)
                Call mcTableInsert(mcRecord)
                dupOldCnt = 0
                mxCode = Trim(rtCode)
            End If
            ' For continuation rows mcRecord still holds the last written header, so the label
            ' shows that bundle's code and name.
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & increCnt & "/" & recCnt & ")  => 묶음코드:" & mcRecord.Code & " 묶음명칭:" & mcRecord.Myung

            momu = Trim(table_row("sradp_momu") & "")

            dupOldCnt += 1

            ' Entries link to their header through Code and are ordered by Dup; every radiology
            ' entry is index "A".
            mceRecord.Initialize()
            mceRecord.Code = mcRecord.Code
            mceRecord.Index = "A"
            mceRecord.Dup = dupOldCnt
            mceRecord.ysCode = brainYscodeSeek(momu)
            mceRecord.ilto = "1"
            ' A numeric dosage replaces the default: "0.5" gives 0.5, "0" gives 0 and is forced
            ' back to 1 below, and a non-numeric value leaves "1".
            If IsNumeric(Trim(table_row("sradp_dosage") & "")) = True Then
                mceRecord.ilto = CDbl(Trim(table_row("sradp_dosage") & ""))
            End If
            ' chongto and Haesu are fixed at "1" here, so of the three zero checks below only the
            ' ilto one can change anything in this method.
            mceRecord.chongto = "1"

            mceRecord.Haesu = "1"
            If Val(mceRecord.ilto) = 0 Then
                mceRecord.ilto = 1
            End If
            If Val(mceRecord.Haesu) = 0 Then
                mceRecord.Haesu = 1
            End If
            If Val(mceRecord.chongto) = 0 Then
                mceRecord.chongto = 1
            End If
            mceRecord.Yongbup = ""

            Call mceTableInsert(mceRecord)

            With motherForm.barSub
                ' Percentage of source rows processed, e.g. 3 of 8 gives 37.5, which CLng rounds
                ' to 38.
                .Value = CLng((increCnt / recCnt) * 100)
                .Text = .Value & " %"
            End With
        Next
        data_set = Nothing

    End Sub
#End Region

#Region "묶음코드변환"

    ''' <summary>
    ''' Returns the part before the first "^", e.g. "ABC^12" gives "ABC"; a value without a caret
    ''' comes back unchanged.
    ''' </summary>
    Private Function skCodeSlice(ByVal oCode As String) As String
        Dim Temp As String

        Temp = Split(oCode, "^")(0)
        skCodeSlice = Temp

    End Function

    ''' <summary>
    ''' Looks up one wblom row by numeric id and returns its trimmed blom_edi; a missing row, or a
    ''' null column turned into "" by the concatenation, both give an empty string.
    ''' </summary>
    Private Function brainHyCodeSeek(ByVal msCon As SqlConnection, ByVal Blom As Integer) As String
        Dim strQuery As String
        Dim dbTable As DataTable

        strQuery = " SELECT * FROM wblom "
        strQuery = strQuery + " WHERE blom_id = " & Blom & " "
        dbTable = MSSQL_SELECT(msCon, strQuery, "")
        If dbTable.Rows.Count < 1 Then
            brainHyCodeSeek = ""
        Else
            brainHyCodeSeek = Trim(dbTable.Rows(0)("blom_edi") & "")

        End If
    End Function


    ''' <summary>
    ''' Fills the three ByRef slots from wodamb rows in odamb_seq order, skipping empty codes; a
    ''' slot that is already non-empty on entry is never overwritten except the third, which takes
    ''' each code after the first two slots are full, so the last one found wins.
    ''' </summary>
    Private Sub HyulSearch(ByVal msCon As SqlConnection, ByVal blomCon As String, ByRef hyCode1 As String, ByRef hyCode2 As String, ByRef hyCode3 As String)
        Dim data_set As DataTable
        Dim strQuery As String
        Dim Bseq As Integer
        strQuery = " SELECT odamb_blom, odamb_seq FROM wodamb "
        ' Val turns a non-numeric blomCon into 0, which then selects rows with odamb_key = 0.
        strQuery = strQuery + " WHERE odamb_key = " & Val(blomCon) & " "
        strQuery = strQuery + " ORDER BY odamb_seq "
        data_set = MSSQL_SELECT(msCon, strQuery, "")
        If data_set.Rows.Count < 1 Then
            data_set = Nothing
            Exit Sub
        End If
        Dim blomCode As String

        For Each table_row As DataRow In data_set.Rows
            Bseq = table_row("odamb_blom")
            blomCode = brainHyCodeSeek(msCon, Bseq)
            If Trim(blomCode) <> "" Then
                If Trim(hyCode1) = "" Then
                    hyCode1 = blomCode
                ElseIf Trim(hyCode2) = "" Then
                    hyCode2 = blomCode
                Else
                    hyCode3 = blomCode
                End If
            End If
        Next
        data_set = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the radiology conversion, each Ohotkey row becomes its own header, so no grouping by
    ''' adjacency is needed here.
    ''' </summary>
    Private Sub mcConvHotkey(ByVal msCon As SqlConnection, ByVal ocsCon As SqlConnection)
        Dim data_set As DataTable
        Dim strQuery As String
        Dim data_set1 As DataTable
        Dim strQuery1 As String
        Dim mcRecord As mcRecord
        Dim mceRecord As mceRecord

        Dim rtCode As String
        Dim recCnt As Integer
        Dim increCnt As Integer
        Dim dupCnt As Integer = 0
        Dim hotkeyKey As Integer
        Dim hotkeyCnt As Integer

        mcRecord = New mcRecord
        mceRecord = New mceRecord
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        strQuery = " SELECT * FROM Ohotkey "
        strQuery = strQuery + " ORDER BY hotkey_gubun ASC, hotkey_cnt ASC, hotkey_key ASC "


        data_set = MSSQL_SELECT(ocsCon, strQuery, "")
        If data_set.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
            data_set = Nothing
            Exit Sub
        End If
        recCnt = data_set.Rows.Count
        increCnt = 0

        Dim hy_gubun As String
        Dim deptNo As String
        Dim hotkeyCode As String
        Dim hotkeyGubun As String
        Dim hotkeysMomu As String
        Dim hotkeyBlom As String


        For Each table_row As DataRow In data_set.Rows
            System.Windows.Forms.Application.DoEvents()
            increCnt += 1

            hy_gubun = Trim(table_row("hotkey_hy_gubun") & "")
            deptNo = Trim(table_row("hotkey_dept") & "")
            hotkeyKey = table_row("hotkey_key")
            hotkeyCode = Trim(table_row("hotkey_code") & "")
            hotkeyGubun = Trim(table_row("hotkey_gubun") & "")
            hotkeyCnt = table_row("hotkey_cnt")

            ' Builds the header code from key and count, e.g. key 7 and count 12 give "H007_012";
            ' values above 999 simply print more digits.
            rtCode = "H" & Format(hotkeyKey, "000") & "_" & Format(hotkeyCnt, "000")
            mcRecord.Initialize()
            mcRecord.Code = rtCode

            mcRecord.Jinchal = "00"
            mcRecord.HmCode = "99"

            mcRecord.Myung = GetStr(Trim(table_row("hotkey_name") & ""), 0)
            mcRecord.grpCheck = "0"
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & increCnt & "/" & recCnt & ")  => 묶음코드:" & mcRecord.Code & " 묶음명칭:" & mcRecord.Myung
            '20141118 추가
            Select Case Trim(hy_gubun)
                ' A hy_gubun of "2" sends both the header and all of its entries below to the
                ' hmc/hmce inserts; any other value uses the regular tables.
                Case "2" '치매
                    Call hmcTableInsert(mcRecord)
                Case Else
                    Call mcTableInsert(mcRecord)
            End Select

            Select Case Trim(hotkeyGubun)
                ' Gubun "0" means the hotkey is a single item: one index "B" entry with Dup 1, the
                ' code cut at "^", zero quantities and no detail lookup.
                Case "0"
                    mceRecord.Initialize()
                    mceRecord.Code = mcRecord.Code
                    mceRecord.Dup = 1
                    mceRecord.Index = "B"
                    mceRecord.ysCode = skCodeSlice(hotkeyCode)
                    mceRecord.Gupyeo = ""
                    mceRecord.ilto = 0
                    mceRecord.chongto = 0
                    mceRecord.Haesu = 0
                    mceRecord.Yongbup = ""
                    If Trim(hy_gubun) = "2" Then
                        Call hmceTableInsert(mceRecord)
                    Else
                        Call mceTableInsert(mceRecord)
                    End If
                Case Else
                    ' dupCnt restarts for each header; if no active detail rows match, the header
                    ' stays without entries.
                    dupCnt = 0
                    strQuery1 = " SELECT * FROM Ohotkeys "
                    strQuery1 = strQuery1 + " WHERE hotkeys_dept = " & Val(deptNo) & " "
                    strQuery1 = strQuery1 + " AND hotkeys_key = " & hotkeyKey & " "
                    ' Single quotes are doubled so the code can sit inside the quoted SQL literal.
                    strQuery1 = strQuery1 + " AND hotkeys_code = '" & Replace(hotkeyCode, "'", "''") & "' "
                    ' Only detail rows whose end date is the open-ended '99991231' are taken.
                    strQuery1 = strQuery1 + " AND hotkeys_edate = '99991231' "
                    strQuery1 = strQuery1 + " ORDER BY hotkeys_cnt ASC "
                    data_set1 = MSSQL_SELECT(ocsCon, strQuery1, "")
                    If data_set1.Rows.Count < 1 Then
                        data_set1 = Nothing
                    Else
                        For Each table_row1 As DataRow In data_set1.Rows
                            System.Windows.Forms.Application.DoEvents()
                            Dim hotkeysGubun As String = Trim(table_row1("hotkeys_gubun") & "")
                            hotkeysMomu = Trim(table_row1("hotkeys_momu") & "")
                            hotkeyBlom = Trim(table_row1("hotkeys_blom_con") & "")
                            dupCnt += 1
                            mceRecord.Initialize()
                            mceRecord.Code = mcRecord.Code
                            mceRecord.Dup = dupCnt
                            ' Detail gubun "0" yields an index "B" code entry; "8" yields an index
                            ' "A" note entry with no code and the detail name stored in Chamgo;
                            ' any other value yields an index "A" entry with dosage, days and
                            ' times.
                            Select Case Trim(hotkeysGubun)
                                Case "0"
                                    mceRecord.Index = "B"
                                    mceRecord.ysCode = skCodeSlice(hotkeysMomu)
                                    mceRecord.Gupyeo = ""
                                    mceRecord.ilto = 0
                                    mceRecord.chongto = 0
                                    mceRecord.Haesu = 0
                                    mceRecord.Yongbup = ""
                                Case "8"
                                    mceRecord.Index = "A"
                                    mceRecord.ysCode = ""
                                    mceRecord.Chamgo = GetStr(Trim(table_row1("hotkeys_name") & ""), 0)
                                    mceRecord.Gupyeo = ""
                                    mceRecord.ilto = 0
                                    mceRecord.chongto = 0
                                    mceRecord.Haesu = 0
                                    mceRecord.Yongbup = ""
                                Case Else
                                    mceRecord.Index = "A"
                                    mceRecord.ysCode = brainYscodeSeek(hotkeysMomu)
                                    mceRecord.ilto = "1"
                                    ' Each quantity defaults to "1" and takes a numeric column
                                    ' when present; Int truncates days and times, so "2.7" gives 2
                                    ' and "0.5" gives 0, which the zero checks below then force
                                    ' back to 1.
                                    If IsNumeric(Trim(table_row1("hotkeys_dosage") & "")) = True Then
                                        mceRecord.ilto = CSng(Trim(table_row1("hotkeys_dosage") & ""))
                                    End If
                                    mceRecord.chongto = "1"
                                    If IsNumeric(Trim(table_row1("hotkeys_day") & "")) = True Then
                                        mceRecord.chongto = Int(Trim(table_row1("hotkeys_day") & ""))
                                    End If
                                    mceRecord.Haesu = "1"
                                    If IsNumeric(Trim(table_row1("hotkeys_times") & "")) = True Then
                                        mceRecord.Haesu = Int(Trim(table_row1("hotkeys_times") & ""))
                                    End If
                                    If Val(mceRecord.ilto) = 0 Then
                                        mceRecord.ilto = 1
                                    End If
                                    If Val(mceRecord.Haesu) = 0 Then
                                        mceRecord.Haesu = 1
                                    End If
                                    If Val(mceRecord.chongto) = 0 Then
                                        mceRecord.chongto = 1
                                    End If
                                    ' bigub "1" maps to Gupyeo "2" and "2" to "3"; any other value
                                    ' leaves Gupyeo as Initialize set it.
                                    Select Case Trim(table_row1("hotkeys_bigub") & "")
                                        Case "1"
                                            mceRecord.Gupyeo = "2"
                                        Case "2"
                                            mceRecord.Gupyeo = "3"
                                    End Select
                                    mceRecord.Yongbup = GetStr(Trim(table_row1("hotkeys_usag") & ""), 0)
                            End Select

                            Select Case Trim(hy_gubun)
                                Case "2"
                                    ' The code lookup runs only for hy_gubun "2" rows whose
                                    ' hotkeys_blom_con is a positive number, writing straight into
                                    ' the entry's Hyul1 to Hyul3 before the insert.
                                    If Val(hotkeyBlom) > 0 Then
                                        Call HyulSearch(msCon, hotkeyBlom, mceRecord.Hyul1, mceRecord.Hyul2, mceRecord.Hyul3)
                                    End If
                                    Call hmceTableInsert(mceRecord)
                                Case Else
                                    Call mceTableInsert(mceRecord)
                            End Select
                        Next
                        data_set1 = Nothing
                    End If
            End Select

            ' Progress is measured per Ohotkey header row, so a hotkey with many detail rows holds
            ' the bar at one value while its entries are written.
            With motherForm.barSub
                .Value = CLng((increCnt / recCnt) * 100)
                .Text = .Value & " %"
            End With
        Next
        data_set = Nothing

    End Sub
#End Region
End Class
