' Converts bundle and symptom data from two Access files under the chosen data directory into the
' mc, mcc and mce tables reached through myCon. The helpers look up claim codes, material prices
' and coverage flags. mcConv drives the work: it opens both files and empties the three target
' tables. It then walks joined 묶음처방 rows and 증상 rows, writing one mc header per distinct code plus
' detail rows to mcc or mce. Progress shows on motherForm's bar and labels, and DoEvents keeps the
' form responsive.
Option Strict Off
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports pelnodexModCommon
Imports pelnodexModComRecord
Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Maps a coverage label to a flag: the four removal or stop labels give "5", while the listed
    ''' covered labels, a blank and any unknown text all give "0".
    ''' </summary>
    Private Function GupyeoCodeSeek(Gu As String) As String
        Select Case Trim(Gu)
            Case "급여", "보훈급여", ""
                GupyeoCodeSeek = "0"
            Case "삭제", "삭제(비급여전환)", "급여정지", "미생산"
                GupyeoCodeSeek = "5"
            Case Else
                GupyeoCodeSeek = "0"
        End Select
    End Function
    ''' <summary>
    ''' Returns 재료가 from the latest 보상품목 row whose 적용일 is on or before Ymd, or 0 when none matches;
    ''' the DESC order puts that row first. Ymd is read as a number and reshaped, so 12345678 is
    ''' compared as "1234-56-78".
    ''' </summary>
    Private Function TejangSeek(ByVal mbCon1 As OleDbConnection, ByVal yCode As String, ByVal Ymd As String) As String
        Dim mbQuery As String
        Dim mbData As DataTable

        mbQuery = " SELECT 재료가 FROM 보상품목 "
        mbQuery = mbQuery + " WHERE 청구코드 = '" & Replace(yCode, "'", "''") & "' "
        mbQuery = mbQuery + " AND 적용일 <= '" & Replace(Format(Val(Ymd), "0000-00-00"), "'", "''") & "' "
        mbQuery = mbQuery + " ORDER BY 적용일 DESC "

        mbData = modOtherDatabaseConnect.mbSelect(mbCon1, mbQuery)

        If mbData.Rows.Count = 0 Then
            TejangSeek = 0
        Else
            TejangSeek = mbData.Rows(0).Item("재료가")
        End If

        mbData = Nothing
    End Function

    ''' <summary>
    ''' Queues a dp record with Chamgo fixed to "00"; if a record with the same Gubun and Code is
    ''' already present, nothing is added, so repeated calls are harmless.
    ''' </summary>
    Private Sub dpAdd(ByVal dpGubun As String, ByVal dpCode As String, ByVal Yoyangkiho As String, Optional ByVal dpMyung As String = "")
        Dim dpTable As dpRecord
        dpTable = New dpRecord

        dpTable.Initialize()
        dpTable.Gubun = dpGubun
        dpTable.Code = dpCode
        dpTable.Yoyangkiho = Yoyangkiho
        dpTable.Myung = dpMyung
        dpTable.Chamgo = "00"
        If dpExist(dpTable.Gubun, dpTable.Code) = False Then dpTableInsert(dpTable)
    End Sub

    ''' <summary>
    ''' Runs two passes in order. An exception inside Try skips the completion message, but the
    ''' Finally block still closes both Access connections.
    ''' </summary>
    Private Sub mcConv()
        Dim PCon As OleDb.OleDbConnection = Nothing
        Dim YCon As OleDb.OleDbConnection = Nothing
        Dim mbPath As String
        Dim mbData As DataTable
        Dim mbQuery, Tquery As String
        Dim mcData As modComRecord.mcRecord
        Dim mceData As modComRecord.mceRecord
        Dim mccData As modComRecord.mccRecord
        Dim mcBefore As String = ""
        Dim ysCode2 As String = ""
        Dim mbTotal, mbCnt As Long
        Dim Gcode As String = ""
        Dim motherText As String = Trim(txtDataDir.Text)

        Try
        mbPath = motherText + "\기초자료\참고자료.mdb"
        modOtherDatabaseConnect.mbLoad(PCon, mbPath)

        mbPath = motherText + "\기초자료\처방자료.mdb"
        modOtherDatabaseConnect.mbLoad(YCon, mbPath)

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "mc", True)
        TableExist(myCon, "", WSREC.DBDir, "mcc", True)
        TableExist(myCon, "", WSREC.DBDir, "mce", True)

        ' Because the three target tables are emptied first, each run replaces earlier results
        ' rather than adding to them.
        Tquery = " DELETE FROM mc "
        My_EXECUTE(myCon, Tquery, WSREC.DBDir)

        Tquery = " DELETE FROM mcc "
        My_EXECUTE(myCon, Tquery, WSREC.DBDir)

        Tquery = " DELETE FROM mce "
        My_EXECUTE(myCon, Tquery, WSREC.DBDir)

        mbQuery = " SELECT * FROM 묶음처방 a, 묶음처방내용 b "
        mbQuery = mbQuery + ControlChars.Lf + " WHERE a.코드 = b.묶음처방 "
        ' Rows must arrive grouped by code and in 순번 order. A header is written only when the code
        ' changes, and later detail rows take their code from the mcData kept from that header.
        mbQuery = mbQuery + ControlChars.Lf + " ORDER BY a.코드, b.순번 "

        mbData = modOtherDatabaseConnect.mbSelect(PCon, mbQuery)

        mbTotal = mbData.Rows.Count
        mbCnt = 0
        For Each tRow As DataRow In mbData.Rows
            System.Windows.Forms.Application.DoEvents()
            mbCnt += 1

            If mcBefore <> Trim(tRow("코드") & "") Then
                mcBefore = Trim(tRow("코드") & "")
                mcData.Initialize()
                mcData.Code = mcBefore
                mcData.Jinchal = "00"
                mcData.HmCode = "99"
                mcData.Myung = Trim(tRow("내용") & "")
                mcData.grpCheck = "0"
                mcTableInsert(mcData)
            End If

            ' A 증상 flag of "1" makes the row a symptom line in mcc; any other row becomes an mce
            ' entry, typed "B" when 병명 is "1" and "A" otherwise.
            If Trim(tRow("증상") & "") = "1" Then
                mccData.Initialize()
                mccData.mcCode = mcData.Code
                mccData.Gubun = "A"
                mccData.Dup = Trim(tRow("순번") & "")
                mccData.Myung = GetStr(Trim(tRow("처방명칭") & ""), 0)
                mccTableInsert(mccData)
            Else
                mceData.Initialize()
                mceData.Code = mcData.Code
                mceData.Index = IIf(Trim(tRow("병명") & "") = "1", "B", "A")
                mceData.Dup = Trim(tRow("순번") & "")
                Select Case UCase(mceData.Index)
                    Case "B"
                        mceData.ysCode = Trim(tRow("처방코드") & "")

                        ' Codes longer than three characters get a dot after the third, so "ABCDE"
                        ' becomes "ABC.DE"; shorter codes stay as read.
                        If Len(Trim(mceData.ysCode)) > 3 Then
                            mceData.ysCode = Microsoft.VisualBasic.Left(mceData.ysCode, 3) & "." & Mid(mceData.ysCode, 4)
                        End If

                    Case Else
                        ' Type A rows resolve their code through YsCodeSeek and take numeric 용량
                        ' and 일수 as daily and total amounts, keeping "1" when the text is not
                        ' numeric.
                        mceData.ysCode = YsCodeSeek(YCon, Trim(tRow("처방코드") & ""))
                        mceData.ilto = "1"
                        If IsNumeric(Trim(tRow("용량") & "")) Then mceData.ilto = CSng(Trim(tRow("용량") & ""))
                        mceData.chongto = "1"
                        If IsNumeric(Trim(tRow("일수") & "")) Then mceData.chongto = CSng(Trim(tRow("일수") & ""))
                        mceData.Haesu = "1"

                        mceData.Yongbup = Trim(tRow("용법") & "")


                        ' A zero amount is reset to "1", so stored daily amounts and counts are
                        ' never zero.
                        If Val(mceData.ilto) = 0 Then mceData.ilto = "1"
                        If Val(mceData.Haesu) = 0 Then mceData.Haesu = "1"
                        mceData.Yewe = yeweSeek(mceData.ysCode, mceData.Gupyeo, Gcode)
                        ' When Gcode holds a positive number after the yeweSeek call, the daily
                        ' amount is overwritten with "1.1".
                        If Val(Gcode) > 0 Then mceData.ilto = "1.1"
                End Select

                motherForm.lblInfoSub.Text = "묶음코드변환 => 묶음코드:" & mcData.Code & " 묶음명칭:" & mcData.Myung & " 약수가코드:" & mceData.ysCode & " 약수가명칭:" & ysCode2

                mceTableInsert(mceData)

            End If

            With motherForm
                ' Percent done is count over total, e.g. 50 of 200 rows gives 25; the loop body
                ' runs only when rows exist, so mbTotal is never zero here.
                .barSub.Value = CLng((mbCnt / mbTotal) * 100)
                .barSub.Text = .barSub.Value & " %"
            End With

        Next

        mbData = Nothing

        motherForm.barSub.Value = 0

        mcBefore = ""
        mbQuery = " SELECT * FROM 증상 "
        mbQuery = mbQuery + " ORDER BY 코드 "

        mbData = modOtherDatabaseConnect.mbSelect(PCon, mbQuery)

        If mbData.Rows.Count > 0 Then
            mbTotal = mbData.Rows.Count
            mbCnt = 0

            For Each tRow As DataRow In mbData.Rows
                System.Windows.Forms.Application.DoEvents()
                mbCnt += 1
                mccData.Initialize()
                ' Symptom codes get a "cc" prefix and their headers use HmCode "98", keeping them
                ' apart from the "99" bundle headers of the first pass; mcBefore still tracks the
                ' unprefixed code.
                mccData.mcCode = "cc" & Trim(tRow("코드") & "")
                mccData.Gubun = "A"
                mccData.Dup = Trim(tRow("순번") & "")
                mccData.Myung = GetStr(Trim(tRow("처방명칭") & ""), 0)
                motherForm.lblInfoSub.Text = "증상 데이터 변환중"

                ' mcBefore is cleared before this loop, so the first symptom code gets a header.
                If mcBefore <> Trim(tRow("코드") & "") Then
                    mcData.Initialize()
                    mcData.Code = mccData.mcCode
                    mcData.Jinchal = "00"
                    mcData.HmCode = "98"
                    mcData.Myung = Trim(tRow("내용") & "")
                    mcData.grpCheck = "0"
                    mcTableInsert(mcData)
                    mcBefore = Trim(tRow("코드") & "")
                End If

                mccTableInsert(mccData)

                With motherForm
                    .barSub.Value = CLng((mbCnt / mbTotal) * 100)
                    .barSub.Text = .barSub.Value & " %"
                End With
            Next
        End If

        Finally
            ' Runs whether or not conversion fails, so both files are released before any
            ' exception leaves the method.
            If PCon IsNot Nothing Then PCon.Close()
            If YCon IsNot Nothing Then YCon.Close()
            PCon = Nothing
            YCon = Nothing
        End Try
        ' Reached only when the Try block completed, since exceptions are not caught here.
        MsgBox("묶음코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예시상사 (주)")

    End Sub

    ''' <summary>
    ''' Looks up the claim code for a prescription code in 처방자료, limited to 코드구분 1 and 행위가산 below 7;
    ''' with no row or a blank claim code the input is returned instead.
    ''' </summary>
    Private Function YsCodeSeek(ByVal mbCon1 As OleDbConnection, ByVal ysCode As String) As String
        Dim mbQuery As String
        Dim mbData As DataTable

        mbQuery = " SELECT 청구코드 FROM 처방자료 "
        mbQuery = mbQuery + " WHERE 처방코드 = '" & Replace(ysCode, "'", "''") & "' "
        mbQuery = mbQuery + " AND 코드구분 = 1 "
        mbQuery = mbQuery + " AND 행위가산 < 7 "

        mbData = modOtherDatabaseConnect.mbSelect(mbCon1, mbQuery)

        If mbData.Rows.Count = 0 Then
            YsCodeSeek = ysCode
        ElseIf Trim(mbData.Rows(0).Item("청구코드") & "") = "" Then
            YsCodeSeek = ysCode
        Else
            YsCodeSeek = Trim(mbData.Rows(0).Item("청구코드") & "")
        End If

        mbData = Nothing

        ' Any numeric result, including a returned input, is zero-padded to eight digits, so
        ' "1234" becomes "00001234".
        If IsNumeric(YsCodeSeek) Then YsCodeSeek = Format(Val(YsCodeSeek), "00000000")
    End Function

End Class
