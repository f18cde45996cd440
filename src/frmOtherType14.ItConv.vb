' Converts admission records from the SQL Server table tb_입원정보 into the MySQL tables it, ich, bsh
' and bh, one source row at a time in 일련번호 order. itConv drives the loop and the progress bar.
' itConvOne builds the it record, makes sure a bh row exists through InjukSeek and bhInsert,
' writes the it row and then the ich rows, splitting the ich rows by month in chSeparation when
' the stay crosses a month boundary. Room history goes to bsh through itBscodeConv. Every
' statement is built by string concatenation, with values escaped by SqlQuoteMy for MySQL or
' SqlQuoteMs for SQL Server.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType14
	Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Escapes a value for a MySQL string literal by doubling backslashes and then single quotes,
    ''' so a\b'c becomes a\\b''c.
    ''' </summary>
    Private Shared Function SqlQuoteMy(value As String) As String
        Return Replace(Replace(value, "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Only doubles single quotes, because SQL Server literals do not treat backslash as an escape
    ''' character.
    ''' </summary>
    Private Shared Function SqlQuoteMs(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Finds the bh row for this chart and yuhyung dated on or before Chymd. If there is one, only
    ''' its saupkiho, acceptno and vouchno are updated. Otherwise the latest later-dated row is
    ''' moved back to Chymd, and if no row exists at all a new one is inserted. The dates compare as
    ''' yyyyMMdd strings.
    ''' </summary>
    Private Sub bhInsert(bhR As bhRecord)
        Dim sSql As String
        Dim ds As DataTable
        Dim sUp As String
        Dim dAuto As Double

        sSql = " SELECT * FROM bh "
        sSql = sSql & " WHERE bh_chart = '" & SqlQuoteMy(bhR.Chart) & "' "
        sSql = sSql & " AND bh_yuhyung = '" & SqlQuoteMy(bhR.Yuhyung) & "' "
        sSql = sSql & " AND bh_chymd <= '" & SqlQuoteMy(bhR.Chymd) & "' "
        sSql = sSql & " ORDER BY bh_chymd DESC "
        ds = My_SELECT(myCon, sSql, WSREC.DBDir)

        If ds.Rows.Count < 1 Then
            ds.Dispose()
            ds = Nothing

            sSql = " SELECT * FROM bh "
            sSql = sSql & " WHERE bh_chart = '" & SqlQuoteMy(bhR.Chart) & "' "
            sSql = sSql & " AND bh_yuhyung = '" & SqlQuoteMy(bhR.Yuhyung) & "' "
            sSql = sSql & " AND bh_chymd > '" & SqlQuoteMy(bhR.Chymd) & "' "
            sSql = sSql & " ORDER BY bh_chymd DESC "
            ds = My_SELECT(myCon, sSql, WSREC.DBDir)

            If ds.Rows.Count < 1 Then
                modOtherConversion.bhTableInsert(bhR)
            Else
                ' Because the rows are sorted DESC, this takes the latest of the later rows. With
                ' rows dated 20200501 and 20200901 and a Chymd of 20200315, the 20200901 row is
                ' the one moved to 20200315.
                dAuto = CDbl(ds.Rows(0).Item("bh_auto"))

                sUp = " UPDATE bh SET "
                sUp = sUp & " bh_chymd = '" & SqlQuoteMy(bhR.Chymd) & "', "
                sUp = sUp & " bh_saupkiho = '" & SqlQuoteMy(bhR.saupKiho) & "', "
                sUp = sUp & " bh_acceptno = '" & SqlQuoteMy(bhR.acceptNO) & "', "
                sUp = sUp & " bh_vouchno = '" & SqlQuoteMy(bhR.vouchNO) & "' "
                sUp = sUp & " WHERE bh_auto = " & CStr(dAuto) & " "
                My_EXECUTE(myCon, sUp, WSREC.DBDir)
            End If
        Else
            dAuto = CDbl(ds.Rows(0).Item("bh_auto"))

            sUp = " UPDATE bh SET "
            sUp = sUp & " bh_saupkiho = '" & SqlQuoteMy(bhR.saupKiho) & "', "
            sUp = sUp & " bh_acceptno = '" & SqlQuoteMy(bhR.acceptNO) & "', "
            sUp = sUp & " bh_vouchno = '" & SqlQuoteMy(bhR.vouchNO) & "' "
            sUp = sUp & " WHERE bh_auto = " & CStr(dAuto) & " "
            My_EXECUTE(myCon, sUp, WSREC.DBDir)
        End If

        ds.Dispose()
        ds = Nothing
    End Sub

    Private Sub itConv(msCon As SqlClient.SqlConnection)
        Dim ds As DataTable
        Dim sSql As String
        Dim muCount As Integer
        Dim iCount As Integer

        ' Resets the progress display before each run.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        sSql = " SELECT * FROM tb_입원정보 "
        sSql = sSql & " ORDER BY 일련번호 ASC "
        ds = MSSQL_SELECT(msCon, sSql, "")
        ' With no source rows the run stops here, after the TableExist calls, and nothing is
        ' inserted.
        If ds.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!", MsgBoxStyle.Information, "예 제 회 사 (주)")
            ds = Nothing
            Exit Sub
        End If

        muCount = ds.Rows.Count
        iCount = 0

        For Each row As DataRow In ds.Rows
            ' Lets the form repaint and handle input during a long conversion.
            Application.DoEvents()

            iCount = iCount + 1
            ' The Boolean result is not checked.
            itConvOne(msCon, row)

            With motherForm.barSub
                ' Gives the percent done. With 3 of 8 rows, 37.5 is rounded by CLng to 38, and the
                ' last row always gives 100.
                .Value = CLng(iCount / muCount * 100)
                .Text = .Value & " %"
            End With
        Next

        ds = Nothing

        MsgBox("입퇴원변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 제 회 사 (주)")
    End Sub


    Private Function itConvOne(msCon As SqlClient.SqlConnection, dR As DataRow) As Boolean
        Dim itR As New itRecord
        Dim ichR As ichRecord
        Dim bshR As New bshRecord

        Dim chart As String
        Dim jinryoGubun As String
        Dim muAuto As Double
        Dim bhR As New bhRecord
        Dim itJabo As String = "0"
        Dim ibSeq As Integer

        ' The trimmed source chart number is kept separately, because itBscodeConv looks up room
        ' history with the source value and not with the converted itR.Chart.
        chart = Trim(dR("챠트번호") & "")
        jinryoGubun = Trim(dR("진료구분") & "")
        ibSeq = dR("일련번호")

        Dim inStatus As String = Trim(dR("입원상태") & "")
        Dim Kwamok As String = Trim(dR("진료과목") & "")

        ' itJabo starts at "0" and is passed here, and later its value is copied into
        ' itR.Gongsang.
        bhR.Yuhyung = muYuhyungSeek(jinryoGubun, bhR.saupKiho, itJabo)

        itR.Initialize()

        itR.Chart = otherChartSeek(chart, muAuto, False)
        ' Strips separators so that "2020-03-15" becomes 20200315 and "09:30:00" becomes 0930.
        itR.Ibymd = Replace(Trim(dR("입원일") & ""), "-", "")
        itR.IbTime = Microsoft.VisualBasic.Left(Replace(Trim(dR("입원시간") & ""), ":", ""), 4)
        itR.Fymd = Trim(itR.Ibymd)
        itR.Saup = "01"
        itR.Jinchal = Trim(dR("진료지원") & "")
        itR.Chojae = muChojaeSeek(Trim(dR("초재진구분") & ""))

        itR.Teymd = Replace(Trim(dR("퇴원일") & ""), "-", "")
        itR.TeTime = Microsoft.VisualBasic.Left(Replace(Trim(dR("퇴원시간") & ""), ":", ""), 4)

        ' A discharge time without a discharge date is dropped, and an 입원상태 of "0" forces the stay
        ' to count as open whatever dates the source holds.
        If Trim(itR.Teymd) = "" Then itR.TeTime = ""
        If Trim(inStatus) = "0" Then
            itR.Teymd = ""
            itR.TeTime = ""
        End If

        itR.Gubun = "0"
        ' Gubun is "2" for a closed stay and "0" for an open one. A closed stay with no time gets
        ' 1200.
        If Trim(itR.Teymd) <> "" Then
            itR.Gubun = "2"
            If Trim(itR.TeTime) = "" Then itR.TeTime = "1200"
        End If

        itR.bsCode = otherBsCodeSeek(Trim(dR("병실명") & ""), Trim(dR("침대명") & ""))

        ' Only the first character of the route values is kept. Blank values default to "3" and
        ' "2".
        itR.doLoad = Microsoft.VisualBasic.Left(Trim(dR("도착경로") & ""), 1)
        If Trim(itR.doLoad) = "" Then itR.doLoad = "3"

        itR.ibLoad = Microsoft.VisualBasic.Left(Trim(dR("입원경로") & ""), 1)
        If Trim(itR.ibLoad) = "" Then itR.ibLoad = "2"
        ' Chamgo stores the admission reason, passed through SqlStr, with the guarantor postal
        ' code and address on the lines after it.
        itR.Chamgo = SqlStr(Trim(dR("입원사유") & ""), 0) _
                    & vbCrLf & Trim(dR("보증우편번호") & "") _
                    & vbCrLf & Trim(dR("보증주소1") & "") & " " & Trim(dR("보증주소2") & "")

        itR.sangGubun = "0"
        itR.teDaegi = "0"
        itR.Username = ""
        itR.Etc1 = ""
        itR.Etc2 = "0"
        itR.Etc3 = ""
        itR.Etc4 = "0"
        itR.Etc5 = ""
        itR.encType = UCase(WSREC.Setup237)

        itR.Gongsang = itJabo
        itR.GuardianName = Trim(dR("보증인") & "")
        itR.GuardianTel = Trim(dR("보증전화번호") & "") & " " & Trim(dR("보증이동전화") & "")

        bhR.wjAuto = muAuto
        bhR.Chart = itR.Chart
        bhR.Chymd = itR.Ibymd
        bhR.Piboname = itR.Suname
        bhR.Kwange = "1"

        ' When InjukSeek returns False, a bh row is written or adjusted first and InjukSeek is
        ' called again. The result of the second call is not checked.
        If InjukSeek(itR.Chart, bhR.Yuhyung, itR.Ibymd, "", itR.Suname, itR.Jumin, "", "", bhR.Jongbl, itR.Sex, itR.birthDay) = False Then
            Call bhInsert(bhR)

            Call InjukSeek(itR.Chart, bhR.Yuhyung, itR.Ibymd, "", itR.Suname, itR.Jumin, "", "", bhR.Jongbl, itR.Sex, itR.birthDay)
        End If

        Call itTableInsert(itR)
        ' If itTableInsert left Auto at zero, the key is looked up by chart and admission date so
        ' that ich and bsh rows can reference it.
        If itR.Auto = 0 Then itR.Auto = itAutoSeek(itR.Chart, itR.Ibymd)

        motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & itR.Chart & "  수진자명:" & itR.Suname & "  입원일자:" & Format(Val(itR.Ibymd), "0000년 00월 00일")

        ichR.Initialize()

        ichR.itAuto = itR.Auto
        ichR.Chart = Trim(itR.Chart)
        ichR.Ibymd = Trim(itR.Ibymd)
        ichR.Saup = Trim(itR.Saup)
        ichR.Etc2 = bhR.Jongbl
        ichR.Yuhyung = bhR.Yuhyung
        ichR.Jabo = "0"
        ichR.Kwamok = Kwamok

        ' With no source 진료과목, the department comes from the doctor in Jinchal as of the admission
        ' date.
        If Trim(ichR.Kwamok) = "" Then
            ichR.Kwamok = doctorKwamokSeek(itR.Jinchal, ichR.Ibymd)
        End If

        ichR.ToyakIlsu = 0
        ichR.simChk = "0"
        ichR.Etc1 = 0
        ichR.Sang = 0
        ichR.bonKumak = 0
        ichR.Etc3 = ""
        ichR.Etc4 = "0"
        ichR.Etc5 = "0"

        ichR.Startymd = Trim(itR.Ibymd)
        ichR.Endymd = Trim(itR.Teymd)
        ichR.TeTime = Trim(itR.TeTime)
        ichR.Gubun = itR.Gubun

        ' The whole-stay ich row is inserted before any per-month rows that chSeparation adds.
        Call ichTableInsert(ichR)

        ' Compares the yyyyMM parts, so 20200315 to 20200502 is split. An open stay has an empty
        ' Endymd, which never matches, so open stays always go through chSeparation.
        If Microsoft.VisualBasic.Left(ichR.Startymd, 6) <> Microsoft.VisualBasic.Left(ichR.Endymd, 6) Then
            Call chSeparation(itR, ichR)
        End If

        ' When the source has no room history for the stay, a single bsh row is written with the
        ' admission date, the time 1200 and the room from the admission row.
        If itBscodeConv(msCon, chart, ibSeq, itR) = False Then
            bshR.Initialize()
            bshR.itAuto = itR.Auto
            bshR.Chart = itR.Chart
            bshR.Ibymd = itR.Ibymd
            bshR.Ymd = itR.Ibymd
            bshR.Time = "1200"
            bshR.bsCode = itR.bsCode
            bshR.Jinchal = itR.Jinchal
            bshR.Sayu = ""

            Call bshTableInsert(bshR)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes one bsh row per room change for the source stay, oldest change first, and returns
    ''' False only when there is no history to write.
    ''' </summary>
    Private Function itBscodeConv(msCon As SqlClient.SqlConnection, muChart As String, 일련번호 As Integer, itR As itRecord) As Boolean
        Dim ds As DataTable
        Dim sSql As String
        Dim bshR As New bshRecord

        sSql = " SELECT * FROM tb_입원병실 "
        sSql = sSql & " WHERE 챠트번호 = '" & SqlQuoteMs(muChart) & "' "
        ' 일련번호 is an Integer, so it is concatenated without quotes.
        sSql = sSql & " AND 입원정보 = " & 일련번호 & " "
        sSql = sSql & " ORDER BY 변경일자 ASC "
        ds = MSSQL_SELECT(msCon, sSql, "")
        If ds.Rows.Count < 1 Then
            ds.Dispose()
            ds = Nothing
            Return False
        End If

        For Each row As DataRow In ds.Rows
            ' One record is reused across the loop, and Initialize clears it before each row.
            bshR.Initialize()

            bshR.itAuto = itR.Auto
            bshR.Chart = itR.Chart
            bshR.Ibymd = itR.Ibymd
            bshR.Ymd = Replace(Trim(row("변경일자") & ""), "-", "")
            bshR.Time = Microsoft.VisualBasic.Left(Replace(Trim(row("변경시간") & ""), ":", ""), 4)
            bshR.bsCode = otherBsCodeSeek(Trim(row("병실명") & ""), Trim(row("침대명") & ""))
            bshR.Jinchal = itR.Jinchal
            bshR.Sayu = ""

            Call bshTableInsert(bshR)
        Next

        ds.Dispose()
        ds = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Writes one ich row per calendar month from the start month to the end month, using today's
    ''' month for an open stay. The first month starts on the real start date and later months start
    ''' on day 01. Every month except the last ends on ichSymd plus the value NalsuGaesan2 returns
    ''' and gets Gubun "1". The last month takes Teymd and itR.Gubun, or an empty end date and "0"
    ''' for an open stay. For example, 20200315 to 20200502 gives March and April rows with Gubun
    ''' "1" and a May row from 20200501 to 20200502.
    ''' </summary>
    Private Sub chSeparation(itR As itRecord, oichR As ichRecord)
        Dim ichR As New ichRecord
        Dim ichFymd As String
        Dim ichEymd As String
        Dim ichSymd As String
        Dim nYear As Integer
        Dim nMonth As Integer
        Dim iltySymd As String
        Dim iltyEndymd As String
        Dim iltGubun As String

        ichFymd = oichR.Startymd
        ichEymd = oichR.Endymd

        If Trim(ichEymd) = "" Then
            ichEymd = Format(Now, "yyyyMMdd")
        End If

        ichSymd = Microsoft.VisualBasic.Left(ichFymd, 6)

        ' yyyyMM strings have a fixed width, so comparing them as strings orders them correctly.
        Do While Trim(ichSymd) <= Microsoft.VisualBasic.Left(ichEymd, 6)
            nYear = CInt(Microsoft.VisualBasic.Left(ichSymd, 4))
            nMonth = CInt(Mid(ichSymd, 5, 2))

            If Trim(ichSymd) = Microsoft.VisualBasic.Left(ichFymd, 6) Then
                iltySymd = ichFymd

                If Trim(ichSymd) = Microsoft.VisualBasic.Left(ichEymd, 6) Then
                    If Trim(itR.Teymd) = "" Then
                        iltyEndymd = ""
                        iltGubun = "0"
                    Else
                        iltyEndymd = itR.Teymd
                        iltGubun = itR.Gubun
                    End If
                Else
                    iltyEndymd = ichSymd & NalsuGaesan2(nYear, nMonth)
                    iltGubun = "1"
                End If
            Else
                If Trim(ichSymd) = Microsoft.VisualBasic.Left(ichEymd, 6) Then
                    iltySymd = ichSymd & "01"

                    If Trim(itR.Teymd) = "" Then
                        iltyEndymd = ""
                        iltGubun = "0"
                    Else
                        iltyEndymd = itR.Teymd
                        iltGubun = itR.Gubun
                    End If
                Else
                    iltySymd = ichSymd & "01"
                    iltyEndymd = ichSymd & NalsuGaesan2(nYear, nMonth)
                    iltGubun = "1"
                End If
            End If

            ichR.Initialize()
            ichR.itAuto = oichR.itAuto
            ichR.Chart = oichR.Chart
            ichR.Ibymd = oichR.Ibymd
            ichR.Saup = oichR.Saup
            ichR.Yuhyung = oichR.Yuhyung
            ichR.Etc2 = oichR.Etc2
            ichR.Startymd = iltySymd
            ichR.Endymd = iltyEndymd
            ichR.Kwamok = oichR.Kwamok
            ichR.Gubun = iltGubun
            ichR.TeTime = ""
            ' The discharge time is copied only to a month row that records the discharge.
            If Trim(ichR.Gubun) = "2" Then ichR.TeTime = oichR.TeTime
            ichR.Jabo = oichR.Jabo
            ichR.Etc4 = oichR.Etc4
            ichR.Etc5 = oichR.Etc5
            ichR.inUser = oichR.inUser

            Call ichTableInsert(ichR)

            nMonth = nMonth + 1

            ' December rolls over to January of the next year.
            If nMonth > 12 Then
                nYear = nYear + 1
                nMonth = 1
            End If

            ichSymd = Format(nYear, "0000") & Format(nMonth, "00")
        Loop
    End Sub


    ''' <summary>
    ''' Returns the ch_auto of the latest ich row for the chart, admission date, yuhyung and jabo
    ''' whose start date is strictly earlier than Startymd, or equal to it when onEqual is set. Rows
    ''' with ch_etc4 equal to "3" are ignored, and 0 is returned when nothing matches.
    ''' </summary>
    Private Function ichTermCheck(Chart As String, Ibymd As String, Yuhyung As String, Startymd As String, Jabo As String, _
                                  Optional onEqual As Boolean = False) As Double
        Dim sSql As String
        Dim ds As DataTable

        sSql = " SELECT * FROM ich "
        sSql = sSql & " WHERE ch_chart = '" & SqlQuoteMy(Chart) & "' "
        sSql = sSql & " AND ch_ibymd = '" & SqlQuoteMy(Ibymd) & "' "
        sSql = sSql & " AND ch_yuhyung = '" & SqlQuoteMy(Yuhyung) & "' "
        sSql = sSql & " AND ch_jabo = '" & SqlQuoteMy(Jabo) & "' "

        If onEqual Then
            sSql = sSql & " AND ch_startymd = '" & SqlQuoteMy(Startymd) & "' "
        Else
            sSql = sSql & " AND ch_startymd < '" & SqlQuoteMy(Startymd) & "' "
        End If

        sSql = sSql & " AND ch_etc4 <> '3' "
        sSql = sSql & " ORDER BY ch_startymd DESC "

        ds = My_SELECT(myCon, sSql, WSREC.DBDir)
        If ds.Rows.Count < 1 Then
            Return 0
        Else
            Return CDbl(ds.Rows(0).Item("ch_auto"))
        End If
    End Function
End Class
