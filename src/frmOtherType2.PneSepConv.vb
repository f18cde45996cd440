' Converts pneumonia and sepsis check rows from the Oracle table adm291t into local pnelist,
' seplist and ich records, one set per calendar month of each row's period. pneSepConv first makes
' sure both local tables exist, then reads every source row in data-flag, chart and start-date
' order. For each row it looks up the patient with friposChartSeek and itRead and fills a template
' record from the patient data. It then walks month by month from the start date to the end date,
' inserting one ich row and one copy of the template per month. YoyangkihoSeek separately returns
' the treatcode from the first row of bas000t, or a fixed fallback.
Imports System.Data.OracleClient

Imports MySql.Data.MySqlClient

Imports pelnodexCalculateStructure.clsCalculateStructure

Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Runs the whole conversion in a single pass and reports progress through motherForm's sub bar
    ''' and labels, so it assumes motherForm is already shown.
    ''' </summary>
    Private Sub pneSepConv(ByVal orCon As OracleConnection)
        Dim daCP As DataTable
        Dim orSel As String
        Dim cntCur As Integer
        Dim daCnt As Integer

        Dim itRec As New itRecord
        Dim ichRec1 As New ichRecord
        Dim ichRec2 As New ichRecord

        Dim pneREc1 As New pneRecord
        Dim sepRec1 As New sepRecord
        Dim pneREc As New pneRecord
        Dim sepRec As New sepRecord

        Dim rebuildYM As String
        Dim indoYear As Integer, indoMonth As Integer
        Dim curDate As String, stDate As String, enDate As String
        Dim readEnDate As String

        Dim p3val(6) As String
        Dim dcount As Integer

        Dim inUser As String, inDate As String

        Dim readDb As String
        Dim readJumin As String = ""

        Dim dataFlag As String

        ' Clears the progress display so leftovers from an earlier run are not shown.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Both target tables are checked against myCon before any row is read; the True flag is
        ' passed to the unshown TableExist.
        Call TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        Call TableExist(myCon, "", WSREC.DBDir, "seplist", True)

        ' The current date as yyyyMMdd supplies the end month for rows whose endDate is blank.
        rebuildYM = Format(Now, "yyyyMMdd")

        orSel = " SELECT * FROM adm291t "
        orSel += " ORDER BY dataflag ASC, chartno ASC, startdate ASC "

        ' The ORDER BY groups rows by flag, then chart, then start date, so inserts follow that
        ' order.
        daCP = or_Select(orCon, orSel)

        ' With no source rows the method stops after a message and inserts nothing.
        If daCP.Rows.Count < 1 Then
            MsgBox("변환할 폐렴.패혈증이 없습니다.!!", vbInformation + vbOKOnly, "샘 플 의 료 (주)")
            daCP = Nothing
            Exit Sub
        End If

        cntCur = daCP.Rows.Count
        daCnt = 0
        For Each MyRow As DataRow In daCP.Rows
            Application.DoEvents()
            daCnt = daCnt + 1

            readJumin = Trim(MyRow.Item("ChartNO") & "")
            curDate = Trim(MyRow.Item("startDate") & "")
            dataFlag = Trim(MyRow.Item("dataFlag") & "")
            readEnDate = Trim(MyRow.Item("endDate") & "")

            ' If the patient or the admission for this chart and start date cannot be read, the
            ' row jumps to skipPoint and nothing is inserted for it, but the progress bar still
            ' advances.
            readDb = friposChartSeek(readJumin)
            If itRead(readDb, "", curDate, itRec, ichRec1) = False Then
                GoTo skipPoint
            End If

            inUser = Trim(MyRow("inUser") & "")

            ' Each of the six check columns becomes 1 when it reads "Y" in any letter case and 0
            ' otherwise, including when it is blank; p3val(0) is never used.
            p3val(1) = Trim(MyRow("check1") & "")
            If UCase(p3val(1)) = "Y" Then
                p3val(1) = 1
            Else
                p3val(1) = 0
            End If

            p3val(2) = Trim(MyRow("check2") & "")
            If UCase(p3val(2)) = "Y" Then
                p3val(2) = 1
            Else
                p3val(2) = 0
            End If
            p3val(3) = Trim(MyRow("check3") & "")
            If UCase(p3val(3)) = "Y" Then
                p3val(3) = 1
            Else
                p3val(3) = 0
            End If
            p3val(4) = Trim(MyRow("check4") & "")
            If UCase(p3val(4)) = "Y" Then
                p3val(4) = 1
            Else
                p3val(4) = 0
            End If
            p3val(5) = Trim(MyRow("check5") & "")
            If UCase(p3val(5)) = "Y" Then
                p3val(5) = 1
            Else
                p3val(5) = 0
            End If
            p3val(6) = Trim(MyRow("check6") & "")
            If UCase(p3val(6)) = "Y" Then
                p3val(6) = 1
            Else
                p3val(6) = 0
            End If

            inDate = Format(Trim(MyRow("inDate") & ""), "yyyymmddhhmmss")

            ' Flag "1" fills the pne template; every other flag fills the sep template, but the
            ' month loop below inserts a sep record only for flag "2".
            readDb = Trim(dataFlag)
            Select Case readDb
                Case "1"
                    'pnelist
                    With pneREc1
                        .Initialize()
                        .Auto = 0
                        .Ymd = curDate '확인일자
                        .Chart = ichRec1.Chart '차트번호
                        '유형
                        .Yuhyung = ichRec1.Yuhyung
                        .Ibymd = ichRec1.Ibymd
                        .Startymd = ichRec1.Startymd
                        .Suname = itRec.Suname '수진자명
                        .Sex = itRec.Sex '성별
                        ' Age is taken as the first three characters of AgeCalculate's text at the
                        ' check date, converted with Val.
                        .Nai = Val(Microsoft.VisualBasic.Left(AgeCalculate(.Ymd, itRec.birthDay), 3))   '나이
                        .Jumin = itRec.Jumin '주민번호
                        .Byungsil = itRec.bsCode '병실
                        .Q1 = p3val(1)
                        .Q2 = p3val(2)
                        .Q3 = p3val(3)
                        .Q4 = p3val(4)
                        .Q5 = p3val(5)
                        .Q6 = p3val(6)
                        .Doctor = "0"
                        ' Doctor becomes "1" only when the trimmed inUser equals this exact text.
                        If Trim(inUser) = "의사" Then
                            .Doctor = "1"
                        End If
                        .Tester = inUser '저장자
                        .encType = WSREC.Setup237
                    End With
                Case Else
                    'seplist
                    With sepRec1
                        .Auto = 0
                        .Ymd = curDate '확인일자
                        .Chart = ichRec1.Chart '차트번호
                        '유형
                        .Yuhyung = ichRec1.Yuhyung
                        .Ibymd = ichRec1.Ibymd
                        .Startymd = ichRec1.Startymd
                        .Suname = itRec.Suname '수진자명
                        .Sex = itRec.Sex '성별
                        .Nai = Val(Microsoft.VisualBasic.Left(AgeCalculate(.Ymd, itRec.birthDay), 3))
                        .Jumin = itRec.Jumin '주민번호
                        .Byungsil = itRec.bsCode '병실
                        .Q1 = p3val(1)
                        .Q21 = p3val(2)
                        .Q22 = p3val(3)
                        .Q23 = p3val(4)
                        .Q24 = p3val(5)
                        .Doctor = "0"
                        If Trim(inUser) = "의사" Then
                            .Doctor = "1"
                        End If
                        .Tester = inUser '저장자
                        .encType = WSREC.Setup237
                    End With
            End Select


            motherForm.lblInfosub.Text = "폐렴,패혈증변환 : 차트번호-" & itRec.Chart & " 수진자명-" & itRec.Suname & " 입원일자-" & Format(Val(itRec.Ibymd), "0000년 00월 00일")

            stDate = curDate
            enDate = readEnDate

            ' An open-ended row runs to the current month, ending on the day NalsuGaesan2 returns
            ' for the current year and month.
            If Trim(enDate) = "" Then
                enDate = Microsoft.VisualBasic.Left(rebuildYM, 6) & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(rebuildYM, 4)), Val(Mid(rebuildYM, 5, 2)))
            End If

            Dim pSyear As Integer
            Dim pSmonth As Integer
            Dim pYM As String
            Dim pSdate As String
            Dim pEdate As String

            ' pYM is compared as text, which works because both sides are fixed six-digit yyyyMM
            ' values.
            pYM = Microsoft.VisualBasic.Left(stDate, 6)
            Do While Trim(pYM) <= Microsoft.VisualBasic.Left(enDate, 6)
                pSyear = Val(Microsoft.VisualBasic.Left(pYM, 4))
                pSmonth = Val(Mid(pYM, 5, 2))

                ' Only the first month keeps the real start date and only the last month keeps the
                ' real end date. For example, start 20230115 and end 20230310 give 202301 from
                ' 20230115, 202302 from 20230201, and 202303 from 20230301 to 20230310. The first
                ' two months end on NalsuGaesan2's day.
                If Trim(pYM) = Microsoft.VisualBasic.Left(stDate, 6) Then
                    pSdate = stDate
                    If Trim(pYM) = Microsoft.VisualBasic.Left(enDate, 6) Then
                        pEdate = enDate
                    Else
                        pEdate = Trim(pYM) & NalsuGaesan2(pSyear, pSmonth)
                    End If
                Else
                    If Trim(pYM) = Microsoft.VisualBasic.Left(enDate, 6) Then
                        pSdate = Trim(pYM) & "01"
                        pEdate = enDate
                    Else
                        pSdate = Trim(pYM) & "01"
                        pEdate = Trim(pYM) & NalsuGaesan2(pSyear, pSmonth)
                    End If
                End If


                ' ichRec2 is reinitialised each month so no values carry over from the previous
                ' month's row.
                With ichRec2
                    .Initialize()
                    .itAuto = itRec.Auto
                    .Chart = itRec.Chart
                    .Ibymd = itRec.Ibymd
                    .Saup = itRec.Saup
                    .Etc2 = ichRec1.Etc2
                    .Yuhyung = ichRec1.Yuhyung
                    .Startymd = pSdate
                    .Endymd = pEdate
                    .Kwamok = ichRec1.Kwamok
                    .Gubun = "1"
                    .TeTime = ""
                    .Jabo = "0"
                    .Etc4 = "3"
                    .Etc5 = 0
                    ' In the final month Etc5 becomes "1". If the source endDate was blank, that
                    ' month is instead left open: Gubun "0", empty Endymd and Etc5 "0".
                    If Trim(pYM) = Microsoft.VisualBasic.Left(enDate, 6) Then
                        .Etc5 = "1"
                        If Trim(readEnDate) = "" Then
                            .Gubun = "0"
                            .Endymd = ""
                            .TeTime = ""
                            .Etc5 = "0"
                        End If
                    End If
                    ' A month ending on the patient's Teymd is marked Gubun "2" with TeTime
                    ' copied. This overrides the open-end settings set above.
                    If Trim(itRec.Teymd) = Trim(pEdate) Then
                        .Gubun = "2"
                        .TeTime = itRec.TeTime
                    End If
                End With

                ' The ich row is inserted before the matching pne or sep row for the same month.
                Call ichTableInsert(ichRec2)


                ' The template is copied for each month, and only Auto and Startymd are changed
                ' before the insert.
                Select Case Trim(dataFlag)
                    Case "1"
                        pneREc = pneREc1
                        With pneREc
                            .Auto = 0
                            .Startymd = pSdate
                            Call pneTableInsert(pneREc)
                        End With
                    Case "2"
                        sepRec = sepRec1
                        With sepRec
                            .Auto = 0
                            .Startymd = pSdate
                            Call sepTableInsert(sepRec)
                        End With
                End Select

                '년월 더하기
                pSmonth = pSmonth + 1
                ' The month rolls over at December, for example 202312 becomes 202401, and the
                ' loop ends once pYM passes the end month.
                If pSmonth > 12 Then
                    pSyear = pSyear + 1
                    pSmonth = 1
                End If
                pYM = Format(pSyear, "0000") & Format(pSmonth, "00")
            Loop

' Both skipped and converted rows reach here, so the bar always counts every source row.
skipPoint:

            With motherForm.barSub
                ' Progress is the rounded share of rows handled so far, for example 3 of 12 rows
                ' gives 25.
                .Value = CLng(daCnt / cntCur * 100)
                'PercentViewer
                .Text = .Value & " %"
            End With

        Next

        daCP = Nothing

        MsgBox("폐렴,페혈증 변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "샘 플 의 료 (주)")
    End Sub
    ''' <summary>
    ''' Reads bas000t and returns the trimmed treatcode of its first row. It returns "99999999" when
    ''' the table has no rows.
    ''' </summary>
    Private Function YoyangkihoSeek(ByVal orCon As OracleConnection) As String
        Dim daDr As DataTable
        Dim orSel As String

        orSel = " SELECT * FROM bas000t "
        daDr = or_Select(orCon, orSel)

        If daDr.Rows.Count < 1 Then
            YoyangkihoSeek = "99999999"
        Else
            YoyangkihoSeek = Trim(daDr.Rows(0).Item("treatcode") & "")
        End If
        daDr = Nothing
    End Function
End Class
