' Each matching row of a user-supplied conversion table becomes one jy detail row under a given jr
' visit record. usrTrConv can first delete the visit's existing jy rows. It then reads the table
' rows for one user number in 필드2 order, filters them and fills one jyRecord per row from the row
' and from jrR and kbR. The lookup helpers ysSeek, usrCodeSeek, mcGubunSeek and yHaesuSeek feed
' that record before jyTableInsert writes it. A Chojae value picked up from skipped AA codes is
' written back to the jr table only after the loop ends.
Imports System.Data.OleDb
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports GrapeCity.Spreadsheet

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm
#Region " 사용자정의 변환루틴(usrTrConv) "

    ''' <summary>
    ''' Returns False only when the user table has no usable rows for ujR.uNumber, and True
    ''' otherwise. Dup is a local copy, so numbering continues from the caller's value and each
    ''' insert takes the next number. With autoSugaNotInsert set, rows with AA codes and the listed
    ''' KK codes are skipped and not inserted.
    ''' </summary>
    Private Function usrTrConv(msR As monthSelectRecord, ujR As usrJinryoRecord, jrR As jrRecord, kbR As kbRecord, usrTrTable As String, Dup As Integer, Optional inDelete As Boolean = False) As Boolean
        Dim lsb As String
        Dim Dt As System.Data.DataTable
        Dim jyR As New jyRecord
        Dim iTemp As String = ""
        Dim sugaCode As String = ""
        Dim gbTemp As String = ""
        Dim gubunTemp As String = ""
        Dim jCode As String = ""
        Dim Dvs As Double = 0
        Dim Slv As Double = 0
        Dim Nur As Double = 0
        Dim Chojae As String = ""
        Dim suganame As String = ""

        ' Clears the visit's earlier jy rows, matched by jrAuto, chart and date, so that a
        ' re-conversion does not add duplicates. This happens before the select, so the rows stay
        ' deleted even when the function then returns False.
        If inDelete = True Then
            lsb = " DELETE FROM " & msR.jyTable & " "
            lsb = lsb & " WHERE jy_jrauto = " & jrR.Auto & " "
            lsb = lsb & " AND jy_chart = '" & Replace(jrR.Chart, "'", "''") & "' "
            lsb = lsb & " AND jy_ymd = '" & Replace(jrR.Ymd, "'", "''") & "' "
            My_EXECUTE(myCon, lsb, msR.jinryoDbName)
        End If
        '-- 중복 같은 처방전
        If jrR.teChongto > 1 Then
            ' Runs only when the same prescription's total count in jrR.teChongto is above 1, and
            ' before any rows of this conversion are inserted.
            tewonTalmeroInsert(msR, jrR, Dup)
        End If

        ' Rows are limited to the user number in 필드1 and to a 필드48 that does not start with '*',
        ' '@' or '~'. Ordering by 필드2 fixes the order in which Dup numbers are handed out.
        lsb = " SELECT * FROM " & usrTrTable & " "
        lsb = lsb & " WHERE 필드1 = " & ujR.uNumber & " "
        lsb = lsb & " AND LEFT(필드48, 1) <> '*' "
        lsb = lsb & " AND LEFT(필드48, 1) <> '@' "
        lsb = lsb & " AND LEFT(필드48, 1) <> '~' "
        lsb = lsb & " ORDER BY 필드2 ASC "
        Dt = My_SELECT(myCon, lsb, "test")
        If Dt.Rows.Count < 1 Then Dt = Nothing : Return False

        For Each Dr As DataRow In Dt.Rows
            ' After the select, a 필드48 that starts with "?" is still dropped unless it starts with
            ' "?AS". For example "?AS01" passes and "?XY" is skipped.
            If Strings.Left(Strings.Trim(Dr("필드48") & ""), 1) <> "?" _
            OrElse Strings.Left(Strings.Trim(Dr("필드48") & ""), 3) = "?AS" Then
                With jyR
                    sugaCode = Strings.Trim(Dr("필드5") & "")
                    If selR.autoSugaNotInsert = True Then
                        ' Inside the AA branch, Chojae only records the code; the row itself is
                        ' skipped. If several AA rows match, the last one in 필드2 order sets the
                        ' value written back after the loop.
                        Select Case UCase(Strings.Left(sugaCode, 2))
                            Case "AA"
                                Select Case UCase(sugaCode)
                                    Case "AA222000"
                                        Chojae = "9"
                                    Case "AA254090", "AA255090"
                                        Chojae = "A"
                                End Select
                                GoTo GoMain
                            Case Else
                                Select Case UCase(Strings.Left(sugaCode, 5))
                                    Case "KK010", "KK020", "KK051", "KK052", "KK053", "KK054"
                                        GoTo GoMain
                                End Select
                        End Select
                    End If

                    ' The name used for code lookup is 필드48, falling back to 필드4 when 필드48 is
                    ' blank.
                    suganame = Strings.Trim(Dr("필드48") & "")
                    If Strings.Trim(suganame) = "" Then suganame = Strings.Trim(Dr("필드4") & "")
                    gubunTemp = Strings.Trim(Dr("필드25") & "")
                    gbTemp = Strings.Trim(Dr("필드14") & "")

                    ' Each figure resets to 0 per row, so a blank or non-numeric cell yields 0
                    ' rather than the previous row's value. These three figures are used only when
                    ' jkAddInsert registers a missing code.
                    Dvs = 0
                    If IsNumeric(Strings.Trim(Dr("필드6") & "")) Then
                        Dvs = CSng(Strings.Trim(Dr("필드6") & ""))
                    End If

                    Nur = 0
                    If IsNumeric(Strings.Trim(Dr("필드7") & "")) Then
                        Nur = CSng(Strings.Trim(Dr("필드7") & ""))
                    End If

                    Slv = 0
                    If IsNumeric(Strings.Trim(Dr("필드8") & "")) Then
                        Slv = CSng(Strings.Trim(Dr("필드8") & ""))
                    End If

                    jCode = Strings.Trim(Dr("필드13") & "")
                    iTemp = Strings.Trim(Dr("필드5") & "")
                    ' For drugs (필드13 = "1"), an 8-character code ending in "000" is cut to its
                    ' first 5 characters, e.g. "12345000" becomes "12345". iTemp then serves as
                    ' both yCode and, for '#'/'$' names, ysCode.
                    If Strings.Trim(jCode) = "1" Then  '--약품은 묶음코드 제거
                        If Len(iTemp) = 8 Then
                            If Mid(iTemp, 6, 3) = "000" Then
                                iTemp = Strings.Left(iTemp, 5)
                            End If
                        End If
                    End If

                    .jrAuto = jrR.Auto
                    .Saup = Strings.Trim(jrR.Saup)
                    .Weibgu = Strings.Trim(jrR.Weibgu)
                    .Chart = Strings.Trim(jrR.Chart)
                    .Yuhyung = Strings.Trim(jrR.Yuhyung)
                    .Jinchal = Strings.Trim(jrR.Jinchal)
                    .Dd = Strings.Trim(jrR.Dd)
                    .Ymd = Strings.Trim(jrR.Ymd)

                    ' Names starting with '#' or '$' use the table's code directly; any other name
                    ' is translated by usrCodeSeek.
                    Select Case Strings.Left(suganame, 1)
                        Case "#", "$"
                            .ysCode = iTemp
                        Case Else
                            .ysCode = usrCodeSeek(suganame)
                    End Select

                    .Myung = GetStr(Strings.Trim(Dr("필드11") & ""), 0)
                    .yCode = iTemp
                    .Gu = Strings.Trim(Dr("필드23") & "")
                    ' A 필드23 of "0" takes its class from 필드25: "0" gives "9", "5" gives "1", and
                    ' anything else gives "2". Any other 필드23 value clears Gu.
                    If Strings.Trim(.Gu) = "0" Then
                        Select Case Strings.Trim(gubunTemp)
                            Case "0"
                                .Gu = "9"
                            Case "5"
                                .Gu = "1"
                            Case Else
                                .Gu = "2" '-- 혈액제제
                        End Select
                    Else
                        .Gu = "" '-- 약품	 1,2,3,4,L,M
                    End If
                    '--가산코드
                    If Strings.Left(.ysCode, 1) = "=" Then
                        .ysCode = Strings.Mid(.ysCode, 2)
                        .Gu = "M"
                        .bCode = mcGubunSeek(.ysCode)
                        If Strings.Trim(.bCode) = "05" And Strings.Right(.ysCode, 1) = "8" Then
                            .ysCode = Strings.Mid(.ysCode, 1, .ysCode.Length - 1)
                        End If
                    End If
                    .Yakgu = jCode
                    .Chongto = Dr("필드16")
                    .Ilto = RoundD(Dr("필드17"), 4)
                    .Yongbup = Strings.Trim(Dr("필드36") & "")
                    .Sutakgu = Strings.Trim(Dr("필드30") & "")
                    .Yoyangno = Strings.Trim(Dr("필드35") & "")
                    .Sungbun = Strings.Trim(Dr("필드44") & "")
                    .Jkymd = Replace(Dr("필드9"), "-", "")

                    '--약품
                    If Strings.Trim(.Yakgu) = "1" And Len(.yCode) = 8 Then '--약품은 묶음코드 제거
                        If Mid(.yCode, 6, 3) = "000" Then
                            .yCode = Strings.Left(.yCode, 5)
                        ElseIf Mid(.yCode, 6, 3) = "006" Then
                            .yCode = Strings.Left(.yCode, 5)
                        End If
                    End If
                    ' These fields are reset before the lookup because ysSeek receives them and
                    ' the later steps read them back.
                    .hCode = ""
                    .mCode = ""
                    .Wecode = ""
                    .Danga = 0

                    '-- 가산코드가 아닌경우에 코드 찾기
                    If UCase(.Gu) <> "M" Then
                        If ysSeek(.ysCode, .Ymd, .Yuhyung, .hCode, .mCode, .Wecode, .Danga, .Gu) = False Then
                            Call jkAddInsert(.ysCode, .Jkymd, .yCode, .Yakgu, gbTemp, Dvs, Slv, Nur)
                            Call ysSeek(.ysCode, .Ymd, .Yuhyung, .hCode, .mCode, .Wecode, .Danga, .Gu)
                        End If
                    End If

                    ' hCode "14" skips the rest of the row, so nothing is inserted for it.
                    If Strings.Trim(.hCode) = "14" Then GoTo NextDoing

                    .Jumsu = .Danga
                    ' Amount is daily dose × total × unit price, e.g. 3 × 5 × 100 = 1500. Jumsu
                    ' simply keeps the price.
                    .Kumak = .Ilto * .Chongto * .Danga

                    ' A non-numeric Wecode, "99", "00" or a blank all count as empty. An inpatient
                    ' visit (Weibgu "1") then gets "*". For hCode 03/04 with Yakgu above "2" by
                    ' string comparison, kbR.Gyobu is copied when positive; otherwise the code
                    ' becomes "01" under yeweRegion or falls back to jrR.Yewe.
                    If Not IsNumeric(.Wecode) Then .Wecode = ""
                    If Strings.Trim(.Wecode) = "99" Then .Wecode = ""
                    If Strings.Trim(.Wecode) = "" Or Strings.Trim(.Wecode) = "00" Then
                        If Strings.Trim(.Weibgu) = "1" Then
                            .Wecode = "*"
                        Else
                            .Wecode = ""
                            If (Strings.Trim(.hCode) = "03" Or Strings.Trim(.hCode) = "04") And Strings.Trim(.Yakgu) > "2" Then
                                If kbR.Gyobu > 0 Then
                                    .Gyobu = kbR.Gyobu
                                Else
                                    If selR.yeweRegion Then
                                        .Wecode = "01"
                                    End If
                                    If Strings.Trim(.Wecode) = "" Then .Wecode = Strings.Trim(jrR.Yewe)
                                End If
                            End If
                        End If
                    End If

                    .Extendcode = ""
                    .gsChk = ""
                    .Gumsaymd = ""
                    .Changeymd = ""

                    .dpGubun = ""
                    .dpCode = ""
                    .SutakKiho = ""

                    ' The Haesu count is looked up only for hCode "03" with mCode "10"; every
                    ' other row uses 1.
                    If Strings.Trim(.hCode) = "03" And Strings.Trim(.mCode) = "10" Then
                        .Haesu = yHaesuSeek(.Sungbun, .Ilto, .Yongbup)
                    Else
                        .Haesu = 1
                    End If

                    ' A commissioned test (hCode "09", Sutakgu above "00" as a string) fills the
                    ' commission fields. dpCode is padded to two digits, e.g. "3" becomes "03",
                    ' and Ilto is forced to 1.1.
                    If Strings.Trim(.hCode) = "09" And Strings.Trim(.Sutakgu) > "00" Then
                        .dpGubun = "01"
                        .dpCode = Format(Val(.Sutakgu), "00")
                        .SutakKiho = .Yoyangno
                        .Gumsaymd = Strings.Trim(jrR.Ymd)
                        .Ilto = 1.1
                    End If

                    .Username = ""
                    .Simya = ""
                    .Giwang = 0
                    .Send = ""
                    .bCode = ""
                    .jCode = ""
                    .Chamgo = ""
                    .Bs = 0

                    .rIlto = 0
                    .mIlto = 0
                    .lIlto = 0
                    .dIlto = 0
                    .bIlto = 0
                    .ybChasu = ""

                    .OrderDay = jrR.Ymd
                    .OrderChongto = .Chongto
                    .TewonYak = 0
                    ' A tewon flag is set only when the visit has a tewon count and the row's
                    ' total is above 1 or 필드45 is "1".
                    If jrR.teChongto > 0 And (.Chongto > 1 Or Strings.Trim(Dr("필드45") & "") = "1") Then
                        .TewonYak = "1"
                    End If

                    '--외래 수술약처방에서 수술약은 무조건 1회투여
                    If Len(.yCode) = 8 And Strings.Trim(gbTemp) = "2" Then
                        If (Strings.Trim(.hCode) = "05" Or Strings.Trim(.hCode) = "08") And Mid(.yCode, 6, 3) = "010" Then
                            .yCode = Strings.Left(.yCode, 5)
                        ElseIf Strings.Trim(.hCode) = "08" And .mCode = "21" Then
                            '-- 건강보험의약품 사용기간 약품만 처리
                            If Mid(.yCode, 7, 1) = "1" Then
                                .Yongbup = "S"
                                .yCode = Strings.Left(.yCode, 5)
                            ElseIf Mid(.yCode, 7, 1) = "2" Then
                                .Yongbup = "R"
                                .yCode = Strings.Left(.yCode, 5)
                            ElseIf Mid(.yCode, 7, 1) = "3" Then
                                .Yongbup = "RS"
                                .yCode = Strings.Left(.yCode, 5)
                            End If
                        End If
                    End If

                    .mcAuto = 0
                    .mcCode = ""
                    ' Dup and mIlto both receive the running sequence, so with an incoming Dup of
                    ' 4 the first inserted row gets 5.
                    Dup += 1
                    .Dup = Dup
                    .mIlto = Dup
                    ' The jr Etc fields shift by one slot into jy: Etc9→Etc8, Etc10→Etc9,
                    ' Etc11→Etc10.
                    .Etc8 = jrR.Etc9
                    .Etc9 = jrR.Etc10
                    .Etc10 = jrR.Etc11
                    .Auto = 0

                    Call jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
                End With
                jyR = Nothing
NextDoing:
            End If
GoMain:
        Next
        Dt = Nothing

        ' Chojae is non-empty only when autoSugaNotInsert skipped AA222000 ("9") or
        ' AA254090/AA255090 ("A"). The jr row is updated by auto, chart and date.
        If Strings.Trim(Chojae) <> "" Then
            lsb = " UPDATE " & msR.jrTable & " SET "
            lsb = lsb & " jr_chojae = '" & Chojae & "' "
            lsb = lsb & " WHERE jr_auto = " & jrR.Auto & " "
            lsb = lsb & " AND jr_chart = '" & Replace(jrR.Chart, "'", "''") & "' "
            lsb = lsb & " AND jr_ymd = '" & Replace(jrR.Ymd, "'", "''") & "' "
            My_EXECUTE(myCon, lsb, msR.jinryoDbName)
        End If
        usrTrConv = True
    End Function
#End Region
End Class
