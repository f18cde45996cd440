' Converts the prescription-code master read from SQL Server (tb_처방코드 with its price history in
' tb_처방코드_단가) into the ys, jk and yj tables of the MySQL database reached through myCon and
' WSREC.DBDir, and supplies small code-mapping helpers. yakSugaConv drives the run: it makes sure
' the three target tables exist, then handles one source row at a time, building a ys record, then
' one jk record per price row, then a yj record from the ys record and the last jk record.
' Progress goes to the late-bound barSub, lblInfoMain and lblInfoSub on motherForm. The other
' routines turn source classification values into target codes or shorten a code to fit a length.
Imports System.Data.OleDb
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports System.Data.SqlClient
Imports DevComponents.DotNetBar
Imports FarPoint.Win.Spread


Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Builds a four-character code from a two-character group prefix and a two-character subcode,
    ''' e.g. "0104" gives "01" plus "30" = "0130" and "0204" gives "0290"; a prefix outside 01–04
    ''' and ZZ yields "".
    ''' </summary>
    Private Function neoHmcodeSeekH(ByVal neoHmCode As String, ByVal Yakgu As String) As String
        Dim varDefin As String = ""
        Dim varGeCode As String = ""
        Dim tjClasses As String = ""

        ' UCase lets a lowercase "zz" match the ZZ case.
        tjClasses = UCase(Microsoft.VisualBasic.Left(neoHmCode, 2))
        Select Case tjClasses

            Case "01"
                varDefin = "01"
                ' When the input is only two characters long, Mid returns "", so Case Else
                ' applies: "01" gives "0199".
                Select Case Mid(neoHmCode, 3, 2)

                    Case "01"
                        varGeCode = "10"

                    Case "02"
                        varGeCode = "20"

                    Case "03", "04"
                        varGeCode = "30"

                    Case "05"
                        varGeCode = "50"

                    Case Else
                        varGeCode = "99"

                End Select

            Case "02"
                varDefin = "02"
                ' Group 02 has no Case Else, so an unlisted subcode such as "06" leaves varGeCode
                ' empty and the result is just "02"; group 04 below behaves the same way.
                Select Case Mid(neoHmCode, 3, 2)

                    Case "01"
                        varGeCode = "10"

                    Case "02"
                        varGeCode = "20"

                    Case "03"
                        varGeCode = "30"

                    Case "04"
                        varGeCode = "90"

                    Case "05"
                        varGeCode = "50"

                    Case "11"
                        varGeCode = "95"

                    Case "99"
                        varGeCode = "99"

                End Select

            Case "03"
                varDefin = "03"
                Select Case Mid(neoHmCode, 3, 2)

                    Case "01", "02"
                        varGeCode = "10"

                    Case Else
                        varGeCode = "99"

                End Select

            Case "04"
                varDefin = "04"
                Select Case Mid(neoHmCode, 3, 2)

                    Case "01"
                        varGeCode = "12"

                    Case "02"
                        varGeCode = "21"

                    Case "03"
                        varGeCode = "31"

                    Case "04"
                        varGeCode = "41"

                    Case "99"
                        varGeCode = "51"

                End Select

            ' ZZ ignores the subcode and always gives "1570".
            Case "ZZ"
                varDefin = "15"
                varGeCode = "70"

        End Select

        neoHmcodeSeekH = varDefin & varGeCode

    End Function

    ''' <summary>
    ''' Reads every source prescription code in code order and writes the matching ys, jk and yj
    ''' rows. Codes whose group mapping is blank are skipped. Insurance codes already present in jk
    ''' are only linked through sugaAdd. A message box is shown once all rows have been processed.
    ''' </summary>
    Private Sub yakSugaConv(ByVal msCon As System.Data.SqlClient.SqlConnection)
        Dim varSql As String
        Dim dTable, wTable As DataTable
        Dim ysRec As New YsRecord
        Dim jkRec As New pelnodexModComRecord.modComRecord.JkRecord
        Dim yakCode As String
        Dim sGasan As String = ""
        Dim yCode, jCode As String
        Dim boDanga, jbDanga, ilDanga As Double
        Dim S As String = ""
        Dim Cnt, j As Integer


        ' motherForm is used late-bound, so these member names are resolved only at run time.
        CType(motherForm, Object).barSub.Value = 0
        CType(motherForm, Object).lblInfoMain.Text = ""
        CType(motherForm, Object).lblInfoSub.Text = ""

        '약제 테이블 체크
        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        ' All three target tables are checked before any source data is read, because the ys, jk
        ' and yj inserts below assume they exist.
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)

        '약제마스터에서 요양수가코드 생성
        varSql = " SELECT * From tb_처방코드 "
        varSql = varSql & " ORDER BY 처방코드 ASC "
        dTable = MSSQL_SELECT(msCon, varSql, "")
        ' An empty source table ends the run with the bar at 0 and no completion message.
        If dTable.Rows.Count < 1 Then
            dTable = Nothing
            Exit Sub
        End If
        With dTable
            Cnt = .Rows.Count
            j = 0
            For Each row As DataRow In dTable.Rows
                ' DoEvents lets the form repaint between rows during a long run.
                Application.DoEvents()
                j = j + 1

                yakCode = Trim(row("처방코드ID") & "")
                yakCode = Trim(row("처방코드") & "")
                yCode = Trim(row("청구코드") & "")
                sGasan = Trim(row("행위구분") & "")

                S = Trim(row("특정코드") & "")

                ysRec.Initialize()
                ysRec.Code = neoYscodeSeek(yakCode)
                ysRec.Yakgu = Trim(row("코드구분") & "")
                ysRec.hmCode = neoHmcodeSeek(Trim(row("항목구분") & ""), ysRec.Yakgu, S)

                ' Rows whose item classification maps to "" write nothing, but they still count in
                ' j, so the percentage stays correct.
                If Trim(ysRec.hmCode) <> "" Then
                    ysRec.Sutakgu = ""
                    ysRec.Yoyangno = ""
                    If Microsoft.VisualBasic.Left(ysRec.hmCode, 2) = "09" And Trim(row("수탁구분") & "") = "L" Then
                        ysRec.Sutakgu = dpCodeSeek("01", Trim(row("수탁기관기호") & ""), False)
                        ysRec.Yoyangno = Trim(row("수탁기관기호") & "")
                    End If
                    ysRec.Bunryu = Trim(row("약품분류") & "")
                    ysRec.Danwi = ""
                    ysRec.DCode = ""

                    If Trim(ysRec.hmCode) = "0310" Then
                        ysRec.Ilto = 3
                        ysRec.Haesu = 3
                        ysRec.Day = 1
                    Else
                        ysRec.Ilto = 1
                        ysRec.Haesu = 1
                        ysRec.Day = 1
                    End If

                    ' This is a string comparison, so any non-blank Sutakgu that sorts at or after
                    ' "01" qualifies; sGasan is reloaded from the row at the top of each pass, so
                    ' setting "1" here affects only this code.
                    If Microsoft.VisualBasic.Left(ysRec.hmCode, 2) = "09" And Trim(ysRec.Sutakgu) >= "01" Then
                        ysRec.Ilto = 1.1
                        sGasan = "1"
                    End If

                    ' Prefixes not listed keep whatever buCode Initialize left.
                    Select Case Microsoft.VisualBasic.Left(ysRec.hmCode, 2)


                        Case "03" ' 치료재료
                            ysRec.buCode = "01"

                        Case "04"
                            ysRec.buCode = "02"

                        Case "06" ' 비급여
                            ysRec.buCode = "04"

                        Case "09"
                            ysRec.buCode = "03"

                        Case "10", "11", "12" ' 약제
                            ysRec.buCode = "05"

                    End Select

                    ysRec.skCode = Trim(row("상병코드") & "")

                    ysRec.Yewe = Trim(row("예외구분") & "")
                    ' String comparison: "0" and "" become "", while "1" and above are kept.
                    If Trim(ysRec.Yewe) < "1" Then ysRec.Yewe = ""

                    ysRec.gmCode = ""

                    ysRec.Amp = ""

                    ysRec.DayCheck = 0
                    ysRec.HaesuCheck = 0
                    ysRec.Yongbup = Trim(row("복약법") & "")

                    ysRec.Jobang = ""
                    ysRec.Chamgo = ""
                    ysRec.Sungbun = ""
                    ysRec.UserName = ""
                    ysRec.Minwg = 0
                    ysRec.Maxwg = 0
                    ysRec.Addwg = 0
                    ysRec.MinIlto = 0
                    ysRec.AddIlto = 0
                    ysRec.WeChk = ""
                    ysRec.Etc1 = ""
                    ysRec.Etc2 = ""
                    ysRec.Etc3 = "000" '2024.10.06 conv.level

                    ysRec.Jinchal = ""
                    ysRec.MaxIlto = 0

                    ysRec.Etc4 = ""
                    ysRec.Etc5 = ""
                    ysRec.Etc6 = ""

                    '2018.04.09. 추가
                    ysRec.Jungji = Replace(Trim(row("처방금지일자") & ""), "-", "")

                    ' For materials (03/04) whose Yakgu is "3", extra fields are looked up by
                    ' insurance code before the ys row is written.
                    If (Trim(Microsoft.VisualBasic.Left(ysRec.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(ysRec.hmCode, 2)) = "04") And Trim(ysRec.Yakgu) = "3" Then
                        Call yakgaSeekFromYs(yCode, ysRec.Bunryu, ysRec.Sungbun, ysRec.gmCode)
                    End If

                    'ysTableInsert는 jk테이블에서 코드 체크후 실행해야 함.
                    CType(motherForm, Object).lblInfoSub.Text = "약수가 변환 => 약수가코드:" & ysRec.Code & _
                                                               " 약수가명칭:" & Trim(row("한글명칭") & "")

                    ysRec.Etc4 = "0"  '고시일 이전 인벤토리 약제 
                    ' A Yakgu "1" code whose insurance code already exists in jk as its own master
                    ' row (jk_code equal to jk_ycode) is not converted. It is added through
                    ' sugaAdd and skips the ys insert, the price import and the progress update.
                    If Trim(ysRec.Yakgu) = "1" Then

                        varSql = " SELECT jk_code FROM jk "
                        varSql = varSql & " WHERE jk_code = jk_ycode "
                        varSql = varSql & " AND jk_ycode = '" & MySqlHelper.EscapeString(yCode) & "'"
                        wTable = My_SELECT(myCon, varSql, WSREC.DBDir)
                        If wTable.Rows.Count > 0 Then
                            wTable = Nothing
                            Call sugaAdd(ysRec.Code, yCode, _
                                         ysRec.Sutakgu, ysRec.Yoyangno, "", sGasan, ysRec.Ilto, ysRec.Haesu, ysRec.Day)
                            GoTo Jump
                        Else
                            wTable = Nothing
                            ' Etc4 "1" marks a Yakgu "1" code that had no jk master, which later
                            ' makes its prices come from the 단가 columns.
                            ysRec.Etc4 = "1"  '고시일 이전 인벤토리 약제 
                        End If
                    End If
                    Call ysTableInsert(ysRec)

                    '약가 등록
                    varSql = " SELECT * FROM tb_처방코드_단가 "
                    ' Single quotes are doubled so the code can sit inside the SQL literal.
                    varSql = varSql & " WHERE 처방코드 = '" & Replace(yakCode, "'", "''") & "' "
                    varSql = varSql & " ORDER BY 적용일자 ASC"

                    wTable = MSSQL_SELECT(msCon, varSql, "")
                    If wTable.Rows.Count > 0 Then
                        ' Price rows arrive oldest first, so jkRec holds the most recent 적용일자 when
                        ' the loop ends.
                        For Each Row1 As DataRow In wTable.Rows
                            jCode = Replace(Trim(Row1("적용일자") & ""), "-", "")
                            '해당 약제는 요양수가 코드가 사용중이고 적용수가 에서는 약수가를 코드화 하여 등록해줌
                            '이결과 요약수가에서 약수가를 추출할때 약수가 변환이 이미되어 있으므로 추출된 약가를
                            '변환 없이 그대로 등록해주어야 함.
                            '현재 약수가마스터에 등록된 약가로 약수가 변환 체크 방법.
                            If Trim(ysRec.Yakgu) < "3" Then
                                ' Traced cases: Yakgu "1" only reaches this point with Etc4 "1"
                                ' and uses the 단가 columns, while Yakgu "2" has Etc4 "0" and takes
                                ' points. For Yakgu "2" the general price also takes 보험점수, and
                                ' Yakgu "3" or higher uses the 단가 columns.
                                If Trim(ysRec.Etc4) = "1" Then
                                    ' Each price column must hold a number, because assigning
                                    ' DBNull to a Double raises InvalidCastException and stops the
                                    ' run.
                                    boDanga = Row1("보험단가")
                                    jbDanga = Row1("자보단가")
                                    ilDanga = Row1("일반단가")
                                Else
                                    boDanga = Row1("보험점수")
                                    jbDanga = Row1("자보점수")
                                    ilDanga = Row1("보험점수")
                                End If
                            Else
                                boDanga = Row1("보험단가")
                                jbDanga = Row1("자보단가")
                                ilDanga = Row1("일반단가")
                            End If


                            ' The one jkRec is reused for every price row and cleared by
                            ' Initialize each time.
                            With jkRec
                                .Initialize()
                                .Code = Trim(ysRec.Code)
                                .Ymd = jCode
                                .yCode = yCode
                                .KorMyung = GetStr(Trim(row("한글명칭") & ""), 0)
                                .EngMyung = Trim(.KorMyung)
                                ' All three coverage flags pass through neoGuSeek, and all three
                                ' surcharge fields share this code's sGasan.
                                .boGu = neoGuSeek(Trim(Row1("급여구분") & ""))
                                .jbGu = neoGuSeek(Trim(Row1("자보급여") & ""))
                                .sjGu = neoGuSeek(Trim(Row1("산재급여") & ""))

                                .BoGasan = sGasan
                                .JbGasan = sGasan
                                .SjGasan = sGasan

                                .GhCheck = ""
                                .Smcheck = ""
                                .NaiCheck = ""
                                .Xraycheck = ""
                                .MaCheck = ""
                                .yCodeCheck = ""
                                .BoDanga = boDanga
                                .BoKDanga = 0
                                .Bosdanga = 0

                                .jbDanga = jbDanga
                                .Jbkdanga = 0
                                .Jbsdanga = 0

                                .ilDanga = ilDanga
                                .NoinCheck = ""
                                .Extend = ""
                                .Daeche = ""
                                .UserName = ""
                                .AddPct = "0"
                                .MinusPct = "0"
                                .Etc1 = ""
                                .Etc2 = ""
                                .Etc3 = ""
                                .Dur = ""
                                .Age = ""
                                .AgeDanwi = ""
                                .Tejang = 0

                                '2017.11.07. 약식의 경우 약가단가에 약수가 변환할때에는 jk의 약가단가를 약수가 마스터의 약가단가로 처리해주어야 함.
                                If (Trim(Microsoft.VisualBasic.Left(ysRec.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(ysRec.hmCode, 2)) = "04") And Trim(ysRec.Yakgu) = "3" Then
                                    Call yakgaSeekFromJk(.yCode, .Ymd, .Tejang, "", "", "", .BoKDanga)
                                End If

                                ' One jk row is written per price row, keyed by the ys code and
                                ' the dash-free effective date in Ymd.
                                Call jkTableInsert(jkRec)
                            End With
                        Next
                        ' The yj row pairs the ys record with the latest price row. No yj row is
                        ' written when the code has no price rows.
                        Call yjTableInsert(ysRec, jkRec)
                    End If
                    wTable = Nothing

                    With CType(motherForm, Object)
                        ' For example, j = 3 and Cnt = 8 give 37.5, and CLng's round-half-to-even
                        ' makes it 38, shown as "38 %".
                        .barSub.Value = CLng((j / Cnt) * 100)
                        .barSub.Text = .barSub.Value & " %"
                    End With
                End If

' Codes linked through sugaAdd jump here and go straight to the next row.
Jump:
            Next
        End With
        dTable = Nothing
        Call MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘 플 메 디 (주)")

    End Sub


    ''' <summary>
    ''' Maps a source coverage value to a target coverage code. "0" and "1" give "", "10" to "13"
    ''' give A, B, D and E, and anything else, including "" and "5", gives "3".
    ''' </summary>
    Private Function neoGuSeek(ByVal neoGu As String) As String
        Dim yGu As String
        neoGu = Trim(neoGu)
        yGu = ""

        Select Case neoGu
            Case "0", "1"
                yGu = ""
            Case "2", "3", "4"
                yGu = "3"
            Case "6"
                yGu = "3"
            Case "10"
                yGu = "A"
            Case "11"
                yGu = "B"
            Case "12"
                yGu = "D"
            Case "13"
                yGu = "E"
            Case Else
                yGu = "3"

        End Select
        neoGuSeek = yGu
    End Function
    ''' <summary>
    ''' Adds a dp row with Chamgo "00" unless dpExist already reports the same Gubun and Code.
    ''' Yoyangkiho and Myung play no part in that duplicate check.
    ''' </summary>
    Private Sub dpAdd(ByVal dpGubun As String, ByVal dpCode As String, ByVal Yoyangkiho As String, Optional ByVal dpMyung As String = "")
        Dim dpRec As New dpRecord

        dpRec.Initialize()
        dpRec.Gubun = dpGubun
        dpRec.Code = dpCode
        dpRec.Yoyangkiho = Yoyangkiho
        dpRec.Myung = dpMyung
        dpRec.Chamgo = "00"
        If dpExist(dpRec.Gubun, dpRec.Code) = False Then
            Call dpTableInsert(dpRec)
        End If

    End Sub

    ''' <summary>
    ''' Shortens the code from the right, one character per step, until HLen of the result is at
    ''' most tLen. A code that already fits, and an empty input, are returned unchanged.
    ''' </summary>
    Private Function mcCodeMake(ByVal 묶음코드 As String, tLen As Integer) As String
        Dim jLen, i As Integer
        Dim varCode As String

        varCode = 묶음코드
        jLen = Microsoft.VisualBasic.Len(묶음코드)
        ' The first pass (i = jLen + 1) tries the whole code, and each later pass is one character
        ' shorter. A five-character code is tried at lengths 5, 4, 3, 2, 1 and 0.
        For i = jLen + 1 To 1 Step -1
            varCode = Microsoft.VisualBasic.Left(묶음코드, i - 1)
            ' The first length that fits ends the loop. If none fits, the last assignment, Left(…,
            ' 0), leaves varCode as "".
            If HLen(varCode) <= (tLen) Then
                Exit For
            End If
        Next
        mcCodeMake = varCode

    End Function

End Class
