' Converts bundle and usage records from the source tables, read through the "test" connection
' argument, into the mc, mcc, mce and br tables. mcConv reads each mukkeummain row and writes an
' mc header, one mcc line per line of its field9 text, and one mce entry per matching mukkeumsub
' row. It uses yeweSeek to fill the exception value and the class from the newest jk price row.
' yongbupConv copies each symptomcode row into br twice, under two prefixes. Both converters yield
' to the UI with DoEvents on every row and report progress through motherForm's bar and labels.
Imports MySql.Data.MySqlClient
Imports cspCalculateStructure.modCalculate
Imports cspModComRecord.modComRecord
Imports cspModCommon.modCommon
Imports FarPoint.Win.Spread.CellType

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub mcConv()
        Dim McTable As DataTable
        Dim mySql As String
        Dim Sql2 As String
        Dim McRec As mcRecord
        Dim McERec As mceRecord
        Dim McCRec As mccRecord
        Dim wBunho As String
        Dim Ub As Long
        Dim Lb As Long
        Dim vTemp As String
        Dim wGubun As String
        Dim wCode As String = ""
        Dim wMyung As String
        Dim wTemp As String
        Dim aTemp() As String
        Dim a As Integer
        Dim wGrp As String = "0"

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        Call TableExist(myCon, "", WSREC.DBDir, "mc", True)
        Call TableExist(myCon, "", WSREC.DBDir, "mcc", True)
        Call TableExist(myCon, "", WSREC.DBDir, "mce", True)
        ' When the box is checked, all three target tables are emptied before any source check. An
        ' empty source later still leaves them empty. Otherwise, new rows are added to whatever is
        ' already there.
        If chkMcDelete.Checked = True Then
            Sql2 = " DELETE FROM mc "
            Call My_EXECUTE(myCon, Sql2, WSREC.DBDir)
            Sql2 = " DELETE FROM mcc "
            Call My_EXECUTE(myCon, Sql2, WSREC.DBDir)
            Sql2 = " DELETE FROM mce "
            Call My_EXECUTE(myCon, Sql2, WSREC.DBDir)
        End If

        mySql = " SELECT * FROM mukkeummain "
        mySql = mySql & " ORDER BY 필드2 ASC, 필드11 ASC "
        McTable = My_SELECT(myCon, mySql, "test")
        ' With no source bundles, nothing is written and the routine stops after the message.
        If McTable.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!" & vbNewLine & "기초자료 복사작업을 수행하세요.!!", MsgBoxStyle.Information, "새 봄 정 보 (주)")
            McTable = Nothing
            Exit Sub
        End If
        Ub = McTable.Rows.Count
        Lb = 0
        ' Ub holds the total row count and Lb counts processed rows. Together they drive the
        ' percentage shown on the sub progress bar.
        For Each McRow As DataRow In McTable.Rows
            Application.DoEvents()

            Lb = Lb + 1
            wBunho = Trim(McRow("필드2") & "")
            With McRec
                Call .Initialize()
                .Code = ""
                .Jinchal = "00"
                .HmCode = mcHmCodeSeek(Trim(McRow("필드3") & ""))
                .Myung = Trim(McRow("필드4") & "")
                .grpCheck = "0"
            End With
            ' A bundle whose HmCode is "05" and whose number ends in "8" writes no mc header. Its
            ' mcc and mce rows attach to the number minus its last character, e.g. "12348" becomes
            ' "1234", with entry index "C". Every other bundle is inserted under its full number
            ' with index "A".
            If Trim(McRec.HmCode) = "05" And Microsoft.VisualBasic.Right(wBunho, 1) = "8" Then
                McRec.Code = Mid(wBunho, 1, wBunho.Length - 1)
                wGubun = "C"
            Else
                McRec.Code = wBunho
                Call mcTableInsert(McRec)
                wGubun = "A"
            End If
            ' Backslashes and the literal text "x0d" and "x0a" are stripped, and the result is
            ' checked again for emptiness. Each CR LF separated piece becomes one mcc row,
            ' numbered by Dup from 1.
            wTemp = GetStr(Trim(McRow("필드9") & ""), 0)
            If Trim(wTemp) <> "" Then
                wTemp = Replace(wTemp, "\", "")
                wTemp = Replace(wTemp, "x0d", "")
                wTemp = Replace(wTemp, "x0a", "")
                If Trim(wTemp) <> "" Then
                    aTemp = Split(wTemp, vbNewLine)
                    For a = 0 To UBound(aTemp) Step 1
                        With McCRec
                            Call .Initialize()
                            .mcCode = McRec.Code
                            .Gubun = "A"
                            .Dup = a + 1
                            .Myung = aTemp(a)
                        End With
                        Call mccTableInsert(McCRec)
                    Next a
                End If
            End If
            ' wGrp is reset for each bundle. It turns "1" once any sub row has field5 equal to
            ' "4", which later marks the header's group flag.
            wGrp = "0"
            Sql2 = " SELECT * FROM mukkeumsub "
            ' Sub rows are matched on the untruncated source number wBunho, not on McRec.Code.
            Sql2 = Sql2 & " WHERE 필드2 = '" & MySqlHelper.EscapeString(wBunho) & "' "
            Sql2 = Sql2 & " ORDER BY 필드11 ASC "
            Dim MsTable As DataTable
            MsTable = My_SELECT(myCon, Sql2, "test")
            ' A bundle without sub rows skips the entries and the group-flag update, but still
            ' advances the progress bar.
            If MsTable.Rows.Count < 1 Then
                MsTable = Nothing
                GoTo NextMcRow
            End If
            For Each MsRow As DataRow In MsTable.Rows
                Application.DoEvents()
                wMyung = Trim(MsRow("필드5") & "")
                vTemp = Trim(MsRow("필드4") & "")
                With McERec
                    Call .Initialize()
                    .Code = McRec.Code
                    .Index = wGubun
                    ' Val gives 0 for an empty or non-numeric field5, so such rows become type
                    ' "B". For those, only field3 with its dots removed is stored, and the dose
                    ' fields keep their Initialize values.
                    If Val(wMyung) = 0 Then
                        .Index = "B"
                    End If
                    .Dup = MsRow("필드11")
                    Select Case UCase(.Index)
                        Case "B"
                            .ysCode = Replace(Trim(MsRow("필드3") & ""), ".", "")
                        Case Else
                            ' A field5 of "4" takes field3 minus its first character as the code
                            ' and sets Gupyeo to "M". It bypasses both usrCodeSeek and yeweSeek.
                            If Trim(wMyung) = "4" Then
                                .ysCode = Trim(Mid(Trim(MsRow("필드3") & ""), 2))
                                .Gupyeo = "M"
                                wGrp = "1"
                            Else
                                .ysCode = usrCodeSeek(Trim(MsRow("필드3") & ""))
                            End If
                            ' Each dose field defaults to "1" and is replaced only by a numeric
                            ' source value. Zero is forced back to 1 below, so a field7 of "0"
                            ' ends as 1.
                            .ilto = "1"
                            If IsNumeric(Trim(MsRow("필드7") & "")) = True Then
                                .ilto = CType(Trim(MsRow("필드7") & ""), Single)
                            End If
                            .chongto = "1"
                            If IsNumeric(Trim(MsRow("필드6") & "")) = True Then
                                .chongto = CInt(Trim(MsRow("필드6") & ""))
                            End If
                            .Haesu = "1"
                            If IsNumeric(Trim(MsRow("필드14") & "")) = True Then
                                .Haesu = CInt(Trim(MsRow("필드14") & ""))
                            End If
                            If Val(.ilto) = 0 Then .ilto = 1
                            If Val(.Haesu) = 0 Then .Haesu = 1
                            If Val(.chongto) = 0 Then .chongto = 1
                            ' wCode is cleared so that rows which skip yeweSeek fail the check
                            ' below. yeweSeek overwrites Gupyeo and wCode through ByRef
                            ' parameters.
                            wCode = ""
                            If Trim(wMyung) <> "4" Then
                                .Yewe = yeweSeek(.ysCode, .Gupyeo, wCode)
                            End If
                            ' A positive Sutakgu from yeweSeek forces the daily amount to 1.1,
                            ' whatever field7 held.
                            If Val(wCode) > 0 Then
                                .ilto = 1.1
                            End If
                    End Select
                    motherForm.lblInfoSub.Text = "묶음코드변환 => " & "묶음코드:" & McRec.Code & " 묶음명칭:" & McRec.Myung & " 약수가코드:" & McERec.ysCode & " 약수가명칭:" & vTemp
                    Call mceTableInsert(McERec)
                End With
            Next MsRow
            MsTable = Nothing

            ' The group flag is written after all entries are inserted. The UPDATE changes no row
            ' if no mc row carries that code.
            If Trim(wGrp) = "1" Then
                Sql2 = " UPDATE mc SET "
                Sql2 = Sql2 & " mc_grpcheck = '" & wGrp & "' "
                Sql2 = Sql2 & " WHERE mc_code = '" & MySqlHelper.EscapeString(McRec.Code & "") & "' "
                Call My_EXECUTE(myCon, Sql2, WSREC.DBDir)
            End If
NextMcRow:
            With motherForm.barSub
                ' Three of eight rows gives 37.5, which CLng rounds to 38.
                .Value = CLng((Lb / Ub) * 100)
                .Text = .Value & " %"
            End With
        Next McRow
        McTable = Nothing
        MsgBox("묶음코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "새 봄 정 보 (주)")

    End Sub
    ''' <summary>
    ''' Joins ys to jk on the code and keeps only the row with the latest jk_ymd. With no match,
    ''' both ByRef outputs and the result are cleared. Otherwise Sutakgu takes ys_sutakgu, and Gu
    ''' takes jk_bogasan mapped 3 to "2", 4 to "3", 5 and 6 unchanged, and anything else to "".
    ''' </summary>
    Private Function yeweSeek(ByVal ysCode As String, ByRef Gu As String, ByRef Sutakgu As String) As String
        Dim mainTable As DataTable
        Dim mySql As String
        mySql = " SELECT ys_sutakgu, ys_yewe, jk_bogasan FROM ys, jk "
        mySql = mySql & " WHERE ys_code = jk_code "
        mySql = mySql & " AND ys_code = '" & MySqlHelper.EscapeString(ysCode & "") & "' "
        mySql = mySql & " ORDER BY jk_ymd DESC "
        mySql = mySql & " LIMIT 1 "
        mainTable = My_SELECT(myCon, mySql, WSREC.DBDir)
        If mainTable.Rows.Count < 1 Then
            Gu = ""
            Sutakgu = ""
            yeweSeek = ""
            mainTable = Nothing
            Exit Function
        End If
        Sutakgu = Trim(mainTable.Rows(0)("ys_Sutakgu") & "")
        Gu = Trim(mainTable.Rows(0)("jk_bogasan") & "")
        Select Case Trim(Gu)
            Case "3"
                Gu = "2"
            Case "4"
                Gu = "3"
            Case "5"
                Gu = "5"
            Case "6"
                Gu = "6"
            Case Else
                Gu = ""
        End Select
        Dim wYewe As String
        wYewe = Trim(mainTable.Rows(0)("ys_yewe") & "")
        ' A zero or non-numeric ys_yewe, such as "0", is returned as an empty string.
        If Val(wYewe) = 0 Then wYewe = ""
        yeweSeek = wYewe
        mainTable = Nothing
    End Function
    Private Sub yongbupConv()
        Dim mainTable As DataTable
        Dim mySql As String
        Dim vTemp As String
        Dim Lb As Long
        Dim Ub As Long
        Dim brRec As brRecord
        brRec = New brRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        Call TableExist(myCon, "", WSREC.DBDir, "br", True)

        ' Each symptomcode row yields two br rows with the same name and a Toyak of "00000".
        ' Source code "A1" becomes "04A1" and "13A1". br is not cleared here, so reruns add to
        ' existing rows.
        mySql = " SELECT * FROM symptomcode "
        mySql = mySql & " ORDER BY 필드2 ASC "
        mainTable = My_SELECT(myCon, mySql, "test")
        If mainTable.Rows.Count < 1 Then
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "새 봄 정 보 (주)")
            mainTable = Nothing
            Exit Sub
        End If
        Ub = mainTable.Rows.Count
        Lb = 0
        For Each mainRow As DataRow In mainTable.Rows
            Application.DoEvents()

            Lb = Lb + 1
            vTemp = Trim(mainRow("필드2") & "")
            With brRec
                Call .Initialize()
                .Code = "04" & vTemp
                .Myung = GetStr(Trim(mainRow("필드3") & ""), 0)
                .Toyak = "00000"
            End With
            motherForm.lblInfoSub.Text = "용법자료 변환 => " & "용법코드:" & vTemp & " 용법내용:" & brRec.Myung
            Call brTableInsert(brRec)
            ' The record is reused and only Code changes, so the second insert repeats the name
            ' and Toyak of the first.
            brRec.Code = "13" & vTemp
            Call brTableInsert(brRec)

            With motherForm.barSub
                .Value = CLng((Lb / Ub) * 100)
                .Text = .Value & " %"
            End With
        Next mainRow
        mainTable = Nothing
        MsgBox("용법변환이 완료되었습니다.!!", MsgBoxStyle.Information, "새 봄 정 보 (주)")

    End Sub

    Private Sub ldrgConv()

    End Sub
    Private Sub bsConv()

    End Sub

End Class
