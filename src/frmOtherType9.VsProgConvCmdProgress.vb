Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    '/// <summary>
    '/// 활기침 처리
    '/// </summary>
    '/// <param name="msCon"></param>
    '/// <param name="odr"></param>
    '/// <param name="epjR"></param>
    '/// <param name="jrR"></param>
    '/// <param name="Nurse"></param>
    '/// <remarks></remarks>
    Private Sub vsConvFromDr(ByVal msCon As System.Data.SqlClient.SqlConnection,
                             ByVal odR As System.Data.DataRow,
                             ByVal epjR As emrProJinryoRecord,
                             ByVal jrR As clsCalculateStructure.jrRecord,
                             ByVal Nurse As String)
        ' Reads the detail rows of one nurse-check entry, folds them into a single vs record
        ' together with the patient fields from jrR, epjR and odR, and passes that record to
        ' vsTableInsert.
        Dim rs As DataTable
        Dim SqlSTR As String
        Dim sKey As String
        Dim setData As String
        Dim vsR As vsRecord
        vsR = New vsRecord

        Dim wonmuncd As Integer
        Dim Gubun As String

        ' 순번 is the key for the detail rows, and 구분 decides how each detail row is mapped onto the
        ' record.
        wonmuncd = odR.Item("순번")
        Gubun = Trim(odR.Item("구분") & "")

        ' When two detail rows share the same 항목, the one read last overwrites the earlier value.
        SqlSTR = " SELECT * FROM dbchart..간호체크자료정보 "
        SqlSTR = SqlSTR & " WHERE 순번 = " & wonmuncd & " "
        SqlSTR = SqlSTR & " ORDER BY 항목 ASC "

        rs = MSSQL_SELECT(msCon, SqlSTR, "")

        ' An entry with no detail rows produces no vs record at all.
        If rs.Rows.Count < 1 Then
            rs.Dispose()
            rs = Nothing
            Exit Sub
        End If

        vsR.Initialize()

        vsR.Auto = 0
        vsR.Saup = jrR.Saup
        vsR.Chart = jrR.Chart
        vsR.Ibymd = epjR.FIbymd
        ' Separators are stripped, so a yyyy-mm-dd value becomes yyyymmdd and an hh:mm value
        ' becomes hhmm.
        vsR.Ymd = Replace(Trim(odR.Item("일자") & ""), "-", "")
        vsR.Time = Replace(Trim(odR.Item("시각") & ""), ":", "")
        vsR.Nurse = Nurse

        For Each dR As DataRow In rs.Rows
            sKey = Trim(dR.Item("항목") & "")
            setData = Trim(dR.Item("자료") & "")

            ' For TPR, each key is matched in upper case against a fixed list, and unknown keys
            ' are ignored. For BST, every row writes Glucose, so the last row wins. Any other 구분
            ' still inserts a record, with no measurements filled.
            Select Case Gubun
                Case "TPR"
                    Select Case UCase(sKey)
                        Case "BLOOD"
                            vsR.Blood = setData
                        ' The high blood pressure reading goes to Hulap2 and the low reading to
                        ' Hulap1.
                        Case "BP H"
                            vsR.Hulap2 = setData
                        Case "BP L"
                            vsR.Hulap1 = setData
                        Case "CM"
                            vsR.Height = setData
                        Case "DRAIN"
                            vsR.Drainage = setData
                        Case "FLUID"
                            vsR.Fluids = setData
                        Case "KG"
                            vsR.Weight = setData
                        Case "P"
                            vsR.Maekbak = setData
                        Case "R"
                            vsR.Hohup = setData
                        Case "SPO2"
                            vsR.SPO2 = setData
                        Case "STOOL"
                            vsR.Stools = setData
                        Case "T"
                            vsR.Cheon = setData
                        Case "URINE"
                            vsR.Urine = setData
                    End Select
                Case "BST"
                    vsR.Glucose = setData
            End Select
        Next dR

        vsR.Username = Trim(odR.Item("등록") & "")
        ' The shift is set to D whatever the recorded time is.
        vsR.Shift = "D"
        vsR.Suname = jrR.Suname
        vsR.Yuhyung = jrR.Yuhyung
        vsR.Jinchal = jrR.Jinchal
        ' CDate throws if 등록일시 is blank or cannot be read as a date. Otherwise it yields a
        ' 14-digit timestamp.
        vsR.inDate = Format(CDate(Trim(odR.Item("등록일시") & "")), "yyyyMMddHHmmss")

        rs.Dispose()
        rs = Nothing
        Call vsTableInsert(vsR)
    End Sub

    Private Sub itDataSeek(ByVal Chart As String,
                           ByVal Ibymd As String,
                           ByVal Ymd As String,
                           ByRef Suname As String,
                           ByRef Yuhyung As String,
                           ByRef Jinchal As String)
        ' Joins it and ich on it_auto = ch_itauto for the given chart and Ibymd. Only ch rows
        ' whose period covers Ymd are kept, and the newest start date comes first, so row 0
        ' supplies the three ByRef outputs.
        Dim SqlSTR As String
        Dim DT As DataTable

        SqlSTR = " SELECT * FROM it, ich "
        SqlSTR = SqlSTR & " WHERE it_auto = ch_itauto "
        SqlSTR = SqlSTR & " AND it_chart = '" & Chart & "' "
        SqlSTR = SqlSTR & " AND it_ibymd = '" & Ibymd & "' "
        SqlSTR = SqlSTR & " AND ch_startymd <= '" & Ymd & "' "
        ' A blank ch_endymd counts as an open-ended period.
        SqlSTR = SqlSTR & " AND ( ch_endymd = '' OR ( ch_endymd <> '' AND ch_endymd >= '" & Ymd & "' ) ) "
        ' This is a text comparison, so both blank and '0' pass.
        SqlSTR = SqlSTR & " AND ch_jabo < '1' "
        SqlSTR = SqlSTR & " ORDER BY ch_startymd DESC "

        DT = My_SELECT(myCon, SqlSTR, WSREC.DBDir)

        ' When nothing matches, all three outputs are cleared rather than left at their incoming
        ' values.
        If DT.Rows.Count < 1 Then
            Suname = ""
            Yuhyung = ""
            Jinchal = ""
        Else
            Suname = Trim(DT.Rows(0).Item("it_suname") & "")
            Yuhyung = Trim(DT.Rows(0).Item("ch_yuhyung") & "")
            Jinchal = Trim(DT.Rows(0).Item("it_jinchal") & "")
        End If
        DT = Nothing
    End Sub

    '/// <summary>
    '/// 경과기록 등록 Dr.
    '/// </summary>
    '/// <param name="dR">데이터 Dr.</param>
    '/// <param name="jrR">검색조건 Record.</param>
    '/// <remarks></remarks>
    Private Sub progConvFromDr(ByVal dR As DataRow, ByVal jrR As clsCalculateStructure.jrRecord, ByRef progDup As Integer, ByVal progTime As String, ByVal Progress As String, ByVal progressRTF As String, ByVal 등록자ID As String, ByVal 등록일자 As String)
        ' Builds one progress note from the arguments and jrR, with every audit, signature and
        ' extra field blank. Gubun A is the same value that the delete in progConvOne filters on,
        ' so a rerun with deleteYn removes notes written here.
        Dim prR As progressNoteRecord
        prR = New progressNoteRecord

        prR.Initialize()

        prR.Auto = 0
        prR.Gubun = "A"
        prR.Saup = jrR.Saup
        prR.Weibgu = jrR.Weibgu
        prR.Chart = jrR.Chart
        prR.Yuhyung = jrR.Yuhyung
        prR.Jinchal = jrR.Jinchal
        prR.Ymd = jrR.Ymd
        ' progDup is the per-day sequence number supplied by progConvOne.
        prR.Dup = progDup
        prR.Time = progTime
        prR.Progess = SqlStr(Progress, 0)
        prR.Rtf = SqlStr(progressRTF, 0)
        prR.Username = 등록자ID
        prR.Etc1 = ""
        prR.Etc2 = ""
        prR.Etc3 = ""
        prR.Etc4 = ""
        prR.Etc5 = ""
        prR.Dc = ""
        ' Ymd comes from jrR, not from the registration timestamp, so every note from one call
        ' lands on the same day.
        prR.inDate = 등록일자
        prR.upDate = ""
        prR.dcDate = ""
        prR.inUser = 등록자ID
        prR.upUser = ""
        prR.dcUser = ""
        prR.inSign = ""
        prR.upSign = ""
        prR.dcSign = ""
        prR.inCert = ""
        prR.upCert = ""
        prR.dcCert = ""
        prR.Etc6 = ""
        prR.Etc7 = ""
        prR.Etc8 = ""
        prR.Etc9 = ""
        prR.Etc10 = ""

        Call progressNoteTableInsert(prR)
    End Sub

    '/// <summary>
    '/// 경과기록 데이터 변환.
    '/// </summary>
    '/// <param name="msCon">데이터 접속허리.</param>
    '/// <param name="epjR">환자 Record.</param>
    '/// <remarks></remarks>
    Private Sub progConvOne(ByVal msCon As System.Data.SqlClient.SqlConnection,
                            ByVal epjR As emrProJinryoRecord,
                            ByVal jrR As clsCalculateStructure.jrRecord,
                            Optional ByVal deleteYn As Boolean = False)
        ' Reads the non-deleted symptom rows for one order of one admission from SQL Server and
        ' writes each nonblank symptom as a progress note through progConvFromDr.
        Dim rs As DataTable
        Dim SqlSTR As String
        Dim Progress As String = ""
        Dim progDup As Integer = 0
        Dim progTime As String
        Dim 입원경과입력일자 As String = ""
        Dim 입원경과입력자ID As String = ""
        Dim progressRTF As String = ""
        Dim delSQL As String = ""

        ' The rows are selected by registration number, admission sequence and the order number
        ' held in epjR.연번.
        SqlSTR = " SELECT * FROM dbchart..증상정보  "
        SqlSTR = SqlSTR & " WHERE 등록번호 = '" & epjR.등록번호 & "' "
        SqlSTR = SqlSTR & " AND 입원연번 = " & epjR.입원연번 & " "
        SqlSTR = SqlSTR & " AND 처방번호 = " & epjR.연번 & " "
        SqlSTR = SqlSTR & " AND 삭제 = '' "

        rs = MSSQL_SELECT(msCon, SqlSTR, "")

        ' Because this exit comes before the delete, existing notes survive when there are no
        ' source rows, even if deleteYn is set.
        If rs.Rows.Count < 1 Then
            rs.Dispose()
            rs = Nothing
            Exit Sub
        End If

        ' The delete covers every Gubun A note for jrR's site, ward type, chart, category,
        ' clinician and day. It runs on myCon, while the source rows come from msCon.
        If deleteYn Then
            delSQL = " DELETE FROM progressnote "
            delSQL = delSQL & " WHERE prog_gubun = 'A' "
            delSQL = delSQL & " AND prog_saup = '" & jrR.Saup & "' "
            delSQL = delSQL & " AND prog_weibgu = '" & jrR.Weibgu & "' "
            delSQL = delSQL & " AND prog_chart = '" & jrR.Chart & "' "
            delSQL = delSQL & " AND prog_yuhyung = '" & jrR.Yuhyung & "' "
            delSQL = delSQL & " AND prog_jinchal = '" & jrR.Jinchal & "' "
            delSQL = delSQL & " AND prog_ymd = '" & jrR.Ymd & "' "
            Call My_EXECUTE(myCon, delSQL, WSREC.DBDir)
        End If

        ' progDup advances only for nonblank symptoms. For example, rows that are blank, text and
        ' text get Dup values 1 and 2.
        For Each dR As DataRow In rs.Rows
            입원경과입력자ID = Trim(dR.Item("등록") & "")
            입원경과입력일자 = Format(CDate(Trim(dR.Item("등록일시") & "")), "yyyyMMddHHmmss")
            ' RTrim keeps leading spaces in the stored text, while the blank test uses a full
            ' Trim.
            Progress = RTrim(dR.Item("증상") & "")
            If Trim(Progress) <> "" Then
                progDup = progDup + 1
                ' Characters 9 to 14 of the yyyyMMddHHmmss value are its HHmmss part.
                progTime = Mid(입원경과입력일자, 9, 6)
                ' The RTF text is always passed as empty.
                Call progConvFromDr(dR, jrR, progDup, progTime, Progress, "", 입원경과입력자ID, 입원경과입력일자)
            End If
        Next dR

        rs = Nothing
    End Sub

    ''' <summary>
    ''' Validates the selection, connects to SQL Server, makes sure the target tables exist on
    ''' myCon, then walks the months from the end month back to the start month. For each month it
    ''' calls progressConvStart once or twice, depending on the selection, while updating the main
    ''' progress bar.
    ''' </summary>
    Private Sub cmdProgress_Click(sender As Object, e As EventArgs) Handles cmdProgress.Click

        Dim waitTitle As String

        Dim SYear As Integer
        Dim SMonth As Integer
        Dim nCount As Integer
        Dim TReadcnt As Integer

        Dim newSym As String
        Dim monthSR As monthSelectRecord

        Dim msCon As System.Data.SqlClient.SqlConnection

        monthSR = New monthSelectRecord
        msCon = Nothing

        '/// Main Progress reset..
        '/// -----------------------------------------------------------------------------------------------
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""
        '/// -----------------------------------------------------------------------------------------------

        '/// 검색조건 셋팅.
        '/// --------------------------------------------------------------
        selectRecordSetting()
        '/// --------------------------------------------------------------
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", vbInformation + vbOKOnly, "예시 회사 (주)")
            Exit Sub
        End If
        '/// 시작일자와 종료일자 체크.
        '/// ---------------------------------------------------------------------
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", vbInformation + vbOKOnly, "예시 회사 (주)")
            Exit Sub
        End If
        '/// ---------------------------------------------------------------------
        If SQLConnection(msCon, selR.Server, "dbbasic", selR.ID, selR.Password) Then

            '/// 서버테이블 존제유무.
            '/// ------------------------------------------------------------------------------------------------
            TableExist(myCon, "", WSREC.DBDir, "it", True)
            ' Every listed table is checked before any month is processed.
            TableExist(myCon, "", WSREC.DBDir, "ich", True)
            TableExist(myCon, "", WSREC.DBDir, "itlog", True)
            TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
            TableExist(myCon, "", WSREC.DBDir, "bsh", True)
            TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
            TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
            TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
            TableExist(myCon, "", WSREC.DBDir, "seplist", True)
            TableExist(myCon, "", WSREC.DBDir, "ns", True)
            TableExist(myCon, "", WSREC.DBDir, "nslogs", True)
            TableExist(myCon, "", WSREC.DBDir, "vs", True)
            TableExist(myCon, "", WSREC.DBDir, "vslog", True)
            TableExist(myCon, "", WSREC.DBDir, "progressnote", True)
            '/// ------------------------------------------------------------------------------------------------

            Call buttonEnabled(False)
            ' Buttons are disabled before the Try. Finally re-enables them and closes msCon even
            ' if a month throws, but then the completion message is skipped.
            Try

            ' This counts whole months inclusively. For example, a start in month 1 and an end in
            ' month 3 of the same year give DateDiff 2, plus 1, which is 3.
            nCount = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1

            TReadcnt = 0

            ' The loop works on yyyymm text and moves backward from the end month until it passes
            ' the start month.
            newSym = Microsoft.VisualBasic.Left(selR.Eymd, 6)
            Do While Trim(newSym) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
                System.Windows.Forms.Application.DoEvents()

                SYear = Val(Microsoft.VisualBasic.Left(newSym, 4))
                SMonth = Val(Microsoft.VisualBasic.Mid(newSym, 5, 2))

                ' Only months that monthSelectRecordSetting accepts are counted, so the bar can
                ' finish below 100 when some months are skipped.
                If monthSelectRecordSetting(monthSR, newSym, selR.hanGubun) Then
                    TReadcnt = TReadcnt + 1
                    ' A hanGubun of 1 passes True to progressConvStart, and any other value passes
                    ' False. A Weibgu of 0 runs both inpatient (1) and outpatient (2), while 1 or
                    ' 2 runs only that type.
                    Select Case Trim(selR.hanGubun)
                        Case "1"
                            If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                                motherForm.lblInfoMain.Text = Format(myVal(monthSR.Ym), "0000년 00월") + " 한방입원 데이터변환..."
                                Call progressConvStart(msCon, monthSR, "1", True)
                            End If
                            If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                                motherForm.lblInfoMain.Text = Format(myVal(monthSR.Ym), "0000년 00월") + " 한방외래 데이터변환..."
                                Call progressConvStart(msCon, monthSR, "2", True)
                            End If
                        Case Else
                            If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                                motherForm.lblInfoMain.Text = Format(myVal(monthSR.Ym), "0000년 00월") + " 양방입원 데이터변환..."
                                Call progressConvStart(msCon, monthSR, "1", False)
                            End If
                            If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                                motherForm.lblInfoMain.Text = Format(myVal(monthSR.Ym), "0000년 00월") + " 양방외래 데이터변환..."
                                Call progressConvStart(msCon, monthSR, "2", False)
                            End If
                    End Select
                    ' Each accepted month gets a fresh record, so values from the previous month
                    ' cannot carry over.
                    monthSR = New monthSelectRecord
                End If

                With motherForm.barMain
                    ' For example, 2 of 3 months gives 66.67, and CLng rounds that to 67.
                    .Value = CLng(TReadcnt / nCount * 100)
                    .Text = .Value & " %"
                End With
                ' Stepping back from month 1 wraps to month 12 of the previous year.
                SMonth = SMonth - 1
                If SMonth < 1 Then
                    SYear = SYear - 1
                    SMonth = 12
                End If
                ' The zero padding keeps newSym six characters long, so the text comparison in the
                ' loop condition stays valid.
                newSym = Format(SYear, "0000") + Format(SMonth, "00")
            Loop


            Finally
            Call buttonEnabled(True)
            ' The connection is closed here and nowhere else.
            msCon.Close()
            msCon = Nothing
            End Try
            MsgBox("경과자료변환 작업이 완료되었습니다.!!", vbInformation + vbOKOnly, "예시 회사 (주)")
        End If
    End Sub

End Class
