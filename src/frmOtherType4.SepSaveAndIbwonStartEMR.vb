' Converts one month's inpatient order headers into the program's own treatment records, and also
' builds the assessment and drug-list rows kept beside them. ibwonStartEMR reads the header rows
' in patient, admission, date and doctor order. It fills the shared brainJR and jrR records for
' each row, then calls the conversion routines once per patient-date-doctor, once per
' patient-date, and once per row. SEPSave and specifySave copy fields from a brainADRRecord plus
' the two treatment records, look up the next Auto key, and insert one row. The other helpers add
' a fixed fee line, map order rows, and pick meal codes by patient type.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Imports MySql.Data.MySqlClient
Imports cspModCommon.modCommon
Imports cspModComRecord.modComRecord
Imports milaVia.modOtherStructure
Imports milaVia.modOtherConversion
Imports cspCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Yes/no answers sit at the odd positions 1, 3, 5, 7 and 9 of Content. Each flag starts at "0"
    ''' and becomes "1" only for "Y" or "y". For example, Content "Y,n,y,N,Y,..." gives Q1=1, Q21=0,
    ''' Q22=1, Q23=0 and Q24=1.
    ''' </summary>
    Private Sub SEPSave(ByVal baR As brainADRRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord)
        Dim sepR As New sepRecord

        sepR.Auto = "0"
        sepR.Chart = jrR.Chart
        sepR.Yuhyung = jrR.Yuhyung
        sepR.Ibymd = bjR.Ibymd
        sepR.Startymd = bjR.Startymd
        sepR.Suname = jrR.Suname
        sepR.Sex = jrR.Sex
        sepR.Nai = jrR.Age
        sepR.Jumin = jrR.Jumin
        sepR.Byungsil = bjR.bsCode

        sepR.Q1 = "0"
        If UCase(HMid(baR.Content, 1, 1, False)) = "Y" Then sepR.Q1 = "1"
        sepR.Q21 = "0"
        If UCase(HMid(baR.Content, 3, 1, False)) = "Y" Then sepR.Q21 = "1"
        sepR.Q22 = "0"
        If UCase(HMid(baR.Content, 5, 1, False)) = "Y" Then sepR.Q22 = "1"
        sepR.Q23 = "0"
        If UCase(HMid(baR.Content, 7, 1, False)) = "Y" Then sepR.Q23 = "1"
        sepR.Q24 = "0"
        If UCase(HMid(baR.Content, 9, 1, False)) = "Y" Then sepR.Q24 = "1"

        ' The 8-character date starts at position 11, just after the five answer slots.
        sepR.Ymd = HMid(baR.Content, 11, 8, False)
        sepR.Doctor = baR.cons_Dctr
        sepR.Tester = baR.cons_Name
        sepR.inUser = baR.User
        sepR.inDate = baR.write_Date
        sepR.encType = WSREC.Setup237

        ' Auto is replaced by a lookup on chart, type, admission date and start date, so those
        ' four fields must be set before this call. The "0" set above is never stored.
        sepR.Auto = sepAutoSeek(sepR.Chart, sepR.Yuhyung, sepR.Ibymd, sepR.Startymd)
        sepTableInsert(sepR)
    End Sub

    ''' <summary>
    ''' Always returns True; nothing here checks whether the insert succeeded. Unlike SEPSave, the
    ''' whole Content goes into lineText unparsed, and Ymd comes from edit_Date rather than from the
    ''' content.
    ''' </summary>
    Private Function specifySave(ByVal baR As brainADRRecord, ByVal bjR As brainJinryoRecord, ByVal jrR As jrRecord, ByVal Index As Integer) As Boolean
        Dim ldlR As ltcDrgListRecord = Nothing

        ldlR.Initialize()

        ldlR.Version = "090"
        ldlR.Saup = jrR.Saup
        ldlR.Chart = jrR.Chart
        ldlR.Yuhyung = jrR.Yuhyung
        ldlR.Ibymd = bjR.Ibymd
        ldlR.Fibymd = bjR.Ibymd
        ldlR.Startymd = bjR.Startymd
        ldlR.Jinchal = jrR.Jinchal
        ldlR.Index = Index
        ldlR.Suname = jrR.Suname
        ldlR.Jumin = jrR.Jumin
        ldlR.Sex = jrR.Sex
        ldlR.Nai = jrR.Age
        ldlR.Byungsil = bjR.bsCode
        ldlR.Ymd = baR.edit_Date
        ' Type "08" uses the site's SYoyangNo with "0" appended; every other type uses Yoyangno.
        ' Both come from the WKSREC entry indexed by Saup.
        If Trim(ldlR.Yuhyung) = "08" Then
            ldlR.YoyangKiho = WKSREC(ldlR.Saup).SYoyangNo & "0"
        Else
            ldlR.YoyangKiho = WKSREC(ldlR.Saup).Yoyangno
        End If
        ldlR.lineText = baR.Content

        ldlR.Doctor = baR.cons_Dctr
        ldlR.Tester = baR.cons_Name
        ldlR.inUser = baR.User
        ldlR.inDate = baR.write_Date
        ldlR.encType = WSREC.Setup237

        ' The Auto lookup is also keyed by Saup and Index, so several list rows can exist for the
        ' same stay.
        ldlR.Auto = ldlAutoSeek(ldlR.Saup, ldlR.Chart, ldlR.Yuhyung, ldlR.Ibymd, ldlR.Startymd, ldlR.Index)
        ldlTableInsert(ldlR)

        specifySave = True
    End Function

    ''' <summary>
    ''' Dup is ByRef and is raised before use, so each call takes the caller's next line number and
    ''' leaves the counter advanced. For example, Dup=3 inserts a line with Dup 4 and rIlto 4, and
    ''' the caller then sees 4.
    ''' </summary>
    Private Sub tewonTalmeroInsert(ByVal msR As monthSelectRecord, ByVal jrR As jrRecord, ByRef Dup As Integer)
        Dim jyR As New jyRecord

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
        ' Daily dose 1 and frequency 1. The total comes from jrR.teChongto, and OrderChongto
        ' mirrors it.
        jyR.Ilto = 1
        jyR.Haesu = 1
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"

        ' The Etc slots shift by one: Etc9 takes jrR.Etc10 and Etc10 takes jrR.Etc11.
        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11

        jyR.rIlto = jyR.Dup
        jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        jyR = Nothing
    End Sub

    ''' <summary>
    ''' Returns False only when the query finds no rows. Otherwise it returns True before the loop
    ''' starts, whatever the per-row conversions do.
    ''' </summary>
    Private Function ibwonStartEMR(ByVal msCon As SqlConnection, ByVal ocsCon As SqlConnection, ByVal msR As monthSelectRecord, Optional ByVal oHanbang As Boolean = False, Optional ByVal ldrgConv As Boolean = False) As Boolean
        Dim mssql As String
        Dim DataTable As DataTable
        Dim brainJR As New brainJinryoRecord
        Dim jrR As New jrRecord
        Dim jnR As New jnRecord
        Dim mQty As Integer, mCnt As Integer
        Dim cSYmd As String = "", bSYmd As String = ""
        Dim bEYmd As String = ""
        Dim Kijun As Integer, iClass As Integer
        Dim sameFlag As Boolean = False
        Dim cJClass As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        mssql = " SELECT a.* FROM oijub a , brwonmu..wdctr b "
        mssql = mssql & vbLf & " WHERE a.ijub_dctr = b.dctr_key "

        ' dctr_gwam is compared as a string against '80'. oHanbang picks the doctors at or above
        ' it; the default picks those below.
        If oHanbang = False Then
            mssql = mssql & vbLf & " AND b.dctr_gwam < '80' "
        Else
            mssql = mssql & vbLf & " AND b.dctr_gwam >= '80' "
        End If

        ' Single quotes in the period bounds are doubled before being put into the SQL text.
        mssql = mssql & vbLf & " AND a.ijub_date >= '" & Replace(msR.Fymd, "'", "''") & "' "
        mssql = mssql & vbLf & " AND a.ijub_date <= '" & Replace(msR.Lymd, "'", "''") & "' "
        ' The change checks in the loop assume rows for one patient and date arrive together,
        ' which this sort ensures.
        mssql = mssql & vbLf & " ORDER BY a.ijub_cham ASC, a.ijub_in_date ASC, a.ijub_date ASC, a.ijub_dctr ASC "

        DataTable = MSSQL_SELECT(ocsCon, mssql, "")
        If DataTable.Rows.Count < 1 Then
            DataTable = Nothing
            ibwonStartEMR = False
            Exit Function
        End If

        ' Loaded once, before the loop, so the per-row conversions can use it.
        DllReflection("pelnodexCalculate.dll", "clsCalculate")
        ibwonStartEMR = True
        mQty = DataTable.Rows.Count : mCnt = 0

        For Each ktReader As DataRow In DataTable.Rows
            ' Yields to the UI on each row, so the status label and progress bar repaint during a
            ' long run.
            Application.DoEvents()

            mCnt = mCnt + 1

            brainJR.Initialize()
            brainJR.Cham = Trim(ktReader.Item("ijub_cham") & "")
            brainJR.Yymmdd = Trim(ktReader.Item("ijub_date") & "")
            brainJR.ID = Trim(ktReader.Item("ijub_dctr") & "")
            brainJR.Orgm = Trim(ktReader.Item("ijub_orgm") & "")
            brainJR.Jeung = Trim(ktReader.Item("ijub_jeung") & "")
            brainJR.Dae = Trim(ktReader.Item("ijub_dae") & "")
            brainJR.Part = Trim(ktReader.Item("ijub_tprt") & "")
            brainJR.Bohoja = Trim(ktReader.Item("ijub_Bohoja") & "")
            brainJR.Juya = Trim(ktReader.Item("ijub_Juya") & "")
            brainJR.Time = Trim(ktReader.Item("ijub_time") & "")
            brainJR.mCode = ""
            brainJR.Preg = Trim(ktReader.Item("ijub_Preg") & "")

            brainJR.Chart = brainChartSeek(brainJR.Cham)
            brainJR.Ibymd = Trim(ktReader.Item("ijub_in_date") & "")
            brainJR.teChongto = ktReader.Item("ijub_out_yak")
            brainJR.bPart = brainPartSeek(msCon, brainJR.Orgm)

            ' Fills jrR from the current row. It must run first, because the Startymd and bsCode
            ' lookups read jrR.Chart, jrR.Yuhyung and jrR.Ymd.
            jrStructureSetting(jrR, msR, brainJR, ktReader, "1", ldrgConv)
            brainJR.Startymd = ichStartYmdSeek(jrR.Chart, brainJR.Ibymd, jrR.Yuhyung, jrR.Ymd, brainJR.Endymd, oHanbang)
            brainJR.bsCode = bsCodeSeek(myCon, jrR.Chart, brainJR.Ibymd, jrR.Ymd, "")

            ' cSYmd keys patient+date+doctor and bEYmd keys patient+date. Example: one patient
            ' with rows for doctors A and B on the same day gives two jn inserts but only one
            ' ns/vs/prog pass.
            cSYmd = brainJR.Cham & brainJR.Yymmdd & brainJR.ID
            bEYmd = brainJR.Cham & brainJR.Yymmdd
            Kijun = 0
            sameFlag = False
            ' cJClass starts empty, so the first row always enters. When ldrgConv is True, only
            ' the key advances and nothing is inserted.
            If Trim(cJClass) <> Trim(cSYmd) Then
                jnR = jnRecordSetting(jrR)
                If ldrgConv = False Then
                    jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)
                    ibwonJcConv(msCon, msR, brainJR, jrR, Kijun, oHanbang)
                End If
                cJClass = cSYmd
            End If

            If Trim(bSYmd) <> Trim(bEYmd) Then
                ' On the stay's start date, ibwonJsConv runs once and sameFlag is raised. The flag
                ' is reset on every row, so it holds only for the row that first opened that
                ' patient-date.
                If Trim(jrR.Ymd) = Trim(brainJR.Startymd) Then
                    If ldrgConv = False Then ibwonJsConv(msCon, msR, brainJR, jrR)
                    sameFlag = True
                End If

                If ldrgConv = False Then
                    nsConvOne(ocsCon, brainJR, jrR)
                    vsConvOne(ocsCon, brainJR, jrR)
                    progConvOne(ocsCon, brainJR, jrR)
                End If

                bSYmd = Trim(bEYmd)
            End If

            motherForm.lblinfosub.Text = "입원진료내역변환 =>  변환년월" & Format(Val(msR.Ym), "0000년 00월") _
                & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") _
                & " 자료 변환중..."

            ' kbConv runs only for non-oHanbang runs, and only when iClass is positive after
            ' ibwonJyConvEMR.
            If ldrgConv = False Then
                ibwonJyConvEMR(msCon, ocsCon, msR, brainJR, jrR, iClass, oHanbang)
                If oHanbang = False And iClass > 0 Then kbConv(msCon, msR, brainJR, jrR, iClass)
            End If

            ' Unlike the steps above, this does not check ldrgConv, so it also runs in
            ' drug-list-only mode.
            If oHanbang = False And sameFlag = True Then adrgConv(msCon, brainJR, jrR)

            With motherForm.barSub
                ' For example, 3 of 8 rows gives 37.5, which CLng rounds to 38.
                .Value = CLng(mCnt / mQty * 100)
                .Text = .Value & " %"
            End With
        Next

        DataTable = Nothing
    End Function

    ''' <summary>
    ''' Text columns are joined with "" to turn DBNull into an empty string and then trimmed.
    ''' Numeric columns are assigned as read, relying on late conversion under Option Strict Off.
    ''' </summary>
    Private Function ijamReadFromDr(ByVal dR As DataRow) As ijamRecord
        Dim rtnVal As New ijamRecord

        rtnVal.Initialize()
        rtnVal.Cham = Trim(dR.Item("ijam_cham") & "")
        rtnVal.in_Date = Trim(dR.Item("ijam_in_date") & "")
        rtnVal.nDate = Trim(dR.Item("ijam_date") & "")
        rtnVal.tPrt = Trim(dR.Item("ijam_tprt") & "")
        rtnVal.Dctr = Trim(dR.Item("ijam_dctr") & "")
        rtnVal.Cnt = dR.Item("ijam_cnt")
        rtnVal.Dept = Trim(dR.Item("ijam_dept") & "")
        rtnVal.Gubun = Trim(dR.Item("ijam_gubun") & "")
        rtnVal.Code = Trim(dR.Item("ijam_code") & "")
        rtnVal.Dosaage = dR.Item("ijam_dosage")
        rtnVal.Times = dR.Item("ijam_times")
        rtnVal.Day = dR.Item("ijam_day")
        rtnVal.Bigub = Trim(dR.Item("ijam_bigub") & "")
        rtnVal.Usag = Trim(dR.Item("ijam_usag") & "")
        rtnVal.Remark = Trim(dR.Item("ijam_remark") & "")
        rtnVal.Act = Trim(dR.Item("ijam_act") & "")
        rtnVal.actDosage = dR.Item("ijam_act_dosage")
        rtnVal.actUser = Trim(dR.Item("ijam_act_user") & "")
        rtnVal.orderDate = Trim(dR.Item("ijam_order_date") & "")
        rtnVal.dctrDay = dR.Item("ijam_dctr_day")
        rtnVal.leftDay = dR.Item("ijam_left_day")
        rtnVal.Sign = Trim(dR.Item("ijam_sign") & "")
        rtnVal.Time = Trim(dR.Item("ijam_time") & "")
        rtnVal.User = Trim(dR.Item("ijam_user") & "")
        rtnVal.yakJusa = Trim(dR.Item("ijam_yakjusa") & "")
        rtnVal.actTime = Trim(dR.Item("ijam_act_time") & "")
        rtnVal.addDept = Trim(dR.Item("ijam_add_dept") & "")
        rtnVal.dcDosage = dR.Item("ijam_dc")
        rtnVal.inOut = Trim(dR.Item("ijam_inout") & "")
        rtnVal.dcRemark = Trim(dR.Item("ijam_dc_remark") & "")
        rtnVal.dept_cDateTime = Trim(dR.Item("ijam_dept_cdatetime") & "")
        rtnVal.orderCnt = dR.Item("ijam_order_cnt")

        Return rtnVal
    End Function

    ''' <summary>
    ''' Sorting by emom_s_date descending and taking Rows(0) picks the latest code row that starts
    ''' on or before Ymd. The column is chosen by patient type. eatBigubCode is cleared first and
    ''' set only for type "05". A type not listed, or no matching row, returns "".
    ''' </summary>
    Private Function eatCodeSeek(ByVal ocsCon As SqlConnection, ByVal Code As String, ByVal Ymd As String, ByVal Yuhyung As String, ByRef eatBigubCode As String) As String
        Dim mssql As String
        Dim DataTable As DataTable = Nothing
        Dim RtnVal As String = ""
        eatBigubCode = ""

        mssql = " SELECT * FROM oemom "
        mssql = mssql & " WHERE emom_key = '" & Replace(Code, "'", "''") & "' "
        mssql = mssql & " AND emom_s_date <= '" & Replace(Ymd, "'", "''") & "' "
        mssql = mssql & " ORDER BY emom_s_date DESC "

        DataTable = MSSQL_SELECT(ocsCon, mssql, "")
        If DataTable.Rows.Count < 1 Then
            DataTable = Nothing
            eatCodeSeek = ""
            Exit Function
        End If

        Select Case Yuhyung
            Case "04"
                RtnVal = Trim(DataTable.Rows(0).Item("emom_bohum") & "")
            Case "05"
                RtnVal = Trim(DataTable.Rows(0).Item("emom_boho") & "")
                eatBigubCode = Trim(DataTable.Rows(0).Item("emom_bohob") & "")
            Case "06", "09"
                RtnVal = Trim(DataTable.Rows(0).Item("emom_ilban") & "")
            Case "07"
                RtnVal = Trim(DataTable.Rows(0).Item("emom_jabo") & "")
            Case "08"
                RtnVal = Trim(DataTable.Rows(0).Item("emom_san") & "")
        End Select

        eatCodeSeek = RtnVal
    End Function

End Class
