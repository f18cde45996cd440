' Turns one evaluation or visit, taken from emrProADRGRecord, emrProJinryoRecord and the
' calculation record jrRecord, into rows for local tables: pne, sep and ltcDrgList evaluations, a
' discharge-medication line, a 교부 record with its prescription update, and nursing and vital-sign
' rows. The three evaluation savers read the same packed string 평가표자료(1): eight positions of date,
' then one-position answers from position 9, then a doctor code. They fill every field first and
' only then ask an AutoSeek helper for Auto before calling the matching TableInsert. The nursing
' routines query dbchart, walk the rows in order, and hand each row to a per-row converter.
Imports cspCalculateStructure
Imports cspModCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "PNE 저장"

    ''' <summary>
    ''' Answers Q1 to Q6 come from positions 9 to 14 and the doctor code from position 15. Val turns
    ''' each one-position answer into a number, so a blank or non-digit position gives 0 rather than
    ''' an error.
    ''' </summary>
    Private Sub pneSave(ByVal epaR As emrProADRGRecord, ByVal epjR As emrProJinryoRecord,
                        ByVal jrR As clsCalculateStructure.jrRecord)
        Dim pR As pneRecord = Nothing
        pR.Initialize()

        pR.Auto = 0
        pR.Chart = jrR.Chart
        pR.Yuhyung = jrR.Yuhyung
        pR.Ibymd = epjR.Ibymd
        pR.Startymd = epjR.Startymd
        pR.Suname = jrR.Suname
        pR.Sex = jrR.Sex
        pR.Nai = jrR.Age
        pR.Jumin = jrR.Jumin
        pR.Byungsil = epjR.bsCode
        ' The first eight positions are stored as Ymd unchanged, so the date keeps whatever format
        ' the source string uses.
        pR.Ymd = HMid(epaR.평가표자료(1), 1, 8, False)
        pR.Q1 = Val(HMid(epaR.평가표자료(1), 9, 1, False))
        pR.Q2 = Val(HMid(epaR.평가표자료(1), 10, 1, False))
        pR.Q3 = Val(HMid(epaR.평가표자료(1), 11, 1, False))
        pR.Q4 = Val(HMid(epaR.평가표자료(1), 12, 1, False))
        pR.Q5 = Val(HMid(epaR.평가표자료(1), 13, 1, False))
        pR.Q6 = Val(HMid(epaR.평가표자료(1), 14, 1, False))
        pR.Doctor = HMid(epaR.평가표자료(1), 15, 1, False)
        pR.Tester = epaR.작성자이름
        pR.inUser = epaR.작성자
        ' CDate throws if 등록일시 cannot be read as a date; a valid value becomes a 14-digit
        ' yyyyMMddHHmmss string.
        pR.inDate = Format(CDate(epaR.등록일시), "yyyyMMddHHmmss")
        pR.encType = WSREC.Setup237

        ' Auto is looked up only after Chart, Yuhyung, Ibymd and Startymd are set, because those
        ' four values are the seek key; the 0 assigned above is always replaced here.
        pR.Auto = pneAutoSeek(pR.Chart, pR.Yuhyung, pR.Ibymd, pR.Startymd)
        pneTableInsert(pR)
    End Sub

#End Region

#Region "F-17 1인실일반입원진료관리료 SEP저장"

    ''' <summary>
    ''' Uses the same string layout as pneSave but a shorter answer set: Q1 at position 9, Q21 to
    ''' Q24 at positions 10 to 13, and the doctor code at 14.
    ''' </summary>
    Private Sub SEPSave(ByVal epaR As emrProADRGRecord, ByVal epjR As emrProJinryoRecord,
                        ByVal jrR As clsCalculateStructure.jrRecord)
        Dim sR As sepRecord = Nothing

        sR.Auto = 0
        sR.Chart = jrR.Chart
        sR.Yuhyung = jrR.Yuhyung
        sR.Ibymd = epjR.Ibymd
        sR.Startymd = epjR.Startymd
        sR.Suname = jrR.Suname
        sR.Sex = jrR.Sex
        sR.Nai = jrR.Age
        sR.Jumin = jrR.Jumin
        sR.Byungsil = epjR.bsCode
        sR.Ymd = HMid(epaR.평가표자료(1), 1, 8, False)
        sR.Q1 = Val(HMid(epaR.평가표자료(1), 9, 1, False))
        sR.Q21 = Val(HMid(epaR.평가표자료(1), 10, 1, False))
        sR.Q22 = Val(HMid(epaR.평가표자료(1), 11, 1, False))
        sR.Q23 = Val(HMid(epaR.평가표자료(1), 12, 1, False))
        sR.Q24 = Val(HMid(epaR.평가표자료(1), 13, 1, False))
        sR.Doctor = HMid(epaR.평가표자료(1), 14, 1, False)
        sR.Tester = epaR.작성자이름
        sR.inUser = epaR.작성자
        sR.inDate = Format(CDate(epaR.등록일시), "yyyyMMddHHmmss")
        sR.encType = WSREC.Setup237

        sR.Auto = sepAutoSeek(sR.Chart, sR.Yuhyung, sR.Ibymd, sR.Startymd)
        sepTableInsert(sR)
    End Sub

#End Region

#Region "간호간병통합서비스 지정 저장"

    ''' <summary>
    ''' 간호간병통합서비스 지정 저장
    ''' </summary>
    Private Function specifySave(ByVal epaR As emrProADRGRecord, ByVal epjR As emrProJinryoRecord,
                                 ByVal jrR As clsCalculateStructure.jrRecord, ByVal Index As Integer) As Boolean
        Dim lR As ltcDrgListRecord = Nothing
        lR.Initialize()

        lR.Version = "090"
        lR.Saup = jrR.Saup
        lR.Chart = jrR.Chart
        lR.Yuhyung = jrR.Yuhyung
        lR.Ibymd = epjR.Ibymd
        lR.Fibymd = epjR.FIbymd
        lR.Startymd = epjR.Startymd
        lR.Jinchal = jrR.Jinchal
        lR.Index = Index
        lR.Suname = jrR.Suname
        lR.Jumin = jrR.Jumin
        lR.Sex = jrR.Sex
        lR.Nai = jrR.Age
        lR.Byungsil = epjR.bsCode

        ' Type "08" takes the SYoyangNo of the WKSREC entry for this Saup with "0" appended, and
        ' every other type takes Yoyangno. Trim lets a padded "08" match.
        If Trim(lR.Yuhyung) = "08" Then
            lR.YoyangKiho = WKSREC(lR.Saup).SYoyangNo & "0"
        Else
            lR.YoyangKiho = WKSREC(lR.Saup).Yoyangno
        End If
        lR.Ymd = HMid(epaR.평가표자료(1), 1, 8, False)

        lR.lineText = ""

        ' Index sets how many answers are read and where the doctor code sits: 1 reads six flags
        ' (positions 9-14) with the doctor code at 15, 2 reads five (9-13) with it at 14, and 3
        ' reads three (9-11) with it at 12. Each answer equal to 1 becomes "Y" and anything else
        ' "N". For example, with Index 3 and positions 9-11 holding 1, 2 and 1, lineText is
        ' "Y/N/Y/" followed by Ymd.
        Select Case Index
            Case 1
                lR.lineText = IIf(Val(HMid(epaR.평가표자료(1), 9, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 10, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 11, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 12, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 13, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 14, 1, False)) = 1, "Y", "N") & "/" & lR.Ymd
                lR.Doctor = HMid(epaR.평가표자료(1), 15, 1, False)
            Case 2
                lR.lineText = IIf(Val(HMid(epaR.평가표자료(1), 9, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 10, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 11, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 12, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 13, 1, False)) = 1, "Y", "N") & "/" & lR.Ymd
                lR.Doctor = HMid(epaR.평가표자료(1), 14, 1, False)
            Case 3
                lR.lineText = IIf(Val(HMid(epaR.평가표자료(1), 9, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 10, 1, False)) = 1, "Y", "N") & "/" &
                              IIf(Val(HMid(epaR.평가표자료(1), 11, 1, False)) = 1, "Y", "N") & "/" & lR.Ymd
                lR.Doctor = HMid(epaR.평가표자료(1), 12, 1, False)
            ' Any other Index returns False before the seek and insert, so nothing is written.
            Case Else
                Return False
        End Select

        lR.Tester = epaR.작성자이름
        lR.inUser = epaR.작성자
        lR.inDate = Format(CDate(epaR.등록일시), "yyyyMMddHHmmss")
        lR.encType = WSREC.Setup237

        ' Unlike the pne and sep keys, this one also includes Saup and Index, so each Index gets
        ' its own lookup for the same admission.
        lR.Auto = ldlAutoSeek(lR.Saup, lR.Chart, lR.Yuhyung, lR.Ibymd, lR.Startymd, lR.Index)
        ldlTableInsert(lR)

        Return True
    End Function

