' Copies hospital settings, doctors and other master data from a SQL Server source database into
' local tables reached through myCon. firstSetting fills the form defaults. Every conversion
' button goes through one click handler: selectRecordSetting copies the form options into the
' shared selR record, a SqlConnection is opened, and the button's Tag picks the conversion
' routine. Conversion routines read the source via msCon and read options such as selR.hosGubun.
' selectRecordSetting must therefore run before any of them.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports System.Data.SqlClient

Partial Public Class frmOtherType8
	Inherits DevComponents.DotNetBar.OfficeForm

	Public Function firstSetting() As Boolean
		
		' The database box is left as it is, so an empty entry later falls back to "Sense" in
		' selectRecordSetting.
		txtServer.Text = COMNAME
		txtID.Text = "convuser"
		txtPassword.Text = "PASSWORD"
		
		dtpSymd.Value = Format(Now, "yyyy-MM-dd")
		dtpEymd.Value = Format(Now, "yyyy-MM-dd")
		
		With cmbYh
			.Items.Add("0 양방자료")
			.Items.Add("1 한방자료")
			.Text = "0 양방자료"
		End With
		
		With cmbSaup
			.Items.Add("01 사업자")
			.Items.Add("02 사업자")
			' The business combo is disabled and gets no text here, so its text stays empty until
			' cmbYh_DropDownClosed sets it.
			.Enabled = False
		End With
		
		' Resets selR before any conversion fills it.
		selR.Initialize()
		
		firstSetting = True
		
	End Function
	
	''' <summary>
	''' Rebuilds selR from the current form state on every click, so changes to options take effect
	''' on the next conversion.
	''' </summary>
	Private Sub selectRecordSetting()
		
		With selR
			.Server = Trim(txtServer.Text)
			.Database = Trim(txtDataBase.Text)
			If Trim(.Database) = "" Then .Database = "Sense"
			.ID = Trim(txtID.Text)
			.Password = Trim(txtPassword.Text)
			
			' Defaults to "0" when none of the three options is checked; options are tested in
			' order, so the first checked one wins.
			.hosGubun = "0"
			If optMedical.Checked = True Then
				.hosGubun = "1"
			ElseIf optLongterm.Checked = True Then 
				.hosGubun = "2"
			ElseIf optHanbang.Checked = True Then 
				.hosGubun = "3"
			End If
			
			.hanGubun = Strings.Left(cmbYh.Text, 1)
			
			' Anything other than "1" is forced to "0", e.g. an empty combo text gives "0".
			If Trim(.hanGubun) <> "1" Then .hanGubun = "0"
			
			' Takes the two-digit code, e.g. "02 사업자" gives "02"; gives "" if the combo text was
			' never set.
			.Saup = Strings.Left(cmbSaup.Text, 2)
			
			.Weibgu = "0"
			If optIb.Checked = True Then
				.Weibgu = "1"
			ElseIf optWe.Checked = True Then 
				.Weibgu = "2"
			End If
			
			' Dates are stored as 8-digit yyyyMMdd text, not Date values.
			.Symd = Format(dtpSymd.Value, "yyyyMMdd")
			.Eymd = Format(dtpEymd.Value, "yyyyMMdd")
			
			.jinryoDelete = False
			If chkDel.Checked = True Then .jinryoDelete = True
			
			.autoSugaNotInsert = False
			If chkNotAuto.Checked = True Then .autoSugaNotInsert = True
			
			.yeweRegion = False
			If chkYewe.Checked = True Then .yeweRegion = True
			
			.notEat = False
			If chkNotEat.Checked = True Then .notEat = True
		End With
		
	End Sub
	
	''' <summary>
	''' Disabling the whole tab blocks new button clicks while a conversion pumps messages with
	''' DoEvents.
	''' </summary>
	Private Sub buttonEnabled(ByVal nEnabled As Boolean)
		
		tabConv.Enabled = nEnabled
		
	End Sub
	
	''' <summary>
	''' Looks up one chart in wj and returns its values through the ByRef arguments; only the first
	''' matching row is used, and all four outputs become "" when no row matches.
	''' </summary>
	Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
		Dim wRecord As System.Data.DataTable
		Dim SQL As String
		
		SQL = " SELECT wj_suname, " & Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
		' Backslashes are doubled before quotes, since MySQL treats a backslash as an escape
		' inside a quoted string.
		SQL = SQL & " WHERE wj_chart = '" & Replace(Replace(Chart & "", "\", "\\"), "'", "''") & "' "
		wRecord = My_SELECT(myCon, SQL, WSREC.DBDir)
		
		If wRecord.Rows.Count < 1 Then
			Suname = ""
			Jumin = ""
			birthDay = ""
			Sex = ""
		Else
			Suname = Trim(wRecord.Rows.Item(0).Item("wj_suname") & "")
			' The resident number is decrypted with the row's own wj_enctype value.
			Jumin = DecryptValue(Trim(wRecord.Rows.Item(0).Item("wj_jumin") & ""), Trim(wRecord.Rows.Item(0).Item("wj_enctype") & ""))
			birthDay = Trim(wRecord.Rows.Item(0).Item("wj_birthday") & "")
			Sex = Trim(wRecord.Rows.Item(0).Item("wj_sex") & "")
		End If
		
		wRecord = Nothing
		
	End Sub
	
	''' <summary>
	''' Sets the business code from the data type and the hanbang option: type "1" with hanbang
	''' gives "01", without gives "02"; any other type reverses this. doctorConv applies the same
	''' flip at Kwamok &gt;= "80".
	''' </summary>
	Private Sub cmbYh_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYh.DropDownClosed
		If Trim(Strings.Left(cmbYh.SelectedItem, 1)) = "1" Then
			If optHanbang.Checked = True Then
				cmbSaup.Text = "01 사업자"
			Else
				cmbSaup.Text = "02 사업자"
			End If
		Else
			If optHanbang.Checked = True Then
				cmbSaup.Text = "02 사업자"
			Else
				cmbSaup.Text = "01 사업자"
			End If
		End If
	End Sub
	
	Private Sub lblBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBase.Click
		
		txtServer.Text = "192.168.1.195"
		txtDataBase.Text = "Sense"
		txtID.Text = "sa"
		txtPassword.Text = "PASSWORD"
		
	End Sub
	
	''' <summary>
	''' One handler for all fourteen buttons; the sender's Tag picks the routine, and a Tag outside
	''' 1 to 14 runs nothing. If the connection fails, the handler exits before disabling the tab.
	''' </summary>
	Private Sub cmdConv1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConv14.Click, cmdConv13.Click, cmdConv12.Click, cmdConv11.Click, cmdConv10.Click, cmdConv9.Click, cmdConv8.Click, cmdConv7.Click, cmdConv6.Click, cmdConv5.Click, cmdConv4.Click, cmdConv3.Click, cmdConv2.Click, cmdConv1.Click
		Dim msCon As SqlConnection = Nothing
		Dim Index As Double
		
		Call selectRecordSetting()
		If Not SQLConnection(msCon, selR.Server, selR.Database, selR.ID, selR.Password) Then Exit Sub
		
		Call buttonEnabled(False)
		
		Try
		' Val gives 0 for an empty or non-numeric Tag, which matches no Case.
		Index = Val(sender.Tag)
		Select Case Index
			Case 1 '의원 정보 변환
				Call hospInfoConv(msCon)
			Case 2 '의사정보 변환
				Call doctorConv(msCon)
			Case 3 '보건기관
				Call bsConv(msCon)
			Case 4 '사업자
				Call saupKihoConv(msCon)
			Case 5 '주민정보 XML 변환
				Call injukFileUpload()
			Case 6 '주민등록 변환
				Call injukConv(msCon)
			Case 7 '서식상용구 변환
				Call itConv(msCon)
			Case 8 '수가 변환
				Call sutakConv(msCon)
			Case 9 '약품,재료 수가 변환
				Call yakSugaConv(msCon)
			Case 10 '묶음코드 변환
				' The six mc and hmc tables go through TableExist before mcConv runs.
				Call TableExist(myCon, "", WSREC.DBDir, "mc", True)
				Call TableExist(myCon, "", WSREC.DBDir, "mcc", True)
				Call TableExist(myCon, "", WSREC.DBDir, "mce", True)
				
				Call TableExist(myCon, "", WSREC.DBDir, "hmc", True)
				Call TableExist(myCon, "", WSREC.DBDir, "hmcc", True)
				Call TableExist(myCon, "", WSREC.DBDir, "hmce", True)
				Call mcConv(msCon)
				MsgBox("묶음코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "한 빛 시 스 템 (주)")
			Case 11 '용법 변환
				Call yongbupConv(msCon)
			Case 12 '수가,재료 한방 변환
				Call yakSugaConvH(msCon)
			Case 13 '치매결과 XML 변환
				Call dementiaResultListConv(msCon)
			Case 14 '중한약 자료 읽기
				Call sjcConv(msCon)
		End Select
		
		Finally
		' Runs even when a conversion throws, so the tab is re-enabled and the source connection
		' closed; the exception still propagates to the caller.
		Call buttonEnabled(True)
		
		msCon.Close()
		msCon = Nothing
		End Try
		
	End Sub
	
	''' <summary>
	''' Maps rows of the source hospital-info table by numeric ID onto setup keys. Most keys go
	''' under group "01", and some under "00". IDs without a Case (7, 9, 11, 12, 14 and above 15)
	''' are skipped. The hospital-type values are then written from selR.hosGubun.
	''' </summary>
	Private Sub hospInfoConv(ByVal msCon As SqlConnection)
		Dim cRecord As System.Data.DataTable
		Dim wRecord As System.Data.DataTable
		Dim ds As System.Data.DataSet
		Dim SQL As String
		Dim strtmp As String
		
		Dim strKey1 As String
		Dim item As Integer
		
		strKey1 = ""
		Call TableExist(myCon, "", WSREC.DBDir, "setup", True)
		strKey1 = "01"
		'통신설정 테이블
		SQL = " SELECT * FROM tb_요양기관정보 "
		SQL = SQL & " ORDER BY 요양기관ID ASC "
		wRecord = MSSQL_SELECT(msCon, SQL, "")
		
		If wRecord.Rows.Count > 0 Then
			
			For Each rwRecord As DataRow In wRecord.Rows
				
				' Assigning to an Integer converts the ID column; a value that cannot convert
				' throws and aborts the loop.
				item = rwRecord.Item("요양기관ID")
				
				Select Case item
					Case 1
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "001", strtmp)
					Case 2
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						' The ID 2 value is written under three keys, one of them in group "00".
						Call setupTableInsert("00", "001", strtmp)
						Call setupTableInsert(strKey1, "003", strtmp)
						Call setupTableInsert(strKey1, "005", strtmp)
					Case 3
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "006", strtmp)
						Call setupTableInsert(strKey1, "015", strtmp)
						Call setupTableInsert(strKey1, "024", strtmp)
					Case 4
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "025", strtmp)
					Case 5
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "011", strtmp)
					Case 6
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "012", strtmp)
					Case 8
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "008", strtmp)
					Case 10
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "009", strtmp)
					Case 13
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "007", strtmp)
					Case 15
						strtmp = Trim(rwRecord.Item("데이터1") & "")
						Call setupTableInsert(strKey1, "002", strtmp)
				End Select
				
			Next
			
		End If
		wRecord = Nothing
		
		'의료기관 유형
		Select Case Trim(selR.hosGubun)
			Case "0"
				Call setupTableInsert("00", "003", "")
				Call setupTableInsert("00", "111", "")
				Call setupTableInsert(strKey1, "013", "의원")
				Call setupTableInsert(strKey1, "014", "1")
				Call setupTableInsert(strKey1, "026", "")
				Call setupTableInsert(strKey1, "031", "L")
				Call setupTableInsert(strKey1, "032", "")
			Case "1"
				Call setupTableInsert("00", "003", "")
				Call setupTableInsert("00", "111", "")
				Call setupTableInsert(strKey1, "013", "병원")
				Call setupTableInsert(strKey1, "014", "2")
				Call setupTableInsert(strKey1, "026", "")
				Call setupTableInsert(strKey1, "031", "M")
				Call setupTableInsert(strKey1, "032", "")
			Case "2"
				Call setupTableInsert("00", "003", "Y")
				Call setupTableInsert("00", "111", "Y,20071231")
				Call setupTableInsert(strKey1, "013", "병원")
				Call setupTableInsert(strKey1, "014", "2")
				Call setupTableInsert(strKey1, "026", "Y")
				Call setupTableInsert(strKey1, "031", "M")
				Call setupTableInsert(strKey1, "032", "")
			Case "3"
				Call setupTableInsert("00", "003", "Y,Y,Y")
				Call setupTableInsert("00", "111", "")
				Call setupTableInsert(strKey1, "013", "병원")
				Call setupTableInsert(strKey1, "014", "2")
				Call setupTableInsert(strKey1, "026", "")
				Call setupTableInsert(strKey1, "031", "M")
				Call setupTableInsert(strKey1, "032", "Y")
		End Select
		' These two keys are set to "Y" whatever the hospital type.
		Call setupTableInsert(strKey1, "043", "Y")
		Call setupTableInsert("00", "171", "Y")
		
		
		MsgBox("병원정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "한 빛 시 스 템 (주)")
		
	End Sub
	
	''' <summary>
	''' Replaces the whole doctor table with joined source rows. The source is read first, so an
	''' empty result leaves the existing table untouched. Otherwise every row is deleted and each
	''' source row inserted, with a progress bar on motherForm.
	''' </summary>
	Private Sub doctorConv(ByVal msCon As SqlConnection)
		Dim wRecord As System.Data.DataTable
		Dim SQL As String
		Dim drtmp As modOtherStructure.doctorRecord
		Dim tmpCode As String
		Dim Record As System.Data.DataRow
		Dim rCount As Integer, rCode As Integer
		
		tmpCode = ""
		
		motherForm.barSub.Value = 0
		motherForm.lblInfoMain.Text = ""
		motherForm.lblInfoSub.Text = ""
		Call TableExist(myCon, "", WSREC.DBDir, "doctor", True)
		
		SQL = " SELECT a.진료지원코드, a.진료과목, a.진료지원실, b.입사일자, b.퇴사일자, b.이름, b.면허번호, b.주민등록번호 FROM tb_진료지원 a, tb_사용자정보 b "
		SQL = SQL & " WHERE a.담당자ID = b.사용자ID "
		SQL = SQL & " AND a.진료과목 > '00' "
		SQL = SQL & " AND b.직분 = '0' "
		SQL = SQL & " ORDER BY b.진료지원코드 ASC, b.입사일자 ASC "
		wRecord = MSSQL_SELECT(msCon, SQL, "")
		If wRecord.Rows.Count < 1 Then
			MsgBox("의사정보 자료가 없습니다.!!", MsgBoxStyle.Information, "한 빛 시 스 템 (주)")
			wRecord = Nothing
			Exit Sub
		End If
		
		SQL = " DELETE FROM doctor "
		Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
		
		rCount = wRecord.Rows.Count
		rCode = 0
		For Each Record In wRecord.Rows
			System.Windows.Forms.Application.DoEvents()
			rCode = rCode + 1
			' Resets the structure so no field carries over from the previous doctor.
			drtmp.Initialize()
			
			tmpCode = Trim(Record.Item("진료지원코드") & "")
			' Pads the code to two digits, e.g. "7" gives "07"; a non-numeric code gives "00".
			drtmp.Code = Format(Val(tmpCode), "00")
			' CDate throws if the start date is null or not a date; the end date is optional and
			' stays "" unless it parses.
			drtmp.Ymd = Format(CDate(Record.Item("입사일자")), "yyyyMMdd")
			drtmp.Jungji = ""
			If IsDate(Record.Item("퇴사일자")) = True Then
				drtmp.Jungji = Format(CDate(Record.Item("퇴사일자")), "yyyyMMdd")
			End If
			drtmp.Name = Trim(Record.Item("이름") & "")
			drtmp.Myung = Trim(Record.Item("진료지원실") & "")
			drtmp.Meonheo = Trim(Record.Item("면허번호") & "")
			drtmp.Kwamok = Trim(Record.Item("진료과목") & "")
			drtmp.Jinryogye = "2"
			drtmp.Tel = ""
			drtmp.hpTel = ""
			drtmp.Email = ""
			drtmp.Post = ""
			drtmp.Bunji = ""
			drtmp.University = ""
			drtmp.Hakbun = ""
			drtmp.Etc1 = ""
			' Hyphens are stripped from the resident number.
			drtmp.Etc2 = Replace(Trim(Record.Item("주민등록번호") & ""), "-", "")
			drtmp.Etc3 = "0"
			drtmp.User = ""
			drtmp.Sign = ""
			drtmp.Etc4 = ""
			drtmp.Etc5 = ""
			drtmp.Etc6 = tmpCode
			drtmp.skKwamok = "00"
			drtmp.Etc7 = ""
			drtmp.Etc8 = ""
			drtmp.Etc9 = ""
			drtmp.Etc10 = tmpCode
			Select Case Trim(selR.hosGubun)
				Case "3" '한방병원 일때
					' This is a string comparison, so "85" and also "9" count as >= "80". With
					' hosGubun "3", "85" gives Saup "01" and Kind "3"; for other types the Saup
					' codes are swapped.
					If Trim(drtmp.Kwamok) >= "80" Then
						drtmp.Saup = "01"
						drtmp.Jong = "한의사"
						drtmp.Kind = "3"
					Else
						drtmp.Saup = "02"
						drtmp.Jong = "의사"
						drtmp.Kind = "1"
					End If
				Case Else
					If Trim(drtmp.Kwamok) >= "80" Then
						drtmp.Saup = "02"
						drtmp.Jong = "한의사"
						drtmp.Kind = "3"
					Else
						drtmp.Saup = "01"
						drtmp.Jong = "의사"
						drtmp.Kind = "1"
					End If
			End Select
			
			Call doctorTableInsert(drtmp)
			
			With motherForm.barSub
				' Percentage of rows done, e.g. row 3 of 12 gives 25.
				.Value = CLng(rCode / rCount * 100)
				.Text = .Value & " %"
			End With
		Next 
		wRecord = Nothing
		MsgBox("의사정보 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "한 빛 시 스 템 (주)")
	End Sub
	
	''' <summary>
	''' Adds an index on wj_xray; On Error Resume Next ignores any failure, such as the index
	''' already existing, and the handler is reset afterwards.
	''' </summary>
	Private Sub wjAlter()
		
		On Error Resume Next
		
		Dim SQL As String
		
		SQL = " ALTER TABLE wj "
		SQL = SQL & " ADD INDEX wjxray2 ( wj_xray ) "
		Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
		
		On Error GoTo 0
		
	End Sub
	
End Class
