' Converts the rows of the 처방자료 table in 기초자료\처방자료.mdb (under the folder typed in txtDataDir) into
' ys, jk and yj records written through myCon, reporting progress on motherForm. yakSugaConv opens
' the 처방자료 and 보상품목 Access files, calls ysAlter, and calls TableExist for ys, jk, yj and dp before
' reading any rows. Each source row then yields one YsRecord inserted into ys and one JkRecord per
' 가격 row sharing its 처방코드, or a single JkRecord built from the source row itself when it has no 가격
' rows. A yj row is then written from the YsRecord and the last JkRecord built. YsCodeSeek checks
' the ys table so that a new code does not reuse one already stored.
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "약수가 코드변환"
    Private Sub yakSugaConv()
        Dim DtbRsvn As OleDb.OleDbConnection = Nothing '처방전(*.mdb)
        Dim DtbPrice As OleDb.OleDbConnection = Nothing '약가테이블
        Dim tmpDbname As String
        Dim RsRsvn As DataTable '처방전레코드셋
        Dim RsRsvnPrice As DataTable '처방전 가격 레코드셋
        Dim mySqlQuery As String
        Dim mySqlQuery1 As String
        Dim YsRec As pelnodexModComRecord.modComRecord.YsRecord
        Dim JkRec As pelnodexModComRecord.modComRecord.JkRecord
        Dim Mok As String = ""
        Dim bochp1 As String = ""
        Dim Yscode As String
        Dim tmpChp As String = ""
        Dim tmpGupyeocode As String = ""
        Dim Hangwi As String = ""
        Dim Chp As String

        YsRec = Nothing
        JkRec = Nothing

        Dim tmpDir As String = Trim(txtDataDir.Text)

        ' Both Access connections are opened before anything else and stay open for the whole
        ' loop, because TejangSeek reads 보상품목 and the 가격 lookup reads 처방자료 for every row.
        tmpDbname = tmpDir + "\기초자료\처방자료.mdb"
        mbLoad(DtbRsvn, tmpDbname)


        tmpDbname = tmpDir + "\기초자료\보상품목.mdb"
        mbLoad(DtbPrice, tmpDbname)

        Call ysAlter()
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""


        ' ys, jk, yj and dp are all checked on myCon here, before the loop, because the later
        ' inserts and the YsCodeSeek lookups go through the same connection.
        Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True)
        Call TableExist(myCon, "", WSREC.DBDir, "dp", True)

        Dim nRecCount As Long
        Dim nIndex As Long
        ' Rows whose 처방코드 begins with 'zbc' are excluded. Ordering by 처방코드 makes the
        ' code-collision checks below run in a fixed order.
        mySqlQuery = " SELECT * FROM 처방자료 "
        mySqlQuery += " WHERE LEFT(처방코드, 3) <> 'zbc' "
        mySqlQuery += " ORDER BY 처방코드"

        RsRsvn = mbSelect(DtbRsvn, mySqlQuery)
        ' With no rows to convert, the user is told to copy the base data first, both connections
        ' are closed and nothing is written.
        If RsRsvn.Rows.Count < 1 Then
            MsgBox("변환할 약수가가 없습니다.!!" + vbCrLf + "기초자료 복사작업을 수행하세요.!!", MsgBoxStyle.Information, "한 빛 정 보 (주)")
            RsRsvn = Nothing
            DtbRsvn.Close()
            DtbPrice.Close()
            Exit Sub
        End If

        nRecCount = RsRsvn.Rows.Count
        nIndex = 0

        Try
        ' The Try has no Catch, so an error in any row leaves the loop, closes both connections in
        ' Finally and propagates, skipping the completion message.
        For Each row As DataRow In RsRsvn.Rows
            ' Lets the form repaint the labels and progress bar while this long loop runs on the
            ' UI thread.
            Application.DoEvents()
            nIndex = nIndex + 1
            Mok = GetStr(Trim(row("처방코드") & ""), 0)
            bochp1 = GetStr(Trim(row("청구코드") & ""), 0)
            tmpGupyeocode = GetStr(Trim(row("급여구분") & ""), 0)
            tmpChp = Trim(row("사용분류") & "")
            Yscode = Trim(row("항") & "")
            Chp = Trim(row("목") & "")
            Hangwi = Trim(row("행위가산") & "")

            Dim tmpKorMyung As String = GetStr(HLeft(Trim(row("한글명칭") & ""), 40, False), 0)
            Dim tmpEngMyung As String = GetStr(HLeft(Trim(row("영문명칭") & ""), 40, False), 0)
            YsRec.Initialize()
            ' 약수가의 코드일 경우
            If Mok.Length <= 8 Then
                If IsNumeric(Mok) Then
                    YsRec.Code = Format(Val(Mok), "00000000")

                    ' 약수가 코드가 존재할 경우
                    If YsCodeSeek(YsRec.Code) Then
                        YsRec.Code = "#" + Mok
                        If YsCodeSeek(YsRec.Code) Then
                            YsRec.Code = "#1" + Mok
                            If YsCodeSeek(YsRec.Code) Then
                                YsRec.Code = "#2" + Mok
                                If YsCodeSeek(YsRec.Code) Then
                                    YsRec.Code = "#3" + Mok
                                End If
                            End If
                        End If
                    End If
                Else
                    YsRec.Code = Mok
                End If
            Else
                YsRec.Code = Mok
            End If

            ' The 항 value C is mapped to 11 and M to 12. An empty value becomes 15 and forces 목 to
            ' 07. Any other value passes through unchanged to hmCodeSeek and then to hmCode.
            If Yscode.ToUpper = "C" Then
                Yscode = "11"
            ElseIf Yscode.ToUpper = "M" Then
                Yscode = "12"
            ElseIf Trim(Yscode) = "" Then
                Yscode = "15"
                Chp = "07"
            End If
            YsRec.Yakgu = Trim(row("코드구분") & "")
            YsRec.Sutakgu = ""
            YsRec.Yoyangno = ""
            YsRec.Bunryu = GetStr(Trim(row("분류번호") & ""), 0)
            YsRec.Danwi = GetStr(Trim(row("단위") & ""), 0)
            YsRec.DCode = GetStr(Trim(row("종속처방1") & ""), 0)
            YsRec.Haesu = 1
            YsRec.Ilto = 1
            YsRec.Chongto = 1
            YsRec.buCode = ""
            YsRec.skCode = ""
            YsRec.Jungji = ""
            ' A 원내처방 value of "0" is stored as empty, "51" is stored as "52", and anything else is
            ' copied as is.
            YsRec.Yewe = Trim(row("원내처방") & "")
            If YsRec.Yewe = "0" Then
                YsRec.Yewe = ""
            ElseIf Trim(YsRec.Yewe) = "51" Then
                YsRec.Yewe = "52"
            End If
            YsRec.gmCode = ""
            YsRec.Amp = ""
            YsRec.DayCheck = ""
            YsRec.HaesuCheck = ""
            YsRec.Yongbup = GetStr(Trim(row("용법") & ""), 0)
            YsRec.Jobang = ""
            YsRec.Chamgo = ""
            YsRec.Sungbun = GetStr(Trim(row("성분코드") & ""), 0)
            YsRec.Minwg = ""
            YsRec.Maxwg = ""
            YsRec.Addwg = ""
            YsRec.MinIlto = ""
            YsRec.AddIlto = ""
            YsRec.WeChk = ""
            YsRec.Jinchal = ""
            YsRec.MaxIlto = ""
            YsRec.Etc1 = ""
            YsRec.Etc2 = ""
            YsRec.Etc3 = ""
            YsRec.Etc4 = ""
            YsRec.Etc5 = ""
            YsRec.Etc6 = ""
            YsRec.Etc7 = ""
            YsRec.Etc8 = ""
            YsRec.Etc9 = ""
            YsRec.Etc10 = ""
            YsRec.Etc11 = ""
            YsRec.Etc12 = ""
            YsRec.Etc13 = ""
            YsRec.Etc14 = ""
            ' Etc15 keeps the source 처방코드 even when Code was given a "#" prefix above, so the
            ' stored record can still be traced back to its source row.
            YsRec.Etc15 = Mok
            YsRec.AcctDept = ""
            YsRec.AcctMyung = ""
            YsRec.ProductCode = ""
            YsRec.Special = ""
            YsRec.Day = ""
            YsRec.UserName = ""

            ' These two flags are never changed in this method, so every jk row written here gets
            ' empty NaiCheck and Xraycheck values.
            Dim tmpXrayCheck As String = ""
            Dim tmpNaiCheck As String = ""
            hmCodeSeek(Yscode, tmpChp, Chp, YsRec.Haesu, YsRec.Ilto)
            ' hmCode is built from Yscode and Chp after the hmCodeSeek call, so it reflects any
            ' values that call leaves in them.
            YsRec.hmCode = Yscode & Chp
            YsRec.Day = 1
            YsRec.buCode = ""
            ' Only Yscode values 03, 04, 06, 09, 10, 11 and 12 get a buCode. Every other value
            ' keeps the empty buCode set just above.
            Select Case Trim(Yscode)
                Case "03"
                    YsRec.buCode = "01"
                Case "04"
                    YsRec.buCode = "02"
                Case "06"
                    YsRec.buCode = "04"
                Case "09"
                    YsRec.buCode = "03"
                Case "10", "11", "12"
                    YsRec.buCode = "05"
            End Select

            ' 수탁자료에서 청구코드로 가격를 가져온다.
            If Trim(YsRec.Yakgu) >= "3" Then
                Call modOtherConversion.yakgaSeekFromYs(bochp1, YsRec.Bunryu, YsRec.Sungbun, YsRec.gmCode)
            End If
            ' Etc4 defaults to "0" and is changed to "1" only when a row with code kind "1" finds
            ' no matching jk row.
            YsRec.Etc4 = "0"
            motherForm.lblInfoSub.Text = "약수가변환 => 코드:" & YsRec.Code & " 명칭:" & tmpKorMyung

            Dim nDrugCount As Integer
            ' For code kind "1", if jk already holds a row whose jk_code equals its jk_ycode and
            ' matches this 청구코드, sugaAdd is called instead. The GoTo then skips the ys, jk and yj
            ' inserts for this row but still updates the progress bar.
            If Trim(YsRec.Yakgu) = "1" Then
                mySqlQuery1 = " SELECT jk_code FROM jk "
                mySqlQuery1 += " WHERE jk_code = jk_ycode "
                ' Backslashes are doubled and single quotes are doubled before the 청구코드 is
                ' embedded in the SQL text.
                mySqlQuery1 = mySqlQuery1 + " AND jk_ycode = '" & Replace(Replace(bochp1, "\", "\\"), "'", "''") & "'"

                Dim dt As DataTable = My_SELECT(myCon, mySqlQuery1, WSREC.DBDir)
                nDrugCount = dt.Rows.Count
                If nDrugCount > 0 Then
                    Call modOtherConversion.sugaAdd(YsRec.Code, bochp1, YsRec.Sutakgu, YsRec.Yoyangno, tmpGupyeocode, "", YsRec.Ilto, YsRec.Haesu, YsRec.Chongto)
                    GoTo nextRecord
                Else
                    YsRec.Etc4 = "1"
                End If
            End If

            YsRec.Etc15 = Mok
            Call modOtherConversion.ysTableInsert(YsRec)

            '약가 leading
            mySqlQuery1 = " SELECT * FROM 가격 "
            mySqlQuery1 = mySqlQuery1 + " WHERE 처방코드 = '" + Replace(Mok, "'", "''") + "' "
            mySqlQuery1 += " ORDER BY 적용일 ASC "

            RsRsvnPrice = mbSelect(DtbRsvn, mySqlQuery1)
            If RsRsvnPrice.Rows.Count > 0 Then
                For Each rowPrice As DataRow In RsRsvnPrice.Rows
                    JkRec.Initialize()
                    JkRec.Code = YsRec.Code
                    ' Dashes are stripped so a yyyy-MM-dd value becomes eight digits. An empty
                    ' date falls back to a fixed default.
                    JkRec.Ymd = Replace(Trim(rowPrice("적용일") & ""), "-", "")
                    If JkRec.Ymd = "" Then
                        JkRec.Ymd = "19990101"
                    End If

                    JkRec.yCode = GetStr(Trim(rowPrice("청구코드") & ""), 0)
                    If JkRec.yCode = "" Then
                        JkRec.yCode = Mok
                    End If
                    JkRec.KorMyung = tmpKorMyung
                    JkRec.EngMyung = tmpEngMyung
                    Dim tmpJaeryoga As String = GetStr(Trim(rowPrice("재료가") & ""), 0)
                    Dim tmpHangwiga As String = GetStr(Trim(rowPrice("행위가") & ""), 0)
                    ' The material price wins when it is positive and gives gasan 1. Otherwise a
                    ' positive action price gives gasan 2. When both are zero, gasan 1 is used
                    ' with the zero material price.
                    If tmpJaeryoga > 0 Then
                        JkRec.BoGasan = "1"
                        JkRec.BoDanga = tmpJaeryoga
                    Else
                        If tmpHangwiga > 0 Then
                            JkRec.BoGasan = "2"
                            JkRec.BoDanga = tmpHangwiga
                        Else
                            JkRec.BoGasan = "1"
                            JkRec.BoDanga = tmpJaeryoga
                        End If
                    End If

                    ' 행위가산 overrides the choice above: "4" forces gasan 2, "7" forces gasan 1, and
                    ' otherwise a 사용분류 of 0 forces gasan 1.
                    If Trim(Hangwi) = "4" Then
                        JkRec.BoGasan = "2"
                        '재료대 행위료 구분
                    ElseIf Trim(Hangwi) = "7" Then
                        JkRec.BoGasan = "1"
                    Else
                        If tmpChp = 0 Then
                            JkRec.BoGasan = "1"
                        End If
                    End If

                    ' When 일반가 is zero, the chosen BoDanga is used, so ilDanga is zero only when
                    ' BoDanga is also zero.
                    JkRec.ilDanga = rowPrice("일반가")
                    If JkRec.ilDanga = 0 Then
                        JkRec.ilDanga = rowPrice("일반가")
                    End If
                    If JkRec.ilDanga = 0 Then
                        JkRec.ilDanga = JkRec.BoDanga
                    End If
                    JkRec.Tejang = "0"
                    ' TejangSeek against 보상품목 runs only for Yscode 03 and 04. All other rows keep
                    ' Tejang "0".
                    If Trim(Yscode) = "03" Or Trim(Yscode) = "04" Then
                        JkRec.Tejang = TejangSeek(DtbPrice, JkRec.yCode, JkRec.Ymd)
                    End If
                    JkRec.boGu = GupyeoCodeSeek(rowPrice("급여구분"))
                    If JkRec.boGu = "" Then
                        JkRec.boGu = tmpGupyeocode
                    End If
                    ' The jb and sj kinds, gasan and jb price are copies of the bo values, so each
                    ' jk row carries one set of values under all three prefixes.
                    JkRec.jbGu = JkRec.boGu
                    JkRec.JbGasan = JkRec.BoGasan

                    JkRec.sjGu = JkRec.boGu
                    JkRec.SjGasan = JkRec.BoGasan

                    JkRec.jbDanga = JkRec.BoDanga
                    JkRec.Dur = ""
                    JkRec.Nai = ""
                    JkRec.NaiGu = ""
                    JkRec.Daeche = ""
                    JkRec.Wonrow = 0
                    JkRec.BoKDanga = ""
                    JkRec.Gasan = ""
                    JkRec.Gamsan = ""
                    JkRec.GhCheck = ""
                    JkRec.Smcheck = ""
                    JkRec.NaiCheck = tmpNaiCheck
                    JkRec.NoinCheck = ""
                    JkRec.Xraycheck = tmpXrayCheck
                    JkRec.MaCheck = ""
                    JkRec.yCodeCheck = ""
                    JkRec.Extend = ""
                    JkRec.Sung = ""
                    JkRec.Emer = ""
                    JkRec.Age = ""
                    JkRec.AgeDanwi = ""
                    JkRec.AddPct = ""
                    JkRec.MinusPct = ""
                    JkRec.Etc1 = ""
                    JkRec.Etc2 = ""
                    JkRec.Etc3 = ""
                    JkRec.Etc4 = ""
                    JkRec.Etc5 = ""
                    JkRec.Etc6 = ""
                    JkRec.UserName = ""
                    JkRec.Multiple = ""
                    JkRec.Bosdanga = ""
                    JkRec.Jbkdanga = ""
                    JkRec.Jbsdanga = ""
                    JkRec.Etc7 = ""
                    JkRec.Etc8 = ""
                    JkRec.Etc9 = ""
                    JkRec.Etc10 = ""

                    ' For single-digit code kinds, the test > "2" selects the same rows as the >=
                    ' "3" test used for yakgaSeekFromYs. A blank 청구코드 skips the lookup, but yCode
                    ' was already filled from Mok when empty.
                    If Trim(YsRec.Yakgu) > "2" And Trim(JkRec.yCode) <> "" Then
                        Call modOtherConversion.yakgaSeekFromJk(JkRec.yCode, JkRec.Ymd, JkRec.Tejang, JkRec.Dur, JkRec.Age, JkRec.AgeDanwi, JkRec.BoKDanga)
                    End If
                    Call modOtherConversion.jkTableInsert(JkRec)
                Next

            Else
                ' INSERT JK
                JkRec.Initialize()
                JkRec.Code = YsRec.Code
                JkRec.Ymd = Replace(Trim(row("적용일") & ""), "-", "")
                If JkRec.Ymd = "" Then
                    JkRec.Ymd = "19990101"
                End If

                JkRec.yCode = GetStr(Trim(row("청구코드") & ""), 0)
                If JkRec.yCode = "" Then
                    JkRec.yCode = Mok
                End If
                JkRec.KorMyung = tmpKorMyung
                JkRec.EngMyung = tmpEngMyung
                Dim tmpJaeryoga As String = GetStr(Trim(row("재료가") & ""), 0)
                Dim tmpHangwiga As String = GetStr(Trim(row("행위가") & ""), 0)
                If tmpJaeryoga > 0 Then
                    JkRec.BoGasan = "1"
                    JkRec.BoDanga = tmpJaeryoga
                Else
                    If tmpHangwiga > 0 Then
                        JkRec.BoGasan = "2"
                        JkRec.BoDanga = tmpHangwiga
                    Else
                        JkRec.BoGasan = "1"
                        JkRec.BoDanga = tmpJaeryoga
                    End If
                End If

                If Trim(Hangwi) = "4" Then
                    JkRec.BoGasan = "2"
                    '재료대 행위료 구분
                ElseIf Trim(Hangwi) = "7" Then
                    JkRec.BoGasan = "1"
                Else
                    If tmpChp = 0 Then
                        JkRec.BoGasan = "1"
                    End If
                End If

                JkRec.ilDanga = row("일반가")
                If JkRec.ilDanga = 0 Then
                    JkRec.ilDanga = row("일반가")
                End If
                If JkRec.ilDanga = 0 Then
                    JkRec.ilDanga = JkRec.BoDanga
                End If
                JkRec.Tejang = "0"
                If Trim(Yscode) = "03" Or Trim(Yscode) = "04" Then
                    JkRec.Tejang = TejangSeek(DtbPrice, JkRec.yCode, JkRec.Ymd)
                End If
                JkRec.boGu = GupyeoCodeSeek(row("급여구분"))
                If JkRec.boGu = "" Then
                    JkRec.boGu = tmpGupyeocode
                End If
                ' Unlike the 가격 loop, this path forces boGu to "3" whenever gasan ends up "1",
                ' before the jb and sj copies are taken.
                If JkRec.BoGasan = "1" Then
                    JkRec.boGu = "3"
                End If
                JkRec.jbGu = JkRec.boGu
                JkRec.sjGu = JkRec.boGu
                JkRec.SjGasan = JkRec.BoGasan
                JkRec.JbGasan = JkRec.BoGasan

                JkRec.jbDanga = JkRec.BoDanga
                JkRec.Dur = ""
                JkRec.Nai = ""
                JkRec.NaiGu = ""
                JkRec.Daeche = ""
                JkRec.Wonrow = 0
                JkRec.BoKDanga = ""
                JkRec.Gasan = ""
                JkRec.Gamsan = ""
                JkRec.GhCheck = ""
                JkRec.Smcheck = ""
                JkRec.NaiCheck = tmpNaiCheck
                JkRec.NoinCheck = ""
                JkRec.Xraycheck = tmpXrayCheck
                JkRec.MaCheck = ""
                JkRec.yCodeCheck = ""
                JkRec.Extend = ""
                JkRec.Sung = ""
                JkRec.Emer = ""
                JkRec.Age = ""
                JkRec.AgeDanwi = ""
                JkRec.AddPct = ""
                JkRec.MinusPct = ""
                JkRec.Etc1 = ""
                JkRec.Etc2 = ""
                JkRec.Etc3 = ""
                JkRec.Etc4 = ""
                JkRec.Etc5 = ""
                JkRec.Etc6 = ""
                JkRec.UserName = ""
                JkRec.Multiple = ""
                JkRec.Bosdanga = ""
                JkRec.Jbkdanga = ""
                JkRec.Jbsdanga = ""
                JkRec.Etc7 = ""
                JkRec.Etc8 = ""
                JkRec.Etc9 = ""
                JkRec.Etc10 = ""

                If Trim(YsRec.Yakgu) > "2" And Trim(JkRec.yCode) <> "" Then
                    Call modOtherConversion.yakgaSeekFromJk(JkRec.yCode, JkRec.Ymd, JkRec.Tejang, JkRec.Dur, JkRec.Age, JkRec.AgeDanwi, JkRec.BoKDanga)
                End If
                Call modOtherConversion.jkTableInsert(JkRec)
            End If

            ' yj is written once per converted row, pairing the ys record with the JkRecord built
            ' last.
            Call modOtherConversion.yjTableInsert(YsRec, JkRec)
nextRecord:

            With motherForm.barSub
                ' Progress is the share of rows handled, so row 3 of 12 shows 25 %.
                .Value = CLng(nIndex / nRecCount * 100)
                .Text = .Value & " %"
            End With
        Next
        Finally
            DtbRsvn.Close()
            DtbPrice.Close()
        End Try

        ' This runs only when the loop finished without an error. The connections are closed again
        ' and released here before the completion message.
        RsRsvn = Nothing
        DtbRsvn.Close()
        DtbPrice.Close()
        DtbRsvn = Nothing
        DtbPrice = Nothing
        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "한 빛 정 보 (주)")
    End Sub

    '-----------------------------------------------------------------------------
    '함수명   : YsCodeSeek
    '인수     : Yscode => 약수가코드
    '리턴값   : True => 존재, False => 존재하지 않음
    '기능     : 수가코드가 존재하는가를 검사
    '-----------------------------------------------------------------------------
    Private Function YsCodeSeek(ByVal Yscode As String) As Boolean
        Dim mySqlQuery As String
        YsCodeSeek = False
        mySqlQuery = " SELECT * FROM ys "
        ' Backslashes and quotes in the code are doubled before it is placed inside the SQL
        ' literal. The result is True as soon as the query returns one or more ys rows.
        mySqlQuery = mySqlQuery + " WHERE ys_code  = '" + Replace(Replace(Yscode, "\", "\\"), "'", "''") + "' "

        Dim dt As DataTable = My_SELECT(myCon, mySqlQuery, "")
        If dt.Rows.Count > 0 Then
            YsCodeSeek = True
        End If
    End Function

#End Region

End Class
