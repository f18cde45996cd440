' Converts one talmero row, read from the msCon connection by its code, into a ys item record and
' one jk record per filled slot of its nmsR array, and records the source-to-new code pairing
' through tempCodeTableInsert. Slot 5 of nmsR supplies the item-level fields and the first jk
' record, and the loop then walks down toward slot 1. Lookups and updates against jk, ys and yj go
' through the form's myCon and WSREC.DBDir. A groupbase lookup, a groupbase insert and two
' quote-escaping helpers support the inline SQL text these methods build.
Option Strict Off
Option Explicit On

Imports DevComponents.DotNetBar
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Data.SqlClient
Imports GrapeCity.Spreadsheet

Imports pelnodexCalculateStructure.modCalculate
Imports pelnodexModComRecord.modComRecord

Imports pelnodexModCommon.modCommon
Imports pelnodexModCommon.CommonConstants
Imports pelnodexModCommon.Win32API

Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports pelnodexVarSetup.modVariable
Imports System.Data.OracleClient
Imports VB = Microsoft.VisualBasic

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' nixCode picks the talmero row; with no matching row the method returns without writing
    ''' anything. The jk/ys side is read and written through myCon rather than msCon.
    ''' </summary>
    Private Sub yakSugaConvOne(ByVal msCon As SqlConnection, Optional ByVal nixCode As String = "")
        Dim AdoD1 As DataTable, AdoD2 As DataTable
        Dim SqlMst, SqlJk As String
        Dim mYsRec As YsRecord : mYsRec = New YsRecord
        Dim mJkRec As JkRecord : mJkRec = New JkRecord
        Dim mDrRec As nixTalmeroRecord : mDrRec = New nixTalmeroRecord

        Dim mBon, mRemark, mYScode As String
        Dim TempJkCode As String
        Dim My_SQL As String

        ' mBon starts empty and is passed ByRef to nixHmCodeSeek, so any value it returns there
        ' becomes the BoGasan/JbGasan/SjGasan of every jk record written below.
        mBon = "" : My_SQL = "" : TempJkCode = ""

        SqlMst = " SELECT * FROM talmero "
        SqlMst &= " WHERE code = '" & msSqlLiteral(nixCode) & "' "
        AdoD1 = MSSQL_SELECT(msCon, SqlMst, "")

        If AdoD1.Rows.Count < 1 Then
            AdoD1 = Nothing : Return
        End If
        mDrRec = nixTalmeroReadFromDr(AdoD1.Rows(0))
        ' The ys-level yCode, and the jk match below, come from slot 5 only, which the loop also
        ' treats as the current slot.
        mYScode = mDrRec.nmsR(5).yCode

        mYsRec.Initialize()
        mYsRec.Code = nixCodeMake(mDrRec.Code)
        mYsRec.Yakgu = mDrRec.Br4

        ' Everything that writes data sits inside the check that follows, so an empty hmCode
        ' converts nothing and only disposes AdoD1.
        mYsRec.hmCode = nixHmCodeSeek(mDrRec.Br1, mDrRec.Br3, mYsRec.Yakgu, mBon)

        If Trim(mYsRec.hmCode) <> "" Then
            mYsRec.Sutakgu = ""
            mYsRec.Yoyangno = ""
            ' Sutakgu and Yoyangno stay empty unless Br1 is 30 or 31, Br4 is below 2 and Unit is
            ' non-blank; dpCodeSeek then derives Sutakgu from the trimmed Unit.
            If mDrRec.Br1 = 30 Or mDrRec.Br1 = 31 Then
                If mDrRec.Br4 < 2 Then
                    If Trim(mDrRec.Unit) <> "" Then
                        mYsRec.Yoyangno = Trim(mDrRec.Unit)
                        mYsRec.Sutakgu = dpCodeSeek("01", mYsRec.Yoyangno, False)
                    End If
                End If
            End If

            mYsRec.Bunryu = ""
            mYsRec.Danwi = mDrRec.Unit
            mYsRec.DCode = ""

            If Trim(mYsRec.hmCode) = "0310" Then
                mYsRec.Ilto = 3
                mYsRec.Haesu = 3
                mYsRec.Day = 1
            Else
                mYsRec.Ilto = 1
                mYsRec.Haesu = 1
                mYsRec.Day = 1
            End If

            ' The two-character prefix of hmCode selects buCode, for example "0412" gives "02".
            ' Prefixes not listed leave buCode at whatever Initialize set.
            Select Case Microsoft.VisualBasic.Left(mYsRec.hmCode, 2)
                Case "03" : mYsRec.buCode = "01"
                Case "04" : mYsRec.buCode = "02"
                Case "06" : mYsRec.buCode = "04"
                Case "09" : mYsRec.buCode = "03"
                Case "10", "11", "12" : mYsRec.buCode = "05"
            End Select

            mYsRec.skCode = ""
            mYsRec.Yewe = ""

            ' The Yakgu test is a comparison against the text "3".
            If Microsoft.VisualBasic.Left(mYsRec.hmCode, 2) = "04" And Trim(mYsRec.Yakgu) >= "3" Then
                mYsRec.Yewe = "52"
            End If

            mYsRec.gmCode = ""
            mYsRec.Amp = ""

            mYsRec.DayCheck = 0
            mYsRec.HaesuCheck = 0
            mYsRec.Yongbup = ""
            mYsRec.Jobang = ""
            mYsRec.Chamgo = ""
            mYsRec.Sungbun = ""
            mYsRec.UserName = ""

            mYsRec.Minwg = 0
            mYsRec.Maxwg = 0
            mYsRec.Addwg = 0

            mYsRec.MinIlto = 0
            mYsRec.AddIlto = 0
            mYsRec.WeChk = ""
            mYsRec.Etc1 = ""
            mYsRec.Etc2 = ""
            mYsRec.Etc3 = "00000000000000"
            mYsRec.Jinchal = ""

            mYsRec.MaxIlto = 0

            mYsRec.Etc4 = "" : mYsRec.Etc5 = "" : mYsRec.Etc6 = ""

            mYsRec.Etc15 = ""

            ' This overrides the 1/1 daily values set above whenever a "09" item has a positive
            ' Sutakgu.
            If Microsoft.VisualBasic.Left(mYsRec.hmCode, 2) = "09" And Val(mYsRec.Sutakgu) > 0 Then
                mYsRec.Ilto = 1.1
                mYsRec.Haesu = 1
            End If

            ' For Yakgu "3" items under prefix "03" or "04", yakgaSeekFromYs fills Bunryu, Sungbun
            ' and gmCode through its arguments.
            If (Trim(Microsoft.VisualBasic.Left(mYsRec.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(mYsRec.hmCode, 2)) = "04") And Trim(mYsRec.Yakgu) = "3" Then
                yakgaSeekFromYs(mYScode, mYsRec.Bunryu, mYsRec.Sungbun, mYsRec.gmCode)
            End If

            ' Etc4 stays "0" unless a Yakgu "1" item finds no jk row for its yCode, in which case
            ' it becomes "1".
            mYsRec.Etc4 = "0"
            If Trim(mYsRec.Yakgu) = "1" And Trim(mYScode) <> "" Then
                SqlJk = " SELECT jk_code FROM jk "
                SqlJk &= " WHERE jk_ycode = '" & mySqlLiteral(mYScode) & "'"
                AdoD2 = My_SELECT(myCon, SqlJk, WSREC.DBDir)
                ' A jk row already exists for this yCode, so no new ys/jk rows are made. A "09"
                ' item with a positive Sutakgu first pushes its Ilto, Sutakgu and Yoyangno into
                ' that existing ys row and sets its surcharge flags to '1'. The mapping is then
                ' pointed at the existing jk_code.
                If AdoD2.Rows.Count > 0 Then
                    If Microsoft.VisualBasic.Left(mYsRec.hmCode, 2) = "09" And Val(mYsRec.Sutakgu) > 0 Then
                        My_SQL = " UPDATE ys SET "
                        My_SQL &= " ys_ilto = '" & mYsRec.Ilto & "', "
                        My_SQL &= " ys_sutakgu = '" & mySqlLiteral(mYsRec.Sutakgu) & "', "
                        My_SQL &= " ys_yoyangno = '" & mySqlLiteral(mYsRec.Yoyangno) & "' "
                        My_SQL &= " WHERE ys_code = '" & mySqlLiteral(Trim(AdoD2.Rows(0)("jk_code") & "")) & "' "
                        My_EXECUTE(myCon, My_SQL, WSREC.DBDir)

                        My_SQL = " UPDATE jk SET "
                        My_SQL &= " jk_bogasan = '1', "
                        My_SQL &= " jk_jbgasan = '1', "
                        My_SQL &= " jk_sjgasan = '1' "
                        My_SQL &= " WHERE jk_code = '" & mySqlLiteral(Trim(AdoD2.Rows(0)("jk_code") & "")) & "' "
                        My_EXECUTE(myCon, My_SQL, WSREC.DBDir)

                        My_SQL = " UPDATE yj SET "
                        My_SQL &= " jk_bogasan = '1' "
                        My_SQL &= " WHERE ys_code = '" & mySqlLiteral(Trim(AdoD2.Rows(0)("jk_code") & "")) & "' "
                        My_EXECUTE(myCon, My_SQL, WSREC.DBDir)
                    End If

                    TempJkCode = Trim(AdoD2.Rows(0)("jk_code") & "")
                    tempCodeTableInsert(nixCode, "", TempJkCode)
                    AdoD2.Dispose()
                    AdoD2 = Nothing
                    ' Jumps past the inserts straight to disposing AdoD1.
                    GoTo nixNext
                Else
                    AdoD2.Dispose()
                    AdoD2 = Nothing
                    mYsRec.Etc4 = "1"
                End If
            End If

            mYsRec.Jungji = ""

            ' A slot-5 name beginning with either marker prefix gives a Yakgu "1" item a Jungji
            ' equal to that slot's Jk value.
            If Microsoft.VisualBasic.Left(mDrRec.nmsR(5).nmK, 3) = "삭제-" Or Microsoft.VisualBasic.Left(mDrRec.nmsR(5).nmK, 4) = "(삭제)" Then
                Select Case Trim(mYsRec.Yakgu)
                    Case "1"
                        mYsRec.Jungji = mDrRec.nmsR(5).Jk
                End Select
            End If

            ' The ys row is written before the loop, and the mapping is recorded under the newly
            ' made code.
            ysTableInsert(mYsRec)
            tempCodeTableInsert(nixCode, "", mYsRec.Code)

            ' Slots run from 5 down to 1 and stop at the first empty Jk. If slot 4 is blank, only
            ' slot 5 becomes a jk record, even when slots 3 to 1 are filled.
            For i As Integer = 5 To 1 Step -1
                If Trim(mDrRec.nmsR(i).Jk) = "" Then Exit For
                ' Assigning 0 to the String leaves mRemark as "0" unless a name prefix below
                ' changes it. The first marker pair only sets "5" for Yakgu 3, 4, 5, 7 and 8.
                mRemark = 0

                If Microsoft.VisualBasic.Left(mDrRec.nmsR(i).nmK, 3) = "삭제-" Or Microsoft.VisualBasic.Left(mDrRec.nmsR(i).nmK, 4) = "(삭제)" Then
                    Select Case Trim(mYsRec.Yakgu)
                        Case "3", "4", "5" : mRemark = "5"
                        Case "7", "8" : mRemark = "5"
                    End Select
                ElseIf Microsoft.VisualBasic.Left(mDrRec.nmsR(i).nmK, 4) = "비급여-" Then
                    mRemark = "3"
                ElseIf Microsoft.VisualBasic.Left(mDrRec.nmsR(i).nmK, 5) = "급여정지-" Then
                    mRemark = "3"
                End If

                mJkRec.Initialize()
                mJkRec.Code = mYsRec.Code
                mJkRec.yCode = Trim(mDrRec.nmsR(i).yCode)
                mJkRec.Ymd = mDrRec.nmsR(i).Jk
                ' When the Korean name is empty after SqlStr, the English name is used instead,
                ' and that one value fills both KorMyung and EngMyung.
                mJkRec.KorMyung = SqlStr(mDrRec.nmsR(i).nmK, 0)
                If Trim(mJkRec.KorMyung) = "" Then mJkRec.KorMyung = SqlStr(mDrRec.nmsR(i).nmE, 0)
                mJkRec.EngMyung = mJkRec.KorMyung
                mJkRec.boGu = mRemark
                mJkRec.jbGu = mRemark
                mJkRec.sjGu = mRemark

                mJkRec.BoGasan = mBon
                mJkRec.JbGasan = mJkRec.BoGasan
                mJkRec.SjGasan = mJkRec.BoGasan

                ' Yakgu "1" prefers Price2 and falls back to Price1 when Price2 is zero. Every
                ' other Yakgu prefers Price1 and falls back to Price2. The chosen price is then
                ' copied to all three unit prices.
                If Trim(mYsRec.Yakgu) = "1" Then
                    mJkRec.BoDanga = mDrRec.nmsR(i).Price2
                    If Val(mJkRec.BoDanga) = 0 Then
                        mJkRec.BoDanga = mDrRec.nmsR(i).Price1
                    End If
                Else
                    mJkRec.BoDanga = mDrRec.nmsR(i).Price1
                    If Val(mJkRec.BoDanga) = 0 Then
                        mJkRec.BoDanga = mDrRec.nmsR(i).Price2
                    End If
                End If
                mJkRec.jbDanga = mJkRec.BoDanga
                mJkRec.ilDanga = mJkRec.BoDanga

                If (Trim(Microsoft.VisualBasic.Left(mYsRec.hmCode, 2)) = "03" Or Trim(Microsoft.VisualBasic.Left(mYsRec.hmCode, 2)) = "04") And Trim(mYsRec.Yakgu) = "3" Then
                    ' Uses this slot's yCode and date to fill Tejang and BoKDanga through its
                    ' arguments, under the same prefix and Yakgu rule used for yakgaSeekFromYs.
                    yakgaSeekFromJk(mJkRec.yCode, mJkRec.Ymd, mJkRec.Tejang, "", "", "", mJkRec.BoKDanga)
                End If

                jkTableInsert(mJkRec)
                ' Only the slot-5 jk record is linked to the ys item in yj.
                If i = 5 Then yjTableInsert(mYsRec, mJkRec)

            Next
        End If
' Reached both after a normal pass and by the GoTo when an existing jk code was reused.
nixNext:
        AdoD1.Dispose()
        AdoD1 = Nothing
    End Sub

    Private Function groupSeekFromName(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, ByVal groupName As String) As String
        '// 분류명으로 groupcode를 seek
        Dim SqlMst As String
        Dim AdoD As DataTable

        ' All four values must match exactly. With several matches the first row returned is used,
        ' and with none the result is "".
        SqlMst = " SELECT gb_group FROM groupbase "
        SqlMst &= " WHERE gb_section = '" & mySqlLiteral(Section) & "' "
        SqlMst &= " AND gb_gubun = '" & mySqlLiteral(Gubun) & "' "
        SqlMst &= " AND gb_index = '" & mySqlLiteral(groupIndex) & "' "
        SqlMst &= " AND gb_groupname = '" & mySqlLiteral(groupName) & "' "
        AdoD = My_SELECT(myCon, SqlMst, WSREC.DBDir)
        If AdoD.Rows.Count < 1 Then
            groupSeekFromName = ""
        Else
            groupSeekFromName = Trim(AdoD.Rows(0)("gb_group") & "")
        End If
    End Function

    ''' <summary>
    ''' Copies the given values into a fresh groupBaseRecord and inserts it through
    ''' groupBaseTableInsert, with no duplicate check. The ByRef arguments are only read.
    ''' </summary>
    Private Sub groupBaseAdd(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, ByVal Group As String, ByVal groupName As String, Optional ByRef lGroup As String = "", Optional ByRef lGroupName As String = "", Optional ByRef mGroup As String = "", Optional ByRef mGroupName As String = "")
        Dim mGroupBaseRec As groupBaseRecord : mGroupBaseRec = New groupBaseRecord

        mGroupBaseRec.Initialize()

        mGroupBaseRec.Section = Section
        mGroupBaseRec.Gubun = Gubun
        mGroupBaseRec.Index = groupIndex
        mGroupBaseRec.Group = Group
        mGroupBaseRec.groupName = groupName
        mGroupBaseRec.lGroup = lGroup
        mGroupBaseRec.lgroupName = lGroupName

        groupBaseTableInsert(mGroupBaseRec)

        Return
    End Sub

    Private Function mySqlLiteral(ByVal value As Object) As String
        ' Doubles backslashes before doubling single quotes, for text sent through myCon. Null or
        ' Nothing becomes "" through the concatenation.
        Return Replace(Replace(value & "", "\", "\\"), "'", "''")
    End Function

    Private Function msSqlLiteral(ByVal value As Object) As String
        ' Doubles single quotes only, for text sent through msCon, for example O'Neil becomes
        ' O''Neil.
        Return Replace(value & "", "'", "''")
    End Function

End Class
