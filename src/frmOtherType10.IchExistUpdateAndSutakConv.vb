' Handles admission period rows in the ich table, builds hospital rows for the dp table, and works
' out codes against the ys table. ichExistUpdate closes an earlier ich row the day before a new
' start and adds a follow-on row that fills the rest of the month. It relies on ichTermCheck to
' find or rule out an overlapping row. sutakConv copies the bs_req_hosp rows from SQL Server into
' the MySQL dp table, one record per row, and updates the parent form's progress bar. kcomCodeMake
' uses kcomCodeSeek only when codeSeq is above 1.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm
    Private Sub ichExistUpdate(ByVal itR As itRecord, ByVal oichR As ichRecord)
        Dim editichR As ichRecord = New ichRecord
        Dim startymd As String = ""
        Dim endymd As String = ""
        Dim oldichAuto As Double = 0
        Dim sMsg As String

        ' itNal is built from the year and month of Startymd. It is then used as a two-digit day:
        ' it is compared with the day of Endymd and appended to the start's year and month to form
        ' the follow-on end date.
        Dim itNal As String = CStr(NalsuGaesan2(CInt(Val(Strings.Left(oichR.Startymd, 4))), CInt(Val(Mid(oichR.Startymd, 5, 2)))))
        ' The day parts are compared as strings, so a start on the 1st skips the closing step.
        If Mid(oichR.Startymd, 7, 2) > "01" Then
            oldichAuto = ichTermCheck(oichR.Chart, oichR.Ibymd, oichR.Yuhyung, oichR.Startymd, oichR.Jabo, False)
            If oldichAuto > 0 Then
                ' A start of 20240315 is formatted as 2024-03-15, and one day is taken off, giving
                ' an end date of 20240314.
                endymd = Format(DateAdd("d", -1, Format(Val(oichR.Startymd), "0000-00-00")), "yyyyMMdd")
                sMsg = " UPDATE ich SET "
                sMsg = sMsg & " ch_gubun = '1', "
                sMsg = sMsg & " ch_endymd = '" & endymd & "' "
                sMsg = sMsg & " WHERE ch_auto = " & oldichAuto & " "
                My_EXECUTE(myCon, sMsg, WSREC.DBDir)
            End If
        End If
        ' The follow-on row is only needed when Endymd falls before itNal. It then runs from the
        ' day after Endymd to itNal.
        If Trim(oichR.Endymd) <> "" AndAlso Mid(oichR.Endymd, 7, 2) < itNal Then
            startymd = Format(DateAdd("d", 1, Format(Val(oichR.Endymd), "0000-00-00")), "yyyyMMdd")
            endymd = Strings.Left(oichR.Startymd, 6) & itNal
            ' If Teymd falls in the same month and before the computed end, the end is cut back to
            ' Teymd.
            If Trim(itR.Teymd) <> "" AndAlso Strings.Left(endymd, 6) = Strings.Left(itR.Teymd, 6) AndAlso Trim(itR.Teymd) < endymd Then endymd = Trim(itR.Teymd)
            ' No row is added when Teymd is in that month and the new start is already past it.
            If Not (Trim(itR.Teymd) <> "" AndAlso Strings.Left(endymd, 6) = Strings.Left(itR.Teymd, 6) And Trim(startymd) > Trim(itR.Teymd)) Then
                oldichAuto = ichTermCheck(oichR.Chart, oichR.Ibymd, oichR.Yuhyung, startymd, oichR.Jabo, True)
                ' The insert happens only when ichTermCheck finds no row for the new start, so a
                ' second call adds no duplicate.
                If oldichAuto = 0 Then
                    editichR.Initialize()
                    editichR.itAuto = oichR.itAuto
                    editichR.Chart = oichR.Chart
                    editichR.Ibymd = oichR.Ibymd
                    editichR.Saup = oichR.Saup
                    editichR.Yuhyung = oichR.Yuhyung
                    editichR.Etc2 = oichR.Etc2
                    editichR.Startymd = startymd
                    editichR.Endymd = endymd
                    editichR.Kwamok = oichR.Kwamok
                    editichR.Gubun = "1"
                    ' Gubun "2" marks the row that ends on Teymd. Only that row carries
                    ' itR.TeTime.
                    If Trim(editichR.Endymd) = Trim(itR.Teymd) Then editichR.Gubun = "2"
                    editichR.TeTime = ""
                    If Trim(editichR.Gubun) = "2" Then editichR.TeTime = itR.TeTime
                    editichR.Jabo = oichR.Jabo
                    editichR.Etc4 = "1"
                    editichR.Etc5 = "0"
                    editichR.inUser = oichR.inUser
                    ichTableInsert(editichR)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the day before the earliest later start for the same chart, admission date, type and
    ''' Jabo, or an empty string if there is none. A next start of 20240401 gives 20240331. The
    ''' strict &gt; leaves out a row with the same start.
    ''' </summary>
    Private Function nextTermCheck(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Startymd As String, ByVal Jabo As String) As String
        Dim RtnStr As String = ""
        Dim nextDate As String = ""

        Dim sMsg As String = " SELECT * FROM ich "
        sMsg = sMsg & " WHERE ch_chart = '" & Replace(Chart, "'", "''") & "' "
        sMsg = sMsg & " AND ch_ibymd = '" & Replace(Ibymd, "'", "''") & "' "
        sMsg = sMsg & " AND ch_yuhyung = '" & Replace(Yuhyung, "'", "''") & "' "
        sMsg = sMsg & " AND ch_jabo = '" & Replace(Jabo, "'", "''") & "' "
        sMsg = sMsg & " AND ch_startymd > '" & Replace(Startymd, "'", "''") & "' "
        sMsg = sMsg & " ORDER BY ch_startymd ASC "
        Dim dt As DataTable = My_SELECT(myCon, sMsg, WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            RtnStr = ""
        Else
            nextDate = Trim(CStr(dt.Rows(0)("ch_startymd") & ""))
            RtnStr = Format(DateAdd("d", -1, Format(Val(nextDate), "0000-00-00")), "yyyyMMdd")
        End If
        Return RtnStr
    End Function

    Private Sub sutakConv(ByVal msCon As SqlClient.SqlConnection)
        Dim snReq As DataTable
        Dim sMsg As String
        Dim totCnt As Integer
        Dim procCnt As Integer

        Dim sdpRecord As dpRecord = New dpRecord
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' The dp table must exist before dpTableInsert runs inside the loop.
        TableCreate(myCon, "", WSREC.DBDir, "dp")

        sMsg = " SELECT * FROM bs_req_hosp "
        sMsg = sMsg & " ORDER BY cnt ASC "
        snReq = MSSQL_SELECT(msCon, sMsg, "")
        ' With no source rows, a message is shown and nothing is written.
        If snReq.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", vbOKOnly + vbInformation, "한 빛 정 보 (주)")
            snReq = Nothing
            Exit Sub
        End If
        totCnt = snReq.Rows.Count
        procCnt = 0
        For Each row As DataRow In snReq.Rows
            ' DoEvents lets the form repaint and the progress bar move during a long loop.
            System.Windows.Forms.Application.DoEvents()
            procCnt = procCnt + 1
            Dim cnt As Integer = CInt(row("cnt"))
            Dim yreqGb As String = Trim(CStr(row("reqgb") & ""))
            Dim yhkind As String = Trim(CStr(row("hkind") & ""))

            ' The one dpRecord instance is used again for every row, so it is initialized first.
            sdpRecord.Initialize()
            Select Case Trim(yreqGb)
                Case "0"
                    sdpRecord.Gubun = "04"
                    ' A cnt of 7 becomes "07". Values of 100 and over keep all their digits.
                    sdpRecord.Code = Format(cnt, "00")
                    sdpRecord.Yoyangkiho = Trim(CStr(row("hgiho") & ""))
                    sdpRecord.Myung = Trim(CStr(row("hname") & ""))
                    ' An hkind outside 1 to 4 leaves Chamgo as Initialize set it.
                    Select Case Trim(yhkind)
                        Case "1"
                            sdpRecord.Chamgo = "3022304545"
                        Case "2"
                            sdpRecord.Chamgo = "2518253737"
                        Case "3"
                            sdpRecord.Chamgo = "2015202121"
                        Case "4"
                            sdpRecord.Chamgo = "1511151515"
                    End Select
                Case "1"
                    sdpRecord.Gubun = "01"
                    sdpRecord.Code = Format(cnt, "00")
                    sdpRecord.Yoyangkiho = Trim(CStr(row("hgiho") & ""))
                    sdpRecord.Myung = Trim(CStr(row("hname") & ""))
                    sdpRecord.Chamgo = "00"
            End Select
            ' The insert runs for every row, even when reqgb is neither "0" nor "1". Such a row
            ' only has the values set by Initialize.
            dpTableInsert(sdpRecord)
            With motherForm.barSub
                ' With 3 of 8 rows done, the value is 37.5, and CLng rounds it to 38.
                .Value = CLng((procCnt / totCnt) * 100)
                .Text = .Value & " %"
            End With
        Next
        snReq = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", vbOKOnly + vbInformation, "한 빛 정 보 (주)")
    End Sub
    Private Function kcomCodeMake(ByVal mainCD As String, Optional ByVal codeSeq As Integer = 0, Optional ByVal unionCD As String = "") As String
        Dim RtnStr As String
        ' This calls kcomCodeSeek, which returns an empty string when no row matches, so the
        ' suffixed code is used then.
        If codeSeq > 1 Then
            RtnStr = kcomCodeSeek(mainCD, unionCD)
            ' For mainCD "AB" and codeSeq 3 with no match, the result is "AB_3".
            If Trim(RtnStr) = "" Then RtnStr = mainCD & "_" & codeSeq
        Else
            ' When codeSeq is 1 or less, a numeric code of up to 8 characters is zero-padded:
            ' "1234" becomes "00001234". Any other code is returned unchanged.
            If IsNumeric(mainCD) AndAlso Len(mainCD) <= 8 Then
                RtnStr = Format(Val(mainCD), "00000000")
            Else
                RtnStr = mainCD
            End If
        End If
        Return RtnStr
    End Function
    Private Function kcomCodeSeek(ByVal mainCD As String, ByVal unionCD As String) As String
        Dim sMsg As String = " SELECT ys_code FROM ys "
        ' ys_etc15 is matched against mainCD and unionCD joined together. When more than one row
        ' matches, the lowest ys_code by sort order is returned.
        sMsg = sMsg & " WHERE ys_etc15 = '" & Replace(mainCD & unionCD, "'", "''") & "' "
        sMsg = sMsg & " ORDER BY ys_code ASC "
        Dim dt As DataTable = My_SELECT(myCon, sMsg, WSREC.DBDir)
        Dim RtnCode As String
        If dt.Rows.Count < 1 Then
            RtnCode = ""
        Else
            RtnCode = Trim(CStr(dt.Rows(0)("ys_code") & ""))
        End If
        dt.Dispose()
        dt = Nothing
        Return RtnCode
    End Function
End Class
