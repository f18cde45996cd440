' Converts every row of m2result, read over the passed connection in resident-number then date
' order, into calls to nMsgDisSave, one for each non-blank condition column. For each row, qlfType
' sets a year code and sometimes a type code, and bhUpdate runs when the year code is "05".
' TableExist is called for nmsgdis before the query. motherForm's labels and sub-bar are reset at
' the start, updated per row and closed with a completion message box.
Imports System.Data.SqlClient
Imports pelnodexModCommon

Partial Public Class frmOtherType13
	Inherits DevComponents.DotNetBar.OfficeForm

	Private Sub careConv(ByVal msCon As SqlConnection)

		' Progress controls are cleared first, so an early exit on an empty table leaves them at
		' zero rather than at a previous run's value.
		motherForm.barSub.Value = 0
		motherForm.lblInfoMain.Text = ""
		motherForm.lblInfoSub.Text = ""

		Call TableExist(myCon, "", WSREC.DBDir, "nmsgdis", True)

		Dim SQL As String
		SQL = " SELECT * FROM m2result "
		SQL = SQL & " ORDER BY sujinjajuminno ASC, ymd ASC "
		Dim data As DataTable = MSSQL_SELECT(msCon, SQL, "")
		' No rows means nothing is written: the method shows a message and returns before any
		' bhUpdate or nMsgDisSave call.
		If data.Rows.Count < 1 Then
			MsgBox("자격확인내역 자료가 없습니다.!!", 64 + 0, "예 시 회 사 (주)")
			data = Nothing
			Exit Sub
		End If
		Dim totCnt As Integer = data.Rows.Count
		Dim RowCnt As Integer = 0
		For Each rows As DataRow In data.Rows
			' DoEvents lets the labels and bar repaint during a long loop, because the whole
			' conversion runs on the UI thread.
			System.Windows.Forms.Application.DoEvents()
			RowCnt = RowCnt + 1

			Dim pYmd As String = Trim(rows!Ymd & "")
			Dim pJumin As String = Trim(rows!sujinjaJuminNo & "")
			Dim pName As String = Trim(rows!sujinjaJuminNm & "")
			Dim pQlfType As String = Trim(rows!qlfType & "")
			Dim pSbrdnType As String = Trim(rows!sbrdnType & "")
			Dim pObstRegDt As String = Trim(rows!obstRegDt & "")
			Dim pQlfChwidukDt As String = Trim(rows!qlfChwidukDt & "")
			' From here the columns disRegPrson1 to disRegPrson19 are taken in order, and each
			' feeds exactly one of the save calls below with its own fixed code.
			Dim pChwidukLDt As String = Trim(rows!disRegPrson1 & "")
			Dim pChwidukCon1 As String = Trim(rows!disRegPrson2 & "")
			Dim pChwidukCon2 As String = Trim(rows!disRegPrson3 & "")
			Dim pLimitStartDt As String = Trim(rows!disRegPrson4 & "")
			Dim pLimitEndDt As String = Trim(rows!disRegPrson5 & "")
			Dim pReDt As String = Trim(rows!disRegPrson6 & "")
			Dim pReCon1 As String = Trim(rows!disRegPrson7 & "")
			Dim pReCon2 As String = Trim(rows!disRegPrson8 & "")
			Dim pReConCount As String = Trim(rows!disRegPrson9 & "")
			Dim pReConE3 As String = Trim(rows!disRegPrson10 & "")
			Dim pHereA2 As String = Trim(rows!disRegPrson11 & "")
			Dim pHereB1 As String = Trim(rows!disRegPrson12 & "")
			Dim pSinSulA1 As String = Trim(rows!disRegPrson13 & "")
			Dim pSinSulCount As String = Trim(rows!disRegPrson14 & "")
			Dim pSinSulCon As String = Trim(rows!disRegPrson15 & "")
			Dim pKiExt1 As String = Trim(rows!disRegPrson16 & "")
			Dim pKiExt3 As String = Trim(rows!disRegPrson17 & "")
			Dim pCountExt1 As String = Trim(rows!disRegPrson18 & "")
			Dim pCountExt2 As String = Trim(rows!disRegPrson19 & "")

			Dim pYear As String
			Dim pDisType As String = ""
			' qlfType "1", "2", "4", "5" and "6" give "04", "7" and "8" give "05", and anything
			' else, including blank, gives "06". Only the "05" cases set pDisType.
			Select Case Trim(pQlfType)
				Case "1" : pYear = "04"
				Case "2" : pYear = "04"
				Case "4" : pYear = "04"
				Case "5" : pYear = "04"
				Case "6" : pYear = "04"
				Case "7" : pYear = "05"
					pDisType = "1"
					' UCase makes the match case-insensitive, so "m011" also gives "4".
					If UCase(pSbrdnType) = "M011" Then pDisType = "4"

				Case "8" : pYear = "05"
					pDisType = "2"
					' This is an ordinal string comparison, so it orders dates correctly only when
					' both are in the same fixed-width form: "20200101" <= "20200315" gives "7". A
					' blank obstRegDt compares below any pYmd, so a non-blank sbrdnType alone is
					' then enough.
					If Trim(pSbrdnType) <> "" And Trim(pObstRegDt) <= Trim(pYmd) Then pDisType = "7"

				Case Else : pYear = "06"
			End Select
			If Trim(pYear) = "05" Then Call bhUpdate(pJumin, pYmd, pDisType)

			motherForm.lblInfoSub.Text = "자격확인내역 변환 (" & RowCnt & "/" & totCnt & ")"
			' Only codes "1" and "4" receive the year code; every other call passes an empty
			' string.
			If Trim(pChwidukLDt) <> "" Then Call nMsgDisSave("1", pJumin, pName, pChwidukLDt, pQlfChwidukDt, pYmd, pYear)
			If Trim(pChwidukCon1) <> "" Then Call nMsgDisSave("2", pJumin, pName, pChwidukCon1, pQlfChwidukDt, pYmd, "")
			If Trim(pChwidukCon2) <> "" Then Call nMsgDisSave("3", pJumin, pName, pChwidukCon2, pQlfChwidukDt, pYmd, "")
			If Trim(pLimitStartDt) <> "" Then Call nMsgDisSave("4", pJumin, pName, pLimitStartDt, pQlfChwidukDt, pYmd, pYear)
			If Trim(pLimitEndDt) <> "" Then Call nMsgDisSave("5", pJumin, pName, pLimitEndDt, pQlfChwidukDt, pYmd, "")
			If Trim(pReDt) <> "" Then Call nMsgDisSave("6", pJumin, pName, pReDt, pQlfChwidukDt, pYmd, "")
			If Trim(pReCon1) <> "" Then Call nMsgDisSave("7", pJumin, pName, pReCon1, pQlfChwidukDt, pYmd, "")
			If Trim(pReCon2) <> "" Then Call nMsgDisSave("8", pJumin, pName, pReCon2, pQlfChwidukDt, pYmd, "")
			If Trim(pReConCount) <> "" Then Call nMsgDisSave("9", pJumin, pName, pReConCount, pQlfChwidukDt, pYmd, "")
			If Trim(pReConE3) <> "" Then Call nMsgDisSave("E", pJumin, pName, pReConE3, pQlfChwidukDt, pYmd, "")
			If Trim(pHereA2) <> "" Then Call nMsgDisSave("F", pJumin, pName, pHereA2, pQlfChwidukDt, pYmd, "")

			If Trim(pHereB1) <> "" Then Call nMsgDisSave("I", pJumin, pName, pHereB1, pQlfChwidukDt, pYmd, "")
			If Trim(pSinSulA1) <> "" Then Call nMsgDisSave("J", pJumin, pName, pSinSulA1, pQlfChwidukDt, pYmd, "")
			If Trim(pSinSulCount) <> "" Then Call nMsgDisSave("K", pJumin, pName, pSinSulCount, pQlfChwidukDt, pYmd, "")
			If Trim(pSinSulCon) <> "" Then Call nMsgDisSave("L", pJumin, pName, pSinSulCon, pQlfChwidukDt, pYmd, "")
			If Trim(pKiExt1) <> "" Then Call nMsgDisSave("M", pJumin, pName, pKiExt1, pQlfChwidukDt, pYmd, "")

			If Trim(pKiExt3) <> "" Then Call nMsgDisSave("N", pJumin, pName, pKiExt3, pQlfChwidukDt, pYmd, "")
			If Trim(pCountExt1) <> "" Then Call nMsgDisSave("O", pJumin, pName, pCountExt1, pQlfChwidukDt, pYmd, "")
			If Trim(pCountExt2) <> "" Then Call nMsgDisSave("P", pJumin, pName, pCountExt2, pQlfChwidukDt, pYmd, "")

			With motherForm.barSub
				' Division is floating-point and CLng rounds to even: row 1 of 8 gives 12.5, which
				' becomes 12. The last row always gives 100.
				.Value = CLng(RowCnt / totCnt * 100)
				.Text = .Value & " %"
			End With
		Next
		data = Nothing
		MsgBox("자격확인내역 변환이 완료되었습니다.!!", 64 + 0, "예 시 회 사 (주)")
	End Sub

End Class
