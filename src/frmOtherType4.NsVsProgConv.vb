Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.ComRecod
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

	''' <summary>
	''' Holds one source table name for each kind of source table. selectRecordSetting fills every
	''' field with either the asp-prefixed name or the w-prefixed name, depending on selR.brainASP.
	''' </summary>
	Private Structure tableRecord
		Public medmTbl As String
		Public dctrTbl As String
		Public bedmTbl As String
		Public orgmTbl As String
		Public chamTbl As String
		Public chamEtcTbl As String
		Public chaoTbl As String
		Public iinfTbl As String
		Public iinfsTbl As String
		Public bhisTbl As String
		Public suorTbl As String
		Public mommTbl As String
		Public momnTbl As String
		Public danbTbl As String
		Public danjTbl As String
		Public daniTbl As String

		Public ijubTbl As String
		Public ichbTbl As String

		Public idamTbl As String
		Public idisTbl As String

		Public ojubTbl As String
		Public odisTbl As String
		Public odamTbl As String
		Public cbangTbl As String
		Public ochbTbl As String

		''' <summary>
		''' Sets every name to an empty string, so a record used before selectRecordSetting runs has
		''' empty table names.
		''' </summary>
		Public Sub Initialize()
			medmTbl = ""
			dctrTbl = ""
			bedmTbl = ""
			orgmTbl = ""
			chamTbl = ""
			chamEtcTbl = ""
			chaoTbl = ""
			iinfTbl = ""
			iinfsTbl = ""
			bhisTbl = ""
            suorTbl = ""
            mommTbl = ""
            momnTbl = ""
            danbTbl = ""
            danjTbl = ""
            daniTbl = ""
            ijubTbl = ""
            ichbTbl = ""
            idamTbl = ""
            idisTbl = ""
            ojubTbl = ""
            odisTbl = ""
            odamTbl = ""
            cbangTbl = ""
            ochbTbl = ""
        End Sub
	End Structure

    ''' <summary>
    ''' Reads the nursing records (irecord_gubun '1') for one patient, admission, part and day,
    ''' lowest count first. Each row goes to nsConvFromDr together with the patient details already
    ''' held in jrR. ibwonStartEMR calls this once per patient-day.
    ''' </summary>
    Private Sub nsConvOne(ByVal ocsCon As SqlConnection, ByVal bjR As frmOtherType4.brainJinryoRecord, ByVal jrR As clsCalculateStructure.jrRecord)
        Dim dt0 As DataTable
        Dim SQL As String

        SQL = " SELECT * FROM oirecord  "
        SQL = SQL & " WHERE irecord_gubun = '1' "
        SQL = SQL & " AND irecord_cham = '" & bjR.Cham & "' "
        SQL = SQL & " AND irecord_in_date = '" & bjR.Ibymd & "' "
        SQL = SQL & " AND irecord_tprt = '" & bjR.Part & "' "
        SQL = SQL & " AND irecord_date ='" & bjR.Yymmdd & "' "
        SQL = SQL & " ORDER BY irecord_cnt ASC "
        dt0 = MSSQL_SELECT(ocsCon, SQL, "")
        ' With no rows there is nothing to convert for that day, so the method returns before
        ' touching the target.
        If dt0.Rows.Count < 1 Then
            dt0 = Nothing
            Exit Sub
        End If
        For Each oRow As DataRow In dt0.Rows
            nsConvFromDr(oRow, jrR.Saup, jrR.Suname, jrR.Yuhyung, jrR.Jinchal)
        Next

        dt0 = Nothing
    End Sub

    ''' <summary>
    ''' Turns one obasec row into one vital-sign value on the vs row keyed by chart, date and time.
    ''' Rows with an empty result are skipped. Rows whose basec_base is not one of the ten listed
    ''' codes are also skipped.
    ''' </summary>
    Private Sub vsConvFromDr(ByVal dR As DataRow, ByVal Saup As String,
                             Optional ByVal Suname As String = "",
                             Optional ByVal Yuhyung As String = "",
                             Optional ByVal Jinchal As String = "",
                             Optional ByVal Ibymd As String = "")
        Dim vsR As modOtherStructure.vsRecord = New vsRecord

        Dim fChart As String = ""
        Dim fResult As String = ""
        Dim fBase As String = ""
        Dim SQL As String = ""
        
        fChart = Trim(dR.Item("basec_cham") & "")
        fResult = Trim(dR.Item("basec_result") & "")
        ' A blank result stops here, before any lookup, so no empty vs row is ever created.
        If Trim(fResult) = "" Then Exit Sub
        fBase = Trim(dR.Item("basec_base") & "")


        vsR.Initialize()
        vsR.Auto = 0
        vsR.Saup = Saup
        ' The source patient key goes through brainChartSeek, and its result keys both the
        ' existing-row lookup and the insert.
        vsR.Chart = brainChartSeek(fChart)
        vsR.Ibymd = Ibymd
        vsR.Ymd = Trim(dR.Item("basec_date") & "")
        vsR.Time = Trim(dR.Item("basec_time") & "")
        vsR.Nurse = Trim(dR.Item("basec_user") & "")

        ' Each base code fills one field. FBS and PP2 both land in Glucose, so when both exist for
        ' the same date and time, the row processed later wins.
        Select Case UCase(fBase)
            Case "BMI"
                vsR.Bmi = fResult
            Case "BP"
                vsR.Hulap2 = fResult
            Case "BPL"
                vsR.Hulap1 = fResult
            Case "FBS"
                vsR.Glucose = fResult
            Case "HT."
                vsR.Height = fResult
            Case "P"
                vsR.Maekbak = fResult
            Case "PP2"
                vsR.Glucose = fResult
            Case "R"
                vsR.Hohup = fResult
            Case "T"
                vsR.Cheon = fResult
            Case "WT."
                vsR.Weight = fResult
            Case Else
                Exit Sub
        End Select

        vsR.Username = Trim(dR.Item("basec_user") & "")

        ' Every converted vital is stored under shift "D".
        vsR.Shift = "D"

        ' When the caller passes no name, the name, type and visit code are looked up from it/ich
        ' for this chart, admission and day. Otherwise the caller's values are used as given.
        If Trim(Suname) = "" Then
            Call itDataSeek(vsR.Chart, vsR.Ibymd, vsR.Ymd, vsR.Suname, vsR.Yuhyung, vsR.Jinchal)
        Else
            vsR.Suname = Suname
            vsR.Yuhyung = Yuhyung
            vsR.Jinchal = Jinchal
        End If

        vsR.Auto = vsAutoSeek(vsR.Chart, vsR.Ymd, vsR.Time)

        ' A key above zero means a vs row already exists for this chart, date and time. Only the
        ' one column for this base code is then updated, so the vitals already on that row are
        ' kept.
        If vsR.Auto > 0 Then
            SQL = " UPDATE vs SET "
            ' This repeats the earlier Select Case. Unknown codes have already exited, so exactly
            ' one SET clause is added.
            Select Case UCase(fBase)
                Case "BMI"
                    SQL = SQL & " vs_bmi = '" & SqlStr(vsR.Bmi, 0) & "' "
                Case "BP"
                    SQL = SQL & " vs_hulap2 = '" & SqlStr(vsR.Hulap2, 0) & "' "
                Case "BPL"
                    SQL = SQL & " vs_hulap1 = '" & SqlStr(vsR.Hulap1, 0) & "' "
                Case "FBS"
                    SQL = SQL & " vs_glucose = '" & SqlStr(vsR.Glucose, 0) & "' "
                Case "HT."
                    SQL = SQL & " vs_height = '" & SqlStr(vsR.Height, 0) & "' "
                Case "P"
                    SQL = SQL & " vs_maekbak = '" & SqlStr(vsR.Maekbak, 0) & "' "
                Case "PP2"
                    SQL = SQL & " vs_glucose = '" & SqlStr(vsR.Glucose, 0) & "' "
                Case "R"
                    SQL = SQL & " vs_hohup = '" & SqlStr(vsR.Hohup, 0) & "' "
                Case "T"
                    SQL = SQL & " vs_cheon = '" & SqlStr(vsR.Cheon, 0) & "' "
                Case "WT."
                    SQL = SQL & " vs_weight = '" & SqlStr(vsR.Weight, 0) & "' "

            End Select
            SQL = SQL & " WHERE vs_chart = '" & SqlStr(vsR.Chart, 0) & "' "
            SQL = SQL & " AND vs_ymd = '" & SqlStr(vsR.Ymd, 0) & "' "
            SQL = SQL & " AND vs_time = '" & SqlStr(vsR.Time, 0) & "' "
            Call My_EXECUTE(myCon, SQL, WSREC.DBDir)
        Else
            ' With no existing row, a new row is inserted holding this single value plus the
            ' shared fields.
            Call vsTableInsert(vsR)
        End If

    End Sub

    ''' <summary>
    ''' Reads every obasec row for the patient-day, ordered by count and then base code, and
    ''' converts each one. The admission date and jrR's patient details are passed on, so
    ''' vsConvFromDr skips the it/ich lookup when jrR carries a name.
    ''' </summary>
    Private Sub vsConvOne(ByVal ocsCon As SqlConnection, ByVal bjR As frmOtherType4.brainJinryoRecord, ByVal jrR As clsCalculateStructure.jrRecord)
        Dim dt0 As DataTable
        Dim SQL As String

        SQL = " SELECT * FROM obasec  "
        SQL = SQL & " WHERE basec_cham = '" & bjR.Cham & "' "
        SQL = SQL & " AND basec_date = '" & bjR.Yymmdd & "' "
        SQL = SQL & " ORDER BY basec_cnt ASC, basec_base ASC "
        dt0 = MSSQL_SELECT(ocsCon, SQL, "")
        If dt0.Rows.Count < 1 Then
            dt0 = Nothing
            Exit Sub
        End If
        For Each oRow As DataRow In dt0.Rows
            vsConvFromDr(oRow, jrR.Saup, jrR.Suname, jrR.Yuhyung, jrR.Jinchal, bjR.Ibymd)
        Next


        dt0 = Nothing

    End Sub

    ''' <summary>
    ''' Finds the patient's name, insurance type and visit code for a chart and admission, taken
    ''' from the ich period that covers Ymd.
    ''' </summary>
    Private Sub itDataSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Ymd As String, ByRef Suname As String, ByRef Yuhyung As String, ByRef Jinchal As String)
        Dim dt0 As DataTable
        Dim SQL As String

        SQL = " SELECT * FROM it, ich "
        SQL = SQL & " WHERE it_auto = ch_itauto "
        SQL = SQL & " AND it_chart = '" & SqlStr(Chart, 0) & "' "
        SQL = SQL & " AND it_ibymd = '" & SqlStr(Ibymd, 0) & "' "
        SQL = SQL & " AND ch_startymd <= '" & SqlStr(Ymd, 0) & "' "
        ' A period covers Ymd when it starts on or before Ymd and either has no end date or ends
        ' on or after Ymd. The dates are yyyyMMdd strings, so text comparison follows date order.
        SQL = SQL & " AND ( ch_endymd = '' OR ( ch_endymd <> '' AND ch_endymd >= '" & SqlStr(Ymd, 0) & "' ) ) "
        SQL = SQL & " AND ch_jabo < '1' "
        ' Newest start first, so when periods overlap, Rows(0) is the one that began most
        ' recently.
        SQL = SQL & " ORDER BY ch_startymd DESC "
        dt0 = My_SELECT(myCon, SQL, WSREC.DBDir)
        ' When no period covers the day, all three outputs are cleared rather than left as the
        ' caller passed them.
        If dt0.Rows.Count < 1 Then
            Suname = ""
            Yuhyung = ""
            Jinchal = ""
        Else
            Suname = Trim(dt0.Rows(0).Item("it_suname") & "")
            Yuhyung = Trim(dt0.Rows(0).Item("ch_yuhyung") & "")
            Jinchal = Trim(dt0.Rows(0).Item("it_jinchal") & "")
        End If

        dt0 = Nothing
    End Sub

    ''' <summary>
    ''' Builds one progress-note record of Gubun "A" from jrR's visit fields and inserts it. The
    ''' record carries the given sequence number and time, plus either plain text or RTF. note_user
    ''' fills both Username and inUser. progDup is ByRef but is not changed here, because the caller
    ''' raises it.
    ''' </summary>
    Private Sub progConvFromDr(ByVal dR As DataRow, ByVal jrR As clsCalculateStructure.jrRecord, ByRef progDup As Integer, ByVal progTime As String, ByVal Progress As String, ByVal progressRTF As String)
        Dim ptR As modOtherStructure.progressNoteRecord = New modOtherStructure.progressNoteRecord

        ptR.Initialize()

        ptR.Auto = 0
        ptR.Gubun = "A"
        ptR.Saup = jrR.Saup
        ptR.Weibgu = jrR.Weibgu
        ptR.Chart = jrR.Chart
        ptR.Yuhyung = jrR.Yuhyung
        ptR.Jinchal = jrR.Jinchal
        ptR.Ymd = jrR.Ymd
        ptR.Dup = progDup
        ptR.Time = progTime
        ptR.Progess = SqlStr(Progress, 0)
        ptR.Rtf = SqlStr(progressRTF, 0)
        ptR.Username = SqlStr(Trim(dR.Item("note_user") & ""), 0)
        ptR.Etc1 = ""
        ptR.Etc2 = ""
        ptR.Etc3 = ""
        ptR.Etc4 = ""
        ptR.Etc5 = ""
        ptR.Dc = ""
        ptR.inDate = ""
        ptR.upDate = ""
        ptR.dcDate = ""
        ptR.inUser = SqlStr(Trim(dR.Item("note_user") & ""), 0)
        ptR.upUser = ""
        ptR.dcUser = ""
        ptR.inSign = ""
        ptR.upSign = ""
        ptR.dcSign = ""
        ptR.inCert = ""
        ptR.upCert = ""
        ptR.dcCert = ""
        ptR.Etc6 = ""
        ptR.Etc7 = ""
        ptR.Etc8 = ""
        ptR.Etc9 = ""
        ptR.Etc10 = ""
        Call progressNoteTableInsert(ptR)

    End Sub

    ''' <summary>
    ''' Converts one patient-day's onote rows into progress notes. A row with RTF content is saved
    ''' on its own as soon as it is read. Plain-text rows are joined per type-and-time group, and
    ''' each group is saved once.
    ''' </summary>
    Private Sub progConvOne(ByVal ocsCon As SqlConnection, ByVal bjR As frmOtherType4.brainJinryoRecord, ByVal jrR As clsCalculateStructure.jrRecord)
        Dim dt0 As DataTable
        Dim SQL As String

        Dim mDate As String = ""
        Dim mTime As String = ""
        Dim m1 As String = ""
        Dim m2 As String = ""
        Dim fCodeOld As String = ""

        Dim fRowCnt As Integer = 0
        Dim fCodeD As String = ""
        Dim fProgress As String = ""
        Dim fDup As Integer = 0
        Dim fRow As DataRow = Nothing

        SQL = " SELECT * FROM onote  "
        SQL = SQL & " WHERE note_cham = '" & bjR.Cham & "' "
        SQL = SQL & " AND note_tprt = '" & bjR.Part & "' "
        SQL = SQL & " AND note_in_date ='" & bjR.Ibymd & "' "
        SQL = SQL & " AND note_date ='" & bjR.Yymmdd & "' "
        ' This sort places rows of the same type and time next to each other, which the grouping
        ' in the loop depends on.
        SQL = SQL & " ORDER BY note_gubun ASC, note_time ASC, note_cnt ASC "
        dt0 = MSSQL_SELECT(ocsCon, SQL, "")
        If dt0.Rows.Count < 1 Then
            dt0 = Nothing
            Exit Sub
        End If

        fRowCnt = 0

        For Each oRow As DataRow In dt0.Rows
            Call Trim(oRow.Item("note_cham") & "")
            m1 = Trim(oRow.Item("note_gubun") & "")
            m2 = Trim(oRow.Item("note_time") & "")
            ' mDate holds the plain text from note_contents, and mTime holds the RTF from
            ' note_contentsrtf.
            mDate = RTrim(oRow.Item("note_contents") & "")
            mTime = RTrim(oRow.Item("note_contentsrtf") & "")
            Call Trim(oRow.Item("note_user") & "")

            ' An RTF row is saved with the current fDup, which is not raised for it. It therefore
            ' shares the sequence number of the last saved text group, or 0 when no group has been
            ' saved yet.
            If Trim(mTime) <> "" Then
                Call progConvFromDr(oRow, jrR, fDup, m2, "", mTime)
                GoTo skipProg1
            End If

            fRowCnt = fRowCnt + 1

            ' The group key joins type and time, so type "1" at time "0930" gives "10930".
            fCodeD = m1 & m2

            ' A new group (type and time) first saves the text gathered for the group before it,
            ' under that group's last row and time; this row then starts the new group.
            If Trim(fCodeOld) <> Trim(fCodeD) Then
                If Trim(fCodeOld) <> "" Then
                    If Trim(fProgress) <> "" Then
                        fDup = fDup + 1
                        Call progConvFromDr(fRow, jrR, fDup, Trim(fRow.Item("note_time") & ""), fProgress, "")
                    End If
                    fProgress = ""
                End If
                fCodeOld = fCodeD
            End If

            If Trim(fProgress) = "" Then
                ' The first six characters of each text row are dropped before joining. For
                ' example, a content of "123456Note" adds "Note".
                fProgress = Mid(mDate, 7)
            Else
                fProgress = fProgress & Mid(mDate, 7)
            End If
            ' fRow keeps the group's last text row. Its user and time are used when the group is
            ' saved.
            fRow = oRow
