' Converts one month's inpatient order rows from adm230t into records written through
' jnTableInsert and jyTableInsert. Rows arrive sorted so that rows sharing chart, enter sequence,
' department and order date sit together. The first row of each such group builds and inserts a jn
' record from jnR, runs ibwonJcConv, sometimes ibwonJsConv, and calls jyDateDelete. Every row that
' is not skipped then becomes one jy line that copies jnR fields. jnR, jrKeyOld and DupSeq carry
' over between rows, and motherForm's progress bar tracks the loop.
Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Imports pelnodexModCommon

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False only when the query finds no rows. Otherwise it returns True whatever the
    ''' conversion calls do.
    ''' </summary>
    Private Function ibwonStart(ByVal orCon As OracleConnection, ByVal msR As monthSelectRecord) As Boolean
        Dim ordq As DataTable, mySql As String
        Dim AdmDs As friposJinryoRecord = Nothing
        Dim jnR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord = Nothing

        Dim jnsR As pelnodexCalculateStructure.clsCalculateStructure.jnRecord = Nothing
        Dim jyR As pelnodexCalculateStructure.clsCalculateStructure.jyRecord = Nothing

        ' DupSeq numbers the jy lines inserted within the current group and goes back to zero when
        ' a new group starts.
        Dim ordqCount As Integer, ordqSeq As Integer, DupSeq As Integer = 0
        Dim jrKey As String = "", jrKeyOld As String = ""
        Dim wysR As pelnodexCalculateStructure.clsCalculateStructure.wysRecord = Nothing
        Dim orderCalc As Object = Nothing
        Dim gubun As String = ""
        Dim othercode As String = ""


        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        mySql = " SELECT * FROM adm230t "
        ' Single quotes in the range bounds are doubled before being spliced into the SQL. The
        ' deptcode test compares strings, not numbers.
        mySql = mySql & " WHERE orderdate >= '" & Replace(msR.Fymd, "'", "''") & "' "
        mySql = mySql & " AND orderdate <= '" & Replace(msR.Lymd, "'", "''") & "' "
        mySql = mySql & " AND deptcode < '50' "
        mySql = mySql & " AND ( incomflag <> '52' OR incomflag IS NULL ) "
        mySql = mySql & " AND delflag IS NULL "
        ' Grouping depends on this ordering, because each row's key is compared only with the key
        ' of the row before it.
        mySql = mySql & " ORDER BY chartno ASC, enterseq ASC, orderdate ASC, deptcode ASC, orderseq ASC "
        ordq = or_Select(orCon, mySql)
        ' An empty result exits before the calculation DLL is loaded.
        If ordq.Rows.Count < 1 Then
            ordq = Nothing
            Return False
        End If

        ' The object is late bound, which Option Strict Off allows, and is used only for
        ' ysReadFromCode.
        orderCalc = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        ibwonStart = True
        ordqCount = ordq.Rows.Count
        ordqSeq = 0

        For Each ordStr As DataRow In ordq.Rows
            Application.DoEvents()

            ordqSeq = ordqSeq + 1
            AdmDs.Initialize()
            AdmDs.orderDate = ordStr("orderdate")
            AdmDs.enterSeq = ordStr("enterseq")
            AdmDs.chartNo = Trim(ordStr("chartno") & "")
            AdmDs.deptCode = Trim(ordStr("deptcode") & "")
            AdmDs.Chart = friposChartSeek(AdmDs.chartNo)

            jrKey = AdmDs.chartNo & AdmDs.enterSeq & AdmDs.deptCode & AdmDs.orderDate
            ' On the first row jrKeyOld is empty, so the first row starts a group.
            If Trim(jrKeyOld) <> Trim(jrKey) Then   'JrNew
                jrStructureSetting(orCon, jnR, msR, AdmDs, "1")
                jnsR = jnRecordSetting(jnR)
                jnTableInsert(msR.jinryoDbName, msR.jnTable, jnsR)

                motherForm.lblinfosub.Text = "입원진료내역변환 =>  변환년월" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jnR.Chart & _
                                    " 수진자명:" & jnR.Suname & " 진료일자:" & Format(Val(jnR.Ymd), "0000년 00월 00일") & " 자료 변환중..."
                ibwonJcConv(orCon, msR, AdmDs, jnR)
                ' ibwonJsConv runs only when the first 19 characters of the key change. A group
                ' that differs only after that point reuses the earlier result.
                If Microsoft.VisualBasic.Left(jrKey, 19) <> Microsoft.VisualBasic.Left(jrKeyOld, 19) Then
                    ibwonJsConv(orCon, msR, AdmDs, jnR)
                End If
                Call jyDateDelete(msR.jinryoDbName, msR.jyTable, jnR)
                DupSeq = 0
                jrKeyOld = jrKey
            End If

            gubun = Trim(ordStr("bilClsFlag") & "")

            jyR.Initialize()
            jyR.jrAuto = jnR.Auto
            jyR.Saup = jnR.Saup
            jyR.Weibgu = jnR.Weibgu
            jyR.Chart = jnR.Chart

            jyR.Yuhyung = jnR.Yuhyung
            jyR.Jinchal = jnR.Jinchal
            jyR.Ymd = jnR.Ymd
            jyR.Dd = jnR.Dd

            jyR.ysCode = friposCodeSeek(Trim(ordStr("maCode") & ""))
            jyR.yCode = Trim(ordStr("edpscode") & "")

            ' Skipped rows jump to the progress update, so they neither insert a line nor advance
            ' DupSeq.
            Select Case UCase(Microsoft.VisualBasic.Left(jyR.yCode, 2))
                Case "AA", "AB", "KK", "AL", "J1", "J2", "J5"
                    GoTo ordqSkip_1
            End Select

            jyR.Gu = "0"
            jyR.Wecode = ""
            jyR.Ilto = 1
            ' Quantities that are not numeric default to 1. Htoyak is set only when Haesu is
            ' positive, e.g. Ilto 3 and Haesu 2 give 1.5.
            If IsNumeric(ordStr("orderqty")) Then jyR.Ilto = ordStr("orderqty")
            jyR.Haesu = 1
            If IsNumeric(ordStr("ordercnt")) Then jyR.Haesu = ordStr("ordercnt")
            jyR.Chongto = 1
            If IsNumeric(ordStr("orderday")) Then jyR.Chongto = ordStr("orderday")
            If jyR.Haesu > 0 Then jyR.Htoyak = jyR.Ilto / jyR.Haesu
            jyR.Yongbup = ""

            Select Case Trim(ordStr("priceflag") & "")
                Case "2"
                    jyR.Gu = "2"
                Case "3"
                    jyR.Gu = "3"
            End Select

            ' Gu comes from priceflag: 2 or 3 carry through, and anything else stays "0".
            wysR = orderCalc.ysReadFromCode(jyR.ysCode, jnR.Ymd, jnR.Yuhyung, jyR.Gu)

            If Trim(wysR.hCode) = "14" And Trim(wysR.mCode) = "10" Then
                GoTo ordqSkip_1
            End If

            jyR.Myung = wysR.korMyung
            ' The first two characters of the looked-up code become hCode and characters 3 to 4
            ' become mCode, e.g. "0516" gives "05" and "16".
            othercode = hmCodeSeek(gubun, Trim(ordStr("actCode") & ""))
            jyR.hCode = Microsoft.VisualBasic.Left(othercode, 2)
            jyR.mCode = Mid(othercode, 3, 2)

            jyR.Danga = 0
            If IsNumeric(ordStr("maprice")) Then jyR.Danga = ordStr("maprice")
            jyR.Jumsu = jyR.Danga
            jyR.Extendcode = ""
            jyR.Gyobu = 0
            ' Kumak is Danga times Ilto times Chongto, e.g. 1000 × 2 × 3 = 6000.
            jyR.Kumak = jyR.Danga * jyR.Ilto * jyR.Chongto
            jyR.Gumsaymd = Trim(jnR.Ymd)
            jyR.Changeymd = ""
            jyR.gsChk = "0"
            jyR.Username = ""

            ' Wecode was cleared above, so only Weibgu decides this branch.
            If Trim(jnR.Weibgu) = "1" And Trim(jyR.Wecode) = "" Then
                If IsNumeric(Trim(wysR.Yewe)) Then
                    jyR.Wecode = Trim(wysR.Yewe)
                Else
                    jyR.Wecode = "*"
                End If
            End If

            jyR.Giwang = "0"
            jyR.dpGubun = ""
            jyR.dpCode = ""
            jyR.SutakKiho = ""
            jyR.Send = ""
            jyR.bCode = ""

            jyR.jCode = ""
            jyR.Chamgo = ""
            jyR.Bs = ""
            jyR.rIlto = 0
            jyR.mIlto = 0
            jyR.lIlto = 0
            jyR.dIlto = 0
            jyR.bIlto = 0
            jyR.ybChasu = ""

            If Trim(jyR.hCode) = "05" And Trim(jyR.mCode) = "16" Then
                jyR.dpGubun = "03"
                jyR.dpCode = "01"
            ElseIf Trim(jyR.hCode) = "09" And (Trim(gubun) = "09031" Or Trim(gubun) = "09032") Then
                jyR.dpGubun = "01"
                jyR.dpCode = "01"
            End If

            ' This override runs after the dpGubun rules, so those rules saw the original hCode
            ' and mCode.
            If UCase(jyR.ysCode) = "Z99" Then
                jyR.ysCode = "00001000"
                jyR.Myung = "퇴원약조제일수"
                jyR.hCode = "03"
                jyR.mCode = "22"
            End If
            DupSeq = DupSeq + 1

            jyR.Simya = "0"
            jyR.Etc8 = jnR.Jinchal
            jyR.Etc9 = jnR.Etc10
            jyR.Etc10 = jnR.Etc11
            jyR.Dup = DupSeq
            ' DupSeq is stored both as Dup and as mIlto, replacing the zero assigned earlier.
            jyR.mIlto = jyR.Dup
            jyR.Auto = 0
            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
ordqSkip_1:
            With motherForm.barSub
                ' Progress is rows processed over the total, e.g. 3 of 8 gives 37.5, which CLng
                ' rounds to 38.
                .Value = CLng((ordqSeq / ordqCount) * 100)
                .Text = .Value & " %"
            End With
        Next

        ordq = Nothing
        orderCalc = Nothing

    End Function

End Class
