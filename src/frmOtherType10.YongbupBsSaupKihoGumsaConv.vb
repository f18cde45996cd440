' Copies reference data from a SQL Server source reached through msCon into local tables reached
' through myCon and WSREC.DBDir: usage codes into br, rooms into bs and bsbase, business codes
' into jh, and basic measurements into kc. Each conversion routine first makes sure its target
' table exists with TableExist, then reads every source row in a fixed order and stops with a
' message box if there are none. It may then clear target rows. Finally it loops over the rows,
' resetting one reused record with Initialize, filling it and passing it to the matching
' TableInsert helper. Each pass calls Application.DoEvents and updates the late-bound motherForm's
' lblInfoSub text and barSub percentage, so the form stays responsive and shows progress.
Imports System.Runtime.InteropServices    '<== API 함수 땜에 필요

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Imports System.Linq.Expressions


Imports System.Windows.Forms
Imports System.Data
Imports System.Data.Sql

Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports MySql.Data.Types

Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports cspModCommon
Imports milaVia.modOtherStructure


Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Turns every bs_cdstate row into two br rows with the same name and flags, one coded "13"
    ''' plus the source code and one coded "04" plus the source code.
    ''' </summary>
    Private Sub yongbupConv(ByVal msCon As SqlConnection)
        Dim dt As DataTable
        Dim sSql As String
        Dim tcnt As Long, ncnt As Long

        Dim br_rec As New brRecord
        Dim sNaewon As String = ""
        Dim sGubun As String = ""
        Dim sSeq As Integer
        Dim sOrgUseCode As String = ""
        Dim sUseCode As String = ""
        Dim sMyung As String = ""
        Dim sOwn As String = ""
        Dim sInj As String = ""

        Dim sGeori As String = ""
        Dim sMg As String = ""
        Dim sMl As String = ""
        Dim sN As String = ""
        Dim sS As String = ""
        Dim sAc As String = ""
        Dim sE As String = ""
        Dim sHS As String = ""

        Dim sBl As String = ""
        Dim sBe As String = ""

        ' The br table must exist before the DELETE below runs against it.
        Call TableExist(myCon, "", WSREC.DBDir, "br", True)

        sSql = " SELECT * From bs_cdstate "
        sSql = sSql & " ORDER BY cdcode "

        dt = MSSQL_SELECT(msCon, sSql, "")
        ' An empty source exits before the DELETE, so existing br rows are kept in that case.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            MsgBox("용법자료가 없습니다.!!", vbInformation, "예시회사")
            Exit Sub
        End If

        ' Only rows whose code starts with "04" or "13" are removed, so other br codes survive.
        ' This must run before the loop, or a second run would insert the same codes again.
        sSql = " DELETE FROM br "
        sSql = sSql & " WHERE LEFT(br_code, 2) IN ( '04', '13' ) "  ' 20230102 현재는 산재용법만 추가 => 추후 종합법정 등 추가될경우 이곳 수정 

        Call My_EXECUTE(myCon, sSql, WSREC.DBDir)

        ' tcnt and ncnt drive the progress percentage shown at the end of each pass.
        tcnt = dt.Rows.Count : ncnt = 0
        For Each dr As DataRow In dt.Rows
            Application.DoEvents()

            ncnt += 1
            sUseCode = Trim(dr("cdcode") & "")
            sMyung = GetStr(Trim(dr("cdname") & ""), 0)
            sSeq = Val(Trim(dr("cdseq") & ""))
            sOrgUseCode = Trim(dr("cduses") & "")
            sMg = Trim(dr("cd_m") & "")
            sMl = Trim(dr("cd_l") & "")
            sN = Trim(dr("cd_n") & "")
            sS = Trim(dr("cd_s") & "")
            sAc = Trim(dr("cd_ac") & "")
            sE = Trim(dr("cd_e") & "")
            sHS = Trim(dr("cd_hs") & "")

            sBl = Trim(dr("cd_bl") & "")
            sBe = Trim(dr("cd_be") & "")

            '20221228 수정
            sNaewon = "13"
            ' The prefix is put in front of the trimmed source code, so a cdcode of "A1" becomes
            ' "13A1".
            sGubun = sNaewon
            sInj = sGubun & sUseCode

            br_rec.Initialize()
            br_rec.Code = sInj : br_rec.Myung = sMyung
            ' Username is "1" when any of cd_ac, cd_bl or cd_be is "V", and "2" otherwise.
            br_rec.Username = IIf(sAc = "V" Or sBl = "V" Or sBe = "V", "1", "2")
            ' Toyak is four 0/1 flags. They come from cd_m or cd_ac, cd_l or cd_bl, cd_e or cd_be,
            ' and cd_hs. For example, cd_m "V" and cd_hs "V" with the others blank gives "1001".
            br_rec.Toyak = CStr(If(sMg = "V" Or sAc = "V", "1", "0") & IIf(sMl = "V" Or sBl = "V", "1", "0") & IIf(sE = "V" Or sBe = "V", "1", "0") & IIf(sHS = "V", "1", "0"))

            CType(motherForm, Object).lblInfoSub.Text = "용법자료 변환 => 용법코드:" & sInj & " 용법내용:" & br_rec.Myung

            Call brTableInsert(br_rec)

            '20230102 추가
            If Trim(sNaewon) = "13" Then
                sNaewon = "04"

                br_rec.Code = sNaewon & sUseCode
                Call brTableInsert(br_rec)
            End If

            With CType(motherForm, Object).barSub
                ' The percentage is rounded by CLng. For example, 3 of 8 rows gives 37.5, which
                ' CLng rounds to 38.
                .Value = CLng((ncnt / tcnt) * 100)
                .Text = .Value & " %"
            End With

        Next

        MsgBox("용법변환이 완료되었습니다.!!!", vbInformation, "예시회사")
    End Sub


    ''' <summary>
    ''' Adds one ward header row to bsbase. The station name defaults to the first character of Dong
    ''' followed by "병동", and a non-blank dongName replaces it.
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String, Optional ByVal dongName As String = "")
        Dim bsBase_rec As New bsBaseRecord

        bsBase_rec.Index = "0"
        bsBase_rec.Station = Dong
        bsBase_rec.Dup = 0
        bsBase_rec.Ward = ""
        bsBase_rec.stationName = Microsoft.VisualBasic.Left(Dong, 1) & "병동"
        If Trim(dongName) <> "" Then bsBase_rec.stationName = dongName
        bsBase_rec.wardName = ""
        bsBase_rec.Etc1 = ""
        bsBase_rec.Etc2 = ""
        bsBase_rec.Etc3 = ""

        Call bsBaseTableInsert(bsBase_rec)

    End Sub

    ''' <summary>
    ''' Rebuilds bs from bs_byungsil and adds a bsbase ward header each time the derived ward code
    ''' changes from the previous row.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlConnection)
        Dim dt As DataTable
        Dim sSql As String
        Dim tcnt As Integer, ncnt As Integer

        Dim bs_rec As New bsRecord
        Dim sDong As String = ""
        Dim sDongName As String = ""
        Dim sSilMyung As String = ""

        With CType(motherForm, Object)
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""
        End With

        Call TableExist(myCon, "", WSREC.DBDir, "bs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        sSql = " SELECT * FROM bs_byungsil "
        sSql = sSql & " ORDER BY bs_name ASC "

        dt = MSSQL_SELECT(msCon, sSql, "")
        If dt.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", vbInformation, "예시회사")
            dt = Nothing
            Exit Sub
        End If

        ' All of bs is cleared here, but bsbase is not, so its headers build up across runs.
        sSql = " DELETE FROM bs "
        Call My_EXECUTE(myCon, sSql, WSREC.DBDir)

        tcnt = dt.Rows.Count : ncnt = 0
        For Each dr As DataRow In dt.Rows
            Application.DoEvents()

            ncnt += 1

            sSilMyung = Trim(dr("bs_name") & "")

            bs_rec.Initialize()
            ' The ward code is Val of the first character of the room name followed by "00". For
            ' example, "305호" gives "300". A name starting with a non-digit gives "000".
            bs_rec.Dong = Val(Microsoft.VisualBasic.Left(sSilMyung, 1)) & "00"
            ' Sorting by bs_name keeps rooms that share a first character next to each other.
            ' Because of that, a header is added once for each run of rows in the same ward rather
            ' than once per room.
            If Trim(sDong) <> Trim(bs_rec.Dong) Then
                sDongName = Microsoft.VisualBasic.Left(bs_rec.Dong, 1) & "병동"
                Call bsBaseAdd(bs_rec.Dong, sDongName)
                sDong = bs_rec.Dong
            End If

            ' Val reads the leading digits of the whole name, so "305호" becomes 305 and is
            ' formatted as "0305".
            bs_rec.Sil = Format(Val(sSilMyung), "0000")
            bs_rec.Bed = Val(Trim(dr("bs_bed") & ""))
            ' Every room gets the same fixed validity range from Symd to Eymd.
            bs_rec.Symd = "19950101"
            bs_rec.Eymd = "99991231"
            bs_rec.Sex = ""
            bs_rec.Chamgo = ""
            bs_rec.Username = ""
            bs_rec.Gubun = ""
            bs_rec.Yewe = ""

            bs_rec.ysCode = ""
            bs_rec.Etc1 = ""
            ' The ward name and the untouched source room name are kept in Etc2 and Etc3.
            bs_rec.Etc2 = sDongName
            bs_rec.Etc3 = sSilMyung

            CType(motherForm, Object).lblInfoSub.Text = "병실자료 변환 (" & ncnt & "/" & tcnt & ") => 병동:" & bs_rec.Dong & " 병실:" & bs_rec.Sil


            Call bsTableInsert(bs_rec)

            With CType(motherForm, Object).barSub
                .Value = CLng((ncnt / tcnt) * 100)
                .Text = .Value & " %"
            End With


        Next

        dt = Nothing

        MsgBox("병실변환이 완료되었습니다.!!", vbInformation, "예시회사")
    End Sub

    ''' <summary>
    ''' Maps bs_society rows into jh by socgb group. Nothing is deleted from jh first, so existing
    ''' rows stay.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlConnection)
        Dim dt As DataTable
        Dim sSql As String
        Dim tcnt As Integer, ncnt As Integer

        Dim jh_rec As New jhRecord

        Dim sOrgGubun As String = ""

        With CType(motherForm, Object)
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""
        End With

        Call TableExist(myCon, "", WSREC.DBDir, "jh", True)

        sSql = " SELECT * FROM bs_society "
        sSql = sSql & " ORDER BY socgb ASC, soccd ASC  "

        dt = MSSQL_SELECT(msCon, sSql, "")
        If dt.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", vbInformation, "예시회사")
            dt = Nothing
            Exit Sub
        End If

        tcnt = dt.Rows.Count : ncnt = 0
        For Each dr As DataRow In dt.Rows
            Application.DoEvents()

            ncnt += 1

            jh_rec.Initialize()
            jh_rec.saupKiho = Trim(dr("soccd") & "")
            jh_rec.saupMyung = SqlStr(Trim(dr("socname") & ""), 0)


            ' 0 : 국군 1 : 자동차보험 2 : 일반보험 3 : 기초보호자보험 4 : 의료보호환자 5 : 업무상재해 6 : 기타
            sOrgGubun = Trim(Trim(dr("socgb") & ""))
            ' Groups "1" and "2" map to "04", group "3" maps to "05", and group "4" maps to "08"
            ' or "09". Any other group leaves Yuhyung empty.
            Select Case sOrgGubun
                Case "1", "2"
                    jh_rec.Yuhyung = "04"  ' 자동차
                Case "3"
                    jh_rec.Yuhyung = "05"   'COMPANY
                Case "4"
                    ' Within group "4", only business code "100" maps to "09", and every other
                    ' code maps to "08".
                    If Trim(jh_rec.saupKiho) = "100" Then    '의료보호1종
                        jh_rec.Yuhyung = "09"
                    Else
                        jh_rec.Yuhyung = "08"
                    End If

                Case Else
                    jh_rec.Yuhyung = ""
            End Select

            jh_rec.Hal = ""
            jh_rec.Username = ""
            jh_rec.Fax = ""
            jh_rec.Etc1 = ""
            If Trim(jh_rec.Yuhyung) = "07" Then jh_rec.Etc1 = jh_rec.saupKiho
            jh_rec.Etc2 = ""
            jh_rec.Etc3 = ""

            CType(motherForm, Object).lblInfoSub.Text = "사업장기호 자료변환 (" & ncnt & "/" & tcnt & ") => 사업기호:" & jh_rec.saupKiho & " 사업명칭:" & jh_rec.saupMyung

            ' A row is inserted only when Yuhyung is set, and a "05" row is inserted only when its
            ' code is exactly 7 characters. So "1234567" is kept and "12345" is skipped, while
            ' rows with an empty Yuhyung are always skipped.
            If Trim(jh_rec.Yuhyung) <> "" AndAlso Not (Trim(jh_rec.Yuhyung) = "05" And Not jh_rec.saupKiho.Length = 7) Then Call jhTableInsert(jh_rec)

            With CType(motherForm, Object).barSub
                .Value = CLng((ncnt / tcnt) * 100)
                .Text = .Value & " %"
            End With


        Next

        dt = Nothing


        MsgBox("변환이 완료되었습니다.!!", vbInformation, "예시회사")

    End Sub

    Private Sub sjcConv(ByVal msCon As SqlConnection)

    End Sub


    ''' <summary>
    ''' Copies bs_helth measurements into kc. It first registers the seven field names that Kc_1 to
    ''' Kc_7 hold.
    ''' </summary>
    Private Sub kichoGumsaConv(ByVal msCon As SqlConnection)

        Dim sSql As String
        Dim dt As DataTable
        Dim tcnt As Integer, ncnt As Integer

        Dim kc_rec As New kichoRecord
        Dim iChartNo1 As Integer, iChartNo2 As Integer

        With CType(motherForm, Object)
            .barSub.Value = 0
            .lblInfoMain.Text = ""
            .lblInfoSub.Text = ""
        End With

        Call TableExist(myCon, "", WSREC.DBDir, "kc", True)

        ' Setup codes "042" to "048" follow the same order as the columns copied into Kc_1 to
        ' Kc_7.
        Call setupTableInsert("00", "042", "HEIGHT")
        Call setupTableInsert("00", "043", "WEIGHT")
        Call setupTableInsert("00", "044", "HIGBP")
        Call setupTableInsert("00", "045", "ROWBP")
        Call setupTableInsert("00", "046", "PULSE")
        Call setupTableInsert("00", "047", "BGLUCOS")
        Call setupTableInsert("00", "048", "AGLUCOS")

        sSql = " SELECT * FROM bs_helth "
        sSql = sSql & " ORDER BY comdate ASC, chartno1 ASC, chartno2 ASC "
        dt = MSSQL_SELECT(msCon, sSql, "")
        If dt.Rows.Count < 1 Then
            MsgBox("기초검사 자료가 없습니다.!!", vbInformation, "예시회사")
            dt = Nothing
            Exit Sub
        End If

        tcnt = dt.Rows.Count : ncnt = 0

        For Each dr As DataRow In dt.Rows
            Application.DoEvents()

            ncnt += 1

            iChartNo1 = dr("chartno1")
            iChartNo2 = dr("chartno2")

            kc_rec.Initialize()
            ' The two chart-number parts are combined by kcomChartMake into a single chart key.
            kc_rec.Chart = kcomChartMake(iChartNo1, iChartNo2)
            ' Dashes are removed from comdate, so a yyyy-mm-dd value becomes yyyymmdd. The time is
            ' fixed at "0000".
            kc_rec.Ymd = Replace(Trim(dr("comdate") & ""), "-", "")
            kc_rec.kcTime = "0000"
            kc_rec.Kc_1 = Trim(dr("Height") & "")
            kc_rec.Kc_2 = Trim(dr("Weight") & "")
            kc_rec.Kc_3 = Trim(dr("Higbp") & "")
            kc_rec.Kc_4 = Trim(dr("Rowbp") & "")
            kc_rec.Kc_5 = Trim(dr("Pulse") & "")
            kc_rec.Kc_6 = Trim(dr("Bglucos") & "")
            kc_rec.Kc_7 = Trim(dr("Aglucos") & "")


            ' Rows whose chart key comes back blank are skipped, and the progress bar is not
            ' updated for them, so it can stop short of 100.
            If Trim(kc_rec.Chart) <> "" Then
                CType(motherForm, Object).lblInfoSub.Text = "기초검사 변환 (" & ncnt & "/" & tcnt & ") => 차트번호:" & kc_rec.Chart
                Call kcTableInsert(kc_rec)

                With CType(motherForm, Object).barSub
                    .Value = CLng((ncnt / tcnt) * 100)
                    .Text = .Value & " %"
                End With

            End If

        Next

        dt = Nothing

        MsgBox("기초검사 변환이 완료되었습니다.!!", vbInformation, "예시회사")

    End Sub


End Class