#End Region

#Region "퇴원약조제료"

    ''' <summary>
    ''' Dup is ByRef and is incremented before use, so the caller's counter advances and this row
    ''' takes the next number. The same number is also stored in rIlto.
    ''' </summary>
    Private Sub tewonTalmeroInsert(ByVal msR As monthSelectRecord, ByVal jrR As clsCalculateStructure.jrRecord, ByRef Dup As Integer)
        Dim jyR As clsCalculateStructure.jyRecord = Nothing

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
        jyR.ysCode = "00001000"
        jyR.Myung = "퇴원약조제료"
        ' A Wecode of "*" also keeps this row out of kbConv's jy_gyobu update, which only matches
        ' an empty jy_wecode.
        jyR.Wecode = "*"                            '* 청구 X
        jyR.hCode = "03"                            '처방 > 내복약
        jyR.mCode = "22"                            '수가 > 1133
        jyR.Ilto = 1
        jyR.Haesu = 1
        ' The total comes from jrR.teChongto and is copied to OrderChongto. OrderDay repeats the
        ' trimmed Ymd.
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"

        jyR.Etc8 = jyR.Jinchal
        ' The Etc fields shift by one: jyR.Etc9 takes jrR.Etc10 and jyR.Etc10 takes jrR.Etc11.
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11
        jyR.rIlto = jyR.Dup
        jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR) 'DREUGA 테이블 INSERT

        jyR = Nothing
    End Sub

