' Converts one month of rows from a source treatment table into the program's own record tables.
' ibwonStart reads the table named by msR.jsiTable, converts only rows that pass ibwonCheck and
' tags records Weibgu "1"; wereStart reads msR.jsoTable, converts every row and tags records
' Weibgu "2". For each converted row a jrRecord is filled, patient data is resolved through
' injukUpdate and InjukSeek, the record is inserted with jrTableInsert, a jnRecord is derived from
' it and inserted, and the row then goes to usrJsConv, usrChamgoConv, usrGyobuConv and usrTrConv.
' Both functions show progress on motherForm.barSub and motherForm.lblInfoSub and return False
' when the date range selects no rows.
Imports pelnodexModCommon
Imports pelnodexCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "Start Conversion of the Jinryo "
    ''' <summary>
    ''' Returns False when no row falls in the range and True after the loop; it has no Try block,
    ''' so an exception from any helper leaves the function and the loop stops at that row.
    ''' </summary>
    Private Function ibwonStart(ByVal msR As monthSelectRecord) As Boolean
        '################################################################################
        Dim sqlStr As String                        'Query String
        Dim mySelectData As DataTable = Nothing     'Data Table
        Dim myUsrJinryoRecord As usrJinryoRecord = New usrJinryoRecord
        Dim myJr As jrRecord = New jrRecord
        Dim myJn As jnRecord = New jnRecord
        Dim myKb As kbRecord = New kbRecord
        ' Holds the 필드2 value of the last row whose diseases and drugs were converted, starting at
        ' 0.
        Dim usrGwa As Integer

        'PANEL 초기화 
        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        ' Val turns the eight-digit msR.Fymd and msR.Lymd into numbers, and the "0000-00-00"
        ' pattern rewrites them as YYYY-MM-DD text, so the range test on 필드4 compares strings in
        ' that dashed form. Rows come back grouped by 필드2, then in date order, which the usrGwa
        ' test below depends on.
        sqlStr = " SELECT * FROM " & msR.jsiTable & " "
        sqlStr &= " WHERE 필드4 >= '" & Format(Val(msR.Fymd), "0000-00-00") & "' "
        sqlStr &= " AND 필드4 <= '" & Format(Val(msR.Lymd), "0000-00-00") & "'  "
        sqlStr &= " ORDER BY 필드2 ASC, 필드4 ASC "
        mySelectData = My_SELECT(myCon, sqlStr, "test")

        ' An empty result ends the conversion here with nothing written and the progress bar left
        ' at 0.
        If mySelectData.Rows.Count < 1 Then
            mySelectData = Nothing
            Return False
        Else
            With mySelectData
                Dim tscnt As Integer = mySelectData.Rows.Count
                Dim tscnt0 As Integer = 0
                For Each Dr As DataRow In .Rows
                    ' Lets the form repaint the progress bar and label during a long loop.
                    System.Windows.Forms.Application.DoEvents()

                    tscnt0 += 1

                    ' The same usrJinryoRecord is reused for every row, so it is reset first to
                    ' keep values from the previous row out of this one.
                    myUsrJinryoRecord.Initialize()
                    myUsrJinryoRecord.uNumber = Dr("필드1")                             '고유번호
                    myUsrJinryoRecord.iNumber = Dr("필드2")                             '고유번호
                    myUsrJinryoRecord.uChart = Trim(Dr("필드3") & "")                   '차트번호
                    myUsrJinryoRecord.uDate = Trim(Dr("필드4") & "")                   '수진일자
                    myUsrJinryoRecord.yIlsu = Dr("필드22")                             '일수

                    myUsrJinryoRecord.Chart = otherChartSeek(myUsrJinryoRecord.uChart, 0, False)
                    ' Zero-pads the looked-up chart to eight digits, e.g. "123" becomes
                    ' "00000123"; a non-numeric result gives Val 0 and so "00000000".
                    myUsrJinryoRecord.Chart = Format(Val(myUsrJinryoRecord.Chart), "00000000")

                    ' Rows that fail ibwonCheck write nothing but still advance the progress bar.
                    ' Yuhyung, Jinchal, Kwamok and Jongbl are read from myUsrJinryoRecord only
                    ' after this check, since this loop sets none of them.
                    If ibwonCheck(myUsrJinryoRecord) = True Then
                        'DB입력을 위한 자료 설정
                        myJr.Initialize()
                        myJr.Auto = 0
                        myJr.Saup = Trim(selR.Saup)               '사업장 
                        myJr.Weibgu = "1"                                                  '외래/입원 
                        myJr.Chart = myUsrJinryoRecord.Chart          '차트번호
                        myJr.Yuhyung = myUsrJinryoRecord.Yuhyung      '유형
                        myJr.Jinchal = myUsrJinryoRecord.Jinchal      '진찰료 
                        ' Dropping the dashes from the date leaves an eight-digit form, and Mid
                        ' from position 7 takes the last two digits as the day.
                        myJr.Ymd = Replace(myUsrJinryoRecord.uDate, "-", "")     '진료일자  
                        myJr.Dd = Mid(myJr.Ymd, 7, 2)           '일자 
                        myJr.Chojae = "1"                                                  '초재 
                        myJr.Kwamok = myUsrJinryoRecord.Kwamok        '과목
                        myJr.Jongbl = myUsrJinryoRecord.Jongbl        '종별  
                        ' Keeps the first five characters of the time text and removes the colon,
                        ' e.g. "09:30:15" becomes "0930".
                        myJr.Time = Replace(Strings.Left(Trim(Dr("필드6") & ""), 5), ":", "")     '수진시간  
                        myJr.Gyobu = 0                                                  '교부금액 
                        myJr.Jy = ""                                                     '급여 
                        myJr.Yewe = "*"                                                  '예외 
                        myJr.Gongje = 0                                                  '공단금액 
                        myJr.Gongsang = 0                                               '전액본인부담금 
                        myJr.Toyak = 0                                             '처방의약품 
                        myJr.Chong = 0                                                  '총금액 
                        myJr.Bon = 0                  '본인금액 
                        myJr.Chung = 0                   '청구금액 
                        myJr.Bigub = 0                         '비급여금액 
                        myJr.Chongto = 0                                                  '총투여일수 
                        myJr.Gigan = 0              '처방기간 
                        myJr.ChkTime = 0                                                     '확인자료 
                        myJr.Username = ""                                                  '입력자 
                        myJr.Etc9 = Trim(myJr.Jinchal)                     '참조
                        myJr.teChongto = 0                                                  '총투여일수   
                        ' A day count of 0 or 1 leaves teChongto at 0; only larger counts are
                        ' copied.
                        If myUsrJinryoRecord.yIlsu > 1 Then
                            myJr.teChongto = myUsrJinryoRecord.yIlsu
                        End If

                        docMeonheoSeek(myJr.Jinchal, myJr.Ymd, myJr.Etc10, myJr.Etc11)

                        usrAdmSeek(myUsrJinryoRecord, myJr.SaupKiho, myJr.Jungno, myJr.Piboname)

                        Call injukUpdate(myJr)

                        ' When the first lookup fails, bhAddInsert is called and the lookup is
                        ' repeated with the business, insurance and category fields passed as
                        ' well.
                        If InjukSeek(myJr.Chart, myJr.Yuhyung, myJr.Ymd, "", myJr.Suname, myJr.Jumin, "", "", "", "", "") = False Then
                            Call bhAddInsert(myJr)
                            InjukSeek(myJr.Chart, myJr.Yuhyung, myJr.Ymd, myJr.SaupKiho, myJr.Suname, myJr.Jumin, myJr.Jungno, myJr.Piboname, myJr.Jongbl, "", "")
                        End If

                        ' An odd digit at position 7 gives "M"; any other character, or a string
                        ' shorter than seven characters, gives "F".
                        Dim fTemp As String = Mid(myJr.Jumin, 7, 1)
                        If fTemp = "1" Or fTemp = "3" Or fTemp = "5" Or fTemp = "7" Or fTemp = "9" Then
                            myJr.Sex = "M"
                        Else
                            myJr.Sex = "F"
                        End If

                        ' Age is left unset for a blank value; otherwise the first three
                        ' characters of NaiGaesan's result are read as a number.
                        If Trim(myJr.Jumin) <> "" Then
                            myJr.Age = Val(Strings.Left(NaiGaesan(myJr.Ymd, myJr.Jumin), 3))
                        End If

                        myJr.SisulKiho = ""                           '시설기호  
                        myJr.sjHuhyu = 0                                                  '주상병 
                        myJr.sjGubun = 0                                                  '주상병 
                        myJr.Stat = 0                                                     '통계 
                        myJr.Simsa = 0                                                    '심사 
                        myJr.Gongdong = 0                                                  '공동시설 
                        myJr.Caltext = ""                                                  'Tag자료 
                        myJr.Etc1 = "0"                    '기타사항1
                        myJr.Etc2 = "0"                    '기타사항2

                        'modOtherJinryoConv
                        myJr.birthDay = birthDaySeek(myJr.Jumin)
                        myJr.encType = WSREC.Setup237

                        ' Auto is looked up before the insert with the same key fields; if that
                        ' finds nothing it stays 0 and is looked up again after jrTableInsert, so
                        ' the record reaching jnRecordSetting and the later conversions carries
                        ' the key found for the inserted row.
                        myJr.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, myJr.Saup, myJr.Weibgu, myJr.Chart, myJr.Yuhyung, myJr.Jinchal, myJr.Ymd)
                        Call jrTableInsert(msR.jinryoDbName, msR.jrTable, myJr)
                        If myJr.Auto = 0 Then
                            myJr.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, myJr.Saup, myJr.Weibgu, myJr.Chart, myJr.Yuhyung, myJr.Jinchal, myJr.Ymd)
                        End If

                        '진료내역 입력값 초기화 
                        motherForm.lblinfosub.Text = "입원진료내역변환 =>  변환년월" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & myJr.Chart _
                                                & " 수진자명:" & myJr.Suname _
                                                & " 진료일자:" & Format(Val(myJr.Ymd), "0000년 00월 00일") & " 자료 변환중..."

                        ' Built from the finished myJr, so every myJr field must be set before
                        ' this call.
                        myJn = jnRecordSetting(myJr)

                        Call jnTableInsert(msR.jinryoDbName, msR.jnTable, myJn)

                        '진료과별 상병 및  약품 정리 
                        If usrGwa <> myUsrJinryoRecord.iNumber Then
                            ' Runs once for each run of rows sharing the same 필드2, which the ORDER
                            ' BY keeps together; a first row whose 필드2 is 0 matches the starting
                            ' value and is skipped.
                            Call usrJsConv(msR, myUsrJinryoRecord, myJr, msR.disiTable)
                            usrGwa = myUsrJinryoRecord.iNumber
                        End If

                        '차트 비고정리 
                        Dim tBigo As String = Trim(Dr("필드29") & "")
                        ' The remark text in 필드29 is converted only when it is not blank.
                        If Trim(tBigo) <> "" Then
                            Call usrChamgoConv(msR, myUsrJinryoRecord, myJr, tBigo)
                        End If

                        '교부처방
                        If Val(myUsrJinryoRecord.uGyobu) > 0 Then
                            ' The Gyobu conversion is skipped when uGyobu is blank, non-numeric or
                            ' zero, since Val gives 0 for those.
                            Call usrGyobuConv(msR, myUsrJinryoRecord, myJr, myKb)
                        End If

                        '진료내역 구분 
                        Call usrTrConv(msR, myUsrJinryoRecord, myJr, myKb, msR.triTable, 0, False)

                        ' Cleared at the end of each converted row; the next row calls Initialize
                        ' on these records before filling them.
                        myUsrJinryoRecord = Nothing
                        myKb = Nothing
                        myJn = Nothing
                        myJr = Nothing
                    End If

                    With motherForm.barSub
                        ' Counts every row, converted or not. For example, row 3 of 8 gives 37.5,
                        ' which CLng rounds to the even value 38.
                        .Value = CLng(tscnt0 / tscnt * 100)
                        .Text = .Value & " %"
                    End With
                Next
            End With
            mySelectData = Nothing
            Return True
        End If
    End Function


    ''' <summary>
    ''' Unlike ibwonStart, every selected row is converted, and any exception is caught so the
    ''' function returns False after logging instead of throwing.
    ''' </summary>
    Private Function wereStart(ByVal msR As monthSelectRecord) As Boolean
        '################################################################################
        Dim sqlStr As String                        'Query String
        Dim mySelectData As DataTable = Nothing     'Data Table
        Dim myUsrJinryoRecord As usrJinryoRecord = New usrJinryoRecord
        Dim myJr As jrRecord = New jrRecord
        Dim myJn As jnRecord = New jnRecord
        Dim myKb As kbRecord = New kbRecord
        Dim tscnt0 As Integer
        Dim tscnt As Integer
        Dim tTray As String
        Dim cChart As String = ""
        Dim triGubun As Boolean = False
        Dim trCnt As Integer

        'PANEL 초기화 
        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        ' Same dashed date range as ibwonStart but on 필드5; sorting by 필드2, then 필드5, then 필드1
        ' keeps each chart's visits on one date together for the chart-and-date grouping below.
        sqlStr = " SELECT * FROM " & msR.jsoTable & " "
        sqlStr &= " WHERE 필드5 >= '" & Format(Val(msR.Fymd), "0000-00-00") & "' "
        sqlStr &= " AND 필드5 <= '" & Format(Val(msR.Lymd), "0000-00-00") & "' "
        sqlStr &= " ORDER BY 필드2 ASC, 필드5 ASC, 필드1 ASC "
        mySelectData = My_SELECT(myCon, sqlStr, "test")

        If mySelectData.Rows.Count < 1 Then
            mySelectData = Nothing
            Return False
        Else
            Try
                ' Set before the loop so a finished loop returns True; the Catch sets it back to
                ' False.
                wereStart = True

                With mySelectData
                    tscnt = mySelectData.Rows.Count
                    tscnt0 = 0
                    For Each Dr As DataRow In .Rows
                        System.Windows.Forms.Application.DoEvents()

                        tscnt0 += 1

                        myUsrJinryoRecord.Initialize()
                        myUsrJinryoRecord.uNumber = Dr("필드1")                  '고유번호
                        myUsrJinryoRecord.uChart = Trim(Dr("필드2") & "")        '차트번호
                        myUsrJinryoRecord.uDate = Trim(Dr("필드5") & "")         '수진일자

                        myUsrJinryoRecord.Chart = otherChartSeek(myUsrJinryoRecord.uChart, 0, False)
                        myUsrJinryoRecord.Chart = Format(Val(myUsrJinryoRecord.Chart), "00000000")

                        ' The year prefix is compared as text, so dates before 2001 take 필드66 and
                        ' later ones take 필드67.
                        If Strings.Left(myUsrJinryoRecord.uDate, 4) < "2001" Then
                            myUsrJinryoRecord.uGyobu = Trim(Dr("필드66") & "")    '진료과 
                        Else
                            myUsrJinryoRecord.uGyobu = Trim(Dr("필드67") & "")    '진료과 
                        End If
                        ' The period defaults to 7 when 필드64 is blank or non-numeric.
                        myUsrJinryoRecord.uGigan = 7                             '기간 
                        If IsNumeric(Trim(Dr("필드64") & "")) Then
                            myUsrJinryoRecord.uGigan = CInt(Dr("필드64"))
                        End If
                        ' A blank or non-numeric 필드39 gives 0.
                        myUsrJinryoRecord.uChongto = 0                           '총투여일수
                        If IsNumeric(Trim(Dr("필드39") & "")) Then
                            myUsrJinryoRecord.uChongto = CInt(Dr("필드39"))      '총투여일수
                        End If
                        myUsrJinryoRecord.Simya = Dr("필드7")                      '심야 

                        'DB입력을 위한 자료 설정
                        myJr.Initialize()
                        myJr.Auto = 0
                        myJr.Saup = Trim(selR.Saup)                             '사업장 
                        myJr.Weibgu = "2"                                       '외래/입원 
                        myJr.Chart = myUsrJinryoRecord.Chart               '차트번호
                        myJr.Jongbl = ""                                    '종별

                        ' myJr.Jongbl is set to "" just before it is passed to usrYuhyungSeek
                        ' along with 필드10.
                        myJr.Yuhyung = usrYuhyungSeek(Trim(Dr("필드10") & ""), myJr.Jongbl, "", "", "", "", "", "")
                        myJr.Ymd = Replace(myUsrJinryoRecord.uDate, "-", "")    '진료일자  
                        myJr.Dd = Mid(myJr.Ymd, 7, 2)       '일자 

                        myJr.Jinchal = usrJinchalSeek(Trim(Dr("필드45") & ""), myJr.Ymd)    '진찰료 

                        myJr.Chojae = Trim(Dr("필드6") & "")                            '초재 
                        ' A 필드7 value of "2" remaps the visit code: "1" becomes "3" and anything
                        ' else becomes "4"; other 필드7 values keep 필드6 as read.
                        If Trim(myUsrJinryoRecord.Simya) = "2" Then
                            If Trim(myJr.Chojae) = "1" Then
                                myJr.Chojae = "3"
                            Else
                                myJr.Chojae = "4"
                            End If
                        End If
                        myJr.Kwamok = Trim(Dr("필드16") & "")            '과목
                        myJr.Time = Replace(Strings.Left(Trim(Dr("필드17") & ""), 5), ":", "")     '수진시간  
                        myJr.Gyobu = 0                                                  '교부금액 
                        myJr.Jy = ""                                                     '급여 
                        ' The exception code comes from 필드67 before 2001 and from 필드65 afterwards,
                        ' using the same text comparison on the year.
                        If Strings.Left(myJr.Ymd, 4) < "2001" Then
                            myJr.Yewe = Trim(Dr("필드67") & "")              '예외 
                        Else
                            myJr.Yewe = Trim(Dr("필드65") & "")              '예외 
                        End If

                        ' Keeps the code only if it is numeric, at most two characters and at
                        ' least 1, e.g. "03" stays while "0" and "123" become "".
                        If IsNumeric(myJr.Yewe) And Len(myJr.Yewe) <= 2 Then
                            If CInt(myJr.Yewe) < 1 Then
                                myJr.Yewe = ""
                            End If
                        Else
                            myJr.Yewe = ""
                        End If

                        ' A positive numeric uGyobu clears the code; otherwise selR.yeweRegion set
                        ' to True replaces whatever the check above left with "01".
                        If IsNumeric(myUsrJinryoRecord.uGyobu) And Val(myUsrJinryoRecord.uGyobu) > 0 Then
                            myJr.Yewe = ""
                        Else
                            If selR.yeweRegion = True Then
                                myJr.Yewe = "01"
                            End If
                        End If

                        myJr.Gongje = 0                                                  '공단금액 
                        myJr.Gongsang = 0                                               '전액본인부담금 
                        myJr.Toyak = 0                                             '처방의약품 
                        myJr.Chong = 0                                                  '총금액 
                        myJr.Bon = 0                  '본인금액 
                        myJr.Chung = 0                   '청구금액 
                        myJr.Bigub = 0                         '비급여금액 
                        myJr.Chongto = 0                                                  '총투여일수 
                        myJr.Gigan = 0    '처방기간 
                        myJr.ChkTime = 0                                                     '확인자료 
                        myJr.Username = ""                                                  '입력자 
                        myJr.Etc9 = Trim(myJr.Jinchal)                     '참조
                        myJr.teChongto = 0                                                  '총투여일수   

                        ' Unlike ibwonStart, these three fields are read straight from the row
                        ' through GetStr instead of usrAdmSeek.
                        myJr.SaupKiho = GetStr(Trim(Dr("필드11") & ""), 0)              '사업장 기호

                        myJr.Jungno = GetStr(Trim(Dr("필드12") & ""), 0)
                        myJr.Piboname = GetStr(Trim(Dr("필드13") & ""), 0)

                        docMeonheoSeek(myJr.Jinchal, myJr.Ymd, myJr.Etc10, myJr.Etc11)

                        Call injukUpdate(myJr)

                        If InjukSeek(myJr.Chart, myJr.Yuhyung, myJr.Ymd, "", myJr.Suname, myJr.Jumin, "", "", "", "", "") = False Then
                            Call bhAddInsert(myJr)
                            InjukSeek(myJr.Chart, myJr.Yuhyung, myJr.Ymd, myJr.SaupKiho, myJr.Suname, myJr.Jumin, myJr.Jungno, myJr.Piboname, myJr.Jongbl, "", "")
                        End If

                        Dim fTemp As String = Mid(myJr.Jumin, 7, 1)
                        If fTemp = "1" Or fTemp = "3" Or fTemp = "5" Or fTemp = "7" Or fTemp = "9" Then
                            myJr.Sex = "M"
                        Else
                            myJr.Sex = "F"
                        End If

                        ' Unlike ibwonStart, NaiGaesan is called even when the patient value is
                        ' blank.
                        myJr.Age = Val(Strings.Left(NaiGaesan(myJr.Ymd, myJr.Jumin), 3))
                        myJr.SisulKiho = ""                           '시설기호  
                        myJr.sjHuhyu = 0                                                  '주상병 
                        myJr.sjGubun = 0                                                  '주상병 
                        myJr.Stat = 0                                                     '통계 
                        myJr.Simsa = 0                                                    '심사 
                        myJr.Gongdong = 0                                                  '공동시설 
                        myJr.Caltext = ""                                                  'Tag자료 
                        myJr.Etc1 = "0"                    '기타사항1
                        myJr.Etc2 = "0"                    '기타사항2

                        myJr.birthDay = birthDaySeek(myJr.Jumin)
                        myJr.encType = WSREC.Setup237
                        ' Same seek, insert and re-seek sequence for Auto as in ibwonStart, so
                        ' later conversions get the key of the stored record.
                        myJr.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, myJr.Saup, myJr.Weibgu, myJr.Chart, myJr.Yuhyung, myJr.Jinchal, myJr.Ymd)
                        Call jrTableInsert(msR.jinryoDbName, msR.jrTable, myJr)
                        If myJr.Auto = 0 Then
                            myJr.Auto = jrAutoSeek(msR.jinryoDbName, msR.jrTable, myJr.Saup, myJr.Weibgu, myJr.Chart, myJr.Yuhyung, myJr.Jinchal, myJr.Ymd)
                        End If

                        '진료내역 입력값 초기화 
                        motherForm.lblinfosub.Text = "외래진료내역변환 => (" & tscnt0 & "/" & tscnt & ")" _
                                                & "  변환년월:" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & myJr.Chart _
                                                & " 수진자명:" & myJr.Suname _
                                                & " 진료일자:" & Format(Val(myJr.Ymd), "0000년 00월 00일") & " 자료 변환중..."

                        ' The jnRecord is derived from myJr only after Auto has been settled.
                        myJn = jnRecordSetting(myJr)
                        Call jnTableInsert(msR.jinryoDbName, msR.jnTable, myJn)

                        '진료과별 상병 및  약품 정리 
                        Call usrJsConv(msR, myUsrJinryoRecord, myJr, msR.disoTable)

                        ' Outpatient remarks come from 필드38 and are converted only when not blank.
                        Dim tBigo As String = Trim(Dr("필드38") & "")
                        If Trim(tBigo) <> "" Then
                            Call usrChamgoConv(msR, myUsrJinryoRecord, myJr, tBigo)
                        End If
                        '교부처방이 있으면...'
                        If Val(myUsrJinryoRecord.uGyobu) > 0 Then
                            Call usrGyobuConv(msR, myUsrJinryoRecord, myJr, myKb)
                        End If

                        '진료내역 구분
                        triGubun = False

                        ' Concatenating the eight-digit chart and the date forms one key per chart
                        ' and day, e.g. "00000123" followed by the date digits. When it differs
                        ' from the previous row's key, triGubun becomes True and trCnt returns to
                        ' 0, so usrTrConv can tell the first row of each chart-and-day group from
                        ' the rows that follow it.
                        tTray = myJr.Chart & myJr.Ymd
                        If Trim(cChart) <> Trim(tTray) Then
                            triGubun = True
                            trCnt = 0
                            cChart = tTray
                        End If

                        ' Between new chart-and-day keys this loop does not change trCnt itself,
                        ' so the value passed here is whatever the previous call left it at.
                        Call usrTrConv(msR, myUsrJinryoRecord, myJr, myKb, msR.troTable, trCnt, triGubun)

                        ' Cleared after each row and re-initialised at the start of the next.
                        myUsrJinryoRecord = Nothing
                        myKb = Nothing
                        myJn = Nothing
                        myJr = Nothing

                        With motherForm.barSub
                            ' Every selected row advances the bar, e.g. row 8 of 8 gives 100.
                            .Value = CLng(tscnt0 / tscnt * 100)
                            .Text = .Value & " %"
                        End With

                    Next
                End With
                mySelectData = Nothing

            Catch ex As Exception
                ' Any exception stops the loop at the current row, returns False and passes the
                ' connection state to ErrLog2.
                wereStart = False
                ErrLog2(myCon.State, False)
            End Try

        End If

    End Function
#End Region

End Class
