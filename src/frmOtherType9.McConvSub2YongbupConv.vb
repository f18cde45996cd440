' Converts records from a SQL Server database into the target tables: bundle records (kt, group,
' mc and mce rows) in mcConvSub2, and usage records (br rows) in yongbupConv. mcConvSub2 walks
' rows sorted by category, department, group1, group2 and sequence, and uses control breaks on
' those keys to decide when to write a new category, group or bundle header before each detail
' line. yongbupConv clears br rows whose code begins '04' or '13' and then re-inserts every usage
' row. toyakSeek turns a pipe-separated string into six 0/1 flags. Both converters report progress
' on the parent form's sub bar and label as they go.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports DevComponents.DotNetBar
Imports pelnodexCalculateStructure
Imports pelnodexVarSetup
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord


Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' groupSeq is passed by reference into mcGroupInsert, so any change made there carries back to
    ''' the caller and into later calls. lgroup and lgroupName are assigned nowhere in this method
    ''' except through that call, and are then copied into each mc record.
    ''' </summary>
    Private Sub mcConvSub2(ByVal msCon As SqlConnection, ByRef groupSeq As Int32)


        Dim SQL As String

        Dim msDt1 As DataTable

        Dim mcRec As New modComRecord.mcRecord
        Dim mceRec As New modComRecord.mceRecord

        Dim Code As String

        Dim mceSeq As Int32 = 0

        Dim ggubun As String = ""
        Dim lCode As String = ""
        Dim mCode As String = ""
        Dim zCode As String = ""

        Dim gGubunOld As String = ""
        Dim lCodeOld As String = ""
        Dim dCnt As Long = 0

        Dim lgroup As String = ""
        Dim lgroupName As String = ""
        Dim mgroup As String = ""
        Dim mgroupName As String = ""

        Dim ysCode As String = ""
        Dim gubun As String = ""

        Dim grpcode As String = ""
        Dim grpcheck As Boolean = False
        Dim grpname As String = ""

        Dim mcJdate As String = ""

        Dim toyak As String = ""
        Dim remark As String = ""

        Dim hsRec As New clsCalculateStructure.wysRecord

        Dim objCal As Object = Nothing

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""


        ' Only rows with an empty 삭제 and an empty 처방그룹코드 are read. The ORDER BY is what makes the
        ' control-break tests below correct: rows of one category, group1 and group2 must arrive
        ' together.
        SQL = " SELECT * FROM dbbasic..약속처방통합 "
        SQL &= " WHERE 삭제 = '' "
        SQL &= " AND 처방그룹코드 = '' "
        SQL &= " ORDER BY 과코드구분 ASC, 과코드 ASC, 그룹1 ASC, 그룹2 ASC, 순번 ASC "
        msDt1 = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, SQL, "")

        ' On an empty result the method leaves before loading the calculation DLL, so no tables
        ' are touched.
        If msDt1.Rows.Count < 1 Then
            msDt1.Dispose()
            msDt1 = Nothing
            Exit Sub
        End If

        ' objCal is late-bound, so ysReadFromCode below is resolved at run time rather than
        ' checked at compile time.
        objCal = pelnodexModCommon.modCommon.DllReflection("pelnodexCalculate.dll", "clsCalculate")

        Dim iMaxCnt As Int32 = msDt1.Rows.Count
        Dim iCurrentStep As Int32 = 0

        For Each dr1 As DataRow In msDt1.Rows

            Application.DoEvents()
            iCurrentStep += 1

            ggubun = Trim(dr1("과코드구분") & "")
            Dim kwaCode As String = Trim(dr1("과코드") & "") '과코드
            lCode = Trim(dr1("그룹1") & "") '그룹1
            mCode = Trim(dr1("그룹2") & "") '그룹2

            ' Category break. Only the four listed categories set zCode and write a kt row. An
            ' unrecognised category keeps the previous zCode ("" if none has been seen yet).
            ' lCodeOld, mgroup and dCnt are reset so that the group1 and group2 breaks fire again
            ' under the new category, even when their values repeat.
            If (Trim(gGubunOld) <> Trim(ggubun)) Then
                grpcheck = False
                grpname = ""

                Select Case UCase(ggubun)
                Case "개별" : zCode = "37" : grpcheck = True
                Case "공통" : zCode = "38" : grpcheck = True
                Case "과별" : zCode = "39" : grpcheck = True
                Case "부서별" : zCode = "40" : grpcheck = True
                End Select

                If grpcheck = True Then
                    Call ktTableInsert("kt", "19" & zCode, ggubun, grpname, "")
                End If

                gGubunOld = ggubun
                lCodeOld = ""
                mgroup = ""
                dCnt = 0
            End If

            ' Group1 break: writes the group row. Clearing mgroup makes the next test start a new
            ' bundle.
            If (Trim(lCodeOld) <> Trim(lCode)) Then
                Call mcGroupInsert("00", zCode, "0", lCode, groupSeq, lgroup, lgroupName, "", "", "", "")
                lCodeOld = lCode
                mgroup = ""
            End If

            ' Group2 break starts a new bundle. dCnt numbers bundles within the category, so the
            ' third bundle under "공통" gets code "공통03". After 99 bundles the format widens, giving
            ' "공통100".
            If (Trim(mgroup) <> Trim(mCode)) Then
                dCnt += 1
                Code = ggubun & Format(dCnt, "00")
                mcRec.Initialize()

                mcRec.Code = Code
                mcRec.Jinchal = "00"
                mcRec.HmCode = zCode
                mcRec.Myung = mCode
                mcRec.grpCheck = "0"

                '대분류 코드
                mcRec.Lgroup = lgroup
                mcRec.LgroupName = lgroupName
                mcRec.Mgroup = ""
                mcRec.MgroupName = ""

                Call mcTableInsert(mcRec)
                mceSeq = 0

                mgroup = mCode
            End If

            ' Every row becomes one mce line under the current bundle. Dup counts up from 1 per
            ' bundle, and Index defaults to "A".
            ysCode = Trim(dr1("처방코드") & "")
            gubun = Trim(dr1("처방코드구분") & "")
            Dim gubun2 As String = Trim(dr1("처방세부분류") & "")

            grpname = Trim(dr1("보험적용") & "")

            mceSeq += 1
            mceRec.Initialize()
            mceRec.Code = mcRec.Code
            mceRec.Index = "A"
            mceRec.Dup = mceSeq


            ' The branches are tested in this order: 세부분류, then 상병, then "[지시]", then everything
            ' else.
            If Trim(gubun2) = "세부분류" Then

                mceRec.ysCode = ysCode
                mceRec.Gupyeo = "M"
                mceRec.ilto = "1"
                ' The quantity fields stay "1" unless the column is numeric. For example, 투여량
                ' "0.5" gives 0.5, while a blank keeps "1". CInt rounds 일수 and 횟수, so "2.5"
                ' becomes 2.
                If IsNumeric(Trim(dr1("투여량") & "")) Then
                    mceRec.ilto = CDbl(Trim(dr1("투여량") & ""))
                End If
                mceRec.chongto = "1"
                If IsNumeric(Trim(dr1("일수") & "")) Then
                    mceRec.chongto = CInt(Trim(dr1("일수") & ""))
                End If
                mceRec.Haesu = "1"
                If IsNumeric(Trim(dr1("횟수") & "")) Then
                    mceRec.Haesu = CInt(Trim(dr1("횟수") & ""))
                End If

                ' Marks the parent bundle as grouped. Backslashes and quotes in the code are
                ' doubled before being placed into the literal.
                SQL = " UPDATE mc SET "
                SQL &= " mc_grpcheck = '1' "
                SQL &= " WHERE mc_code = '" & Replace(Replace(mceRec.Code, "\", "\\"), "'", "''") & "' "
                Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

            ElseIf Trim(gubun) = "상병" Then

                ' Diagnosis rows are stored under Index "B" with only their code; no quantities or
                ' billing flag are set here.
                mceRec.Index = "B"
                mceRec.ysCode = ysCode

            ElseIf Trim(ysCode) = "[지시]" Then

                ' For "[지시]" rows only the name text is carried, in Chamgo.
                mceRec.Chamgo = Trim(dr1("처방명칭") & "")
            Else
                ' The code is mapped through epYscodeSeek. Gupyeo becomes "2" only for 비급여 and
                ' stays empty otherwise.
                mceRec.ysCode = epYscodeSeek(ysCode)
                mceRec.Gupyeo = ""
                Select Case Trim(grpname)
                Case "비급여" : mceRec.Gupyeo = "2"
                End Select

                hsRec = objCal.ysReadFromCode(mceRec.ysCode, Format(Now, "yyyyMMdd"), "04", mceRec.Gupyeo)
                ' hsRec is read again after this conversion, so the 1.1 check below sees the
                ' converted code.
                If Trim(hsRec.hCode) = "" Then
                    Call yakSugaConvOne(msCon, ysCode)
                    hsRec = objCal.ysReadFromCode(mceRec.ysCode, Format(Now, "yyyyMMdd"), "04", mceRec.Gupyeo)
                End If

                mceRec.ilto = "1"
                If IsNumeric(Trim(dr1("투여량") & "")) Then
                    mceRec.ilto = CDbl(Trim(dr1("투여량") & ""))
                End If
                mceRec.chongto = "1"
                If IsNumeric(Trim(dr1("일수") & "")) Then
                    mceRec.chongto = CInt(Trim(dr1("일수") & ""))
                End If
                mceRec.Haesu = "1"
                If IsNumeric(Trim(dr1("횟수") & "")) Then
                    mceRec.Haesu = CInt(Trim(dr1("횟수") & ""))
                End If
                mceRec.Yongbup = Trim(dr1("용법") & "")
                mceRec.Yewe = Trim(dr1("예외사유") & "")
                ' Yewe is kept only when it is numeric; any other text is blanked.
                If IsNumeric(mceRec.Yewe) = False Then mceRec.Yewe = ""
                mceRec.Chamgo = Trim(dr1("Remark") & "")

                ' Sutakgu is compared as a string, so "01" passes and "" or "00" does not. When
                ' hCode is "09", ilto is forced to 1.1, overriding any 투여량 value.
                If Trim(hsRec.hCode) = "09" And Trim(hsRec.Sutakgu) > "00" Then
                    mceRec.ilto = 1.1
                End If

            End If
            Call mceTableInsert(mceRec)

            motherForm.lblInfoSub.Text = "묶음코드변환 (" & iCurrentStep & "/" & iMaxCnt & ")" & _
                                         "  => 코드:" & mcRec.Code & _
                                         " 묶음명칭:" & mcRec.Myung & _
                                         " 약수가코드:" & mceRec.ysCode

            With motherForm.barSub
                ' Percentage of rows done, rounded by CLng. For example, step 3 of 8 gives 37.5,
                ' which is shown as 38.
                .Value = CLng((iCurrentStep / iMaxCnt) * 100)
                .Text = .Value & " %"
            End With

        Next dr1

        msDt1 = Nothing

        objCal = Nothing

    End Sub

    ''' <summary>
    ''' Returns "000000" when there are fewer than six fields. Otherwise each of the first six
    ''' fields gives "1" if non-blank and "0" if blank. For example, "a||b|||c" gives "101001".
    ''' Fields after the sixth are ignored.
    ''' </summary>
    Private Function toyakSeek(ByVal 시행시간 As String) As String


        Dim rtnValue = "000000"
        Dim sQty As Int32 = 0

        Dim sPos() As String


        sPos = Split(시행시간, "|")

        If UBound(sPos) < 5 Then
            toyakSeek = rtnValue
            Exit Function
        End If

        rtnValue = ""

        For Ix1 = 0 To 5

            Dim CH As String

            If Trim(sPos(Ix1)) <> "" Then
                CH = "1"
            Else
                CH = "0"
            End If

            rtnValue &= CH
        Next Ix1

        toyakSeek = rtnValue

    End Function

    Private Sub yongbupConv(ByVal msCon As SqlConnection)

        Dim SQL As String

        Dim msDt1 As DataTable

        With myCon
            ' Ensures the br table exists before the delete and inserts below.
            Call TableExist(myCon, "", WSREC.DBDir, "br", True)
        End With

        SQL = " SELECT * From dbbasic..용법정보 "
        SQL &= " ORDER BY 분류 ASC, 코드 ASC "


        msDt1 = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, SQL, "")

        ' When there is no source data, the method returns before the DELETE, so existing br rows
        ' stay as they are.
        If msDt1.Rows.Count < 1 Then
            msDt1 = Nothing
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "한 빛 테 크 (주)")
            Exit Sub
        End If

        ' Only the '04' and '13' prefixes are cleared before this run re-inserts its rows.
        SQL = " DELETE FROM br "
        SQL &= " WHERE LEFT(br_code, 2) IN ( '04', '13' ) "
        Call My_EXECUTE(myCon, SQL, WSREC.DBDir)

        Dim brRec As New modOtherStructure.brRecord

        Dim iMaxCnt As Long = msDt1.Rows.Count
        Dim iCurrentStep As Long = 0

        Dim brGubun As String = ""
        Dim brCode As String = ""
        Dim brGubunOld As String = ""

        Dim bCode As String = ""
        Dim bGubun As String = ""

        For Each dr1 As DataRow In msDt1.Rows

            Application.DoEvents()

            iCurrentStep += 1

            bCode = Trim(dr1("코드") & "")
            bGubun = Trim(dr1("분류") & "")

            ' 내복약 and 외용약 map to prefix 13, and 주사 maps to 14. Any other category leaves brGubun
            ' and brCode as they were for the previous row, so that row is written under the
            ' previous code.
            Select Case bGubun
                Case "내복약", "외용약"
                    brGubun = "13"
                    brCode = brGubun & bCode
                Case "주사"
                    brGubun = "14"
                    brCode = brGubun & bCode
            End Select

            brRec.Initialize()

            brRec.Code = brCode
            brRec.Myung = GetStr(Trim(dr1("명칭") & ""), 0)

            Select Case bGubun
                Case "내복약", "외용약"

                    ' Username is "1" when 식전 is Y and "2" otherwise. Toyak holds four flags for
                    ' morning, noon, evening and bedtime, so Y,N,Y,N gives "1010".
                    brRec.Username = IIf(Trim(dr1("식전") & "") = "Y", "1", "2")
                    brRec.Toyak = IIf(Trim(dr1("아침") & "") = "Y", "1", "0") & _
                                  IIf(Trim(dr1("점심") & "") = "Y", "1", "0") & _
                                  IIf(Trim(dr1("저녁") & "") = "Y", "1", "0") & _
                                  IIf(Trim(dr1("취침전") & "") = "Y", "1", "0")

                Case "주사"

                    ' Only these three 행위산정 values set mCode; other values leave mCode as
                    ' Initialize set it.
                    Select Case UCase(Trim(dr1("행위산정") & ""))
                        Case "KK010"
                            brRec.mCode = "10"
                        Case "KK020"
                            brRec.mCode = "20"
                        Case "KK054"
                            brRec.mCode = "40"
                    End Select
            End Select

            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & brCode & " 용법내용:" & brRec.Myung
            Call brTableInsert(brRec)

            ' Prefix-13 rows are written a second time under prefix 04 with the same fields, so
            ' code "A1" yields both "13A1" and "04A1".
            If Trim(brGubun) = "13" Then
                brGubun = "04"
                brRec.Code = brGubun & bCode
                Call brTableInsert(brRec)
            End If

            With motherForm.barSub
                .Value = CLng((iCurrentStep / iMaxCnt) * 100)
                .Text = .Value & " %"
            End With

        Next dr1

        MsgBox("용법변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "한 빛 테 크 (주)")

    End Sub

End Class
