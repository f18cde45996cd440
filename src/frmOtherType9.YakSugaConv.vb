Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports pelnodexCalculateStructure
Imports GrapeCity.Spreadsheet
Imports pelnodexModCommon
Imports pelnodexModComRecord
Imports pelnodexVarSetup

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Maps a coverage label to a one-character class code. The label is trimmed first; "급여" and
    ''' unknown labels give an empty string. onJinryo shifts the codes down by one, e.g. "100%"
    ''' gives "3" with it and "4" without it. The calls in this class never pass onJinryo, so they
    ''' get "3" for "비급여" and "4" for "100%".
    ''' </summary>
    Private Function epGuSeek(epGu As String, Optional onJinryo As Boolean = False) As String
        Select Case Trim(epGu)
            Case "급여"
                epGuSeek = ""
            Case "비급여"
                If onJinryo = True Then
                    epGuSeek = "2"
                Else
                    epGuSeek = "3"
                End If
            Case "100%"
                If onJinryo = True Then
                    epGuSeek = "3"
                Else
                    epGuSeek = "4"
                End If
            Case Else
                epGuSeek = ""
        End Select
    End Function
    ''' <summary>
    ''' Converts every code in one pass, with no single code given. It first zeroes the parent
    ''' form's progress bar and info labels, then calls TableExist for the ys, jk and yj tables
    ''' before any row is written to them.
    ''' </summary>
    Private Sub yakSugaConv(msCon As SqlClient.SqlConnection)
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "ys", True)
        TableExist(myCon, "", WSREC.DBDir, "jk", True)
        TableExist(myCon, "", WSREC.DBDir, "yj", True)

        yakSugaConvOne(msCon)

        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
    End Sub
    ''' <summary>
    ''' Reads price-code rows from the dbbasic database over msCon and writes ys, jk and yj records
    ''' to the MySQL side through myCon. With a 코드 it converts only that code and leaves the
    ''' progress display alone. Without one it walks every eligible code and updates the form's
    ''' progress as it goes.
    ''' </summary>
    Private Sub yakSugaConvOne(msCon As SqlClient.SqlConnection, Optional 코드 As String = "")
        Dim i As Integer, q As String, msTable As DataTable
        Dim ys As YsRecord, jk As JkRecord
        Dim iy As Integer
        Dim mcCode As String, myCode As String
        Dim mgCode As String
        Dim dpAmt As String, gammang As String
        Dim boGu As String
        Dim jbGu As String
        Dim sjGu As String
        Dim mcYmd As String
        Dim 보수 As Double
        Dim 자보 As Double
        Dim 산재 As Double

        ys = New YsRecord
        jk = New JkRecord

        dpAmt = ""
        mgCode = ""
        gammang = ""
        boGu = ""
        jbGu = ""
        sjGu = ""

        q = " SELECT * From dbbasic..수가정보 "
        If Trim(코드) <> "" Then
            q = q & " WHERE 코드 = '" & Replace(코드, "'", "''") & "' "
        Else
            ' In bulk mode, rows whose EDI구분 is '1' are taken only when 수탁의뢰 is '1'. All other
            ' EDI구분 values are always taken.
            q = q & " WHERE ( EDI구분 <> '1' "
            q = q & " OR ( EDI구분 = '1' AND 수탁의뢰 = '1' )) "
        End If
        q = q & " AND 양한방 <> 'H' "
        q = q & " ORDER BY 코드 ASC "
        msTable = MSSQL_SELECT(msCon, q, "")
        ' If no source row matches, the method returns before any record is written.
        If msTable.Rows.Count < 1 Then
            msTable = Nothing
            Exit Sub
        End If

        iy = msTable.Rows.Count
        i = 0

        ' The For Each reads msTable.Rows once, so assigning new query results to msTable inside
        ' the loop does not change which rows it walks.
        For Each dr As DataRow In msTable.Rows
            Application.DoEvents()
            i = i + 1
            myCode = Trim(dr("코드") & "")
            mcCode = Trim(dr("전산코드") & "")
            ' A 행위 of "H" makes this "2" and anything else "1". This value later fills all three
            ' jk surcharge fields.
            dpAmt = IIf(Trim(dr("행위") & "") = "H", "2", "1")

            mgCode = Trim(dr("관련코드") & "")
            gammang = ""

            boGu = epGuSeek(Trim(dr("보험") & ""))
            jbGu = epGuSeek(Trim(dr("자보") & ""))
            sjGu = epGuSeek(Trim(dr("산재") & ""))

            ys.Initialize()
            ys.Code = epYscodeSeek(myCode)
            ys.Yakgu = Trim(dr("EDI구분") & "")
            ys.hmCode = epHmcodeeSeek(Trim(dr("항") & ""), Trim(dr("목") & ""),
                                      ys.Yakgu, mcCode, mgCode, gammang)

            ' A row whose category code comes back empty is skipped completely, and no ys, jk or
            ' yj record is written for it.
            If Trim(ys.hmCode) = "" Then Continue For

            ys.Sutakgu = ""
            ys.Yoyangno = ""
            ' Only codes whose category starts with "09" and are flagged 수탁의뢰 = "1" get an
            ' outsourcing code and the institution number.
            If Microsoft.VisualBasic.Left(ys.hmCode, 2) = "09" And Trim(dr("수탁의뢰") & "") = "1" Then
                ys.Sutakgu = dpCodeSeek("01", Trim(dr("수탁의뢰기관") & ""), False)
                ys.Yoyangno = Trim(dr("수탁의뢰기관") & "")
            End If

            ys.Bunryu = Trim(dr("효능") & "")

            ys.Danwi = ""
            ys.DCode = ""
            ys.Ilto = Trim(dr("투여량") & "")
            ys.Haesu = Trim(dr("횟수") & "")
            ys.Day = Trim(dr("일수") & "")

            ' This is a string comparison, so an empty Sutakgu sorts below "01" and fails. The
            ' daily dose is forced to 1.1 and the surcharge reset to "1" only when dpCodeSeek
            ' returned a code.
            If Microsoft.VisualBasic.Left(ys.hmCode, 2) = "09" And Trim(ys.Sutakgu) >= "01" Then
                ys.Ilto = 1.1
                dpAmt = "1"
            End If

            ' The first two characters of hmCode choose buCode. For example "10", "11" and "12"
            ' all give "05". Any other prefix keeps the value Initialize left.
            Select Case Microsoft.VisualBasic.Left(ys.hmCode, 2)
                Case "03"
                    ys.buCode = "01"
                Case "04"
                    ys.buCode = "02"
                Case "06"
                    ys.buCode = "04"
                Case "09"
                    ys.buCode = "03"
                Case "10", "11", "12"
                    ys.buCode = "05"
            End Select

            ys.skCode = ""

            ys.Yewe = Trim(dr("예외사유") & "")
            ' This is also a string comparison, so an empty reason or one starting with "0" is
            ' blanked, and so is the exact value "99".
            If Trim(ys.Yewe) < "1" Or Trim(ys.Yewe) = "99" Then
                ys.Yewe = ""
            End If

            ys.gmCode = ""
            ys.Amp = ""
            ys.DayCheck = 0
            ys.HaesuCheck = 0
            ys.Yongbup = Trim(dr("용법") & "")
            ys.Jobang = ""
            ys.Chamgo = ""
            ys.Sungbun = ""
            ys.UserName = ""

            ys.Minwg = 0
            ys.Maxwg = 0
            ys.Addwg = 0
            ys.MinIlto = 0
            ys.AddIlto = 0
            ys.WeChk = ""
            ys.Etc1 = ""
            ys.Etc2 = ""
            ys.Etc3 = "000"
            ys.Jinchal = ""
            ys.MaxIlto = 0
            ys.Etc4 = ""
            ys.Etc5 = ""
            ys.Etc6 = ""

            ys.Jungji = Replace(Trim(dr("사용중지일1") & ""), "-", "")
            ' Dashes are removed first, so "2099-12-31" becomes "20991231". Any stop date on or
            ' after 20990101 is then treated as no stop date.
            If Trim(ys.Jungji) >= "20990101" Then
                ys.Jungji = ""
            End If

            '장항용약수가 성문코드
            If (Trim(Microsoft.VisualBasic.Left(ys.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(ys.hmCode, 2)) = "04") _
                And Trim(ys.Yakgu) = "3" Then
                ' Only for categories "03" and "04" with Yakgu "3", a further lookup keyed by
                ' mcCode is handed ys.Bunryu, ys.Sungbun and ys.gmCode.
                yakgaSeekFromYs(mcCode, ys.Bunryu, ys.Sungbun, ys.gmCode)
            End If

            If Trim(코드) = "" Then
                motherForm.lblInfoSub.Text =
                    "약수가 변환 => 약수가코드:" & ys.Code & " " & "약수가명칭:" & Trim(dr("명칭") & "")
            End If

            ys.Etc4 = "0"
            ' For Yakgu "1", a jk row whose own code equals its standard code mcCode means the
            ' code is already present. sugaAdd is then called and the ys, jk and yj inserts are
            ' skipped. Otherwise Etc4 becomes "1", which changes the price columns used below.
            If Trim(ys.Yakgu) = "1" Then
                q = " SELECT jk_code FROM jk "
                q = q & " WHERE jk_code = jk_ycode "
                q = q & " AND jk_ycode = '" & MySqlHelper.EscapeString(mcCode & "") & "' "
                msTable = My_SELECT(myCon, q, WSREC.DBDir)

                If msTable.Rows.Count > 0 Then
                    msTable = Nothing
                    sugaAdd(ys.Code, mcCode, ys.Sutakgu, ys.Yoyangno, "", dpAmt, ys.Ilto, ys.Haesu, ys.Day)
                    Continue For
                Else
                    msTable = Nothing
                    ys.Etc4 = "1"
                End If
            End If

            '============================
            'ys 테이블 입력
            '============================
            ysTableInsert(ys)

            ' If gammang holds a value after the category lookup, it replaces the insurance class
            ' on every jk row written for this code.
            If Trim(gammang) <> "" Then boGu = gammang
            jk.Initialize()

            '============================
            'jk, yj 테이블 입력
            '============================
            '단가정보 테이블 검색
            q = " SELECT * FROM dbbasic..단가정보 "
            q = q & " WHERE 코드 = '" & Replace(myCode, "'", "''") & "' "
            q = q & " ORDER BY 적용일 ASC"
            ' Price rows come back ordered by 적용일, so the jk rows are written oldest first.
            msTable = MSSQL_SELECT(msCon, q, "")
            If msTable.Rows.Count > 0 Then
                For Each dr1 As DataRow In msTable.Rows
                    mcYmd = Replace(Trim(dr1("적용일") & ""), "-", "")

                    ' For Yakgu below "3" and Etc4 "0", all three prices take the 상대가치점수 column.
                    ' Etc4 "1" and Yakgu "3" and above use the separate insurance, auto-insurance
                    ' and industrial-accident prices.
                    If Trim(ys.Yakgu) < "3" Then
                        If Trim(ys.Etc4) = "1" Then
                            보수 = dr1("보험수가")
                            자보 = dr1("자보수가")
                            산재 = dr1("산재수가")
                        Else
                            보수 = dr1("상대가치점수")
                            자보 = dr1("상대가치점수")
                            산재 = dr1("상대가치점수")
                        End If
                    Else
                        보수 = dr1("보험수가")
                        자보 = dr1("자보수가")
                        산재 = dr1("산재수가")
                    End If

                    ' jk is reset for each dated price, so no field carries over from the previous
                    ' 적용일.
                    jk.Initialize()

                    jk.Code = Trim(ys.Code)
                    jk.Ymd = mcYmd
                    jk.yCode = mcCode

                    jk.KorMyung = GetStr(Trim(dr("명칭") & ""), 0)

                    ' The English name gets a copy of the Korean name.
                    jk.EngMyung = Trim(jk.KorMyung)

                    jk.boGu = boGu
                    jk.jbGu = jbGu
                    jk.sjGu = sjGu

                    jk.BoGasan = dpAmt
                    jk.JbGasan = dpAmt
                    jk.SjGasan = dpAmt

                    jk.GhCheck = ""
                    jk.Smcheck = ""
                    jk.NaiCheck = ""
                    jk.Xraycheck = ""
                    jk.MaCheck = ""
                    jk.yCodeCheck = ""

                    jk.BoDanga = 보수
                    jk.BoKDanga = 0
                    jk.Bosdanga = 0
                    jk.jbDanga = 자보
                    jk.Jbkdanga = 0
                    jk.Jbsdanga = 0
                    jk.ilDanga = 산재

                    jk.NoinCheck = ""

                    jk.Extend = ""
                    jk.Daeche = ""
                    jk.UserName = ""
                    jk.AddPct = "0"
                    jk.MinusPct = "0"
                    jk.Etc1 = ""
                    jk.Etc2 = ""
                    jk.Etc3 = ""

                    jk.Dur = ""
                    jk.Age = ""
                    jk.AgeDanwi = ""

                    jk.Tejang = 0

                    '장항용약수가 성문코드

                    If (Trim(Microsoft.VisualBasic.Left(ys.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(ys.hmCode, 2)) = "04") _
                        And Trim(ys.Yakgu) = "3" Then
                        ' The same "03"/"04" with Yakgu "3" condition as for ys applies here. It
                        ' lets the lookup see jk.Tejang and jk.BoKDanga for this code and date.
                        yakgaSeekFromJk(jk.yCode, jk.Ymd, jk.Tejang,
                                        "", "", "", jk.BoKDanga)
                    End If

                    jkTableInsert(jk)
                Next
            End If

            msTable = Nothing

            ' jk here holds the last row inserted, which is the latest 적용일. If there were no price
            ' rows, it is the record reset just before the price loop.
            yjTableInsert(ys, jk)

            If Trim(코드) = "" Then
                With motherForm.barSub
                    ' Progress is the share of rows processed, e.g. row 3 of 12 gives 25 and the
                    ' text "25 %".
                    .Value = CLng(i / iy * 100)
                    .Text = .Value & " %"
                End With
            End If
        Next

        msTable = Nothing
    End Sub
    ''' <summary>
    ''' Maps a trimmed class number to a code. "0" and "1" give empty, "10" to "13" give "A", "B",
    ''' "D" and "E", and "2", "3", "4", "6" and any other value give "3".
    ''' </summary>
    Private Function neoGuSeek(neoGu As String) As String
        Select Case Trim(neoGu)
            Case "0", "1"
                neoGuSeek = ""
            Case "2", "3", "4"
                neoGuSeek = "3"
            Case "6"
                neoGuSeek = "3"
            Case "10"
                neoGuSeek = "A"
            Case "11"
                neoGuSeek = "B"
            Case "12"
                neoGuSeek = "D"
            Case "13"
                neoGuSeek = "E"
            Case Else
                neoGuSeek = "3"
        End Select
    End Function
    ''' <summary>
    ''' Adds a dp record with Chamgo "00". It writes only when dpExist finds no record with the same
    ''' Gubun and Code, so repeated calls do not add duplicates.
    ''' </summary>
    Private Sub dpAdd(dpGubun As String, dpCode As String, Yoyangkiho As String, Optional dpMyung As String = "")
        Dim dp As dpRecord

        dp = New dpRecord

        dp.Initialize()
        dp.Gubun = dpGubun
        dp.Code = dpCode
        dp.Yoyangkiho = Yoyangkiho
        dp.Myung = dpMyung
        dp.Chamgo = "00"

        If dpExist(dp.Gubun, dp.Code) = False Then
            dpTableInsert(dp)
        End If
    End Sub
    ''' <summary>
    ''' This trims from the right until HLen fits tLen. A code that already fits comes back whole.
    ''' Empty input returns empty.
    ''' </summary>
    Private Function mcCodeMake(묶음코드 As String, tLen As Integer) As String
        Dim i As Integer, makeCode As String

        makeCode = 묶음코드

        ' The loop starts one past the length, so the first candidate is the whole code. Each
        ' later pass drops one more character from the right. If no candidate fits, the last pass
        ' leaves an empty string.
        For i = Len(묶음코드) + 1 To 1 Step -1
            makeCode = Microsoft.VisualBasic.Left(묶음코드, i - 1)

            If HLen(makeCode) <= tLen Then Exit For
        Next

        mcCodeMake = makeCode
    End Function
    ''' <summary>
    ''' All four values must match for a row to count. The first matching gb_group is returned
    ''' trimmed, or an empty string when none match.
    ''' </summary>
    Private Function groupSeekFromName(Section As String, Gubun As String, groupIndex As String, groupName As String) As String
        Dim q As String, msTable As DataTable

        q = " SELECT gb_group FROM groupbase "
        q = q & " WHERE gb_section = '" & MySqlHelper.EscapeString(Section & "") & "' "
        q = q & " AND gb_gubun = '" & MySqlHelper.EscapeString(Gubun & "") & "' "
        q = q & " AND gb_index = '" & MySqlHelper.EscapeString(groupIndex & "") & "' "
        q = q & " AND gb_groupname = '" & MySqlHelper.EscapeString(groupName & "") & "' "
        msTable = My_SELECT(myCon, q, WSREC.DBDir)

        If msTable.Rows.Count < 1 Then
            groupSeekFromName = ""
        Else
            groupSeekFromName = Trim(msTable.Rows(0)("gb_group") & "")
        End If
    End Function
    ''' <summary>
    ''' Finds the group named groupName or creates it. lGroupName is always set to groupName. lGroup
    ''' receives the existing group code when the lookup finds one.
    ''' </summary>
    Private Sub mcGroupInsert(Section As String, Gubun As String, groupIndex As String, groupName As String, ByRef groupSeq As Integer, ByRef lGroup As String, ByRef lGroupName As String,
                              Optional ByRef mGroup As String = "", Optional ByRef mGroupName As String = "", Optional ByRef sGroup As String = "", Optional ByRef sGroupName As String = "")
        Dim gbRec As groupBaseRecord

        gbRec = New groupBaseRecord

        lGroupName = groupName
        lGroup = groupSeekFromName(Section, Gubun, groupIndex, groupName)

        ' When no group exists, the caller's counter is advanced and turned into the new code,
        ' e.g. groupSeq 7 becomes 8 and "G0008". The counter advances only when a new group is
        ' inserted.
        If Trim(lGroup) = "" Then
            groupSeq = groupSeq + 1
            lGroup = "G" & Format(groupSeq, "0000")

            gbRec.Initialize()
            gbRec.Section = Section
            gbRec.Gubun = Gubun
            gbRec.Index = groupIndex
            gbRec.Group = lGroup
            gbRec.groupName = lGroupName
            groupBaseTableInsert(gbRec)
        End If
    End Sub
    ''' <summary>
    ''' Unlike mcGroupInsert, this does no lookup first, so each call writes a groupbase row. The
    ''' group code and name come from the caller, and lGroup and lGroupName are stored with them.
    ''' </summary>
    Private Sub mcGroupAdd(Section As String, Gubun As String, groupIndex As String, Group As String, groupName As String, Optional ByRef lGroup As String = "", Optional ByRef lGroupName As String = "",
                           Optional ByRef mGroup As String = "", Optional ByRef mGroupName As String = "")
        Dim gbRec As groupBaseRecord

        gbRec = New groupBaseRecord

        gbRec.Initialize()
        gbRec.Section = Section
        gbRec.Gubun = Gubun
        gbRec.Index = groupIndex
        gbRec.Group = Group
        gbRec.groupName = groupName
        gbRec.lGroup = lGroup
        gbRec.lgroupName = lGroupName
        groupBaseTableInsert(gbRec)
    End Sub

End Class