#End Region

#Region "교부료 변환"
    ''' <summary>
    ''' 교부료 변환 및 처방테이블 업데이트
    ''' </summary>
    Private Function kbConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord,
                            ByVal epjR As emrProJinryoRecord,
                            ByVal jrR As clsCalculateStructure.jrRecord) As Boolean
        Dim myDr As DataTable
        Dim mySql As String
        Dim kR As clsCalculateStructure.kbRecord = Nothing
        '적용 레코드 sql
        Dim jySql As String = ""

        ' Reads the non-deleted issue rows for this prescription number (epjR.연번) and visit date.
        ' Sorting by 교부번호 ascending puts the smallest number in row 0, which is the one used
        ' below.
        mySql = " SELECT * FROM dbinfor..원외처방발급정보 "
        mySql += " WHERE 처방번호 = '" & Replace(epjR.연번, "'", "''") & "' "
        mySql += " AND 내원일 = '" & Replace(epjR.내원일, "'", "''") & "' "
        mySql += " AND 삭제 = '' "
        mySql += " ORDER BY 교부번호 ASC "
        myDr = MSSQL_SELECT(msCon, mySql, "")
        ' With no matching row the function returns False before any insert or update.
        If myDr.Rows.Count < 1 Then
            myDr = Nothing
            Return False
        End If

        kR.Initialize()
        kR.jrAuto = jrR.Auto
        kR.Saup = jrR.Saup
        kR.Weibgu = jrR.Weibgu
        kR.Chart = jrR.Chart
        kR.Yuhyung = jrR.Yuhyung
        kR.Jinchal = jrR.Jinchal
        kR.Dd = Trim(jrR.Dd)
        kR.Ymd = Trim(jrR.Ymd)
        ' CInt throws if 교부번호 is null or not numeric.
        kR.Gyobu = CInt(myDr.Rows(0)("교부번호"))
        kR.Gigan = 7
        kR.Chongto = epjR.kbChongto
        kbTableInsert(msR.jinryoDbName, msR.kbTable, kR)

        ' Stamps the 교부번호 on every prescription row for the same saup, weibgu, chart, yuhyung,
        ' jinchal and ymd whose hcode is 03 or 04 and whose wecode is empty. Each value has its
        ' single quotes doubled so it stays inside its SQL literal.
        jySql = " UPDATE " & msR.jyTable & " SET "
        jySql += vbLf & " jy_gyobu = " & kR.Gyobu & " "
        jySql += vbLf & " WHERE jy_saup = '" & Replace(jrR.Saup, "'", "''") & "' "
        jySql += vbLf & " AND jy_weibgu = '" & Replace(jrR.Weibgu, "'", "''") & "' "
        jySql += vbLf & " AND jy_chart = '" & Replace(jrR.Chart, "'", "''") & "' "
        jySql += vbLf & " AND jy_yuhyung = '" & Replace(jrR.Yuhyung, "'", "''") & "' "
        jySql += vbLf & " AND jy_jinchal = '" & Replace(jrR.Jinchal, "'", "''") & "' "
        jySql += vbLf & " AND jy_ymd = '" & Replace(jrR.Ymd, "'", "''") & "' "
        jySql += vbLf & " AND (( jy_hcode = '03' OR jy_hcode = '04') AND jy_wecode = '' ) "
        Call My_EXECUTE(myCon, jySql, msR.jinryoDbName)

        myDr.Dispose()
        myDr = Nothing

        Return True
    End Function

#End Region

#Region "수가담당자 이름 검색을 위한"
    ''' <summary>
    ''' 수가담당자 성명 검색
    ''' </summary>
    Private Function epUserNameSeek(ByVal msCon As SqlClient.SqlConnection,
                                    ByVal 수정자ID As String) As String

        Dim myDr As DataTable
        Dim mySql As String

        ' Looks up the user by code and returns the trimmed 성명 of the first matching row, or ""
        ' when none matches.
        mySql = " SELECT * FROM dbbasic..사용자정보  "
        mySql += " WHERE 코드 = '" & Replace(수정자ID, "'", "''") & "' "
        myDr = MSSQL_SELECT(msCon, mySql, "")

        If myDr.Rows.Count < 1 Then
            Return ""
        End If

        ' Appending "" turns a DBNull 성명 into an empty string before Trim.
        Return Trim(myDr.Rows(0)("성명") & "")
    End Function
