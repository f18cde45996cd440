' Converts one month of outpatient visits from a source dataset into the program's own treatment
' tables. wereStart reads the visit rows for the month's date range over an already open
' connection and opens that month's chart and prescription databases under the data folder. For
' each visit it builds a jrRecord, inserts it, then derives and inserts a jnRecord and passes the
' same record to JsConv and JyConv for the detail rows. Progress is shown on motherForm
' throughout. A separate click handler puts a picked file path into txtExcel.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports pelnodexCalculateStructure
Imports pelnodexModCommon
Imports pelnodexModComRecord
Imports milaVia.modOtherDatabaseConnect
Imports System.IO.Path
Imports System.Math

Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Carries the period and the destination table and database names for one conversion month;
    ''' wereStart reads Ym, Fymd, Lymd, jinryoDbName, jrTable and jnTable and passes the whole
    ''' record on to JsConv and JyConv.
    ''' </summary>
    Private Structure monthSelectRecord
        Public Ym As String '변환년월
        Public Fymd As String '시작년월
        Public Lymd As String '종료년월
        Public jrTable As String '진료자료 테이블
        Public jcTable As String '상계자료 테이블
        Public jnTable As String '진료내역 테이블
        Public jsTable As String '조제내역 테이블
        Public jyTable As String '진료약품 테이블
        Public kbTable As String '상병자료 테이블

        Public jinryoDbName As String '진료자료 DB명

        Public syTable As String '수술자료 테이블
        Public jsiTable As String '주상병 테이블
        Public disiTable As String '주상병명 테이블
        Public triTable As String '치료재료 테이블
        Public jsoTable As String '부상병 테이블
        Public disoTable As String '부상병명 테이블
        Public troTable As String '부치료재료 테이블
        ''' <summary>
        ''' Blanks the period fields and every table name, but leaves jinryoDbName as it was.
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
            jsiTable = ""
            disiTable = ""
            triTable = ""
            jsoTable = ""
            disoTable = ""
            troTable = ""
        End Sub
    End Structure


    ''' <summary>
    ''' Returns False when the month has no visits or when any row throws; otherwise returns True
    ''' after every row has been converted.
    ''' </summary>
    Private Function wereStart(ByVal msR As monthSelectRecord, ByVal mbCon As OleDbConnection) As Boolean
        Dim chartCon As OleDbConnection = Nothing
        Dim mcon As OleDbConnection = Nothing
        Dim d_Folder As String = Trim(txtDataDir.Text)
        Dim sql As String
        Dim dt As DataTable = Nothing
        Dim query As String
        Dim jrR As New clsCalculateStructure.jrRecord
        Dim jnR As New clsCalculateStructure.jnRecord
        Dim kbR As New clsCalculateStructure.kbRecord
        Dim cnt2 As Integer
        Dim Yak As String
        Dim preChartYmd As String
        Dim ChartYmd As Boolean

        preChartYmd = ""
        Yak = ""
        ChartYmd = False


        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        query = " SELECT * FROM 진료색인 "
        ' Turns the yyyymmdd bounds into the source's dashed form, so Fymd "20240301" becomes
        ' '2024-03-01'.
        query = query & " WHERE 진료일자 >= '" & Format(Val(msR.Fymd), "0000-00-00") & "' "
        query = query & " AND 진료일자 <= '" & Format(Val(msR.Lymd), "0000-00-00") & "' "
        query = query & " AND 접수취소 = 0 "
        ' Sorting by chart and then date keeps each chart's visits on the same day next to each
        ' other, which the chart-and-date grouping further down relies on.
        query = query & " ORDER BY 챠트번호 ASC, 진료일자 ASC "

        dt = mbSelect(mbCon, query)
        ' Stops before either month database is opened, so nothing needs closing on this path.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            wereStart = False
            Exit Function
        End If

        ' The file name takes four characters of Ym from position 3, so Ym "202403" gives
        ' 챠트2403.mdb.
        sql = d_Folder & "\챠트자료\챠트" & Mid(msR.Ym, 3, 4) & ".mdb"
        mbLoad(chartCon, sql)

        sql = d_Folder & "\챠트자료\처방전" & Mid(msR.Ym, 3, 4) & ".mdb"
        mbLoad(mcon, sql)
        Try
            wereStart = True
            Dim cnt_Max As Integer = dt.Rows.Count
            Dim cnt_Current As Integer = 0
            Dim ymd As String
            Dim chart As String

            For Each row As DataRow In dt.Rows
                Application.DoEvents()
                cnt_Current += 1
                ymd = Replace(Trim(row("진료일자") & ""), "-", "")
                chart = Trim(row.Item("챠트번호") & "")


                With jrR
                    .Initialize()
                    .Auto = 0
                    .Saup = Trim(selR.Saup)
                    .Weibgu = "2"
                    .Chart = ByungComChartSeek(chart, "")
                    .Suname = Trim(row("수진자명") & "")
                    .Yuhyung = byungcomYuhyungSeek(Trim(row("조합구분") & ""), .Jongbl, "", "", "", "", "", "")
                    ' Only type "05" keeps the source's 보호구분 as Jongbl; every other type gets a
                    ' blank.
                    If .Yuhyung = "05" Then
                        .Jongbl = Trim(row("보호구분") & "")
                    Else
                        .Jongbl = ""
                    End If
                    .Ymd = ymd
                    .Dd = Mid(.Ymd, 7, 2)
                    .Jinchal = "01" '진찰료
                    .Kwamok = Format(Val(Trim(row("보조필드") & "")), "00")
                    .Chojae = ByungComChojae(Trim(row("챠트초재진") & ""))
                    ' Keeps hours and minutes without the colon, so "09:30:00" becomes "0930".
                    .Time = Replace(Strings.Left(Trim(row("진료시간") & ""), 5), ":", "")
                    .Gyobu = 0
                    .Jy = ""
                    ' A source value of "0" is stored as a blank; any other value is copied
                    ' unchanged.
                    .Yewe = IIf(Trim(row("원내환자구분") & "") = "0", "", Trim(row("원내환자구분") & ""))

                    .Gongje = 0
                    .Gongsang = 0

                    .Toyak = 0
                    .Chong = 0
                    .Bon = 0
                    .Chung = 0
                    .Bigub = 0
                    .Chongto = 0
                    .Gigan = 0
                    .ChkTime = 0
                    .Username = ""
                    .Etc9 = Trim(.Jinchal)
                    .teChongto = 0
                    .SaupKiho = GetStr(Trim(row.Item("조합기호") & ""), 0)
                    .Jungno = GetStr(Trim(row.Item("증번호") & ""), 0)
                    .Piboname = GetStr(Trim(row.Item("피보험자") & ""), 0)
                    docMeonheoSeek(.Jinchal, .Ymd, .Etc10, .Etc11)

                    ' When InjukSeek returns False, bhAddInsert runs and InjukSeek is called again
                    ' with the identity fields taken from the row.
                    If InjukSeek(.Chart, .Yuhyung, .Ymd, "", .Suname, .Jumin, "", "", "", "", "") = False Then
                        bhAddInsert(jrR)
                        InjukSeek(.Chart, .Yuhyung, .Ymd, .SaupKiho, .Suname, .Jumin, .Jungno, .Piboname, .Jongbl, "", "")
                    End If

                    Dim Sex As String = Trim(row.Item("성별") & "")
                    ' Any value other than "남", including a blank, is stored as "F".
                    If Sex = "남" Then
                        .Sex = "M"
                    Else
                        .Sex = "F"
                    End If
                    '생년월일 주민번호에서 추출 
                    .birthDay = birthDaySeek(.Jumin)
                    ' Only the first three characters of AgeCalculate's result are parsed as the
                    ' age.
                    .Age = Val(Strings.Left(AgeCalculate(.Ymd, .birthDay), 3))

                    .SisulKiho = ""
                    .sjHuhyu = 0
                    .sjGubun = 0
                    .Stat = 0
                    .Simsa = 0
                    .Gongdong = 0
                    .Caltext = ""
                    .Etc1 = "0"
                    .Etc2 = "0"
                    .birthDay = birthDaySeek(.Jumin)
                    .encType = WSREC.Setup237

                    ' Looks up the key before the insert; if that returns 0, it is looked up again
                    ' after the insert, so the later steps get a filled-in Auto.
                    .Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, .Saup, .Weibgu, .Chart, .Yuhyung, .Jinchal, .Ymd)
                    jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)
                    If .Auto = 0 Then
                        .Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, .Saup, .Weibgu, .Chart, .Yuhyung, .Jinchal, .Ymd)
                    End If
                End With


                motherForm.lblinfosub.Text = "외래진료내역변환 => (" & cnt_Current & "/" & cnt_Max & ")  변환년월:" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."


                jnR = jnRecordSetting(jrR)
                jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)

                JsConv(msR, chartCon, jrR, chart)

                ChartYmd = False
                ' Yak holds the previous row's chart-and-date key. When the key changes, ChartYmd
                ' is set to True and cnt2 goes back to 0, which marks the first visit of each
                ' group for JyConv.
                preChartYmd = jrR.Chart & jrR.Ymd
                If Trim(Yak) <> Trim(preChartYmd) Then
                    ChartYmd = True
                    cnt2 = 0
                    Yak = preChartYmd
                End If

                ' Rows flagged "1" are read first from the prescription database. Every row is
                ' then read from the chart database, and both calls share cnt2.
                If Trim(row("처방전발행") & "") = "1" Then
                    JyConv(msR, mcon, chart, True, jrR, kbR, cnt2, ChartYmd)
                End If
                JyConv(msR, chartCon, chart, False, jrR, kbR, cnt2, ChartYmd)
                kbR = Nothing
                jnR = Nothing
                jrR = Nothing

                With motherForm.barSub
                    ' The percentage is truncated from the running share, so row 3 of 12 shows 25
                    ' %.
                    .Value = CLng((cnt_Current / cnt_Max) * 100)
                    .Text = .Value & " %"
                End With

            Next

            dt = Nothing

        Catch ex As Exception
            ' The first exception skips all remaining rows and is only logged, so earlier inserts
            ' stay in place.
            wereStart = False
            ErrLog2(ex.Message, False)
        Finally
            ' Both month databases are closed on every path, whether or not a row failed.
            If chartCon IsNot Nothing Then chartCon.Close()
            If mcon IsNot Nothing Then mcon.Close()
        End Try
    End Function


    Private Sub cmdExcelDir_Click(sender As Object, e As EventArgs) Handles cmdExcelDir.Click
        Dim ofg As New OpenFileDialog()

        ' The dialog's result is not checked; whatever FileName holds after the dialog closes is
        ' written to txtExcel.
        ofg.ShowDialog()
        txtExcel.Text = ofg.FileName
        ofg = Nothing

    End Sub
End Class
