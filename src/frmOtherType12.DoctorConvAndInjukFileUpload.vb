' Converts data from outside sources into this program's tables and supplies code-mapping helpers
' for that conversion. Doctor rows are read from a SQL Server UserList table, reshaped into a
' doctorRecord and written one at a time through doctorTableInsert. Patient rows are read from a
' user-chosen Excel sheet in sprExcel and passed to otherChartTableInsert. The remaining functions
' translate source codes into this program's chart, relation and type codes, and add a MySQL index
' on wj_xray that the chart lookup filters by. Every long-running loop calls Application.DoEvents
' and drives the shared progress bar motherForm.barSub.
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports cspModCommon.modCommon
Imports cspVarSetup.VarSetup
Imports cspModComRecord.modComRecord
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports cspCalculateStructure
Imports System.Data.SqlClient

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub doctorConv(ByVal msCon As SqlClient.SqlConnection)

        Dim msDt As DataTable
        Dim doctor As doctorRecord
        Dim Sql As String

        doctor = Nothing

        ' The progress bar and both info labels are cleared first, so a previous run's figures are
        ' not left showing.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "doctor", True)

        Sql = " SELECT * FROM UserList "
        Sql += " WHERE ugb = 1 "
        Sql += " ORDER BY uid ASC "

        ' Only users with ugb = 1 are taken, and they come in ascending uid order, so doctors are
        ' inserted in code order.
        msDt = MSSQL_SELECT(msCon, Sql, "")

        If msDt.Rows.Count < 1 Then
            MsgBox("의사정보 자료가 없습니다.!!", vbInformation, "가 온 시 스 템 (주)")
            msDt = Nothing
            Exit Sub
        End If

        Dim tCnt, cCnt As Integer
        tCnt = msDt.Rows.Count
        cCnt = 0

        For Each msRow As DataRow In msDt.Rows

            Application.DoEvents()

            cCnt = cCnt + 1

            ' The record is re-initialised for every row, so no value from the previous doctor
            ' carries over into fields that are not set below.
            doctor.Initialize()

            ' The uid is formatted to at least two digits, so uid 5 becomes "05" and uid 123 stays
            ' "123".
            doctor.Code = Format(msRow("uid"), "00")
            doctor.Ymd = "20000101"
            doctor.Jungji = Trim(msRow("outdate") & "")
            ' The check is a string comparison on the trimmed outdate. An outdate at or past the
            ' sentinel is stored as empty.
            If Trim(doctor.Jungji) >= "20991231" Then doctor.Jungji = ""
            doctor.Name = Trim(msRow("uname") & "")
            doctor.Myung = doctor.Name
            doctor.Meonheo = Trim(msRow("ulic") & "")
            doctor.Kwamok = Trim(msRow("ukwa") & "")
            ' A subject code of "0" becomes "12". Under the rule below, 12 is under 80 and
            ' therefore falls into the 의사 branch.
            If Trim(doctor.Kwamok) = "0" Then
                doctor.Kwamok = "12"
            End If
            doctor.Jinryogye = "2"
            doctor.Tel = ""
            doctor.hpTel = ""
            doctor.Email = ""
            doctor.Post = ""
            doctor.Bunji = ""
            doctor.University = ""
            doctor.Hakbun = ""
            doctor.Etc1 = ""
            doctor.Etc2 = Trim(msRow("ujumin") & "")
            If Trim(doctor.Etc2) <> "" Then
                ' Only the first seven characters are kept, followed by six zeros, so the stored
                ' value always ends in zeros after position seven.
                doctor.Etc2 = Microsoft.VisualBasic.Left(doctor.Etc2, 7) & "000000"
            End If
            doctor.Etc3 = "0"
            doctor.User = ""
            doctor.Sign = ""
            doctor.Etc4 = Trim(msRow("uspeclic") & "")
            doctor.Etc5 = ""
            doctor.Etc6 = ""
            doctor.skKwamok = "00"
            doctor.Etc7 = ""
            doctor.Etc8 = ""
            doctor.Etc9 = ""
            doctor.Etc10 = ""

            ' The hosGubun "3" branch swaps the Saup codes of the two kinds. A 한의사 is "01" there
            ' and "02" otherwise, while Jong and Kind stay the same in both branches.
            Select Case Trim(selR.hosGubun)

                Case "3"

                    ' Compared as a number, e.g. 80 and above is oriental medicine, 12 is not.
                    If (Val(Trim(doctor.Kwamok)) >= 80) Then

                        doctor.Saup = "01"
                        doctor.Jong = "한의사"
                        doctor.Kind = "3"
                    Else

                        doctor.Saup = "02"
                        doctor.Jong = "의사"
                        doctor.Kind = "1"

                    End If

                Case Else

                    If (Val(Trim(doctor.Kwamok)) >= 80) Then

                        doctor.Saup = "02"
                        doctor.Jong = "한의사"
                        doctor.Kind = "3"
                    Else

                        doctor.Saup = "01"
                        doctor.Jong = "의사"
                        doctor.Kind = "1"

                    End If

            End Select

            doctorTableInsert(doctor)

            With motherForm.barSub

                ' For example, with 8 doctors, the third gives 3/8*100 = 37.5, which CLng rounds
                ' to 38. The last row always gives 100.
                .Value = CLng(cCnt / tCnt * 100)
                .Text = .Value & " %"

            End With

        Next

        msDt = Nothing

        MsgBox("의사정보 변환이 완료되었습니다.!!", vbInformation, "가 온 시 스 템 (주)")


    End Sub

    Private Sub injukFileUpload()

        Dim xlsFile As String = ""

        Dim tCnt, cCnt, xCnt As Integer
        Dim injukno, chartno, injukname As String

        tCnt = 0
        cCnt = 0
        xCnt = 0
        injukno = ""
        chartno = ""
        injukname = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        With fdlgConv
            If .ShowDialog() = DialogResult.OK Then
                xlsFile = .FileName
            End If
        End With

        ' A cancelled dialog leaves xlsFile empty, which also fails this check, so cancelling and
        ' choosing a missing file both end here.
        If Not IO.File.Exists(xlsFile) Then
            Msg("인적사항 엑셀파일을 선택하세요.!!", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        sprExcel.OpenExcel(xlsFile)

        Call injukTableCreate()

        tCnt = 0

        With sprExcel.Sheets(0)

            ' The loop starts at row 1, so row 0 of the first sheet is never imported. If the
            ' sheet has no data beyond row 0, the loop body does not run.
            tCnt = .GetLastNonEmptyRow(NonEmptyItemFlag.Data)

            For xCnt = 1 To tCnt

                cCnt = cCnt + 1

                injukno = Replace(.Cells(xCnt, 0).Text, "-", "")

                ' Rows with an empty id after dashes are removed are skipped, and so are rows with
                ' an empty chart number below. cCnt still counts those rows, so the progress stays
                ' in step with the row position.
                If Trim(injukno) = "" Then
                Else

                    injukname = Trim(.Cells(xCnt, 2).Text)
                    chartno = Replace(.Cells(xCnt, 1).Text, "-", "")

                    If Trim(chartno) = "" Then
                    Else

                        ' A numeric id loses its leading zeros, so "00123" is stored as "123".
                        ' Non-numeric ids keep their original text.
                        If IsNumeric(injukno) = True Then injukno = Val(injukno)

                        Call otherChartTableInsert(injukno, injukname, chartno)

                        With motherForm.barSub

                            ' The divisor is tCnt + 1, so with 9 rows the last one shows 9/10*100
                            ' = 90 rather than 100.
                            .Value = CLng(cCnt / (tCnt + 1) * 100)
                            .Text = .Value & " %"

                        End With

                    End If

                End If

            Next

        End With

        MsgBox("인적사항파일 업로드가 완료되었습니다.!!", vbInformation, "가 온 시 스 템 (주)")

    End Sub

    ''' <summary>
    ''' Finds the chart number already linked to a source chart id through wj_xray. The value is
    ''' escaped with MySqlHelper.EscapeString before it is placed in the query. When no row matches,
    ''' the result comes from maxChartSeek("") and wjAuto keeps whatever the caller passed in.
    ''' </summary>
    Private Function nixChartSeek(ByVal nixChart As String, Optional ByRef wjAuto As Double = 0) As String

        Dim msDt As DataTable
        Dim Sql As String

        Sql = " SELECT wj_auto, wj_chart FROM wj "
        Sql += " WHERE wj_xray = '" & MySqlHelper.EscapeString(nixChart) & "' "

        msDt = My_SELECT(myCon, Sql, WSREC.DBDir)

        If msDt.Rows.Count < 1 Then

            nixChartSeek = maxChartSeek("")

        Else

            wjAuto = msDt.Rows(0).Item("wj_auto")
            nixChartSeek = Trim(msDt.Rows(0).Item("wj_chart") & "")

        End If

        msDt.Dispose()
        msDt = Nothing

    End Function

    ''' <summary>
    ''' Shifts the source relation codes "0" to "3" up by one, so "2" becomes "3". Any other value,
    ''' including an empty one, maps to "5".
    ''' </summary>
    Private Function nixRelationSeek(ByVal nixKwange As String) As String

        Select Case Trim(nixKwange)

            Case "0"

                nixRelationSeek = "1"

            Case "1"

                nixRelationSeek = "2"

            Case "2"

                nixRelationSeek = "3"

            Case "3"

                nixRelationSeek = "4"

            Case Else

                nixRelationSeek = "5"

        End Select

    End Function

    ''' <summary>
    ''' Maps a source type number to a type code and fills the ByRef outputs. Following the case
    ''' comments, Weibgu is 2 for outpatient cases and 1 for inpatient cases. Each case sets only
    ''' some outputs, so the rest keep the caller's values. For example, case 3 sets Weibgu 2 and
    ''' Jongbl 2 and returns "05", leaving saupKiho and Gongsang unchanged. The Else case sets only
    ''' saupKiho and returns "06".
    ''' </summary>
    Private Function nixYuhyungSeek(ByVal nixYuhyung As String, Optional ByRef saupKiho As String = "", Optional ByRef Jongbl As String = "", _
                                    Optional ByRef Weibgu As String = "", Optional ByRef Gongsang As String = "") As String

        Select Case nixYuhyung

            Case 0  '공단외래

                saupKiho = 1
                Weibgu = 2
                nixYuhyungSeek = "06"

            Case 1  '의료급여외래

                Weibgu = 2
                nixYuhyungSeek = "04"

            Case 2  '자보외래영업외

                Weibgu = 2
                Jongbl = 1
                nixYuhyungSeek = "05"

            Case 3  '자보통합비급여

                Weibgu = 2
                Jongbl = 2
                nixYuhyungSeek = "05"

            Case 4, 5   '자보외래영업

                Weibgu = 2
                Jongbl = 7
                nixYuhyungSeek = "05"

            Case 6  '공단입원

                saupKiho = 1
                Weibgu = 1
                nixYuhyungSeek = "06"

            Case 7  '의료급여입원

                Weibgu = 1
                nixYuhyungSeek = "04"

            Case 8  '자보입원영업외

                Weibgu = 1
                Jongbl = 1
                nixYuhyungSeek = "05"

            Case 9  '자보통합비급여

                Weibgu = 1
                Jongbl = 2
                nixYuhyungSeek = "05"

            Case 10, 11 '자보입원영업

                Weibgu = 1
                Jongbl = 7
                nixYuhyungSeek = "05"

            Case 12 '산재외래

                Weibgu = 2
                nixYuhyungSeek = "07"

            Case 13 '산재입원

                Weibgu = 1
                nixYuhyungSeek = "07"

            Case 14 '일반외래

                Weibgu = 2
                nixYuhyungSeek = "08"

            Case 15 '일반입원

                Weibgu = 1
                nixYuhyungSeek = "08"

            Case 16 '공상외래요양

                Gongsang = 1
                Weibgu = 2
                nixYuhyungSeek = "04"

            Case 17 '공상입원요양

                Gongsang = 1
                Weibgu = 1
                nixYuhyungSeek = "04"

            Case 18 '공상외래보조기

                Gongsang = 7
                Weibgu = 2
                nixYuhyungSeek = "04"

            Case 19 '공상입원보조기

                Gongsang = 7
                Weibgu = 1
                nixYuhyungSeek = "04"

            Case 20 '건강보험

                Weibgu = 2
                nixYuhyungSeek = "09"

            Case 21 '건강입원

                Weibgu = 1
                nixYuhyungSeek = "09"

            Case Else

                saupKiho = 1
                nixYuhyungSeek = "06"

        End Select

    End Function

    ''' <summary>
    ''' A shorter mapping: "1" and "3" give "04", and "2" gives "05". Anything else gives "06" and
    ''' sets saupKiho to "1"; only this path changes saupKiho.
    ''' </summary>
    Private Function nixYuhyungSubSeek(ByVal nxYuhyung As String, Optional ByRef saupKiho As String = "") As String

        Select Case Trim(nxYuhyung)

            Case "1", "3"

                nixYuhyungSubSeek = "04"

            Case "2"

                nixYuhyungSubSeek = "05"

            Case Else

                saupKiho = "1"
                nixYuhyungSubSeek = "06"

        End Select

        Return nixYuhyungSubSeek

    End Function

    Private Sub wjIndexAdd()

        ' Any error from the ALTER TABLE is ignored, so a failed or repeated index creation does
        ' not stop the caller.
        On Error Resume Next

        Dim Sql As String

        Sql = " ALTER TABLE wj "
        ' The index is on wj_xray, the column nixChartSeek filters by on each lookup.
        Sql += " ADD INDEX wjconvindex ( wj_xray ) "

        My_EXECUTE(myCon, Sql, WSREC.DBDir)

        On Error GoTo 0

    End Sub

End Class
