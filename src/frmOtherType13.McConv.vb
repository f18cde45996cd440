' Converts routine bundles into mc header rows and mce detail rows. routine_slip rows are read in
' key order, and the first row of each key inserts one mc header. That same first row then adds
' diagnosis rows from routine_dis and instruction rows from routine_present before its own drug
' lines. The ByRef counter mceDup is shared by mcConv, mcSubDisConv and mcSubPresentConv. It
' numbers every detail row of one header in insertion order, so the call order decides the Dup
' values. Progress is reported through motherForm's labels and bar.
Imports System.Data.SqlClient
Imports System.Windows.Forms.Application

Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds a nixGroupRecord from one routine_slip row, and nixGroupSubReadFromDr fills the ngsR
    ''' entries that mcConv later reads at indexes 1 to 30.
    ''' </summary>
    Private Function nixGroupReadFromDr(ByVal dR As DataRow) As nixGroupRecord
        Dim nixGroup As New nixGroupRecord
        With nixGroup
            .Initialize()
            ' Appending "" turns a DBNull cell into an empty string before Trim. The Gb and Tn2
            ' fields are assigned without this.
            .Key = Trim(dR.Item("key") & "")
            .Code = Trim(dR.Item("code") & "")
            .Ymd = Trim(dR.Item("ymd") & "")
            .No = Trim(dR.Item("no") & "")
            .Gb1 = dR.Item("gb1")
            .Gb2 = dR.Item("gb2")
            .Gb3 = dR.Item("gb3")
            .Gb4 = dR.Item("gb4")
            .Gb5 = dR.Item("gb5")
            .Tt1 = Val(dR.Item("tt1") & "")
            .Tn2 = dR.Item("tn2")
            .Tt1 = Trim(dR.Item("tt1") & "")
            .Tt2 = Trim(dR.Item("tt2") & "")
            .DefDay = Trim(dR.Item("defday") & "")

            .ngsR = nixGroupSubReadFromDr(dR)
        End With
        Return nixGroup
    End Function


    Private Sub mcConv(ByVal msCon As SqlConnection)
        Dim sSql As String
        Dim sqlDt As DataTable
        Dim sqlDr As DataRow
        Dim mcRec As mcRecord = Nothing
        Dim mceRec As mceRecord = Nothing
        Dim tacCount As Integer, tacIndex As Integer
        Dim nixRec As nixGroupRecord
        Dim GrpKey As String = ""
        Dim mceDup As Integer = 0
        Dim wysR As New pelnodexCalculateStructure.clsCalculateStructure.wysRecord

        Dim ClassCalc As Object = Nothing

        ' Resets the shared progress bar and labels before the query, so nothing from an earlier
        ' conversion stays on screen.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        sSql = " SELECT * FROM routine_slip "
        ' Sorting by key then no puts rows of the same key next to each other, which the
        ' group-change test below depends on.
        sSql = sSql & " ORDER BY [key] ASC, no ASC "
        sqlDt = MSSQL_SELECT(msCon, sSql, "")
        ' With no rows, the message is shown and the calculation DLL is never loaded.
        If sqlDt.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
            sqlDt = Nothing
            Exit Sub
        End If

        ' ClassCalc is a late-bound Object, so ysReadFromCode is resolved at run time.
        ClassCalc = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        tacCount = sqlDt.Rows.Count
        tacIndex = 0
        For Each sqlDr In sqlDt.Rows
            ' Lets the form repaint the progress labels during the long loop.
            Application.DoEvents()

            tacIndex = tacIndex + 1

            nixRec = nixGroupReadFromDr(sqlDr)
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & tacIndex & "/" & tacCount & ")  => 코드:" & nixRec.Key & " 묶음명칭:" & nixRec.DefDay
            ' GrpKey starts as "", so a row whose key trims to empty matches it and starts no new
            ' header.
            If Trim(GrpKey) <> Trim(nixRec.Key) Then
                mcRec.Initialize()
                ' Numeric keys get a "GR" prefix, so key "15" becomes code "GR15", while "A1"
                ' stays "A1".
                mcRec.Code = If(IsNumeric(nixRec.Key), "GR" & nixRec.Key, nixRec.Key)
                mcRec.Jinchal = "00"
                mcRec.HmCode = "99"
                mcRec.Myung = SqlStr(nixRec.DefDay, 0)
                mcRec.grpCheck = "0"
                mcTableInsert(mcRec)
                GrpKey = nixRec.Key
                ' Restarts detail numbering per header. With 2 diagnoses and 3 instructions, the
                ' first drug line of that row gets Dup 6.
                mceDup = 0

                ' These run only for a group's first row, and both look up by key.
                ' Diagnoses, then instructions, then drugs all draw on the same mceDup counter.
                Call mcSubDisConv(msCon, mcRec, nixRec, mceDup)
                Call mcSubPresentConv(msCon, mcRec, nixRec, mceDup)
            End If


            With nixRec
                For i As Integer = 1 To 30
                    ' A blank sub-entry is skipped before the counter is bumped, so Dup values
                    ' stay consecutive.
                    If Trim(.ngsR(i).Code) = "" Then Continue For
                    '약품
                    mceDup = mceDup + 1
                    mceRec.Initialize()
                    mceRec.Code = mcRec.Code
                    mceRec.Index = "A"
                    mceRec.Dup = mceDup

                    ' Code "M", in either case, marks a free-text memo. Its name is stored in
                    ' Chamgo, and the drug lookup is skipped.
                    If UCase(.ngsR(i).Code) = "M" Then
                        mceRec.Chamgo = SqlStr(.ngsR(i).Nm, 0)
                    Else
                        mceRec.ysCode = tempCodeSeek(.ngsR(i).Code, "")
                        mceRec.Gupyeo = ""
                        ' Looks the drug up for today's date in yyyyMMdd form, passing "04" and
                        ' the still-empty Gupyeo.
                        wysR = ClassCalc.ysReadFromCode(mceRec.ysCode, Format(Now, "yyyyMMdd"), "04", mceRec.Gupyeo)
                        ' When no drug is found, yakSugaConvOne registers it and the lookup runs
                        ' once more. If it still fails, the line continues with blank lookup
                        ' values.
                        If Trim(wysR.hCode) = "" Then    '약품등록안되어 있을때 추가시킨다.
                            Call yakSugaConvOne(msCon, .ngsR(i).Code)
                            wysR = ClassCalc.ysReadFromCode(mceRec.ysCode, Format(Now, "yyyyMMdd"), "04", mceRec.Gupyeo)
                        End If
                        ' Maps Gu 1, 3, 4, 5 and 6 to Gupyeo 1, 2, 3, 4 and 6. Any other Gu leaves
                        ' the "" set above.
                        Select Case Trim(wysR.Gu)
                            Case "1"
                                mceRec.Gupyeo = 1
                            Case "3"
                                mceRec.Gupyeo = 2
                            Case "4"
                                mceRec.Gupyeo = 3
                            Case "5"
                                mceRec.Gupyeo = 4
                            Case "6"
                                mceRec.Gupyeo = 6
                        End Select
                        mceRec.ilto = .ngsR(i).Dos
                        mceRec.chongto = .ngsR(i).Day
                        ' Only drugs with hCode "03" and Yakgu "3" get Haesu "3". All others get
                        ' Haesu "1".
                        If Trim(wysR.hCode) = "03" And Trim(wysR.Yakgu) = "3" Then
                            mceRec.Haesu = "3"
                            mceRec.Yewe = ""
                        Else
                            If Trim(wysR.hCode) = "03" And Trim(wysR.Yakgu) = "3" Then
                                mceRec.Yewe = "52"
                            Else
                                mceRec.Yewe = ""
                            End If
                            mceRec.Haesu = "1"
                        End If
                        mceRec.Yongbup = SqlStr(.ngsR(i).Yb, 0)
                        ' Val("") is 0, so a blank or non-numeric dose becomes 1. The same holds
                        ' for Haesu below.
                        If Val(mceRec.ilto) = 0 Then mceRec.ilto = 1
                        If Val(mceRec.Haesu) = 0 Then mceRec.Haesu = 1
                        ' Sutakgu is compared as a string, so "01" is greater than "00". The 1.1
                        ' then replaces the dose read from the slip.
                        If Trim(wysR.hCode) = "09" And Trim(wysR.Sutakgu) > "00" Then
                            mceRec.ilto = 1.1
                        End If

                    End If
                    ' Drug lines and "M" memos are both stored with Index "A".
                    mceTableInsert(mceRec)
                Next
            End With

            With motherForm.barSub
                ' Percent of slip rows done. For 3 of 8 rows the value is 37.5, which CLng rounds
                ' to 38.
                .Value = CLng((tacIndex / tacCount) * 100)
                .Text = .Value & " %"
            End With

        Next
        sqlDt = Nothing
        ClassCalc = Nothing
    End Sub

    ''' <summary>
    ''' Adds diagnosis detail rows for the header. Each routine_dis row holds up to six code/Kwa
    ''' pairs, and each kept pair becomes an Index "B" row with Kwa in Yewe. mceDup is ByRef, so the
    ''' caller's numbering continues from here.
    ''' </summary>
    Private Sub mcSubDisConv(ByVal msCon As SqlConnection, ByVal mcR As mcRecord, ByVal ngR As nixGroupRecord, ByRef mceDup As Integer)
        Dim sSql As String
        Dim sqlDr As DataRow
        Dim sqlDt As DataTable
        Dim ysCode(6) As String, ysYoyang(6) As String
        Dim mceRec As New mceRecord
        sSql = " SELECT * FROM routine_dis "
        ' Doubling single quotes keeps a key such as a'b inside the string literal as a''b.
        sSql = sSql & " WHERE [key] = '" & Replace(ngR.Key, "'", "''") & "' "
        sqlDt = MSSQL_SELECT(msCon, sSql, "")
        ' With no matching rows, mceDup is left unchanged and the instructions start numbering
        ' from 1.
        If sqlDt.Rows.Count < 1 Then
            sqlDt.Dispose()
            sqlDt = Nothing
            Exit Sub
        End If
        For Each sqlDr In sqlDt.Rows
            ysCode(1) = Trim(sqlDr.Item("code1") & "")
            ysCode(2) = Trim(sqlDr.Item("code2") & "")
            ysCode(3) = Trim(sqlDr.Item("code3") & "")
            ysCode(4) = Trim(sqlDr.Item("code4") & "")
            ysCode(5) = Trim(sqlDr.Item("code5") & "")
            ysCode(6) = Trim(sqlDr.Item("code6") & "")
            ysYoyang(1) = Trim(sqlDr.Item("Kwa1") & "")
            ysYoyang(2) = Trim(sqlDr.Item("Kwa2") & "")
            ysYoyang(3) = Trim(sqlDr.Item("Kwa3") & "")
            ysYoyang(4) = Trim(sqlDr.Item("Kwa4") & "")
            ysYoyang(5) = Trim(sqlDr.Item("Kwa5") & "")
            ysYoyang(6) = Trim(sqlDr.Item("Kwa6") & "")

            For i As Integer = 1 To 6
                ' A blank code skips its pair, and its Kwa value is dropped with it.
                If Trim(ysCode(i)) = "" Then Continue For
                '진단
                mceDup = mceDup + 1
                mceRec.Initialize()
                mceRec.Code = mcR.Code
                mceRec.Index = "B"
                mceRec.Dup = mceDup
                mceRec.ysCode = Trim(ysCode(i))
                mceRec.Yewe = ysYoyang(i)
                mceTableInsert(mceRec)
            Next
        Next
        sqlDt.Dispose()
        sqlDt = Nothing
    End Sub

    ''' <summary>
    ''' Adds instruction detail rows. Each routine_present row has up to thirty text columns, and
    ''' each nonblank one becomes an Index "A" row with the text in Chamgo, shaped like a drug-line
    ''' memo. These rows are numbered after the diagnoses and before the drugs through the shared
    ''' ByRef mceDup.
    ''' </summary>
    Private Sub mcSubPresentConv(ByVal msCon As SqlConnection, ByVal mcR As mcRecord, ByVal ngR As nixGroupRecord, ByRef mceDup As Integer)
        Dim sSql As String
        Dim sqlDr As DataRow
        Dim sqlDt As DataTable
        Dim ysPresent(30) As String
        Dim mceRec As New mceRecord
        sSql = " SELECT * FROM routine_present "
        sSql = sSql & " WHERE [key] = '" & Replace(ngR.Key, "'", "''") & "' "
        sqlDt = MSSQL_SELECT(msCon, sSql, "")
        If sqlDt.Rows.Count < 1 Then
            sqlDt.Dispose()
            sqlDt = Nothing
            Exit Sub
        End If
        For Each sqlDr In sqlDt.Rows
            ysPresent(1) = Trim(sqlDr.Item("pre1") & "")
            ysPresent(2) = Trim(sqlDr.Item("pre2") & "")
            ysPresent(3) = Trim(sqlDr.Item("pre3") & "")
            ysPresent(4) = Trim(sqlDr.Item("pre4") & "")
            ysPresent(5) = Trim(sqlDr.Item("pre5") & "")
            ysPresent(6) = Trim(sqlDr.Item("pre6") & "")
            ysPresent(7) = Trim(sqlDr.Item("pre7") & "")
            ysPresent(8) = Trim(sqlDr.Item("pre8") & "")
            ysPresent(9) = Trim(sqlDr.Item("pre9") & "")
            ysPresent(10) = Trim(sqlDr.Item("pre10") & "")
            ysPresent(11) = Trim(sqlDr.Item("pre11") & "")
            ysPresent(12) = Trim(sqlDr.Item("pre12") & "")
            ysPresent(13) = Trim(sqlDr.Item("pre13") & "")
            ysPresent(14) = Trim(sqlDr.Item("pre14") & "")
            ysPresent(15) = Trim(sqlDr.Item("pre15") & "")
            ysPresent(16) = Trim(sqlDr.Item("pre16") & "")
            ysPresent(17) = Trim(sqlDr.Item("pre17") & "")
            ysPresent(18) = Trim(sqlDr.Item("pre18") & "")
            ysPresent(19) = Trim(sqlDr.Item("pre19") & "")
            ysPresent(20) = Trim(sqlDr.Item("pre20") & "")
            ysPresent(21) = Trim(sqlDr.Item("pre21") & "")
            ysPresent(22) = Trim(sqlDr.Item("pre22") & "")
            ysPresent(23) = Trim(sqlDr.Item("pre23") & "")
            ysPresent(24) = Trim(sqlDr.Item("pre24") & "")
            ysPresent(25) = Trim(sqlDr.Item("pre25") & "")
            ysPresent(26) = Trim(sqlDr.Item("pre26") & "")
            ysPresent(27) = Trim(sqlDr.Item("pre27") & "")
            ysPresent(28) = Trim(sqlDr.Item("pre28") & "")
            ysPresent(29) = Trim(sqlDr.Item("pre29") & "")
            ysPresent(30) = Trim(sqlDr.Item("pre30") & "")


            ' Blank columns are skipped, so gaps among pre1 to pre30 consume no Dup number.
            For i As Integer = 1 To 30
                If Trim(ysPresent(i)) = "" Then Continue For
                '지시
                mceDup = mceDup + 1
                mceRec.Initialize()
                mceRec.Code = mcR.Code
                mceRec.Index = "A"
                mceRec.Dup = mceDup
                mceRec.Chamgo = SqlStr(ysPresent(i), 0)
                mceTableInsert(mceRec)
            Next
        Next
        sqlDt.Dispose()
        sqlDt = Nothing
    End Sub


End Class
