' Converts each code read from the SQL Server table talmero by calling yakSugaConvOne once per
' code, while updating progress labels and a bar on motherForm. yakSugaConv first resets the
' progress display, calls TableExist for ys, jk and yj, then runs tempCodeTableCreate before
' reading codes. ysTableAlter separately adds index ysconvindex on ys.ys_etc15 through myCon.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread.CellType
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports GrapeCity.Spreadsheet
Imports pelnodexModCommon.modCommon
Imports pelnodexVarSetup.VarSetup
Imports pelnodexModComRecord.ModComRecord
Imports pelnodexCalculateStructure.CalculateStructure

Partial Public Class frmOtherType13
	Inherits DevComponents.DotNetBar.OfficeForm

	Private Sub ysTableAlter(ByVal ysTbl As String)
		'UPGRADE_WARNING: 'On Error Resume Next' 구문에는 감지되지 않은 부작용이 있을 수 있습니다. 자세한 항목은 다음을 클릭하십시오. 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
		On Error Resume Next

		Dim Sql As String

		Sql = " ALTER TABLE ys "
		Sql = Sql & " ADD INDEX ysconvindex ( ys_etc15 ) "

		Call My_EXECUTE(myCon, Sql, WSREC.DBDir)

		On Error GoTo 0

	End Sub

	''' <summary>
	''' Codes are processed in ascending order, one synchronous call each.
	''' </summary>
	Private Sub yakSugaConv(ByVal msCon As SqlClient.SqlConnection)

		Dim yaksuRs As DataTable
		Dim Sql As String
		Dim i As Integer
		Dim yakssaaCode As String
		Dim recCount As Integer
		i = 0

		CType(motherForm, Object).barSub.Value = 0

		CType(motherForm, Object).lblInfoMain.Text = ""
		CType(motherForm, Object).lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True)

        Call tempCodeTableCreate()

		Sql = " SELECT code FROM talmero "
		' Codes beginning with Z are excluded.
		Sql = Sql & " WHERE LEFT(code, 1) <> 'Z' "
		Sql = Sql & " ORDER BY code ASC "

		yaksuRs = MSSQL_SELECT(msCon, Sql, "")

		' With no codes the method returns early, so the completion message is not shown.
		If yaksuRs.Rows.Count < 1 Then
			yaksuRs.Dispose()
			'UPGRADE_NOTE: 개체 yaksuRs을(를) 해제합니다. 자세한 내용은 다음 웹 사이트를 참조하십시오. 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
			yaksuRs = Nothing
			Exit Sub
		End If

		recCount = yaksuRs.Rows.Count

        For Each yaksuRow As DataRow In yaksuRs.Rows

            ' Lets the form repaint the labels and bar during the long loop.
            Application.DoEvents()

            i = i + 1

            ' Appending "" turns a DBNull code into an empty string before Trim.
            yakssaaCode = Trim(yaksuRow.Item("code") & "")

            CType(motherForm, Object).lblInfoSub.Text = "약수가 변환 (" & i & "/" & recCount & ")  => 약수가코드:" & yakssaaCode & " "

            Call yakSugaConvOne(msCon, yakssaaCode)

            With CType(motherForm, Object).barSub
                ' For example, i=3 of recCount=8 gives 37.5, which CLng rounds to 38.
                .Value = CLng(i / recCount * 100)
                .Text = .Value & " %"
            End With

        Next

        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 상 사 (주)")

	End Sub
End Class
