' Converts one admission row from an Oracle source into local it, ich and bsh records, splits
' stored it/ich pairs into one ich row per calendar month, and reads back the it/ich pair in force
' for a chart and date. itConvOne builds an itRecord from the DataRow and inserts it, and only
' then copies itR.Auto into the ich and bsh records, so the it insert has to come first.
' itConsultConv loads every it row joined to its ich row that starts on the admission date and
' passes each pair to chSeparation. itRead queries it and then ich using the chart and admission
' date it found, and turns rows into records through the clsCalculate object loaded by reflection.
Imports System.Data.OracleClient

Imports MySql.Data.MySqlClient
Imports cspModCommon.modCommon
Imports cspModComRecord.modCommonRecord
Imports cspCalculateStructure
Imports cspCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False only when the row has a blank chart number, before anything is inserted;
    ''' otherwise it inserts one it row, one or more ich rows and one bsh row, then returns True.
    ''' </summary>
    Private Function itConvOne(ByVal orCon As OracleConnection, ByVal dR As DataRow, Optional ByVal notMessage As Boolean = False,
                            Optional ByVal ofChart As String = "") As Boolean

        Dim orChart As String = ""
        Dim orEnterSeq As String = ""

        Dim orLastDept As String = ""

        Dim orFsFlag As String = ""
        Dim orDnhFlag As String = ""
        Dim orSection As String = ""


        Dim itR As clsCalculateStructure.itRecord = New clsCalculateStructure.itRecord
        Dim ichR As clsCalculateStructure.ichRecord = New clsCalculateStructure.ichRecord
        Dim bshR As clsCalculateStructure.bshRecord = New clsCalculateStructure.bshRecord

        itR.Initialize()
        ichR.Initialize()
        bshR.Initialize()

        orChart = Trim(dR("chartno") & "")
        orEnterSeq = Trim(dR("enterseq") & "")

        orLastDept = Trim(dR("lastdept") & "")
        ' When lastdept is blank, enterdept is used instead. This code becomes itR.Jinchal and is
        ' also the department left out of the adm210t query below.
        If Trim(orLastDept) = "" Then orLastDept = Trim(dR("enterdept") & "")


        orFsFlag = Trim(dR("fsflag") & "")
        orDnhFlag = Trim(dR("dnhflag") & "")
        orSection = Trim(dR("section") & "")

        If Trim(orChart) = "" Then
            itConvOne = False
            Exit Function
        End If

        itR.Chart = friposChartSeek(orChart)


        ' Source dates and times are stored without separators, so "yyyy-MM-dd" becomes "yyyyMMdd"
        ' and "HH:mm" becomes "HHmm".
        itR.Ibymd = Replace(Trim(dR("enterDate") & ""), "-", "")
        itR.IbTime = Replace(Trim(dR("entertime") & ""), ":", "")
        itR.Fymd = Replace(Trim(dR("firstdate") & ""), "-", "")
        ' Both values are eight-digit strings, so the string comparison orders them by date. A
        ' blank first date, or one later than the admission date, is replaced by the admission
        ' date.
        If Trim(itR.Fymd) = "" Or Trim(itR.Fymd) > Trim(itR.Ibymd) Then
            itR.Fymd = Trim(itR.Ibymd)
        End If


        itR.Jinchal = orLastDept
        itR.Saup = DoctorSaupSeek3(itR.Jinchal, itR.Ibymd)

        ' fsflag "20" gives Chojae 2, and any other value gives 1. A dnhflag of "1" raises these
        ' to 4 and 3.
        Select Case Trim(orFsFlag)
            Case "20"
                itR.Chojae = "2"
                If Trim(orDnhFlag) = "1" Then
                    itR.Chojae = "4"
                End If
            Case Else
                itR.Chojae = "1"
                If Trim(orDnhFlag) = "1" Then
                    itR.Chojae = "3"
                End If

        End Select

        itR.Teymd = Replace(Trim(dR("retiredate") & ""), "-", "")
        itR.TeTime = Replace(Trim(dR("retiretime") & ""), ":", "")

        ' Without a retire date the retire time is dropped, and Gubun is "0". With a retire date,
        ' Gubun is "2".
        If Trim(itR.Teymd) = "" Then itR.TeTime = ""

        If Trim(itR.Teymd) <> "" Then
            itR.Gubun = "2"
        Else
            itR.Gubun = "0"
        End If

        ' The ward value is not padded, the room is padded to four digits and the bed to two, all
        ' joined by "00". For example, ward 3, room 12 and bed 1 give "3" & "00" & "0012" & "01" =
        ' "300001201".
        itR.bsCode = Val(Trim(dR("wardcode") & "")) & "00" & Format(Val(Trim(dR("roomcode") & "")), "0000") & Format(Val(Trim(dR("bedcode") & "")), "00")

        ' The first character of enterpath goes to doLoad and the second to ibLoad.
        itR.doLoad = Microsoft.VisualBasic.Left(Trim(dR("enterpath") & ""), 1)
        itR.ibLoad = Mid(Trim(dR("enterpath") & ""), 2, 1)

        itR.Chamgo = SqlStr(Trim(dR("address2") & ""), 0)
        itR.Etc2 = 0

        If Trim(selR.hosGubun) = "2" Then
            itR.Etc2 = "1"
        End If


        itR.Username = ""
        itR.encType = WSREC.Setup237



        Dim vW As String = ""
        Dim wDt As DataTable

        Dim oYuhyung As String
        ' vW is passed to friposYuhyungSeek and later stored as ichR.Etc2, before the same
        ' variable is reused as a query string.
        oYuhyung = friposYuhyungSeek(orSection, vW, itR.Gongsang, itR.Gongje)

        ' Fills the name, jumin, birth day and sex before the insert, and the status label reads
        ' the name afterwards.
        Call injukRead(itR.Chart, itR.Suname, itR.Jumin, itR.birthDay, itR.Sex)

        Call itTableInsert(itR)

        If notMessage = False Then
            motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  입원일자:" & Format(Val(itR.Ibymd), "0000년 00월 00일")
        End If


        ichR.itAuto = itR.Auto
        ichR.Chart = itR.Chart
        ichR.Ibymd = itR.Ibymd
        ichR.Saup = itR.Saup
        ichR.Etc2 = vW

        ichR.Yuhyung = oYuhyung
        ichR.Startymd = itR.Ibymd
        ichR.Endymd = itR.Teymd

        ' When DoctorKwamokSeek finds nothing, the kwamok is taken from the doctor row with the
        ' latest doctor_ymd.
        ichR.Kwamok = DoctorKwamokSeek(itR.Jinchal, ichR.Startymd)
        If ichR.Kwamok = "" Then
            vW = " SELECT doctor_kwamok FROM doctor WHERE doctor_code = '" & Replace(itR.Jinchal, "'", "''") & "'" &
                 " ORDER BY doctor_ymd DESC"
            wDt = My_SELECT(myCon, vW)
            If wDt.Rows.Count > 0 Then
                ichR.Kwamok = wDt.Rows(0)("doctor_kwamok")
            End If
        End If

        ichR.Gubun = itR.Gubun
        ichR.TeTime = itR.TeTime

        ichR.Jabo = "0"

        ichR.Etc4 = 0

        ichR.Etc5 = 0

        ' itR.Etc2 is "1" only under the same hosGubun test, so Etc4 becomes 1 exactly when
        ' hosGubun is "2".
        If Trim(selR.hosGubun) = "2" AndAlso Trim(itR.Etc2) = "1" Then
            ichR.Etc4 = 1
        End If

        Call ichTableInsert(ichR)


        Dim orQ As String

        Dim orDt As DataTable

        ' Lists each other department with orders on the same chart and enterseq, one row per
        ' department because of the GROUP BY.
        orQ = " SELECT chartno, enterseq, deptcode, min(orderdate) FROM adm210t "
        orQ = orQ & " WHERE chartno = '" & Replace(orChart, "'", "''") & "' "
        orQ = orQ & " AND enterseq = '" & Replace(orEnterSeq, "'", "''") & "' "
        orQ = orQ & " AND deptcode <> '" & Replace(orLastDept, "'", "''") & "' "
        orQ = orQ & " GROUP BY chartno, enterseq, deptcode "


        orDt = or_Select(orCon, orQ)

        If orDt.Rows.Count > 0 Then
            ' ichR is reused here, so itAuto, Yuhyung, Etc2, Etc4 and TeTime carry over from the
            ' primary ich row. Each extra department gets Saup "02", Jabo "4" and the full stay
            ' dates.
            For Each rw As DataRow In orDt.Rows
                ichR.Saup = "02"
                ichR.Jabo = "4"
                ichR.Startymd = itR.Ibymd
                ichR.Endymd = itR.Teymd
                ichR.Kwamok = DoctorKwamokSeek(rw("deptcode"), ichR.Startymd)
                If ichR.Kwamok = "" Then
                    vW = " SELECT doctor_kwamok FROM doctor WHERE doctor_code = '" & Replace(Trim(rw("deptcode") & ""), "'", "''") & "'" &
                         " ORDER BY doctor_ymd DESC"
                    wDt = My_SELECT(myCon, vW)
                    If wDt.Rows.Count > 0 Then
                        ichR.Kwamok = wDt.Rows(0)("doctor_kwamok")
                    End If
                End If
                ichR.Gubun = itR.Gubun
                Call ichTableInsert(ichR)
            Next

        End If

        orDt = Nothing

        ' A single bsh row records the bed code and department at the admission date and time.
        bshR.itAuto = itR.Auto
        bshR.Chart = itR.Chart
        bshR.Ibymd = itR.Ibymd
        bshR.Ymd = itR.Ibymd
        bshR.bsCode = itR.bsCode
        bshR.Jinchal = itR.Jinchal
        bshR.Time = itR.IbTime

        Call bshTableInsert(bshR)


        itConvOne = True
    End Function
    ''' <summary>
    ''' Splits every stored stay into monthly ich rows and updates the progress bar and status label
    ''' as it goes.
    ''' </summary>
    Private Sub itConsultConv()


        Dim itDt As DataTable

        Dim iQ As String

        Dim oA As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")


        Dim itT, itA As Integer

        Dim vR As clsCalculateStructure.itRecord
        Dim vX As clsCalculateStructure.ichRecord

        Dim ipgnoEndymd As String

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ipgnoEndymd = Format(Now, "yyyyMMdd")
        ipgnoEndymd = Microsoft.VisualBasic.Left(ipgnoEndymd, 6) & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(ipgnoEndymd, 4)), Val(Mid(ipgnoEndymd, 5, 2)))

        ' The join keeps only ich rows whose start date equals the admission date. Decryptsql adds
        ' the decrypted jumin column as itjumin.
        iQ = " SELECT * , " & Decryptsql("it_jumin", "itjumin") & " FROM it, ich "
        iQ = iQ & " WHERE it_auto = ch_itauto "
        iQ = iQ & " AND it_ibymd = ch_startymd "
        iQ = iQ & " ORDER BY it_chart ASC, it_ibymd ASC "
        itDt = My_SELECT(myCon, iQ, WSREC.DBDir)

        ' When there are no rows, it returns without showing the completion message.
        If itDt.Rows.Count < 1 Then
            itDt = Nothing
            oA = Nothing
            Exit Sub
        End If
        itT = itDt.Rows.Count
        itA = 0

        For Each itRow As DataRow In itDt.Rows
            System.Windows.Forms.Application.DoEvents()
            itA = itA + 1

            ' oA is late-bound, so both records are read from the same joined row by name at run
            ' time.
            vR = oA.itReadFromRs(itRow)
            vX = oA.ichReadFromRs(itRow)

            motherForm.lblInfoSub.Text = "입퇴원 한방협진 분리 : 차트번호-" & vR.Chart & " 수진자명-" & vR.Suname & " 입원일자-" & Format(Val(vR.Ibymd), "0000년 00월 00일")

            chSeparation(vR, vX)

            With motherForm.barSub
                ' The progress is a rounded percentage; for example, row 3 of 8 gives 37.5, which
                ' CLng rounds to 38.
                .Value = CLng((itA / itT) * 100)
                .Text = .Value & " %"
            End With
        Next

        itDt = Nothing
        oA = Nothing

        MsgBox("입퇴원 협진분리 작업이 완료되었습니다.!!", vbInformation, "예 시 회 사 (주)")

    End Sub
    '' ich 협진 분리
    Private Sub chSeparation(ByVal itR As clsCalculateStructure.itRecord,
                             ByVal oichR As clsCalculateStructure.ichRecord)

        ' Inserts one ich row for each yyyyMM from the admission month through the retire month,
        ' or through the current month when no retire date is set.
        Dim ichR As clsCalculateStructure.ichRecord = New clsCalculateStructure.ichRecord
        Dim SYmd As String = itR.Ibymd
        Dim EYmd As String = itR.Teymd

        If Trim(EYmd) = "" Then EYmd = Format(Now, "yyyyMMdd")

        Dim ipgYm As String = Microsoft.VisualBasic.Left(SYmd, 6)
        Dim ipgnoSymd As String
        Dim ipgnoEymd As String
        Dim ipgnoGubun As String = ""


        ' ipgYm is always six digits, so the string comparison against the end month orders months
        ' correctly.
        Do Until Trim(ipgYm) > Microsoft.VisualBasic.Left(EYmd, 6)

            Dim ipgYear As Integer = Microsoft.VisualBasic.Left(ipgYm, 4)
            Dim ipgMonth As Integer = Mid(ipgYm, 5, 2)

            ' The first month starts on the admission date and later months start on day "01". The
            ' last month ends at Teymd with itR.Gubun, or with a blank end and Gubun "0" when not
            ' yet discharged. Every other month ends on the NalsuGaesan2 day with Gubun "1". For
            ' example, a stay from month 11 to month 2 of the next year yields four rows.
            If Trim(ipgYm) = Microsoft.VisualBasic.Left(SYmd, 6) Then
                ipgnoSymd = SYmd
                If Trim(ipgYm) = Microsoft.VisualBasic.Left(EYmd, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        ipgnoGubun = "0"
                        ipgnoEymd = ""
                    Else
                        ipgnoGubun = itR.Gubun
                        ipgnoEymd = itR.Teymd
                    End If
                Else
                    ipgnoEymd = ipgYm & NalsuGaesan2(ipgYear, ipgMonth)
                    ipgnoGubun = "1"
                End If
            Else
                If Trim(ipgYm) = Microsoft.VisualBasic.Left(EYmd, 6) Then
                    ipgnoSymd = ipgYm & "01"
                    If Trim(itR.Teymd) = "" Then
                        ipgnoGubun = "0"
                        ipgnoEymd = ""
                    Else
                        ipgnoGubun = itR.Gubun
                        ipgnoEymd = itR.Teymd
                    End If
                Else
                    ipgnoSymd = ipgYm & "01"
                    ipgnoEymd = ipgYm & NalsuGaesan2(ipgYear, ipgMonth)
                    ipgnoGubun = "1"
                End If
            End If

            ' The same record object is reused on each pass, so Initialize clears the previous
            ' month's values first.
            ichR.Initialize()

            ichR.itAuto = oichR.itAuto
            ichR.Chart = oichR.Chart
            ichR.Ibymd = oichR.Ibymd
            ichR.Saup = oichR.Saup

            ichR.Yuhyung = oichR.Yuhyung
            ichR.Etc2 = oichR.Etc2

            ichR.Startymd = ipgnoSymd
            ichR.Endymd = ipgnoEymd
            ichR.Kwamok = oichR.Kwamok

            ichR.Gubun = ipgnoGubun
            ichR.TeTime = ""
            ' The retire time is kept only on a row with Gubun "2", which can only be the final
            ' month of a discharged stay.
            If Trim(ichR.Gubun) = "2" Then ichR.TeTime = oichR.TeTime

            ichR.Jabo = oichR.Jabo
            ichR.Etc4 = oichR.Etc4
            ichR.Etc5 = oichR.Etc5

            ichR.inUser = oichR.inUser

            Call ichTableInsert(ichR)

            ' Rolls month 12 over to month 1 of the next year.
            ipgMonth = ipgMonth + 1
            If ipgMonth > 12 Then
                ipgYear = ipgYear + 1
                ipgMonth = 1
            End If
            ipgYm = Format(ipgYear, "0000") & Format(ipgMonth, "00")

        Loop


    End Sub
    ''' <summary>
    ''' With Ibymd it matches the stay by it_fymd. Otherwise it finds stays that cover Symd:
    ''' admitted on or before Symd and either not discharged or discharged on or after it. The
    ''' latest admission wins. It returns False when either query finds nothing, and itR may already
    ''' be filled when only the ich query fails.
    ''' </summary>
    Private Function itRead(ByVal Chart As String, ByVal Ibymd As String, ByVal Symd As String,
                            ByRef itR As clsCalculateStructure.itRecord,
                            ByRef ichR As clsCalculateStructure.ichRecord) As Boolean
        Dim itDt As DataTable

        Dim sQ As String

        Dim oA As Object = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        ' Both ByRef records are cleared first, so a False result leaves no values from an earlier
        ' call.
        itR.Initialize()
        ichR.Initialize()


        sQ = " SELECT *, " & Decryptsql("it_jumin", "itjumin") & " FROM it "
        sQ = sQ & " WHERE it_chart = '" & Replace(Chart, "'", "''") & "' "
        If Trim(Ibymd) <> "" Then
            sQ = sQ & " AND it_fymd = '" & Replace(Ibymd, "'", "''") & "' "
        Else
            sQ = sQ & " AND it_ibymd <= '" & Replace(Symd, "'", "''") & "' "
            sQ = sQ & " AND ( it_teymd = '' OR ( it_teymd <> '' AND it_teymd >= '" & Replace(Symd, "'", "''") & "' )) "
        End If
        sQ = sQ & " ORDER BY it_ibymd DESC "
        itDt = My_SELECT(myCon, sQ, WSREC.DBDir)
        If itDt.Rows.Count < 1 Then
            itDt = Nothing
            itRead = False
            oA = Nothing
            Exit Function
        End If

        itR = oA.itReadFromRs(itDt.Rows(0))

        itDt = Nothing

        sQ = " SELECT * FROM ich "
        sQ = sQ & " WHERE ch_chart = '" & Replace(itR.Chart, "'", "''") & "' "
        sQ = sQ & " AND ch_ibymd = '" & Replace(itR.Ibymd, "'", "''") & "' "
        ' The ch_kwamok filter and the ch_startymd bound are string comparisons. With descending
        ' order, the row picked is the latest ich row starting on or before Symd.
        sQ = sQ & " AND ch_kwamok < '80' "
        sQ = sQ & " AND ch_startymd <= '" & Replace(Symd, "'", "''") & "' "
        sQ = sQ & " ORDER BY ch_startymd DESC "
        itDt = My_SELECT(myCon, sQ, WSREC.DBDir)
        If itDt.Rows.Count < 1 Then
            itDt = Nothing
            itRead = False
            oA = Nothing
            Exit Function
        End If

        ichR = oA.ichReadFromRs(itDt.Rows(0))

        itDt = Nothing

        oA = Nothing

        itRead = True

    End Function

End Class