skipProg1:
        Next

        ' The last group's text notes are saved here, under their last row's time, also when an
        ' RTF row comes after them.
        If Trim(fProgress) <> "" Then
            fDup = fDup + 1
            Call progConvFromDr(fRow, jrR, fDup, Trim(fRow.Item("note_time") & ""), fProgress, "")
        End If

        dt0 = Nothing
    End Sub

    ''' <summary>
    ''' Runs the long-term DRG conversion month by month, from the end month back to the start
    ''' month. Each month calls ibwonStartEMR with ldrgConv set, so only its adrgConv step writes
    ''' data, and only when Weibgu is "0" or "1".
    ''' </summary>
    Private Sub cmdLDRG_Click(sender As Object, e As EventArgs) Handles cmdLDRG.Click
        Dim selY As String
        Dim selYY As Integer
        Dim selMM As Integer
        Dim selYMAX As Integer
        Dim selCNT2 As Integer

        Dim mR As monthSelectRecord = New monthSelectRecord
        Dim myC1 As SqlClient.SqlConnection = Nothing
        Dim myC2 As SqlClient.SqlConnection = Nothing

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        Call selectRecordSetting()

        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
            Exit Sub
        End If

        ' Symd and Eymd are yyyyMMdd strings, so comparing them as text matches date order.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
            Exit Sub
        End If

        ' myC1 (brWonmu) and myC2 (brocs) become the msCon and ocsCon arguments of ibwonStartEMR.
        ' If either connection fails, the handler returns without converting.
        If SQLConnection(myC1, selR.Server, "brWonmu", selR.ID, selR.Password) = False Then Exit Sub
        If SQLConnection(myC2, selR.Server, "brocs", selR.ID, selR.Password) = False Then Exit Sub


        ' 환자목록/수가종료코드
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)
        TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        TableExist(myCon, "", WSREC.DBDir, "seplist", True)


        Call buttonEnabled(False)

        ' This is the number of months spanned, counting both ends, and it is the progress
        ' denominator. For example, month 3 to month 5 of one year gives 2 + 1 = 3.
        selYMAX = CInt(DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1)

        selCNT2 = 0


        selY = Strings.Left(selR.Eymd, 6)
        ' selY is a six-digit yyyyMM string compared as text with the start month, so the loop
        ' runs from the end month backward down to the start month.
        Do While Trim(selY) >= Trim(Strings.Left(selR.Symd, 6))
            Application.DoEvents()
            selYY = Val(Strings.Left(selY, 4))
            selMM = Val(Mid(selY, 5, 2))

            ' 대상년월 설정.
            If monthSelectRecordSetting(mR, selY, selR.hanGubun) = True Then
                ' Only months accepted by monthSelectRecordSetting are counted, so the bar can
                ' stop below 100 when a month is rejected.
                selCNT2 = selCNT2 + 1
                If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                    motherForm.lblInfoMain.Text = Format(myVal(mR.Ym), "0000년 00월") & " 점검표 데이터변환..."
                    Call ibwonStartEMR(myC1, myC2, mR, False, True)
                End If
                mR = Nothing
            End If

            With motherForm.barMain
                ' With 2 of 3 months done, CLng(66.67) gives 67.
                .Value = CLng(selCNT2 / selYMAX * 100)
                .Text = .Value & " %"
            End With

            ' Month 1 wraps to month 12 of the year before, and Format rebuilds the zero-padded
            ' six-digit key.
            selMM = selMM - 1
            If selMM < 1 Then
                selYY = selYY - 1
                selMM = 12
            End If
            selY = Format(selYY, "0000") & Format(selMM, "00")

        Loop

        Call buttonEnabled(True)

        ' Both connections are closed here, after the loop finishes.
        myC2.Close()
        myC2 = Nothing
        myC1.Close()
        myC1 = Nothing

        MsgBox("점검표변환 작업이 완료되었습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")

    End Sub
End Class
