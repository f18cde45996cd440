' Converts the visits in msR's date range from a source SQL Server database into the target 진료내역
' tables, one visit at a time. jinryoConvStart reads each visit row and builds the visit header
' jrR through jrStructureSetting. It then writes the jn row and the jc notes, diagnoses through
' jsConv, treatment lines through jyConv and, for prescription slips, a kb row through kbConv.
' jyConv must run before kbConv, because it sets gyobuExist and kbChongto on the visit record it
' receives ByRef. Dup and jcDup carry one visit's sequence numbers across these calls, and
' progress is shown on motherForm's sub bar and label.
Option Strict Off
Option Explicit On

Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SqlClient


Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.CalcEngine


Imports DevComponents.DotNetBar

Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Per-run selection: the month, its first and last day, the target database name, and the
    ''' names of the source and target tables. Initialize sets every field to "".
    ''' </summary>
    Private Structure monthSelectRecord
        Dim Ym As String                        ' 조회 년/월
        Dim Fymd As String                      ' 조회 시작년월일
        Dim Lymd As String                      ' 조회 종료년월일

        ''' <summary>
        ''' Target tables under jinryoDbName that the helpers write jn, jc, js, jy and kb rows into.
        ''' </summary>
        Dim jrTable As String
        Dim jcTable As String
        Dim jnTable As String
        Dim jsTable As String
        Dim jyTable As String
        Dim kbTable As String
        Dim syTable As String
        Dim jinryoDbName As String              ' 진료내역 Db명
        Dim jinryoGu As String

        ''' <summary>
        ''' Source tables read on the SQL Server connection: visits, diagnoses and treatment lines.
        ''' </summary>
        Dim 진료기본테이블 As String
        Dim 진료상병테이블 As String
        Dim 진료치료테이블 As String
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

            진료기본테이블 = ""
            진료상병테이블 = ""
            진료치료테이블 = ""
        End Sub
    End Structure
    Partial Private Structure mu진료기본Record

        ''' <summary>
        ''' The fields from 일련번호 to 진료확인번호 mirror one row of the source visit table and are filled
        ''' trimmed.
        ''' </summary>
        Public 일련번호 As String
        Public 년 As String
        Public 월 As String
        Public 일 As String
        Public 챠트번호 As String
        Public 진료번호 As String
        Public 진료구분 As String
        Public 초재진구분 As String
        Public IO구분 As String
        Public 증상 As String
        Public 처방전교부번호 As String
        Public 처방전용법 As String
        Public 처방전조제참고 As String
        Public 처방전기간 As Integer
        Public 심사참고사항 As String
        Public 조제구분 As String
        Public 조제예외구분 As String
        Public 진료지원 As String
        Public 의사아이디 As String
        Public 진료과목 As String
        Public 진료시간 As String
        Public 접수자 As String
        Public 접수시간 As String
        Public 전달사항 As String
        Public 진료상태 As String
        Public 입원정보 As String
        Public 수정아이디 As String
        Public 수정일시 As String
        Public 본인부담코드 As String
        Public 선택기관본인부담코드 As String
        Public 진료확인번호 As String

        ''' <summary>
        ''' These are derived during conversion: Chart comes from muChartMake, Ymd is 년 &amp; 월
        ''' &amp; 일, and the admission dates, Startymd and bsCode are looked up only for inpatient
        ''' visits.
        ''' </summary>
        Public Chart As String
        Public Ymd As String
        Public FIbymd As String
        Public Ibymd As String
        Public Teymd As String
        Public Startymd As String
        Public Endymd As String
        Public Jabo As String
        Public bsCode As String

        ''' <summary>
        ''' Weibgu is "1" when IO구분 is "1" and "2" otherwise. bonGubun and admNumber are set only
        ''' for outpatient visits of Yuhyung 05. gyobuExist and kbChongto are set by jyConv and read
        ''' by jinryoConvStart and kbConv.
        ''' </summary>
        Public Weibgu As String
        Public bonGubun As String
        Public admNumber As String
        Public gyobuExist As Boolean
        Public kbChongto As Integer
    End Structure

    ''' <summary>
    ''' Returns False without writing anything when no visit falls in Fymd..Lymd, otherwise True
    ''' after every row is converted. The IO filter reads selR.Weibgu, while the Weibgu argument
    ''' only goes on to jrStructureSetting.
    ''' </summary>
    Private Function jinryoConvStart(msCon As SqlConnection, msR As monthSelectRecord, Weibgu As String, Optional oHanbang As Boolean = False) As Boolean

        Dim ssql As String
        Dim Temp As DataTable
        Dim uBoundary As Integer
        Dim Cnt As Integer

        Dim j진료기본R As Mu진료기본Record = New Mu진료기본Record
        Dim jrR As jrRecord = New jrRecord
        Dim jnR As jnRecord = New jnRecord

        Dim Dup As Integer
        Dim jcDup As Integer
        Dim oCv As Object


        Dup = 0

        '**![1단계]**(2010.06.23) 
        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        '1. 진료기본 읽어서(현상관리)
        ssql = " SELECT * FROM " & msR.진료기본테이블 & " "
        ' Dates are compared as concatenated strings, so the range test holds only for fixed-width
        ' parts, e.g. "2010" & "06" & "23" = "20100623".
        ssql = ssql & " WHERE 년+월+일 >= '" & Replace(msR.Fymd, "'", "''") & "' "
        ssql = ssql & " AND 년+월+일 <= '" & Replace(msR.Lymd, "'", "''") & "' "

        ' A selR.Weibgu of "0" keeps all visits, "1" keeps IO구분 '1', and any other value keeps
        ' IO구분 '0'.
        If Trim(selR.Weibgu) <> "0" Then
            ssql = ssql & " AND IO구분 = '" & If(selR.Weibgu = "1", "1", "0") & "' "
        End If

        ' Sorting by date, then chart, converts visits chronologically and keeps one patient's
        ' same-day visits together.
        ssql = ssql & " ORDER BY 년+월+일 ASC, 챠트번호 ASC, 진료구분 ASC, IO구분 ASC "
        Temp = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, ssql, "")

        ' With no visits the progress bar stays at 0 and the label stays empty.
        If Temp.Rows.Count < 1 Then
            Temp.Dispose()
            Temp = Nothing
            Return False
        End If


        oCv = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        uBoundary = Temp.Rows.Count
        Cnt = 0

        For Each oRow As DataRow In Temp.Rows
            ' DoEvents keeps the form repainting during the long loop.
            System.Windows.Forms.Application.DoEvents()
            Cnt = Cnt + 1

            '변수 초기화
            j진료기본R.Initialize()

            '변수 대입 - 2005.11.29
            j진료기본R.일련번호 = Trim(oRow!일련번호 & "")
            j진료기본R.년 = Trim(oRow!년 & "")
            j진료기본R.월 = Trim(oRow!월 & "")
            j진료기본R.일 = Trim(oRow!일 & "")
            j진료기본R.챠트번호 = Trim(oRow!챠트번호 & "")
            j진료기본R.진료번호 = Trim(oRow!진료번호 & "")
            j진료기본R.진료구분 = Trim(oRow!진료구분 & "")
            j진료기본R.초재진구분 = Trim(oRow!초재진구분 & "")
            j진료기본R.IO구분 = Trim(oRow!IO구분 & "")
            j진료기본R.증상 = Trim(oRow!증상 & "")
            j진료기본R.처방전교부번호 = Trim(oRow!처방전교부번호 & "")
            j진료기본R.처방전용법 = SqlStr(Trim(oRow!처방전용법 & ""), 0)
            j진료기본R.처방전조제참고 = SqlStr(Trim(oRow!처방전조제참고 & ""), 0)
            j진료기본R.처방전기간 = oRow!처방전기간
            j진료기본R.심사참고사항 = SqlStr(Trim(oRow!심사참고사항 & ""), 0)
            j진료기본R.조제구분 = Trim(oRow!조제구분 & "")
            j진료기본R.조제예외구분 = Trim(oRow!조제예외구분 & "")
            j진료기본R.진료지원 = Trim(oRow!진료지원 & "")
            j진료기본R.의사아이디 = Trim(oRow!의사아이디 & "")
            j진료기본R.진료과목 = Trim(oRow!진료과목 & "")
            j진료기본R.진료시간 = Trim(oRow!진료시간 & "")
            j진료기본R.접수자 = Trim(oRow!접수자 & "")
            j진료기본R.접수시간 = Trim(oRow!접수시간 & "")
            j진료기본R.전달사항 = Trim(oRow!전달사항 & "")
            j진료기본R.진료상태 = Trim(oRow!진료상태 & "")
            j진료기본R.입원정보 = Trim(oRow!입원정보 & "")
            j진료기본R.수정아이디 = Trim(oRow!수정아이디 & "")
            j진료기본R.수정일시 = Trim(oRow!수정일 & "")
            j진료기본R.본인부담코드 = Trim(oRow!본인부담코드 & "")
            j진료기본R.선택기관본인부담코드 = Trim(oRow!선택기관본인부담코드 & "")
            j진료기본R.진료확인번호 = Trim(oRow!진료확인번호 & "")

            ' IO구분 "1" becomes inpatient "1"; any other value, blank included, becomes outpatient
            ' "2".
            j진료기본R.Weibgu = If(j진료기본R.IO구분 = "1", "1", "2")
            j진료기본R.Ymd = j진료기본R.년 & j진료기본R.월 & j진료기본R.일
            j진료기본R.Chart = muChartMake(j진료기본R.챠트번호)
            ' Only inpatient visits need an admission date before the header is built.
            If Trim(j진료기본R.Weibgu) = "1" Then
                j진료기본R.Ibymd = ibymdSeekFromDate(j진료기본R.Chart, j진료기본R.Ymd, j진료기본R.FIbymd, 0, j진료기본R.Teymd)
            End If

            ' jrR must be complete here, because every js, jy, jc and kb row below copies its keys
            ' (Auto, Saup, Chart, Ymd and so on) from it.
            jrStructureSetting(jrR, msR, j진료기본R, oRow, Weibgu, oHanbang)


            If Trim(j진료기본R.Weibgu) = "1" Then
                ' Startymd and Endymd bound the inpatient diagnosis query in jsConv, and a visit
                ' dated Startymd is the only inpatient visit that runs jsConv.
                j진료기본R.Startymd = ichStartYmdSeek(jrR.Chart, j진료기본R.Ibymd, jrR.Yuhyung, jrR.Ymd, j진료기본R.Endymd, j진료기본R.Jabo, oHanbang)
                j진료기본R.bsCode = pelnodexModCommon.modCommon.bsCodeSeek(myCon, jrR.Chart, j진료기본R.Ibymd, jrR.Ymd)
            End If

            jnR = jnRecordSetting(jrR)
            jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)


            ' For outpatient type 05, 선택기관본인부담코드 wins when present, else 본인부담코드. admNumber drops
            ' the first two characters of 진료확인번호, e.g. "AB1234" gives "1234".
            If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                j진료기본R.bonGubun = If(j진료기본R.선택기관본인부담코드 <> "", j진료기본R.선택기관본인부담코드, j진료기본R.본인부담코드)
                j진료기본R.admNumber = Mid(j진료기본R.진료확인번호, 3)
            End If

            motherForm.lblinfosub.Text = IIf(oHanbang, "한방 : ", "양방 : ") & IIf(Trim(jrR.Weibgu) = "1", "입원", "외래") & "진료내역변환 => " & " 변환년월 : " & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."

            ' jcDup restarts for each visit and is passed on to jyConv, so all jc notes of one
            ' visit share a single sequence.
            jcDup = 0

            ' A 처방전조제참고 note is stored as kind "2", while the others below are kind "1" with codes
            ' MX999, MT018 and MT019.
            If Trim(j진료기본R.처방전조제참고) <> "" Then
                jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "2", "", "", j진료기본R.처방전조제참고, "", 0)
            End If

            If Trim(j진료기본R.심사참고사항) <> "" Then
                jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "1", "MX999", j진료기본R.심사참고사항, "", 0)
            End If

            If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                If Trim(j진료기본R.bonGubun) <> "" Then
                    ' Only the first four characters of bonGubun are stored under MT018.
                    jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "1", "MT018", Microsoft.VisualBasic.Left(j진료기본R.bonGubun, 4), "", 0)
                End If
                If Trim(j진료기본R.admNumber) <> "" Then
                    jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "1", "MT019", j진료기본R.admNumber, "", 0)
                End If
            End If


            ' Outpatients get their diagnoses on every visit, and inpatients only once, on the
            ' Startymd visit, where jsConv reads the whole stay's range.
            If Trim(jrR.Weibgu) = "2" Or (Trim(jrR.Weibgu) = "1" And Trim(jrR.Ymd) = Trim(j진료기본R.Startymd)) Then
                jsConv(msCon, msR, j진료기본R, jrR, oHanbang)
            End If

            ' Dup restarts at 0, so jyConv numbers each visit's jy rows from 1, and the discharge
            ' dispensing fee takes 1 when present.
            Dup = 0

            jyConv(msCon, msR, j진료기본R, jrR, Dup, jcDup, oHanbang)


            '처방전교부번호 처리 2007.03.29
            '공사료에서 벗어나서 수정 - 2007.05.17
            If oHanbang = False Then
                ' gyobuExist is set inside jyConv when an outpatient drug line is dispensed
                ' outside. Hanbang runs never write kb rows.
                If j진료기본R.gyobuExist = True Then
                    kbConv(msCon, msR, j진료기본R, jrR)
                End If
            End If


            '**![4단계]**(2010.06.23) 
            With motherForm.barSub
                ' For example, row 3 of 4 gives 75 %, and row 1 of 3 gives 33.
                .Value = CLng((Cnt / uBoundary) * 100)
                .Text = .Value & " %"
            End With
        Next
        Temp = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Searches jsRs linearly from index 1, since slot 0 is an unused placeholder, for an entry
    ''' with the same skCode &amp; SpecialCode, ignoring case. For example, "J00" with "" matches
    ''' "j00" with "". An array holding only slot 0 returns False.
    ''' </summary>
    Private Function jsExist(jsRs() As jsRecord, jsR As jsRecord) As Boolean
        Dim i As Integer
        Dim ChkData As String = ""
        Dim gyoData As String = ""



        jsExist = False

        gyoData = ""

        gyoData = jsR.skCode & jsR.SpecialCode

        For i = 1 To UBound(jsRs)

            ChkData = jsRs(i).skCode & jsRs(i).SpecialCode

            If UCase(gyoData) = UCase(ChkData) Then
                jsExist = True
                Exit Function
            End If

        Next
    End Function
    ''' <summary>
    ''' Reads one visit's diagnoses for its chart and 진료번호 and writes them to js numbered 1..n.
    ''' Inpatients take every diagnosis from Startymd to Endymd, with no upper bound when Endymd is
    ''' blank, and drop repeats. Outpatients take the visit date only and keep all rows. Returns
    ''' False when none are found.
    ''' </summary>
    Private Function jsConv(msCon As SqlConnection, msR As monthSelectRecord, 진료기본R As Mu진료기본Record, jrR As jrRecord, Optional oHanbang As Boolean = False) As Boolean
        Dim Temp As DataTable
        Dim ssql As String


        Dim jsR As jsRecord = New jsRecord
        Dim jsDup As Integer
        Dim jsRs() As jsRecord = Nothing

        jsDup = 0

        ssql = " SELECT * FROM " & msR.진료상병테이블 & " "
        If Trim(jrR.Weibgu) = "1" Then
            ssql = ssql & " WHERE 년+월+일 >= '" & Replace(진료기본R.Startymd, "'", "''") & "' "
            If Trim(진료기본R.Endymd) <> "" Then
                ssql = ssql & " AND 년+월+일 <= '" & Replace(진료기본R.Endymd, "'", "''") & "' "
            End If
        Else
            ssql = ssql & " WHERE 년+월+일 = '" & Replace(진료기본R.년 & 진료기본R.월 & 진료기본R.일, "'", "''") & "' "
        End If
        ssql = ssql & " AND 챠트번호 = '" & Replace(진료기본R.챠트번호, "'", "''") & "' "
        ssql = ssql & " AND 진료번호 = '" & Replace(진료기본R.진료번호, "'", "''") & "' "
        ' 주상병 DESC puts the main diagnosis first within each date, so it gets the lowest Dup.
        ssql = ssql & " ORDER BY 년+월+일 ASC, 주상병 DESC, 일련번호 ASC "
        Temp = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, ssql, "")


        If Temp.Rows.Count < 1 Then
            Temp = Nothing
            Return False
        End If


        ' Slot 0 is a placeholder, so entries are 1-based to match the Dup numbers given below.
        ReDim Preserve jsRs(0)
        For Each oRow As DataRow In Temp.Rows

            jsR.Initialize()

            jsR.jrAuto = jrR.Auto
            jsR.Saup = Trim(jrR.Saup)
            jsR.Weibgu = Trim(jrR.Weibgu)
            jsR.Chart = Trim(jrR.Chart)
            jsR.Yuhyung = Trim(jrR.Yuhyung)
            jsR.Jinchal = Trim(jrR.Jinchal)
            jsR.Dd = Trim(jrR.Dd)
            jsR.Ymd = Trim(jrR.Ymd)
            ' Dots are stripped from the code, e.g. "J00.1" becomes "J001".
            jsR.skCode = Replace(Trim((oRow!상병코드 & "")), ".", "")
            ' Symd takes the visit date, not the date of the diagnosis row.
            jsR.Symd = jsR.Ymd
            jsR.Kwamok = Trim(oRow!진료과목 & "")
            If Trim(jsR.Kwamok) = "" Then jsR.Kwamok = jrR.Kwamok
            jsR.Sanghae = ""
            jsR.SpecialCode = Trim((oRow!특정기호 & ""))
            jsR.Result = "1"
            jsR.Username = Trim(oRow!의사아이디 & "")
            jsR.Part = ""
            jsR.Js1 = ""
            jsR.Js2 = ""
            jsR.Js3 = ""
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11

            jsR.Etc1 = ""
            ' A 배제진단 flag of "1" is stored as Etc1 "3".
            If Trim(oRow!배제진단 & "") = "1" Then
                jsR.Etc1 = "3"
            End If

            jsR.Etc4 = SqlStr(Trim(oRow!상병명칭 & ""), 0)

            ' For inpatients the first occurrence is kept, which after the sort is the earliest
            ' date.
            If Trim(jrR.Weibgu) <> "1" OrElse jsExist(jsRs, jsR) = False Then
                jsDup = jsDup + 1
                ReDim Preserve jsRs(jsDup)
                jsRs(jsDup) = jsR
            End If
        Next
        Temp = Nothing

        jsDup = 0

        ' Dup is renumbered over the kept entries only, so numbers stay consecutive after repeats
        ' are dropped.
        For i As Integer = 1 To UBound(jsRs)
            jsDup = jsDup + 1
            jsRs(i).Dup = jsDup
            jsTableInsert(msR.jinryoDbName, msR.jsTable, jsRs(i))
        Next

        Return True

    End Function

    ''' <summary>
    ''' Writes one fixed discharge-drug dispensing fee line, code 00001000 with hCode 03 and mCode
    ''' 22, whose Chongto is jrR.teChongto. Dup is advanced ByRef, so the visit's treatment lines
    ''' continue after it, and rIlto takes the same number.
    ''' </summary>
    Private Sub tewonTalmeroInsert(ByVal msR As monthSelectRecord, jrR As jrRecord, ByRef Dup As Integer)
        Dim jyR As jyRecord = New jyRecord

        Dup = Dup + 1
        jyR.Initialize()

        jyR.Auto = 0
        jyR.jrAuto = jrR.Auto
        jyR.Saup = jrR.Saup
        jyR.Weibgu = jrR.Weibgu
        jyR.Chart = jrR.Chart
        jyR.Yuhyung = jrR.Yuhyung
        jyR.Jinchal = jrR.Jinchal
        jyR.Dd = Trim(jrR.Dd)
        jyR.Ymd = Trim(jrR.Ymd)

        jyR.Dup = Dup
        jyR.ysCode = "00001000"
        jyR.Myung = "퇴원약조제료"
        jyR.Wecode = "*"
        jyR.hCode = "03"
        jyR.mCode = "22"
        jyR.Ilto = 1
        jyR.Haesu = 1
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"
        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11
        jyR.rIlto = jyR.Dup
        jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        jyR = New jyRecord
    End Sub
    ''' <summary>
    ''' Writes one kb row for the visit, carrying the slip number, the prescription period and the
    ''' longest drug days that jyConv collected in kbChongto. Always returns True.
    ''' </summary>
    Private Function kbConv(msCon As SqlConnection, msR As monthSelectRecord, 진료기본R As Mu진료기본Record, jrR As jrRecord) As Boolean
        Dim kbR As kbRecord = New kbRecord


        kbR.Initialize()

        kbR.jrAuto = jrR.Auto
        kbR.Saup = jrR.Saup
        kbR.Weibgu = jrR.Weibgu
        kbR.Chart = jrR.Chart
        kbR.Yuhyung = jrR.Yuhyung
        kbR.Jinchal = jrR.Jinchal
        kbR.Dd = Trim(jrR.Dd)
        kbR.Ymd = Trim(jrR.Ymd)
        kbR.Gyobu = 진료기본R.처방전교부번호
        kbR.Gigan = 진료기본R.처방전기간
        kbR.Chongto = 진료기본R.kbChongto
        kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)


        Return True

    End Function

    ''' <summary>
    ''' Converts the treatment lines of one visit (msR.진료치료테이블, found by 챠트번호 and 진료번호, in
    ''' 일련번호 order) into jy rows of the month, after removing the rows an earlier run wrote for the
    ''' visit record. Dup and jcDup continue the visit's numbering; a line's 특정내역 goes to jc as JX999.
    ''' On an outpatient visit with a prescription slip (처방전교부번호 above 0), the drug lines (hCode 03
    ''' or 04) are dispensed outside: they carry the slip number, and 진료기본R.gyobuExist and kbChongto
    ''' (their longest days) are set for kbConv. Returns False when the visit has no lines.
    ''' </summary>
    Private Function jyConv(msCon As SqlConnection, msR As monthSelectRecord, ByRef 진료기본R As Mu진료기본Record, jrR As jrRecord,
                            ByRef Dup As Integer, ByRef jcDup As Integer, Optional oHanbang As Boolean = False) As Boolean
        Dim jyRs As New DataTable
        Dim ssql As String
        Dim jyR As jyRecord = New jyRecord
        Dim wysR As wysRecord
        Dim oCv As Object
        Dim sCode As String
        Dim onWe As Boolean

        ssql = " SELECT * FROM " & msR.진료치료테이블 & " "
        ssql = ssql & " WHERE 챠트번호 = @chart "
        ssql = ssql & " AND 진료번호 = @number "
        ssql = ssql & " ORDER BY 일련번호 ASC "
        ' The chart and visit numbers are sent as parameters rather than concatenated into the
        ' SQL.
        Using cmd As New SqlCommand(ssql, msCon)
            cmd.Parameters.AddWithValue("@chart", 진료기본R.챠트번호 & "")
            cmd.Parameters.AddWithValue("@number", 진료기본R.진료번호 & "")
            Call New SqlDataAdapter(cmd).Fill(jyRs)
        End Using

        ' The delete runs before the empty check, so a visit that now has no lines still loses its
        ' earlier jy rows and can still get the discharge fee line.
        jyDateDelete(msR.jinryoDbName, msR.jyTable, jrR)

        '퇴원약 조제료
        If Trim(jrR.Weibgu) = "1" And jrR.teChongto > 0 Then
            tewonTalmeroInsert(msR, jrR, Dup)
        End If

        If jyRs.Rows.Count < 1 Then
            jyRs = Nothing
            Return False
        End If

        oCv = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        For Each oRow As DataRow In jyRs.Rows
            sCode = RTrim(oRow!수가코드 & "")
            ' A blank fee code is skipped before Dup is advanced, so numbering has no gaps.
            If Trim(sCode) = "" Then Continue For

            jyR.Initialize()
            jyR.Auto = 0
            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Ymd = jrR.Ymd
            jyR.Dd = jrR.Dd

            ' The code as yakSugaConv stored it in ys; one not there yet is converted from tb_수가 first,
            ' as mcConvSub does.
            jyR.ysCode = muCodeMake(sCode)
            ' Hanbang fees are read with ysReadFromCodeH and get no conversion retry on a miss.
            If oHanbang = True Then
                wysR = oCv.ysReadFromCodeH(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
            Else
                wysR = oCv.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
                If Trim(wysR.hCode) = "" Then
                    yakSugaConvOne(msCon, sCode, "")
                    wysR = oCv.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
                End If
            End If
            jyR.hCode = Trim(wysR.hCode)
            jyR.mCode = Trim(wysR.mCode)

            ' 자동산정수가(진찰료 01, 입원료 02) are not converted.
            If selR.autoSugaNotInsert = True And (jyR.hCode = "01" Or jyR.hCode = "02") Then Continue For

            jyR.Myung = wysR.korMyung
            jyR.Gu = Trim(wysR.Gu)
            If jyR.Gu = "" Then jyR.Gu = "0"

            ' Blank, non-numeric or zero values count as 1.
            jyR.Ilto = 1
            If Val(oRow!수량 & "") > 0 Then jyR.Ilto = CDbl(oRow!수량)
            jyR.Haesu = 1
            If Val(oRow!Divide & "") > 0 Then jyR.Haesu = CDbl(oRow!Divide)
            jyR.Chongto = 1
            If Val(oRow!일수 & "") > 0 Then jyR.Chongto = CDbl(oRow!일수)
            ' Htoyak is the dose per administration, e.g. 수량 3 with Divide 2 gives 1.5.
            jyR.Htoyak = jyR.Ilto / jyR.Haesu
            jyR.Yongbup = Trim(oRow!복약법 & "")

            jyR.Danga = Val(oRow!단가 & "")
            jyR.Jumsu = jyR.Danga
            ' For example, 단가 100, 수량 2 and 일수 3 give Kumak 600, and Jumsu repeats the unit price.
            jyR.Kumak = jyR.Danga * jyR.Ilto * jyR.Chongto

            ' Lines given in the clinic take the fee's exception code, or "*"; drug lines dispensed
            ' outside keep "" (a 예외지역 dispenses them itself: "01").
            onWe = Trim(jrR.Weibgu) = "2" And Val(진료기본R.처방전교부번호) > 0 And (jyR.hCode = "03" Or jyR.hCode = "04")
            ' In a 예외지역 onWe is cleared, so the line gets no slip number and does not set
            ' gyobuExist.
            If onWe = True And selR.yeweRegion = True Then
                jyR.Wecode = "01"
                onWe = False
            ElseIf onWe = True Then
                jyR.Wecode = ""
                jyR.Gyobu = Val(진료기본R.처방전교부번호)
                진료기본R.gyobuExist = True
                ' kbChongto keeps the maximum over the visit's outside-dispensed lines, e.g. lines
                ' of 3 and 7 days give 7.
                If jyR.Chongto > 진료기본R.kbChongto Then 진료기본R.kbChongto = CInt(jyR.Chongto)
            ElseIf IsNumeric(Trim(wysR.Yewe)) = True Then
                jyR.Wecode = Trim(wysR.Yewe)
            Else
                jyR.Wecode = "*"
            End If

            ' 위탁검사: the lab as yakSugaConv stored it in dp (gubun 01).
            If jyR.hCode = "09" And Trim(wysR.Sutakgu) <> "" Then
                jyR.dpGubun = "01"
                jyR.dpCode = Trim(wysR.Sutakgu)
            End If

            jyR.Gumsaymd = jrR.Ymd
            jyR.gsChk = "0"
            jyR.Simya = "0"
            jyR.Giwang = "0"
            jyR.OrderDay = jrR.Ymd
            jyR.OrderChongto = jyR.Chongto
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11

            ' Dup is shared with tewonTalmeroInsert and also written to mIlto.
            Dup = Dup + 1
            jyR.Dup = Dup
            jyR.mIlto = Dup
            If oHanbang = True Then
                hjyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            Else
                jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            End If

            ' The JX999 note is linked to its line through the fee code and the line's Dup.
            If Trim(oRow!특정내역 & "") <> "" Then
                jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "1", "JX999", SqlStr(Trim(oRow!특정내역 & ""), 0), jyR.ysCode, jyR.Dup, oHanbang)
            End If
        Next
        jyRs = Nothing
        oCv = Nothing

        Return True

    End Function

End Class
