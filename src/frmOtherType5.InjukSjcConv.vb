' Converts patient data read from a source SQL Server database into this system's MySQL tables,
' using two routines. injukConv walks 환자마스터 and builds and inserts a wj record for each patient
' that maps to a chart. It then copies every matching 보험마스터 row into bh records linked by the wj
' record's Auto value and, when such rows exist, stores the patient's resident number through
' piInformationAdd. sjcConv copies each 환자메모 memo into an sjc row. Both read through the passed
' SqlConnection, write through the shared myCon and WSREC.DBDir, and report progress on
' motherForm's bar and labels.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

#Region " 인적사항변환 => injukConv() "
    ''' <summary>
    ''' Reads all source patients first and processes them one at a time. For each patient the order
    ''' is fixed: the wj insert comes first, then its Auto value is resolved, then the bh rows that
    ''' copy it are inserted, and only then the piinformation row.
    ''' </summary>
    Private Sub injukConv(ByVal msCon As SqlConnection)
        '--------------------------------------------------------------------------------
        '   1. 환자마스터 => wj, wjlog
        '--------------------------------------------------------------------------------
        Dim dt As DataTable, SQL As String
        Dim WReC As wjRecord, BReC As bhRecord, dt1 As DataTable, SQL1 As String
        '------------------------------------------------------------------------
        Dim oldPtChart As String, jinryoNai As String

        WReC = New wjRecord    '  wj TABLE  구조체
        BReC = New bhRecord    '  bh TABLE  구조체
        '
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        '----------------------------------------------------------------------------------------------
        '  인적사항 및 보험 테이블 체크 및 생성
        '----------------------------------------------------------------------------------------------
        TableExist(myCon, "", WSREC.DBDir, "wj", True)
        TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bh", True)
        TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        TableExist(myCon, "", WSREC.DBDir, "sw", True)
        TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        TableExist(myCon, "", WSREC.DBDir, "sjc", True)
        '----------------------------------------------------------------------------------------------
        SQL = " SELECT * FROM 환자마스터 "
        SQL &= " WHERE 환자번호 <> '' "
        SQL &= " AND (성명 IS NOT NULL  OR 성명 <> '')  "
        SQL &= " ORDER BY 환자번호 "
        dt = MSSQL_SELECT(msCon, SQL)
        ' With no source rows the routine shows a notice and stops before touching the progress
        ' bar, so no completion message appears.
        If dt.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 나 다 시 스 템 (주)")
            dt = Nothing
            Exit Sub
        End If
        ' Tcnt and Rinx drive both the "n/total" label and the percentage bar below.
        Dim Tcnt As Integer = dt.Rows.Count, Rinx As Integer = 0
        For Each tRow As DataRow In dt.Rows
            ' Yields to the message loop on each row so the labels and bar repaint during a long
            ' conversion.
            Application.DoEvents()
            Rinx += 1
            oldPtChart = Trim(tRow("환자번호") & "")
            jinryoNai = welvavikChartSeek(oldPtChart)
            ' welvavikChartSeek maps the old patient number to this system's chart. A non-numeric
            ' result means no usable chart, so the whole patient is skipped.
            If IsNumeric(jinryoNai) = True Then
                WReC.Initialize()
                WReC.Auto = 0
                ' The chart comes from the numeric mapping result, not from the source patient
                ' number, which is kept separately in Xray below.
                WReC.Chart = jinryoNai                              '  *  차트번호
                WReC.Suname = GetStr(Trim(tRow("성명") & ""), 0)    '  *  수진자명
                WReC.cSuname = WReC.Suname                          '  *  난독용 수진자명
                ' Hyphens are stripped here because birthDaySeek and sexSeek below derive their
                ' values from this stripped Jumin, so this assignment has to precede those calls.
                WReC.Jumin = Replace(Trim(tRow("주민번호") & ""), "-", "") '  *  주민번호
                WReC.Tel = Trim(tRow("전화") & "")                  '  *  전화번호
                WReC.Post = Replace(Trim(tRow("우편번호") & ""), "-", "")  '  *  우편번호
                WReC.Juso = GetStr(Trim(tRow("주소1") & ""), 0)    '  *  주소(도로명주소)
                WReC.Bunji = GetStr(Trim(tRow("주소2") & ""), 0)    '  *  상세주소(동번지)
                WReC.Gongje = ""                                    '  *  입력경로("03"-예약, "04"-방문예약)
                If IsDate(Trim(tRow("등록일시") & "")) Then
                    ' Only a value that IsDate accepts is reformatted to yyyyMMdd. Anything else
                    ' leaves Fymd empty and falls to the fixed fallback on the next line.
                    WReC.Fymd = Format(CDate(Trim(tRow("등록일시") & "")), "yyyyMMdd") '  *  입력일자
                End If
                If Trim(WReC.Fymd) = "" Then WReC.Fymd = "19950101"
                ' A converted patient starts with the last-visit date equal to its entry date, and
                ' that value is reused as the bh fallback date and the piinformation date.
                WReC.Lymd = WReC.Fymd                               '  *  최근내원일
                WReC.Chamgo = ""                                    '  *  참고사항
                WReC.Rtf = ""                                       '  *  rtf FILE저장
                WReC.Jinchal = "01"                                 '  *  초기진찰료 -> "01"초진, "02"재진, "03"야간등, "04"휴일
                WReC.Kwamok = "23"                                  '  *  과목("00"-보건소, "01"-내과, "17"-한방 ? 내역조회(기본 '23'))
                WReC.Xray = ""                                      '  *  영상번호(basic Chart No)
                WReC.ibDC = "000"                                   '  *  입원할인율
                WReC.weDC = "000"                                   '  *  외래할인율
                WReC.Mansung = "1"                                  '  *  차트만성여부
                WReC.USERNAME = ""                                  '  *  사용자필드
                WReC.hpTel = Trim(tRow("휴대전화") & "")           '  *  핸드폰번호
                WReC.Email = ""                                     '  *  이메일주소
                WReC.Hanbang = ""                                   '  *  한방구분
                WReC.Etc1 = ""                                      '  *  기타란1
                WReC.Etc2 = ""                                      '  *  기타란2
                WReC.Etc3 = ""                                      '  *  기타란3
                WReC.Um = ""                                        '  *  거래처
                WReC.Black = ""                                     '  *  중점관리
                WReC.Memo = ""                                      '  *  전언사항
                WReC.Wekuk = ""                                     '  *  주의사항
                WReC.birthDay = ""                                  '  *  생년월일
                WReC.Etc4 = ""                                      '  *  기타사항4
                WReC.Etc5 = ""                                      '  *  기타사항5
                WReC.Etc6 = ""                                      '  *  기타사항6
                WReC.Etc7 = ""                                      '  *  기타사항7
                WReC.Etc8 = ""                                      '  *  기타사항8
                WReC.ptSeq = 0                                      '  *  임신횟수(tType="1",tType:임신형태(1:신규2:기존))
                WReC.Etc9 = ""                                      '  *  기타사항9[default:0, 1:에이다스청구분차트]
                WReC.Etc10 = ""                                     '  *  모차트번호/ aGameDt=종료일
                WReC.Etc11 = ""                                     '  *  개인정보이용
                WReC.Etc12 = ""                                     '  *  진료파일로그일자
                WReC.Etc13 = ""                                     '  *  진료의뢰서
                WReC.Etc14 = ""                                     '  *  주민번호변경이력
                WReC.Etc15 = ""                                     '  *  진료협력의뢰기관ID
                ' Both wj and bh records take their encryption type from the same setup value,
                ' Setup237.
                WReC.encType = pelnodexModCommon.modCommon.WSREC.Setup237
                WReC.Sex = ""
                WReC.bigupChk = ""
                WReC.Marry = ""
                WReC.motherJumin = ""
                WReC.motherName = ""
                WReC.Pregnant = "0"
                '
                WReC.birthDay = birthDaySeek(WReC.Jumin)
                WReC.Sex = sexSeek(WReC.Jumin)
                ' Holds the old source patient number, passed through SqlStr, so a converted chart
                ' can be traced back to the source.
                WReC.Xray = SqlStr(oldPtChart)
                WReC.Chamgo = GetStr(Trim(tRow("특이사항") & ""), 0)
                '
                motherForm.lblInfoSub.Text = "인적사항변환(" & Rinx & "/" & Tcnt & ") => 차트번호:" & WReC.Chart & "  수진자명:" & WReC.Suname
                '--------------------------------------------------------------------------------------
                WReC.Auto = wjAutoSeek(WReC.Chart)                         '  wjAuto 체크
                wjTableInsert(WReC)                                        '  wj TABLE INSERT
                If WReC.Auto = 0 Then
                    WReC.Auto = wjAutoSeek(WReC.Chart)
                End If
                '----------------------------------------------------------------------------------------------
                SQL1 = "  SELECT * FROM 보험마스터  "
                ' Single quotes in the old number are doubled for the SQL Server literal, e.g. a'b
                ' becomes a''b.
                SQL1 &= " WHERE 환자번호 = '" & Replace(oldPtChart, "'", "''") & "' "
                dt1 = MSSQL_SELECT(msCon, SQL1)
                If dt1.Rows.Count < 1 Then
                    dt1 = Nothing
                    ' A patient with no insurance rows jumps past the bh inserts and also past
                    ' piInformationAdd, so no piinformation row is written for that patient.
                    GoTo J10
                End If
                '----------------------------------------------------------------------------------------------
                For Each iRow As DataRow In dt1.Rows
                    '----------------------------------------------------------------------------------------------
                    BReC.Initialize()
                    BReC.Auto = 0
                    BReC.wjAuto = WReC.Auto
                    BReC.Chart = WReC.Chart
                    ' Hyphens are removed from the acquisition date. When it is blank, the
                    ' patient's entry date is used so that every bh row has a date.
                    BReC.Chymd = Replace(Trim(iRow("취득일") & ""), "-", "")      '  **(작성일자)  -> Cham_ymd, 접수일자
                    If Trim(BReC.Chymd) = "" Then BReC.Chymd = WReC.Fymd          '  입력일자와 동일로 체크(보험테이블 접수일자와 동시 체크)
                    BReC.saupKiho = GetStr(Trim(iRow("조합기호") & ""), 0)        '  *  조합기호
                    BReC.Piboname = GetStr(Trim(iRow("피보성명") & ""), 0)        '  *  피보험자명
                    If Trim(BReC.Piboname) = "" Then BReC.Piboname = WReC.Suname  '  피보험자명
                    BReC.Pibojumin = Replace(Trim(iRow("피보주민번호") & ""), "-", "")     '  *  피보험자 주민번호
                    ' Backslashes are removed from the card number, and no other characters are
                    ' touched.
                    BReC.Jungno = Replace(Trim(iRow("증번호") & ""), "\", "")
                    BReC.Kwange = "5"                                             '  * 관계
                    ' Relationship defaults to "5" and becomes "1" when the trimmed names match.
                    ' Because an empty insured name was already replaced with the patient's name,
                    ' a blank 피보성명 always yields "1".
                    If Trim(WReC.Suname) = Trim(BReC.Piboname) Then BReC.Kwange = "1"
                    '
                    BReC.Yuhyung = welvavikYuhyungSeek(Trim(iRow("보험종류") & ""), BReC.Jongbl, BReC.saupKiho)
                    '  -> 06:보건,08:산재,09:자보인 경우 증번호0은 null처리
                    If Trim(BReC.Yuhyung) = "05" And Trim(BReC.Jungno) = "0" Then
                        BReC.Jungno = ""
                    End If
                    BReC.Upchemyung = ""                   '  *  자보및산재업체명 -> 사고차번호, 차량번호
                    BReC.Sungkiho = ""                     '  *  성명기호
                    BReC.Sagoymd = ""                      '  *  사고일시
                    BReC.Okymd = ""                        '  *  보장시설기호 ** -> 사고시간
                    '  -> 05:의료,기초생활생활수급권자경우, 보인부담금, 급여의료제공기관 존재
                    Select Case Trim(BReC.Yuhyung)
                        Case "05"                          '  기초생활생활수급권자
                            BReC.Okymd = Trim(iRow("보장시설기호") & "")    '  -> 사고시간
                        Case "07"                          '  자동차보험(자보)
                            BReC.Upchemyung = Trim(iRow("차량번호") & "")  '  차량번호
                            BReC.Sungkiho = Trim(iRow("사고자성명") & "")      '  사고자명
                            If IsDate(Trim(iRow("사고일시") & "")) Then BReC.Sagoymd = Format(CDate(Trim(iRow("사고일시") & "")), "yyyyMMdd")  '  사고일자
                            ' The accident date and time are split in two: Sagoymd gets yyyyMMdd
                            ' and Okymd gets HHmmss, so a time of 14:05:30 becomes "140530".
                            If IsDate(Trim(iRow("사고일시") & "")) Then BReC.Okymd = Format(CDate(Trim(iRow("사고일시") & "")), "HHmmss")      '  사고시간
                        Case "08"                          '  산재
                            BReC.Upchemyung = Trim(iRow("업체명칭") & "")  '  업체명칭
                            BReC.Sungkiho = Trim(iRow("업체코드") & "")    '  업체코드
                            If IsDate(Trim(iRow("사고일시") & "")) Then BReC.Sagoymd = Format(CDate(Trim(iRow("사고일시") & "")), "yyyyMMdd")  '  사고일자
                            If IsDate(Trim(iRow("승인일시") & "")) Then BReC.Okymd = Format(CDate(Trim(iRow("승인일시") & "")), "yyyyMMdd")    '  승인일자
                    End Select
                    BReC.USERNAME = ""                     '  *  사용자정보
                    BReC.acceptNO = ""                     '  * 접수번호
                    BReC.vouchNO = ""                      '  * 전표번호
                    BReC.Etc1 = ""                         '  *  기타사항1(bhl_etc5) -> "08" 공사번호
                    BReC.Etc2 = ""                         '  *  기타사항2(bhl_etc6) -> "Y" 의대증명발행분
                    BReC.Etc3 = ""                         '  *  기타사항3
                    BReC.Etc4 = ""                         '  *  기타사항4
                    BReC.Etc5 = ""                         '  *  기타사항5
                    BReC.encType = pelnodexModCommon.modCommon.WSREC.Setup237
                    '----------------------------------------------------------------------------------------------
                    BReC.Auto = bhAutoSeek(BReC.Chart, BReC.Chymd, BReC.Yuhyung)
                    bhTableInsert(BReC)
                    BReC = Nothing
                Next
                '----------------------------------------------------------------------------------------------
                dt1 = Nothing
                '----------------------------------------------------------------------------------------------
                '  배우자(본인:01, 배우자:02) 정보 추가
                '----------------------------------------------------------------------------------------------
                piInformationAdd("01", WReC.Jumin, WReC.Fymd, WReC.Suname, "본인")
                WReC = Nothing
J10:
            End If
            '----------------------------------------------------------------------------------------
            With motherForm.barSub
                ' The percentage is computed on every source row, including skipped ones, so the
                ' bar reaches 100 at the last row. For example, row 1 of 3 gives 33.33, and CLng
                ' turns that into 33.
                .Value = CLng(((Rinx) / Tcnt) * 100)
                .Text = .Value & " %"
            End With
        Next
        dt = Nothing
        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 나 다 시 스 템 (주)")
    End Sub
#End Region

#Region " 환자별 주민번호 추가 => piInformationAdd() "
    ''' <summary>
    ''' Builds one MySQL REPLACE INTO statement. Under MySQL semantics, a row that collides on a
    ''' unique key is deleted and replaced rather than duplicated.
    ''' </summary>
    Private Sub piInformationAdd(ByVal Saup As String, ByVal Jumin As String,
                                 ByVal Ymd As String, ByVal Suname As String,
                                 ByVal Relationship As String)
        Dim yoyangKiho As String, hospital As String, SQL As String
        '
        yoyangKiho = ServerSetupRead(Saup, "001")        '  setup(001) SELECT (요양기관기호)
        hospital = ServerSetupRead(Saup, "005")          '  setup(005) SELECT (사업장명칭)
        SQL = " REPLACE INTO piinformation "
        SQL &= " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        SQL &= " VALUES ( "
        ' Text values are escaped with MySqlHelper.EscapeString, and & "" turns Nothing into an
        ' empty string. Jumin is inserted as the SQL fragment returned by Encryptsql, without
        ' added quotes.
        SQL &= " '" & MySqlHelper.EscapeString(Saup & "") & "', '" & MySqlHelper.EscapeString(yoyangKiho & "") & "', " & Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString(Ymd & "") & "', '" & MySqlHelper.EscapeString(Suname & "") & "', '" & MySqlHelper.EscapeString(Relationship & "") & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        SQL &= " NULL, '" & MySqlHelper.EscapeString(hospital & "") & "', '', '', '', '', '' ) "
        ' The statement runs on the shared myCon connection against WSREC.DBDir, not on the SQL
        ' Server connection used for reading.
        My_EXECUTE(myCon, SQL, WSREC.DBDir)
        '
    End Sub
#End Region



#Region " 주요증상변환 => sjcConv() "
    ''' <summary>
    ''' Turns each 환자메모 row into one sjc row. Unlike injukConv, the chart returned by welvavikChartSeek
    ''' is not checked for being numeric.
    ''' </summary>
    Private Sub sjcConv(ByVal msCon As SqlConnection)
        Dim dt As DataTable, SQL As String
        Dim SREC As sjcRecord
        Dim Tcnt As Integer, Rinx As Integer, OldPtChart As String
        '------------------------------------------------------------------
        SREC = New sjcRecord
        OldPtChart = ""
        '----------------------------------------------------------------------------------------
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        ' Only the sjc table is ensured here, so this routine does not depend on injukConv having
        ' run first.
        TableExist(myCon, "", WSREC.DBDir, "sjc", True)
        '----------------------------------------------------------------------------------------
        SQL = " SELECT * FROM 환자메모 "
        SQL &= " WHERE 메모사항 is not null OR 메모사항 <> '' "
        SQL &= " ORDER BY 환자번호"
        ' Rows come back ordered by source patient number, and each row becomes its own sjc
        ' insert, so a patient with several memos gets several sjc rows.
        dt = MSSQL_SELECT(msCon, SQL)
        If dt.Rows.Count < 1 Then
            MsgBox("주요증상 자료가 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 나 다 시 스 템 (주)")
            dt = Nothing
            Exit Sub
        End If
        Tcnt = dt.Rows.Count : Rinx = 0
        For Each tRow As DataRow In dt.Rows
            Application.DoEvents()
            Rinx += 1
            OldPtChart = Trim(tRow("환자번호") & "")
            '
            SREC.Initialize()
            ' Every converted memo is inserted with Index "0".
            SREC.Index = "0"
            SREC.Chart = welvavikChartSeek(OldPtChart)
            ' The memo text goes through GetStr with argument 0, the same handling used for names
            ' and addresses in injukConv.
            SREC.Jc = GetStr(Trim(tRow("메모사항") & ""), 0)
            SREC.Rtf = ""
            SREC.Etc1 = ""
            SREC.Etc2 = ""
            SREC.Etc3 = ""
            motherForm.lblInfoSub.Text = "주요증상 변환 (" & Rinx & "/" & Tcnt & ") => 차트번호:" & SREC.Chart
            '--------------------------------------------------------------------------------------
            sjcTableInsert(SREC)                    '  **sjc TABLE INSERT
            '----------------------------------------------------------------------------------------
            With motherForm.barSub
                ' This uses the same percentage calculation as injukConv, based on the row
                ' position out of the total memo count.
                .Value = CLng(((Rinx) / Tcnt) * 100)
                .Text = .Value & " %"
            End With
            '----------------------------------------------------------------------------------------
        Next
        dt = Nothing
        MsgBox("주요증상변환이 완료되었습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "가 나 다 시 스 템 (주)")
    End Sub
#End Region


End Class
