' Converts one visit's diagnosis rows, self-medication rows and patient assessment forms, read
' from SQL Server tables through MSSQL_SELECT, into target records that are handed to insert
' helpers one row at a time. The jinryoDbName and table names come from the month selection
' record, and the jrR record supplies the shared visit fields that every output row copies. Small
' helpers split a dosage string, allocate and insert the next dp code, and map a wsuor key and
' doctor license into dp and document fields. Each converter returns False when its source query
' finds no rows, so the caller can tell that nothing was written.
Imports System.Data.OleDb
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecords
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports pelnodexVarSetup.modVarStructure
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style

Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds one diagnosis record per source row, taking the table from oHanbang, and returns True
    ''' once at least one row has been passed to jsTableInsert.
    ''' </summary>
    Private Function jsConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal njR As neoJinryoRecord, ByVal jrR As jrRecord, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim sql As String
        Dim dupCount As Integer
        Dim jsR As jsRecord
        Dim SK As String
        Dim jsTable As DataTable

        jsR = Nothing

        dupCount = 0
        If oHanbang = True Then
            sql = " SELECT * FROM tb_h_진료상병 "
        Else
            sql = " SELECT * FROM tb_진료상병 "
        End If
        sql &= vbLf & " WHERE 챠트번호 = '" & Replace(njR.챠트번호, "'", "''") & "' "
        sql &= vbLf & " AND 진료년 = '" & Replace(njR.진료년, "'", "''") & "' "
        sql &= vbLf & " AND 진료월 = '" & Replace(njR.진료월, "'", "''") & "' "
        sql &= vbLf & " AND 진료일 = '" & Replace(njR.진료일, "'", "''") & "' "
        ' Ordering by 상병번호 fixes the Dup sequence, so the lowest-numbered diagnosis becomes Dup 1.
        sql &= vbLf & " ORDER BY 상병번호 ASC "
        jsTable = MSSQL_SELECT(msCon, sql, "")

        ' An empty result writes nothing and reports False.
        If jsTable.Rows.Count < 1 Then
            jsTable = Nothing
            Return False
        End If

        For Each dRow As DataRow In jsTable.Rows
            ' dupCount is 1-based and keeps counting across rows; three source rows give Dup
            ' values 1, 2 and 3.
            dupCount = dupCount + 1
            jsR.Initialize()

            jsR.jrAuto = jrR.Auto
            jsR.Saup = Trim(jrR.Saup)
            jsR.Weibgu = Trim(jrR.Weibgu)
            jsR.Chart = Trim(jrR.Chart)
            jsR.Yuhyung = Trim(jrR.Yuhyung)

            jsR.Jinchal = Trim(jrR.Jinchal)
            jsR.Dd = Trim(jrR.Dd)
            jsR.Ymd = Trim(jrR.Ymd)
            jsR.Dup = dupCount

            ' Appending "" turns a DBNull column into an empty string before Trim, and every text
            ' column here follows this pattern.
            SK = Trim(dRow("상병코드") & "")
            jsR.skCode = SK
            jsR.Symd = jsR.Ymd

            jsR.Kwamok = Trim(dRow("진료과목") & "")
            ' A blank department on the row falls back to the department already set on jrR.
            If Trim(jsR.Kwamok) = "" Then
                jsR.Kwamok = jrR.Kwamok
            End If
            jsR.Sanghae = Trim(dRow("상해외인") & "")
            jsR.SpecialCode = Trim(dRow("특정기호") & "")
            ' The visit-level 특정기호 fills only the first diagnosis, and only when that row has none
            ' of its own; later rows keep a blank value.
            If Trim(jsR.SpecialCode) = "" And Trim(njR.특정기호) <> "" And dupCount = 1 Then
                jsR.SpecialCode = Trim(njR.특정기호)
            End If
            jsR.Result = Trim(njR.진료결과)
            jsR.Username = Trim(dRow("수정ID") & "")

            jsR.Part = ""
            ' Only the exact text "1" in 의증 sets Part to "D"; any other value leaves it empty.
            If Trim(dRow("의증") & "") = "1" Then
                jsR.Part = "D"
            End If

            jsR.Js1 = ""
            jsR.Js2 = ""
            jsR.Js3 = ""
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11
            jsR.Etc4 = Trim(dRow("상병명칭") & "")
            jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
        Next

        jsTable = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Splits the dosage text on "/" into up to three codes and returns them through the ByRef
    ''' parameters.
    ''' </summary>
    Private Sub hyCodeSetting(ByVal 복약법 As String, ByRef hyCode1 As String, ByRef hyCode2 As String, ByRef hyCode3 As String)
        Dim hArr() As String

        hyCode1 = ""
        hyCode2 = ""
        hyCode3 = ""

        ' The outputs are cleared first, so a blank input still leaves all three as "".
        If Trim(복약법) = "" Then Exit Sub

        ' Parts beyond the third are ignored, and a blank part keeps its slot empty while the
        ' others stay untrimmed; "A/ /C" gives "A", "" and "C".
        hArr = Split(복약법, "/")
        If UBound(hArr) >= 0 Then
            If Trim(hArr(0)) <> "" Then
                hyCode1 = hArr(0)
            End If
        End If
        If UBound(hArr) >= 1 Then
            If Trim(hArr(1)) <> "" Then
                hyCode2 = hArr(1)
            End If
        End If
        If UBound(hArr) >= 2 Then
            If Trim(hArr(2)) <> "" Then
                hyCode3 = hArr(2)
            End If
        End If
    End Sub


    ''' <summary>
    ''' dp의 다음 코드를 구한다.
    ''' </summary>
    Private Function maxDpCodeSeek(ByVal dpGubun As String) As String
        Dim sql As String
        Dim dpTable As DataTable

        ' IFNULL turns an empty group into 0, so the first code for a new dp_gubun becomes "01".
        sql = " SELECT IFNULL(MAX(dp_code), 0) AS dpcode FROM dp "
        sql &= " WHERE dp_gubun = '" & Replace(Replace(dpGubun, "\", "\\"), "'", "''") & "' "
        dpTable = My_SELECT(myCon, sql, WSREC.DBDir)
        If dpTable.Rows.Count < 1 Then
            Return "01"
        End If

        ' The highest existing code plus one, zero-padded to two digits; "07" gives "08", while
        ' "99" gives "100" because the format does not truncate.
        Return Format(Val(Trim(dpTable.Rows(0)("dpcode") & "")) + 1, "00")
    End Function

    ''' <summary>
    ''' dp에 자료를 추가한다.
    ''' </summary>
    ''' <param name="dpGubun">dp_gubun</param>
    ''' <param name="dpYoyangkiho">dp_yoyangkiho</param>
    ''' <param name="dpMyung">dp_myung</param>
    Private Function dpCodeInsert(ByVal dpGubun As String, ByVal dpYoyangkiho As String, ByVal dpMyung As String, ByVal hosGubun As String, ByVal Ymd As String) As String
        Dim dpR As dpRecord

        dpR = Nothing

        dpR.Initialize()
        dpR.Gubun = dpGubun
        ' The code is looked up before the insert, so the value returned below is the one stored.
        dpR.Code = maxDpCodeSeek(dpGubun)
        dpR.Yoyangkiho = dpYoyangkiho
        dpR.Myung = dpMyung
        dpR.Chamgo = baseJumsuSeek(hosGubun)
        dpTableInsert(dpR)

        Return dpR.Code
    End Function

    ''' <summary>
    ''' 자모가 있는 경우
    ''' </summary>
    Private Function selfTalmeroConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal njR As neoJinryoRecord, ByVal jrR As jrRecord, ByVal jyDup As Integer, ByVal clsCalculate As Object) As Boolean
        Dim sql As String
        Dim jyR As jyRecord
        Dim jyTable As DataTable

        jyR = Nothing

        ' Takes every self-medication row for the admission whose start and end dates enclose the
        ' visit date, both ends inclusive.
        sql = " SELECT * FROM tb_self처방 "
        sql &= vbLf & " WHERE 입원ID_s = " & njR.입원ID & " "
        sql &= vbLf & " AND 투약시작일 <= '" & Replace(njR.진료일자, "'", "''") & "' "
        sql &= vbLf & " AND 투약종료일 >= '" & Replace(njR.진료일자, "'", "''") & "' "
        jyTable = MSSQL_SELECT(msCon, sql, "")

        If jyTable.Rows.Count < 1 Then
            jyTable = Nothing
            Return False
        End If

        For Each jyRowSelf As DataRow In jyTable.Rows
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
            jyR.Myung = Trim(jyRowSelf("약품명") & "")
            jyR.Gu = "8"
            jyR.Wecode = "*"
            jyR.Haesu = CInt(jyRowSelf("횟수"))
            jyR.Ilto = CDbl(jyRowSelf("투여량"))

            jyR.Chongto = 1

            ' With Haesu at 0 the per-dose amount keeps its initialized value, which avoids a
            ' division by zero; Ilto 3 and Haesu 2 give 1.5.
            If jyR.Haesu > 0 Then
                jyR.Htoyak = jyR.Ilto / jyR.Haesu
            End If

            jyR.Extendcode = ""
            jyR.Gyobu = 0
            jyR.Changeymd = ""
            jyR.gsChk = "0"
            jyR.Username = ""
            jyR.Giwang = "0"
            jyR.dpGubun = ""
            jyR.dpCode = ""
            jyR.SutakKiho = ""
            jyR.Send = ""
            jyR.bCode = ""
            jyR.jCode = ""
            jyR.Chamgo = Trim(jyRowSelf("복약법") & "")

            jyR.Bs = ""

            jyR.rIlto = 0
            jyR.mIlto = 0
            jyR.lIlto = 0
            jyR.dIlto = 0
            jyR.bIlto = 0

            jyR.ybChasu = ""
            ' jyDup is passed ByVal, so numbering continues from the caller's value, but the
            ' caller never sees the increment; a start of 4 gives Dup 5, 6 and so on.
            jyDup += 1

            jyR.Etc8 = jrR.Jinchal
            jyR.Etc9 = jrR.Etc10
            jyR.Etc10 = jrR.Etc11
            jyR.Dup = jyDup
            ' mIlto, zeroed a few lines above, is overwritten here with the Dup sequence number.
            jyR.mIlto = jyR.Dup

            jyR.Auto = 0

            jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        Next

        jyTable = Nothing

        Return True

    End Function


    ''' <summary>
    ''' Fills the dp and doctor fields from a wsuor row and a wodamr row, returning False when
    ''' either lookup or the group mapping fails.
    ''' </summary>
    Private Function dpGubunCheck(ByVal msCon As SqlClient.SqlConnection, ByVal suorKey As Integer, ByVal refCon As Integer, ByRef dpGubun As String, ByRef dpCode As String, ByRef dpYoyangkiho As String, ByRef docType As String, ByRef docMeonheo As String) As Boolean
        Dim suorTable As DataTable = Nothing
        Dim sql As String = ""
        Dim suorGroup As String
        Dim suorID As String = ""
        Dim odamrMeonheo As String = ""

        sql = " SELECT * FROM wsuor "
        sql &= " WHERE suor_key = " & suorKey & " "

        suorTable = MSSQL_SELECT(msCon, sql, "")
        If suorTable.Rows.Count < 1 Then
            suorTable = Nothing
            Return False
        End If

        suorGroup = Trim(suorTable.Rows(0)("suor_group") & "")
        suorID = Trim(suorTable.Rows(0)("suor_id") & "")

        suorTable = Nothing

        ' Only groups L and T map to a dp_gubun, and the comparison ignores case.
        Select Case UCase(suorGroup)
            Case "L"
                dpGubun = "01"
            Case "T"
                dpGubun = "04"
            Case Else
                Return False
        End Select

        ' Keys below 100 are zero-padded (5 becomes "05"), while larger keys keep their plain
        ' digits.
        If suorKey < 100 Then
            dpCode = Format(suorKey, "00")
        Else
            dpCode = suorKey
        End If
        dpYoyangkiho = suorID
        ' By this point dpGubun and dpCode are already set, so a False return can still leave
        ' those ByRef outputs changed.
        odamrMeonheo = odamrCheck(msCon, refCon)
        If Trim(odamrMeonheo) = "" Then
            Return False
        End If
        docMeonheo = odamrMeonheo

        ' The third character of suor_id chooses docType, "5" giving "2", "9" giving "3" and
        ' anything else "1".
        Select Case Mid(dpYoyangkiho, 3, 1)
            Case "5"
                docType = "2"
            Case "9"
                docType = "3"
            Case Else
                docType = "1"
        End Select

        Return True
    End Function

    ''' <summary>
    ''' 의사 면허번호 확인
    ''' </summary>
    Private Function odamrCheck(ByVal msCon As SqlClient.SqlConnection, ByVal refCon As Integer) As String
        Dim odamrTable As DataTable = Nothing
        Dim sql As String = ""

        sql = " SELECT * FROM wodamr "
        sql &= " WHERE odamr_key = " & refCon & " "

        odamrTable = MSSQL_SELECT(msCon, sql, "")

        ' A missing doctor row yields "", which dpGubunCheck treats as a failure.
        If odamrTable.Rows.Count < 1 Then
            Return ""
        End If

        Return Trim(odamrTable.Rows(0)("odamr_dctr_lics") & "")
    End Function

    ''' <summary>
    ''' Copies one 환자평가표기본 row into a neoADRGRecord, trimming text columns and assigning the key and
    ''' type columns unconverted.
    ''' </summary>
    Private Function naReadFromDr(ByVal dR As DataRow) As neoADRGRecord
        Dim naR As neoADRGRecord

        naR = Nothing

        naR.Initialize()
        naR.일련번호 = dR("일련번호")
        naR.챠트번호 = Trim(dR("챠트번호") & "")
        naR.문서구분 = dR("문서구분")
        naR.요양개시일 = Trim(dR("요양개시일") & "")
        naR.요양종료일 = Trim(dR("요양종료일") & "")
        naR.작성자 = Trim(dR("작성자") & "")
        naR.작성일자 = Trim(dR("작성일자") & "")
        naR.수정자 = Trim(dR("수정자") & "")
        naR.수정일자 = Trim(dR("수정일자") & "")
        naR.단계 = Trim(dR("단계") & "")
        naR.산정코드 = Trim(dR("산정코드") & "")
        naR.비고 = Trim(dR("비고") & "")
        naR.입원ID = dR("입원ID")
        naR.입원일자 = Trim(dR("입원일자") & "")
        naR.삭제구분 = Trim(dR("삭제구분") & "")
        naR.잠금여부 = Trim(dR("잠금여부") & "")
        naR.파일생성여부 = Trim(dR("파일생성여부") & "")
        ' Val turns a blank or non-numeric ADL into 0.
        naR.ADL = Val(Trim(dR("ADL") & ""))
        naR.작성자ID = Trim(dR("작성자ID") & "")

        Return naR

    End Function

    ''' <summary>
    ''' Returns the content texts of one assessment form in 평가표모드 order, stored from index 1 upward.
    ''' </summary>
    Private Function ADRGSubSeek(ByVal msCon As SqlClient.SqlConnection, ByVal naR As neoADRGRecord) As String()
        Dim ynTable As DataTable = Nothing
        Dim sql As String
        Dim rtnST() As String
        Dim suCount As Integer = 0

        rtnST = Nothing

        ' Index 0 stays an empty placeholder, so UBound equals the number of content rows and is 0
        ' when there are none.
        ReDim Preserve rtnST(0)

        suCount = 0
        sql = " SELECT * FROM tb_환자평가표내용 "
        sql &= " WHERE 챠트번호 = '" & Replace(naR.챠트번호, "'", "''") & "' "
        sql &= " AND 평가표ID = " & naR.일련번호 & " "
        sql &= " ORDER BY 평가표모드 ASC "

        ynTable = MSSQL_SELECT(msCon, sql, "")
        If ynTable.Rows.Count > 0 Then
            For Each dR As DataRow In ynTable.Rows
                suCount += 1
                ReDim Preserve rtnST(suCount)
                rtnST(suCount) = Trim(dR("평가표내용") & "")
            Next
        End If
        ynTable.Dispose()
        ynTable = Nothing

        Return rtnST

    End Function

    ''' <summary>
    ''' Dispatches each non-deleted assessment form that starts on the visit date to a save routine
    ''' chosen by document type and start date.
    ''' </summary>
    Private Function adrgConv(ByVal msCon As SqlClient.SqlConnection, ByVal njR As neoJinryoRecord, ByVal jrR As jrRecord) As Boolean
        Dim naTable As DataTable = Nothing
        Dim sql As String
        Dim naR As neoADRGRecord

        sql = " SELECT * FROM tb_환자평가표기본 "
        sql &= " WHERE 챠트번호 = '" & Replace(njR.챠트번호, "'", "''") & "' "
        sql &= " AND 요양개시일 = '" & Replace(njR.진료일자, "'", "''") & "' "
        ' Forms marked deleted with 삭제구분 1 are excluded.
        sql &= " AND 삭제구분 <> 1 "

        naTable = MSSQL_SELECT(msCon, sql, "")
        If naTable.Rows.Count < 1 Then
            naTable.Dispose()
            naTable = Nothing
            Return False
        End If

        For Each dR As DataRow In naTable.Rows
            naR = naReadFromDr(dR)
            naR.평가표내용 = ADRGSubSeek(msCon, naR)
            ' Forms without any content rows are skipped, but the function still returns True once
            ' at least one header row exists.
            If UBound(naR.평가표내용) < 1 Then
                Continue For
            End If
            Select Case Trim(naR.문서구분)
                Case "1"
                    ' Type "1" is saved only when it has at least ten content entries.
                    If UBound(naR.평가표내용) >= 10 Then
                        ' The cutoff is compared as a string, which orders correctly only when
                        ' 요양개시일 uses the same zero-padded year-month-day form; type "4" forms
                        ' before the cutoff are not saved.
                        If Trim(naR.요양개시일) >= "2019-11-01" Then
                            ltcDRGSave090(naR, njR, jrR)
                        Else
                            ltcDRGSave(naR, njR, jrR)
                        End If
                    End If
                Case "2"
                    If Trim(naR.요양개시일) >= "2019-11-01" Then
                        specifySave(naR, njR, jrR, 1)
                    Else
                        pneSave(naR, njR, jrR)
                    End If
                Case "3"
                    If Trim(naR.요양개시일) >= "2019-11-01" Then
                        specifySave(naR, njR, jrR, 2)
                    Else
                        SEPSave(naR, njR, jrR)
                    End If
                Case "4"
                    If Trim(naR.요양개시일) >= "2019-11-01" Then
                        specifySave(naR, njR, jrR, 3)
                    End If
            End Select
        Next
        naTable.Dispose()
        naTable = Nothing

        Return True

    End Function

End Class
