' Converts stored order groups from the routine_slip, routine_dis and routine_present tables into
' mc header rows and numbered mce detail rows, and shows progress on motherForm. mcConv reads
' every slip row in key order and maps each one through nixGroupReadFromDr. When the key changes,
' it writes one mc header, resets the detail counter and lets mcSubDisConv and mcSubPresentConv
' append their lines. It then adds the slip row's own item lines. All three routines share mceDup
' by reference, so the Dup numbers of one group run on without gaps across all three sources.
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherConversion

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds a nixGroupRecord from one routine_slip row. Text columns are joined with "" before
    ''' Trim, so a DBNull becomes an empty string instead of raising an error.
    ''' </summary>
    Private Function nixGroupReadFromDr(dR As DataRow) As nixGroupRecord
        Dim aa As New nixGroupRecord
        With aa
            .Initialize()
            .Key = Trim(dR.Item("key") & "")
            .Code = Trim(dR.Item("code") & "")
            .Ymd = Trim(dR.Item("ymd") & "")
            .No = Trim(dR.Item("no") & "")
            .Gb1 = dR.Item("gb1")
            .Gb2 = dR.Item("gb2")
            .Gb3 = dR.Item("gb3")
            .Gb4 = dR.Item("gb4")
            .Gb5 = dR.Item("gb5")
            .Tt1 = CDbl(Val(dR.Item("tt1")))
            .Tn2 = dR.Item("tn2")
            .Tt1 = Trim(dR.Item("tt1") & "")
            .Tt2 = Trim(dR.Item("tt2") & "")
            .DefDay = Trim(dR.Item("defday") & "")
            ' The sub-records filled here are read by mcConv at indexes 1 to 30.
            .ngsR = nixGroupSubReadFromDr(dR)
        End With
        Return aa
    End Function

    ''' <summary>
    ''' Runs the whole conversion. It needs an open connection, and it calls mcTableInsert and
    ''' mceTableInsert for each group and each non-blank item.
    ''' </summary>
    Private Sub mcConv(msCon As SqlConnection)
        Dim oDt As DataTable
        Dim mySql As String
        Dim mcR As mcRecord = Nothing
        Dim mceR As mceRecord = Nothing
        Dim iCount As Integer
        Dim wCount As Integer
        Dim oRe As nixGroupRecord
        Dim nixKey As String = ""
        Dim mceDup As Integer = 0
        Dim wysR As wysRecord = Nothing
        Dim calObj As Object = Nothing

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        mySql = " SELECT * FROM routine_slip "
        ' Sorting by key keeps all rows of one group next to each other. A header is written only
        ' when the key differs from the previous row's key, so unsorted rows would produce
        ' duplicate mc headers and restart the Dup numbering.
        mySql = mySql & " ORDER BY [key] ASC, no ASC "
        oDt = MSSQL_SELECT(msCon, mySql)
        ' With no rows, the method shows a message and returns before the calculator DLL is
        ' loaded.
        If oDt.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", vbInformation, "예제 회사 (주)")
            oDt = Nothing
            Exit Sub
        End If
        ' The calculator is loaded through reflection and held as Object, so the call to
        ' ysReadFromCode is resolved at run time.
        calObj = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        iCount = oDt.Rows.Count
        wCount = 0
        For Each dR As DataRow In oDt.Rows
            ' Lets the form repaint the labels and progress bar during the long loop.
            Application.DoEvents()
            wCount = wCount + 1
            oRe = nixGroupReadFromDr(dR)
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & wCount & "/" & iCount & ")  =>" & " 코드:" & oRe.Key & " 묶음명칭:" & oRe.DefDay
            ' nixKey starts empty, so the first row opens a header unless its key is blank.
            If Trim(nixKey) <> Trim(oRe.Key) Then
                mcR.Initialize()

                ' Numeric keys get a prefix. For example, key "15" becomes "GR15", while "AB1"
                ' stays "AB1".
                mcR.Code = If(IsNumeric(oRe.Key), "GR" & oRe.Key, oRe.Key)
                mcR.Jinchal = "00"
                mcR.HmCode = "99"
                mcR.Myung = SqlStr(oRe.DefDay)
                mcR.grpCheck = "0"
                mcTableInsert(mcR)
                nixKey = oRe.Key
                ' The counter is reset here and passed by reference to both sub-conversions. For
                ' example, two disease codes take Dup 1 and 2, three present lines take 3 to 5,
                ' and the first item below takes 6.
                mceDup = 0
                '------------------------------------------------------------------------------------------------------------------------------
                mcSubDisConv(msCon, mcR, oRe, mceDup)
                '------------------------------------------------------------------------------------------------------------------------------
                mcSubPresentConv(msCon, mcR, oRe, mceDup)
                '------------------------------------------------------------------------------------------------------------------------------
            End If

            For ii As Integer = 1 To 30
                ' A blank item code is skipped and does not use up a Dup number.
                If Trim(oRe.ngsR(ii).Code) = "" Then Continue For
                mceDup = mceDup + 1
                mceR.Initialize()

                mceR.Code = mcR.Code
                mceR.Index = "A"
                mceR.Dup = mceDup
                ' A code of "M", in either case, is a free-text line: only Chamgo is set and no
                ' lookup is made.
                If UCase(oRe.ngsR(ii).Code) = "M" Then
                    mceR.Chamgo = SqlStr(oRe.ngsR(ii).Nm)
                Else
                    mceR.ysCode = tempCodeSeek(oRe.ngsR(ii).Code)
                    mceR.Gupyeo = ""
                    ' The lookup uses today's date and "04", and receives the empty Gupyeo that
                    ' was set just before.
                    wysR = calObj.ysReadFromCode(mceR.ysCode, Format(Now, "yyyyMMdd"), "04", mceR.Gupyeo)
                    ' When the lookup returns no hCode, only this item is converted with
                    ' yakSugaConvOne and the lookup is tried once more. If it still returns
                    ' nothing, the line is written with default values.
                    If Trim(wysR.hCode) = "" Then
                        yakSugaConvOne(msCon, oRe.ngsR(ii).Code)
                        wysR = calObj.ysReadFromCode(mceR.ysCode, Format(Now, "yyyyMMdd"), "04", mceR.Gupyeo)
                    End If

                    ' Maps the lookup's Gu to Gupyeo: 1→1, 3→2, 4→3, 5→4 and 6→6. Any other Gu
                    ' leaves Gupyeo as it stood after the lookup.
                    Select Case Trim(wysR.Gu)
                        Case "1"
                            mceR.Gupyeo = 1
                        Case "3"
                            mceR.Gupyeo = 2
                        Case "4"
                            mceR.Gupyeo = 3
                        Case "5"
                            mceR.Gupyeo = 4
                        Case "6"
                            mceR.Gupyeo = 6
                        Case Else

                    End Select
                    mceR.ilto = oRe.ngsR(ii).Dos
                    mceR.chongto = oRe.ngsR(ii).Day
                    ' An item with hCode "03" and Yakgu "3" gets Haesu 3 and an empty Yewe. Every
                    ' other item gets Haesu 1.
                    If Trim(wysR.hCode) = "03" And Trim(wysR.Yakgu) = "3" Then
                        mceR.Haesu = "3"
                        mceR.Yewe = ""
                    Else
                        If Trim(wysR.hCode) = "03" And Trim(wysR.Yakgu) = "3" Then
                            mceR.Yewe = "52"
                        Else
                            mceR.Yewe = ""
                        End If
                        mceR.Haesu = "1"
                    End If
                    mceR.Yongbup = SqlStr(oRe.ngsR(ii).Yb)
                    ' A zero or non-numeric dose defaults to 1. For example, a Dos of "" gives Val
                    ' 0, so ilto becomes 1.
                    If Val(mceR.ilto) = 0 Then mceR.ilto = 1
                    If Val(mceR.Haesu) = 0 Then mceR.Haesu = 1
                    ' Sutakgu is compared as text, so "01" is greater than "00". Such an item with
                    ' hCode "09" has ilto forced to 1.1, which replaces the default set above.
                    If Trim(wysR.hCode) = "09" And Trim(wysR.Sutakgu) > "00" Then
                        mceR.ilto = 1.1
                    End If
                End If

                mceTableInsert(mceR)
            Next ii
            '--------------------------------------------------------------------------
            With motherForm
                ' Percent of slip rows done. For example, 3 of 8 rows gives 37.5, and CLng rounds
                ' that to 38.
                .barSub.Value = CLng((wCount / iCount) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
            '--------------------------------------------------------------------------
        Next
        oDt = Nothing
        calObj = Nothing
    End Sub
    ''' <summary>
    ''' Appends index "B" lines to the group. Each routine_dis row for the key supplies up to six
    ''' code1..6 and Kwa1..6 pairs, and each pair fills ysCode and Yewe.
    ''' </summary>
    Private Sub mcSubDisConv(msCon As SqlConnection, mcR As mcRecord, ngR As nixGroupRecord, ByRef mceDup As Integer)
        Dim oDt As DataTable
        Dim mySql As String
        Dim ccZZ(6) As String
        Dim xxCC(6) As String
        Dim mceR As mceRecord = Nothing

        mySql = " SELECT * FROM routine_dis "
        ' Single quotes in the key are doubled so that the key can sit inside the SQL literal.
        mySql = mySql & " WHERE [key] = '" & Replace(ngR.Key, "'", "''") & "' "
        oDt = MSSQL_SELECT(msCon, mySql)
        ' When there are no rows, nothing is written and mceDup is left unchanged for the caller.
        If oDt.Rows.Count < 1 Then
            oDt.Dispose()
            oDt = Nothing
            Exit Sub
        End If
        For Each dR As DataRow In oDt.Rows
            ccZZ(1) = Trim(dR.Item("code1") & "")
            ccZZ(2) = Trim(dR.Item("code2") & "")
            ccZZ(3) = Trim(dR.Item("code3") & "")
            ccZZ(4) = Trim(dR.Item("code4") & "")
            ccZZ(5) = Trim(dR.Item("code5") & "")
            ccZZ(6) = Trim(dR.Item("code6") & "")

            xxCC(1) = Trim(dR.Item("Kwa1") & "")
            xxCC(2) = Trim(dR.Item("Kwa2") & "")
            xxCC(3) = Trim(dR.Item("Kwa3") & "")
            xxCC(4) = Trim(dR.Item("Kwa4") & "")
            xxCC(5) = Trim(dR.Item("Kwa5") & "")
            xxCC(6) = Trim(dR.Item("Kwa6") & "")

            For ii As Integer = 1 To 6
                ' A pair with a blank code is skipped even when its Kwa value is set.
                If Trim(ccZZ(ii)) = "" Then Continue For
                mceDup = mceDup + 1
                mceR.Initialize()

                mceR.Code = mcR.Code
                mceR.Index = "B"
                mceR.Dup = mceDup
                mceR.ysCode = Trim(ccZZ(ii))
                mceR.Yewe = xxCC(ii)
                mceTableInsert(mceR)
            Next ii

        Next
        oDt.Dispose()
        oDt = Nothing
    End Sub
    ''' <summary>
    ''' Appends index "A" text lines to the group. Each routine_present row for the key gives up to
    ''' thirty pre1..30 values, and each one is stored only in Chamgo.
    ''' </summary>
    Private Sub mcSubPresentConv(msCon As SqlConnection, mcR As mcRecord, ngR As nixGroupRecord, ByRef mceDup As Integer)
        Dim oDt As DataTable
        Dim mySql As String
        Dim xxCC(30) As String
        Dim mceR As mceRecord = Nothing

        mySql = " SELECT * FROM routine_present "
        mySql = mySql & " WHERE [key] = '" & Replace(ngR.Key, "'", "''") & "' "
        oDt = MSSQL_SELECT(msCon, mySql)
        If oDt.Rows.Count < 1 Then
            oDt.Dispose()
            oDt = Nothing
            Exit Sub
        End If
        For Each dR As DataRow In oDt.Rows
            xxCC(1) = Trim(dR.Item("pre1") & "")
            xxCC(2) = Trim(dR.Item("pre2") & "")
            xxCC(3) = Trim(dR.Item("pre3") & "")
            xxCC(4) = Trim(dR.Item("pre4") & "")
            xxCC(5) = Trim(dR.Item("pre5") & "")
            xxCC(6) = Trim(dR.Item("pre6") & "")
            xxCC(7) = Trim(dR.Item("pre7") & "")
            xxCC(8) = Trim(dR.Item("pre8") & "")
            xxCC(9) = Trim(dR.Item("pre9") & "")
            xxCC(10) = Trim(dR.Item("pre10") & "")
            xxCC(11) = Trim(dR.Item("pre11") & "")
            xxCC(12) = Trim(dR.Item("pre12") & "")
            xxCC(13) = Trim(dR.Item("pre13") & "")
            xxCC(14) = Trim(dR.Item("pre14") & "")
            xxCC(15) = Trim(dR.Item("pre15") & "")
            xxCC(16) = Trim(dR.Item("pre16") & "")
            xxCC(17) = Trim(dR.Item("pre17") & "")
            xxCC(18) = Trim(dR.Item("pre18") & "")
            xxCC(19) = Trim(dR.Item("pre19") & "")
            xxCC(20) = Trim(dR.Item("pre20") & "")
            xxCC(21) = Trim(dR.Item("pre21") & "")
            xxCC(22) = Trim(dR.Item("pre22") & "")
            xxCC(23) = Trim(dR.Item("pre23") & "")
            xxCC(24) = Trim(dR.Item("pre24") & "")
            xxCC(25) = Trim(dR.Item("pre25") & "")
            xxCC(26) = Trim(dR.Item("pre26") & "")
            xxCC(27) = Trim(dR.Item("pre27") & "")
            xxCC(28) = Trim(dR.Item("pre28") & "")
            xxCC(29) = Trim(dR.Item("pre29") & "")
            xxCC(30) = Trim(dR.Item("pre30") & "")
            For ii As Integer = 1 To 30
                ' Blank text columns are skipped and take no Dup number.
                If Trim(xxCC(ii)) = "" Then Continue For
                mceDup = mceDup + 1
                mceR.Initialize()

                mceR.Code = mcR.Code
                mceR.Index = "A"
                mceR.Dup = mceDup
                mceR.Chamgo = SqlStr(xxCC(ii))

                mceTableInsert(mceR)
            Next ii

        Next
        oDt.Dispose()
        oDt = Nothing
    End Sub
End Class
