' Converts inpatient admissions read over a SQL Server connection into local it, ich and bsh
' records. itConv reads every tb_입원정보 row whose 입원상태 is not '5' and passes each one to itConvOne,
' moving motherForm's progress bar as it goes. itConvOne writes one it row, then a base ich row,
' more ich rows from tb_환자평가표기본 and from linked rows with 입원상태 '5', and bsh rows from tb_입원병동.
' Each ich and bsh record copies itR.Auto as read after itTableInsert returns. neoChojaeSeek and
' neoBscodeSeek translate source codes into the target's visit code and ward-room code.
Imports System.Data.SqlClient
Imports pelnodexModCommon

Imports pelnodexCalculateStructure.clsCalculateStructure
Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Maps the source 초재진구분, plus the night flag, to the target code. For example, "0" with 야간공휴구분
    ''' "1" gives "3", and "1" with any other flag gives "2". Both inputs are trimmed before
    ''' matching.
    ''' </summary>
    Private Function neoChojaeSeek(초재진구분 As String, 야간공휴구분 As String) As String
        '변경전
        '초재진구분 => 1:초진, 2:재진, 3:야간, 4:야간재진,6:타과의뢰초진,7:타과의뢰재진,9:강제적초진
        '변경후
        '초재진구분 => 1:초진, 2:재진, 3:응급야간초진, 4:응급야간재진,5:??,6:타과의뢰초진,7:타과의뢰재진,D:타과의뢰야간재진
        'Evisit     9:실시간야간 , A:실시간야간재진,  B,C ?? , D:타과의뢰실시간야간재진
        Select Case Trim(초재진구분)
            ' Only "0" and "1" look at the night flag. Every other code maps to a fixed value.
            Case "0"
                If Trim(야간공휴구분) = "1" Then
                    Return "3"
                Else
                    Return "1"
                End If
            Case "1"
                If Trim(야간공휴구분) = "1" Then
                    Return "4"
                Else
                    Return "2"
                End If
            Case "2"
                Return "A"
            Case "3"
                Return "9"
            Case "4"
                Return "1"
            Case "5"
                Return "7"
            Case "6"
                Return "1"
            Case "7"
                Return "D"
            Case "9"
                Return "7"
        End Select
        ' Any value not listed above, including an empty string, falls through to "8".
        Return "8"
    End Function
    ''' <summary>
    ''' msCon is the source connection. The target tables are reached through myCon and WSREC.DBDir.
    ''' </summary>
    Private Sub itConv(msCon As SqlConnection)
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' All six target tables, including their log tables, are checked with TableExist before
        ' any row is converted.
        Call TableExist(myCon, "", WSREC.DBDir, "it", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ich", True)
        Call TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bshlog", True)



        Dim sQry As String
        sQry = " SELECT * FROM tb_입원정보 "
        ' Rows with 입원상태 '5' are left out here because itConvOne adds them through 입원ID_S as extra
        ' ich rows of their parent admission.
        sQry += " WHERE 입원상태 <> '5' "
        ' Sorting by chart, date and ID converts each patient's admissions in time order.
        sQry += " ORDER BY 챠트번호 ASC, 입원일자 ASC, 입원ID ASC "
        Dim dTable As DataTable = MSSQL_SELECT(msCon, sQry, "")
        ' When there are no rows, a message is shown and nothing is converted.
        If dTable.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", MsgBoxStyle.Information, "샘플 의료정보 (주)")
            dTable = Nothing
            Exit Sub
        End If
        Dim iTotal As Integer = dTable.Rows.Count
        Dim iCount As Integer = 0
        For Each dRow As DataRow In dTable.Rows
            ' DoEvents lets the form repaint and update its labels during the long loop.
            Application.DoEvents()
            iCount += 1
            ' The Boolean result is ignored, so skipped rows still advance the progress count.
            Call itConvOne(msCon, dRow, False, "")
            With motherForm.barSub
                ' For example, row 3 of 8 gives 3/8*100 = 37.5, which CLng rounds to 38.
                .Value = CLng(iCount / iTotal * 100)
                .Text = .Value & " %"
            End With
        Next
        dTable = Nothing
        MsgBox("입퇴원변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘플 의료정보 (주)")
    End Sub
    ''' <summary>
    ''' Finds the local bs row whose bs_etc2 and bs_etc3 match the source ward and room names. It
    ''' returns bs_dong followed by bs_sil from the first match, or an empty string when nothing
    ''' matches.
    ''' </summary>
    Private Function neoBscodeSeek(Dong As String, Sil As String) As String

        Dim sQry As String = " SELECT * FROM bs "
        ' Backslashes and single quotes are doubled so that a name containing them stays inside
        ' the string literal.
        sQry += "  WHERE bs_etc2 = '" & Replace(Replace(Dong, "\", "\\"), "'", "''") & "' "
        sQry += " AND bs_etc3 = '" & Replace(Replace(Sil, "\", "\\"), "'", "''") & "' "
        Dim dTable As DataTable = My_SELECT(myCon, sQry, WSREC.DBDir)
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Return ""
        End If

        ' Appending "" turns a DBNull value into an empty string before Trim runs.
        Dim bsCode As String = Trim(dTable.Rows(0).Item("bs_dong") & "") & Trim(dTable.Rows(0).Item("bs_sil") & "")
        dTable = Nothing
        Return bsCode
    End Function
    ''' <summary>
    ''' Returns False, and writes nothing, when the chart is blank or 입원상태 is "2". Otherwise it
    ''' returns True. When notMessage is True, the status label is not updated.
    ''' </summary>
    Private Function itConvOne(msCon As SqlConnection, dR As DataRow, Optional ByVal notMessage As Boolean = False, Optional ByVal ofChart As String = "") As Boolean
        Dim itR As New itRecord
        Dim ichR As New ichRecord
        Dim bshR As New bshRecord
        Dim ichRsave As New ichRecord
        Dim sQry As String, dTable As DataTable

        Dim chart As String = ""
        Dim inID As String = ""
        Dim inCondition As String = ""
        Dim janApply As String = ""


        itR.Initialize()
        chart = Trim(dR("챠트번호") & "")
        If Trim(chart) = "" Then
            Return False
        End If
        inCondition = Trim(dR("입원상태") & "")

        If Trim(inCondition) = "2" Then
            Return False
        End If
        inID = Trim(dR("입원ID") & "")
        janApply = Trim(dR("정액정율구분") & "")

        itR.Chart = neoChartSeek(chart)
        ' Dashes are removed, so yyyy-MM-dd becomes yyyyMMdd. The time "09:30:00" becomes "093000"
        ' and then, after Left 4, "0930".
        itR.Ibymd = Replace(Trim(dR("입원일자") & ""), "-", "")
        itR.IbTime = Replace(Trim(dR("입원시간") & ""), ":", "")
        itR.IbTime = Microsoft.VisualBasic.Left(itR.IbTime, 4)
        itR.Fymd = Replace(Trim(dR("최초입원일자") & ""), "-", "")
        ' A missing first admission date falls back to this admission's date.
        If Trim(itR.Fymd) = "" Then
            itR.Fymd = itR.Ibymd
        End If
        itR.Jinchal = Trim(dR("진료실코드") & "")
        ' Saup is derived from both the room code and the admission date.
        itR.Saup = DoctorSaupSeek3(itR.Jinchal, itR.Ibymd)
        itR.Chojae = neoChojaeSeek(Trim(dR("초재진구분") & ""), Trim(dR("야간공휴구분") & ""))
        itR.Teymd = Replace(Trim(dR("퇴원일자") & ""), "-", "")
        itR.TeTime = Replace(Trim(dR("퇴원시간") & ""), ":", "")
        itR.TeTime = Microsoft.VisualBasic.Left(itR.TeTime, 4)
        ' A discharge time without a discharge date is dropped.
        If Trim(itR.Teymd) = "" Then
            itR.TeTime = ""
        End If
        ' 입원상태 "0" forces a blank discharge date and time, whatever the source columns hold.
        Select Case Trim(inCondition)
            Case "0"
                itR.Teymd = ""
                itR.TeTime = ""
        End Select
        ' Gubun is "0" for an open stay and "2" once a discharge date exists. The base ich record
        ' copies this value.
        itR.Gubun = "0"
        If Trim(itR.Teymd) <> "" Then itR.Gubun = "2"

        itR.bsCode = neoBscodeSeek(Trim(dR("병동명") & ""), Trim(dR("병실명") & ""))
        ' The bed is appended only when a ward-room code was found, so an unmatched ward leaves
        ' bsCode empty.
        If Trim(itR.bsCode) <> "" Then
            itR.bsCode += Trim(dR("침대") & "")
        End If
        itR.doLoad = Trim(dR("입원경로") & "")
        itR.ibLoad = Trim(dR("도착경로") & "")
        itR.Chamgo = ""
        itR.Etc2 = 0
        ' hosGubun "2" sets Etc2 to 1, and that value later decides whether Etc4 can be set.
        If Trim(selR.hosGubun) = "2" Then
            itR.Etc2 = 1
        End If
        itR.Username = ""
        itR.encType = WSREC.Setup237

        ' injukRead fills in the patient fields from the chart before the insert, so the status
        ' label below can show the name.
        Call injukRead(itR.Chart, itR.Suname, itR.Jumin, itR.birthDay, itR.Sex)
        Call itTableInsert(itR)
        If notMessage = False Then
            motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itR.Chart & _
            "  수진자명:" & itR.Suname & _
            "  입원일자:" & Format(Val(itR.Ibymd), "0000년 00월 00일")
        End If


        ' The base ich record covers the whole stay, from the admission date to the discharge
        ' date.
        ichR.Initialize()
        ichR.itAuto = itR.Auto
        ichR.Chart = itR.Chart
        ichR.Ibymd = itR.Ibymd
        ichR.Saup = itR.Saup
        ichR.Etc2 = Trim(dR("보호종별") & "")
        ichR.Startymd = itR.Ibymd
        ichR.Endymd = itR.Teymd
        ichR.Kwamok = Trim(dR("진료과목") & "")
        ichR.Gubun = itR.Gubun
        ichR.TeTime = itR.TeTime
        ichR.Jabo = "0"
        ichR.Etc4 = 0
        ichR.Etc5 = 0
        Dim mYuhyung As String = ""
        Dim yuhyungCode As String = Trim(dR("보험구분") & "")
        ichR.Yuhyung = neoYuhyungSeek(yuhyungCode, mYuhyung)
        ' Etc4 becomes 1 only when hosGubun is "2", Etc2 is "1" and janApply is "1" or "4". In
        ' every other case it stays 0.
        If Trim(selR.hosGubun) = "2" Then
            If Trim(itR.Etc2) = "1" Then
                Select Case Trim(janApply)
                    Case "0"
                        ichR.Etc4 = 0
                    Case "1", "4"
                        ichR.Etc4 = 1
                End Select
            End If
        End If
        Call ichTableInsert(ichR)
        ' ichRsave supplies the base record's Etc2, Kwamok and Yuhyung to the tb_환자평가표기본 records
        ' below.
        ichRsave = ichR
        ' chSeparation runs when the stay is still open or when the first six characters (year and
        ' month) of the start and end dates differ.
        If Trim(ichRsave.Endymd) = "" Or Microsoft.VisualBasic.Left(ichRsave.Startymd, 6) <> Microsoft.VisualBasic.Left(ichRsave.Endymd, 6) Then
            Call chSeparation(itR, ichRsave)
        End If

        '평가표 정보등록
        sQry = " SELECT * FROM tb_환자평가표기본 "
        ' Single quotes are doubled in both keys so that they stay inside the literals.
        sQry += " WHERE 입원ID = '" & Replace(inID, "'", "''") & "' "
        sQry += " AND 챠트번호 = '" & Replace(chart, "'", "''") & "' "
        ' Only rows with 문서구분 2 or 3 that are not deleted are used, ordered by start date.
        sQry += " AND 문서구분 IN ( 2, 3 ) "
        sQry += " AND 삭제구분 <> 1 "
        sQry += " ORDER BY 요양개시일 ASC"

        dTable = MSSQL_SELECT(msCon, sQry, "")
        If dTable.Rows.Count > 0 Then
            For Each dRow As DataRow In dTable.Rows
                ichR.Initialize()
                ichR.itAuto = itR.Auto
                ichR.Chart = itR.Chart
                ichR.Ibymd = itR.Ibymd
                ichR.Saup = itR.Saup
                ichR.Etc2 = ichRsave.Etc2
                ichR.Startymd = Replace(Trim(dRow("요양개시일") & ""), "-", "")
                ichR.Endymd = Replace(Trim(dRow("요양종료일") & ""), "-", "")
                ' An end date of 99991231 is treated as open-ended and stored as blank.
                If Trim(ichR.Endymd) = "99991231" Then
                    ichR.Endymd = ""
                End If
                ichR.Kwamok = ichRsave.Kwamok
                ichR.TeTime = ""
                ' A record whose end equals the discharge date takes the admission's Gubun and
                ' time. This also covers the case where both are blank, which gives "0". Otherwise
                ' Gubun is "1" if the stay is discharged or this record has its own end date.
                If Trim(itR.Teymd) = Trim(ichR.Endymd) Then
                    ichR.Gubun = itR.Gubun
                    ichR.TeTime = itR.TeTime
                Else
                    If Trim(itR.Teymd) <> "" Then
                        ichR.Gubun = "1"
                    Else
                        ichR.Gubun = "0"
                        If Trim(ichR.Endymd) <> "" Then
                            ichR.Gubun = "1"
                        End If
                    End If
                End If
                ichR.Jabo = "0"
                ' These records get Etc4 3, which sets them apart from the base record's 0 or 1.
                ichR.Etc4 = 3
                ichR.Etc5 = 0
                ichR.Yuhyung = ichRsave.Yuhyung
                Call ichTableInsert(ichR)
                ' After each insert, ichExistUpdate is called with the parent it record and the
                ' new ich record.
                Call ichExistUpdate(itR, ichR)
            Next
        End If
        dTable = Nothing

        '특진변경
        sQry = " SELECT * FROM tb_입원정보 "
        ' Finds the linked rows with 입원상태 '5' that point back to this admission through 입원ID_S.
        sQry += " WHERE 입원ID_S ='" & Replace(inID, "'", "''") & "'  "
        sQry += " AND 입원상태 = '5' "
        dTable = MSSQL_SELECT(msCon, sQry, "")
        If dTable.Rows.Count > 0 Then
            For Each dRow As DataRow In dTable.Rows
                ichR.Initialize()
                ichR.itAuto = itR.Auto
                ichR.Chart = itR.Chart
                ichR.Ibymd = itR.Ibymd
                ' These records span the whole stay, with Saup fixed at "02" and Jabo at "4".
                ' Their Kwamok and Yuhyung come from the linked row.
                ichR.Saup = "02"
                ichR.Etc2 = ichRsave.Etc2
                ichR.Startymd = itR.Ibymd
                ichR.Endymd = itR.Teymd
                ichR.Kwamok = Trim(dRow("진료과목") & "")
                ichR.Gubun = itR.Gubun
                ichR.TeTime = itR.TeTime
                ichR.Jabo = "4"
                ichR.Etc4 = 0
                ichR.Etc5 = 0
                yuhyungCode = Trim(dRow("보험구분") & "")
                ichR.Yuhyung = neoYuhyungSeek(yuhyungCode, "")
                Call ichTableInsert(ichR)
                ' This uses the same open-or-crosses-a-month test as the base record.
                If Trim(ichR.Endymd) = "" Or Microsoft.VisualBasic.Left(ichR.Startymd, 6) <> Microsoft.VisualBasic.Left(ichR.Endymd, 6) Then
                    Call chSeparation(itR, ichR)
                End If
            Next
        End If
        dTable = Nothing

        '입원병동변경
        sQry = " SELECT * FROM tb_입원병동 "
        sQry += " WHERE 입원ID ='" & Replace(inID, "'", "''") & "'  "
        ' Val and the format turn yyyyMMdd back into yyyy-MM-dd, so only ward moves on or after
        ' admission are read.
        sQry += " AND 입실일자 >= '" & Format(Val(itR.Ibymd), "0000-00-00") & "' "
        dTable = MSSQL_SELECT(msCon, sQry, "")

        ' With no ward rows, a single bsh record is written at the admission date and time, using
        ' itR.bsCode.
        If dTable.Rows.Count < 1 Then
            bshR.Initialize()
            bshR.itAuto = itR.Auto
            bshR.Chart = itR.Chart
            bshR.Ibymd = itR.Ibymd
            bshR.Ymd = itR.Ibymd
            bshR.bsCode = itR.bsCode
            bshR.Jinchal = itR.Jinchal
            bshR.Time = itR.IbTime
            Call bshTableInsert(bshR)
        Else
            For Each dRow As DataRow In dTable.Rows
                bshR.Initialize()
                bshR.itAuto = itR.Auto
                bshR.Chart = itR.Chart
                bshR.Ibymd = itR.Ibymd
                bshR.Ymd = Replace(Trim(dRow("입실일자") & ""), "-", "")
                ' The ward, room and bed come from the admission row dR and not from dRow. Every
                ' record in this loop therefore gets the same code, and only Ymd differs.
                bshR.bsCode = neoBscodeSeek(Trim(dR("병동명") & ""), Trim(dR("병실명") & ""))
                If Trim(bshR.bsCode) <> "" Then
                    bshR.bsCode += Trim(dR("침대") & "")
                End If
                bshR.Jinchal = itR.Jinchal
                ' The time is fixed at "1200" because the ward rows give only a date.
                bshR.Time = "1200"
                Call bshTableInsert(bshR)
            Next
            ' The it row is then updated with the last bsh record's code.
            itR.bsCode = bshR.bsCode
            '실제 병실코드
            sQry = " UPDATE it SET "
            sQry += " it_bscode = '" & Replace(Replace(itR.bsCode, "\", "\\"), "'", "''") & "' "
            sQry += " WHERE it_auto = " & itR.Auto & " "
            Call My_EXECUTE(myCon, sQry, WSREC.DBDir)

        End If
        dTable = Nothing


        Return True
    End Function


End Class
