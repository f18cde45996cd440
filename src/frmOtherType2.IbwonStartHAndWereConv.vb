Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts one month's inpatient orders from adm230t into jy rows. Consecutive rows that share
    ''' chart, enter sequence, order date and department form a group, and each group gets its own
    ''' jr and jn records, its receipt and closing conversions, and a fresh order numbering. Returns
    ''' False only when the query finds no order, and True otherwise, even if every row is skipped.
    ''' </summary>
    Private Function ibwonStartH(ByVal orCon As OracleConnection, _
                                 ByVal msR As monthSelectRecord) As Boolean

        Dim myDt As DataTable
        Dim sqlStr As String

        ' Reset by Initialize at the top of each row. It carries the row's chart, enter sequence,
        ' order date and department into the group-level calls.
        Dim janData As friposJinryoRecord = Nothing
        Dim jrData As New jrRecord
        Dim jnData As New jnRecord
        Dim jyData As New jyRecord

        ' Order number within the current group, written to jy Dup and mIlto and reset to 0
        ' whenever a new group starts.
        Dim Recno As Integer = 0

        ' Key of the group that was last set up. Because it starts empty, the first row always
        ' opens a group.
        Dim pPrevChartNo As String = ""
        Dim pChartNo As String = ""

        Dim wysData As wysRecord = Nothing

        '음영수가마감관리를 위해
        Dim wonCalculate As Object = Nothing

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        sqlStr = " SELECT * FROM adm230t "
        sqlStr = sqlStr & " WHERE orderdate >= '" & msR.Fymd & "' "
        sqlStr = sqlStr & " AND orderdate <= '" & msR.Lymd & "' "
        ' deptcode is compared as text, so '7' passes (because '7' > '5') while '100' does not
        ' (because '1' < '5').
        sqlStr = sqlStr & " AND deptcode >='50' "
        sqlStr = sqlStr & " AND ( incomflag <> '52' OR incomflag IS NULL ) "
        sqlStr = sqlStr & " AND delflag IS NULL "
        ' The sort keeps each group's rows next to each other, which the key comparison in the
        ' loop relies on to set a group up only once.
        sqlStr = sqlStr & " ORDER BY chartno ASC, enterseq ASC, orderdate ASC, deptcode ASC, orderseq ASC "
        myDt = or_Select(orCon, sqlStr)
        Dim i As Integer
        Dim Tcnt As Integer

        ' With no rows the function returns before the calculator is loaded, and nothing is
        ' inserted or deleted.
        If myDt.Rows.Count < 1 Then
            myDt = Nothing
            Return False
        Else
            ' Loaded late-bound as Object. With Option Strict Off, ysReadFromCodeH is resolved at
            ' run time.
            wonCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")

            Tcnt = myDt.Rows.Count
            i = 0

            Dim str_bilclsflag As String = ""
            Dim getMhCode As String = ""
            For Each myDr As DataRow In myDt.Rows
                ' Lets the form repaint and handle input during a long conversion.
                System.Windows.Forms.Application.DoEvents()
                i = i + 1
                janData.Initialize()
                janData.orderDate = myDr("orderdate")
                janData.enterSeq = myDr("enterseq")
                janData.chartNo = Trim(myDr("chartno") & "")
                janData.deptCode = Trim(myDr("deptcode") & "")
                janData.Chart = friposChartSeek(janData.chartNo)
                ' Group key, built by joining chart, enter sequence, order date and department in
                ' that order.
                pChartNo = janData.chartNo & janData.enterSeq & janData.orderDate & janData.deptCode

                ' A new group starts here. jrStructureSetting must run first, because jn, the
                ' label, the jc and js conversions and the jy delete all read jrData.
                If Trim(pPrevChartNo) <> Trim(pChartNo) Then
                    Call jrStructureSetting(orCon, jrData, msR, janData, "1")
                    '약 출력일 경우 동일차트번호에 대해서 입원일용접수 생성...2006-06-21.
                    jnData = jnRecordSetting(jrData)

                    ' Exactly one jn row is inserted per group.
                    Call jnTableInsert(msR.jinryoDbName, msR.jnTable, jnData)

                    motherForm.lblinfosub.Text = "입원진료내역변환 =>  변환년월" & Format(Val(msR.Ym), "0000년 00월") & _
                                    " 차트번호:" & jrData.Chart & _
                                    " 수진자명:" & jrData.Suname & _
                                                    " 진료일자:" & Format(Val(jrData.Ymd), "0000년 00월 00일") & " 자료 변환중..."

                    '수납컨버젼
                    Call ibwonJcConv(orCon, msR, janData, jrData)
                    '수납마감컨버젼
                    If Microsoft.VisualBasic.Left(pChartNo, 19) <> Microsoft.VisualBasic.Left(pPrevChartNo, 19) Then
                        ' Runs only when the first 19 characters of the key change. Groups whose
                        ' keys differ only after that prefix therefore get the closing conversion
                        ' once.
                        Call ibwonJsConv(orCon, msR, janData, jrData)
                    End If
                    ' Clears jy rows matching this jr's Auto, chart and date before this group's
                    ' rows are inserted, so earlier rows with that key are replaced rather than
                    ' added to.
                    Call jyDateDelete(msR.jinryoDbName, msR.jyTable, jrData)
                    Recno = 0
                    ' Stores the key so the following rows of the same group skip the setup.
                    pPrevChartNo = pChartNo
                Else
                End If

                ' Kept because it is needed twice: by hmCodeSeek and by the 09031/09032 check
                ' below.
                str_bilclsflag = Trim(myDr("bilClsFlag") & "")

                jyData.Initialize()
                jyData.jrAuto = jrData.Auto
                jyData.Saup = jrData.Saup
                jyData.Weibgu = jrData.Weibgu
                jyData.Chart = jrData.Chart
                jyData.Yuhyung = jrData.Yuhyung
                jyData.Jinchal = jrData.Jinchal
                jyData.Ymd = jrData.Ymd
                jyData.Dd = jrData.Dd


                ' The jy fee code comes from friposCodeSeek applied to the source maCode.
                jyData.ysCode = friposCodeSeek(Trim(myDr("maCode") & ""))  '수가원코드변환
                jyData.yCode = Trim(myDr("edpscode") & "")
                ' The prefix is upper-cased before comparison, so "aa…" is excluded just like
                ' "AA…". Jumping to ExitSub skips the insert and leaves Recno unchanged, but the
                ' progress bar still advances.
                Select Case UCase(Microsoft.VisualBasic.Left(jyData.yCode, 2))
                    Case "AA", "AB", "KK", "AL", "J1", "J2", "J5"  '원외처방전료 제외
                        GoTo ExitSub

                End Select

                jyData.Gu = "0"
                jyData.Wecode = ""
                ' Quantity, count and days each default to 1 when the column is null or not
                ' numeric.
                jyData.Ilto = 1 : If IsNumeric(myDr("orderqty")) Then jyData.Ilto = myDr("orderqty")

                jyData.Haesu = 1 : If IsNumeric(myDr("ordercnt")) Then jyData.Haesu = myDr("ordercnt")
                jyData.Chongto = 1 : If IsNumeric(myDr("orderday")) Then jyData.Chongto = myDr("orderday")

                ' Per-dose amount. For example, Ilto 3 and Haesu 3 give 1. When Haesu is 0 or
                ' less, Htoyak keeps whatever Initialize gave it.
                If jyData.Haesu > 0 Then jyData.Htoyak = jyData.Ilto / jyData.Haesu
                jyData.Yongbup = ""

                ' priceflag "2" or "3" sets Gu to the same value, and anything else leaves the "0"
                ' set above. Gu is then passed to the fee lookup.
                Select Case Trim(myDr("priceflag") & "")
                    Case "2"    'tpn
                        jyData.Gu = "2"
                    Case "3"    '주사
                        jyData.Gu = "3"
                End Select

                '수가원코드별 수가원 DATA 중 명칭셋팅
                wysData = wonCalculate.ysReadFromCodeH(jyData.ysCode, jrData.Ymd, jrData.Yuhyung, jyData.Gu)
                ' Fee-table entries with hCode 14 and mCode 10 produce no jy row.
                If Trim(wysData.hCode) = "14" And Trim(wysData.mCode) = "10" Then GoTo ExitSub

                jyData.Myung = wysData.korMyung


                ' The result is split into its first two characters (hCode) and the next two
                ' (mCode). For example, "0516" gives "05" and "16", which triggers the dispensing
                ' setting below.
                getMhCode = hmCodeSeek(str_bilclsflag, Trim(myDr("actCode") & ""))
                jyData.hCode = Microsoft.VisualBasic.Left(getMhCode, 2)
                jyData.mCode = Mid(getMhCode, 3, 2)


                ' The unit price is 0 when maprice is null or not numeric, which makes Kumak 0.
                jyData.Danga = 0 : If IsNumeric(myDr("maprice")) Then jyData.Danga = myDr("maprice")
                jyData.Jumsu = jyData.Danga
                jyData.Extendcode = ""
                jyData.Gyobu = 0

                ' Amount = price × daily quantity × days. For example, 1200 × 2 × 3 = 7200. Haesu
                ' does not enter into it.
                jyData.Kumak = jyData.Danga * jyData.Ilto * jyData.Chongto
                jyData.Gumsaymd = Trim(jrData.Ymd)
                jyData.Changeymd = ""
                jyData.gsChk = "0"
                jyData.Username = ""

                ' Wecode is always empty at this point because of the assignment above, so every
                ' row with Weibgu "1" gets the fee table's Yewe when it is numeric, and "*"
                ' otherwise.
                If Trim(jrData.Weibgu) = "1" And _
                    Trim(jyData.Wecode) = "" Then

                    If IsNumeric(Trim(wysData.Yewe)) Then
                        jyData.Wecode = Trim(wysData.Yewe)
                    Else
                        jyData.Wecode = "*"
                    End If
                End If
                jyData.Giwang = "0"
                jyData.dpGubun = ""
                jyData.dpCode = ""
                jyData.SutakKiho = ""
                jyData.Send = ""
                jyData.bCode = ""
                jyData.jCode = ""
                jyData.Chamgo = ""
                jyData.Bs = ""
                jyData.rIlto = 0
                jyData.mIlto = 0
                jyData.lIlto = 0
                jyData.dIlto = 0
                jyData.bIlto = 0
                jyData.ybChasu = ""

                '투약분류 임의설정

                If Trim(jyData.hCode) = "05" And _
                    Trim(jyData.mCode) = "16" Then
                    jyData.dpGubun = "03" '조제/구
                    jyData.dpCode = "01" '약품코드
                ElseIf Trim(jyData.hCode) = "09" And _
                    (Trim(str_bilclsflag) = "09031" Or Trim(str_bilclsflag) = "09032") Then
                    jyData.dpGubun = "01"
                    jyData.dpCode = "01"
                End If

                ' Runs after hmCodeSeek and the name lookup, so for Z99 it overrides the code,
                ' name, hCode and mCode taken from them.
                If UCase(jyData.ysCode) = "Z99" Then
                    jyData.ysCode = "00001000"
                    jyData.Myung = "퇴원약조제일수"
                    jyData.hCode = "03"
                    jyData.mCode = "22"
                End If
                jyData.Basis = ""
                jyData.seCode = ""
                jyData.Chim = "0"
                jyData.Hyul1 = ""
                jyData.Hyul2 = ""
                jyData.Hyul3 = ""

                ' Acupoints are filled only for hCode 04, checked after the Z99 override, and each
                ' one is translated through hyCodeSeek.
                If Trim(jyData.hCode) = "04" Then
                    jyData.Hyul1 = hyCodeSeek(orCon, Trim(myDr("point1") & ""))
                    jyData.Hyul2 = hyCodeSeek(orCon, Trim(myDr("point2") & ""))
                    jyData.Hyul3 = hyCodeSeek(orCon, Trim(myDr("point3") & ""))
                End If

                ' Counts only rows that are actually written, so Dup values within a group stay
                ' contiguous from 1.
                Recno = Recno + 1
                jyData.Simya = "0"
                jyData.Etc8 = jrData.Jinchal
                jyData.Etc9 = jrData.Etc10    '처방전당일조제 출력구분          2005.11.03 add
                jyData.Etc10 = jrData.Etc11   '수납출력제외구분                2005.11.03 add
                jyData.Dup = Recno
                ' mIlto carries the same sequence number as Dup.
                jyData.mIlto = jyData.Dup
                jyData.Auto = 0
                ' Inpatient rows here always go through hjyTableInsert.
                Call hjyTableInsert(msR.jinryoDbName, msR.jyTable, jyData)