#End Region

#Region "간호테이블"
    Private Sub nsConvFromDr(ByVal dR As DataRow, ByVal epjR As emrProJinryoRecord,
                             ByVal jrR As clsCalculateStructure.jrRecord,
                             ByVal Nurse As String,
                             ByRef nsDup As Integer)
        Dim nR As nsRecord = Nothing
        Dim Neyong2 As String = ""

        Neyong2 = Trim(dR.Item("간호기록") & "")
        ' A row with a blank 간호기록 returns before nsDup is incremented, so Dup numbers stay
        ' consecutive over the rows actually written.
        If Trim(Neyong2) = "" Then Exit Sub

        nsDup += 1

        nR.Initialize()
        nR.Shift = "D"
        nR.Auto = 0
        nR.Saup = jrR.Saup
        nR.Chart = jrR.Chart
        nR.Ibymd = epjR.FIbymd
        ' The hyphens are removed, so a value like YYYY-MM-DD becomes YYYYMMDD. The time below
        ' likewise changes from HH:MM to HHMM.
        nR.Ymd = Replace(Trim(dR.Item("일자") & ""), "-", "")
        nR.Dup = nsDup
        nR.Time = Replace(Trim(dR.Item("간호시각") & ""), ":", "")
        nR.Teymd = ""      '2018-01-09 ICR에 따라 공란 처리
        nR.Yuhyung = ""
        nR.bsCode = ""
        nR.Jinchal = ""
        nR.Suname = ""
        nR.Jumin = ""
        nR.Nurse = Nurse
        nR.Weymd = ""
        nR.Neyong1 = ""
        nR.Neyong2 = SqlStr(Neyong2, 0)
        nR.Username = Trim(dR.Item("등록") & "")
        nR.ntpsAuto = 0
        nR.Etc1 = ""
        nR.Etc2 = ""
        nR.Etc3 = ""
        nR.Etc4 = ""
        nR.Etc5 = ""
        nR.NeyongRTF1 = ""
        nR.NeyongRTF2 = ""
        ' CDate throws if 등록일시 is empty or not a date.
        nR.inDate = Format(CDate(Trim(dR.Item("등록일시") & "")), "yyyyMMddHHmmss")
        nR.upDate = ""
        nR.dcDate = ""
        nR.upUser = ""
        nR.dcUser = ""
        nR.inSign = ""
        nR.upSign = ""
        nR.dcSign = ""
        nR.inCert = ""
        nR.upCert = ""
        nR.dcCert = ""
        nR.Etc6 = ""
        nR.Etc7 = ""
        nR.Etc8 = ""
        nR.Etc9 = ""
        nR.Etc10 = ""

        ' These three fields are cleared above and then set from jrR, so the stored values are
        ' always jrR's.
        nR.Suname = jrR.Suname
        nR.Yuhyung = jrR.Yuhyung
        nR.Jinchal = jrR.Jinchal

        nsTableInsert(nR)
    End Sub

    Private Sub nsConvOne(ByVal msCon As SqlClient.SqlConnection,
                          ByVal epjR As emrProJinryoRecord,
                          ByVal jrR As clsCalculateStructure.jrRecord)
        Dim myDr As DataTable
        Dim mySql As String
        ' nsDup starts at 0 on every call, so Dup numbering restarts at 1 for each admission and
        ' date converted.
        Dim nsDup As Integer = 0
        Dim Nurse As String = ""

        ' Only unconfirmed (확인 <> '1') and non-deleted records are read, and the 순번 order sets the
        ' order in which Dup numbers are handed out.
        mySql = " SELECT * FROM dbchart..간호기록  "
        mySql += " WHERE 연번 = '" & Replace(epjR.입원연번, "'", "''") & "' "
        mySql += " AND 일자 = '" & Replace(epjR.내원일, "'", "''") & "' "
        mySql += " AND 확인 <> '1' "
        mySql += " AND 삭제 = '' "
        mySql += " ORDER BY 순번 ASC "
        myDr = MSSQL_SELECT(msCon, mySql, "")
        If myDr.Rows.Count < 1 Then
            myDr.Dispose()
            myDr = Nothing
            Exit Sub
        End If

        For Each dR As DataRow In myDr.Rows
            ' Each row passes its own 간호사 value as the nurse, so one day's records can carry
            ' different nurses.
            Nurse = Trim(dR.Item("간호사") & "")
            nsConvFromDr(dR, epjR, jrR, Nurse, nsDup)
        Next

        myDr.Dispose()
        myDr = Nothing
    End Sub

    Private Sub vsConvOne(ByVal msCon As SqlClient.SqlConnection,
                          ByVal epjR As emrProJinryoRecord,
                          ByVal jrR As clsCalculateStructure.jrRecord)
        Dim myDr As DataTable
        Dim mySql As String
        Dim Nurse As String = ""

        ' Reads only BST and TPR entries for the admission and date. Sorting by 시각 and then 구분
        ' means that at the same time a BST row is passed on before a TPR row.
        mySql = " SELECT * FROM dbchart..간호체크타임테이블  "
        mySql += " WHERE 입원연번 = '" & Replace(epjR.입원연번, "'", "''") & "' "
        mySql += " AND 일자 = '" & Replace(epjR.내원일, "'", "''") & "' "
        mySql += " AND 구분 IN ( 'BST', 'TPR' ) "
        mySql += " AND 삭제 = '' "
        mySql += " ORDER BY 시각 ASC, 구분 ASC "
        myDr = MSSQL_SELECT(msCon, mySql, "")
        If myDr.Rows.Count < 1 Then
            myDr = Nothing
            Exit Sub
        End If

        For Each dR As DataRow In myDr.Rows
            Nurse = Trim(dR.Item("입력자") & "")
            ' No shared counter is passed here; the connection and the row's 입력자 value go to
            ' vsConvFromDr instead.
            vsConvFromDr(msCon, dR, epjR, jrR, Nurse)
        Next

        myDr = Nothing
    End Sub
#End Region

End Class
