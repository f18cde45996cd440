' Converts every row of the m2result table into per-field records for each person and date, and
' reports progress on the owning form's bar and labels. Rows are read in resident-number then date
' order. For each row, the qualification type is mapped to a category code; types 7 and 8 also
' send a print flag through bhUpdate. Each non-empty disRegPrson1 to disRegPrson19 value is then
' passed to nMsgDisSave under its own item code, with the person's number, name, qualification
' date and row date.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports cspModCommon.modCommon
Partial Public Class frmOtherType12
	Inherits DevComponents.DotNetBar.OfficeForm


    ''' <summary>
    ''' The msCon connection is used only for the source query. The counters and labels on
    ''' motherForm are cleared first, so a rerun starts its progress from zero.
    ''' </summary>
    Private Sub careConv(msCon As SqlConnection)
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Dim aTable As DataTable

        Dim SQL As String
        Dim AllCount As Integer, ReadCount As Integer
        Dim TmpYmd As String, TmpYmdPrint As String
        Dim TmpJUMIN As String, TmpNAME As String
        Dim vL_cdgub As String, TmpQlfType As String, TmpSbrdnType As String, TmpObstRegDt As String
        Dim VL_chwidukdt As String

        Dim disRegPrson1 As String, disRegPrson2 As String, disRegPrson3 As String
        Dim disRegPrson4 As String, disRegPrson5 As String, disRegPrson6 As String
        Dim disRegPrson7 As String, disRegPrson8 As String, disRegPrson9 As String
        Dim disRegPrson10 As String, disRegPrson11 As String, disRegPrson12 As String

        Dim disRegPrson13 As String, disRegPrson14 As String, disRegPrson15 As String, disRegPrson16 As String
        Dim disRegPrson17 As String, disRegPrson18 As String, disRegPrson19 As String

        ' This call runs before any rows are read, so it happens even when the source query later
        ' returns nothing.
        Call TableExist(myCon, "", WSREC.DBDir, "nmsgdis", True)

        SQL = " SELECT * FROM m2result "
        SQL = SQL & " ORDER BY sujinjajuminno ASC, ymd ASC "

        aTable = MSSQL_SELECT(msCon, SQL, "")

        ' An empty result shows a notice and exits. The progress bar stays at the zero it was just
        ' reset to.
        If aTable.Rows.Count < 1 Then
            MsgBox("자격확인내역 자료가 없습니다.!!", MsgBoxStyle.Information, "가 온 시 스 템 (주)")
            aTable = Nothing
            Exit Sub
        End If

        ' AllCount is at least 1 here because of the check above, so the percentage division
        ' further down can never divide by zero.
        AllCount = aTable.Rows.Count: ReadCount = 0

        For Each vr As DataRow In aTable.Rows
            ' DoEvents lets the form repaint its labels and progress bar between rows during a
            ' long conversion.
            Application.DoEvents()
            ReadCount += 1

            ' Appending "" turns a DBNull column into an empty string before Trim, so missing
            ' values become "" instead of raising an error.
            TmpYmd = Trim(vr!Ymd & "")
            TmpJUMIN = Trim(vr!sujinjaJuminNo & ""): TmpNAME = Trim(vr!sujinjaJuminNm & "")

            TmpQlfType = Trim(vr!qlfType & "")
            TmpSbrdnType = Trim(vr!sbrdnType & "")
            TmpObstRegDt = Trim(vr!obstRegDt & "")
            VL_chwidukdt = Trim(vr!qlfChwidukDt & "")

            disRegPrson1 = Trim(vr!disRegPrson1 & "")
            disRegPrson2 = Trim(vr!disRegPrson2 & "")
            disRegPrson3 = Trim(vr!disRegPrson3 & "")
            disRegPrson4 = Trim(vr!disRegPrson4 & "")
            disRegPrson5 = Trim(vr!disRegPrson5 & "")
            disRegPrson6 = Trim(vr!disRegPrson6 & "")
            disRegPrson7 = Trim(vr!disRegPrson7 & "")
            disRegPrson8 = Trim(vr!disRegPrson8 & "")
            disRegPrson9 = Trim(vr!disRegPrson9 & "")
            disRegPrson10 = Trim(vr!disRegPrson10 & "")
            disRegPrson11 = Trim(vr!disRegPrson11 & "")
            disRegPrson12 = Trim(vr!disRegPrson12 & "")
            disRegPrson13 = Trim(vr!disRegPrson13 & "")
            disRegPrson14 = Trim(vr!disRegPrson14 & "")
            disRegPrson15 = Trim(vr!disRegPrson15 & "")
            disRegPrson16 = Trim(vr!disRegPrson16 & "")
            disRegPrson17 = Trim(vr!disRegPrson17 & "")
            disRegPrson18 = Trim(vr!disRegPrson18 & "")
            disRegPrson19 = Trim(vr!disRegPrson19 & "")

            ' The print flag is cleared on every row so that a value from the previous row is
            ' never carried into this one.
            TmpYmdPrint = ""

            ' For example, type "7" with sbrdnType "m011" gives code "05" and flag "4", because
            ' UCase makes the comparison case-insensitive. Type "3" or an empty type falls to Else
            ' and gives "06".
            Select Case Trim(TmpQlfType)

                Case "1", "2", "4", "5", "6"
                    vL_cdgub = "04"

                Case "7"
                    vL_cdgub = "05"
                    TmpYmdPrint = "1"

                    If UCase(TmpSbrdnType) = "M011" Then
                        TmpYmdPrint = "4"
                    End If

                Case "8"
                    vL_cdgub = "05"
                    TmpYmdPrint = "2"
                    ' This is a string comparison, not a date comparison, so it orders dates
                    ' correctly only when both values share one fixed-width format. An empty
                    ' obstRegDt is less than or equal to any ymd, so a non-empty sbrdnType alone
                    ' gives flag "7".
                    If Trim(TmpSbrdnType) <> "" And Trim(TmpObstRegDt) <= Trim(TmpYmd) Then
                        TmpYmdPrint = "7"
                    End If

                Case Else
                    vL_cdgub = "06"

            End Select

            ' Only qualification types 7 and 8 produce "05", so only those rows reach bhUpdate.
            If Trim(vL_cdgub) = "05" Then
                Call bhUpdate(TmpJUMIN, TmpYmd, TmpYmdPrint)
            End If

            motherForm.lblInfoSub.Text = "자격확인내역 변환 (" & ReadCount & "/" & AllCount & ")"

            ' Only items 1 and 4 receive the category code; every other item is saved with an
            ' empty code. A blank or whitespace-only field produces no call.
            If Trim(disRegPrson1) <> "" Then     '1:요양기관명
                Call nMsgDisSave("1", TmpJUMIN, TmpNAME, disRegPrson1, VL_chwidukdt, TmpYmd, vL_cdgub)
            End If

            If Trim(disRegPrson2) <> "" Then     '2:요양개시일자
                Call nMsgDisSave("2", TmpJUMIN, TmpNAME, disRegPrson2, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson3) <> "" Then     '3:요양종료일자
                Call nMsgDisSave("3", TmpJUMIN, TmpNAME, disRegPrson3, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson4) <> "" Then     '4:상실종류
                Call nMsgDisSave("4", TmpJUMIN, TmpNAME, disRegPrson4, VL_chwidukdt, TmpYmd, vL_cdgub)
            End If

            If Trim(disRegPrson5) <> "" Then     '5:상실일자
                Call nMsgDisSave("5", TmpJUMIN, TmpNAME, disRegPrson5, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson6) <> "" Then     '6:중복사유
                Call nMsgDisSave("6", TmpJUMIN, TmpNAME, disRegPrson6, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson7) <> "" Then     '7:완치여부
                Call nMsgDisSave("7", TmpJUMIN, TmpNAME, disRegPrson7, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson8) <> "" Then     '8:변경전 마취동의일자
                Call nMsgDisSave("8", TmpJUMIN, TmpNAME, disRegPrson8, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson9) <> "" Then     '9:변경사유
                Call nMsgDisSave("9", TmpJUMIN, TmpNAME, disRegPrson9, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson10) <> "" Then     'E:임신주수
                Call nMsgDisSave("E", TmpJUMIN, TmpNAME, disRegPrson10, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson11) <> "" Then     'F:최종월경일자
                Call nMsgDisSave("F", TmpJUMIN, TmpNAME, disRegPrson11, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson12) <> "" Then     'I:장애진단일자
                Call nMsgDisSave("I", TmpJUMIN, TmpNAME, disRegPrson12, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson13) <> "" Then     'J:산정특례 분류부호
                Call nMsgDisSave("J", TmpJUMIN, TmpNAME, disRegPrson13, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson14) <> "" Then     'K:산정특례 등록일자
                Call nMsgDisSave("K", TmpJUMIN, TmpNAME, disRegPrson14, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson15) <> "" Then     'L:산정특례 사유발생일자
                Call nMsgDisSave("L", TmpJUMIN, TmpNAME, disRegPrson15, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson16) <> "" Then     'M:희귀난치여부
                Call nMsgDisSave("M", TmpJUMIN, TmpNAME, disRegPrson16, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson17) <> "" Then     'N:결핵등록자여부
                Call nMsgDisSave("N", TmpJUMIN, TmpNAME, disRegPrson17, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson18) <> "" Then     'O:연락처
                Call nMsgDisSave("O", TmpJUMIN, TmpNAME, disRegPrson18, VL_chwidukdt, TmpYmd, "")
            End If

            If Trim(disRegPrson19) <> "" Then     'P:청구건수
                Call nMsgDisSave("P", TmpJUMIN, TmpNAME, disRegPrson19, VL_chwidukdt, TmpYmd, "")
            End If

            With motherForm.barSub
                ' CLng rounds half to even. For example, row 3 of 8 gives 37.5, which rounds to
                ' 38, and the last row always gives exactly 100.
                .Value = CLng((ReadCount / AllCount) * 100)
                .Text = .Value & " %"
            End With

        Next

        ' The completion message is shown only after every row has been processed.
        aTable = Nothing

        MsgBox("자격확인내역 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "가 온 시 스 템 (주)")

    End Sub


End Class
