' Converts a single talmero row, read through the passed SQL Server connection, into a ys row, one
' jk row per filled price-history slot and one yj row, writing through the form's myCon helpers.
' Entry 5 of nmsR drives the main record: its yCode is used to find an existing jk row, its name
' decides the stop date, and only its jk row gets a yj link. When a jk row already exists for that
' yCode, the existing code is reused and no new rows are inserted. Every written code is recorded
' against the source code through tempCodeTableInsert. The two group helpers look up and insert
' groupbase rows.
Imports System.Data.SqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Converts one talmero row into ys, jk and yj rows. If the code has no talmero row, nothing is
    ''' written.
    ''' </summary>
    Private Sub yakSugaConvOne(ByVal msCon As SqlClient.SqlConnection, Optional ByVal nixCode As String = "")
        Dim YR As YsRecord = New YsRecord
        Dim jkR As JkRecord = New JkRecord
        Dim nR As nixTalmeroRecord = New nixTalmeroRecord
        Dim Sql As String
        Dim tR As DataTable
        Dim xR As DataTable
        Dim xSql As String
        Dim sIpgumDay As String = ""
        Dim bogasan As String
        Dim ilsugas As String = ""
        Dim sSutakgu As String = ""
        Dim usql As String = ""

        Sql = " SELECT * FROM talmero "
        Sql += " WHERE code = '" & Replace(nixCode, "'", "''") & "' "
        tR = MSSQL_SELECT(msCon, Sql, "")
        ' An unknown code leaves the procedure here, before any insert or mapping.
        If tR.Rows.Count < 1 Then
            tR = Nothing
            Exit Sub
        End If

        nR = nixTalmeroReadFromDr(tR.Rows(0))
        ' Entry 5 is the first slot the loop below reads, so its yCode is the one matched against
        ' jk.jk_ycode.
        sSutakgu = nR.nmsR(5).yCode
        With YR
            .Initialize()
            .Code = nixCodeMake(nR.Code)
            .Yakgu = CStr(nR.Br4)
            ' sIpgumDay starts empty here and goes into this lookup; it is later copied into all
            ' three jk gasan fields.
            .hmCode = nixHmCodeSeek(nR.Br1, nR.Br3, .Yakgu, sIpgumDay)

            ' An empty hmCode skips every write and falls through to disposing tR.
            If Trim(.hmCode) <> "" Then
                .Sutakgu = ""
                .Yoyangno = ""
                ' Only when Br1 is 30 or 31 with Br4 below 2 and a non-blank Unit do Yoyangno and
                ' Sutakgu get values; otherwise Sutakgu stays empty, so Val(.Sutakgu) below is 0.
                If (nR.Br1 = 30 Or nR.Br1 = 31) And nR.Br4 < 2 Then
                    If Trim(nR.Unit) <> "" Then
                        .Yoyangno = Trim(nR.Unit)
                        .Sutakgu = dpCodeSeek("01", .Yoyangno, False)
                    End If
                End If
                .Bunryu = ""
                .Danwi = nR.Unit
                .DCode = ""
                If Trim(.hmCode) = "0310" Then
                    .Ilto = 3
                    .Haesu = 3
                    .Day = 1
                Else
                    .Ilto = 1
                    .Haesu = 1
                    .Day = 1
                End If

                ' Prefixes not listed here leave buCode as Initialize set it.
                Select Case Microsoft.VisualBasic.Left(.hmCode, 2)
                    Case "03"
                        .buCode = "01"
                    Case "04"
                        .buCode = "02"
                    Case "06"
                        .buCode = "04"
                    Case "09"
                        .buCode = "03"
                    Case "10", "11", "12"
                        .buCode = "05"
                End Select

                .skCode = ""
                .Yewe = ""
                ' This is a string comparison: Yakgu "4" or "9" passes, but "10" does not, because
                ' "1" sorts before "3".
                If Microsoft.VisualBasic.Left(.hmCode, 2) = "04" And Trim(.Yakgu) >= "3" Then
                    .Yewe = "52"
                End If

                .gmCode = ""
                .Amp = ""
                .DayCheck = 0
                .HaesuCheck = 0
                .Yongbup = ""
                .Jobang = ""
                .Chamgo = ""
                .Sungbun = ""
                .UserName = ""
                .Minwg = 0
                .Maxwg = 0
                .Addwg = 0
                .MinIlto = 0
                .AddIlto = 0
                .WeChk = ""
                .Etc1 = ""
                .Etc2 = ""
                .Etc3 = "00000000000000"
                .Jinchal = ""
                .MaxIlto = 0
                .Etc4 = ""
                .Etc5 = ""
                .Etc6 = ""
                .Etc15 = ""

                ' This overrides the 1/1 or 3/3 values set above. For example, hmCode "0901" with
                ' Sutakgu "12" gives Ilto 1.1.
                If Microsoft.VisualBasic.Left(.hmCode, 2) = "09" And Val(.Sutakgu) > 0 Then
                    .Ilto = 1.1
                    .Haesu = 1
                End If

                If (Trim(Microsoft.VisualBasic.Left(.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(.hmCode, 2)) = "04") And Trim(.Yakgu) = "3" Then
                    ' Bunryu, Sungbun and gmCode were cleared above so that this lookup can fill
                    ' them.
                    Call yakgaSeekFromYs(sSutakgu, YR.Bunryu, YR.Sungbun, YR.gmCode)
                End If


                ' Etc4 stays "0" unless Yakgu is "1" with a non-blank yCode and no jk row matches
                ' it, which sets it to "1".
                .Etc4 = "0"
                If Trim(.Yakgu) = "1" And Trim(sSutakgu) <> "" Then
                    xSql = " SELECT jk_code FROM jk "
                    xSql += " WHERE jk_ycode = '" & Replace(sSutakgu, "'", "''") & "'"
                    xR = My_SELECT(myCon, xSql, WSREC.DBDir)
                    ' A match means the item already exists. It may be updated, then its jk_code
                    ' is mapped, and GoTo NextStep skips all inserts.
                    If xR.Rows.Count > 0 Then
                        If Microsoft.VisualBasic.Left(.hmCode, 2) = "09" And Val(.Sutakgu) > 0 Then
                            usql = " UPDATE ys SET "
                            ' Ilto is numeric, so Replace turns it into text first, for example
                            ' 1.1 into "1.1".
                            usql += " ys_ilto = '" & Replace(.Ilto, "'", "''") & "', "
                            usql += " ys_sutakgu = '" & Replace(.Sutakgu, "'", "''") & "', "
                            usql += " ys_yoyangno = '" & Replace(.Yoyangno, "'", "''") & "' "
                            usql += " WHERE ys_code = '" & Replace(Trim(xR.Rows(0)("jk_code") & ""), "'", "''") & "' "
                            Call My_EXECUTE(myCon, usql, WSREC.DBDir)

                            usql = " UPDATE jk SET "
                            usql += " jk_bogasan = '1', "
                            usql += " jk_jbgasan = '1', "
                            usql += " jk_sjgasan = '1' "
                            usql += " WHERE jk_code = '" & Replace(Trim(xR.Rows(0)("jk_code") & ""), "'", "''") & "' "
                            Call My_EXECUTE(myCon, usql, WSREC.DBDir)

                            usql = " UPDATE yj SET "
                            usql += " jk_bogasan = '1' "
                            usql += " WHERE ys_code = '" & Replace(Trim(xR.Rows(0)("jk_code") & ""), "'", "''") & "' "
                            Call My_EXECUTE(myCon, usql, WSREC.DBDir)
                        End If
                        ilsugas = Trim(xR.Rows(0)("jk_code") & "")
                        Call tempCodeTableInsert(nixCode, "", ilsugas)
                        xR.Dispose()
                        xR = Nothing
                        GoTo NextStep
                    End If
                    xR.Dispose()
                    xR = Nothing
                    .Etc4 = "1"
                End If

                .Jungji = ""
                ' "삭제-" is three characters and "(삭제)" four, so each Left length matches its
                ' prefix exactly.
                If Microsoft.VisualBasic.Left(nR.nmsR(5).nmK, 3) = "삭제-" Or Microsoft.VisualBasic.Left(nR.nmsR(5).nmK, 4) = "(삭제)" Then
                    Select Case Trim(.Yakgu)
                        Case "1"
                            .Jungji = nR.nmsR(5).Jk
                    End Select
                End If

                Call ysTableInsert(YR)
                ' Maps the source code to the newly made code, as the existing-row path above does
                ' with ilsugas.
                Call tempCodeTableInsert(nixCode, "", .Code)

                ' Slots are read from 5 downward, and the loop stops at the first blank Jk. If
                ' slot 4 is blank, only slot 5 is written, even when slots 3 to 1 are filled.
                For IKS As Integer = 5 To 1 Step -1
                    If Trim(nR.nmsR(IKS).Jk) = "" Then Exit For

                    ' The integer is stored as "0" in this String. With a deletion prefix and a
                    ' Yakgu outside 3, 4, 5, 7 and 8, the value stays "0".
                    bogasan = 0
                    If Microsoft.VisualBasic.Left(nR.nmsR(IKS).nmK, 3) = "삭제-" Or Microsoft.VisualBasic.Left(nR.nmsR(IKS).nmK, 4) = "(삭제)" Then
                        Select Case Trim(.Yakgu)
                            Case "3", "4", "5"
                                bogasan = "5"
                            Case "7", "8"
                                bogasan = "5"
                        End Select
                    ElseIf Microsoft.VisualBasic.Left(nR.nmsR(IKS).nmK, 4) = "비급여-" Then
                        bogasan = "3"
                    ElseIf Microsoft.VisualBasic.Left(nR.nmsR(IKS).nmK, 5) = "급여정지-" Then
                        bogasan = "3"
                    End If

                    jkR.Initialize()
                    jkR.Code = .Code
                    jkR.yCode = Trim(nR.nmsR(IKS).yCode)
                    jkR.Ymd = nR.nmsR(IKS).Jk
                    jkR.KorMyung = SqlStr(nR.nmsR(IKS).nmK, 0)
                    If Trim(jkR.KorMyung) = "" Then
                        ' When the Korean name is blank, the English name is used, and EngMyung
                        ' then copies whichever name was chosen.
                        jkR.KorMyung = SqlStr(nR.nmsR(IKS).nmE, 0)
                    End If
                    jkR.EngMyung = jkR.KorMyung
                    jkR.boGu = bogasan
                    jkR.jbGu = bogasan
                    jkR.sjGu = bogasan
                    jkR.BoGasan = sIpgumDay
                    jkR.JbGasan = jkR.BoGasan
                    jkR.SjGasan = jkR.BoGasan

                    ' Yakgu "1" prefers Price2, and other codes prefer Price1, each falling back
                    ' when the first price is zero. With Price1 "1200", Price2 "0" and Yakgu "1",
                    ' BoDanga becomes 1200.
                    If Trim(.Yakgu) = "1" Then
                        jkR.BoDanga = nR.nmsR(IKS).Price2
                        If Val(jkR.BoDanga) = 0 Then jkR.BoDanga = nR.nmsR(IKS).Price1
                    Else
                        jkR.BoDanga = nR.nmsR(IKS).Price1
                        If Val(jkR.BoDanga) = 0 Then jkR.BoDanga = nR.nmsR(IKS).Price2
                    End If

                    jkR.jbDanga = jkR.BoDanga
                    jkR.ilDanga = jkR.BoDanga

                    If (Trim(Microsoft.VisualBasic.Left(.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(.hmCode, 2)) = "04") And Trim(.Yakgu) = "3" Then
                        ' Fills Tejang and BoKDanga from the slot's yCode and date.
                        Call yakgaSeekFromJk(jkR.yCode, jkR.Ymd, jkR.Tejang, "", "", "", jkR.BoKDanga)
                    End If

                    Call jkTableInsert(jkR)
                    ' Only slot 5, the first one written, is linked to the ys record in yj.
                    If IKS = 5 Then Call yjTableInsert(YR, jkR)
                Next
            End If
        End With

' Reached both after a normal run and from the existing-jk path, so tR is released on both.
NextStep:
        tR.Dispose()
        tR = Nothing
    End Sub

    ''' <summary>
    ''' Returns gb_group from the first groupbase row that matches all four keys exactly, or an
    ''' empty string when no row matches.
    ''' </summary>
    Private Function groupSeekFromName(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, ByVal groupName As String) As String
        Dim Sql As String
        Dim xR As DataTable

        Sql = " SELECT gb_group FROM groupbase "
        Sql += " WHERE gb_section = '" & Replace(Section, "'", "''") & "' "
        Sql += " AND gb_gubun = '" & Replace(Gubun, "'", "''") & "' "
        Sql += " AND gb_index = '" & Replace(groupIndex, "'", "''") & "' "
        Sql += " AND gb_groupname = '" & Replace(groupName, "'", "''") & "' "
        xR = My_SELECT(myCon, Sql, WSREC.DBDir)

        If xR.Rows.Count < 1 Then
            groupSeekFromName = ""
        Else
            ' Appending "" turns a DBNull column into an empty string before Trim.
            groupSeekFromName = Trim(xR.Rows(0)("gb_group") & "")
        End If
    End Function

    ''' <summary>
    ''' Builds a groupBaseRecord from the given keys, group and l-level values and inserts it
    ''' through groupBaseTableInsert.
    ''' </summary>
    Private Sub groupBaseAdd(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, ByVal Group As String, ByVal groupName As String, Optional ByRef lGroup As String = "", Optional ByRef lGroupName As String = "", Optional ByRef mGroup As String = "", Optional ByRef mGroupName As String = "")
        Dim gR As groupBaseRecord

        gR = New groupBaseRecord
        ' Initialize runs before the fields are set, so any field not assigned below keeps its
        ' initialized value.
        gR.Initialize()
        gR.Section = Section
        gR.Gubun = Gubun
        gR.Index = groupIndex
        gR.Group = Group
        gR.groupName = groupName

        gR.lGroup = lGroup
        gR.lgroupName = lGroupName

        Call groupBaseTableInsert(gR)
    End Sub

End Class
