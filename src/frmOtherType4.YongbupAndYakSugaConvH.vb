' Converts rows read through msCon into target records. yongbupConv turns wusag usage rows into br
' records whose code is a two-character prefix plus the usage key. yakSugaConvH turns joined
' wmomm/wmomn rows, with their wdanb price history, into hys, hjk and hyj records. Both loops call
' Application.DoEvents on each row, show progress on motherForm's sub-label and progress bar, and
' end with a message box. bsBaseAdd builds and inserts one bsBaseRecord from a station value.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math

Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord

Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm
#Disable Warning BC42105 ' 함수가 모든 코드 경로에서 값을 반환하지 않습니다.

#Region " 용법변환 "

    ''' <summary>
    ''' Reads every wusag row, ordered by inpatient/outpatient gubun then key. It maps the gubun to
    ''' a br prefix and inserts one br record per row, or two for outpatient rows.
    ''' </summary>
    Private Sub yongbupConv(ByVal msCon As SqlClient.SqlConnection)

        Dim WK_dt As DataTable
        Dim WK_Sql As String
        Dim recCount As Long
        Dim recCount1 As Long
        Dim useCode As String
        Dim useMyung As String
        Dim useGubun As String
        Dim tuyakQty As String
        Dim brRec As brRecord
        Dim brCode As String : brCode = ""
        Dim brCode1 As String : brCode1 = ""
        Dim mCode As String : mCode = ""
        Dim i As Integer
        Dim WK_Gubun As String

        WK_Gubun = "br"
        TableExist(myCon, "", WSREC.DBDir, WK_Gubun, True)


        WK_Sql = " SELECT * From wusag "
        WK_Sql = WK_Sql & " ORDER BY usag_io_gubun ASC, usag_key ASC "

        WK_dt = MSSQL_SELECT(msCon, WK_Sql, "")
        ' With no source rows the method leaves before the DELETE, so existing br rows stay
        ' untouched.
        If WK_dt.Rows.Count < 1 Then
            WK_dt = Nothing
            MsgBox("용법자료가 없습니다.!!", vbOKOnly + vbInformation, "샘 플 상 사 (주)")
            Exit Sub
        End If

        ' Clears exactly the three prefixes the loop below writes, so a rerun starts with none of
        ' these codes left in br.
        WK_Sql = " DELETE FROM br "
        WK_Sql = WK_Sql & " WHERE LEFT(br_code, 2) = '04' "
        WK_Sql = WK_Sql & " OR LEFT(br_code, 2) = '13' "
        WK_Sql = WK_Sql & " OR LEFT(br_code, 2) = '14' "
        My_EXECUTE(myCon, WK_Sql, WSREC.DBDir)

        recCount = WK_dt.Rows.Count
        recCount1 = 0
        For Each ROW As DataRow In WK_dt.Rows
            Application.DoEvents()
            recCount1 = recCount1 + 1
            useCode = Trim(ROW("usag_key") & "")                '//용법코드
            useGubun = Trim(ROW("usag_io_gubun") & "")          '//입원통원코드
            tuyakQty = Trim(ROW("usag_connect") & "")           '//투여량
            mCode = ""

            ' Rows whose gubun is not 1, 2 or 3 are skipped. recCount1 has already been
            ' incremented, so the progress bar still advances past them.
            Select Case Trim(useGubun)
                Case "1"        '//외래
                    brCode = "13"
                Case "2"        '//입원
                    brCode = "04"
                Case "3"        '//원외
                    brCode = "14"
                    ' Only 원외 rows get an mCode, taken from usag_connect without regard to case.
                    ' For example, "kk052" becomes "KK052" and then "31". Any unlisted value,
                    ' including empty, gives "50"; gubun 1 and 2 keep mCode "".
                    Select Case UCase(tuyakQty)
                        Case "KK010"        '//내복
                            mCode = "10"
                        Case "KK020"        '//주사
                            mCode = "20"
                        Case "KK051"        '//도포
                            mCode = "30"
                        Case "KK052"        '//습포
                            mCode = "31"
                        Case "KK053"        '//관장
                            mCode = "32"
                        Case "KK054"        '//가습
                            mCode = "40"
                        Case Else
                            mCode = "50"
                    End Select
                Case Else
                    Continue For
            End Select

            ' For example, gubun "1" with usag_key "A1" gives "13A1".
            brCode1 = brCode & useCode

            brRec.Initialize()
            brRec.Code = brCode1
            brRec.Myung = GetStr(Trim(ROW("usag_name") & ""), 0)
            ' Toyak is fixed, so tuyakQty is used only to choose mCode.
            brRec.Toyak = "00000"
            brRec.mCode = mCode

            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & brCode1 & " 용법내용:" & brRec.Myung
            brTableInsert(brRec)

            ' Outpatient rows are written a second time under the 입원 prefix, so "13A1" also
            ' produces "04A1" with the same name and mCode.
            If Trim(brCode) = "13" Then
                brCode = "04"
                brRec.Code = brCode & useCode
                brTableInsert(brRec)
            End If

            With motherForm.barSub
                ' Integer percentage of rows processed. For example, 3 of 8 gives 37.5, which CLng
                ' rounds to 38. recCount cannot be zero here because of the empty check above.
                .Value = CLng(recCount1 / recCount * 100)
                .Text = .Value & " %"
            End With

        Next

        MsgBox("용법변환이 완료되었습니다.!!!", vbOKOnly + vbInformation, "샘 플 상 사 (주)")

    End Sub
