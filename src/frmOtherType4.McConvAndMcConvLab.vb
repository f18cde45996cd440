' Converts bundle definitions from source tables into bundle header and detail records, using the
' shared record types and insert helpers from the imported modules. mcConv reads wtoia headers and
' their wtoma detail rows. mcConvLab reads oslab headers and their Oslabs detail rows, and sends
' each bundle to either the mc or the hmc tables. For each oslab row, mcConvLab first calls
' labMcGroupSave to write group rows and to fill the header's group fields. Both converters reuse
' one header and one detail record, reset with Initialize for each row, and report progress on
' motherForm's bar and label. xrayMcGroupSave builds a two-level group from two numeric codes.
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports System.Data.SqlClient

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Each wtoia row becomes one header record, and each of its wtoma rows becomes one detail
    ''' record that shares the header's Code.
    ''' </summary>
    Private Sub mcConv(msCon As SqlConnection)
        Dim sSql As String
        Dim mTb As DataTable
        Dim sSubSql As String
        Dim sSubTb As DataTable

        ' These two records are reused for every row, so Initialize must run before any field is
        ' set, or values from the previous row would carry over.
        Dim McRec As mcRecord : McRec = New mcRecord
        Dim MceRec As mceRecord : MceRec = New mceRecord

        Dim sMe As String
        Dim sCdQry As String
        Dim sQty As String

        Dim fromslabCode As String

        Dim TotalCnt As Integer
        Dim AfterCnt As Integer

        Dim Dup As Integer : Dup = 0

        ' Clears the progress display so a run never starts with a previous run's values.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        sSql = " SELECT * FROM wtoia "
        sSql = sSql & " ORDER BY toia_key ASC "
        mTb = MSSQL_SELECT(msCon, sSql, "")
        ' With no source headers, the user gets a message and nothing is inserted.
        If mTb.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            mTb = Nothing
            Exit Sub
        End If

        TotalCnt = mTb.Rows.Count
        AfterCnt = 0
        For Each mRow As DataRow In mTb.Rows
            ' DoEvents lets the form repaint and respond during a long conversion.
            System.Windows.Forms.Application.DoEvents()
            AfterCnt = AfterCnt + 1

            fromslabCode = Trim(mRow("toia_key") & "")

            sMe = Trim(fromslabCode)
            ' Inner spaces are removed only from keys longer than 8 characters; for example, "AB
            ' 12 345" (9 characters) becomes "AB12345", while "AB 12" stays as it is.
            If Len(sMe) > 8 Then
                sMe = Replace(sMe, " ", "")
            End If

            McRec.Initialize()
            McRec.Code = sMe
            McRec.Jinchal = "00"
            McRec.HmCode = "99"
            McRec.Myung = GetStr(Trim(mRow("toia_name") & ""), 0)
            McRec.grpCheck = "0"

            ' The header is inserted before its details, so every detail written below refers to a
            ' Code that already exists.
            mcTableInsert(McRec)

            ' Dup numbers the details within one bundle, starting from 1 again for each header.
            Dup = 0

            sSubSql = " SELECT * FROM wtoma "
            ' Doubling single quotes keeps a key that contains an apostrophe from breaking the
            ' query string.
            sSubSql = sSubSql & " WHERE toma_key = '" & Replace(fromslabCode, "'", "''") & "' "
            ' Sorting by toma_cnt fixes the order of the Dup numbers, so the first detail by count
            ' gets Dup 1.
            sSubSql = sSubSql & " ORDER BY toma_cnt ASC "
            sSubTb = MSSQL_SELECT(msCon, sSubSql, "")
            If sSubTb.Rows.Count < 1 Then
                sSubTb = Nothing
            Else
                For Each sSubRow As DataRow In sSubTb.Rows
                    System.Windows.Forms.Application.DoEvents()

                    sCdQry = Trim(sSubRow("toma_momm") & "")
                    sQty = Trim(sSubRow("toma_bigub") & "")

                    Dup = Dup + 1

                    MceRec.Initialize()
                    MceRec.Code = McRec.Code
                    MceRec.Index = "A"
                    MceRec.Dup = Dup
                    MceRec.ysCode = brainYscodeSeek(sCdQry)
                    ' Each count starts at "1" and is replaced only by a numeric source value; for
                    ' example, a toma_dosage of "0.5" gives 0.5, and "abc" leaves "1".
                    MceRec.ilto = "1"
                    If IsNumeric(Trim(sSubRow("toma_dosage") & "")) = True Then
                        MceRec.ilto = CDbl(Trim(sSubRow("toma_dosage") & ""))
                    End If
                    MceRec.chongto = "1"
                    If IsNumeric(Trim(sSubRow("toma_day") & "")) = True Then
                        MceRec.chongto = CInt(Trim(sSubRow("toma_day") & ""))
                    End If
                    MceRec.Haesu = "1"
                    If IsNumeric(Trim(sSubRow("toma_times") & "")) = True Then
                        MceRec.Haesu = CInt(Trim(sSubRow("toma_times") & ""))
                    End If
                    ' A numeric source value of zero is also turned back into 1, so ilto and Haesu
                    ' are never zero.
                    If Val(MceRec.ilto) = 0 Then
                        MceRec.ilto = 1
                    End If
                    If Val(MceRec.Haesu) = 0 Then
                        MceRec.Haesu = 1
                    End If
                    MceRec.Yongbup = Trim(sSubRow("toma_usag") & "")
                    MceRec.Gupyeo = ""
                    ' Only "1" and "2" are mapped, to "2" and "3"; any other toma_bigub value
                    ' leaves Gupyeo empty.
                    Select Case Trim(sQty)
                        Case "1"
                            MceRec.Gupyeo = "2"
                        Case "2"
                            MceRec.Gupyeo = "3"
                    End Select

                    motherForm.lblInfoSub.Text = "묶음코드변환 (" & AfterCnt & "/" & TotalCnt & ")  => 묶음코드:" & McRec.Code & " 묶음명칭:" & McRec.Myung & " 약수가코드:" & MceRec.ysCode

                    mceTableInsert(MceRec)
                Next sSubRow
                sSubTb = Nothing
            End If

            With motherForm.barSub
                ' The percentage is rounded by CLng; for example, 3 of 8 gives 37.5, which rounds
                ' to 38.
                .Value = CLng((AfterCnt / TotalCnt) * 100)
                .Text = .Value & " %"
            End With
        Next mRow

        mTb = Nothing
    End Sub

    ''' <summary>
    ''' Writes one group row for each OslabPart row that matches the Gubun and Bunru codes. Group
    ''' and GroupName return the values of the last row written, and they are left unchanged when no
    ''' row matches.
    ''' </summary>
    Private Sub labMcGroupSave(ocsCon As SqlConnection, gbSection As String, Gubun As Integer, Bunru As Integer, ByRef Group As String, ByRef GroupName As String)
        Dim sSql As String
        Dim mTb As DataTable
        Dim Record As groupBaseRecord : Record = New groupBaseRecord

        sSql = " SELECT * From OslabPart"
        ' The Integer parameters are joined into the query as text, so 1 becomes '1'.
        sSql = sSql & " WHERE slabpart_gubun = '" & Gubun & "' "
        sSql = sSql & " AND slabpart_bunru = '" & Bunru & "' "
        sSql = sSql & " ORDER BY slabpart_gubun ASC, slabpart_bunru "
        mTb = MSSQL_SELECT(ocsCon, sSql, "")
        If mTb.Rows.Count < 1 Then
            mTb = Nothing
            Exit Sub
        End If

        For Each mRow As DataRow In mTb.Rows
            Record.Initialize()

            Record.Section = gbSection

            ' Section "80" always gets Gubun "99". Other sections map slabpart_gubun "1" to "01"
            ' and "2" to "03", and leave Gubun at its initialized value for any other code.
            Select Case Trim(gbSection)
                Case "80"
                    Record.Gubun = "99"
                Case Else
                    Select Case Trim(mRow("slabpart_gubun") & "")
                        Case "1"
                            Record.Gubun = "01"
                        Case "2"
                            Record.Gubun = "03"
                    End Select
            End Select

            Record.Index = "0"
            Record.Group = Trim(mRow("slabpart_bunru") & "")
            Record.groupName = Trim(mRow("slabpart_name") & "")

            ' These are overwritten on each pass, so after several matching rows the caller sees
            ' only the last one.
            Group = Record.Group
            GroupName = Record.groupName

            groupBaseTableInsert(Record)
        Next mRow

        mTb = Nothing
    End Sub

    ''' <summary>
    ''' Like mcConv, but each bundle's slab_hy_gubun decides both the header codes and which table
    ''' pair (hmc or mc) receives the header and its details.
    ''' </summary>
    Private Sub mcConvLab(ocsCon As SqlConnection)
        Dim sSql As String
        Dim mTb As DataTable
        Dim sSubSql As String
        Dim sSubTb As DataTable

        Dim McRec As mcRecord : McRec = New mcRecord
        Dim MceRec As mceRecord : MceRec = New mceRecord

        Dim sMe As String
        Dim sCdQry As String

        Dim fromslabCode As String
        Dim fromblab_gubun As String
        Dim fromblab_bunru As String
        Dim fromhygubn As String

        Dim TotalCnt As Integer
        Dim AfterCnt As Integer

        Dim Dup As Integer : Dup = 0
        Dim BssGubun As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        sSql = " SELECT * FROM oslab "
        ' Sorting by gubun, bunru, then key groups the bundles that share a group next to each
        ' other in the run.
        sSql = sSql & " ORDER BY slab_gubun ASC, slab_bunru ASC, slab_key ASC "
        mTb = MSSQL_SELECT(ocsCon, sSql, "")
        If mTb.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            mTb = Nothing
            Exit Sub
        End If

        TotalCnt = mTb.Rows.Count
        AfterCnt = 0
        For Each mRow As DataRow In mTb.Rows
            System.Windows.Forms.Application.DoEvents()
            AfterCnt = AfterCnt + 1

            fromhygubn = Trim(mRow("slab_hy_gubun") & "")
            fromblab_gubun = Trim(mRow("slab_gubun") & "")
            fromblab_bunru = Trim(mRow("slab_bunru") & "")
            fromslabCode = Trim(mRow("slab_key") & "")

            sMe = Trim(fromslabCode)
            If Len(sMe) > 8 Then
                sMe = Replace(sMe, " ", "")
            End If

            McRec.Initialize()
            McRec.Code = sMe
            McRec.Jinchal = "00"
            ' hy_gubun "2" sets HmCode "99" and group section "80". Any other value maps
            ' slab_gubun "1" to "01", "2" to "03", and everything else to "99", with section "00".
            Select Case Trim(fromhygubn)
                Case "2"
                    McRec.HmCode = "99"
                    BssGubun = "80"
                Case Else
                    Select Case Trim(fromblab_gubun)
                        Case "1"
                            McRec.HmCode = "01"
                        Case "2"
                            McRec.HmCode = "03"
                        Case Else
                            McRec.HmCode = "99"
                    End Select
                    BssGubun = "00"
            End Select
            McRec.Myung = GetStr(Trim(mRow("slab_name") & ""), 0)
            McRec.grpCheck = "0"
            McRec.Jungji = GetStr(Trim(mRow("slab_e_date") & ""), 0)

            ' The group must be saved before the header insert, because this call fills
            ' McRec.Lgroup and McRec.LgroupName, which the insert then stores.
            labMcGroupSave(ocsCon, BssGubun, fromblab_gubun, fromblab_bunru, McRec.Lgroup, McRec.LgroupName)

            ' The same hy_gubun test decides the header's table here and the details' table below,
            ' so a header and its details always go to the same pair.
            Select Case Trim(fromhygubn)
                Case "2"
                    hmcTableInsert(McRec)
                Case Else
                    mcTableInsert(McRec)
            End Select

            motherForm.lblInfoSub.Text = "묶음코드변환 (" & AfterCnt & "/" & TotalCnt & ")  => 묶음코드:" & McRec.Code & " 묶음명칭:" & McRec.Myung

            Dup = 0

            ' DISTINCT on code and dosage merges source rows that repeat the same pair into a
            ' single detail.
            sSubSql = " SELECT DISTINCT slabs_momu, slabs_dosage FROM Oslabs "
            sSubSql = sSubSql & " WHERE slabs_gubun = '" & Replace(fromblab_gubun, "'", "''") & "' "
            sSubSql = sSubSql & " AND slabs_key = '" & Replace(fromslabCode, "'", "''") & "' "
            ' Only details with a use flag of '1' and the open-ended end date are converted.
            sSubSql = sSubSql & " AND slabs_use = '1' "
            sSubSql = sSubSql & " AND slabs_edate = '99991231' "
            sSubTb = MSSQL_SELECT(ocsCon, sSubSql, "")
            If sSubTb.Rows.Count < 1 Then
                sSubTb = Nothing
            Else
                For Each sSubRow As DataRow In sSubTb.Rows
                    System.Windows.Forms.Application.DoEvents()

                    sCdQry = Trim(sSubRow("slabs_momu") & "")

                    Dup = Dup + 1

                    MceRec.Initialize()
                    MceRec.Code = McRec.Code
                    MceRec.Index = "A"
                    MceRec.Dup = Dup
                    MceRec.ysCode = brainYscodeSeek(sCdQry)
                    MceRec.ilto = "1"
                    If IsNumeric(Trim(sSubRow("slabs_dosage") & "")) = True Then
                        MceRec.ilto = CDbl(Trim(sSubRow("slabs_dosage") & ""))
                    End If
                    MceRec.chongto = "1"
                    MceRec.Haesu = "1"
                    ' ilto is reset to 1 when a numeric dosage of zero was read. Haesu and chongto
                    ' were set to "1" just above.
                    If Val(MceRec.ilto) = 0 Then
                        MceRec.ilto = 1
                    End If
                    If Val(MceRec.Haesu) = 0 Then
                        MceRec.Haesu = 1
                    End If
                    If Val(MceRec.chongto) = 0 Then
                        MceRec.chongto = 1
                    End If
                    MceRec.Yongbup = ""

                    Select Case Trim(fromhygubn)
                        Case "2"
                            hmceTableInsert(MceRec)
                        Case Else
                            mceTableInsert(MceRec)
                    End Select

                Next sSubRow
                sSubTb = Nothing
            End If

            With motherForm.barSub
                .Value = CLng((AfterCnt / TotalCnt) * 100)
                .Text = .Value & " %"
            End With
        Next mRow

        mTb = Nothing
    End Sub

    ''' <summary>
    ''' Maps Bunru1 (0–5) to a large-group name and Bunru2 (0–19) to a middle-group name, then
    ''' writes one group row for each of the two levels.
    ''' </summary>
    Private Sub xrayMcGroupSave(Bunru1 As Integer, Bunru2 As Integer, ByRef Lgroup As String, ByRef LgroupName As String, ByRef Mgroup As String, ByRef MgroupName As String, ByRef Sgroup As String, ByRef SgroupName As String)


        Dim Record As groupBaseRecord : Record = New groupBaseRecord

        ' The Integer code is stored into the String parameter; for example, 3 becomes "3".
        Lgroup = Bunru1
        Select Case Bunru1
            Case 0
                LgroupName = "일반촬영"
            Case 1
                LgroupName = "특수촬영"
            Case 2
                LgroupName = "초음파"
            Case 3
                LgroupName = "CT"
            Case 4
                LgroupName = "MRI"
            Case 5
                LgroupName = "내시경"
        End Select

        Mgroup = Bunru2
        ' A code outside the listed cases leaves the name parameter holding whatever the caller
        ' passed in.
        Select Case Bunru2
            Case 0
                MgroupName = "Head"
            Case 1
                MgroupName = "C-Spine"
            Case 2
                MgroupName = "T-Spine"
            Case 3
                MgroupName = "L-Spine"
            Case 4
                MgroupName = "Humerus"
            Case 5
                MgroupName = "Shoulder"
            Case 6
                MgroupName = "Sternum"
            Case 7
                MgroupName = "Rib"
            Case 8
                MgroupName = "Chest"
            Case 9
                MgroupName = "Elbow"
            Case 10
                MgroupName = "Abdomen"
            Case 11
                MgroupName = "Hip"
            Case 12
                MgroupName = "Sacral"
            Case 13
                MgroupName = "Hand"
            Case 14
                MgroupName = "Wrist"
            Case 15
                MgroupName = "Femur"
            Case 16
                MgroupName = "Knee"
            Case 17
                MgroupName = "Tibia"
            Case 18
                MgroupName = "Ankle"
            Case 19
                MgroupName = "Foot"
        End Select

        ' The level-"0" row holds the large group alone, in section "00" with Gubun "05".
        Record.Initialize()
        Record.Section = "00"
        Record.Gubun = "05"
        Record.Index = "0"
        Record.Group = Lgroup
        Record.groupName = LgroupName
        groupBaseTableInsert(Record)

        ' Initialize is called again so that no field from the first row leaks into the second.
        ' The level-"1" row carries the middle group and links back to its large group through
        ' lGroup and lgroupName.
        Record.Initialize()
        Record.Section = "00"
        Record.Gubun = "05"
        Record.Index = "1"
        Record.Group = Mgroup
        Record.groupName = MgroupName
        Record.lGroup = Lgroup
        Record.lgroupName = LgroupName
        groupBaseTableInsert(Record)


    End Sub
End Class
