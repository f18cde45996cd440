' Converts one month of visit rows read from SQL Server (tb_진료기본 and its order tables) into the
' program's jr, jn, jc and jy tables on the MySQL side. jinryoConvStart reads the rows in chart,
' date and room order and fills one reused jrRecord per row through jrStructureSetting, which also
' inserts the jr row and leaves its key in jrR.Auto. It then writes jn/jc rows once per
' chart+date+room, runs the per-day converters once per chart+date, and writes jy order lines for
' every row. jcConv and jyConv copy jrR.Auto into jrAuto, so jrStructureSetting must run first for
' each row. The class-level selR settings, the myCon connection and WSREC are read throughout.
Imports System.Data.SqlClient
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Fills jrR from the visit row and the selection, inserts it into msR.jrTable and leaves its
    ''' key in jrR.Auto. It always returns True, and the caller ignores the result.
    ''' </summary>
    Private Function jrStructureSetting(ByRef jrR As jrRecord, ByVal msR As monthSelectRecord, ByVal njR As neoJinryoRecord, ByVal drR As DataRow, ByVal Weibgu As String, Optional ByVal oHanbang As Boolean = False) As Boolean


        ' The caller passes the same jrRecord for every row, so it is cleared before each fill.
        jrR.Initialize()

        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Weibgu = Trim(Weibgu)
        jrR.Chart = njR.Chart
        jrR.Gongsang = "0"
        ' 진료일자 arrives with dashes in year-month-day form; removing them gives eight digits, and
        ' Mid(...,7,2) takes the last two as the day.
        jrR.Ymd = Replace(njR.진료일자, "-", "")
        jrR.Dd = Mid(jrR.Ymd, 7, 2)

        ' 한방 admissions take the doctor that jinchalCodeSeekH finds for the business and date; all
        ' other rows map the source 진료실코드.
        If Trim(jrR.Weibgu) = "1" And oHanbang = True Then
            jrR.Jinchal = jinchalCodeSeekH(selR.Saup, jrR.Ymd)
        Else
            jrR.Jinchal = neoJinchalSeek(njR.진료실코드, "", "")
        End If

        '초재진구분(1,6,8 ==> 1, 2 ==>2, 9 = 4 ) 
        If Weibgu = "2" Then      '외래
            ' Only 외래 rows derive 초재진 from the source flags; 입원 rows are fixed at "1".
            jrR.Chojae = neoChojaeSeek(njR.초재진구분, njR.야간공휴구분)
        Else
            jrR.Chojae = "1"
        End If

        jrR.Kwamok = modCommon.doctorKwamokSeek(jrR.Jinchal, jrR.Ymd)   '과목은 변환단계에서는 의사기준으로
        ' 입원 rows get the fixed time "1200". 외래 rows keep the first four digits of 진료시간 with
        ' colons removed, so "09:30:15" becomes "093015" and then "0930".
        jrR.Time = IIf(Weibgu = "1", "1200", Microsoft.VisualBasic.Left(Replace(njR.진료시간, ":", ""), 4))
        jrR.Gyobu = 0
        jrR.Jy = ""
        jrR.Gongje = "0"
        jrR.Toyak = 0
        jrR.Chong = 0
        jrR.Chung = 0
        jrR.Bon = 0
        jrR.Bigub = 0
        jrR.Chongto = 0
        jrR.Gigan = 0
        jrR.ChkTime = CStr(0)
        jrR.Username = ""
        jrR.Etc9 = jrR.Jinchal
        jrR.teChongto = 0

        '원내투약일의 내복약 처방일수는 총투약일수-1
        If njR.원내투약일수경구 > 1 Then
            ' For example, 원내투약일수경구 5 gives teChongto 4, while 1 or 0 leaves it at 0. jyConv
            ' inserts the 퇴원약 조제료 only when this value is above 0.
            jrR.teChongto = njR.원내투약일수경구 - 1
        End If

        jrR.SaupKiho = ""
        jrR.Jungno = ""
        jrR.Piboname = ""

        ' 외래 rows take the numeric value of 예외구분코드; Val turns empty or non-numeric text into 0.
        jrR.Yewe = IIf(Weibgu = "1", "*", Val(njR.예외구분코드))

        jrR.Yuhyung = neoYuhyungSeek(njR.보험구분, jrR.SaupKiho)

        jrR.SisulKiho = ""
        jrR.sjGubun = "0"

        jrR.Stat = "0"  '최총단계에 처방을 일치시킨후 변경
        jrR.Simsa = "0"  '최총단계에 처방을 일치시킨후 변경

        jrR.Gongdong = "0"
        jrR.Caltext = ""
        jrR.sjHuhyu = ""

        'BH상의 정보를 INS로부터
        InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.Jungno, jrR.Piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)

        'JC상의 정보에서 주치의면허정보를 가져온다.
        docMeonheoSeek(jrR.Jinchal, jrR.Ymd, jrR.Etc10, jrR.Etc11)

        ' Relies on birthDay, which InjukSeek has just filled. Val reads only the leading digits
        ' of the first three characters of the AgeCalculate result.
        jrR.Age = CInt(Val(Microsoft.VisualBasic.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3)))
        jrR.encType = WSREC.Setup237

        ' The key is looked up before the insert and, if still 0, again after it. A found key is
        ' then copied into the jc and jy rows of this visit.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)

        jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)

        If jrR.Auto = 0 Then
            jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Escapes a value for use inside a quoted MySQL literal; Nothing becomes an empty string
    ''' first.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return MySqlHelper.EscapeString(If(value, ""))
    End Function

    ''' <summary>
    ''' Deletes the jy rows of one jr key, chart and date. Any error is caught and ignored, so the
    ''' caller sees no failure.
    ''' </summary>
    Private Sub jyDateDelete(jinryoDbName As String, jyTable As String, jrR As clsCalculateStructure.jrRecord)
        Try
            Dim jyArgu As String = " DELETE FROM " & jyTable & " "
            ' Auto is written as an unquoted number, while chart and date are quoted and escaped.
            jyArgu = jyArgu & " WHERE jy_jrauto = " & CDbl(jrR.Auto) & " "
            jyArgu = jyArgu & " AND jy_chart = '" & SqlText(jrR.Chart) & "' "
            jyArgu = jyArgu & " AND jy_ymd = '" & SqlText(jrR.Ymd) & "' "

            My_EXECUTE(myCon, jyArgu, jinryoDbName)

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Returns bh_sagoymd from the newest bh row for this chart and 유형 whose bh_chymd is on or
    ''' before njR.Startymd. It returns "" with errmessage set when no row exists or the value is
    ''' not a date.
    ''' </summary>
    Private Function SagoymdSeek(ByRef errmessage As String, ByVal njR As neoJinryoRecord, ByVal jrR As clsCalculateStructure.jrRecord) As String
        Dim sgArgu As String = " SELECT * FROM bh "
        sgArgu = sgArgu & " WHERE bh_chart = '" & SqlText(jrR.Chart) & "' "
        sgArgu = sgArgu & " AND bh_yuhyung = '" & SqlText(jrR.Yuhyung) & "' "
        sgArgu = sgArgu & " AND bh_chymd <= '" & SqlText(njR.Startymd) & "' "
        sgArgu = sgArgu & " ORDER BY bh_chymd DESC "

        Dim sgRs As DataTable = My_SELECT(myCon, sgArgu, WSREC.DBDir)
        Dim retVal As String
        If sgRs.Rows.Count < 1 Then
            errmessage = "산재로 등록된 인적내역이 없습니다.!!"
            retVal = ""
        Else
            retVal = Trim(sgRs.Rows(0)!bh_sagoymd & "")

            ' Val and the "0000-00-00" format turn eight digits into a dashed date for IsDate.
            ' Empty or non-numeric text becomes 0, gives "0000-00-00" and is rejected.
            If IsDate(Format(Val(retVal), "0000-00-00")) = False Then
                errmessage = "재해발생 일자가 없거나 잘 못 입력되었습니다.!!"
                retVal = ""
            End If

        End If
        sgRs = Nothing

        Return retVal

    End Function


    ''' <summary>
    ''' Finds the newest ich row for the chart, admission date and 유형 that started on or before Ymd.
    ''' It returns that start date and passes its end date and 자보 number back through Endymd and
    ''' Jabo.
    ''' </summary>
    Private Function ichStartYmdSeek(ByVal Chart As String, ByVal Ibymd As String, ByVal Yuhyung As String, ByVal Ymd As String, ByRef Endymd As String, ByRef Jabo As String, Optional ByVal oHanbang As Boolean = False) As String

        Dim ichRs As DataTable = Nothing
        Dim ichArgu As String
        Dim retVal As String = ""

        '자보번호가 있는 경우에는 가장 최근내역에서 가져온다.
        ichArgu = " SELECT ch_startymd, ch_endymd, ch_jabo FROM ich "
        ichArgu = ichArgu & " WHERE ch_chart = '" & SqlText(Chart) & "' "
        ichArgu = ichArgu & " AND ch_ibymd = '" & SqlText(Ibymd) & "' "
        ichArgu = ichArgu & " AND ch_yuhyung = '" & SqlText(Yuhyung) & "' "
        ichArgu = ichArgu & " AND ch_startymd <= '" & SqlText(Ymd) & "' "

        If oHanbang = True Then
            ' 과목 codes are compared as text; for two-digit codes this matches numeric order, with
            ' 80 and above treated as 한방.
            ichArgu = ichArgu & " AND ch_kwamok >= '80' "
        Else
            ichArgu = ichArgu & " AND ch_kwamok < '80' "
        End If
        ichArgu = ichArgu & " ORDER BY ch_startymd DESC "

        ichRs = My_SELECT(myCon, ichArgu, WSREC.DBDir)
        If ichRs.Rows.Count < 1 Then
            ' Both outputs are cleared so the caller's record keeps no values from a previous row.
            Endymd = ""
            Jabo = ""
            Return ""       '입원시작일자가 없으면 외래로 변환
        Else
            retVal = Trim(ichRs.Rows(0)!ch_startymd & "")
            Endymd = Trim(ichRs.Rows(0)!ch_endymd & "")
            If Trim(Endymd) = "" Then
                ' A missing end date is built from the start's year and month followed by what
                ' NalsuGaesan2 returns for that year and month.
                Endymd = Microsoft.VisualBasic.Left(retVal, 6) & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(retVal, 4)), Val(Mid(retVal, 5, 2)))
            End If
            Jabo = Trim(ichRs.Rows(0)!ch_jabo & "")
            Return retVal
        End If

    End Function


    ''' <summary>
    ''' Returns False when the month has no source rows and True otherwise. The jr row is always
    ''' written. onlyProgress leaves only progConvOne, and onlyNs leaves only nsConvOne for 입원 rows
    ''' without a 자보 value.
    ''' </summary>
    Private Function jinryoConvStart(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal Weibgu As String, Optional ByVal oHanbang As Boolean = False, Optional ByVal onlyProgress As Boolean = False, Optional ByVal onlyNs As Boolean = False) As Boolean

        Dim njRs As DataTable = Nothing
        Dim njArgu As String
        Dim njR As neoJinryoRecord = Nothing
        Dim jrR As New clsCalculateStructure.jrRecord
        Dim jnR As New clsCalculateStructure.jnRecord
        Dim Cal As Object

        Dim Dup As Integer = 0

        Dim saveJrUnique As String = ""

        Dim jcDup As Integer
        Dim regi As Boolean = False

        Dim jrUnique As String = ""
        Dim njUnique As String = ""
        Dim jrDayUnique As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        njArgu = " SELECT * FROM tb_진료기본 "
        ' Year and month come from Fymd only, with days bounded by Fymd and Lymd. The range
        ' therefore stays inside Fymd's month.
        njArgu = njArgu & vbLf & " WHERE 진료년 = '" & Microsoft.VisualBasic.Left(msR.Fymd, 4) & "' "
        njArgu = njArgu & vbLf & " AND 진료월 = '" & Mid(msR.Fymd, 5, 2) & "' "
        njArgu = njArgu & vbLf & " AND 진료일 >= '" & Mid(msR.Fymd, 7, 2) & "' "
        njArgu = njArgu & vbLf & " AND 진료일 <= '" & Mid(msR.Lymd, 7, 2) & "' "
        ' 외래구분 '1' selects 입원 rows, matching the 입원 label in the progress text below.
        If Trim(Weibgu) = "1" Then
            njArgu = njArgu & vbLf & " AND 외래구분 = '1' "
        Else
            njArgu = njArgu & vbLf & " AND 외래구분 <> '1' "
        End If
        If oHanbang = True Then
            njArgu = njArgu & vbLf & " AND 진료과목 >= '80' "
        Else
            njArgu = njArgu & vbLf & " AND 진료과목 < '80' "
        End If


        ' This ordering keeps the rows of one chart, date and room together. The change checks
        ' against saveJrUnique and njUnique depend on it.
        njArgu = njArgu & vbLf & " ORDER BY 챠트번호 ASC, 진료년 ASC, 진료월 ASC, 진료일 ASC, 진료실코드 ASC "

        njRs = MSSQL_SELECT(msCon, njArgu, "")

        ' Nothing is written and the cost class is not loaded when the month has no rows.
        If njRs.Rows.Count < 1 Then
            njRs = Nothing
            Return False
        End If

        '실제 변환자료유무에 관계없이 코스트 클래스는 validation 을 위해서 실행한다.!!!!!!!!
        Cal = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        ' Assigning to the function name sets the return value to True; the loop never changes it.
        jinryoConvStart = True

        Dim in_Cnt As Integer = njRs.Rows.Count
        Dim cnt As Integer = 0

        For Each dr As DataRow In njRs.Rows
            ' Lets the form repaint the progress bar and label during the long loop.
            Application.DoEvents()
            cnt += 1

            njR.Initialize()

            njR.진료년 = Trim(dr!진료년 & "")     '진료년	
            njR.진료월 = Trim(dr!진료월 & "")     '진료월	
            njR.진료일 = Trim(dr!진료일 & "")     '진료일	
            njR.진료일자 = Trim(dr!진료일자 & "")     '진료일자	
            njR.챠트번호 = Trim(dr!챠트번호 & "")     '챠트번호	
            njR.진료번호 = CInt(dr!진료번호)   '진료번호	
            njR.외래구분 = Trim(dr!외래구분 & "")     '외래구분	
            njR.초재진구분 = Trim(dr!초재진구분 & "")     '초재진구분	
            njR.야간공휴구분 = Trim(dr!야간공휴구분 & "")     '야간공휴구분	
            njR.정액정율구분 = Trim(dr!정액정율구분 & "")     '정액정율구분	
            njR.보험구분 = Trim(dr!보험구분 & "")     '보험구분	
            njR.특정기호 = Trim(dr!특정기호 & "")     '특정기호	
            njR.진료실코드 = Trim(dr!진료실코드 & "")     '진료실코드	
            njR.진료과목 = Trim(dr!진료과목 & "")     '진료과목	
            njR.담당의사 = Trim(dr!담당의사 & "")     '담당의사	
            njR.진료시간 = Trim(dr!진료시간 & "")     '진료시간	
            njR.입원ID = Trim(dr!입원ID & "")     '입원ID	
            njR.증상 = Trim(dr!증상 & "")     '증상	
            njR.전달사항 = Trim(dr!전달사항 & "")     '전달사항	
            njR.처방전교부번호 = CInt(dr!처방전교부번호)   '처방전교부번호	
            njR.처방전용법 = Trim(dr!처방전용법 & "")     '처방전용법	
            njR.처방전조제참고 = Trim(dr!처방전조제참고 & "")     '처방전조제참고	
            njR.처방전기간 = CInt(dr!처방전기간)   '처방전기간	
            njR.처방일수 = CInt(dr!처방일수)   '처방일수	
            njR.심사참고사항 = Trim(dr!심사참고사항 & "")     '심사참고사항	
            njR.원내투약일수경구 = CInt(dr!원내투약일수경구)  '원내투약일수경구
            njR.원내투약일수주사 = CInt(dr!원내투약일수주사)  '원내투약일수주사
            njR.예외구분코드 = Trim(dr!예외구분코드 & "")     ' 예외구분코드	
            njR.진료결과 = Trim(dr!진료결과 & "")     ' 진료결과	

            ' Builds the eight-digit date key from the separate year, month and day columns.
            njR.Ymd = njR.진료년 & njR.진료월 & njR.진료일
            njR.Chart = neoChartSeek(njR.챠트번호)
            If Trim(Weibgu) = "1" Then
                ' 입원 rows need the admission date before ichStartYmdSeek can run below.
                njR.Ibymd = ibymdSeekFromDate(njR.Chart, njR.Ymd, njR.FIbymd, 0, "")
            End If

            jrStructureSetting(jrR, msR, njR, dr, Weibgu, oHanbang)

            If Trim(Weibgu) = "1" Then
                ' Startymd stays "" when no ich row exists, which also keeps regi False below.
                njR.Startymd = ichStartYmdSeek(jrR.Chart, njR.Ibymd, jrR.Yuhyung, jrR.Ymd, njR.Endymd, njR.Jabo, oHanbang)

                njR.bsCode = bsCodeSeek(myCon, jrR.Chart, njR.Ibymd, jrR.Ymd, "")
            End If

            ' For example, chart A seen in rooms 01 and 02 on one day gives two jn/jc passes but
            ' only one per-day pass.
            jrUnique = njR.챠트번호 & njR.Ymd & njR.진료실코드
            jrDayUnique = njR.챠트번호 & njR.Ymd

            regi = False
            jcDup = 0

            If Trim(jrUnique) <> Trim(saveJrUnique) Then

                ' jnR is built even when the flags skip the jn and jc inserts.
                jnR = jnRecordSetting(jrR)

                If onlyProgress = False And onlyNs = False Then

                    jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)

                    ' jcDup was reset to 0 above, so numbering restarts for each chart+date+room
                    ' group.
                    jcConv(msCon, msR, njR, jrR, jcDup, oHanbang)

                End If     '만약  onlyProgress = False Then

                ' Later rows of the same group skip the jn and jc writes.
                saveJrUnique = jrUnique

            End If

            ' njUnique starts as "", so the first row always enters this block.
            If Trim(njUnique) <> Trim(jrDayUnique) Then


                '원내최초 입원일 경우 수술횟수 산정
                If Trim(jrR.Ymd) = Trim(njR.Startymd) Then
                    ' regi marks the first day of an admission when hosGubun is "2"; it is read
                    ' only for the adrgConv call further down.
                    If Trim(selR.hosGubun) = "2" Then
                        regi = True
                    End If
                End If
                '만약 양방 입원이면서 전공과 변환이면 동시에 전공과 대리기록 변환
                If onlyProgress = False Then

                    If onlyNs = False Then
                        jsConv(msCon, msR, njR, jrR, oHanbang)
                    End If    'If onlyNs = False Then

                    ' Jabo is compared as text, so these calls run for an empty Jabo and for
                    ' values that sort before "1".
                    If Trim(jrR.Weibgu) = "1" And Trim(njR.Jabo) < "1" Then
                        nsConvOne(msCon, njR, jrR)
                    End If

                    If Trim(jrR.Weibgu) = "1" And Trim(njR.Jabo) < "1" And onlyNs = False Then
                        vsConvOne(msCon, njR, jrR)
                    End If
                End If    'If onlyProgress = False Then

                If onlyNs = False Then
                    progConvOne(msCon, njR, jrR)
                End If

                njUnique = Trim(jrDayUnique)

            End If

            motherForm.lblinfosub.Text = IIf(oHanbang, "한방 : ", "양방 : ") & IIf(Trim(jrR.Weibgu) = "1", "입원", "외래") & "진료내역변환 => " & " 변환년월 : " & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."

            If onlyProgress = False And onlyNs = False Then
                '처방(주사제) 변환
                Dup = 0
                jyConv(msCon, msR, njR, jrR, Dup, oHanbang)

                '조제처방에 대한 변환
                If oHanbang = False And njR.처방전교부번호 > 0 Then
                    ' Runs only for 양방 rows that carry a prescription number above 0.
                    kbConv(msCon, msR, njR, jrR)
                End If

                If oHanbang = False And regi = True Then
                    '산재 ADR 발생
                    adrgConv(msCon, njR, jrR)
                End If
            End If    '만약 onlyprogress=false then

            ' For example, row 3 of 8 gives 37.5, which CLng rounds to 38.
            motherForm.barSub.Value = CLng(cnt / in_Cnt * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"

        Next

        njRs = Nothing

    End Function


    ''' <summary>
    ''' Writes one jc row holding the 심사참고사항 text under code MX999. Nothing is written and False is
    ''' returned when that text is empty. Dup is the caller's counter, so the jc row gets the next
    ''' number.
    ''' </summary>
    Private Function jcConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal njR As neoJinryoRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByRef Dup As Integer, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim jcR As New clsCalculateStructure.jcRecord
        Dim chamgo As String

        If Trim(njR.심사참고사항) = "" Then Return False

        ' Keeps only the part that GetStr returns for index 0.
        chamgo = GetStr(njR.심사참고사항, 0)
        Dup += 1

        jcR.Initialize()

        ' jrAuto ties this row to the jr row that jrStructureSetting wrote.
        jcR.jrAuto = jrR.Auto
        jcR.Saup = jrR.Saup
        jcR.Weibgu = jrR.Weibgu
        jcR.Chart = jrR.Chart
        jcR.Yuhyung = jrR.Yuhyung
        jcR.Jinchal = jrR.Jinchal
        jcR.Dd = Trim(jrR.Dd)
        jcR.Ymd = Trim(jrR.Ymd)
        jcR.Dup = Dup
        jcR.chGubun = "1"
        jcR.spGubun = "1"
        jcR.spCode = "MX999"
        jcR.ysCode = ""
        jcR.jyDup = 0
        jcR.Chamgo = chamgo
        jcR.Username = ""

        jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
        Return True

    End Function

    ''' <summary>
    ''' Converts the order lines of one visit row (tb_진료처방, or tb_h_진료처방 for 한방, found by
    ''' 챠트번호 and 진료번호) into jy rows of the month. Dup is ByRef and numbers the rows written.
    ''' Returns False when the visit has no order lines.
    ''' </summary>
    Private Function jyConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal njR As neoJinryoRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByRef Dup As Integer, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim jyRs As DataTable
        Dim jyArgu As String
        Dim jyR As New clsCalculateStructure.jyRecord
        Dim wysR As New clsCalculateStructure.wysRecord
        Dim Cal As Object

        '퇴원약 조제료 : 입원 원내투약일수(경구)-1 일분
        If Trim(jrR.Weibgu) = "1" And jrR.teChongto > 0 Then
            ' Runs before the order lines and advances Dup, so the 조제료 rows take the first
            ' numbers.
            tewonTalmeroInsert(msR, jrR, Dup)
        End If

        jyArgu = " SELECT * FROM " & IIf(oHanbang, "tb_h_진료처방", "tb_진료처방") & " "
        jyArgu = jyArgu & vbLf & " WHERE 챠트번호 = @chart "
        jyArgu = jyArgu & vbLf & " AND 진료번호 = @number "
        jyArgu = jyArgu & vbLf & " ORDER BY 처방순서 ASC "
        jyRs = New DataTable
        ' The visit is found by parameters on the SQL Server connection, with 진료번호 passed as text.
        Using cmd As New SqlCommand(jyArgu, msCon)
            cmd.Parameters.AddWithValue("@chart", njR.챠트번호)
            cmd.Parameters.AddWithValue("@number", CStr(njR.진료번호))
            Call New SqlDataAdapter(cmd).Fill(jyRs)
        End Using
        If jyRs.Rows.Count < 1 Then
            jyRs = Nothing
            ' An early return here also skips selfTalmeroConv for a visit that has no order lines.
            Return False
        End If

        Cal = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        For Each jyRow As DataRow In jyRs.Rows
            ' Memo lines carry no order.
            If Trim(jyRow("처방코드") & "") = "-메모-" Then Continue For

            jyR.Initialize()
            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Ymd = jrR.Ymd
            jyR.Dd = jrR.Dd

            ' The code as yakSugaConv / yakSugaConvH stored it in ys / hys.
            jyR.ysCode = neoYscodeSeek(Trim(jyRow("처방코드") & ""))
            If oHanbang = True Then
                ' Cal is late-bound, so these members are resolved at run time on the loaded
                ' clsCalculate instance.
                wysR = Cal.ysReadFromCodeH(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
            Else
                wysR = Cal.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
            End If
            jyR.hCode = Trim(wysR.hCode)
            jyR.mCode = Trim(wysR.mCode)

            ' 자동산정수가(진찰료 01, 입원료 02) and, with 식이변환안함, 식대 (14/10) are not converted.
            If selR.autoSugaNotInsert = True And (jyR.hCode = "01" Or jyR.hCode = "02") Then Continue For
            If selR.notEat = True And jyR.hCode = "14" And jyR.mCode = "10" Then Continue For

            jyR.Myung = wysR.korMyung
            jyR.Gu = Trim(wysR.Gu)
            If jyR.Gu = "" Then jyR.Gu = "0"

            ' Non-numeric or zero values count as 1. Example: 투여량 3, 투여횟수 3 give Htoyak 1.
            jyR.Ilto = 1
            If Val(jyRow("투여량") & "") > 0 Then jyR.Ilto = CDbl(jyRow("투여량"))
            jyR.Haesu = 1
            If Val(jyRow("투여횟수") & "") > 0 Then jyR.Haesu = CDbl(jyRow("투여횟수"))
            jyR.Chongto = 1
            If Val(jyRow("일수") & "") > 0 Then jyR.Chongto = CDbl(jyRow("일수"))
            jyR.Htoyak = jyR.Ilto / jyR.Haesu
            jyR.Yongbup = Trim(jyRow("복약법") & "")

            jyR.Danga = Val(jyRow("단가") & "")
            jyR.Jumsu = jyR.Danga
            ' Kumak uses 투여량 and 일수 but not 투여횟수. For example, 단가 100, 투여량 2 and 일수 3 give 600.
            jyR.Kumak = jyR.Danga * jyR.Ilto * jyR.Chongto

            ' 입원 and 원내 lines take the fee's exception code, or "*"; 원외 lines (원외구분 1) keep ""
            ' so that kbConv gives them the prescription number, except in a 예외지역.
            jyR.Wecode = ""
            If Trim(jrR.Weibgu) = "1" Or Trim(jyRow("원외구분") & "") <> "1" Then
                If IsNumeric(Trim(wysR.Yewe)) = True Then
                    jyR.Wecode = Trim(wysR.Yewe)
                Else
                    jyR.Wecode = "*"
                End If
            ElseIf selR.yeweRegion = True Then
                jyR.Wecode = "01"
            End If

            ' 위탁검사: the lab as sutakConv stored it in dp (gubun 01).
            jyR.dpGubun = ""
            jyR.dpCode = ""
            ' Sutakgu is compared as text, so an empty value never marks the line as 위탁.
            If jyR.hCode = "09" And Trim(wysR.Sutakgu) >= "01" Then
                jyR.dpGubun = "01"
                jyR.dpCode = Trim(wysR.Sutakgu)
            End If

            ' 한방 침술 lines hold their points (혈) in 복약법, "혈1/혈2/혈3".
            jyR.Chim = "0"
            If oHanbang = True And jyR.hCode = "04" Then
                ' The points are moved into Hyul1 to Hyul3, and Yongbup is cleared so the point
                ' text is not kept as a usage.
                hyCodeSetting(jyR.Yongbup, jyR.Hyul1, jyR.Hyul2, jyR.Hyul3)
                jyR.Yongbup = ""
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

            ' Only lines that are actually written advance Dup, so skipped lines leave no gaps.
            ' mIlto stores the same sequence number.
            Dup += 1
            jyR.Dup = Dup
            jyR.mIlto = Dup
            jyR.Auto = 0
            If oHanbang = True Then
                ' 한방 lines go through hjyTableInsert into the same msR.jyTable name.
                hjyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            Else
                jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            End If
        Next
        jyRs = Nothing

        '입원중 자가약(self 처방)
        If Trim(jrR.Weibgu) = "1" And IsNumeric(njR.입원ID) Then
            ' Dup continues from the order lines, and the already-loaded Cal is passed on.
            selfTalmeroConv(msCon, msR, njR, jrR, Dup, Cal)
        End If

        Return True

    End Function

End Class
