' Converts each code read from the talmero table over the SQL Server connection by calling
' yakSugaConvOne, while showing progress on the parent form. ysTableAlter adds an index on
' ys_etc15 to the ys table and ignores any failure.
Option Strict Off
Option Explicit On

Imports pelnodexModCommon.modCommon
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.calculateStructure
Imports pelnodexCalculateStructure.calculateTable
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports milaVia.modOtherConversion

Partial Public Class frmOtherType12
	Inherits DevComponents.DotNetBar.OfficeForm
	
	Private Sub ysTableAlter(ByVal ysTbl As String)
		
		' If the ALTER raises an error, it is ignored and the method returns normally.
		On Error Resume Next
		
		Dim sql As String
		
		sql = " ALTER TABLE ys "
		sql = sql & " ADD INDEX ysconvindex ( ys_etc15 ) "
		Call My_EXECUTE(myCon, sql, WSREC.DBDir)
		
		On Error GoTo 0
		
	End Sub
	
	Private Sub yakSugaConv(ByVal msCon As SqlConnection)
		
		Dim rs As DataTable
		Dim sql As String
		Dim myCount As Integer
		Dim i As Integer
		
		Dim yCode As String
		
		i = 0
		motherForm.barSub.Value = 0
		motherForm.lblInfoMain.Text = ""
		motherForm.lblInfoSub.Text = ""
		
		
		TableExist(myCon, "", WSREC.DBDir, "ys", True)
		
		TableExist(myCon, "", WSREC.DBDir, "jk", True)
		
		TableExist(myCon, "", WSREC.DBDir, "yj", True)
		
		
		tempCodeTableCreate()
		
		sql = " SELECT code FROM talmero "
		' Codes whose first character is Z are skipped.
		sql = sql & " WHERE LEFT(code, 1) <> 'Z' "
		sql = sql & " ORDER BY code ASC "
		rs = MSSQL_SELECT(msCon, sql, "")
		
		' With no codes, the method returns before any conversion and shows no completion message.
		If rs.Rows.Count < 1 Then
			
			rs.Dispose()
			rs = Nothing
			Exit Sub
			
		End If
		
		myCount = rs.Rows.Count
		
		For Each R As DataRow In rs.Rows
			' DoEvents lets the form repaint the progress labels between codes.
			Application.DoEvents()
			i = i + 1
			yCode = Trim(R("code") & "")
			
			motherForm.lblInfoSub.Text = "약수가 변환 (" & i & "/" & myCount & ")  => 약수가코드:" & yCode & " "
			
			Call yakSugaConvOne(msCon, yCode)
			
			With motherForm.barSub
				' Percentage of codes handled so far: for example, 3 of 12 gives 25.
				.Value = CLng((i / myCount) * 100)
				.Text = .Value & " %"
			End With
			
		Next
		
		MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "가 나 데 이 터 (주)")
		
	End Sub
End Class
