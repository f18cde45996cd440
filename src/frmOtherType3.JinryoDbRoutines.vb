' Converts source treatment records into the local treatment tables and keeps the related patient
' tables current. jinryoDelete clears a month's rows before a reconversion. jrStructureSetting
' then builds and inserts the jr header row and leaves its Auto key in the caller's jrR.
' tewonTalmeroInsert and ibwonJcConv copy that key into detail rows as jrAuto, numbering those
' rows through a Dup counter the caller passes ByRef across calls. The lookup helpers escape their
' SQL with sqlText, except ibwonJcConv, which reads the MSSQL source and only doubles quotes.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports pelnodexModCommon
Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm
    '''<summary> 진료 테이블 삭제</summary>
    '''<param name="msR">변환년월 구조</param>
    Private Sub jinryoDelete(ByVal msR As monthSelectRecord, ByVal Weibgu As String)
        ' Seven tables are cleared in turn, each for the current business selR.Saup and the given
        ' Weibgu. Dates compare as strings with inclusive bounds, so Fymd, Lymd and the stored ymd
        ' values must be fixed-width digit strings for string order to match date order.
        Dim SQL As String = " DELETE FROM " & msR.jrTable & " "
        SQL = SQL & " WHERE jr_saup = '" & sqlText(selR.Saup) & "' "
        SQL = SQL & " AND jr_weibgu = '" & sqlText(Weibgu) & "' "
        SQL = SQL & " AND jr_ymd >= '" & sqlText(msR.Fymd) & "' "
        SQL = SQL & " AND jr_ymd <= '" & sqlText(msR.Lymd) & "' "

        ' Each DELETE runs as its own statement through My_EXECUTE against msR.jinryoDbName on the
        ' shared myCon connection.
        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.jcTable & " "
        SQL = SQL & " WHERE jc_saup = '" & sqlText(selR.Saup) & "' "
        SQL = SQL & " AND jc_weibgu = '" & sqlText(Weibgu) & "' "
        SQL = SQL & " AND jc_ymd >= '" & sqlText(msR.Fymd) & "' "
        SQL = SQL & " AND jc_ymd <= '" & sqlText(msR.Lymd) & "' "

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, msR.jinryoDbName)

        ' Unlike the other six tables, jn gets no date filter, so this removes every jn row for
        ' the business and Weibgu whatever month msR covers.
        SQL = " DELETE FROM " & msR.jnTable & " "
        SQL = SQL & " WHERE jn_saup = '" & sqlText(selR.Saup) & "' "
        SQL = SQL & " AND jn_weibgu = '" & sqlText(Weibgu) & "' "

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.jsTable & " "
        SQL = SQL & " WHERE js_saup = '" & sqlText(selR.Saup) & "' "
        SQL = SQL & " AND js_weibgu = '" & sqlText(Weibgu) & "' "
        SQL = SQL & " AND js_ymd >= '" & sqlText(msR.Fymd) & "' "
        SQL = SQL & " AND js_ymd <= '" & sqlText(msR.Lymd) & "' "

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.jyTable & " "
        SQL = SQL & " WHERE jy_saup = '" & sqlText(selR.Saup) & "' "
        SQL = SQL & " AND jy_weibgu = '" & sqlText(Weibgu) & "' "
        SQL = SQL & " AND jy_ymd >= '" & sqlText(msR.Fymd) & "' "
        SQL = SQL & " AND jy_ymd <= '" & sqlText(msR.Lymd) & "' "

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.kbTable & " "
        SQL = SQL & " WHERE kb_saup = '" & sqlText(selR.Saup) & "' "
        SQL = SQL & " AND kb_weibgu = '" & sqlText(Weibgu) & "' "
        SQL = SQL & " AND kb_ymd >= '" & sqlText(msR.Fymd) & "' "
        SQL = SQL & " AND kb_ymd <= '" & sqlText(msR.Lymd) & "' "

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, msR.jinryoDbName)

        SQL = " DELETE FROM " & msR.syTable & " "
        SQL = SQL & " WHERE sy_saup = '" & sqlText(selR.Saup) & "' "
        SQL = SQL & " AND sy_weibgu = '" & sqlText(Weibgu) & "' "
        SQL = SQL & " AND sy_ymd >= '" & sqlText(msR.Fymd) & "' "
        SQL = SQL & " AND sy_ymd <= '" & sqlText(msR.Lymd) & "' "

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, msR.jinryoDbName)
    End Sub


    '''<summary>injuk업데이트</summary>
    '''<param name="jrR">진료구조체</param>
    Private Sub injukUpdate(ByVal jrR As jrRecord)
        ' With Resume Next, a failing UPDATE is skipped and the later ones still run. Normal error
        ' handling returns at the end of the method.
        On Error Resume Next
        ' This moves the first-visit date earlier only. wj_fymd is overwritten when it holds
        ' '19990101' or a date later than this visit, and kept when it is already earlier or
        ' equal.
        Dim SQL As String = " UPDATE wj SET " & vbCrLf
        SQL = SQL & " wj_fymd = '" & sqlText(jrR.Ymd) & "' " & vbCrLf
        SQL = SQL & " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' " & vbCrLf
        SQL = SQL & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & sqlText(jrR.Ymd) & "' ) " & vbCrLf

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, pelnodexModCommon.modCommon.WSREC.DBDir)

        ' Doctor and department are set only when this visit is not older than the stored last
        ' date. This step must run before the wj_lymd update below: afterwards wj_lymd would equal
        ' Ymd, the strict < would fail, and the doctor and department would never change.
        SQL = " UPDATE wj SET " & vbCrLf
        SQL = SQL & " wj_jinchal = '" & sqlText(jrR.Jinchal) & "', " & vbCrLf
        SQL = SQL & " wj_kwamok = '" & sqlText(jrR.Kwamok) & "' " & vbCrLf
        SQL = SQL & " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' " & vbCrLf
        SQL = SQL & " AND ( wj_lymd = '' OR wj_lymd < '" & sqlText(jrR.Ymd) & "' ) " & vbCrLf

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, pelnodexModCommon.modCommon.WSREC.DBDir)

        ' Table sw gets the insurance fields and its own wj_lymd under the same empty-or-older
        ' condition. Because sw is a separate table, the wj update that follows still sees wj's
        ' old last date.
        SQL = " UPDATE sw SET " & vbCrLf
        SQL = SQL & " bh_yuhyung = '" & sqlText(jrR.Yuhyung) & "', " & vbCrLf
        SQL = SQL & " bh_jongbl = '" & sqlText(jrR.Jongbl) & "', " & vbCrLf
        SQL = SQL & " bh_piboname = '" & sqlText(jrR.Piboname) & "', " & vbCrLf
        SQL = SQL & " wj_lymd = '" & sqlText(jrR.Ymd) & "' " & vbCrLf
        SQL = SQL & " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' " & vbCrLf
        SQL = SQL & " AND ( wj_lymd < '" & sqlText(jrR.Ymd) & "' OR wj_lymd = '' ) " & vbCrLf

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, pelnodexModCommon.modCommon.WSREC.DBDir)

        SQL = " UPDATE wj SET " & vbCrLf
        SQL = SQL & " wj_lymd = '" & sqlText(jrR.Ymd) & "' " & vbCrLf
        SQL = SQL & " WHERE wj_chart = '" & sqlText(jrR.Chart) & "' " & vbCrLf
        SQL = SQL & " AND ( wj_lymd < '" & sqlText(jrR.Ymd) & "' OR wj_lymd = '') " & vbCrLf

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, pelnodexModCommon.modCommon.WSREC.DBDir)

        ' This moves bh_chymd earlier only for the bh row matching both the chart and this visit's
        ' Yuhyung. '19990101' is overwritten like an unset date.
        SQL = " UPDATE bh SET " & vbCrLf
        SQL = SQL & " bh_chymd = '" & sqlText(jrR.Ymd) & "' " & vbCrLf
        SQL = SQL & " WHERE bh_chart = '" & sqlText(jrR.Chart) & "' " & vbCrLf
        SQL = SQL & " AND bh_yuhyung = '" & sqlText(jrR.Yuhyung) & "' " & vbCrLf
        SQL = SQL & " AND ( bh_chymd > '" & sqlText(jrR.Ymd) & "' OR bh_chymd = '19990101') " & vbCrLf

        Call pelnodexModCommon.modCommon.My_EXECUTE(pelnodexModCommon.modCommon.myCon, SQL, pelnodexModCommon.modCommon.WSREC.DBDir)
        On Error GoTo 0
    End Sub

    '''<summary>bh추가처리</summary>
    '''<param name="jrR">진료구조체</param>
    Private Sub bhAddInsert(ByVal jrR As jrRecord)
        ' wjAuto is looked up by chart before Initialize. Initialize only resets bhR's fields, so
        ' the looked-up value is kept in the local variable and assigned afterwards.
        Dim bhR As bhRecord = New bhRecord
        Dim wjAuto As Double = wjAutoSeek(jrR.Chart)
        bhR.Initialize()
        bhR.Auto = 0
        bhR.wjAuto = wjAuto
        bhR.Chart = jrR.Chart
        bhR.Chymd = jrR.Ymd
        bhR.Yuhyung = jrR.Yuhyung
        bhR.saupKiho = jrR.SaupKiho
        bhR.Jungno = jrR.jungno
        bhR.Piboname = jrR.piboname
        ' Fields are remapped by insurance type. For "06", saupKiho is forced to "55". For "07",
        ' the trimmed Jungno moves into Upchemyung and Piboname into Sungkiho. "08" swaps that
        ' pairing. In both of those cases Jungno and Piboname are blanked. Other types keep the
        ' copied values.
        Select Case Trim(bhR.Yuhyung)
            Case "06"
                bhR.saupKiho = "55"
            Case "07"
                bhR.Upchemyung = Trim(bhR.Jungno)
                bhR.Sungkiho = Trim(bhR.Piboname)
                bhR.Jungno = ""
                bhR.Piboname = ""
            Case "08"
                bhR.Upchemyung = Trim(bhR.Piboname)
                bhR.Sungkiho = Trim(bhR.Jungno)
                bhR.Jungno = ""
                bhR.Piboname = ""
            Case Else
        End Select
        bhR.Kwange = "5"
        bhR.Jongbl = jrR.Jongbl
        bhR.encType = WSREC.Setup237
        ' Auto is first set to 0 and replaced here, once every field is filled, by the key
        ' bhAutoSeek finds for chart, date and type.
        bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
        Call bhTableInsert(bhR)
        bhR = Nothing
    End Sub

    '''<summary>진료setting</summary>
    '''<param name="jrR">진료구조체</param> 
    '''<return>처방구조체 jn</return>
    Private Function jnRecordSetting(ByVal jrR As jrRecord) As jnRecord
        ' Only the header fields listed are copied from jr. Every other jn field keeps the value
        ' Initialize gave it.
        Dim resultR As jnRecord
        Dim jnR As jnRecord = New jnRecord
        jnR.Initialize()
        jnR.Saup = jrR.Saup
        jnR.Weibgu = jrR.Weibgu
        jnR.Chart = jrR.Chart
        jnR.Yuhyung = jrR.Yuhyung
        jnR.Jinchal = jrR.Jinchal
        jnR.saupKiho = jrR.SaupKiho
        jnR.Suname = jrR.Suname
        jnR.Jumin = jrR.Jumin
        jnR.Jungno = jrR.Jungno
        jnR.Piboname = jrR.Piboname
        jnR.Jongbl = jrR.Jongbl
        jnR.Gongje = jrR.Gongje
        jnR.Gongsang = jrR.Gongsang
        jnR.Username = jrR.Username
        resultR = jnR
        Return resultR
    End Function

    '''<summary>퇴원약조제료추가처리</summary>
    '''<param name="msR">변환년월 구조체</param>
    '''<param name="jrR">진료구조체</param> 
    '''<param name="Dup">dup</param> 
    Private Sub tewonTalmeroInsert(ByVal msR As monthSelectRecord, ByVal jrR As jrRecord, ByRef Dup As Integer)
        Dim jyR As New jyRecord
        ' Dup is ByRef and incremented before use, so the caller's counter advances and this row
        ' takes the next number. A counter starting at 0 gives 1. rIlto is later set to the same
        ' value.
        Dup += 1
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
        ' This adds a fixed item: code "00001000" with hCode "03" and mCode "22", one dose once,
        ' for jrR.teChongto total days. OrderChongto mirrors Chongto, and OrderDay mirrors the
        ' trimmed visit date.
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
        jyR.tewonYak = "1"
        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11
        jyR.rIlto = jyR.Dup
        Call jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        jyR = Nothing
    End Sub

    '''<summary>약가조회</summary>
    '''<param name="ysCode">보험코드</param> 
    '''<param name="Ymd">년월일</param>
    '''<param name="hCode">h코드 처리</param>
    '''<param name="mCode">m코드 처리</param>
    '''<param name="Wecode">위치 처리</param>
    '''<param name="Danga">단가</param>
    Private Function ysSeek(ByVal ysCode As String, ByVal Ymd As String, ByVal Yuhyung As String, ByRef hCode As String, ByRef mCode As String, _
                            ByRef Wecode As String, ByRef Danga As Double, ByRef Gu As String) As Boolean
        ' This takes the newest jk price row effective on or before Ymd (ORDER BY jk_ymd DESC with
        ' LIMIT 1). When nothing matches, it returns False and leaves every ByRef output
        ' untouched.
        Dim wkSQL As String = " SELECT ys_hmcode, ys_yewe, jk_bodanga, jk_jbdanga, jk_ildanga FROM ys, jk "
        wkSQL = wkSQL & " WHERE ys_code = jk_code "
        wkSQL = wkSQL & " AND ys_code = '" & sqlText(ysCode) & "' "
        wkSQL = wkSQL & " AND jk_ymd <= '" & sqlText(Ymd) & "' "
        wkSQL = wkSQL & " ORDER BY jk_ymd DESC "
        wkSQL = wkSQL & " LIMIT 1 "
        Dim dt As DataTable = pelnodexModCommon.modCommon.My_SELECT(pelnodexModCommon.modCommon.myCon, wkSQL, pelnodexModCommon.modCommon.WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Return False
        End If
        ' ys_hmcode is split by position. Characters 1-2 go to hCode and characters 3-4 to mCode,
        ' so "0322" gives "03" and "22". A shorter value yields shorter or empty codes.
        hCode = Microsoft.VisualBasic.Left(Trim(dt.Rows(0).Item("ys_hmCode") & ""), 2)
        mCode = Mid(Trim(dt.Rows(0).Item("ys_hmCode") & ""), 3, 2)
        Wecode = Trim(dt.Rows(0).Item("ys_yewe") & "")
        Danga = 0
        ' The price starts from jk_bodanga. Yuhyung "06" switches it to jk_ildanga and "07" to
        ' jk_jbdanga. Gu "2" is checked last, so it forces jk_ildanga whatever the type. A
        ' non-numeric column leaves 0, and CSng narrows the value to Single precision before it is
        ' stored in the Double.
        If IsNumeric(dt.Rows(0).Item("jk_bodanga") & "") Then Danga = CSng(dt.Rows(0).Item("jk_bodanga"))
        If Trim(Yuhyung) = "06" Then
            Danga = 0
            If IsNumeric(dt.Rows(0).Item("jk_ildanga") & "") Then Danga = CSng(dt.Rows(0).Item("jk_ildanga"))
        End If
        If Trim(Yuhyung) = "07" Then
            Danga = 0
            If IsNumeric(dt.Rows(0).Item("jk_jbdanga") & "") Then Danga = CSng(dt.Rows(0).Item("jk_jbdanga"))
        End If
        If Trim(Gu) = "2" Then
            Danga = 0
            If IsNumeric(dt.Rows(0).Item("jk_ildanga") & "") Then Danga = CSng(dt.Rows(0).Item("jk_ildanga"))
        End If

        dt = Nothing
        Return True
    End Function

    '''<summary>jk추가처리</summary>
    '''<param name="ysCode">보험코드</param> 
    '''<param name="Jkymd">년월일</param>
    '''<param name="yCode">y코드 처리</param>
    '''<param name="Yakgu">약구분처리</param>
    '''<param name="usrGasan">유저가산</param>
    '''<param name="boDanga">보험단가</param>
    '''<param name="jbDanga">자보단가</param>
    '''<param name="ilDanga">일반단가</param>
    Private Sub jkAddInsert(ByVal ysCode As String, ByVal Jkymd As String, ByVal yCode As String, ByVal Yakgu As String, ByVal usrGasan As String, _
                                ByVal boDanga As Double, ByVal jbDanga As Double, ByVal ilDanga As Double)
        ' The earliest existing jk row for the code dated on or after Jkymd serves as a template.
        ' It is re-dated to Jkymd and given the new prices. If no such row exists, nothing is
        ' inserted.
        Dim SQL As String = " SELECT * FROM jk "
        SQL = SQL & " WHERE jk_code = '" & sqlText(ysCode) & "' "
        SQL = SQL & " AND jk_ymd >= '" & sqlText(Jkymd) & "' "
        SQL = SQL & " ORDER BY jk_ymd ASC "
        SQL = SQL & " LIMIT 1 "
        Dim dt As DataTable = pelnodexModCommon.modCommon.My_SELECT(pelnodexModCommon.modCommon.myCon, SQL, pelnodexModCommon.modCommon.WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If
        Dim jkR As New JkRecord
        jkR = jkReadFromDr(dt.Rows(0))
        jkR.Ymd = Jkymd
        jkR.BoDanga = boDanga
        jkR.jbDanga = jbDanga
        jkR.ilDanga = ilDanga
        ' A zero jbDanga or ilDanga is derived from boDanga using a six-character percentage
        ' setting. Characters 1-3 are used normally, and characters 4-6 are used when usrGasan is
        ' "2". For example, JaboPer "120130" with boDanga 1000 gives 1200, or 1300 with usrGasan
        ' "2". Those three characters must be numeric, or CDbl throws.
        If jbDanga = 0 Then
            If Trim(usrGasan) = "2" Then
                jkR.jbDanga = boDanga * (CDbl(Mid(WSREC.JaboPer, 4, 3)) / 100)
            Else
                jkR.jbDanga = boDanga * (CDbl(Microsoft.VisualBasic.Left(WSREC.JaboPer, 3)) / 100)
            End If
        End If
        If ilDanga = 0 Then
            If Trim(usrGasan) = "2" Then
                jkR.ilDanga = boDanga * (CDbl(Mid(WSREC.IlbanPer, 4, 3)) / 100)
            Else
                jkR.ilDanga = boDanga * (CDbl(Microsoft.VisualBasic.Left(WSREC.IlbanPer, 3)) / 100)
            End If
        End If
        ' These columns are reset so the template row's values do not carry over. They stay at
        ' these defaults unless the yakgaSeekFromJk lookup below runs.
        jkR.Tejang = 0
        jkR.Dur = ""
        jkR.Age = ""
        jkR.AgeDanwi = ""
        jkR.BoKDanga = 0

        ' Trim(Yakgu) > "2" compares strings, not numbers. Single characters "3" and above pass,
        ' but "10" fails because "1" sorts before "2". The lookup also needs a non-blank yCode.
        If Trim(Yakgu) > "2" And Trim(jkR.yCode) <> "" Then yakgaSeekFromJk(jkR.yCode, jkR.Ymd, jkR.Tejang, jkR.Dur, jkR.Age, jkR.AgeDanwi, jkR.BoKDanga)

        Call jkTableInsert(jkR)
        dt = Nothing
        jkR = Nothing
    End Sub

    '''<summary> 용법별 회수처리</summary>
    '''<param name="Yongbup">용법</param> 
    '''<return>회수</return>
    Private Function yongbupHaesuSeek(ByVal Yongbup As String) As Integer
        ' This counts the '1' characters anywhere in the string. "1101" gives 3, and a string
        ' without any '1' gives 0.
        Dim haesu As Integer = 0
        Dim i As Integer

        For i = 1 To Len(Yongbup)
            If Mid(Yongbup, i, 1) = "1" Then haesu += 1
        Next
        Return haesu
    End Function

    '''<summary> 회수처리</summary>
    '''<param name="Sungbun">성분</param> 
    '''<param name="Ilto">일투</param>
    '''<param name="Yongbup">용법</param>
    '''<return>회수 count</return>
    Private Function yHaesuSeek(ByVal Sungbun As String, ByVal Ilto As Double, ByVal Yongbup As String) As Integer
        ' The count of '1' flags in Yongbup wins whenever it is non-zero. Otherwise, characters
        ' 8-9 of Sungbun equal to "LQ", "SS" or "SY" give 1. Failing that, the count comes from
        ' Ilto: 3 when myMod by 3 is 0, which is tested before 2, so a value passing both tests
        ' gives 3; then 2; else 1.
        Dim haesu As Integer = 0
        If Trim(Yongbup) <> "" Then haesu = yongbupHaesuSeek(Yongbup)
        If haesu = 0 Then
            Select Case UCase(Mid(Sungbun, 8, 2))
                Case "LQ", "SS", "SY"
                    Return 1
            End Select
            If myMod(Ilto, 3) = 0 Then
                haesu = 3
            ElseIf myMod(Ilto, 2) = 0 Then
                haesu = 2
            Else
                haesu = 1
            End If
            Return haesu
        Else
            Return haesu
        End If
    End Function

    '''<summary>jr구조체 set</summary>
    '''<param name="jrR">진료구조체</param>
    '''<param name="msR">변환년월 구조체</param>
    '''<param name="bjR">원본 진료 구조체</param>
    '''<param name="drR">row</param> 
    '''<param name="Weibgu">외래입원</param>
    Private Function jrStructureSetting(ByRef jrR As jrRecord, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, _
                                        ByVal drR As System.Data.DataRow, ByVal Weibgu As String) As Boolean
        ' jrR is ByRef, and the row this method inserts, including its Auto, is what the caller
        ' later copies into detail rows. The return value is always True.
        jrR.Initialize()
        jrR.Auto = 0
        jrR.Saup = Trim(selR.Saup)
        jrR.Weibgu = Trim(Weibgu)
        jrR.Chart = bjR.Chart

        jrR.Gongsang = "0"

        jrR.Jongbl = bjR.Part
        ' The hyphenated year-month-day string becomes eight digits. Dd then takes characters 7-8,
        ' the day.
        jrR.Ymd = Replace(bjR.Yymmdd, "-", "")
        jrR.Dd = Mid(jrR.Ymd, 7, 2)
        jrR.Jinchal = brainJinchalSeek(bjR.ID, "", "")
        ' For Weibgu "2", home status "1" gives "B", or "C" when Juya is "1". Otherwise the source
        ' code maps as follows: "0" or "1" gives "1" ("3" with Juya), "2" gives "2" ("4" with
        ' Juya), "3" gives "9", "4" gives "A", and anything else gives "7". Every other Weibgu is
        ' fixed at "1".
        If Weibgu = "2" Then
            If Trim(bjR.homeTend) = "1" Then '거동상태가 재택
                jrR.Chojae = "B"
                If Trim(bjR.Juya) = "1" Then
                    jrR.Chojae = "C"
                End If
            Else
                Select Case Trim(bjR.Chojae)
                    Case "0", "1"
                        jrR.Chojae = "1"
                        If Trim(bjR.Juya) = "1" Then jrR.Chojae = "3"
                    Case "2"
                        jrR.Chojae = "2"
                        If Trim(bjR.Juya) = "1" Then jrR.Chojae = "4"
                    Case "3"
                        jrR.Chojae = "9"
                    Case "4"
                        jrR.Chojae = "A"
                    Case Else
                        jrR.Chojae = "7"
                End Select
            End If
        Else
            jrR.Chojae = "1"
        End If

        jrR.Kwamok = doctorKwamokSeek(jrR.Jinchal, jrR.Ymd)

        ' For Weibgu "1", Time is fixed at "1200" and Yewe at "*". IIf evaluates both branches, so
        ' Val(bjR.Bunup) still runs in that case, and its numeric result is converted to text
        ' under Option Strict Off.
        jrR.Time = IIf(Weibgu = "1", "1200", bjR.Time)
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
        jrR.ChkTime = 0
        jrR.Username = ""
        jrR.Etc9 = jrR.Jinchal

        jrR.teChongto = 0
        ' SaupKiho, jungno and piboname are cleared before they are handed to brainYuhyungSeek and
        ' InjukSeek below.
        jrR.SaupKiho = ""
        jrR.jungno = ""
        jrR.piboname = ""
        jrR.Yewe = IIf(Weibgu = "1", "*", Val(bjR.Bunup))
        jrR.Yuhyung = brainYuhyungSeek(bjR.Part, True, bjR.tPrt, jrR.Jongbl, jrR.SaupKiho, jrR.Gongsang)
        jrR.SisulKiho = ""
        jrR.sjGubun = "0"
        jrR.Stat = "0"
        jrR.Simsa = "0"
        jrR.Gongdong = "0"
        jrR.Caltext = ""
        jrR.sjHuhyu = ""
        Call InjukSeek(jrR.Chart, jrR.Yuhyung, jrR.Ymd, jrR.SaupKiho, jrR.Suname, jrR.Jumin, jrR.jungno, jrR.piboname, jrR.Jongbl, jrR.Sex, jrR.birthDay)
        docMeonheoSeek(jrR.Jinchal, jrR.Ymd, jrR.Etc10, jrR.Etc11)
        ' Age must be computed after InjukSeek, which fills birthDay. Only the first three
        ' characters of AgeCalculate's result are parsed by Val.
        jrR.Age = Val(Microsoft.VisualBasic.Left(AgeCalculate(jrR.Ymd, jrR.birthDay), 3))
        jrR.encType = WSREC.Setup237
        ' The key for this chart, date, doctor and type is looked up before the insert and used as
        ' Auto. If it comes back 0, it is looked up again after jrTableInsert, so jrR carries the
        ' written row's key whenever the lookup can find it.
        jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        Call jrTableInsert(msR.jinryoDbName, msR.jrTable, jrR)
        If jrR.Auto = 0 Then jrR.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)

        Return True
    End Function

#Region "진료conv"

    '''<summary>입원/원외진료변환시 진료</summary>
    '''<param name="msR">변환년월 구조</param>
    '''<param name="bjR">원본 진료 구조</param>
    '''<param name="jrR">진료구조</param>
    '''<param name="Dup">jc dup</param>
    Private Function ibwonJcConv(ByVal mscon As SqlConnection, ByVal msR As monthSelectRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord, ByRef Dup As Integer) As Boolean
        ' The source is queried by hid, cham, the hyphenated Yymmdd as stored in the source rather
        ' than the stripped Ymd, and tPrt. Only quotes are doubled here, since SQL Server does not
        ' treat backslash as an escape the way sqlText assumes.
        Dim SQL As String = " SELECT * FROM " & tblR.ichbTbl & "  "
        SQL += vbLf & " WHERE ichb_hid = '" & Replace(bjR.hid & "", "'", "''") & "' "
        SQL += vbLf & " AND ichb_cham = '" & Replace(bjR.Cham & "", "'", "''") & "' "
        SQL += vbLf & " AND ichb_in_date = '" & Replace(bjR.Yymmdd & "", "'", "''") & "' "
        SQL += vbLf & " AND ichb_tprt = '" & Replace(bjR.tPrt & "", "'", "''") & "' "

        Dim dt As DataTable = MSSQL_SELECT(mscon, SQL, "")
        ' With no source rows, the method returns False before touching Dup, so the caller's
        ' counter is unchanged.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Return False
        End If


        Dim jcR As New jcRecord
        Dim dr As DataRow
        ' Each row with a non-blank ichb_ref1 becomes one jc note row under code "MX999" and takes
        ' the next Dup. Blank rows are skipped without consuming a number. jcR is reused and
        ' re-Initialized for every row, and the method returns True even when all rows are blank.
        For Each dr In dt.Rows
            If Trim(Trim(dr.Item("ichb_ref1") & "")) <> "" Then
                Dup += 1
                jcR.Initialize()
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
                jcR.Chamgo = GetStr(Trim(dr.Item("ichb_ref1") & ""), 0)
                jcR.Username = ""
                Call jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
            End If
        Next

        dt = Nothing
        Return True
    End Function

#End Region


    '''<summary>itymd Search</summary>
    '''<param name="Chart">등록번호</param>
    '''<param name="IbYmd">Ibymd</param>
    '''<param name="Teymd">퇴원년월</param>
    Private Sub TewonYmdSearch(ByVal Chart As String, ByVal IbYmd As String, ByRef Teymd As String)
        ' Teymd is cleared first, so a chart and admission date with no it row return "". With
        ' several matches, only the first row returned is used, and the query sets no order.
        Teymd = ""
        Dim SQL As String = " SELECT * FROM it "
        SQL = SQL & " WHERE it_chart = '" & sqlText(Chart) & "' "
        SQL = SQL & " AND it_ibymd = '" & sqlText(IbYmd) & "' "
        Dim dt As DataTable = pelnodexModCommon.modCommon.My_SELECT(pelnodexModCommon.modCommon.myCon, SQL, "")
        If dt.Rows.Count > 0 Then
            Teymd = Trim(dt.Rows(0).Item("it_teymd") & "")
        End If
        dt = Nothing
    End Sub

    '''<summary>MySQL 문자열 리터럴용 값 변환</summary>
    '''<param name="value">값</param>
    Private Function sqlText(ByVal value As Object) As String
        ' Null or Nothing becomes "" through the concatenation. Backslashes are doubled and single
        ' quotes doubled, so O'Re\x becomes O''Re\\x. Neither replacement introduces the other's
        ' character, so the order of the two does not matter.
        Return Replace(Replace(value & "", "\", "\\"), "'", "''")
    End Function

End Class
