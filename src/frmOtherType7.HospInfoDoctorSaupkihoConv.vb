' Imports patient-office data from desktop database (.mdb) files under the folder in txtDataDir
' into MySQL tables through the modCommon and modOtherConversion helpers. One click handler
' dispatches on the button's Tag to a conversion routine. Each routine opens its own OleDb
' connection with mbLoad, reads one source table, and writes rows through insert helpers or
' REPLACE statements. Progress is reported on motherForm's barSub and label controls. The
' remaining helpers look up a patient, map source code values to target codes, add an index, and
' create a work table.
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb
Imports pelnodexModCommon
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Looks up one patient in wj by chart number and returns the fields through the ByRef
    ''' parameters. With no match all four come back as empty strings; with several matches only the
    ''' first row is used.
    ''' </summary>
    Private Sub injukRead(ByVal Chart As String, ByRef Suname As String, ByRef Jumin As String, ByRef birthDay As String, ByRef Sex As String)
        Dim strSQL As String, mytable As DataTable

        ' The jumin column comes from the SQL expression that modCommon.Decryptsql builds. The row
        ' is later read by the name wj_jumin, so that expression must yield a column with that
        ' name.
        strSQL = " SELECT wj_suname, " & modCommon.Decryptsql("wj_jumin", "wj_jumin") & ", wj_birthday, wj_sex, wj_enctype FROM wj "
        strSQL = strSQL & " WHERE wj_chart = '" & MySqlHelper.EscapeString(Chart & "") & "' "
        mytable = modCommon.My_SELECT(modCommon.myCon, strSQL, modCommon.WSREC.DBDir)
        If mytable.Rows.Count < 1 Then
            Suname = ""
            Jumin = ""
            birthDay = ""
            Sex = ""
        Else
            Suname = Trim(mytable.Rows(0)("wj_suname") & "")
            ' The stored value is passed through DecryptValue together with the row's wj_enctype,
            ' so a row's jumin is read using that row's own encryption type.
            Jumin = DecryptValue(Trim(mytable.Rows(0)("wj_jumin") & ""), Trim(mytable.Rows(0)("wj_enctype") & ""))
            birthDay = Trim(mytable.Rows(0)("wj_birthday") & "")
            Sex = Trim(mytable.Rows(0)("wj_sex") & "")
        End If
        mytable = Nothing
    End Sub

    ''' <summary>
    ''' Every conversion button shares this handler, and the routine is chosen by Val of the
    ''' button's Tag. A Tag that is not one of the listed numbers, including 6 or a non-numeric Tag,
    ''' which Val turns into 0, runs no conversion and only re-enables the buttons.
    ''' </summary>
    Private Sub cmdConv1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConv11.Click, cmdConv10.Click, cmdConv9.Click, cmdConv8.Click, cmdConv6.Click, cmdConv5.Click, cmdConv2.Click, cmdConv1.Click, cmdConv3.Click, cmdConv7.Click, cmdConv4.Click

        selectRecordSetting()
        ' Several conversions call Application.DoEvents inside their loops, so the buttons are
        ' disabled first to stop another conversion from starting while one is still running.
        Call buttonEnabled(False)
        Select Case Val(sender.Tag)
            Case 1 : Call hospInfoConv()
            Case 2 : Call doctorConv()
            Case 3 : Call SaupkihoConv()
            Case 4 : Call InjukConv_Copy()
            Case 5 : Call injukConv()
            Case 6
            Case 7 : Call SutakConv()
            Case 8 : Call yakSugaConv()
            Case 9 : Call mcConv()
            Case 10 : Call kichoGumsaConv()
            Case 11 : Call JuyoJungsangConv()

        End Select
        Call buttonEnabled(True)

    End Sub

    ''' <summary>
    ''' Copies clinic settings from the 환경설정 table in 환경\환경설정.mdb into the setup table. Each setting
    ''' is written as a pair of group and item codes plus a value.
    ''' </summary>
    Private Sub hospInfoConv()
        Dim aDB As OleDbConnection = Nothing
        Dim Dbname As String = Trim(Me.txtDataDir.Text) & "\환경\환경설정.mdb"
        Call mbLoad(aDB, Dbname)

        ' Ensures the setup target table is in place before any setupTableInsert call.
        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "setup", True)

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        Dim strSQL As String, mytable As DataTable, settingValue As String
        strSQL = " SELECT * FROM 환경설정 "
        mytable = mbSelect(aDB, strSQL)
        If mytable.Rows.Count > 0 Then
            ' Each source row is a name/value pair. The name in 설정명칭 picks which setup keys
            ' receive the value in 설정값, and a row whose name matches none of the checks writes
            ' nothing from that row.
            For Each mRow As DataRow In mytable.Rows
                settingValue = Trim(mRow("설정값") & "")
                If (Trim(mRow("설정명칭") & "")) = "요양기관번호" Then
                    Call modOtherConversion.setupTableInsert("01", "001", settingValue)
                End If
                ' One source value can be fanned out to several keys. The name 병원명 is written to
                ' three setup entries, and 의사성명0 is written to three others.
                If (Trim(mRow("설정명칭") & "")) = "병원명" Then
                    Call modOtherConversion.setupTableInsert("00", "001", settingValue)
                    Call modOtherConversion.setupTableInsert("01", "003", settingValue)
                    Call modOtherConversion.setupTableInsert("01", "005", settingValue)
                End If
                If (Trim(mRow("설정명칭") & "")) = "의사성명0" Then
                    Call modOtherConversion.setupTableInsert("01", "006", settingValue)
                    Call modOtherConversion.setupTableInsert("01", "015", settingValue)
                    Call modOtherConversion.setupTableInsert("01", "024", settingValue)
                End If
                If (Trim(mRow("설정명칭") & "")) = "작성자주민번호" Then
                    Call modOtherConversion.setupTableInsert("01", "025", settingValue)
                End If
                If (Trim(mRow("설정명칭") & "")) = "우편번호" Then
                    Call modOtherConversion.setupTableInsert("01", "011", settingValue)
                End If
                If (Trim(mRow("설정명칭") & "")) = "소재지" Then
                    Call modOtherConversion.setupTableInsert("01", "012", settingValue)
                End If
                If (Trim(mRow("설정명칭") & "")) = "전화번호" Then
                    Call modOtherConversion.setupTableInsert("01", "008", settingValue)
                End If
                If (Trim(mRow("설정명칭") & "")) = "사업자번호" Then
                    Call modOtherConversion.setupTableInsert("01", "007", settingValue)
                End If
                ' This Select depends only on selR.hosGubun and not on the current row. Because it
                ' sits inside the loop, the same three entries are written again for every source
                ' row. "0" and "1" differ only in the L/M value written to 01/031, and any other
                ' value takes the third branch.
                Select Case (Trim(selR.hosGubun))
                    Case "0"
                        Call modOtherConversion.setupTableInsert("00", "111", "")
                        Call modOtherConversion.setupTableInsert("01", "026", "")
                        Call modOtherConversion.setupTableInsert("01", "031", "L")
                    Case "1"
                        Call modOtherConversion.setupTableInsert("00", "111", "")
                        Call modOtherConversion.setupTableInsert("01", "026", "")
                        Call modOtherConversion.setupTableInsert("01", "031", "M")
                    Case Else
                        Call modOtherConversion.setupTableInsert("00", "111", "Y,20071231")
                        Call modOtherConversion.setupTableInsert("01", "026", "Y")
                        Call modOtherConversion.setupTableInsert("01", "031", "M")
                End Select
            Next
        End If
        mytable = Nothing
        aDB.Close()
        aDB = Nothing
        MsgBox("병원정보 변환이 완료되었습니다.!!", vbInformation, "예시시스템")

    End Sub

    ''' <summary>
    ''' Builds one doctor record for each row of 관리설정 in 환경\공용환경.mdb and passes it to
    ''' doctorTableInsert. Fields with no source column are set to fixed defaults.
    ''' </summary>
    Private Sub doctorConv()
        Dim aDB As OleDbConnection = Nothing
        Dim mRec As New doctorRecord
        Dim Dbname As String = Trim(Me.txtDataDir.Text) & "\환경\공용환경.mdb"
        Call mbLoad(aDB, Dbname)

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "doctor", True)

        Dim strSQL As String, mytable As DataTable, tCount As Integer, nCount As Integer
        Dim userID As String
        strSQL = " SELECT * FROM 관리설정 "
        mytable = mbSelect(aDB, strSQL)
        ' With an empty source table the routine shows a message, closes the connection and
        ' returns, so it never reaches the completion message.
        If mytable.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", vbInformation, "예시시스템")
            mytable = Nothing
            aDB.Close()
            aDB = Nothing
            Exit Sub
        End If
        tCount = mytable.Rows.Count
        nCount = 0
        For Each mRow As DataRow In mytable.Rows
            Application.DoEvents()
            nCount = nCount + 1
            ' Initialize is called before each row because the same doctorRecord instance is
            ' reused. Without it, fields not assigned below could carry values over from the
            ' previous doctor.
            mRec.Initialize()
            userID = Trim(mRow("아이디") & "")
            ' The doctor code is the 1-based row position, padded to two digits. Row 1 gives "01"
            ' and row 12 gives "12", while row 100 gives "100" because Format only pads and never
            ' cuts. The codes therefore follow the order the source table returns its rows.
            mRec.Code = Format(nCount, "00")
            ' Dashes are stripped from the start-of-work date, so a value such as "2001-03-05"
            ' becomes "20010305". The same stripping is applied to 인증번호 further down.
            mRec.Ymd = Replace(Trim(mRow("근무시작") & ""), "-", "")
            mRec.Saup = "01"
            mRec.Jungji = ""
            mRec.Name = Trim(mRow("성명") & "")
            mRec.Myung = mRec.Name
            mRec.Meonheo = Trim(mRow("면허번호") & "")
            mRec.Kwamok = Trim(mRow("진료과목") & "")
            mRec.Jong = Trim(mRow("면허종별") & "")
            mRec.Jinryogye = "2"
            mRec.Tel = ""
            mRec.hpTel = ""
            mRec.Email = ""
            mRec.Post = ""
            mRec.Bunji = ""
            mRec.University = ""
            mRec.Hakbun = ""
            mRec.Etc1 = ""
            mRec.Etc2 = Replace(Trim(mRow("인증번호") & ""), "-", "")
            mRec.Etc3 = "0"
            mRec.User = ""
            mRec.Sign = ""
            mRec.Etc4 = ""
            mRec.Etc5 = ""
            mRec.Etc6 = ""
            mRec.Kind = "1"
            mRec.skKwamok = "00"
            mRec.Etc7 = ""
            mRec.Etc8 = ""
            mRec.Etc9 = ""
            ' The source login 아이디 is kept in Etc10.
            mRec.Etc10 = userID
            Call modOtherConversion.doctorTableInsert(mRec)
            With motherForm.barSub
                ' Percent done is the share of rows processed so far, rounded by CLng. For
                ' example, 1 of 3 rows gives 33.33, which becomes 33, and 3 of 4 gives 75.
                .Value = CLng(nCount / CDbl(tCount) * 100)
                .Text = .Value & " %"
            End With
        Next
        mytable = Nothing
        aDB.Close()
        aDB = Nothing
        MsgBox("의사정보 변환이 완료되었습니다.!!", vbInformation, "예시시스템")

    End Sub

    ''' <summary>
    ''' Reads 조합자료 from 기초자료\조합자료.mdb and writes each code into the jh table with REPLACE. If a row
    ''' with the same unique key already exists, it is overwritten rather than duplicated.
    ''' </summary>
    Private Sub SaupkihoConv()
        Dim aDB As OleDbConnection = Nothing
        Dim Dbname As String = Trim(Me.txtDataDir.Text) & "\기초자료\조합자료.mdb"
        Call mbLoad(aDB, Dbname)

        Call modCommon.TableExist(myCon, "", WSREC.DBDir, "jh", True)

        Dim strSQL As String, mytable As DataTable, tCount As Long, nCount As Long
        Dim jhCode As String, jhName As String, jhGbn As String, jhGbn_1 As String, strSQL1 As String
        strSQL = " SELECT * FROM 조합자료 "
        mytable = mbSelect(aDB, strSQL)
        If mytable.Rows.Count > 0 Then
            motherForm.lblInfoSub.Text = "사업장기호 변환"
            tCount = mytable.Rows.Count()

            motherForm.barSub.Value = 0
            nCount = 0
            For Each mRow As DataRow In mytable.Rows
                Application.DoEvents()
                nCount = nCount + 1
                jhCode = Trim(mRow("조합코드") & "")
                ' Dashes are removed only when the code is longer than eight characters. For
                ' example, "1234-5678" (nine characters) becomes "12345678", while a shorter code
                ' keeps any dash it has.
                If Len(jhCode) > 8 Then
                    jhCode = Replace(jhCode, "-", "")
                End If
                jhName = Trim(mRow("조합명칭") & "")
                jhName = modCommon.GetStr(jhName, Len(jhName))
                ' 변환 1 : 의료보험지역
                jhGbn = Trim(mRow("조합분류") & "")
                ' The source class is mapped to a target type code. "1" and "2" give "04", "3"
                ' gives "05", and anything else, including an empty value, gives "06". The same
                ' mapping appears in byungcomYuhyungSeek.
                Select Case Trim(jhGbn)
                    Case "1", "2" : jhGbn_1 = "04"
                    Case "3" : jhGbn_1 = "05"
                    Case Else : jhGbn_1 = "06"
                End Select
                motherForm.lblInfoSub.text = jhCode & " " & jhGbn_1 & " " & jhName
                ' Codes of type "05" are written only when they are exactly seven characters long,
                ' and codes that are empty after trimming are never written. For example, a "05"
                ' code "1234567" is inserted, but "12345678" is skipped.
                If CStr(Trim(jhGbn_1)) = CStr("05") And Len(jhCode) <> 7 Then

                ElseIf Trim(jhCode) <> "" Then
                    strSQL1 = " REPLACE INTO jh " & _
                            " ( jh_saupkiho, jh_saupmyung, jh_yuhyung, jh_hal, jh_username, jh_fax," & _
                            " jh_etc1, jh_etc2, jh_etc3 ) " & _
                            " VALUES (  "
                    ' Only the code and name go through EscapeString. The type code comes from the
                    ' fixed Select above, and it is written with a trailing space (for example '04
                    ' '). Every other column receives a single space.
                    strSQL1 = strSQL1 & " '" & MySqlHelper.EscapeString(jhCode) & "', '" & MySqlHelper.EscapeString(jhName) & "', '" & jhGbn_1 & " ', " & _
                                    "' ' , ' ', "
                    strSQL1 = strSQL1 & " ' ', ' ', ' ', " & _
                                    "' ' ) "
                    modCommon.My_EXECUTE(myCon, strSQL1, "")
                End If

                ' Progress is updated for skipped rows too, so the bar still reaches 100 when some
                ' codes are not written.
                motherForm.barsub.value = CLng((nCount / CDbl(tCount)) * 100)
            Next
        End If
        mytable = Nothing
        aDB.Close()
        aDB = Nothing

        MsgBox("사업장기호 변환이 완료되었습니다.!!!", vbInformation, "예시시스템")

    End Sub
    ''' <summary>
    ''' Adds the index wjxray2 on wj.wj_xray. Errors are ignored, so if the ALTER fails, for example
    ''' because the index already exists, the routine returns quietly and can be called repeatedly.
    ''' </summary>
    Private Sub wjAlter()
        On Error Resume Next
        Dim strSQL As String
        strSQL = " ALTER TABLE wj "
        strSQL = strSQL & " ADD INDEX wjxray2 ( wj_xray ) "
        modCommon.My_EXECUTE(myCon, strSQL, WSREC.DBDir)
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Inserts one jh row through jhTableInsert. The three given values are set on a freshly
    ''' initialized jhRecord, and every other field keeps the value Initialize gives it.
    ''' </summary>
    Private Sub jhAdd(ByVal Saupkiho As String, ByVal SaupMyung As String, ByVal Yuhyung As String)
        Dim mRec As New jhRecord
        mRec.Initialize()

        mRec.saupKiho = Saupkiho
        mRec.saupMyung = SaupMyung
        mRec.Yuhyung = Yuhyung
        Call modOtherConversion.jhTableInsert(mRec)
    End Sub
    ''' <summary>
    ''' Returns the type code for a source class using the same mapping as SaupkihoConv. As side
    ''' effects, class "3" sets Jongbl to "1", and any other class outside "1"/"2" sets saupKiho to
    ''' "1". The remaining ByRef parameters and Suname are never read or changed.
    ''' </summary>
    Private Function byungcomYuhyungSeek(ByVal tYuhyung As String, ByRef Jongbl As String, Optional ByRef saupKiho As String = "", Optional ByRef jungNO As String = "", Optional ByRef upcheMyung As String = "", Optional ByRef sungKiho As String = "", Optional ByRef piboName As String = "", Optional ByVal Suname As String = "") As String
        Dim retValue As String
        Select Case Trim(tYuhyung)
            Case "1", "2" : retValue = "04"
            Case "3" : Jongbl = "1" : retValue = "05"
            Case Else : saupKiho = "1" : retValue = "06"
        End Select
        byungcomYuhyungSeek = retValue
    End Function
    ''' <summary>
    ''' Translates a source visit code into the target code. For example, "2" or "4" gives "1", "5"
    ''' or "7" gives "2", "3" gives "3", and "6" gives "4". Every other value, including empty,
    ''' falls back to "7".
    ''' </summary>
    Private Function ByungComChojae(ByVal Chojae As String) As String
        Dim retCode As String = ""
        Select Case Trim(Chojae)
            Case "2", "4" : retCode = "1"
            Case "3" : retCode = "3"
            Case "5", "7" : retCode = "2"
            Case "6" : retCode = "4"
            Case Else : retCode = "7"
        End Select
        ByungComChojae = retCode
    End Function
    ''' <summary>
    ''' Creates the work table byungcomInjuk with sixty VARCHAR columns named 필드1 through 필드60. Any
    ''' exception is discarded, so calling it when the table already exists does nothing visible.
    ''' </summary>
    Private Sub TmpTableCreate()
        Try
            Dim strSQL As String
            strSQL = " CREATE TABLE  byungcomInjuk  ( "
            strSQL = strSQL & " 필드1 VARCHAR(20) NOT NULL, "
            strSQL = strSQL & " 필드2 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드3 VARCHAR(100) NOT NULL, "
            strSQL = strSQL & " 필드4 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드5 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드6 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드7 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드8 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드9 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드10 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드11 VARCHAR(255) DEFAULT '', "
            ' Columns declared NOT NULL with no DEFAULT must be given a value by every insert into
            ' this table, while the DEFAULT '' columns may be left out.
            strSQL = strSQL & " 필드12 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드13 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드14 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드15 VARCHAR(255) DEFAULT '',"
            strSQL = strSQL & " 필드16 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드17 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드18 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드19 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드20 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드21 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드22 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드23 VARCHAR(255) DEFAULT '',"
            strSQL = strSQL & " 필드24 VARCHAR(255) DEFAULT '',"
            strSQL = strSQL & " 필드25 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드26 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드27 VARCHAR(255) NOT NULL, "
            strSQL = strSQL & " 필드28 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드29 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드30 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드31 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드32 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드33 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드34 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드35 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드36 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드37 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드38 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드39 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드40 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드41 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드42 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드43 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드44 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드45 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드46 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드47 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드48 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드49 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드50 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드51 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드52 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드53 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드54 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드55 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드56 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드57 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드58 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드59 VARCHAR(255) DEFAULT '', "
            strSQL = strSQL & " 필드60 VARCHAR(255) DEFAULT '', "
            ' Rows are unique on the pair 필드1 and 필드3, so two rows may share either value alone
            ' but not both.
            strSQL = strSQL & " PRIMARY KEY ( 필드1, 필드3 )) "
            ' The Aria engine is used with Transactional=0, so writes to this table are not
            ' covered by transactions.
            strSQL = strSQL & " ENGINE=Aria, Row_Format=Page, Transactional=0;"
            Call modCommon.My_EXECUTE(myCon, strSQL, "test")
        Catch ex As Exception

        End Try
    End Sub

End Class
