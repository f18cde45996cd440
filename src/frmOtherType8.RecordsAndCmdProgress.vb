' Converts clinical progress notes from a source SQL Server database into the local progressnote
' table, one month at a time. cmdProgress_Click checks the selection held in selR, opens the
' source connection msCon and makes sure the target tables exist on myCon. It then walks months
' from the end date back to the start date and hands each month to jinryoConvStart, once per
' inpatient/outpatient split. progConvOne converts a single visit: it clears that visit's existing
' notes, reads its symptom rows from the source and passes each usable row to progConvFromDr,
' using neoDcotorSeek to find a code for the row's doctor. The structures are record buffers for
' month settings and row data.
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports System.Data.SqlClient

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Looks up the 진료지원코드 of the first tb_진료지원 row whose 담당자ID matches the given ID and whose 진료과목
    ''' sorts above '00'.
    ''' </summary>
    Private Function neoDcotorSeek(msCon As SqlClient.SqlConnection, 사용자ID As String) As String
        Dim seekSql As String = " SELECT * FROM tb_진료지원 "
        ' Single quotes in the ID are doubled so the value stays inside its SQL string literal.
        seekSql &= " WHERE 담당자ID = '" & Replace(사용자ID, "'", "''") & "' "
        seekSql &= " AND 진료과목 > '00' "
        Dim seekDr As DataTable = MSSQL_SELECT(msCon, seekSql, "")

        If seekDr.Rows.Count < 1 Then
            ' The function returns String, so False is converted to the text "False"; progConvOne
            ' checks for exactly that text to detect "no match".
            Return False
        Else
            ' Only the first matching row is used; appending "" turns a DBNull column into an
            ' empty string before trimming.
            Return Trim(seekDr.Rows(0).Item("진료지원코드") & "")
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the progress notes of one visit: njR supplies the chart and visit date used to read
    ''' the source, and jrR supplies the keys of the rows replaced in the target.
    ''' </summary>
    Private Sub progConvOne(msCon As SqlConnection,
                            njR As neoJinryoRecord, jrR As jrRecord)

        Dim noSerl As Integer = 0
        Dim gyName As String = ""

        Dim speedSayu As String = ""
        Dim iljaja As String = ""
        Dim dctrCode As String = ""
        Dim jinDate As String
        Dim sSql As String = ""

        ' Any exception ends the processing of this visit's remaining rows, and control returns to
        ' the caller normally.
        Try
            Dim jinchalTable As String = " SELECT * FROM tb_진료증상  "
            jinchalTable &= " WHERE 챠트번호 = '" & Replace(njR.챠트번호, "'", "''") & "' "
            jinchalTable &= " AND 진료일자 = '" & Replace(njR.진료일자, "'", "''") & "' "
            ' Rows come in 진료번호 order, so they are handed to progConvFromDr in that order.
            jinchalTable &= " ORDER BY 진료번호 ASC "
            Dim jinDr As DataTable = MSSQL_SELECT(msCon, jinchalTable, "")

            ' With no symptom rows the sub returns before the DELETE, so any notes already stored
            ' for this visit are kept.
            If jinDr.Rows.Count < 1 Then
                jinDr.Dispose()
                jinDr = Nothing
                Exit Sub
            End If

            ' The visit's earlier 'A' notes are deleted before any row is written, so running the
            ' conversion again replaces them instead of adding duplicates. This runs on myCon, not
            ' on the source connection, and it also happens when every row below is later skipped.
            sSql = " DELETE FROM progressnote "
            sSql &= " WHERE prog_gubun = 'A' "
            ' Target values get backslashes doubled as well as quotes doubled, while the source
            ' queries above only double quotes.
            sSql &= " AND prog_saup = '" & Replace(Replace(jrR.Saup, "\", "\\"), "'", "''") & "' "
            sSql &= " AND prog_weibgu = '" & Replace(Replace(jrR.Weibgu, "\", "\\"), "'", "''") & "' "
            sSql &= " AND prog_chart = '" & Replace(Replace(jrR.Chart, "\", "\\"), "'", "''") & "' "
            sSql &= " AND prog_yuhyung = '" & Replace(Replace(jrR.Yuhyung, "\", "\\"), "'", "''") & "' "
            sSql &= " AND prog_jinchal = '" & Replace(Replace(jrR.Jinchal, "\", "\\"), "'", "''") & "' "
            sSql &= " AND prog_ymd = '" & Replace(Replace(jrR.Ymd, "\", "\\"), "'", "''") & "' "
            My_EXECUTE(myCon, sSql, "")

            For Each jinR As DataRow In jinDr.Rows
                ' 담당의사 is read before the date check so that the doctor lookup below uses this
                ' row's own doctor.
                dctrCode = Trim(jinR.Item("담당의사") & "")
                ' A row whose 수정일자 is empty or unreadable is skipped, and the other rows of this
                ' visit are still written.
                If Not IsDate(Trim(jinR.Item("수정일자") & "")) Then Continue For
                ' The edit timestamp becomes a 14-character yyyyMMddHHmmss string, which is passed
                ' on whole and also cut for the time below.
                iljaja = Format(CDate(Trim(jinR.Item("수정일자") & "")), "yyyyMMddHHmmss")
                gyName = RTrim(jinR.Item("증상") & "")
                ' Rows whose symptom text is blank are skipped; RTrim keeps any leading spaces of
                ' a non-blank text in gyName.
                If Trim(gyName) = "" Then Continue For

                ' The 진료번호 column is converted implicitly to Integer.
                noSerl = jinR.Item("진료번호")
                ' Characters 9 to 14 of the timestamp are the HHmmss part, so a value ending in
                ' 143005 gives "143005".
                jinDate = Mid(iljaja, 9, 6)


                ' The doctor lookup runs once per row, even when consecutive rows share a doctor.
                speedSayu = neoDcotorSeek(msCon, dctrCode)

                ' When the doctor has no matching support row, or its code is blank, the visit's
                ' own Jinchal value from jrR is used instead.
                If Trim(speedSayu) = "" OrElse speedSayu = "False" Then speedSayu = jrR.Jinchal


                progConvFromDr(jinR, jrR, noSerl, jinDate, gyName, "", dctrCode, iljaja, speedSayu)

            Next

            jinDr = Nothing
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Holds one month's settings: Ym, the first and last day, and a set of table names and a
    ''' database name. It is passed to monthSelectRecordSetting and jinryoConvStart.
    ''' </summary>
    Private Structure monthSelectRecord
        Public Ym As String
        Public Fymd As String
        Public Lymd As String
        Public jrTable As String
        Public jcTable As String
        Public jnTable As String
        Public jsTable As String
        Public jyTable As String
        Public kbTable As String
        Public syTable As String
        Public jinryoDbName As String
        Public jinryoGu As String
        Public jsiTable As String
        Public disiTable As String
        Public triTable As String
        Public jsoTable As String
        Public disoTable As String
        Public troTable As String
        ''' <summary>
        ''' Sets every field to "" so that string comparisons and concatenation never meet Nothing.
        ''' </summary>
        Public Sub Initialize()
            Ym = ""
            Fymd = ""
            Lymd = ""
            jrTable = ""
            jcTable = ""
            jnTable = ""
            jsTable = ""
            jyTable = ""
            kbTable = ""
            syTable = ""
            jinryoDbName = ""
            jinryoGu = ""
            jsiTable = ""
            disiTable = ""
            triTable = ""
            jsoTable = ""
            disoTable = ""
            troTable = ""
        End Sub
    End Structure

    ''' <summary>
    ''' The Korean-named fields mirror source visit columns; progConvOne reads only 챠트번호 and 진료일자
    ''' from them.
    ''' </summary>
    Private Structure neoJinryoRecord
        Public 진료년 As String
        Public 진료월 As String
        Public 진료일 As String
        Public 진료일자 As String
        Public 챠트번호 As String
        Public 진료번호 As Integer
        Public 외래구분 As String
        Public 초재진구분 As String
        Public 야간공휴구분 As String
        Public 정액정율구분 As String
        Public 보험구분 As String
        Public 특정기호 As String
        Public 진료실코드 As String
        Public 진료과목 As String
        Public 담당의사 As String
        Public 진료시간 As String
        Public 입원ID As String
        Public 증상 As String
        Public 전달사항 As String
        Public 처방전교부번호 As Integer
        Public 처방전용법 As String
        Public 처방전조제참고 As String
        Public 처방전기간 As Integer
        Public 처방일수 As Integer
        Public 심사참고사항 As String
        Public 원내투약일수경구 As Integer
        Public 원내투약일수주사 As Integer
        Public 예외구분코드 As String
        Public 진료결과 As String

        ''' <summary>
        ''' A second set of visit keys kept alongside the source columns; Initialize clears both
        ''' sets.
        ''' </summary>
        Public Ymd As String
        Public Chart As String
        Public Yuhyung As String
        Public Jinchal As String
        Public Kwamok As String
        Public Jongbl As String
        Public FIbymd As String
        Public Ibymd As String
        Public teChongto As Integer
        Public Startymd As String
        Public Endymd As String
        Public bsCode As String
        Public Jabo As String
        Public Sub Initialize()
            진료년 = ""
            진료월 = ""
            진료일 = ""
            진료일자 = ""
            챠트번호 = ""
            진료번호 = 0
            외래구분 = ""
            초재진구분 = ""
            야간공휴구분 = ""
            정액정율구분 = ""
            보험구분 = ""
            특정기호 = ""
            진료실코드 = ""
            진료과목 = ""
            담당의사 = ""
            진료시간 = ""
            입원ID = ""
            증상 = ""
            전달사항 = ""
            처방전교부번호 = 0
            처방전용법 = ""
            처방전조제참고 = ""
            처방전기간 = 0
            처방일수 = 0
            심사참고사항 = ""
            원내투약일수경구 = 0
            원내투약일수주사 = 0
            예외구분코드 = ""
            진료결과 = ""
            Ymd = ""
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Kwamok = ""
            Jongbl = ""
            FIbymd = ""
            Ibymd = ""
            teChongto = 0
            Startymd = ""
            Endymd = ""
            bsCode = ""
            Jabo = ""
        End Sub
    End Structure


    ''' <summary>
    ''' Holds one assessment document, with the contents of its evaluation sheet stored in the 평가표내용
    ''' array.
    ''' </summary>
    Private Structure neoADRGRecord
        Public 일련번호 As Integer
        Public 챠트번호 As String
        Public 문서구분 As Integer
        Public 요양개시일 As String
        Public 요양종료일 As String
        Public 작성자 As String
        Public 작성일자 As String
        Public 수정자 As String
        Public 수정일자 As String
        Public 단계 As String
        Public 산정코드 As String
        Public 비고 As String
        Public 입원ID As Integer
        Public 입원일자 As String
        Public 삭제구분 As String
        Public 잠금여부 As String
        Public 파일생성여부 As String
        Public ADL As String
        Public 작성자ID As String
        Public 평가표내용() As String
        Public Sub Initialize()
            일련번호 = 0
            챠트번호 = ""
            문서구분 = 0
            요양개시일 = ""
            요양종료일 = ""
            작성자 = ""
            작성일자 = ""
            수정자 = ""
            수정일자 = ""
            단계 = ""
            산정코드 = ""
            비고 = ""
            입원ID = 0
            입원일자 = ""
            삭제구분 = ""
            잠금여부 = ""
            파일생성여부 = ""
            ADL = ""
            작성자ID = ""
            평가표내용 = Nothing
            ' After Nothing, ReDim Preserve creates a one-element array, so index 0 can be used
            ' right after Initialize.
            ReDim Preserve 평가표내용(0)
        End Sub
    End Structure

    ''' <summary>
    ''' A buffer for one order or administration row; Initialize sets its strings to "" and its
    ''' numbers to 0.
    ''' </summary>
    Private Structure ijamRecord
        Public Cham As String
        Public in_Date As String
        Public nDate As String
        Public tPrt As String
        Public Dctr As String
        Public Cnt As Integer
        Public Dept As String
        Public Gubun As String
        Public Code As String
        Public Dosaage As Double
        Public Times As Integer
        Public Day As Integer
        Public Bigub As String
        Public Usag As String
        Public Remark As String
        Public Act As String
        Public actDosage As Double
        Public actUser As String
        Public orderDate As String
        Public dctrDay As Integer
        Public leftDay As Integer
        Public Sign As String
        Public Time As String
        Public User As String
        Public yakJusa As String
        Public actTime As String
        Public addDept As String
        Public dcDosage As Double
        Public inOut As String
        Public dcRemark As String
        Public dept_cDateTime As String
        Public orderCnt As Integer
        Public eatBigubCode As String
        Public ysMyung As String

        Public lastIlto As Double
        Public Sub Initialize()

            Cham = ""
            in_Date = ""
            nDate = ""
            tPrt = ""
            Dctr = ""
            Cnt = 0
            Dept = ""
            Gubun = ""
            Code = ""
            Dosaage = 0
            Times = 0
            Day = 0
            Bigub = ""
            Usag = ""
            Remark = ""
            Act = ""
            actDosage = 0
            actUser = ""
            orderDate = ""
            dctrDay = 0
            leftDay = 0
            Sign = ""
            Time = ""
            User = ""
            yakJusa = ""
            actTime = ""
            addDept = ""
            dcDosage = 0
            inOut = ""
            dcRemark = ""
            dept_cDateTime = ""
            orderCnt = 0
            eatBigubCode = ""
            ysMyung = ""
            lastIlto = 0

        End Sub
    End Structure

    ''' <summary>
    ''' Shared by two buttons; the name of the clicked button sets the cmdProgress and cmdNs flags,
    ''' which are passed unchanged to jinryoConvStart for every month.
    ''' </summary>
    Private Sub cmdProgress_Click(sender As Object, e As EventArgs) Handles cmdProgress.Click, cmdNs.Click
        Dim msCon As SqlClient.SqlConnection = Nothing

        ' sender.name is resolved at run time, so the flags depend on the exact control names
        ' "cmdProgress" and "cmdNs".
        Dim cmdProgress As Boolean = If(Trim(sender.name) = "cmdProgress", True, False)
        Dim cmdNs As Boolean = If(Trim(sender.name) = "cmdNs", True, False)


        ' The main form's progress bar and status label are reset before validation, so a rejected
        ' run also leaves them cleared.
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        ' selectRecordSetting fills selR, which every check and loop step below reads.
        selectRecordSetting()
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "가 온 시 스 템 (주)")
            Exit Sub
        End If

        ' The check compares strings, which orders correctly only because both dates have the same
        ' digit layout.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "가 온 시 스 템 (주)")
            Exit Sub
        End If

        ' On a failed connection the sub returns before any button is disabled.
        If SQLConnection(msCon, selR.Server, selR.Database, selR.ID, selR.Password) = False Then Exit Sub

        ' Makes sure each target table, progressnote included, exists on myCon before any month is
        ' converted.
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)

        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)

        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        TableExist(myCon, "", WSREC.DBDir, "seplist", True)
        TableExist(myCon, "", WSREC.DBDir, "ns", True)
        TableExist(myCon, "", WSREC.DBDir, "vs", True)
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)
        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)

        buttonEnabled(False)
        ' The 8-digit dates are formatted with dashes so DateDiff can parse them; a range covering
        ' the first through the third month of a year gives 2 + 1 = 3 months as the progress
        ' denominator.
        Dim tRecordCount As Integer = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1
        Dim realCount As Integer = 0

        Dim selmRecord As monthSelectRecord
        Dim kwanChar As String

        ' Months are processed newest first, starting from the yyyyMM of the end date.
        Dim Ym As String = Strings.Left(selR.Eymd, 6)
        Dim iYear As Integer
        Dim iMonth As Integer

        ' yyyyMM strings of equal length compare in calendar order, so the loop stops after the
        ' start month.
        Do While Trim(Ym) >= Trim(Strings.Left(selR.Symd, 6))
            ' Lets the form repaint and handle events between months during a long run.
            Application.DoEvents()

            iYear = Val(Strings.Left(Ym, 4))
            iMonth = Val(Mid(Ym, 5, 2))

            ' Only months that monthSelectRecordSetting accepts are converted and counted, so
            ' skipped months keep the bar below 100%.
            If monthSelectRecordSetting(selmRecord, Ym, selR.hanGubun) = True Then
                realCount = realCount + 1
                kwanChar = Trim(selR.hanGubun)

                ' hanGubun "1" passes True to jinryoConvStart and labels the run 한방; any other
                ' value passes False and labels it 양방.
                If kwanChar = "1" Then
                    '입원자료
                    If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                        motherForm.lblInfoMain.Text = Format(myVal(selmRecord.Ym), "0000년 00월") & " 한방입원 경과기록 데이터변환..."
                        jinryoConvStart(msCon, selmRecord, "1", True, cmdProgress, cmdNs)
                    End If

                    '외래자료
                    If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                        motherForm.lblInfoMain.Text = Format(myVal(selmRecord.Ym), "0000년 00월") & " 한방외래 경과기록 데이터변환..."
                        jinryoConvStart(msCon, selmRecord, "2", True, cmdProgress, cmdNs)
                    End If
                Else

                    '입원자료
                    If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                        motherForm.lblInfoMain.Text = Format(myVal(selmRecord.Ym), "0000년 00월") & " 양방입원 경과기록 데이터변환..."
                        jinryoConvStart(msCon, selmRecord, "1", False, cmdProgress, cmdNs)
                    End If

                    '외래자료
                    If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                        motherForm.lblInfoMain.Text = Format(myVal(selmRecord.Ym), "0000년 00월") & " 양방외래 경과기록 데이터변환..."
                        jinryoConvStart(msCon, selmRecord, "2", False, cmdProgress, cmdNs)
                    End If
                End If

                ' New resets every field to its default, which is Nothing for the strings rather
                ' than the "" that Initialize sets.
                selmRecord = New monthSelectRecord
            End If

            With motherForm.barMain
                ' Example: with 3 months in range and 2 accepted so far, the bar shows 67 %.
                .Value = CLng((realCount / tRecordCount) * 100)
                .Text = .Value & " %"
            End With

            ' Steps back one month, wrapping month 1 to month 12 of the previous year.
            iMonth = iMonth - 1
            If iMonth < 1 Then
                iYear = iYear - 1
                iMonth = 12
            End If

            ' Rebuilds Ym as a zero-padded yyyyMM so the string comparison in the loop condition
            ' stays valid.
            Ym = Format(iYear, "0000") & Format(iMonth, "00")
        Loop

        buttonEnabled(True)

        ' Only the source connection is closed here; myCon is left open.
        msCon.Close() : msCon = Nothing
        MsgBox("진료자료변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "가 온 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Shared by four option buttons, so it runs both when an option is checked and when one is
    ''' unchecked.
    ''' </summary>
    Private Sub optHanbang_CheckedChanged(sender As Object, e As EventArgs) Handles optLongterm.CheckedChanged, optMedical.CheckedChanged, optLocal.CheckedChanged, optHanbang.CheckedChanged

        ' The Hanbang option selects the "02" business entry; every other option selects "01", and
        ' both branches set the database name to "Sense".
        If optHanbang.Checked Then
            txtDataBase.Text = "Sense"
            cmbSaup.Text = "02 사업자"
        Else
            txtDataBase.Text = "Sense"
            cmbSaup.Text = "01 사업자"
        End If


    End Sub

End Class
