' Converts rows of the SQL Server table 병원전용코드 into ys, jk and yj records written through myCon,
' and reports progress on motherForm's sub progress bar and label. yakSugaConv walks the selected
' rows and builds one ysRec and one jkRec per row, reusing both objects and calling Initialize on
' each pass. A row can be skipped, handed to sugaAdd, or inserted into all three tables in the
' order ys, jk, yj. dpAdd adds a dp record only when dpExist reports no record with the same Gubun
' and Code.
Imports pelnodexModCommon.modCommon
Imports pelnodexModCommon.modCommon.WS
Imports pelnodexModCommon.modCommon.WSREC
Imports pelnodexModComRecord.modComRecord
Imports pelnodexCalculateStructure.modCalculateStructure
Imports milaVia.modOtherStructure
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.SqlClient

Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class frmOtherType5
    Inherits OfficeForm

    ''' <summary>
    ''' msCon is used only for the source query; every existence check and insert goes through myCon
    ''' and WSREC.DBDir.
    ''' </summary>
    Private Sub yakSugaConv(ByVal msCon As SqlConnection)

        Dim dt As DataTable

        Dim Selstmt As String
        Dim sqlDb As String

        Dim kCount As Integer
        Dim ki As Integer

        Dim ysRec As YsRecord : ysRec = New YsRecord
        Dim jkRec As JkRecord : jkRec = New JkRecord

        Dim JkCode As String
        Dim boGu As String = ""
        Dim Yakgu As String = ""
        Dim sugaCode As String = ""
        Dim AsoYakgu As String = ""

        Dim hmCode As String = ""
        Dim Saguchk As String = ""

        ' Resets the progress display before the run; it stays unchanged if the query returns no
        ' rows.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' Called for ys, jk and yj before any row is read, so every later insert targets these
        ' three tables.
        Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True)

        ' Picks J rows whose 코드구분 sorts above '2', J rows below '2' with 급여구분 '2', and S rows with
        ' 수탁검사구분 '1'. These are text comparisons. Sorting by 적용일 descending puts the newest row of
        ' each code first.
        Selstmt = " SELECT * From 병원전용코드 "
        Selstmt = Selstmt & " WHERE ( (LEFT(병원전용분류, 1) = 'J' AND  코드구분 > '2') "
        Selstmt = Selstmt & " OR ( LEFT(병원전용분류, 1) = 'J' AND  코드구분 < '2' AND 급여구분 ='2') "
        Selstmt = Selstmt & " OR ( LEFT(병원전용분류, 1) = 'S' AND 수탁검사구분 = '1' ) ) "
        Selstmt = Selstmt & " ORDER BY 병원전용코드 ASC, 적용일 DESC "
        dt = MSSQL_SELECT(msCon, Selstmt, "")
        ' An empty result ends the method without the completion message.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If

        kCount = dt.Rows.Count : ki = 0
        For Each dtRow As DataRow In dt.Rows
            System.Windows.Forms.Application.DoEvents()  '화면지연(DoEvents)
            ki = ki + 1
            JkCode = Trim(dtRow("병원전용코드") & "")
            sugaCode = Trim(dtRow("연합회코드") & "")
            ' Yakgu is a local flag, '1' for J and '2' for anything else, and is kept apart from
            ' ysRec.Yakgu. It feeds sugaAdd and the three jk Gasan fields.
            Yakgu = Microsoft.VisualBasic.Left(Trim(dtRow("병원전용분류") & ""), 1)
            If UCase(Yakgu) = "J" Then
                Yakgu = "1"
            Else
                Yakgu = "2"
            End If
            ' The classification is split into its second character and the remainder from the
            ' third. For "Jx0903", AsoYakgu is "x" and hmCode is "0903".
            AsoYakgu = Mid(Trim(dtRow("병원전용분류") & ""), 2, 1)
            hmCode = Mid(Trim(dtRow("병원전용분류") & ""), 3)
            Saguchk = Trim(dtRow("급여구분") & "")

            ysRec.Initialize()

            ysRec.Code = welvavikYscodeSeek(JkCode, 0)
            ysRec.Yakgu = Trim(dtRow("코드구분") & "")

            ' A blank 코드구분 is stored as "8" before it is passed to the hmCode lookup.
            If Trim(ysRec.Yakgu) = "" Then ysRec.Yakgu = "8"

            ysRec.hmCode = welvavikHmCodeSeek(AsoYakgu, hmCode, ysRec.Yakgu)
            ' Without a mapped hmCode the row is skipped and nothing is written. The progress bar
            ' is not updated, but ki still counts the row.
            If Trim(ysRec.hmCode) = "" Then GoTo NextJk

            ysRec.Sutakgu = Trim(dtRow("수탁검사구분") & "")
            ' This is a string comparison, so blank or "0" clears the value, and anything else
            ' becomes two digits, as "1" becomes "01".
            If Trim(ysRec.Sutakgu) < "1" Then ysRec.Sutakgu = "" Else ysRec.Sutakgu = Format(Val(ysRec.Sutakgu), "00")
            ysRec.Yoyangno = ""

            ysRec.Bunryu = ""
            ysRec.Danwi = Trim(dtRow("적용단위") & "")

            ysRec.DCode = ""
            ' Only hmCode "0310" gets 3 for Ilto and Haesu; every other code gets 1.
            If Trim(ysRec.hmCode) = "0310" Then
                ysRec.Ilto = 3  '일수계산
                ysRec.Haesu = 3
                ysRec.Day = 1
            Else
                ysRec.Ilto = 1
                ysRec.Haesu = 1
                ysRec.Day = 1
            End If
            ' A 09 code with an 01 or higher Sutakgu gets Ilto 1.1 and forces the local Yakgu to
            ' "1" even for S rows.
            If Microsoft.VisualBasic.Left(ysRec.hmCode, 2) = "09" And Trim(ysRec.Sutakgu) >= "01" Then
                ysRec.Ilto = 1.1
                Yakgu = "1"
            End If

            ' The first two hmCode digits choose buCode. Other prefixes keep whatever Initialize
            ' set.
            Select Case Microsoft.VisualBasic.Left(ysRec.hmCode, 2)
                Case "03" : ysRec.buCode = "01" '-- 내과
                Case "04" : ysRec.buCode = "02" '-- 외과
                Case "06" : ysRec.buCode = "04" '-- 안과
                Case "09" : ysRec.buCode = "03" '-- 치과
                Case "10", "11", "12"
                    ysRec.buCode = "05" '-- 산부인과
            End Select

            ysRec.skCode = ""

            ysRec.Yewe = Trim(dtRow("예외약품코드") & "")
            If Trim(ysRec.Yewe) < "1" Then ysRec.Yewe = ""

            ysRec.gmCode = ""
            ysRec.Amp = ""

            ysRec.DayCheck = 0
            ysRec.HaesuCheck = 0

            ysRec.Yongbup = ""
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
            ysRec.Etc3 = "000"

            ysRec.Jinchal = ""
            ysRec.MaxIlto = 0
            ysRec.Etc4 = ""
            ysRec.Etc5 = ""
            ysRec.Etc6 = ""

            ' A "yyyy-MM-dd..." value is cut to 10 characters and loses its dashes, giving
            ' yyyyMMdd.
            ysRec.Jungji = Replace(Microsoft.VisualBasic.Left(Trim(dtRow("중단일자") & ""), 10), "-", "")

            ' boGu starts as "0". 급여구분 "2" gives "3", and every other value leaves "0".
            boGu = 0
            Select Case Trim(Saguchk)
                Case "1" : boGu = "0"
                Case "2" : boGu = "3"
            End Select

            '--------------------------------------------------------------------------------약가
            '--------------------------------------------------------------------------------약가
            If (Trim(Microsoft.VisualBasic.Left(ysRec.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(ysRec.hmCode, 2)) = "04") And Trim(ysRec.Yakgu) = "3" Then
                yakgaSeekFromYs(sugaCode, ysRec.Bunryu, ysRec.Sungbun, ysRec.gmCode)
            End If
            motherForm.lblInfoSub.Text = "약수가 변환 => 약수가코드:" & ysRec.Code & " 약수가명칭:" & GetStr(Trim(dtRow("병원전용명칭") & ""), 0)
            ' Etc4 stays "0" unless the record is a Yakgu "1" code that does not already exist in
            ' jk.
            ysRec.Etc4 = "0"

            ' A Yakgu "1" code that already sits in jk as its own jk_ycode goes through sugaAdd
            ' instead. No ys, jk or yj rows are written for it.
            If Trim(ysRec.Yakgu) = "1" Then
                '-- 약품코드 체크
                sqlDb = " SELECT jk_code FROM jk "
                sqlDb = sqlDb & " WHERE jk_code = jk_ycode "
                ' sugaCode is escaped before it is placed inside the quoted literal.
                sqlDb = sqlDb & " AND jk_ycode = '" & MySqlHelper.EscapeString(sugaCode) & "' "
                If My_SELECT(myCon, sqlDb, WSREC.DBDir).Rows.Count > 0 Then
                    Call sugaAdd(ysRec.Code, sugaCode, ysRec.Sutakgu, ysRec.Yoyangno, boGu, Yakgu, ysRec.Ilto, ysRec.Haesu, ysRec.Chongto)
                    GoTo NextJk
                End If
                ysRec.Etc4 = "1"
            End If

            Call ysTableInsert(ysRec)

            jkRec.Initialize()
            jkRec.Code = Trim(ysRec.Code)
            jkRec.Ymd = Replace(Microsoft.VisualBasic.Left(Trim(dtRow("적용일") & ""), 10), "-", "")
            jkRec.yCode = sugaCode
            jkRec.KorMyung = GetStr(Trim(dtRow("병원전용명칭") & ""), 0)
            ' The Korean name is also stored as the English name.
            jkRec.EngMyung = Trim(jkRec.KorMyung)
            jkRec.boGu = boGu
            jkRec.jbGu = boGu
            jkRec.sjGu = boGu
            jkRec.BoGasan = Yakgu
            jkRec.JbGasan = Yakgu
            jkRec.SjGasan = Yakgu
            jkRec.GhCheck = ""
            jkRec.Smcheck = ""
            jkRec.NaiCheck = ""
            jkRec.Xraycheck = ""
            jkRec.MaCheck = ""
            jkRec.yCodeCheck = ""
            ' The insurance price is copied directly from the row and reused as jbDanga.
            jkRec.BoDanga = dtRow("보험단가")
            jkRec.BoKDanga = 0
            jkRec.Bosdanga = 0
            jkRec.jbDanga = jkRec.BoDanga
            jkRec.Jbkdanga = 0
            jkRec.Jbsdanga = 0
            jkRec.ilDanga = dtRow("일반단가")
            jkRec.NoinCheck = ""
            jkRec.Extend = ""
            jkRec.Daeche = ""
            jkRec.UserName = ""
            jkRec.AddPct = "0"
            jkRec.MinusPct = "0"
            jkRec.Etc1 = ""
            jkRec.Etc2 = ""
            jkRec.Etc3 = ""
            jkRec.Dur = ""
            jkRec.Age = ""
            jkRec.AgeDanwi = ""
            jkRec.Tejang = 0
            ' A general price of 0 falls back to the insurance price.
            If Val(jkRec.ilDanga) = 0 Then jkRec.ilDanga = jkRec.BoDanga
            '------------------------------------------------------------------------------------- 약가

            '--------------------------------------------------------------------------------------약가

            If (Trim(Microsoft.VisualBasic.Left(ysRec.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(ysRec.hmCode, 2)) = "04") And Trim(ysRec.Yakgu) = "3" Then
                ' Runs under the same 03/04 and Yakgu "3" condition as the ys lookup, this time
                ' with the jk code and date.
                yakgaSeekFromJk(jkRec.yCode, jkRec.Ymd, jkRec.Tejang, "", "", "", jkRec.BoKDanga)
            End If

            Call jkTableInsert(jkRec)

            ' yj is written after jk and takes both records, so it reflects the final field
            ' values.
            Call yjTableInsert(ysRec, jkRec)

            With motherForm.barSub
                ' The progress bar is rounded by CLng: ki 3 of kCount 8 gives 37.5, which becomes
                ' 38.
                .Value = CLng(ki / kCount * 100) : .Text = .Value & " %"
            End With

' Target for skipped rows, so the loop continues with the next DataRow.
NextJk:
        Next

        dt = Nothing

        ' Shown after the loop whatever number of rows were skipped.
        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "가 나 다 정 보 (주)")

    End Sub
    '-------------------------------------------------------------------------------


    Private Sub dpAdd(ByVal dpGubun As String, ByVal dpCode As String, ByVal Yoyangkiho As String, Optional ByVal dpMyung As String = "")

        ' Chamgo is always "00", and dpMyung defaults to an empty name.
        Dim dpRec As dpRecord : dpRec = New dpRecord

        dpRec.Initialize()
        dpRec.Gubun = dpGubun
        dpRec.Code = dpCode
        dpRec.Yoyangkiho = Yoyangkiho
        dpRec.Myung = dpMyung
        dpRec.Chamgo = "00"

        ' Inserts only when dpExist finds no record with this Gubun and Code, so a repeated call
        ' with the same pair writes nothing.
        If dpExist(dpRec.Gubun, dpRec.Code) = False Then Call dpTableInsert(dpRec)

    End Sub

End Class
