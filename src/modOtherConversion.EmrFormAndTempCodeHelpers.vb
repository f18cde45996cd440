Imports pelnodexModCommon

Partial Module modOtherConversion
    '하나의 처방단위로 JC에 기록
    '    Dup는 기록후 리턴
    '    chGubun : 1: 일반처방,  2: 처방가 산정에서 추가된 생성된 처방(유축)
    '    spGubun : 1 : 처방코드 직접입력, 2: 처방코드 없음(검체)
    Public Function jcInsertOne(jinryoDbName As String, jcTable As String, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef Dup As Integer, chGubun As String, spGubun As String,
                                spCode As String, Chamgo As String, Optional ysCode As String = "", Optional jySeq As Integer = 0, Optional oHanbang As Boolean = False) As Boolean
        ' Builds one jc row that copies the visit keys from jrR, takes the next Dup number and
        ' writes it with jcTableInsert. It returns True on every path.
        Dim jcR = New pelnodexCalculateStructure.clsCalculateStructure.jcRecord
        ' Dup is ByRef and is raised before use, so repeated calls with the same variable number
        ' rows in sequence. For example, a counter seeded at 4 gives 5 and then 6.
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
        jcR.chGubun = chGubun
        jcR.spGubun = spGubun
        jcR.spCode = spCode
        jcR.ysCode = ysCode
        jcR.jyDup = jySeq
        jcR.Chamgo = Chamgo
        jcR.Username = ""
        jcTableInsert(jinryoDbName, jcTable, jcR)
        Return True
    End Function

    ''' <summary>
    ''' Returns prog_auto of the first progressnote row that matches all eight keys and is not
    ''' marked prog_dc '1'. It returns 0 when no row matches.
    ''' </summary>
    Public Function progAutoSeek(Gubun As String, Saup As String, Weibgu As String, Chart As String, Yuhyung As String, Jinchal As String, Ymd As String, Dup As Long) As Double
        'progressNote 테이블에서 관련 데이터의 auto를 찾아 되돌림
        Dim sqlT As String = " SELECT prog_auto FROM progressnote "
        sqlT = sqlT & " WHERE prog_gubun = '" & Gubun & "' "
        sqlT = sqlT & " AND prog_saup = '" & Saup & "' "
        sqlT = sqlT & " AND prog_weibgu = '" & Weibgu & "' "
        sqlT = sqlT & " AND prog_chart = '" & Chart & "' "
        sqlT = sqlT & " AND prog_yuhyung = '" & Yuhyung & "' "
        sqlT = sqlT & " AND prog_jinchal = '" & Jinchal & "' "
        sqlT = sqlT & " AND prog_ymd = '" & Ymd & "' "
        ' Dup is appended without quotes, so it is compared as a number.
        sqlT = sqlT & " AND prog_dup = " & Dup & " "
        sqlT = sqlT & " AND prog_dc <> '1' "
        Dim proR As DataTable = My_SELECT(myCon, sqlT, WSREC.DBDir)
        If proR.Rows.Count < 1 Then
            Return 0
        Else
            Return proR.Rows(0).Item("prog_auto")
        End If
    End Function

    ''' <summary>
    ''' Looks up the chart-form key in the "emr" database by visit keys, form code and ecf_etc5. The
    ''' first match wins, and 0 means no form exists yet.
    ''' </summary>
    Public Function ecfAutoSeek(Saup As String, Weibgu As String, Chart As String, Yuhyung As String, Jinchal As String, Ymd As String, mrfCode As String, Etc5 As String) As Integer
        Dim ecfR As DataTable = Nothing
        Dim sqlT As String = ""
        sqlT = " SELECT ecf_auto FROM emrchartforms "
        sqlT = sqlT & " WHERE ecf_saup = '" & Saup & "' "
        sqlT = sqlT & " AND ecf_weibgu = '" & Weibgu & "' "
        sqlT = sqlT & " AND ecf_chart = '" & Chart & "' "
        sqlT = sqlT & " AND ecf_yuhyung = '" & Yuhyung & "' "
        sqlT = sqlT & " AND ecf_jinchal = '" & Jinchal & "' "
        sqlT = sqlT & " AND ecf_ymd = '" & Ymd & "' "
        sqlT = sqlT & " AND ecf_mrfcode = '" & mrfCode & "' "
        sqlT = sqlT & " AND ecf_etc5 = '" & Etc5 & "' "
        ecfR = My_SELECT(myCon, sqlT, "emr")
        If ecfR.Rows.Count < 1 Then
            Return 0
        Else
            Return ecfR.Rows(0).Item("ecf_auto")
        End If
    End Function

    ''' <summary>
    ''' REPLACE overwrites any mrform row with the same key, so re-importing a form definition
    ''' updates it instead of failing.
    ''' </summary>
    Public Sub mrFormTableInsert(mrfR As modOtherStructure.mrFormRecord)
        Dim sqlT As String = " REPLACE INTO mrform "
        sqlT = sqlT & "  ( mrf_code, mrf_name, mrf_formname, mrf_lclass, mrf_mclass, mrf_sclass, mrf_kind, mrf_part, mrf_esign, mrf_essentiality, mrf_deficiency, mrf_fidelity, "
        sqlT = sqlT & " mrf_alluse, mrf_notinquire, mrf_input, mrf_inscribeauth, mrf_inquireauth, mrf_symd, mrf_eymd, mrf_image, mrf_file, mrf_html, mrf_xml, mrf_form, mrf_username, "
        sqlT = sqlT & " mrf_orientation, mrf_header, mrf_footer, mrf_margin_bottom, mrf_margin_left, mrf_margin_right, mrf_margin_top, mrf_zoom, mrf_tofit, "
        sqlT = sqlT & " mrf_efgubun, mrf_onedayoverlab, mrf_yuhyogubun, mrf_yuhyovalue, mrf_etc1, mrf_etc2, mrf_etc3, mrf_etc4, mrf_etc5 ) "
        sqlT = sqlT & " VALUES ( "
        ' Name, formName, Html, Xml and Form pass through sqlLiteral before quoting. The image and
        ' file columns are written as NULL.
        sqlT = sqlT & " '" & mrfR.Code & "', '" & sqlLiteral(mrfR.Name) & "', '" & sqlLiteral(mrfR.formName) & "', '" & mrfR.lClass & "', '" & mrfR.mClass & "', '" & mrfR.sClass & "', '" & mrfR.Kind & "', '" & mrfR.Part & "', "
        sqlT = sqlT & " '" & mrfR.eSign & "', '" & mrfR.Essentiality & "', '" & mrfR.Deficiency & "', '" & mrfR.Fidelity & "', '" & mrfR.allUse & "', '" & mrfR.notInquire & "', '" & mrfR.Input & "', "
        sqlT = sqlT & " '" & mrfR.InscribeAuth & "', '" & mrfR.InquireAuth & "', '" & mrfR.Symd & "', '" & mrfR.Eymd & "', NULL, NULL, '" & sqlLiteral(mrfR.Html) & "', '" & sqlLiteral(mrfR.Xml) & "', '" & sqlLiteral(mrfR.Form) & "', "
        ' The margin values, Zoom and yuhyoValue are concatenated without quotes, so they must
        ' hold numeric text.
        sqlT = sqlT & " '" & mrfR.Username & "', '" & mrfR.Orientation & "', '" & mrfR.Header & "', '" & mrfR.Footer & "', " & mrfR.marginBottom & ", " & mrfR.marginLeft & ", " & mrfR.marginRight & ", "
        sqlT = sqlT & " " & mrfR.marginTop & ", " & mrfR.Zoom & ", '" & mrfR.ToFit & "', '" & mrfR.efGubun & "', '" & mrfR.OneDayOverLab & "', '" & mrfR.yuhyoGubun & "', " & mrfR.yuhyoValue & ", "
        sqlT = sqlT & " '" & mrfR.Etc1 & "', '" & mrfR.Etc2 & "', '" & mrfR.Etc3 & "', '" & mrfR.Etc4 & "', '" & mrfR.Etc5 & "' ) "
        My_EXECUTE(myCon, sqlT, "emr")
    End Sub
    ''' <summary>
    ''' The caller supplies ecf_auto explicitly, which makes REPLACE act as an update when that key
    ''' already exists.
    ''' </summary>
    Public Sub emrChartFormsTableInsert(ecfR As modOtherStructure.emrChartFormsRecord)
        Dim sqlT As String = " REPLACE INTO emrchartforms "
        sqlT = sqlT & " ( ecf_auto, ecf_saup, ecf_weibgu, ecf_chart, ecf_yuhyung, ecf_jinchal, ecf_ymd, ecf_mrfcode, ecf_mrfname, ecf_mrflclass, ecf_mrfmclass, ecf_mrfsclass, ecf_suname, "
        sqlT = sqlT & " ecf_sex, ecf_nai, ecf_ibymd, ecf_bscode, ecf_username, ecf_insertdate, ecf_usersign, ecf_updateuser, ecf_updatedate, ecf_updatesign, ecf_esign, ecf_esignkey, "
        sqlT = sqlT & " ecf_esignpath, ecf_signdate, ecf_etc1, ecf_etc2, ecf_etc3, ecf_etc4, ecf_etc5 ) "
        sqlT = sqlT & " VALUES ( "
        sqlT = sqlT & " " & ecfR.Auto & ", '" & ecfR.Saup & "', '" & ecfR.Weibgu & "', '" & ecfR.Chart & "', '" & ecfR.Yuhyung & "', '" & ecfR.Jinchal & "', '" & ecfR.Ymd & "', '" & ecfR.mrfCode & "', "
        sqlT = sqlT & " '" & sqlLiteral(ecfR.mrfName) & "', '" & ecfR.mrfLClass & "', '" & ecfR.mrfMClass & "', '" & ecfR.mrfSClass & "', '" & sqlLiteral(ecfR.Suname) & "', '" & ecfR.Sex & "', '" & ecfR.Nai & "', '" & ecfR.Ibymd & "', "
        ' The insert date comes from the database clock as a 14-digit yyyyMMddHHmmss string. The
        ' sign columns start as NULL or empty, and the update columns start empty.
        sqlT = sqlT & " '" & ecfR.BsCode & "', '" & ecfR.Username & "', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), NULL, '', '', NULL, '', '', '', '', '" & ecfR.Etc1 & "', '" & ecfR.Etc2 & "', '" & ecfR.Etc3 & "', "
        sqlT = sqlT & " '" & ecfR.Etc4 & "', '" & ecfR.Etc5 & "' ) "
        My_EXECUTE(myCon, sqlT, "emr")
    End Sub

    ''' <summary>
    ''' Rewrites the form metadata of the row found by ecf_auto. Saup, chart and ymd are not in the
    ''' SET list and keep their stored values.
    ''' </summary>
    Public Sub emrChartFormsTableUpdate(ecfR As modOtherStructure.emrChartFormsRecord)
        Dim sqlT As String = " UPDATE emrchartforms SET "
        sqlT = sqlT & " ecf_weibgu = '" & ecfR.Weibgu & "', "
        sqlT = sqlT & " ecf_yuhyung = '" & ecfR.Yuhyung & "', "
        sqlT = sqlT & " ecf_jinchal = '" & ecfR.Jinchal & "', "
        sqlT = sqlT & " ecf_mrfcode = '" & ecfR.mrfCode & "', "
        sqlT = sqlT & " ecf_mrfname = '" & sqlLiteral(ecfR.mrfName) & "', "
        sqlT = sqlT & " ecf_mrflclass = '" & ecfR.mrfLClass & "', "
        sqlT = sqlT & " ecf_mrfmclass = '" & ecfR.mrfMClass & "', "
        sqlT = sqlT & " ecf_mrfsclass = '" & ecfR.mrfSClass & "', "
        sqlT = sqlT & " ecf_suname = '" & sqlLiteral(ecfR.Suname) & "', "
        sqlT = sqlT & " ecf_sex = '" & ecfR.Sex & "', "
        sqlT = sqlT & " ecf_nai = '" & ecfR.Nai & "', "
        sqlT = sqlT & " ecf_ibymd = '" & ecfR.Ibymd & "', "
        sqlT = sqlT & " ecf_bscode = '" & ecfR.BsCode & "', "
        sqlT = sqlT & " ecf_etc1 = '" & ecfR.Etc1 & "', "
        sqlT = sqlT & " ecf_etc2 = '" & ecfR.Etc2 & "', "
        ' ecf_etc3 is always set to '2' by this update, whatever the record holds.
        sqlT = sqlT & " ecf_etc3 = '2' , "
        sqlT = sqlT & " ecf_updateuser = '" & ecfR.Username & "', "
        sqlT = sqlT & " ecf_updatedate = DATE_FORMAT(now(),'%Y%m%d%H%i%s') "
        sqlT = sqlT & " WHERE ecf_auto = " & ecfR.Auto & " "
        My_EXECUTE(myCon, sqlT, "emr")
    End Sub

    ''' <summary>
    ''' emrfTable is passed by the caller, so the same insert serves every per-form EMRF table.
    ''' </summary>
    Public Sub emrFormTableInsert(emrfTable As String, emrfR As modOtherStructure.emrFormRecord)
        Dim sqlT As String = " REPLACE INTO " & emrfTable & " "
        sqlT = sqlT & " ( emrf_ecfauto, emrf_dup, emrf_saup, emrf_chart, emrf_ymd, emrf_status, emrf_image, emrf_file, emrf_html, emrf_xml, emrf_username, emrf_sign, emrf_insertdate, "
        sqlT = sqlT & " emrf_updatedate, emrf_etc1, emrf_etc2, emrf_etc3, emrf_etc4, emrf_etc5 ) "
        sqlT = sqlT & " VALUES ( "
        ' ?1 is a placeholder that byteToBlobField fills with imgBuffer, so the image bytes go
        ' into emrf_image. The html column is written as '' and the file column as NULL.
        sqlT = sqlT & " " & emrfR.ecfAuto & ", " & emrfR.Dup & ", '" & emrfR.Saup & "', '" & emrfR.Chart & "', '" & emrfR.Ymd & "', '" & emrfR.Status & "', ?1, NULL, '', '" & sqlLiteral(emrfR.Xml) & "', "
        sqlT = sqlT & " '" & emrfR.Username & "', NULL, DATE_FORMAT(now(),'%Y%m%d%H%i%s'), '', '" & emrfR.Etc1 & "', '" & emrfR.Etc2 & "', '" & emrfR.Etc3 & "', '" & emrfR.Etc4 & "', '" & emrfR.Etc5 & "' ) "
        byteToBlobField(myCon, sqlT, "emr", {emrfR.imgBuffer})
    End Sub

    ''' <summary>
    ''' Finds the insurance entry valid on Ymd for a chart and admission date. It returns its type
    ''' and passes its site back through the ByRef Saup.
    ''' </summary>
    Public Function ichYuhyungSeek(Chart As String, Ibymd As String, Ymd As String, ByRef Saup As String) As String
        Dim sqlT As String = " SELECT ch_yuhyung, ch_saup FROM ich "
        sqlT = sqlT & " WHERE ch_chart = '" & Chart & "' "
        sqlT = sqlT & " AND ch_ibymd = '" & Ibymd & "' "
        sqlT = sqlT & " AND ch_jabo < '1' "
        sqlT = sqlT & " AND ch_startymd <= '" & Ymd & "' "
        ' An empty end date counts as open-ended. Otherwise Ymd must fall within start..end, both
        ' ends inclusive, compared as strings.
        sqlT = sqlT & " AND ( ch_endymd = '' OR ( ch_endymd <> '' AND ch_endymd >= '" & Ymd & "')) "
        ' The newest start date is read first, so when periods overlap the latest one is used.
        sqlT = sqlT & " ORDER BY ch_startymd DESC "
        Dim ichR As DataTable = My_SELECT(myCon, sqlT, WSREC.DBDir)
        If ichR.Rows.Count < 1 Then
            ' When no entry is valid, both the returned type and Saup are "", so the caller never
            ' keeps a stale site.
            Saup = ""
            Return ""
        Else
            Saup = Trim(ichR.Rows(0).Item("ch_saup") & "")
            Return Trim(ichR.Rows(0).Item("ch_yuhyung") & "")
        End If
    End Function

    ''' <summary>
    ''' Returns the next serial number for a form table, scoped to the year taken from the first
    ''' four characters of Ymd.
    ''' </summary>
    Public Function maxYeonNO(Ymd As String, mrfCode As String) As String
        Dim sqlT As String = ""
        Dim emrfR As DataTable = Nothing
        Try
            ' IFNULL(MAX(...)) always returns one row, so an empty year is caught by the blank
            ' check below rather than by the Rows.Count test.
            sqlT = " SELECT IFNULL(MAX(emrf_etc1), '') AS yeonno FROM EMRF" & mrfCode & " "
            sqlT = sqlT & " WHERE LEFT(emrf_ymd, 4) = '" & Left(Ymd, 4) & "' "
            emrfR = My_SELECT(myCon, sqlT, "emr")
            If emrfR.Rows.Count = 0 Then
                ' The first number of a year is the four-character prefix plus "000001". For
                ' example, Ymd starting "1234" gives "1234000001".
                maxYeonNO = Left(Ymd, 4) & "000001"
            Else
                If String.IsNullOrEmpty(emrfR.Rows(0).Item("YeonNO")) Or Trim(emrfR.Rows(0).Item("YeonNO") & "") = "" Then
                    maxYeonNO = Left(Ymd, 4) & "000001"
                Else
                    ' The stored maximum is converted to a number and increased by one, so
                    ' "1234000041" becomes "1234000042".
                    maxYeonNO = CStr(CDbl(Trim(emrfR.Rows(0).Item("YeonNO") & "")) + 1)
                End If
            End If
        Catch ex As Exception
            ' Any failure is logged and "" is returned, which callers cannot confuse with a real
            ' number.
            ErrLog2(ex.Message, True)
            Return ""
        End Try
        emrfR = Nothing
    End Function

    ''' <summary>
    ''' Checks whether the form table already has a row for this chart-form key and Dup.
    ''' </summary>
    Public Function emrFormExist(emrfTable As String, ecfAuto As Double, Dup As Integer) As String
        Dim sqlT As String = ""
        Dim emrfR As DataTable = Nothing
        sqlT = " SELECT emrf_ecfauto FROM " & emrfTable & " "
        sqlT = sqlT & " WHERE emrf_ecfauto = " & ecfAuto & " "
        sqlT = sqlT & " AND emrf_dup = " & Dup & " "
        emrfR = My_SELECT(myCon, sqlT, "emr")
        If emrfR.Rows.Count < 1 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Picks a site from the doctor table. The hanbang flag splits doctors by subject code at '80',
    ''' compared as text.
    ''' </summary>
    Public Function saupSeek(Optional tHanbang As Boolean = False) As String
        Dim sqlT As String = " SELECT doctor_saup FROM doctor "
        If tHanbang = True Then
            sqlT &= " WHERE doctor_kwamok >= '80' "
        Else
            sqlT &= " WHERE doctor_kwamok < '80' "
        End If
        Dim drR As DataTable = My_SELECT(myCon, sqlT, WSREC.DBDir)
        If drR.Rows.Count < 1 Then
            ' "01" is the fallback when no doctor matches the chosen range.
            Return "01"
        Else
            Return Trim(drR.Rows(0).Item("doctor_saup") & "")
        End If
    End Function

    ''' <summary>
    ''' Returns the highest jc_dup already stored for a visit, so new jc rows can continue after it.
    ''' </summary>
    Private Function jcMaxDupSeek(jinryoDb As String, jcTbl As String, Saup As String, Weibgu As String, Chart As String, Yuhyung As String, Jinchal As String, Ymd As String, Optional chGubun As String = "") As Integer
        ' IFNULL turns an empty visit into 0, and the first new row then gets Dup 1.
        Dim sqlT As String = " SELECT IFNULL(MAX(jc_dup), 0) AS jcdup FROM " & jcTbl & " "
        sqlT = sqlT & " WHERE jc_saup = '" & Saup & "' "
        sqlT = sqlT & " AND jc_weibgu = '" & Weibgu & "' "
        sqlT = sqlT & " AND jc_chart = '" & Chart & "' "
        sqlT = sqlT & " AND jc_yuhyung = '" & Yuhyung & "' "
        sqlT = sqlT & " AND jc_jinchal = '" & Jinchal & "' "
        sqlT = sqlT & " AND jc_ymd = '" & Ymd & "' "
        ' The chGubun filter is applied only when the argument is not blank, so "" searches all
        ' rows of the visit.
        If Trim(chGubun) <> "" Then sqlT = sqlT & " AND jc_chgubun = '" & chGubun & "' "
        Dim jcR As DataTable = My_SELECT(myCon, sqlT, jinryoDb)
        If jcR.Rows.Count < 1 Then
            Return 0
        Else
            Return jcR.Rows(0).Item("jcdup")
        End If
    End Function

    ''' <summary>
    ''' Adds jc rows for the special and admission codes from one spreadsheet record. They go to the
    ''' type '05' visit that matches site, visit type, date and name.
    ''' </summary>
    Public Sub nhicJcInsert(nexR As modOtherStructure.nhicExcelRecord, jinryoDb As String, jrTbl As String, jcTbl As String, Optional oHanbang As Boolean = False)
        Dim jcDt As DataTable
        Dim sqlT As String
        Dim jrR = New pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        Dim Dup As Integer
        sqlT = " SELECT *, " & Decryptsql("jr_jumin", "jrjumin") & " FROM " & jrTbl & " "
        sqlT = sqlT & " WHERE jr_saup = '" & sqlLiteral(nexR.Saup) & "' "
        sqlT = sqlT & " AND jr_weibgu = '" & sqlLiteral(nexR.Weibgu) & "' "
        sqlT = sqlT & " AND jr_yuhyung = '05' "
        sqlT = sqlT & " AND jr_ymd = '" & sqlLiteral(nexR.Ymd) & "' "
        sqlT = sqlT & " AND jr_suname = '" & sqlLiteral(nexR.Suname) & "' "
        sqlT = sqlT & " AND jr_dc <> '1' "
        jcDt = My_SELECT(myCon, sqlT, jinryoDb)
        ' If no visit matches, nothing is written.
        If jcDt.Rows.Count < 1 Then
            jcDt.Dispose()
            jcDt = Nothing
            Exit Sub
        End If
        ' Only the first matching visit is used. It is read into a jrRecord through the calculate
        ' library loaded by reflection.
        jrR = DllReflection("pelnodexCalculate.dll", "clsCalculate").jrReadFromDr(jcDt.Rows(0))
        jcDt.Dispose()
        jcDt = Nothing
        ' Seeding Dup from the stored maximum keeps the MT018 and MT019 rows from overwriting
        ' existing rows of the visit.
        Dup = jcMaxDupSeek(jinryoDb, jcTbl, jrR.Saup, jrR.Weibgu, jrR.Chart, jrR.Yuhyung, jrR.Jinchal, jrR.Ymd)
        '환자투약군코드 처리
        If Trim(nexR.specialCode) <> "" Then
            ' MT018 carries the special code in Chamgo. Both inserts share Dup, so when both codes
            ' are present MT019 gets the next number.
            jcInsertOne(jinryoDb, jcTbl, jrR, Dup, "1", "1", "MT018", nexR.specialCode, "", 0, oHanbang)
        End If
        '도입량-상한액관리 제외코드 처리
        If Trim(nexR.admNumber) <> "" Then
            jcInsertOne(jinryoDb, jcTbl, jrR, Dup, "1", "1", "MT019", nexR.admNumber, "", 0, oHanbang)
        End If
    End Sub

    ''' <summary>
    ''' Looks up and decrypts the stored resident number for a chart in the test database.
    ''' </summary>
    Public Function testJuminSeek(bChart As String) As String
        Dim sqlT As String
        Dim testDt As DataTable
        Dim tmpChart As String = bChart
        ' Numeric chart text loses its leading zeros, so "000123" is searched as "123".
        If IsNumeric(tmpChart) Then tmpChart = Val(bChart)
        sqlT = " SELECT " & Decryptsql("jumin", "jumin") & " FROM test.brainwj "
        sqlT = sqlT & " WHERE bchart = '" & tmpChart & "' "
        testDt = My_SELECT(myCon, sqlT, "test")
        If testDt.Rows.Count < 1 Then
            Return ""
        Else
            ' The value is decrypted again with the Setup237 setting after the SQL-side
            ' decryption.
            Return DecryptValue(Trim(testDt.Rows(0).Item("Jumin") & ""), WSREC.Setup237)
        End If
    End Function

    ''' <summary>
    ''' Returns "1" when medilist has a matching code entry dated on or before Ymd, and "0"
    ''' otherwise.
    ''' </summary>
    Public Function talmeroListSeek(mlIndex As String, yCode As String, Ymd As String) As String
        Dim sqlT As String
        sqlT = " SELECT ml_ycode, ml_ymd FROM medilist "
        sqlT = sqlT & " WHERE ml_index = '" & mlIndex & "' "
        sqlT = sqlT & " AND ml_ycode = '" & yCode & "' "
        sqlT = sqlT & " AND ml_ymd <= '" & Ymd & "' "
        sqlT = sqlT & " ORDER BY ml_ymd DESC "
        Dim mLdt As DataTable = My_SELECT(myCon, sqlT, WSREC.DBDir)
        If mLdt.Rows.Count < 1 Then
            talmeroListSeek = "0"
        Else
            talmeroListSeek = "1"
        End If
        mLdt.Dispose()
    End Function

    ''' <summary>
    ''' Opens a SQL Server connection into the ByRef argument. It returns False and sets the
    ''' argument to Nothing when opening throws.
    ''' </summary>
    Public Function SQLConnection(ByRef MSSQLCon As SqlClient.SqlConnection, ServerIP As String, dbName As String, ID As String, PW As String) As Boolean
        Try
            Dim ConStr As String = "Data Source=" & ServerIP & ";"
            ConStr &= "Initial Catalog=" & dbName & ";"
            ConStr &= "Persist Security Info=True;"
            ConStr &= "User ID=" & ID & ";"
            ConStr &= "Password=" & PW & " "
            MSSQLCon = New SqlClient.SqlConnection(ConStr)
            MSSQLCon.Open()
        Catch ex As Exception
            MSSQLCon = Nothing
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Only index "1" or "3" triggers a lookup. Any other index returns the Gongsang passed in
    ''' unchanged.
    ''' </summary>
    Public Function nGongsangSeek(nInx As String, Gongsang As String, Fymd As String, Jumin As String, Optional Suname As String = "") As String
        Dim sqlT As String
        If Trim(nInx) <> "1" And Trim(nInx) <> "3" Then Return Gongsang
        ' When babyCheck gives "1", the name is added to the filter so records under the same
        ' number can be told apart.
        Dim bFlg As String = babyCheck(Jumin)
        sqlT = " SELECT ndis_gongsang FROM nmsgdis "
        sqlT = sqlT & " WHERE ndis_index = '" & nInx & "' "
        sqlT = sqlT & " AND " & Decryptsql("ndis_jumin", "") & " = '" & Jumin & "' "
        If Trim(bFlg) = "1" Then sqlT = sqlT & " AND ndis_suname = '" & Suname & "' "
        sqlT = sqlT & " AND ndis_symd <= '" & Fymd & "' "
        ' The entry must start on or before Fymd and end strictly after it. The latest start wins,
        ' and "0" is returned when nothing covers Fymd.
        sqlT = sqlT & " AND ndis_eymd > '" & Fymd & "' "
        sqlT = sqlT & " ORDER BY ndis_symd DESC "
        Dim nmsgdisDt As DataTable = My_SELECT(myCon, sqlT, WSREC.DBDir)
        If nmsgdisDt.Rows.Count < 1 Then
            nGongsangSeek = "0"
        Else
            nGongsangSeek = Trim(nmsgdisDt.Rows(0).Item("ndis_gongsang") & "")
        End If
        nmsgdisDt.Dispose()
        nmsgdisDt = Nothing
    End Function

    ''' <summary>
    ''' Returns "1" only when the 7th character is 3, 4, 7 or 8 and characters 8 through 12 are
    ''' "00000". Any other value gives "0", including a 13-character value with "1" in position 7.
    ''' </summary>
    Public Function babyCheck(Jumin As String) As String
        Dim Gubun As String = Trim(Mid(Jumin, 7, 1))
        If Gubun = "3" OrElse Gubun = "4" OrElse Gubun = "7" OrElse Gubun = "8" Then
            Dim Birth As String = "20" & Left(Jumin, 6)
        Else
            Return "0"
        End If
        If Mid(Jumin, 8, 5) = "00000" Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

    ''' <summary>
    ''' CREATE TABLE fails when the table already exists. On Error Resume Next lets repeated calls
    ''' pass silently.
    ''' </summary>
    Public Sub injukTableCreate()
        On Error Resume Next

        Dim sqlT As String = " CREATE TABLE otherchart ( "
        sqlT = sqlT & " oc_chart VARCHAR(10) NOT NULL, "
        sqlT = sqlT & " oc_suname VARCHAR(50) NOT NULL, "
        sqlT = sqlT & " oc_jumin VARCHAR(48) NOT NULL, "
        sqlT = sqlT & " PRIMARY KEY ( oc_chart )) "
        sqlT = sqlT & " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, sqlT, "test")
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Creates the code-mapping table once. The key on (tc_ocode, tc_ycode) allows one mapping per
    ''' source code and target code pair.
    ''' </summary>
    Public Sub tempCodeTableCreate()
        On Error Resume Next

        Dim sqlT As String = " CREATE TABLE tempcode ( "
        sqlT = sqlT & " tc_ocode VARCHAR(50) NOT NULL, "
        sqlT = sqlT & " tc_ycode VARCHAR(9) NOT NULL, "
        sqlT = sqlT & " tc_yscode VARCHAR(50) NOT NULL, "
        sqlT = sqlT & " PRIMARY KEY ( tc_ocode, tc_ycode )) "
        sqlT = sqlT & " ENGINE=Aria, Row_Format=Page, Transactional=0;"
        My_EXECUTE(myCon, sqlT, "test")
        On Error GoTo 0
    End Sub

    Public Sub tempCodeTableInsert(oCode As String, yCode As String, ysCode As String)
        Dim tcR As New modOtherStructure.tempCodeRecord
        ' A blank source code is never stored.
        If Trim(oCode) = "" Then Exit Sub
        tcR.Initialize()
        tcR.oCode = oCode
        tcR.yCode = yCode
        tcR.ysCode = ysCode
        ' REPLACE on the pair key overwrites the earlier ysCode for the same oCode and yCode.
        Dim sqlT As String = " REPLACE INTO tempcode "
        sqlT = sqlT & " ( tc_ocode, tc_ycode, tc_yscode ) "
        sqlT = sqlT & " VALUES ( "
        sqlT = sqlT & " '" & tcR.oCode & "', '" & tcR.yCode & "', '" & tcR.ysCode & "' ) "
        My_EXECUTE(myCon, sqlT, "test")
    End Sub

    ''' <summary>
    ''' Translates a source code through tempcode. When no mapping exists, the original oCode is
    ''' returned unchanged.
    ''' </summary>
    Public Function tempCodeSeek(oCode As String, Optional yCode As String = "") As String
        Dim sqlT As String = " SELECT tc_yscode FROM tempcode "
        sqlT = sqlT & " WHERE tc_ocode = '" & oCode & "' "
        ' With the default yCode "", only mappings stored with an empty tc_ycode match.
        sqlT = sqlT & " AND tc_ycode = '" & yCode & "' "
        Dim tmpDt As DataTable = My_SELECT(myCon, sqlT, "test")
        If tmpDt.Rows.Count < 1 Then
            tempCodeSeek = oCode
        Else
            tempCodeSeek = Trim(tmpDt.Rows(0).Item("tc_yscode") & "")
        End If
        tmpDt.Dispose()
        tmpDt = Nothing
    End Function

    ''' <summary>
    ''' Returns in_auto of the first input row that matches gubun, header, chart, date and Dup and
    ''' is not marked in_dc '1'. It returns 0 when there is none.
    ''' </summary>
    Public Function inAutoSeek(inR As modOtherStructure.inputRecord) As Double
        Dim mrfR As DataTable = Nothing
        Dim sqlT As String = ""

        sqlT = " SELECT in_auto FROM input "
        sqlT = sqlT & " WHERE in_gubun = '" & inR.Gubun & "' "
        sqlT = sqlT & " AND in_header = '" & inR.Header & "' "
        sqlT = sqlT & " AND in_chart = '" & inR.Chart & "' "
        sqlT = sqlT & " AND in_ymd = '" & inR.Ymd & "' "
        sqlT = sqlT & " AND in_dup = " & inR.Dup & " "
        sqlT = sqlT & " AND in_dc <> '1' "
        mrfR = My_SELECT(myCon, sqlT, WSREC.DBDir)
        If mrfR.Rows.Count < 1 Then
            Return 0
        Else
            Return mrfR.Rows(0).Item("in_auto")
        End If
    End Function

End Module