#End Region
#Region "한방약수가 변환"
    ''' <summary>
    ''' For each selected medicine row, builds a hys record. When the row's Yakgu is "1" and hjk
    ''' already has a matching code, it calls sugaAddH instead. Otherwise it writes one hjk record
    ''' per wdanb price row and then one hyj record.
    ''' </summary>
    Private Sub yakSugaConvH(ByVal msCon As SqlConnection)

        Dim WK_dt As DataTable
        Dim WK_Sql As String
        Dim WK_dt1 As DataTable
        Dim WK_Sql1 As String
        Dim hsRec As hysRecord
        Dim hjRec As hjkRecord
        Dim bigB As String
        Dim Bigcode As String
        Dim yakgu As String
        Dim tHyCode As String
        Dim yMyung As String
        Dim yjRec As Double
        Dim jbRec As Double
        Dim ilRec As Double
        Dim jaboDanga As Double
        Dim myDanga As Double
        Dim ymd As String
        Dim retCode As String
        Dim recCount As Integer
        Dim recCount1 As Integer
        Dim bCode As String
        Dim WK_Gubun As String
        bigB = ""
        Bigcode = ""
        ' Resets the progress bar and both info labels before the long loop.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' TableExist is called for all three target tables. hjk is also queried inside the loop.
        WK_Gubun = "hys"
        TableExist(myCon, "", WSREC.DBDir, WK_Gubun, True)
        WK_Gubun = "hjk"
        TableExist(myCon, "", WSREC.DBDir, WK_Gubun, True)
        WK_Gubun = "hyj"
        TableExist(myCon, "", WSREC.DBDir, WK_Gubun, True)

        ' Joins each wmomm row to its wmomn master. Rows with momn_code_gubun1 "1" are kept only
        ' when one of the listed exceptions holds, and all rows must have momm_hy_gubun '0' or
        ' '2'.
        WK_Sql = " SELECT * From wmomm, wmomn "
        WK_Sql = WK_Sql & " WHERE momm_momn = momn_key "
        WK_Sql = WK_Sql & " AND ( momn_code_gubun1 <> '1' "
        WK_Sql = WK_Sql & " OR ( momn_code_gubun1 = '1' AND momm_key <> momm_momn ) "
        WK_Sql = WK_Sql & " OR ( momn_code_gubun1 = '1' AND momm_hang = 3 AND momm_mok = 2 ) "
        WK_Sql = WK_Sql & " OR ( momn_code_gubun1 = '1' AND momn_bigub = 1 ) "
        WK_Sql = WK_Sql & " OR ( momn_code_gubun1 = '1' AND LEN(momn_key) < 5 ) "
        WK_Sql = WK_Sql & " OR ( momn_code_gubun1 = '1' AND momm_hang = '9' AND momm_suor_key > '0' )) "
        WK_Sql = WK_Sql & " AND momm_hy_gubun IN ( '0', '2' ) "

        ' Sorting by key, then end date, keeps the rows of one code together, oldest end date
        ' first.
        WK_Sql = WK_Sql & " ORDER BY momm_key, momm_e_date "

        WK_dt = MSSQL_SELECT(msCon, WK_Sql, "")
        ' Unlike yongbupConv, an empty result exits without any message.
        If WK_dt.Rows.Count < 1 Then
            WK_dt = Nothing
            Exit Sub
        End If


        recCount = WK_dt.Rows.Count
        recCount1 = 0
        For Each ROW As DataRow In WK_dt.Rows
            Application.DoEvents()
            recCount1 = recCount1 + 1
            tHyCode = Trim(ROW("momm_key") & "")
            bCode = Trim(ROW("momm_momn") & "")
            bigB = Trim(ROW("momm_connect") & "")
            yakgu = Trim(ROW("momm_i_ii_gubun") & "")

            hsRec.Initialize()
            hsRec.Code = brainYscodeSeek(tHyCode)
            hsRec.Yakgu = Trim(ROW("momn_code_gubun1") & "")

            hsRec.hmCode = brainHmcodeSeekH(Trim(ROW("momm_hang") & ""), Trim(ROW("momm_mok") & ""), hsRec.Yakgu, Trim(ROW("momn_susul") & ""))
            ' Rows whose hmCode lookup returns empty get no inserts and no progress update.
            If Not (Trim(hsRec.hmCode) = "") Then

                hsRec.sutakGu = Trim(ROW("momm_suor_key") & "")
                ' This is a text comparison, so "", "0" and "00" are cleared. Other values are
                ' reformatted to two digits, for example "3" to "03".
                If Trim(hsRec.sutakGu) < "1" Then
                    hsRec.sutakGu = ""
                Else
                    hsRec.sutakGu = Format(Val(hsRec.sutakGu), "00")
                End If
                hsRec.Yoyangno = ""

                hsRec.Bunryu = Trim(ROW("momn_bun") & "")
                hsRec.Danwi = Trim(ROW("momn_unit") & "")
                hsRec.DCode = ""

                ' Only hmCode "0310" gets three doses and three times per day; every other code
                ' gets 1/1/1.
                If Trim(hsRec.hmCode) = "0310" Then
                    hsRec.Ilto = 3
                    hsRec.Haesu = 3
                    hsRec.Day = 1
                Else
                    hsRec.Ilto = 1
                    hsRec.Haesu = 1
                    hsRec.Day = 1
                End If
                ' buCode comes from the first two characters of hmCode. Codes outside 03, 05 and
                ' 06 keep the value set by Initialize.
                Select Case Strings.Left(hsRec.hmCode, 2)
                    Case "03"
                        hsRec.buCode = "01"
                    Case "05"
                        hsRec.buCode = "02"
                    Case "06"
                        hsRec.buCode = "03"
                    Case Else
                End Select
                hsRec.skCode = Trim(ROW("momm_dism") & "")
                hsRec.Yewe = Trim(ROW("momn_exce") & "")
                ' As with sutakGu, a text value below "1" is treated as no exception.
                If Trim(hsRec.Yewe) < "1" Then
                    hsRec.Yewe = ""
                End If

                hsRec.gmCode = ""
                hsRec.Amp = ""
                hsRec.DayCheck = 0
                hsRec.HaesuCheck = 0
                hsRec.Yongbup = Trim(ROW("momm_usag") & "")
                hsRec.Jobang = ""
                hsRec.Chamgo = ""
                hsRec.Sungbun = ""
                hsRec.Username = ""
                hsRec.Minwg = 0
                hsRec.Maxwg = 0
                hsRec.Addwg = 0
                hsRec.MinIlto = 0
                hsRec.AddIlto = 0
                hsRec.WeChk = ""
                hsRec.Etc1 = ""
                hsRec.Etc2 = ""
                hsRec.Etc3 = "000"
                hsRec.Jinchal = ""
                hsRec.MaxIlto = 0
                hsRec.Etc4 = ""
                hsRec.Etc5 = ""
                hsRec.Jungji = Trim(ROW("momn_e_date") & "")

                ' bigB is reset to 0 and then set to "3" or "4" from momn_bigub. For example,
                ' bigub "2" with hmCode "0291" gives "3", and bigub "2" with "0510" gives "4". Any
                ' other bigub keeps 0.
                bigB = 0
                Select Case Trim(ROW("momn_bigub") & "")
                    Case "1"
                        bigB = "3"
                    Case "2"
                        If Strings.Left(hsRec.hmCode, 2) = "02" And Mid(hsRec.hmCode, 3, 2) = "91" Then
                            bigB = "3"
                        Else
                            bigB = "4"
                        End If
                End Select

                ' notJumsu stays "0" unless a Yakgu "1" row finds no match in hjk. So Yakgu "2"
                ' rows always keep "0".
                hsRec.notJumsu = "0"
                If Trim(hsRec.Yakgu) = "1" Then
                    WK_Sql1 = " SELECT jk_code FROM hjk "

                    ' A numeric bCode is matched as an eight-digit jk_code, for example "1234" as
                    ' "00001234". A non-numeric one must equal its own jk_ycode. Both forms also
                    ' require jk_ycode to equal bCode.
                    If IsNumeric(bCode) Then
                        WK_Sql1 = WK_Sql1 & " WHERE jk_code = '" & Format(Val(bCode), "00000000") & "' "
                    Else
                        WK_Sql1 = WK_Sql1 & " WHERE jk_code = jk_ycode "
                    End If
                    WK_Sql1 = WK_Sql1 & " AND jk_ycode = '" & Replace(bCode, "'", "''") & "'"

                    WK_dt1 = My_SELECT(myCon, WK_Sql1, WSREC.DBDir)
                    ' On a match, only sugaAddH runs. Continue For skips the hys, hjk and hyj
                    ' inserts and the progress update for this row.
                    If WK_dt1.Rows.Count > 0 Then
                        WK_dt1 = Nothing
                        sugaAddH(hsRec.Code, bCode, hsRec.sutakGu, hsRec.Yoyangno, bigB, yakgu, hsRec.Ilto, hsRec.Haesu, hsRec.Day)
                        Continue For
                    Else
                        WK_dt1 = Nothing
                        hsRec.notJumsu = "1"
                    End If

                End If
                ' Reached by every row with a non-empty hmCode, except Yakgu "1" rows that matched
                ' hjk.
                hysTableInsert(hsRec)

                motherForm.lblInfoSub.Text = "한방약수가 변환 => 약수가코드:" & hsRec.Code & " 약수가명칭:" & Trim(ROW("momn_h_name") & "")
                ' Reads the price history for bCode, oldest date first.
                WK_Sql1 = " SELECT * FROM wdanb "
                WK_Sql1 = WK_Sql1 & " WHERE danb_momn = '" & Replace(bCode, "'", "''") & "' "
                WK_Sql1 = WK_Sql1 & " ORDER BY danb_date ASC"
                WK_dt1 = MSSQL_SELECT(msCon, WK_Sql1, "")
                hjRec.Initialize()

                If WK_dt1.Rows.Count > 0 Then
                    For Each WK_ROW As DataRow In WK_dt1.Rows
                        ymd = Trim(WK_ROW("danb_date") & "")
                        yjRec = WK_ROW("danb_danga")
                        jbRec = WK_ROW("danb_point")

                        ' Yakgu "1" or "2" with notJumsu "0" uses danb_point, and everything else
                        ' uses danb_danga. For example, Yakgu "2" with danga 1500 and point 12.5
                        ' gives myDanga 12.5.
                        If Trim(hsRec.Yakgu) = "1" Or
                            Trim(hsRec.Yakgu) = "2" Then
                            If Trim(hsRec.notJumsu) = "1" Then      '//약수가가 존재하지 않는 경우
                                myDanga = yjRec
                            Else
                                myDanga = jbRec     '//점수로 계산( 점수/환산지수에서 계산됨 )
                            End If
                        Else
                            myDanga = yjRec
                        End If

                        ' Both helpers get the same inputs. Their results go to jbDanga and
                        ' IlDanga, while BoDanga keeps myDanga.
                        jaboDanga = jaboDangaSeek(msCon, bCode, ymd, hsRec.Yakgu, myDanga, hsRec.notJumsu)
                        ilRec = ilbanDangaSeek(msCon, bCode, ymd, hsRec.Yakgu, myDanga, hsRec.notJumsu)

                        ' One hjk record is written per wdanb row, keyed by the code and that
                        ' row's date.
                        hjRec.Initialize()
                        hjRec.Code = Trim(hsRec.Code)
                        hjRec.Ymd = ymd
                        hjRec.yCode = bCode
                        hjRec.korMyung = GetStr(Trim(ROW("momn_h_name") & ""), 0)
                        ' The English name field receives a copy of the Korean name.
                        hjRec.engMyung = Trim(hjRec.korMyung)
                        ' The same bigB goes to all three gu fields, and the same momm_i_ii_gubun
                        ' value goes to all three gasan fields.
                        hjRec.boGu = bigB
                        hjRec.jbGu = bigB
                        hjRec.sjGu = bigB
                        hjRec.boGasan = yakgu
                        hjRec.jbGasan = yakgu
                        hjRec.sjGasan = yakgu
                        hjRec.GhCheck = ""
                        hjRec.SmCheck = ""
                        hjRec.NaiCheck = ""
                        hjRec.XrayCheck = ""
                        hjRec.MaCheck = ""
                        hjRec.yCodeCheck = ""

                        hjRec.BoDanga = myDanga
                        hjRec.BoKDanga = 0
                        hjRec.BoSDanga = 0
                        hjRec.jbDanga = jaboDanga
                        hjRec.JbKDanga = 0
                        hjRec.JbSDanga = 0
                        hjRec.IlDanga = ilRec
                        hjRec.NoinCheck = ""
                        hjRec.Extend = ""
                        hjRec.Daeche = ""
                        hjRec.Username = ""
                        hjRec.AddPct = "0"
                        hjRec.MinusPct = "0"
                        hjRec.Etc1 = ""
                        hjRec.Etc2 = ""
                        hjRec.Etc3 = ""
                        hjRec.Dur = ""
                        hjRec.Age = ""
                        hjRec.ageDanwi = ""
                        hjRec.Tejang = 0
                        hjkTableInsert(hjRec)

                    Next

                End If
                WK_dt1 = Nothing
                ' hjRec still holds the last price row from the loop above, which is the newest
                ' date because wdanb is read in ascending order, or initial values when the code
                ' has no price rows.
                hyjTableInsert(hsRec, hjRec)

                With motherForm.barSub
                    .Value = CLng(recCount1 / recCount * 100)
                    .Text = .Value & " %"
                End With

            End If

        Next
        WK_dt = Nothing
        ' Shown once after all rows, however many were skipped.
        MsgBox("한방약수가코드 변환이 완료되었습니다.!!!", vbOKOnly + vbInformation, "샘 플 상 사 (주)")

    End Sub

    '//부서코드 추가
    Private Sub bsBaseAdd(ByVal Dong As String)
        ' Station is the value passed in. stationName is its first character plus "병동", so "3A"
        ' gives "3병동" and an empty value gives just "병동".
        Dim bsBaseRec As bsBaseRecord

        With bsBaseRec
            .Index = "0"
            .Station = Dong
            .Dup = 0
            .Ward = ""
            .stationName = Microsoft.VisualBasic.Strings.Left(Dong, 1) & "병동"
            .wardName = ""
            .Etc1 = ""
            .Etc2 = ""
            .Etc3 = ""

            bsBaseTableInsert(bsBaseRec)
        End With
    End Sub

#End Region
#Disable Warning BC42105 ' 함수가 모든 코드 경로에서 값을 반환하지 않습니다.

End Class
