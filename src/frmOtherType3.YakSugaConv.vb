' Copies code and price records from a SQL Server source (the joined momm and momn tables) into
' the local ys, jk and yj tables, one source row at a time. yakSugaConv reads each source row and
' builds a ys record from it. It then writes one jk record per dated price found in wdanb, and
' finally one yj record from the ys record and the last jk record built. Rows whose Yakgu is "1"
' and that already have a matching jk entry go to sugaAdd instead of being inserted. dpAdd writes
' a dp record only when no record with the same Gubun and Code exists yet.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexModCommon


Partial Public Class frmOtherType3
	Inherits DevComponents.DotNetBar.OfficeForm
	
#Region "약수가코드변환"

    ''' <summary>
    ''' Progress is shown on motherForm.barSub and lblInfoSub, and DoEvents runs for each row so the
    ''' form keeps repainting during a long conversion.
    ''' </summary>
    Private Sub yakSugaConv(ByVal msCon As SqlClient.SqlConnection)
        Dim SqlString As String
        Dim SqlString2 As String
        Dim dataSet As DataTable
        Dim dataSet2 As DataTable
        Dim RowCount As Integer
        Dim RC As Integer
        Dim ysR As pelnodexModComRecord.modComRecord.YsRecord
        Dim jkR As pelnodexModComRecord.modComRecord.JkRecord

        Dim brainYscode As String
        Dim fromDate As String
        Dim Yakga As Double
        Dim Jaebo As Double
        Dim ExYakga As Double
        Dim JiponlyDanga As Double
        Dim Ilbando As Double


        ysR = New pelnodexModComRecord.modComRecord.YsRecord
        jkR = New pelnodexModComRecord.modComRecord.JkRecord

        Dim CodeGubun As String
        Dim susulCode As String
        Dim mokCode As String

        Dim mommConnect, Jgubun As String
        Dim iiGubun As String

        mommConnect = ""
        CodeGubun = ""
        mokCode = ""
        iiGubun = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "ys", True)
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True)
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True)

        SqlString = " SELECT *" & _
                    " From " & tblR.mommTbl & ", " & tblR.momnTbl & "  "

        '- 2014-01-15
        '--------------------------------------------------------------------------------------------------------------
        SqlString = SqlString & " WHERE momm_momn = momn_key "
        ' Every row whose momn_code_gubun1 is not '1' passes this filter. A '1' row passes only if
        ' bigub is 1, its momn_key is at most five characters, or momm_hang is '9' with a
        ' momm_suor_key above '0'.
        SqlString = SqlString & " AND ( momn_code_gubun1 <> '1' "
        SqlString = SqlString & " OR ( momn_code_gubun1 = '1' AND momn_bigub = 1 ) "
        SqlString = SqlString & " OR ( momn_code_gubun1 = '1' AND LEN(momn_key) <= 5 ) "
        SqlString = SqlString & " OR ( momn_code_gubun1 = '1' AND  momm_hang = '9' AND momm_suor_key > '0' )) "
        SqlString = SqlString & " AND momm_hy_gubun IN ( '0', '1' ) "
        ' Ordering by momm_key and then momm_e_date keeps the rows for one key together in date
        ' order.
        SqlString = SqlString & " ORDER BY momm_key, momm_e_date "

        dataSet = MSSQL_SELECT(msCon, SqlString, "")
        ' An empty result returns at once, so neither the progress bar nor the completion message
        ' is touched.
        If dataSet.Rows.Count < 1 Then
            dataSet = Nothing
            Exit Sub
        End If

        RowCount = dataSet.Rows.Count
        RC = 0

        For Each nRow As System.Data.DataRow In dataSet.Rows
            Application.DoEvents()
            RC = RC + 1

            susulCode = Trim(nRow("momm_key") & "")
            brainYscode = Trim(nRow("momm_momn") & "")

            mommConnect = Trim(nRow("momm_connect") & "")
            iiGubun = Trim(nRow("momm_i_ii_gubun") & "")

            ysR.Initialize()
            ' The ys code is looked up from momm_key, while brainYscode (momm_momn) is kept for
            ' the jk, wdanb and sugaAdd lookups.
            ysR.Code = brainYscodeSeek(susulCode)
            ysR.Yakgu = Trim(nRow("momn_code_gubun1") & "")

            ysR.hmCode = brainHmcodeSeek(Trim(nRow("momm_hang") & ""), Trim(nRow("momm_mok") & ""), ysR.Yakgu, Trim(nRow("momn_susul") & ""), mommConnect)

            ' A row with no hmCode writes nothing to ys, jk or yj and skips the progress update.
            ' The bar catches up on the next row that is written.
            If Trim(ysR.hmCode) = "" Then
                GoTo nextRecord
            End If

            ysR.Sutakgu = Trim(nRow("momm_suor_key") & "")
            ' This is a string comparison, so "" and "0" are blanked. Any other value is turned
            ' into a number and padded to two digits, so "3" becomes "03".
            If Trim(ysR.Sutakgu) < "1" Then
                ysR.Sutakgu = ""
            Else
                ysR.Sutakgu = Format(Val(ysR.Sutakgu), "00")
            End If

            ysR.Yoyangno = ""
            ysR.Bunryu = Trim(nRow("momn_bun") & "")

            '---------------------------------------------------------------------------------
            ' 2009년 09월 08일 단위 추가
            ysR.Danwi = Trim(nRow("momn_unit") & "")
            '---------------------------------------------------------------------------------

            ysR.DCode = ""

            ' Only hmCode "0310" gets Ilto and Haesu of 3; every other code gets 1, and Day is 1
            ' either way.
            If Trim(ysR.hmCode) = "0310" Then
                ysR.Ilto = 3
                ysR.Haesu = 3
                ysR.Day = 1
            Else
                ysR.Ilto = 1
                ysR.Haesu = 1
                ysR.Day = 1
            End If

            ' These codes get a yoyangno looked up from the dp table, Ilto 1.1, and iiGubun forced to
            ' "1". That iiGubun later fills all three Gasan fields of jk.
            If Microsoft.VisualBasic.Left(ysR.hmCode, 2) = "09" And Trim(ysR.Sutakgu) >= "01" Then
                ysR.Yoyangno = dpYoyangkihoSeek("01", ysR.Sutakgu)
                ysR.Ilto = 1.1
                iiGubun = "1"
            End If

            ' Listed connect codes replace hmCode with another "04" code, so buCode below is still
            ' "02". KK090 keeps hmCode and copies the connect code into DCode, and any other
            ' connect code changes nothing.
            If Microsoft.VisualBasic.Left(ysR.hmCode, 2) = "04" Then
                Select Case UCase(mommConnect)
                    Case "KK010" : ysR.hmCode = "0410" '- 가압좌상법
                    Case "KK020" : ysR.hmCode = "0420" '- 가압좌하법
                    Case "KK051" : ysR.hmCode = "0430" '- 가압법
                    Case "KK052" : ysR.hmCode = "0431" '- 광선법
                    Case "KK053" : ysR.hmCode = "0432" '- 광선법외 통증큐레동술
                    Case "KK054" : ysR.hmCode = "0441" '- 초단파
                    Case "KK090" : ysR.DCode = Trim(mommConnect)
                End Select
            End If

            ' A prefix not listed here leaves buCode as Initialize set it.
            Select Case Microsoft.VisualBasic.Left(ysR.hmCode, 2)
                Case "03" : ysR.buCode = "01"
                Case "04" : ysR.buCode = "02"
                Case "06" : ysR.buCode = "04"
                Case "09" : ysR.buCode = "03"
                Case "10", "11", "12" : ysR.buCode = "05"
            End Select

            ysR.skCode = Trim(nRow("momm_dism") & "")
            ysR.Yewe = Trim(nRow("momn_exce") & "")
            ' Exception values that compare below "1", such as "" or "0", are stored as empty.
            If Trim(ysR.Yewe) < "1" Then
                ysR.Yewe = ""
            End If

            ysR.gmCode = ""
            ysR.Amp = ""
            ysR.DayCheck = 0
            ysR.HaesuCheck = 0
            ysR.Yongbup = Trim(nRow("momm_usag") & "")
            ysR.Jobang = ""
            ysR.Chamgo = ""
            ysR.Sungbun = ""
            ysR.UserName = ""
            ysR.Minwg = 0
            ysR.Maxwg = 0
            ysR.Addwg = 0
            ysR.MinIlto = 0
            ysR.AddIlto = 0
            ysR.WeChk = ""
            ysR.Etc1 = ""
            ysR.Etc2 = ""

            ysR.Etc3 = "000"
            ysR.Jinchal = ""
            ysR.MaxIlto = 0
            ysR.Etc4 = ""
            ysR.Etc5 = ""
            ysR.Etc6 = ""
            ysR.Jungji = Trim(nRow("momn_e_date") & "")


            ' With Option Strict Off this stores "0", which stays when momn_bigub is neither "1"
            ' nor "2". For bigub "2", an hmCode such as "0291" gives "3" and "0210" gives "4".
            Jgubun = 0
            Select Case Trim(nRow("momn_bigub") & "")
                Case "1" : Jgubun = "3"
                Case "2"
                    If Microsoft.VisualBasic.Left(ysR.hmCode, 2) = "02" And Mid(ysR.hmCode, 3, 2) = "91" Then
                        Jgubun = "3"
                    Else
                        Jgubun = "4"
                    End If
            End Select

            If (Trim(Microsoft.VisualBasic.Left(ysR.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(ysR.hmCode, 2)) = "04") And Trim(ysR.Yakgu) = "3" Then
                Call yakgaSeekFromYs(brainYscode, ysR.Bunryu, ysR.Sungbun, ysR.gmCode)
            End If

            ' Etc4 ends up "0" for non-"1" Yakgu rows, and "1" for Yakgu "1" rows that had no
            ' existing jk entry.
            ysR.Etc4 = "0"
            If Trim(ysR.Yakgu) = "1" Then
                SqlString = " SELECT jk_code FROM jk "

                '- 2010꼬마버스 (jk_ycode로 검색 20100616)
                '---------------------------------------------------
                SqlString = SqlString & " WHERE jk_code = jk_ycode "
                ' Backslashes and single quotes are doubled so the code can sit inside a MySQL
                ' string literal.
                SqlString = SqlString & " AND jk_ycode = '" & Replace(Replace(brainYscode, "\", "\\"), "'", "''") & "'"
                dataSet2 = My_SELECT(myCon, SqlString, WSREC.DBDir)
                ' When a jk row already exists whose jk_code equals its jk_ycode and this code,
                ' the row goes to sugaAdd. It then skips the ys, jk and yj inserts and the
                ' progress update.
                If dataSet2.Rows.Count > 0 Then
                    dataSet2 = Nothing

                    Call sugaAdd(ysR.Code, brainYscode, ysR.Sutakgu, ysR.Yoyangno, Jgubun, iiGubun,
                                 ysR.Ilto, ysR.Haesu, ysR.Chongto)
                    GoTo nextRecord
                End If
                dataSet2 = Nothing

                ysR.Etc4 = "1"
            End If

            ' The ys record is written before its price history, and only once per source row.
            Call ysTableInsert(ysR)

            motherForm.lblInfoSub.Text = "약수가 변환 => " & _
                                         "약수가코드:" & ysR.Code & " " & _
                                         "약수가명칭:" & Trim(nRow("momn_h_name") & "")

            SqlString = " SELECT *"
            SqlString = SqlString & " FROM wdanb "
            SqlString = SqlString & " WHERE danb_momn = '" & Replace(Replace(brainYscode, "\", "\\"), "'", "''") & "' "
            SqlString = SqlString & " ORDER BY danb_date ASC "
            ' Price history rows come back oldest first, so the jk records are inserted in date
            ' order.
            dataSet2 = My_SELECT(myCon, SqlString, "test")

            jkR.Initialize()
            If dataSet2.Rows.Count > 0 Then
                For Each rRow As System.Data.DataRow In dataSet2.Rows
                    fromDate = Trim(rRow("danb_date") & "")
                    Yakga = rRow("danb_danga")
                    Jaebo = rRow("danb_point")

                    ' Yakgu "1" or "2" prices from danb_point, and every other Yakgu from
                    ' danb_danga. For example, danga 1200 with point 80 gives 80 for Yakgu "2" and
                    ' 1200 for Yakgu "3".
                    If Trim(ysR.Yakgu) = "1" Or Trim(ysR.Yakgu) = "2" Then
                        ExYakga = Jaebo
                    Else
                        ExYakga = Yakga
                    End If

                    ' Both derived prices start from the chosen ExYakga and the date of this
                    ' history row.
                    JiponlyDanga = JaboDangaSeek(msCon, brainYscode, fromDate, ysR.Yakgu, ExYakga, ysR.Etc1)
                    Ilbando = IlbanDangaSeek(msCon, brainYscode, fromDate, ysR.Yakgu, ExYakga, ysR.Etc1)

                    ' Re-initialising on every date stops fields set for an earlier date, such as
                    ' BoKDanga, from carrying into the next record.
                    jkR.Initialize()
                    jkR.Code = Trim(ysR.Code)
                    jkR.Ymd = fromDate
                    jkR.yCode = brainYscode
                    jkR.KorMyung = GetStr(Trim(nRow("momn_h_name") & ""), 0)
                    jkR.EngMyung = Trim(jkR.KorMyung)
                    ' The same Jgubun value fills all three classification fields, and iiGubun
                    ' fills all three Gasan fields below.
                    jkR.boGu = Jgubun
                    jkR.jbGu = Jgubun
                    jkR.sjGu = Jgubun

                    jkR.BoGasan = iiGubun
                    jkR.JbGasan = iiGubun
                    jkR.SjGasan = iiGubun

                    jkR.GhCheck = ""
                    jkR.Smcheck = ""
                    jkR.NaiCheck = ""
                    jkR.Xraycheck = ""
                    jkR.MaCheck = ""
                    jkR.yCodeCheck = ""
                    jkR.BoDanga = ExYakga
                    jkR.BoKDanga = 0
                    jkR.Bosdanga = 0
                    jkR.jbDanga = JiponlyDanga
                    jkR.Jbkdanga = 0
                    jkR.Jbsdanga = 0
                    jkR.ilDanga = Ilbando
                    jkR.NoinCheck = ""
                    jkR.Extend = ""
                    jkR.Daeche = ""
                    jkR.UserName = ""
                    jkR.AddPct = "0"
                    jkR.MinusPct = "0"
                    jkR.Etc1 = ""
                    jkR.Etc2 = ""
                    jkR.Etc3 = ""
                    jkR.Dur = ""
                    jkR.Age = ""
                    jkR.AgeDanwi = ""
                    jkR.Tejang = 0

                    If (Trim(Microsoft.VisualBasic.Left(ysR.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(ysR.hmCode, 2)) = "04") And Trim(ysR.Yakgu) = "3" Then
                        Call yakgaSeekFromJk(jkR.yCode, jkR.Ymd, jkR.Tejang, "", "", "", jkR.BoKDanga)
                    End If

                    Call jkTableInsert(jkR)
                Next
            End If
            dataSet2 = Nothing

            Call yjTableInsert(ysR, jkR)

            With motherForm.barSub
                ' RC / RowCount is floating-point division and CLng rounds half to even, so row 37
                ' of 200 gives 18.5, which shows as 18 %.
                .Value = CLng(RC / RowCount * 100)
                .Text = .Value & " %"
            End With
nextRecord:
        Next

        dataSet = Nothing
        ' The message appears only after the loop runs over a non-empty result.
        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 회 사 (주)")

    End Sub


    ''' <summary>
    ''' Every dp record written here gets Chamgo "00". Repeated calls with the same dpGubun and
    ''' dpCode insert once, and later calls do not update the stored Yoyangkiho or Myung.
    ''' </summary>
    Private Sub dpAdd(ByVal dpGubun As String, ByVal dpCode As String, ByVal Yoyangkiho As String, Optional ByVal dpMyung As String = "")
        Dim dpR As dpRecord

        dpR = New dpRecord
        dpR.Initialize()

        dpR.Gubun = dpGubun
        dpR.Code = dpCode
        dpR.Yoyangkiho = Yoyangkiho
        dpR.Myung = dpMyung
        dpR.Chamgo = "00"

        If dpExist(dpR.Gubun, dpR.Code) = False Then
            Call dpTableInsert(dpR)
        End If

    End Sub

#End Region
End Class
