' Converts drug and fee items from a SQL Server source (wmomm joined to wmomn, with dated prices
' in wdanb) into this program's ys, jk and yj tables, and reports progress on a parent form. For
' each qualifying source row, yakSugaConv builds a YsRecord and derives its item, section and
' surcharge codes. It then either passes a code already present in jk to sugaAdd, or writes a ys
' row, one jk row per dated price, and finally a yj row built from both records. The ys, jk and yj
' tables are ensured on myCon before any lookup or insert runs. dpAdd writes a dp record only when
' dpExist reports none with the same Gubun and Code.
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography
Imports GrapeCity.Spreadsheet
Imports System.Runtime.InteropServices
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports milaVia.modOtherStructure
Imports milaVia.modOtherConversion
Imports pelnodexCalculateStructure.modCalStructure
Imports pelnodexCalculateStructure.modCalConversion
Imports pelnodexVarSetup.modVarSetupData

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm
    ''' <summary>
    ''' Used late-bound, so the assigned form must expose barSub, lblInfoMain and lblInfoSub at run
    ''' time, or the first access fails with a run-time error.
    ''' </summary>
    Public motherForm As Object
    ''' <summary>
    ''' Returns silently with no message when the source query yields no rows, and shows the
    ''' completion box only after every row is processed. Rows arrive ordered by momm_key and then
    ''' momm_e_date, so several rows for one key are converted in date order.
    ''' </summary>
    Private Sub yakSugaConv(msCon As SqlConnection)

        Dim JT0, JT1 As DataTable

        Dim JSql, SQL1 As String

        Dim Rs, Rn As Integer

        ' One record is reused for every source row and is cleared by Initialize at the start of
        ' each iteration.
        Dim YS As YsRecord = New YsRecord

        ' Reused across rows and cleared before the price loop and again before each price row.
        Dim Jk As JkRecord = New JkRecord

        Dim dbCode As String

        Dim KOutCode As String = "" '보험계약명

        Dim ogGasan As String = ""

        Dim sjIScode As String = ""

        Dim yakCode, SugaYmd As String

        Dim yakgaDanga, boDanga, totDanga As Double

        Dim jbkdanga, JbSdanga As Double

        ' Clears progress and status text from any earlier run before work starts.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""


        ' The target tables must exist before the jk lookup and the ys, jk and yj inserts below.
        Call TableExist(myCon, "", WSREC.DBDir, "ys", True) 'ys테이블이 없으면 생성하라.
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True) 'jk테이블이 없으면 생성하라.
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True) 'yj테이블이 없으면 생성하라.
        ' Keeps items whose momn_code_gubun1 is not '1'. Items with gubun1 '1' are kept only if
        ' momn_bigub is 1, or the key is at most five characters, or momm_hang is '9' with a
        ' momm_suor_key above '0'.
        JSql = " SELECT * From wmomm, wmomn "
        JSql += " WHERE momm_momn = momn_key "
        JSql += " AND ( momn_code_gubun1 <> '1' "                '장기요양제도-움직임이아닌품목
        JSql += " OR ( momn_code_gubun1 = '1' AND momn_bigub = 1 ) "
        JSql += " OR ( momn_code_gubun1 = '1' AND LEN(momn_key) <= 5 ) "
        JSql += " OR ( momn_code_gubun1 = '1' AND  momm_hang = '9' AND momm_suor_key > '0' )) "
        JSql += " AND momm_hy_gubun IN ( '0', '1' ) "         '품목관리 약가유형 [0]없음 [1]약가 [2]목록 [3]치료재료 [4]행위점수 [5]약가(코드아님)
        JSql += " ORDER BY momm_key, momm_e_date "

        JT0 = MSSQL_SELECT(msCon, JSql, "")

        If JT0.Rows.Count < 1 Then
            JT0 = Nothing
            Exit Sub
        Else
            ' Rs is the total row count and Rn counts processed rows, and together they drive the
            ' percentage shown in barSub.
            Rs = JT0.Rows.Count
            Rn = 0
        End If

        For Each Row0 As DataRow In JT0.Rows
            ' Lets the form repaint and handle input during a long conversion.
            Application.DoEvents()

            Rn = Rn + 1

            dbCode = Trim(Row0.Item("momm_key") & "")
            yakCode = Trim(Row0.Item("momm_momn") & "")
            KOutCode = Trim(Row0.Item("momm_connect") & "")
            sjIScode = Trim(Row0.Item("momm_i_ii_gubun") & "")

            With YS
                .Initialize()

                .Code = brainYscodeSeek(dbCode)                 '코드

                .Yakgu = Trim(Row0.Item("momn_code_gubun1") & "")

                .hmCode = brainHmcodeSeek(Trim(Row0.Item("momm_hang") & ""), Trim(Row0.Item("momm_mok") & ""), .Yakgu, Trim(Row0.Item("momn_susul") & ""), KOutCode)   '항목코드변환

                ' A row whose item code maps to blank is skipped entirely: nothing is inserted and
                ' the progress bar is not updated.
                If Trim(.hmCode) <> "" Then

                    .Sutakgu = Trim(Row0.Item("momm_suor_key") & "")                '수탁검사

                    ' This is a string comparison, so "" and "0" become blank. "3" is formatted to
                    ' "03", and "12" stays "12".
                    If Trim(.Sutakgu) < "1" Then
                        .Sutakgu = ""
                    Else
                        .Sutakgu = Format(Val(.Sutakgu), "00")
                    End If

                    .Yoyangno = ""
                    .Bunryu = Trim(Row0.Item("momn_bun") & "")                '분류
                    .Danwi = Trim(Row0.Item("momn_unit") & "")                '단위

                    .DCode = ""

                    ' Item 0310 defaults to 3 per dose and 3 times a day, and every other item
                    ' defaults to 1 and 1.
                    If Trim(.hmCode) = "0310" Then
                        .Ilto = 3
                        .Haesu = 3
                        .Day = 1
                    Else
                        .Ilto = 1
                        .Haesu = 1
                        .Day = 1
                    End If

                    ' A section-09 item with a contracted test code gets the contracted
                    ' institution number, a dose of 1.1, and forces sjIScode to "1" for its jk
                    ' rows.
                    If Microsoft.VisualBasic.Left(.hmCode, 2) = "09" And Trim(.Sutakgu) >= "01" Then     'svc제공유형
                        .Yoyangno = dpYoyangkihoSeek("01", .Sutakgu)                   '수탁기관(장기요양기관기호)
                        .Ilto = 1.1
                        sjIScode = "1"

                    End If

                    ' Section-04 codes are remapped by KOutCode before buCode is chosen, so a
                    ' remapped code still yields buCode "02". KK090 keeps the code and records
                    ' itself in DCode, and other KOutCode values change nothing.
                    If Microsoft.VisualBasic.Left(.hmCode, 2) = "04" Then     'svc제공유형
                        Select Case UCase(KOutCode)
                            Case "KK010" : .hmCode = "0410"
                            Case "KK020" : .hmCode = "0420"
                            Case "KK051" : .hmCode = "0430"
                            Case "KK052" : .hmCode = "0431"
                            Case "KK053" : .hmCode = "0432"
                            Case "KK054" : .hmCode = "0441"
                            Case "KK090" : .DCode = Trim(KOutCode)
                        End Select
                    End If

                    ' Prefixes not listed here leave buCode as Initialize set it.
                    Select Case Microsoft.VisualBasic.Left(.hmCode, 2)

                        Case "03" : .buCode = "01"     '장기요양보험청구서(재가)
                        Case "04" : .buCode = "02"     '명세서
                        Case "06" : .buCode = "04"     '처방전
                        Case "09" : .buCode = "03"     '기타수가(약제비)
                        Case "10", "11", "12" : .buCode = "05"     '간병인청구서
                    End Select

                    '0.한방첩약 1. 외래환자 2. 입원환자 3.외래수술 4.입원수술
                    '5.낮병동 6.외래소아수술 7.입원소아수술 8.3세이상미취학소아/65세이상76세미만
                    '9.6세미만 미취학소아/76세이상 10.6세미만장애인

                    .skCode = Trim(Row0.Item("momm_dism") & "")    '환자구분
                    .Yewe = Trim(Row0.Item("momn_exce") & "")      '01.일반식/14.금식
                    ' Like Sutakgu, a value below "1" as a string, such as "0", is blanked.
                    If Trim(.Yewe) < "1" Then .Yewe = ""
                    .gmCode = ""                               '검사기사구분금액
                    .Amp = ""
                    .DayCheck = 0
                    .HaesuCheck = 0                            '수가건별,코드별체크
                    .Yongbup = Trim(Row0.Item("momm_usag") & "")


                    .Jobang = "" '조방
                    .Chamgo = ""
                    .Sungbun = ""

                    .UserName = ""
                    .Minwg = 0 '투여최소연령
                    .Maxwg = 0
                    .Addwg = 0
                    .MinIlto = 0
                    .AddIlto = 0

                    .WeChk = ""

                    .Etc1 = ""
                    .Etc2 = ""
                    .Etc3 = "000"
                    .Jinchal = ""
                    .MaxIlto = 0

                    .Etc4 = ""         '약가유형(기타4)
                    .Etc5 = ""
                    .Etc6 = ""
                    .Jungji = Trim(Row0.Item("momn_e_date") & "")    '삭제구분

                    '삭제구분(jungji)..........................................................................

                    ogGasan = 0

                    ' ogGasan starts as "0". A bigub of "1" gives "3", and a bigub of "2" gives
                    ' "3" only for a code such as "0291" and "4" otherwise. Any other bigub keeps
                    ' "0".
                    Select Case Trim(Row0.Item("momn_bigub") & "")
                        Case "1"
                            ogGasan = "3"
                        Case "2"
                            If Microsoft.VisualBasic.Left(.hmCode, 2) = "02" And Mid(.hmCode, 3, 2) = "91" Then
                                ogGasan = "3"
                            Else
                                ogGasan = "4"
                            End If
                    End Select

                    If (Trim(Microsoft.VisualBasic.Left(.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(.hmCode, 2)) = "04") And Trim(.Yakgu) = "3" Then      '약가를 보완관리에서 찾아서 처방전 DB 수가/규격 수정 2021-02-08
                        Call yakgaSeekFromYs(yakCode, .Bunryu, .Sungbun, .gmCode)
                    End If

                    motherForm.lblInfoSub.Text = "약수가 변환 => 약수가코드:" & .Code & " 약수가명칭:" & Trim(Row0.Item("momn_h_name") & "")

                    ' Only the Yakgu "1" branch below can change this to "1", which later selects
                    ' danb_danga as the price.
                    .Etc4 = "0"                             '약가유형( 보완관리의 코드)
                    
                    If Trim(.Yakgu) = "1" Then

                        SQL1 = " SELECT jk_code FROM jk "
                        SQL1 += " WHERE jk_code = jk_ycode "
                        ' Matches jk rows whose code equals their own source code. Backslashes and
                        ' quotes are doubled so the code forms a valid literal.
                        SQL1 += " AND jk_ycode = '" & yakCode.Replace("\", "\\").Replace("'", "''") & "'"


                        JT1 = My_SELECT(myCon, SQL1, WSREC.DBDir)


                        If JT1.Rows.Count > 0 Then
                            JT1 = Nothing
                            ' Continue For skips the ys insert, the price rows, the yj insert and
                            ' the progress update for this item.
                            Call sugaAdd(.Code, yakCode, .Sutakgu, .Yoyangno, ogGasan, sjIScode, .Ilto, .Haesu, .Day)
                            Continue For
                        Else
                            JT1 = Nothing
                            .Etc4 = "1"

                        End If
                    End If
                    ' The ys row is written once per item, before its price rows.
                    Call ysTableInsert(YS)

                    

                    SQL1 = " SELECT * FROM wdanb "
                    SQL1 += " WHERE danb_momn = '" & yakCode.Replace("'", "''") & "' "
                    SQL1 += " ORDER BY danb_date ASC"

                    ' Prices are read oldest first, so jk rows are inserted in date order.
                    JT1 = MSSQL_SELECT(msCon, SQL1, "")

                    Jk.Initialize()

                    If JT1.Rows.Count > 0 Then

                        For Each Row1 As DataRow In JT1.Rows

                            '단가처리...........................................................................
                            SugaYmd = Trim(Row1.Item("danb_date") & "")
                            yakgaDanga = Row1.Item("danb_danga")
                            boDanga = Row1.Item("danb_point")

                            ' Only Yakgu "1" can reach here with Etc4 "1", so in effect Yakgu "2"
                            ' uses danb_point and every other Yakgu uses danb_danga.
                            If Trim(YS.Yakgu) = "1" Or Trim(YS.Yakgu) = "2" Then
                                If Trim(YS.Etc4) = "1" Then
                                    totDanga = yakgaDanga
                                Else
                                    totDanga = boDanga
                                End If
                            Else
                                totDanga = yakgaDanga
                            End If

                            ' Both lookups receive the chosen base price and Etc4, so they see the
                            ' same price type as BoDanga.
                            jbkdanga = jaboDangaSeek(msCon, yakCode, SugaYmd, YS.Yakgu, totDanga, YS.Etc4)
                            JbSdanga = ilbanDangaSeek(msCon, yakCode, SugaYmd, YS.Yakgu, totDanga, YS.Etc4)

                            With Jk
                                .Initialize()

                                ' Each jk row carries the converted ys code together with the
                                ' price date.
                                .Code = Trim(YS.Code)

                                .Ymd = SugaYmd
                                .yCode = yakCode

                                .KorMyung = GetStr(Trim(Row0.Item("momn_h_name") & ""), 0)
                                .EngMyung = Trim(.KorMyung)

                                ' The same surcharge class and the same sjIScode fill the three
                                ' insurance columns.
                                .boGu = ogGasan
                                .jbGu = ogGasan
                                .sjGu = ogGasan

                                .BoGasan = sjIScode
                                .JbGasan = sjIScode
                                .SjGasan = sjIScode

                                .GhCheck = ""
                                .Smcheck = ""
                                .NaiCheck = ""
                                .Xraycheck = ""
                                .MaCheck = ""
                                .yCodeCheck = ""
                                ' BoKDanga stays 0 unless the lookup below supplies a value.
                                .BoDanga = totDanga
                                .BoKDanga = 0

                                .Bosdanga = 0
                                .jbDanga = jbkdanga

                                .Jbkdanga = 0
                                .Jbsdanga = 0

                                .ilDanga = JbSdanga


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

                                If (Trim(Microsoft.VisualBasic.Left(YS.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(YS.hmCode, 2)) = "04") And Trim(YS.Yakgu) = "3" Then      '약가를 보완관리에서 찾아서 처방전 DB 수가/규격 수정 2021-02-08
                                    ' Only section 03 or 04 items with Yakgu "3" consult
                                    ' yakgaSeekFromJk, passing Tejang and BoKDanga, which start at
                                    ' 0.
                                    Call yakgaSeekFromJk(.yCode, .Ymd, .Tejang, "", "", "", .BoKDanga)
                                End If

                                ' One jk row is written for each wdanb row of the item.
                                Call jkTableInsert(Jk)

                            End With


                        Next

                    End If

                    JT1 = Nothing

                    ' Jk holds the values of the last price row processed, or initial values when
                    ' the item has no price rows.
                    Call yjTableInsert(YS, Jk)

                    With motherForm.barSub
                        ' Rn counts skipped rows too, so the bar can jump. For example, Rn 3 of Rs
                        ' 8 gives 37.5, which CLng rounds to 38.
                        .Value = CLng((Rn / Rs) * 100)
                        .Text = .Value & " %"
                    End With

                End If

            End With

        Next

        JT0 = Nothing
        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "가 나 다 정 보 (주)")

    End Sub
    ''' <summary>
    ''' Adds a dp record built from the given values, unless one with the same Gubun and Code
    ''' already exists.
    ''' </summary>
    Private Sub dpAdd(dpGubun As String, dpCode As String, Yoyangkiho As String, Optional dpMyung As String = "")

        Dim DP As dpRecord = New dpRecord

        With DP
            .Initialize()
            .Gubun = dpGubun
            .Code = dpCode
            .Yoyangkiho = Yoyangkiho
            .Myung = dpMyung

            ' Every record added here gets Chamgo "00".
            .Chamgo = "00"

            ' An existing Gubun and Code pair leaves the table unchanged, so repeated calls do not
            ' create duplicates.
            If dpExist(.Gubun, .Code) = False Then
                Call dpTableInsert(DP)
            End If
        End With
    End Sub

End Class