ExitSub:

                ' i counts every source row, skipped ones included. For example, row 50 of 200
                ' shows 25.
                motherForm.barSub.Value = CLng((i / Tcnt) * 100)
                motherForm.barSub.Text = CStr(motherForm.barSub.Value & " %")
                System.Windows.Forms.Application.DoEvents()

            Next
            myDt = Nothing
            wonCalculate = Nothing
            Return True
        End If

    End Function
    ''' <summary>
    ''' Writes one js row for each adm054t record matching the visit's chart, date and department,
    ''' numbering Dup from 1. Returns False when there is none.
    ''' </summary>
    Private Function wereJsConv(ByVal orCon As OracleConnection, _
                                ByVal msR As monthSelectRecord, _
                                ByVal fjR As friposJinryoRecord, _
                                ByVal jrR As jrRecord) As Boolean

        Dim myDt As DataTable
        Dim sqlStr As String

        Dim jsData As New jsRecord

        Dim Recno As Integer = 0

        sqlStr = " SELECT * FROM adm054t "
        sqlStr = sqlStr & " WHERE chartno = '" & fjR.chartNo & "' "
        sqlStr = sqlStr & " AND acpdate = '" & fjR.orderDate & "' "
        sqlStr = sqlStr & " AND deptcode = '" & fjR.deptCode & "' "
        myDt = or_Select(orCon, sqlStr)
        If myDt.Rows.Count < 1 Then
            myDt = Nothing
            Return False
        Else
            For Each myDr As DataRow In myDt.Rows
                ' Numbering restarts at 1 on every call.
                Recno = Recno + 1
                jsData.Initialize()

                jsData.jrAuto = jrR.Auto
                jsData.Saup = Trim(jrR.Saup)
                jsData.Weibgu = Trim(jrR.Weibgu)
                jsData.Chart = Trim(jrR.Chart)
                jsData.Yuhyung = Trim(jrR.Yuhyung)
                jsData.Jinchal = Trim(jrR.Jinchal)
                jsData.Dd = Trim(jrR.Dd)
                jsData.Ymd = Trim(jrR.Ymd)
                jsData.Dup = Recno
                ' Dots are removed from the code, so "A12.3" is stored as "A123".
                jsData.skCode = Replace(Trim(myDr("disecode") & ""), ".", "")
                jsData.Symd = jsData.Ymd
                jsData.Kwamok = jrR.Kwamok
                jsData.Sanghae = ""
                jsData.SpecialCode = fjR.spcCode
                jsData.Result = "1"
                jsData.Username = ""
                jsData.Part = ""
                jsData.Js1 = ""
                jsData.Js2 = ""
                jsData.Js3 = ""
                ' jr's Etc10 and Etc11 are copied into docKind and docMeonheo.
                jsData.docKind = jrR.Etc10
                jsData.docMeonheo = jrR.Etc11
                Call jsTableInsert(msR.jinryoDbName, msR.jsTable, jsData)
            Next
            myDt = Nothing
            Return True
        End If

    End Function
    ''' <summary>
    ''' Deletes the jy rows of one jr, matched on its Auto (written unquoted as a number), chart and
    ''' date. It runs on the form's myCon with the jinryo database name, not on the Oracle source
    ''' connection.
    ''' </summary>
    Private Sub jyDateDelete(ByVal jinryoDbName As String, _
                             ByVal jyTable As String, _
                             ByVal jrR As jrRecord)
        Dim mySql As String
        mySql = " DELETE FROM " & jyTable & " "
        mySql = mySql & " WHERE jy_jrauto = " & jrR.Auto & " "
        mySql = mySql & " AND jy_chart = '" & jrR.Chart & "' "
        mySql = mySql & " AND jy_ymd = '" & jrR.Ymd & "' "
        My_EXECUTE(myCon, mySql, jinryoDbName)
    End Sub
    ''' <summary>
    ''' Reads the visit's adm120t record and writes one kb row, a jc remark row when there is a
    ''' remark, and then the slip's orders. Returns False only when no record is found. jyDup is
    ''' passed on so the slip orders continue the visit's numbering.
    ''' </summary>
    Private Function wereKbConv(ByVal orCon As OracleConnection, _
                                ByVal msR As monthSelectRecord, _
                                ByVal fjR As friposJinryoRecord, _
                                ByVal jrR As jrRecord, _
                                ByRef jyDup As Integer) As Boolean

        Dim myDt As DataTable
        Dim sqlStr As String
        Dim kbData As New kbRecord
        Dim myData As String = ""
        Dim jcData As New jcRecord
        sqlStr = " SELECT * FROM adm120t "
        sqlStr = sqlStr & " WHERE acpdate = '" & fjR.orderDate & "' "
        sqlStr = sqlStr & " AND acpseq = '" & fjR.enterSeq & "' "
        sqlStr = sqlStr & " AND chartno = '" & fjR.chartNo & "' "
        sqlStr = sqlStr & " AND deptcode = '" & fjR.deptCode & "' "
        sqlStr = sqlStr & " AND delflag IS NULL "
        myDt = or_Select(orCon, sqlStr)
        ' With no record there is no kb row, no jc row and no slip-order conversion.
        If myDt.Rows.Count < 1 Then
            myDt = Nothing
            Return False
        Else

            ' Only the first matching row is read, and all values are taken before myDt is
            ' released below.
            myData = GetStr(Trim(myDt.Rows(0).Item("remark") & ""), 0)
            ' Slip date and sequence are kept as text to select the slip's orders later.
            Dim strSlipDate = Trim(myDt.Rows(0).Item("slipDate") & "")
            Dim strSlipSeq = Trim(myDt.Rows(0).Item("slipSeq") & "")

            kbData.Initialize()
            kbData.jrAuto = jrR.Auto
            kbData.Saup = jrR.Saup
            kbData.Weibgu = jrR.Weibgu
            kbData.Chart = jrR.Chart
            kbData.Yuhyung = jrR.Yuhyung
            kbData.Jinchal = jrR.Jinchal
            kbData.Dd = Trim(jrR.Dd)
            kbData.Ymd = Trim(jrR.Ymd)
            ' Gyobu takes slipseq as stored. Gigan and Chongto go through Val, so empty or
            ' non-numeric text gives 0.
            kbData.Gyobu = myDt.Rows(0).Item("slipseq")
            kbData.Gigan = Val(Trim(myDt.Rows(0).Item("usedays") & ""))
            kbData.Chongto = Val(Trim(myDt.Rows(0).Item("slipday") & ""))
            myDt = Nothing
            Call kbTableInsert(msR.jinryoDbName, msR.kbTable, kbData)
            'JC TABLE INSERT
            If Trim(myData) <> "" Then
                jcData.Initialize()
                jcData.jrAuto = jrR.Auto
                jcData.Saup = jrR.Saup
                jcData.Weibgu = jrR.Weibgu
                jcData.Chart = jrR.Chart
                jcData.Yuhyung = jrR.Yuhyung
                jcData.Jinchal = jrR.Jinchal
                jcData.Dd = Trim(jrR.Dd)
                jcData.Ymd = Trim(jrR.Ymd)
                ' Each visit has at most one remark row, always with Dup 1.
                jcData.Dup = 1
                jcData.chGubun = "2"      '수납금액(입원시 처리일자가 없음)
                jcData.spGubun = ""
                jcData.spCode = ""
                jcData.ysCode = ""
                jcData.jyDup = 0
                jcData.Chamgo = myData
                jcData.Username = ""

                Call jcTableInsert(msR.jinryoDbName, msR.jcTable, jcData)
            End If

            ' The result is not checked, so the function returns True even when the slip has no
            ' orders.
            wereCherbangConv(orCon, msR, fjR, jrR, jyDup, strSlipDate, strSlipSeq)

        End If

        Return True


    End Function

    ' One outpatient visit's orders in adm130t, keyed as adm050t and adm120t key the visit.
    Private Const wereVisitOrders As String = " chartno = :p0 AND acpdate = :p1 AND acpseq = :p2 AND deptcode = :p3 "

    ''' <summary>
    ''' Outpatient orders of one visit (wereStart): the orders of adm130t, the outpatient twin of
    ''' adm230t. Orders issued on a prescription slip are left to wereCherbangConv, which wereKbConv
    ''' runs for the visit's slip.
    ''' </summary>
    Private Function wereJyConv(ByVal orCon As OracleConnection, ByVal msR As monthSelectRecord, ByVal fjR As friposJinryoRecord,
                                ByVal jrR As jrRecord, ByRef jyDup As Integer) As Boolean
        ' The slipseq IS NULL filter leaves slip-issued orders to wereCherbangConv. Gyobu is 0 for
        ' these rows.
        Return wereOrderConv(orCon, msR, jrR, wereOrderSelect(orCon, wereVisitOrders & " AND slipseq IS NULL ",
                                                              fjR.chartNo, fjR.orderDate, fjR.enterSeq, fjR.deptCode), jyDup, 0, False)
    End Function

    ''' <summary>
    ''' 한방 outpatient orders of one visit (wereStartH): every order of the visit, with the 한방 fee
    ''' codes; the 한방 visit has no prescription slip step.
    ''' </summary>
    Private Function wereJyConvH(ByVal orCon As OracleConnection, ByVal msR As monthSelectRecord, ByVal fjR As friposJinryoRecord,
                                 ByVal jrR As jrRecord, ByRef jyDup As Integer) As Boolean
        ' The condition has no slip filter, so every undeleted order of the visit is converted
        ' with Gyobu 0.
        Return wereOrderConv(orCon, msR, jrR, wereOrderSelect(orCon, wereVisitOrders,
                                                              fjR.chartNo, fjR.orderDate, fjR.enterSeq, fjR.deptCode), jyDup, 0, True)
    End Function

    ''' <summary>
    ''' Orders issued on the visit's prescription slip (adm120t slipdate, slipseq): numbered on after the
    ''' visit's orders, each carrying the slip's number as its issue number (Gyobu), as kb does.
    ''' </summary>
    Private Function wereCherbangConv(ByVal orCon As OracleConnection, ByVal msR As monthSelectRecord, ByVal fjR As friposJinryoRecord,
                                      ByVal jrR As jrRecord, ByRef jyDup As Integer, ByVal slipDate As String, ByVal slipSeq As String) As Boolean
        ' The slip number becomes Gyobu through Val, so "3" gives 3 and non-numeric text gives 0.
        ' Numbering continues from the jyDup left by the visit's own orders.
        Return wereOrderConv(orCon, msR, jrR, wereOrderSelect(orCon, " chartno = :p0 AND slipdate = :p1 AND slipseq = :p2 ",
                                                              fjR.chartNo, slipDate, slipSeq), jyDup, Val(slipSeq), False)
    End Function

    ''' <summary>
    ''' The outpatient orders (adm130t) that match the condition, undeleted and not of incomflag 52, in
    ''' order sequence; values(i) is the condition's :p{i}.
    ''' </summary>
    Private Function wereOrderSelect(ByVal orCon As OracleConnection, ByVal condition As String, ByVal ParamArray values() As String) As DataTable
        ' The caller's condition is combined with the fixed incomflag and delflag filters. Each
        ' value is bound by name, so values(0) fills :p0 and values(1) fills :p1.
        Dim orCmd As New OracleCommand(" SELECT * FROM adm130t WHERE " & condition &
                                       " AND ( incomflag <> '52' OR incomflag IS NULL ) AND delflag IS NULL ORDER BY orderseq ASC ", orCon)
        Dim orDt As New DataTable
        For i As Integer = 0 To values.Length - 1
            orCmd.Parameters.AddWithValue("p" & i, values(i))
        Next
        ' Loads all matching rows into orDt. An empty table leads wereOrderConv to return False.
        Call New OracleDataAdapter With {.SelectCommand = orCmd}.Fill(orDt)
        Return orDt
    End Function

    ''' <summary>
    ''' Writes one jy row per order, numbered on from jyDup, by the rules ibwonStart and ibwonStartH
    ''' apply to the inpatient orders; Hanbang takes the 한방 fee codes and the acupoints. Returns
    ''' False when there is no order.
    ''' </summary>
    Private Function wereOrderConv(ByVal orCon As OracleConnection, ByVal msR As monthSelectRecord, ByVal jrR As jrRecord, ByVal orders As DataTable,
                                   ByRef jyDup As Integer, ByVal Gyobu As Double, ByVal Hanbang As Boolean) As Boolean
        ' A single record is reused, and Initialize clears it at the top of each row.
        Dim jyR As New jyRecord
        Dim wysR As wysRecord
        Dim hmCode As String
        Dim orderCalc As Object

        ' Returns before the calculator is loaded when there is no order.
        If orders.Rows.Count < 1 Then Return False

        orderCalc = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        For Each dr As DataRow In orders.Rows
            jyR.Initialize()
            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Ymd = jrR.Ymd
            jyR.Dd = jrR.Dd

            jyR.ysCode = friposCodeSeek(Trim(dr("maCode") & ""))
            jyR.yCode = Trim(dr("edpscode") & "")
            '원외처방전료 제외
            Select Case UCase(Microsoft.VisualBasic.Left(jyR.yCode, 2))
                Case "AA", "AB", "KK", "AL", "J1", "J2", "J5"
                    ' Skipped orders leave jyDup unchanged, so numbering stays contiguous.
                    Continue For
            End Select

            jyR.Gu = "0"
            Select Case Trim(dr("priceflag") & "")
                ' Gu takes the priceflag text directly when it is "2" or "3", and stays "0"
                ' otherwise.
                Case "2", "3"
                    jyR.Gu = Trim(dr("priceflag") & "")
            End Select
            jyR.Ilto = 1 : If IsNumeric(dr("orderqty")) Then jyR.Ilto = dr("orderqty")
            jyR.Haesu = 1 : If IsNumeric(dr("ordercnt")) Then jyR.Haesu = dr("ordercnt")
            jyR.Chongto = 1 : If IsNumeric(dr("orderday")) Then jyR.Chongto = dr("orderday")
            If jyR.Haesu > 0 Then jyR.Htoyak = jyR.Ilto / jyR.Haesu

            ' Hanbang decides which fee lookup is used here and which insert is used below.
            If Hanbang Then
                wysR = orderCalc.ysReadFromCodeH(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, jyR.Gu)
            Else
                wysR = orderCalc.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, jyR.Gu)
            End If
            ' Fee-table entries with hCode 14 and mCode 10 are dropped, as in ibwonStartH.
            If Trim(wysR.hCode) = "14" And Trim(wysR.mCode) = "10" Then Continue For
            jyR.Myung = wysR.korMyung

            hmCode = hmCodeSeek(Trim(dr("bilClsFlag") & ""), Trim(dr("actCode") & ""))
            jyR.hCode = Microsoft.VisualBasic.Left(hmCode, 2)
            jyR.mCode = Mid(hmCode, 3, 2)

            jyR.Danga = 0 : If IsNumeric(dr("maprice")) Then jyR.Danga = dr("maprice")
            jyR.Jumsu = jyR.Danga
            jyR.Kumak = jyR.Danga * jyR.Ilto * jyR.Chongto
            ' 0 for visit orders, and the slip number for slip-issued orders.
            jyR.Gyobu = Gyobu
            jyR.Gumsaymd = Trim(jrR.Ymd)
            jyR.gsChk = "0"
            jyR.Giwang = "0"
            jyR.Simya = "0"

            If Trim(jyR.hCode) = "05" And Trim(jyR.mCode) = "16" Then
                jyR.dpGubun = "03"
                jyR.dpCode = "01"
            ElseIf Trim(jyR.hCode) = "09" And (Trim(dr("bilClsFlag") & "") = "09031" Or Trim(dr("bilClsFlag") & "") = "09032") Then
                jyR.dpGubun = "01"
                jyR.dpCode = "01"
            End If

            ' jyDup is ByRef and shared across calls. For example, three written visit orders
            ' leave it at 3, so the slip's first order gets Dup 4.
            jyDup = jyDup + 1
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11
            jyR.Dup = jyDup
            jyR.mIlto = jyR.Dup

            ' Only 한방 rows get Chim and acupoints, and they go to hjyTableInsert. All other rows
            ' go to jyTableInsert.
            If Hanbang Then
                jyR.Chim = "0"
                If Trim(jyR.hCode) = "04" Then
                    jyR.Hyul1 = hyCodeSeek(orCon, Trim(dr("point1") & ""))
                    jyR.Hyul2 = hyCodeSeek(orCon, Trim(dr("point2") & ""))
                    jyR.Hyul3 = hyCodeSeek(orCon, Trim(dr("point3") & ""))
                End If
                hjyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            Else
                jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
            End If
        Next

        orderCalc = Nothing
        ' Returns True whenever there was at least one order, even if every row was skipped.
        Return True
    End Function

End Class
