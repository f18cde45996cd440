' Converts one month of visit rows from a SQL Server source into the conversion tables named in
' msR. jinryoConvStart reads the visits in date and chart order and, for each one, fills jrR
' through jrStructureSetting and writes a jn row. It then hands the visit to jcConv, jsConv,
' progConvOne, jyConv and, outside oHanbang mode, kbConv; these read detail tables matched on
' treatdate and the two chart numbers. Two per-visit counters are passed by reference: jyDup
' numbers claim-note rows and i numbers jy rows, so the calls must keep the order shown.
' kcomImBecSeek packs a month's result columns into a jy note, and LDRGListConv hands each
' mdh_pyung row of a month to ltcDRGSave.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports Devcomponents.DotNetBar
Imports pelnodexCalculateStructure
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType10
    Inherits OfficeForm


    ''' <summary>
    ''' Returns False only when the month has no visit rows, otherwise True once every row has been
    ''' processed. msR supplies the table names and the inclusive range Fymd..Lymd. oHanbang changes
    ''' the progress label, skips kbConv and is passed down to the other converters.
    ''' </summary>
    Private Function jinryoConvStart(msCon As SqlConnection, msR As monthSelectRecord,
                                    Weibgu As String, Optional oHanbang As Boolean = False) As Boolean
        Dim sqlTxt As String
        Dim mdhTR As New kcomTreatmentRecord


        Dim jrR As New clsCalculateStructure.jrRecord
        Dim jnR As New clsCalculateStructure.jnRecord

        Dim rsMdhT As DataTable


        Dim RowCnt As Integer
        Dim Dup As Integer
        Dim jyDup As Integer

        Dim i As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""


        ' Single quotes in the values are doubled, while the table name goes in as it stands.
        ' Dates are compared as text, so Fymd and Lymd must use the same format as the treatdate
        ' column.
        sqlTxt = " SELECT * FROM " & msR.mdhTTable & " "
        sqlTxt = sqlTxt & " WHERE treatdate >= '" & Replace(msR.Fymd, "'", "''") & "' "
        sqlTxt = sqlTxt & " AND treatdate <= '" & Replace(msR.Lymd, "'", "''") & "' "
        ' A Weibgu of "0" on selR takes every row; any other value keeps only rows whose
        ' hosptialgb equals it.
        If Trim(selR.Weibgu) <> "0" Then
            sqlTxt = sqlTxt & " AND hosptialgb = '" & Replace(selR.Weibgu, "'", "''") & "' "
        End If
        sqlTxt = sqlTxt & " ORDER BY treatdate ASC, chartno1 ASC, chartno2 ASC, insurangb ASC, hosptialgb ASC "
        rsMdhT = MSSQL_SELECT(msCon, sqlTxt, "")

        ' With no rows the progress bar stays at 0 and nothing is written.
        If rsMdhT.Rows.Count < 1 Then
            rsMdhT.Dispose()
            rsMdhT = Nothing
            Return False
        Else
            Dim objCal = DllReflection("pelnodexCalculate.dll", "clsCalculate")


            RowCnt = rsMdhT.Rows.Count
            Dup = 0

            For Each msTRdr As DataRow In rsMdhT.Rows
                ' Lets the form repaint the label and bar between rows, since the whole loop runs
                ' on the UI thread.
                Application.DoEvents()

                Dup = Dup + 1

                ' One mdhTR object is reused for every row. Fields that only some branches fill,
                ' such as Ibymd, bsCode, bonGubun and admNumber, are read later in the same pass.
                mdhTR.Initialize()

                mdhTR.hosptialGb = Trim(msTRdr("Hosptialgb") & "")         '// 입원외래 구분
                ' The chart numbers are put into later SQL without quotes, so they must stay
                ' numeric.
                mdhTR.kChart1 = msTRdr("ChartNO1")
                mdhTR.kChart2 = msTRdr("ChartNO2")
                mdhTR.treatDate = Trim(msTRdr("treatDate") & "")
                mdhTR.insuranGb = Trim(msTRdr("Insurangb") & "")      '// 보햠구분
                ' Keeps only the first two characters after trimming, so "0312" becomes "03".
                mdhTR.treatGb = Microsoft.VisualBasic.Left(Trim(msTRdr("treatGb") & ""), 2)    '// 진료구분
                mdhTR.treatResult = Trim(msTRdr("TreatResult") & "")    '// 진료결과
                mdhTR.Condition = GetStr(Trim(msTRdr("Condition") & ""), 0)
                If Trim(mdhTR.Condition) = "" Then mdhTR.Condition = ""
                mdhTR.claimMemo = Trim(msTRdr("ClaimMemo") & "")    '// 청구사항
                mdhTR.Gwa = Trim(msTRdr("Gwa") & "")  '// 진료과목
                mdhTR.jinTime = Trim(msTRdr("jintime") & "")  '// 진료시간
                mdhTR.hcChk = Trim(msTRdr("hcchk") & "")  '// 검진대상구분
                mdhTR.Weibgu = mdhTR.hosptialGb

                ' Turns "yyyy-mm-dd" into "yyyymmdd", the form that jrR.Ymd and the lookups use.
                mdhTR.Ymd = Replace(mdhTR.treatDate, "-", "")
                mdhTR.Chart = kcomChartMake(mdhTR.kChart1, mdhTR.kChart2)

                ' Only an inpatient row ("1") gets an admission date here, and it must be set
                ' before jrStructureSetting, which receives mdhTR.
                If Trim(mdhTR.Weibgu) = "1" Then
                    mdhTR.Ibymd = ibymdSeekFromDate(mdhTR.Chart, mdhTR.Ymd, mdhTR.FIbymd, 0, mdhTR.Teymd)
                End If
                ' Every later step reads jrR (Chart, Ymd, Yuhyung, Weibgu, Auto), so this call
                ' must come before them.
                jrStructureSetting(jrR, msR, mdhTR, msTRdr, Weibgu, oHanbang)

                ' The start date and bsCode use values of jrR, so they can only be found after it
                ' is filled. bsCodeSeek is given myCon, not msCon.
                If Trim(mdhTR.Weibgu) = "1" Then
                    mdhTR.Startymd = ichStartYmdSeek(jrR.Chart, mdhTR.Ibymd, jrR.Yuhyung, jrR.Ymd, mdhTR.Endymd, mdhTR.Jabo, oHanbang)


                    mdhTR.bsCode = bsCodeSeek(myCon, jrR.Chart, mdhTR.Ibymd, jrR.Ymd, "")
                End If


                '---> 2022년 5월 6일 금요일
                'jn_temp 생성

                jnR = jnRecordSetting(jrR)
                ' The jn row for the visit is written before any of its detail rows.
                jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)

                ' Only outpatient rows ("2") with Yuhyung "05" look up these two values; they feed
                ' the MT018 and MT019 claim rows further down.
                If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                    mdhTR.bonGubun = kcomNhicSeek(msCon, mdhTR.kChart1, mdhTR.kChart2, mdhTR.Ymd, "M2", "col10")
                    mdhTR.admNumber = kcomNhicSeek(msCon, mdhTR.kChart1, mdhTR.kChart2, mdhTR.Ymd, "M4", "col05")
                End If

                ' Format splits the six-digit Ym into four digits before 년 and two before 월, and
                ' the eight-digit Ymd likewise into year, month and day.
                motherForm.lblinfosub.Text = IIf(oHanbang, "한방 : ", "양방 : ") & IIf(Trim(jrR.Weibgu) = "1", "입원", "외래") & "진료내역변환 => " & " 변환년월 : " &
                                             Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" &
                                             Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."

                ' jyDup numbers this visit's claim-note rows. jcConv raises it by one, jcInsertOne
                ' receives its current value, and jyConv receives it as jcDup.
                jyDup = 0
                If Trim(mdhTR.claimMemo) <> "" Then
                    jcConv(msCon, msR, mdhTR, jrR, jyDup, oHanbang)
                End If

                If Trim(jrR.Weibgu) = "2" And Trim(jrR.Yuhyung) = "05" Then
                    If Trim(mdhTR.bonGubun) <> "" Then
                        ' MT018 stores the first four characters of bonGubun. MT019 stores
                        ' admNumber from its 11th character on, so a 14-character value gives its
                        ' last four, and a value shorter than 11 gives "".
                        jcInsertOne(msR.jinryoDbName,
                                    msR.jcTable,
                                    jrR,
                                    jyDup,
                                    "1",
                                    "1",
                                    "MT018",
                                    Microsoft.VisualBasic.Left(mdhTR.bonGubun, 4),
                                    "",
                                    0,
                                    False)
                    End If

                    If Trim(mdhTR.admNumber) <> "" Then
                        jcInsertOne(msR.jinryoDbName,
                                    msR.jcTable,
                                    jrR,
                                    jyDup,
                                    "1",
                                    "1",
                                    "MT019",
                                    Mid(mdhTR.admNumber, 11),
                                    "",
                                    0,
                                    False)
                    End If
                End If

                ' Diagnoses are converted for every visit, whatever its type.
                jsConv(msCon, msR, mdhTR, jrR, oHanbang)
                ' The comparison is on strings: "", "0" and "05" pass, while "1" and "2" do not.
                ' It applies only to inpatient rows.
                If Trim(jrR.Weibgu) = "1" And Trim(mdhTR.Jabo) < "1" Then
                    nsConvOne(msCon, mdhTR, jrR)
                    vsConvOne(msCon, mdhTR, jrR)
                End If

                If Trim(mdhTR.Condition) <> "" Then
                    ' The literal 1 is passed to the ByRef progDup, so each visit's note gets Dup
                    ' 1.
                    progConvOne(jrR, 1, mdhTR.jinTime, mdhTR.Condition, "", "", "")
                End If

                ' i is the jy row counter. It restarts at 1 for each visit, goes to jyConv as its
                ' jyDup, and carries on into kbConv so that numbering continues.
                i = 0

                jyConv(msCon, msR, mdhTR, jrR, i, jyDup, oHanbang)

                If oHanbang = False Then
                    kbConv(msCon, msR, mdhTR, jrR, i, jyDup)
                End If

                With motherForm
                    ' For example, row 3 of 8 gives 37.5, which CLng rounds to 38.
                    .barSub.Value = CLng(Dup / RowCnt * 100)

                    .barSub.Text = .barSub.Value & " %"
                End With
            Next

            rsMdhT = Nothing

            Return True
        End If
    End Function

    ''' <summary>
    ''' Writes one MX999 claim-note row holding the visit's claim memo as read by GetStr. A blank
    ''' memo returns False and leaves Dup unchanged.
    ''' </summary>
    Private Function jcConv(msCon As SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord,
                            jrR As clsCalculateStructure.jrRecord, ByRef Dup As Integer, Optional oHanbang As Boolean = False) As Boolean
        Dim Chamgo As String
        Dim jcRecord As New clsCalculateStructure.jcRecord

        If Trim(ktrR.claimMemo) = "" Then
            Return False
        End If

        Chamgo = GetStr(ktrR.claimMemo, 0)

        ' Dup is raised before it is used, so the first note of a visit gets 1, and the caller
        ' sees the new value.
        Dup = Dup + 1

        jcRecord.Initialize()
        jcRecord.jrAuto = jrR.Auto        '' 접수 자동번호
        jcRecord.Saup = jrR.Saup                   '' 사업장
        jcRecord.Weibgu = jrR.Weibgu        '' 외래 입원구분
        jcRecord.Chart = jrR.Chart          '' 챠트번호
        jcRecord.Yuhyung = jrR.Yuhyung      '' 진료종별
        jcRecord.Jinchal = jrR.Jinchal      '' 진찰의사
        jcRecord.Dd = Trim(jrR.Dd)          '' 진료과목
        jcRecord.Ymd = Trim(jrR.Ymd)        '' 진료일자
        jcRecord.Dup = Dup                  '' 순번
        jcRecord.chGubun = "1"              '' 1.D/X 2.상해처치 3.금지약 4.기타
        jcRecord.spGubun = "1"              '' 1.D/X 2.상해처치 3.금지약 4.기타
        jcRecord.spCode = "MX999"           '' 분류코드
        jcRecord.ysCode = ""                '' 상병코드(기존 상병 상해 분류)
        jcRecord.jyDup = 0           '' 기존 순번
        jcRecord.Chamgo = Chamgo            '' 참고사항
        jcRecord.Username = ""
        jcTableInsert(msR.jinryoDbName, msR.jcTable, jcRecord)
        Return True
    End Function


    ''' <summary>
    ''' Writes one js row per diagnosis row of the visit, in sequnccnt order, numbering them from 1
    ''' for each visit. It returns False when there are none. Matching also uses insurance type,
    ''' like prescribeJyConv.
    ''' </summary>
    Private Function jsConv(msCon As SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord,
                            jrR As clsCalculateStructure.jrRecord, Optional oHanbang As Boolean = False) As Boolean
        Dim sqlTxt As String

        Dim jsR As New clsCalculateStructure.jsRecord
        Dim rsMdhD As DataTable
        Dim disName As String
        Dim Dup As Integer

        Dup = 0
        sqlTxt = " SELECT * FROM " & msR.mdhDTable & " "
        sqlTxt = sqlTxt & " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        ' The chart numbers go in unquoted, so the columns are compared as numbers.
        sqlTxt = sqlTxt & " AND chartno1 = " & ktrR.kChart1 & " "
        sqlTxt = sqlTxt & " AND chartno2 = " & ktrR.kChart2 & " "
        sqlTxt = sqlTxt & " AND insurangb = '" & Replace(ktrR.insuranGb, "'", "''") & "' "
        sqlTxt = sqlTxt & " ORDER BY sequnccnt ASC "
        rsMdhD = MSSQL_SELECT(msCon, sqlTxt, "")

        If rsMdhD.Rows.Count < 1 Then
            rsMdhD = Nothing
            Return False
        Else
            For Each msTDr As DataRow In rsMdhD.Rows
                disName = Trim(msTDr("disname") & "")
                Dup = Dup + 1
                jsR.Initialize()
                jsR.jrAuto = jrR.Auto             '' 접수 자동번호
                jsR.Saup = Trim(jrR.Saup)                   '' 사업장
                jsR.Weibgu = Trim(jrR.Weibgu)        '' 외래 입원구분
                jsR.Chart = Trim(jrR.Chart)          '' 챠트번호
                jsR.Yuhyung = Trim(jrR.Yuhyung)      '' 진료종별
                jsR.Jinchal = Trim(jrR.Jinchal)      '' 진찰의사
                jsR.Dd = Trim(jrR.Dd)          '' 진료과목
                jsR.Ymd = Trim(jrR.Ymd)        '' 진료일자
                jsR.Dup = Dup
                ' Dots are removed, so "J06.9" becomes "J069". discd2 is used only when discd is
                ' blank.
                jsR.skCode = Replace(Trim(msTDr("discd") & ""), ".", "") ''  질병코드
                If Trim(jsR.skCode) = "" Then jsR.skCode = Replace(Trim(msTDr("discd2") & ""), ".", "") ''  질병코드
                jsR.Symd = jsR.Ymd                  ''  상병일자
                ' disname carries two values: "12Name" gives Kwamok "12" and Etc4 "Name". A blank
                ' prefix falls back to the visit's Kwamok.
                jsR.Kwamok = Microsoft.VisualBasic.Left(disName, 2)  ''  진료과목
                If Trim(jsR.Kwamok) = "" Then jsR.Kwamok = jrR.Kwamok
                jsR.Sanghae = ""                  '' 상해내역
                jsR.SpecialCode = Trim(msTDr("SpecialMark") & "")
                jsR.Result = "1"
                jsR.Username = ""
                jsR.Part = ""
                jsR.Js1 = ""
                jsR.Js2 = ""
                jsR.Js3 = ""
                ' Etc10 and Etc11 of jrR go to the same places as Etc9 and Etc10 on jy rows.
                jsR.docKind = jrR.Etc10
                jsR.docMeonheo = jrR.Etc11
                jsR.Etc4 = Mid(disName, 3)
                jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)

            Next

        End If

        rsMdhD = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Reads the first row of mdhITable for the month, chart and code, and returns "" when there is
    ''' none. Otherwise it joins three result/day pairs as "r1/d1/r2/d2/r3/d3", each part passed
    ''' through HLeft with widths 2, 8, 3, 8, 1 and 8.
    ''' </summary>
    Private Function kcomImBecSeek(msCon As SqlConnection, msR As monthSelectRecord,
                                   kChart1 As Long, kChart2 As Long, yCode As String) As String
        Dim rsWs As DataTable
        Dim sqlTxt As String

        sqlTxt = " SELECT * FROM " & msR.mdhITable & " "
        sqlTxt = sqlTxt & " WHERE chgmonth = '" & Replace(msR.Ym, "'", "''") & "' "
        sqlTxt = sqlTxt & " AND chartno1 = " & kChart1 & " "
        sqlTxt = sqlTxt & " AND chartno2 = " & kChart2 & " "
        sqlTxt = sqlTxt & " AND unioncd = '" & Replace(yCode, "'", "''") & "' "

        rsWs = MSSQL_SELECT(msCon, sqlTxt, "")

        If rsWs.Rows.Count < 1 Then
            rsWs.Dispose()
            rsWs = Nothing
            Return ""
        End If

        Dim Day As String
        Dim Rst As String
        Day = Trim(rsWs.Rows(0)("day1") & "")
        Rst = Trim(rsWs.Rows(0)("rst1") & "")
        ' A numeric rst1 is padded to two digits ("7" becomes "07"). A non-numeric one, or one
        ' with a blank day1, becomes "".
        If IsNumeric(Rst) = True Then
            Rst = Format(Val(Rst), "00")
        Else
            Rst = ""
        End If

        If Trim(Day) = "" Then Rst = ""

        Dim Day2 As String
        Dim Rst2 As String
        Day2 = Trim(rsWs.Rows(0)("day2") & "")
        Rst2 = Trim(rsWs.Rows(0)("rst2") & "")
        ' rst2 keeps one decimal ("7" becomes "7.0"). A blank day2 turns it into " . " rather than
        ' "".
        If IsNumeric(Rst2) = True Then
            Rst2 = Format(Val(Rst2), "0.0")
        Else
            Rst2 = ""
        End If
        If Trim(Day2) = "" Then Rst2 = " . "

        Dim Day3 As String
        Dim Rst3 As String
        Day3 = Trim(rsWs.Rows(0)("day3") & "")
        Rst3 = Trim(rsWs.Rows(0)("rst3") & "")
        If IsNumeric(Rst3) = True Then
            ' Val drops trailing zeros here, so "3.50" becomes "3.5" before the string is stored.
            Rst3 = Val(Rst3)
        Else
            Rst3 = ""
        End If
        If Trim(Day3) = "" Then Rst3 = ""

        rsWs.Dispose()
        rsWs = Nothing

        Return HLeft(Rst, 2, False) & "/" & HLeft(Day, 8, False) & "/" &
               HLeft(Rst2, 3, False) & "/" & HLeft(Day2, 8, False) & "/" &
               HLeft(Rst3, 1, False) & "/" & HLeft(Day3, 8, False)

    End Function

    ''' <summary>
    ''' Writes one jy row per doctor order of the visit, in codecnt order, carrying only the order
    ''' name and no code. jyDup carries on from the prescriptions, so these rows come after them. It
    ''' returns False with no orders, and jyConv ignores that result.
    ''' </summary>
    Private Function jcJyConv(msCon As SqlConnection, msR As monthSelectRecord, ByRef ktrR As kcomTreatmentRecord,
                              jrR As clsCalculateStructure.jrRecord, ByRef jyDup As Integer, Optional oHanbang As Boolean = False) As Boolean
        Dim sqlTxt As String
        Dim rsDocOrder As DataTable
        Dim jyR As New clsCalculateStructure.jyRecord

        ' This table uses chno1/chno2 and has no insurance filter, unlike the prescription query.
        sqlTxt = " SELECT * FROM REC_DOCORDER "
        sqlTxt = sqlTxt & " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        sqlTxt = sqlTxt & " AND chno1 = " & ktrR.kChart1 & " "
        sqlTxt = sqlTxt & " AND chno2 = " & ktrR.kChart2 & " "
        sqlTxt = sqlTxt & " ORDER BY codecnt ASC "
        rsDocOrder = MSSQL_SELECT(msCon, sqlTxt, "")

        If rsDocOrder.Rows.Count < 1 Then
            rsDocOrder.Dispose()
            rsDocOrder = Nothing
            Return False
        End If

        For Each msDrdr As DataRow In rsDocOrder.Rows
            jyR.Initialize()
            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Ymd = jrR.Ymd
            jyR.Dd = jrR.Dd
            jyR.Simya = "0"
            jyR.ysCode = ""
            jyR.yCode = ""
            jyR.myung = GetStr(Trim(msDrdr("ordername") & ""), 0)

            jyDup = jyDup + 1

            jyR.Etc8 = jrR.Jinchal           '사용자 ID(처방입력자)
            jyR.Etc9 = jrR.Etc10             '문서종류
            jyR.Etc10 = jrR.Etc11            '문여명
            jyR.Dup = jyDup
            ' mIlto follows Dup here, as it does for prescription rows.
            jyR.mIlto = jyR.Dup
            jyR.Auto = 0

            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

        Next

        rsDocOrder.Dispose()
        rsDocOrder = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Converts the orders of one visit into jy rows: first this visit's earlier jy rows are
    ''' removed (a second run replaces them), then the prescriptions of mdh_prescribe, matched on
    ''' date, both chart parts and insurance type in sequnccnt order, then the doctor orders of
    ''' REC_DOCORDER. jyDup numbers the rows and goes on in kbConv; jcDup is the claim-note counter
    ''' that the visit shares. Returns False when the visit has no prescription.
    ''' </summary>
    Private Function jyConv(msCon As SqlConnection, msR As monthSelectRecord, ktrR As kcomTreatmentRecord,
                            jrR As clsCalculateStructure.jrRecord, ByRef jyDup As Integer, ByRef jcDup As Integer,
                            Optional oHanbang As Boolean = False) As Boolean
        ' prescribeJyConv is given Gyobu 0 and no maxDay. Only its result is returned, so a visit
        ' with doctor orders alone still writes them but returns False.
        jyDateDelete(msR.jinryoDbName, msR.jyTable, jrR)

        Dim Rtn As Boolean = prescribeJyConv(msCon, msR, msR.mdhPTable, ktrR, jrR, 0, jyDup)

        jcJyConv(msCon, msR, ktrR, jrR, jyDup, oHanbang)

        Return Rtn
    End Function

    ''' <summary>
    ''' One jy row per prescription row of prTable for the visit (mdh_prescribe, or
    ''' mdh_prescribeout for the prescriptions handed out with issue number Gyobu). maincd and
    ''' unioncd give the ys code as the fee conversion made it (ys_etc15); a code with no fee yet
    ''' is converted first from bs_prescribe, as mcConv does. presqty, prescnt and presday are the
    ''' dose, the times a day and the days; uses is the usage code, which yongbupConv stores as
    ''' "13" and the code. maxDay returns the most days of the rows.
    ''' </summary>
    Private Function prescribeJyConv(msCon As SqlConnection, msR As monthSelectRecord, prTable As String,
                                     ktrR As kcomTreatmentRecord, jrR As clsCalculateStructure.jrRecord,
                                     Gyobu As Double, ByRef jyDup As Integer, Optional ByRef maxDay As Double = 0) As Boolean
        Dim sqlTxt As String
        Dim rsPres As DataTable
        Dim jyR As New clsCalculateStructure.jyRecord
        Dim wysR As clsCalculateStructure.wysRecord
        Dim mainCD As String, unionCD As String, Uses As String

        sqlTxt = " SELECT * FROM " & prTable & " "
        sqlTxt = sqlTxt & " WHERE treatdate = '" & Replace(ktrR.treatDate, "'", "''") & "' "
        sqlTxt = sqlTxt & " AND chartno1 = " & ktrR.kChart1 & " "
        sqlTxt = sqlTxt & " AND chartno2 = " & ktrR.kChart2 & " "
        sqlTxt = sqlTxt & " AND insurangb = '" & Replace(ktrR.insuranGb, "'", "''") & "' "
        sqlTxt = sqlTxt & " ORDER BY sequnccnt ASC "
        rsPres = MSSQL_SELECT(msCon, sqlTxt, "")

        ' maxDay is reset before the empty check, so a visit without rows reports 0.
        maxDay = 0
        If rsPres.Rows.Count < 1 Then
            rsPres.Dispose()
            rsPres = Nothing
            Return False
        End If

        ' objCal is declared without a type, so ysReadFromCode is resolved at run time.
        Dim objCal = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        For Each msPdr As DataRow In rsPres.Rows
            mainCD = Trim(msPdr("maincd") & "")
            unionCD = Trim(msPdr("unioncd") & "")
            Uses = Trim(msPdr("uses") & "")

            jyR.Initialize()
            jyR.ysCode = kcomCodeSeek(mainCD, unionCD)
            wysR = objCal.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
            ' When no hCode is found, the drug fee is converted from mainCD and the lookup is
            ' tried once more. If it still fails, the row is written with whatever fields that
            ' lookup returned.
            If Trim(wysR.hCode) = "" Then
                yakSugaConvOne(msCon, mainCD, "")
                jyR.ysCode = kcomCodeSeek(mainCD, unionCD)
                wysR = objCal.ysReadFromCode(jyR.ysCode, jrR.Ymd, jrR.Yuhyung, "")
            End If

            jyR.Auto = 0
            jyR.jrAuto = jrR.Auto
            jyR.Saup = jrR.Saup
            jyR.Weibgu = jrR.Weibgu
            jyR.Chart = jrR.Chart
            jyR.Yuhyung = jrR.Yuhyung
            jyR.Jinchal = jrR.Jinchal
            jyR.Dd = Trim(jrR.Dd)
            jyR.Ymd = Trim(jrR.Ymd)
            jyR.yCode = unionCD
            jyR.Myung = wysR.korMyung
            jyR.hCode = wysR.hCode
            jyR.mCode = wysR.mCode
            jyR.Yakgu = wysR.Yakgu
            jyR.Gu = wysR.Gu
            jyR.Sutakgu = wysR.Sutakgu
            ' An inpatient row takes "*" unless the code names a numeric exception region.
            jyR.Wecode = wysR.Yewe
            If Trim(jyR.Weibgu) = "1" And Not IsNumeric(wysR.Yewe) Then jyR.Wecode = "*"

            ' A blank or zero dose, count or day count is taken as 1.
            jyR.Ilto = Val(Trim(msPdr("presqty") & ""))
            jyR.Haesu = Val(Trim(msPdr("prescnt") & ""))
            jyR.Chongto = Val(Trim(msPdr("presday") & ""))
            If jyR.Ilto = 0 Then jyR.Ilto = 1
            If jyR.Haesu = 0 Then jyR.Haesu = 1
            If jyR.Chongto = 0 Then jyR.Chongto = 1
            ' "13" is put before the usage code, so "TID" becomes "13TID". A blank uses leaves
            ' Yongbup as Initialize set it.
            If Uses <> "" Then jyR.Yongbup = "13" & Uses
            jyR.Simya = "0"
            jyR.Gyobu = Gyobu

            ' A test sent out (hCode 09 with a trust code above "00") is written as in mcConv.
            If Trim(jyR.hCode) = "09" And Trim(jyR.Sutakgu) > "00" Then
                jyR.dpGubun = "01"
                jyR.dpCode = Format(Val(jyR.Sutakgu), "00")
                jyR.Gumsaymd = jyR.Ymd
                jyR.Ilto = 1.1
            End If
            ' The test results that mdh_imbec holds for the code in this month.
            jyR.Chamgo = kcomImBecSeek(msCon, msR, ktrR.kChart1, ktrR.kChart2, unionCD)

            ' The counter is raised before use and never reset here, so numbering continues across
            ' calls within one visit.
            jyDup = jyDup + 1
            jyR.Dup = jyDup
            jyR.mIlto = jyR.Dup
            jyR.OrderDay = jyR.Ymd
            jyR.OrderChongto = jyR.Chongto
            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11

            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

            ' The day count is taken after the default of 1, so rows with 3, 0 and 7 days give a
            ' maxDay of 7.
            If jyR.Chongto > maxDay Then maxDay = jyR.Chongto
        Next

        rsPres.Dispose()
        rsPres = Nothing
        objCal = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Writes one progress-note row of Gubun "A" for the visit. The text and RTF pass through
    ''' SqlStr, inUser fills both Username and inUser, and every update, sign and cert field is left
    ''' blank. progDup is read but not changed.
    ''' </summary>
    Private Sub progConvOne(jrR As clsCalculateStructure.jrRecord, ByRef progDup As Integer,
                            progTime As String, Progress As String, progressRTF As String,
                            inUser As String, inDate As String)

        Dim pnR As New modOtherStructure.progressNoteRecord

        pnR.Initialize()

        pnR.Auto = 0
        pnR.Gubun = "A"
        pnR.Saup = jrR.Saup
        pnR.Weibgu = jrR.Weibgu
        pnR.Chart = jrR.Chart
        pnR.Yuhyung = jrR.Yuhyung
        pnR.Jinchal = jrR.Jinchal
        pnR.Ymd = jrR.Ymd
        pnR.Dup = progDup
        pnR.Time = progTime
        pnR.Progess = SqlStr(Progress, 0)
        pnR.Rtf = SqlStr(progressRTF, 0)

        pnR.Username = inUser

        pnR.Etc1 = ""
        pnR.Etc2 = ""
        pnR.Etc3 = ""
        pnR.Etc4 = ""
        pnR.Etc5 = ""
        pnR.Dc = ""
        pnR.inDate = inDate
        pnR.upDate = ""
        pnR.dcDate = ""
        pnR.inUser = inUser
        pnR.upUser = ""
        pnR.dcUser = ""
        pnR.inSign = ""
        pnR.upSign = ""
        pnR.dcSign = ""
        pnR.inCert = ""
        pnR.upCert = ""
        pnR.dcCert = ""
        pnR.Etc6 = ""
        pnR.Etc7 = ""
        pnR.Etc8 = ""
        pnR.Etc9 = ""
        pnR.Etc10 = ""

        progressNoteTableInsert(pnR)
    End Sub

    ''' <summary>
    ''' Hands every mdh_pyung row whose chyymm equals Ym to ltcDRGSave along with Saup and Ym. It
    ''' returns False when the month has no rows.
    ''' </summary>
    Private Function LDRGListConv(msCon As SqlConnection, Saup As String, Ym As String) As Boolean
        Dim rsMdhPy As DataTable = Nothing
        Dim sqlTxt As String

        sqlTxt = " SELECT * FROM mdh_pyung  "
        sqlTxt = sqlTxt & " WHERE chyymm = '" & Replace(Ym, "'", "''") & "' "
        rsMdhPy = MSSQL_SELECT(msCon, sqlTxt, "")

        If rsMdhPy.Rows.Count < 1 Then
            rsMdhPy.Dispose()
            rsMdhPy = Nothing
            Return False
        Else
            For Each msPYdr As DataRow In rsMdhPy.Rows
                ltcDRGSave(msPYdr, Saup, Ym)
            Next

            rsMdhPy.Dispose()
            rsMdhPy = Nothing

            Return True
        End If

    End Function


End Class
