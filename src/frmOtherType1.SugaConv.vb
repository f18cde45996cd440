' Converts every row of the examcode table into one YsRecord plus up to three dated JkRecord price
' rows and one yj row, showing progress on motherForm. Rows are read in 필드53, 필드54 order and
' handled one at a time. YsRec, JkRec and dangaRec are buffers reused for each row and each price
' set, so they are re-initialised before use. A row whose code already exists in jk as its own
' jk_ycode goes to sugaAdd instead of the normal inserts. mcHmCodeSeek maps a single-character
' code to a two-digit group.
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports GrapeCity.Win.Spread
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Reads the source rows once, then for each row fills the three price sets, builds YsRec,
    ''' chooses between the sugaAdd path and the normal inserts, and updates the progress bar.
    ''' </summary>
    Private Sub sugaConv()
        Dim TestDt As DataTable
        Dim Query As String
        Dim jkQuery As String
        Dim YsRec As YsRecord = Nothing
        Dim JkRec As JkRecord = Nothing
        ' The bounds run from 0 to 3, but only indices 1 to 3 are used, one per dated price set.
        Dim dangaRec(3) As usrDangaRecord
        Dim nRow As Long
        Dim RecordCount As Long = 0

        ' Clears the progress bar and labels so that a second run starts from zero.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        Query = " SELECT * FROM examcode "
        Query = Query & " ORDER BY 필드53 ASC, 필드54 ASC "
        TestDt = My_SELECT(myCon, Query, "test")
        ' Exiting here also means nRow is at least 1, so the percentage at NextLoop never divides
        ' by zero.
        If TestDt.Rows.Count < 1 Then
            MsgBox("변환할 수가가 없습니다.!!" & vbCrLf & "기초자료 복사작업을 수행하세요.!!", MsgBoxStyle.Information, "가 나 시 스 템 (주)")
            TestDt = Nothing
            Exit Sub
        End If
        Dim sDay As String
        Dim Code As String
        Dim hmCode As String
        Dim Yak1 As String
        Dim GubunB As String
        Dim Bun As String
        Dim sYcode As String
        Dim sHangmog As String
        Dim tmpGubun As String
        Dim Nai As String
        nRow = TestDt.Rows.Count
        For Each rows As DataRow In TestDt.Rows
            ' Lets the form repaint and update the progress bar while the loop runs.
            Application.DoEvents()
            RecordCount = RecordCount + 1
            For ix As Integer = 1 To 3
                dangaRec(ix).Initialize()
            Next
            ' Each set takes its date from 필드10, 11 or 12, with dashes removed, and its three
            ' prices from the following columns. A price that is not numeric, including a blank
            ' one, stays 0.
            With dangaRec(1)
                .Ymd = Replace(Trim(rows("필드10") & ""), "-", "")
                .boDanga = 0
                If IsNumeric(Trim(rows("필드13") & "")) Then
                    .boDanga = Trim(rows("필드13") & "")
                End If
                .jbDanga = 0
                If IsNumeric(Trim(rows("필드16") & "")) Then
                    .jbDanga = Trim(rows("필드16") & "")
                End If
                .ilDanga = 0
                If IsNumeric(Trim(rows("필드19") & "")) Then
                    .ilDanga = Trim(rows("필드19") & "")
                End If
            End With
            With dangaRec(2)
                .Ymd = Replace(Trim(rows("필드11") & ""), "-", "")
                .boDanga = 0
                If IsNumeric(Trim(rows("필드14") & "")) Then
                    .boDanga = Trim(rows("필드14") & "")
                End If
                .jbDanga = 0
                If IsNumeric(Trim(rows("필드17") & "")) Then
                    .jbDanga = Trim(rows("필드17") & "")
                End If
                .ilDanga = 0
                If IsNumeric(Trim(rows("필드20") & "")) Then
                    .ilDanga = Trim(rows("필드20") & "")
                End If
            End With
            With dangaRec(3)
                .Ymd = Replace(Trim(rows("필드12") & ""), "-", "")
                .boDanga = 0
                If IsNumeric(Trim(rows("필드15") & "")) Then
                    .boDanga = Trim(rows("필드15") & "")
                End If
                .jbDanga = 0
                If IsNumeric(Trim(rows("필드18") & "")) Then
                    .jbDanga = Trim(rows("필드18") & "")
                End If
                .ilDanga = 0
                If IsNumeric(Trim(rows("필드21") & "")) Then
                    .ilDanga = Trim(rows("필드21") & "")
                End If
            End With

            sDay = Trim(rows("필드3") & "")
            Yak1 = Trim(rows("필드6") & "")
            sYcode = Trim(rows("필드23") & "")
            tmpGubun = ""
            sHangmog = GetStr(Trim(rows("필드4") & ""), 0)
            ' GubunB is "0" only when 필드6 is "1" or "3". Every other value, blank included, gives
            ' "3".
            GubunB = "0"
            If Trim(Yak1) <> "1" And Trim(Yak1) <> "3" Then
                GubunB = "3"
            End If
            Bun = sYcode
            YsRec.Initialize()
            YsRec.Code = usrCodeSeek(Trim(rows("필드53") & ""))
            ' A row with no code from usrCodeSeek is skipped but still advances the progress bar.
            If Trim(YsRec.Code) = "" Then GoTo NextLoop
            YsRec.hmCode = Trim(rows("필드24") & "")
            ' Splits 필드24 into a two-character group and the next two characters. For example,
            ' "0912" gives Code "09" and hmCode "12".
            Code = Strings.Left(YsRec.hmCode, 2)
            hmCode = Strings.Mid(YsRec.hmCode, 3, 2)
            YsRec.Yakgu = "1"
            YsRec.Sutakgu = Trim(rows("필드8") & "")
            ' Numeric values are padded to two digits: "3" becomes "03". Val rounds fractions, so
            ' "3.7" becomes "04".
            If IsNumeric(YsRec.Sutakgu) Then
                YsRec.Sutakgu = Format(Val(YsRec.Sutakgu), "00")
            End If
            YsRec.Yoyangno = Trim(rows("필드46") & "")
            YsRec.Bunryu = ""
            YsRec.Danwi = ""
            YsRec.DCode = ""
            YsRec.Haesu = 1
            YsRec.Ilto = 1
            YsRec.Chongto = 1
            YsRec.buCode = ""
            YsRec.skCode = ""
            YsRec.Jungji = ""
            YsRec.Yewe = ""
            YsRec.gmCode = ""
            YsRec.Amp = ""
            YsRec.DayCheck = ""
            YsRec.HaesuCheck = ""
            YsRec.Yongbup = ""
            YsRec.Jobang = ""
            YsRec.Chamgo = ""
            YsRec.Sungbun = ""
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
            YsRec.Etc15 = ""
            YsRec.AcctDept = ""
            YsRec.AcctMyung = ""
            YsRec.ProductCode = ""
            YsRec.Special = ""
            YsRec.Day = ""
            YsRec.UserName = ""
            Dim XrayCheck As String
            XrayCheck = ""
            Nai = ""
            ' Yakgu was just set to "1", so only the length of sDay decides this. For "AB123000",
            ' sDay becomes "AB123". For "AB123006", it also becomes "AB123" and XrayCheck is set.
            ' For "AB123310", sDay is kept and Nai is set.
            If Trim(YsRec.Yakgu) = "1" And Len(sDay) = 8 Then
                If Mid(sDay, 6, 3) = "000" Then
                    sDay = Strings.Left(sDay, 5)
                ElseIf Mid(sDay, 6, 3) = "006" Then
                    sDay = Strings.Left(sDay, 5) : XrayCheck = "Y"
                    '투시 가운데 자리가 3이고 영상이 아닌 경우 초음파 
                ElseIf Mid(sDay, 6, 1) = "3" Then
                    Nai = "Y"
                End If
            End If
            ' Val gives 0 for non-numeric text, so dpAdd runs only for a positive Sutakgu. It runs
            ' before Sutakgu is cleared below.
            If Val(YsRec.Sutakgu) > 0 Then dpAdd("01", YsRec.Sutakgu, YsRec.Yoyangno, "")
            Call hmCodeSeek(Code, hmCode, Bun, tmpGubun, YsRec.buCode)
            ' Rebuilds the stored code from the two parts after hmCodeSeek has been called with
            ' them.
            YsRec.hmCode = Code & hmCode
            ' Only group "09" rows with a positive Sutakgu keep Sutakgu and Yoyangno and get Ilto
            ' 1.1 and Bun "1". All other rows have both fields blanked.
            If Trim(Code) = "09" And Val(YsRec.Sutakgu) > 0 Then
                YsRec.Ilto = 1.1
                Bun = "1"
            Else
                YsRec.Sutakgu = ""
                YsRec.Yoyangno = ""
            End If
            YsRec.Etc4 = "0"
            '2015년 수술코드 변환시삽입
            If Trim(YsRec.Yakgu) = "1" And Trim(Yak1) <> "0" Then
                jkQuery = " SELECT jk_code FROM jk "
                jkQuery = jkQuery & " WHERE jk_code = jk_ycode "
                ' Single quotes in sDay are doubled so that the value stays inside the SQL string
                ' literal.
                jkQuery = jkQuery & " AND jk_ycode = '" & Replace(sDay, "'", "''") & "'"
                ' When a match is found, the row only goes through sugaAdd and skips the ys, jk
                ' and yj inserts. The progress bar is still updated.
                If My_SELECT(myCon, jkQuery, WSREC.DBDir).Rows.Count > 0 Then
                    sugaAdd(YsRec.Code, sDay, "", "", GubunB, sYcode, YsRec.Ilto, YsRec.Haesu, YsRec.Chongto)
                    GoTo NextLoop
                End If
            End If
            ' Yakgu is always "1" at this point, so Etc4 is stored as "1".
            If Trim(YsRec.Yakgu) = "1" Then YsRec.Etc4 = "1"
            Call ysTableInsert(YsRec)

            motherForm.lblInfoSub.Text = "수가변환 => 코드:" & YsRec.Code & " 명칭:" & sHangmog
            For i As Integer = 1 To 3
                ' The first price set always gets a date, so at least one jk row is written. Sets
                ' 2 and 3 are written only when their own date is present.
                If i = 1 And dangaRec(i).Ymd = "" Then
                    dangaRec(i).Ymd = "20000101"
                End If
                If Trim(dangaRec(i).Ymd) <> "" Then
                    JkRec.Initialize()
                    '※ jk_id1
                    JkRec.Code = YsRec.Code
                    '※ jk_id2
                    JkRec.Ymd = dangaRec(i).Ymd
                    JkRec.yCode = sDay
                    JkRec.KorMyung = sHangmog
                    JkRec.EngMyung = JkRec.EngMyung
                    ' All three category fields take GubunB and all three Gasan fields take Bun,
                    ' so one row's settings apply to every payer column.
                    JkRec.boGu = GubunB
                    JkRec.BoGasan = Bun
                    JkRec.jbGu = GubunB
                    JkRec.JbGasan = Bun
                    JkRec.sjGu = GubunB
                    JkRec.SjGasan = Bun
                    JkRec.BoDanga = dangaRec(i).boDanga
                    JkRec.jbDanga = dangaRec(i).jbDanga
                    ' A zero jbDanga or ilDanga falls back to a positive boDanga. For example, bo
                    ' 1500, jb 0 and il 1200 give jb 1500 and il 1200.
                    If dangaRec(i).boDanga > 0 And dangaRec(i).jbDanga = 0 Then JkRec.jbDanga = JkRec.BoDanga
                    JkRec.ilDanga = dangaRec(i).ilDanga
                    If dangaRec(i).boDanga > 0 And dangaRec(i).ilDanga = 0 Then JkRec.ilDanga = JkRec.BoDanga
                    JkRec.Tejang = 0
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
                    ' These flags come from the sDay checks above. The truncated sDay is also what
                    ' was stored in yCode.
                    JkRec.NaiCheck = Nai
                    JkRec.NoinCheck = ""
                    JkRec.Xraycheck = XrayCheck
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
                    Call jkTableInsert(JkRec)
                    '       최근수가만  jk_yode에 수가명칭 없음
                    If i = 1 Then Call yjTableInsert(YsRec, JkRec)
                End If
            Next i
NextLoop:
            With motherForm.barSub
                ' CLng rounds the percentage. With nRow 3, row 1 shows 33 and row 2 shows 67.
                .Value = CLng((RecordCount / nRow) * 100)
                .Text = .Value & " %"
            End With
        Next
        TestDt = Nothing
    End Sub
    ''' <summary>
    ''' Returns "01" for "4" and "05" for "5" after trimming. Any other input, blank included, gives
    ''' "99".
    ''' </summary>
    Private Function mcHmCodeSeek(ByVal uhmCode As String) As String
        Select Case Trim(uhmCode)
            Case "4"
                mcHmCodeSeek = "01"
            Case "5"
                mcHmCodeSeek = "05"
            Case Else
                mcHmCodeSeek = "99"
        End Select
    End Function
End Class
