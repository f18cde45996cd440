' Converts one admission record from the adm table into the hospital's inpatient tables. itConvOne
' builds an it row and inserts it, then adds one or more ich period rows, then one bsh row. When
' the stay spans several calendar months and hosGubun is "2", chSeparation writes one ich row per
' month. Some ich rows are also passed to ltcDRGConv. itConvFromJinryo loads an adm row by its 필드1
' key and runs itConvOne on it. uChartSeekFromJinryo finds the chart number in the yearly jsi
' table.
Imports System.Data.OleDb
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False, with nothing written, when no chart number can be found. notMessage
    ''' suppresses the status text on motherForm. A non-blank ouChart takes the place of the jsi
    ''' lookup.
    ''' </summary>
    Private Function itConvOne(ByVal dR As DataRow, Optional ByVal notMessage As Boolean = False, Optional ByVal ouChart As String = "") As Boolean
        Dim itR As itRecord = New itRecord
        Dim ichR As ichRecord = New ichRecord
        Dim bshR As bshRecord = New bshRecord

        itR.Initialize()
        ichR.Initialize()
        bshR.Initialize()

        Dim Jinchal As String
        Dim Chojae As String
        Dim vKwamok As String
        Dim Chart As String

        Dim iuSeq As Long = dR("필드1")
        Dim iuSaup As String = Trim(dR("필드6") & "")
        ' Chart is overwritten on the next lines, either by ouChart or by the jsi lookup keyed on
        ' 필드1 and the year of 필드6.
        Chart = Trim(dR("필드2") & "")
        If Trim(ouChart) <> "" Then
            Chart = ouChart
        Else
            Chart = uChartSeekFromJinryo(iuSeq, iuSaup)
        End If
        Jinchal = Trim(dR("필드18") & "")
        Chojae = Trim(dR("필드23") & "")
        vKwamok = Trim(dR("필드5") & "")
        Dim sRoom As String = Trim(dR("필드19") & "")

        If Trim(Chart) = "" Then
            Return False
        End If

        itR.Chart = otherChartSeek(Trim(Chart), 0, False)
        ' Pads the chart number to eight digits, for example "123" gives "00000123".
        itR.Chart = Format(Val(itR.Chart), "00000000")
        itR.Ibymd = Replace(Trim(dR("필드6") & ""), "-", "")
        ' Keeps HH:MM and drops the colon, so "09:30:00" becomes "0930".
        itR.IbTime = Replace(Microsoft.VisualBasic.Left(Trim(dR("필드7") & ""), 5), ":", "")
        itR.Saup = "01"
        itR.Fymd = itR.Ibymd
        itR.Jinchal = usrJinchalSeek(Jinchal, itR.Ibymd)
        itR.Chojae = Chojae
        itR.Teymd = Replace(Trim(dR("필드9") & ""), "-", "")
        itR.TeTime = Replace(Microsoft.VisualBasic.Left(Trim(dR("필드10") & ""), 5), ":", "")
        itR.Gubun = Trim(dR("필드16") & "")
        ' Gubun becomes "2" when 필드16 is "1" or a discharge date exists, otherwise "0".
        If Trim(itR.Gubun) = "1" Then
            itR.Gubun = "2"
        Else
            If Trim(itR.Teymd) <> "" Then
                itR.Gubun = "2"
            Else
                itR.Gubun = "0"
            End If
        End If
        itR.bsCode = ""
        itR.doLoad = 3
        itR.ibLoad = 2
        itR.Chamgo = iuSeq
        itR.Etc2 = 0
        If Trim(selR.hosGubun) = "2" Then '' 2020.01.21 추가
            itR.Etc2 = "1"
            If Trim(itR.Teymd) <> "" Then
                ' The dates are reformatted as yyyy-MM-dd for DateDiff, and the stay is counted
                ' inclusively. A discharge four days after admission gives 4 + 1 = 5 days, which
                ' is under 7, so Etc2 resets to 0.
                If DateDiff("d", Format(Val(itR.Ibymd), "0000-00-00"), Format(Val(itR.Teymd), "0000-00-00")) + 1 < 7 Then
                    itR.Etc2 = 0
                End If
            End If
        End If
        itR.Username = Jinchal
        itR.encType = WSREC.Setup237

        injukRead(itR.Chart, itR.Suname, itR.Jumin, itR.birthDay, itR.Sex)

        ' The ich and bsh rows below copy itR.Auto as their itAuto, and they read it only after
        ' this insert has run.
        itTableInsert(itR)

        If notMessage = False Then
            motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  입원일자:" & Format(Val(itR.Ibymd), "0000년 00월 00일")
        End If

        ' 적용기간 ichTable
        '1. 월단위 분할 : 입원 ~ 퇴원 >> 매월 1일 ~ 퇴원일 
        '2. 분할은 하지 않고 전체 입퇴원기간을 입원 C/S로 조회하게 할 수 있으나 보류
        '3. 급여/비급여(청구) 혼합처방 : 급여분만 추출하여 C/S가 입력되었으므로...
        '   >>  비급여 금액은 부담율을 100%로 C/S를 입력한다.:
        '   >>  입원기간 특정진료료세부적용(Stable), 급여 대비 비급여부담율(remedy_bubs)을 수동입력토록 한다.

        ichR.itAuto = itR.Auto
        ichR.Chart = itR.Chart
        ichR.Ibymd = itR.Ibymd
        ichR.Saup = itR.Saup
        ichR.Etc2 = ""
        ' ichR.Etc2 is passed to usrYuhyungSeek, together with the room from 필드19, and is set to
        ' blank just before the call.
        ichR.Yuhyung = usrYuhyungSeek(sRoom, ichR.Etc2, "", "", "", "", "", "")
        ichR.Startymd = itR.Ibymd
        ichR.Endymd = itR.Teymd
        ichR.Kwamok = vKwamok
        ichR.Gubun = itR.Gubun
        ichR.TeTime = itR.TeTime
        ichR.Etc4 = 0
        ichR.Etc5 = 0
        If Trim(selR.hosGubun) = "2" Then
            If Trim(itR.Etc2) = "1" Then ''2020.01.21 추가
                '' 입원확인서 발급을 위하여..
                ichR.Etc4 = 1 ''2020.01.21 추가 입원적용기간 단위로....
            End If
        End If

        ichR.inUser = Jinchal

        ' A single ich row is written when admission and discharge share the same yyyyMM, or when
        ' hosGubun is not "2". With hosGubun "2" and no discharge date, Left("",6) never matches,
        ' so the stay is split by month.
        If Microsoft.VisualBasic.Left(itR.Ibymd, 6) = Microsoft.VisualBasic.Left(itR.Teymd, 6) Or Trim(selR.hosGubun) <> "2" Then ''2020.01.21 변경
            '입원기간이 한달 이내인가 ?
            '입원적용기간 테이블에 입력
            ichTableInsert(ichR)
            If Trim(selR.hosGubun) = "2" And Trim(ichR.Etc4) = "1" Then ''2020.01.21 추가
                ltcDRGConv(itR, ichR, iuSeq, Chart)
            End If
        Else
            ' Splits the stay into monthly ich rows.
            chSeparation(itR, ichR, iuSeq, Chart, selR.hosGubun) ''2020.01.21 변경
        End If

        bshR.itAuto = itR.Auto
        bshR.Chart = itR.Chart
        bshR.Ibymd = itR.Ibymd
        bshR.Ymd = itR.Ibymd
        bshR.bsCode = itR.bsCode
        bshR.Jinchal = itR.Jinchal
        bshR.Time = itR.IbTime
        bshR.inUser = Jinchal
        ' One bsh row marks the admission date and time, with the empty bsCode taken from itR.
        bshTableInsert(bshR)

        Return True
    End Function
    ''' <summary>
    ''' Each row is built from oichR, and only the dates, Gubun and TeTime change per month. Every
    ''' segment is inserted and, under the same hosGubun and Etc4 test as itConvOne, passed to
    ''' ltcDRGConv.
    ''' </summary>
    Private Sub chSeparation(ByVal itR As itRecord, ByVal oichR As ichRecord, ByVal uSeq As Long, ByVal uChart As String, ByVal wLocal As String) ''2020.01.21 변경
        '' 월 단위 분리.
        Dim ichR As ichRecord = New ichRecord
        Dim ST1 As String
        Dim ST2 As String
        Dim ST3 As String
        Dim k As String
        Dim ibYM As String
        Dim teYM As String
        Dim rYear As Integer
        Dim rMon As Integer
        Dim rGB As String

        ibYM = itR.Ibymd
        teYM = itR.Teymd
        ' An open stay runs up to the current month, and its last segment keeps an empty end date
        ' and Gubun "0".
        If Trim(teYM) = "" Then
            teYM = Format(Now, "yyyyMMdd")
        End If

        k = Microsoft.VisualBasic.Left(ibYM, 6)
        ' Compares yyyyMM strings. This works because both sides are fixed-width digits.
        Do While Trim(k) <= Microsoft.VisualBasic.Left(teYM, 6)
            rYear = Microsoft.VisualBasic.Left(k, 4)
            rMon = Mid(k, 5, 2)

            ' The first month starts on the admission date. A month that is not the last closes at
            ' k followed by NalsuGaesan2's result and gets Gubun "1". The final month starts on
            ' day 01 and takes the real discharge date and Gubun.
            If Trim(k) = Microsoft.VisualBasic.Left(ibYM, 6) Then
                ST1 = ibYM
                If Trim(k) = Microsoft.VisualBasic.Left(teYM, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        rGB = "0"
                        ST2 = ""
                    Else
                        rGB = itR.Gubun
                        ST2 = itR.Teymd
                    End If
                Else
                    ST2 = k & NalsuGaesan2(rYear, rMon)
                    rGB = "1"
                End If
            Else
                If Trim(k) = Microsoft.VisualBasic.Left(teYM, 6) Then
                    ST1 = k & "01"
                    If Trim(itR.Teymd) = "" Then
                        rGB = "0"
                        ST2 = ""
                    Else
                        rGB = itR.Gubun
                        ST2 = itR.Teymd
                    End If
                Else
                    ST1 = k & "01"
                    ST2 = k & NalsuGaesan2(rYear, rMon)
                    rGB = "1"
                End If
            End If

            ichR.Initialize()
            ichR.itAuto = oichR.itAuto
            ichR.Chart = oichR.Chart
            ichR.Ibymd = oichR.Ibymd
            ichR.Saup = oichR.Saup
            ichR.Yuhyung = oichR.Yuhyung
            ichR.Etc2 = oichR.Etc2
            ichR.Startymd = ST1
            ichR.Endymd = ST2
            ichR.Kwamok = oichR.Kwamok
            ichR.Gubun = rGB
            ichR.TeTime = ""
            ' Only a segment with Gubun "2" carries the discharge time.
            If Trim(ichR.Gubun) = "2" Then
                ichR.TeTime = oichR.TeTime
            End If
            ichR.Etc4 = oichR.Etc4
            ichR.Etc5 = oichR.Etc5
            ichR.inUser = oichR.inUser
            ichTableInsert(ichR)
            If Trim(wLocal) = "2" And Trim(ichR.Etc4) = "1" Then ''2020.01.21 변경
                ltcDRGConv(itR, ichR, uSeq, uChart)
            End If

            ' Advances one month and rolls over into the next year, so month 12 becomes month 1 of
            ' rYear + 1.
            rMon = rMon + 1
            If rMon > 12 Then
                rYear = rYear + 1
                rMon = 1
            End If

            ST3 = Format(rYear, "0000") & Format(rMon, "00")
            k = ST3
        Loop
    End Sub

    ''' <summary>
    ''' The table name is "jsi" followed by the first four characters of inDate. The result is blank
    ''' when no row is found or when 필드3 evaluates above 999999, and a blank result makes itConvOne
    ''' stop.
    ''' </summary>
    Private Function uChartSeekFromJinryo(ByVal iNumber As Long, ByVal inDate As String) As String
        Dim qrySTR As String
        Dim testDT As DataTable
        Dim Table_Name As String = "jsi" & Microsoft.VisualBasic.Left(inDate, 4)
        qrySTR = " SELECT 필드3 FROM " & Table_Name & " "
        qrySTR += " WHERE 필드2 = " & iNumber & " "

        testDT = My_SELECT(myCon, qrySTR, "test")
        If testDT.Rows.Count < 1 Then
            uChartSeekFromJinryo = ""
        Else
            If Val(Trim(testDT.Rows(0)("필드3") & "")) > 999999 Then
                uChartSeekFromJinryo = ""
            Else
                uChartSeekFromJinryo = Trim(testDT.Rows(0)("필드3") & "")
            End If
        End If
        testDT = Nothing
    End Function

    ''' <summary>
    ''' Returns False when no adm row has this 필드1. Otherwise it converts the first row silently and
    ''' returns itConvOne's result.
    ''' </summary>
    Private Function itConvFromJinryo(ByVal iNumber As Long, ByVal ouChart As String) As Boolean
        Dim qrySTR As String
        Dim testDT As DataTable
        qrySTR = " SELECT * FROM adm "
        qrySTR += " WHERE 필드1 = " & iNumber & " "

        testDT = My_SELECT(myCon, qrySTR, "test")
        If testDT.Rows.Count < 1 Then
            testDT = Nothing
            Return False
        End If

        Dim bResult As Boolean = itConvOne(testDT.Rows(0), True, ouChart)

        testDT = Nothing
        Return bResult
    End Function
End Class
