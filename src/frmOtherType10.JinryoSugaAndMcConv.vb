' Migrates prescription-bundle and fee data from a SQL Server source into the local MySQL tables,
' while reporting progress on the owning form's sub label and bar. jinryoSugaConv walks the
' distinct prescribed main codes and converts each one through yakSugaConvOne. mcConv empties mc,
' mce and mcc and rebuilds them from source bundles and conditions. For each bundle, mcConvSub
' first writes the note lines, and the prescription lines are numbered after them.
' groupSeekFromName and groupBaseAdd read and write groupbase rows through myCon.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevComponents.DotNetBar
Imports System.Data.SqlClient
Imports GrapeCity.Spreadsheet
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord
Imports pelnodexVarSetup.varSetupMod
Imports pelnodexModCommon.modCommon
Imports milaVia.modOtherStructure
Imports milaVia.modOtherConversion

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm


    ''' <summary>
    ''' Converts each distinct main code once. Because the query sorts by maincd and then unioncd,
    ''' rows that repeat a main code under several union codes sit next to each other, and prevMain
    ''' collapses them into a single yakSugaConvOne call.
    ''' </summary>
    Private Sub jinryoSugaConv(ByVal msCon As SqlConnection)
        Dim dtx As DataTable = Nothing
        Dim strSQL As String
        Dim Vals As String
        Dim iCnt As Integer
        Dim i As Integer = 0
        Dim prevMain As String = ""

        strSQL = " SELECT DISTINCT maincd, unioncd FROM mdh_prescribe "
        strSQL = strSQL + " ORDER BY maincd ASC, unioncd ASC "
        dtx = modCommon.MSSQL_SELECT(msCon, strSQL, "")
        ' An empty source leaves the progress bar and labels untouched.
        If dtx.Rows.Count < 1 Then
            dtx = Nothing
            Exit Sub
        End If
        iCnt = dtx.Rows.Count

        For Each tmpROW As DataRow In dtx.Rows
            Application.DoEvents()
            i = i + 1
            Vals = Trim(tmpROW("maincd") & "")
            Dim ucode = Trim(tmpROW("unioncd") & "")
            ' Main codes of exactly three characters that start with "G" are never converted here.
            ' Such a code also does not reset prevMain, so the comparison is still against the
            ' last converted code.
            If Not (Microsoft.VisualBasic.Left(Vals, 1) = "G" And Len(Vals) = 3) Then
                If Trim(prevMain) <> Trim(Vals) Then
                    prevMain = Trim(Vals)
                    Call yakSugaConvOne(msCon, Vals, "")

                    motherForm.lblInfoSub.Text = "진료내역 약수가 변환 => 약수가코드:" & Vals
                End If
            End If

            With motherForm.barSub
                ' The percentage is built from the row count and not from distinct codes, so it
                ' reaches 100 on the last row even when most rows were skipped. For example, row
                ' 50 of 200 gives 25.
                .Value = CLng((i / iCnt) * 100)
                .Text = .Value & " %"
            End With
        Next tmpROW
        dtx.Dispose()
        dtx = Nothing
    End Sub

    ''' <summary>
    ''' Returns the trimmed gb_group of the first groupbase row that matches all four keys, or an
    ''' empty string when no row matches. Each value is passed through MySqlHelper.EscapeString
    ''' before it is placed in the quoted literals.
    ''' </summary>
    Private Function groupSeekFromName(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, ByVal groupName As String) As String
        Dim rtnVAL As String
        Dim dtx As DataTable = Nothing
        Dim strSQL As String = " SELECT gb_group FROM groupbase "
        strSQL = strSQL + " WHERE gb_section = '" + MySqlHelper.EscapeString(Section & "") + "' "
        strSQL = strSQL + " AND gb_gubun = '" + MySqlHelper.EscapeString(Gubun & "") + "' "
        strSQL = strSQL + " AND gb_index = '" + MySqlHelper.EscapeString(groupIndex & "") + "' "
        strSQL = strSQL + " AND gb_groupname = '" + MySqlHelper.EscapeString(groupName & "") + "' "
        dtx = My_SELECT(myCon, strSQL, WSREC.DBDir)
        If dtx.Rows.Count < 1 Then
            rtnVAL = ""
        Else
            rtnVAL = Trim(dtx.Rows(0)("gb_group") & "")
        End If
        Return rtnVAL
    End Function
    ''' <summary>
    ''' Builds a groupBaseRecord from the section, gubun, index, group and name plus the optional
    ''' lGroup and lGroupName, then inserts it through groupBaseTableInsert.
    ''' </summary>
    Private Sub groupBaseAdd(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, _
                             ByVal Group As String, ByVal groupName As String, _
                             Optional ByRef lGroup As String = "", Optional ByRef lGroupName As String = "", _
                             Optional ByRef mGroup As String = "", Optional ByRef mGroupName As String = "")
        Dim sgbR As New groupBaseRecord
        sgbR.Initialize()
        sgbR.Section = Section
        sgbR.Gubun = Gubun
        sgbR.Index = groupIndex
        sgbR.Group = Group
        sgbR.groupName = groupName
        sgbR.lGroup = lGroup
        sgbR.lgroupName = lGroupName

        groupBaseTableInsert(sgbR)
    End Sub

    ''' <summary>
    ''' Rebuilds the bundle tables. An mc header row is written for each bundle code, followed by
    ''' its mce lines. After all bundles, each source condition is written as an mc row paired with
    ''' a single mcc row.
    ''' </summary>
    Private Sub mcConv(ByVal msCon As SqlConnection)
        Dim dtx As DataTable = Nothing
        Dim strSQL As String
        Dim mcR As modComRecord.mcRecord
        mcR = New modComRecord.mcRecord
        Dim mceR As modComRecord.mceRecord
        mceR = New modComRecord.mceRecord
        Dim mccR As modComRecord.mccRecord
        mccR = New modComRecord.mccRecord
        Dim Ucnt As Integer = 0
        Dim bundCD As String
        Dim presCD As String
        Dim bundName As String
        Dim ipsu As Double
        Dim bundCH As Integer
        Dim userID As String
        Dim coding1 As String
        Dim coding2 As String
        Dim Cnts As Integer
        Dim GG As String
        Dim PrevBund As String = ""
        Dim hContentStyle As String
        Dim wysR As clsCalculateStructure.wysRecord
        wysR = New clsCalculateStructure.wysRecord
        Dim oClass As Object
        oClass = Nothing

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        strSQL = ""
        ' The three target tables are emptied before the source is checked, so an empty
        ' bs_bundlepres leaves them empty.
        strSQL = " DELETE FROM mc "
        Call My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        strSQL = " DELETE FROM mce "
        Call My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        strSQL = " DELETE FROM mcc "
        Call My_EXECUTE(myCon, strSQL, WSREC.DBDir)

        strSQL = " SELECT * FROM bs_bundlepres "
        strSQL = strSQL + " ORDER BY bundcd ASC, bundch ASC "
        dtx = MSSQL_SELECT(msCon, strSQL, "")
        If dtx.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", vbInformation, "가 나 다 시 스 템 (주)")
            dtx = Nothing
            Exit Sub
        End If

        ' The fee calculator is loaded by reflection and called late-bound, which relies on Option
        ' Strict Off. It stays in use for the whole loop and is released afterwards.
        oClass = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        Dim iCnt As Integer = dtx.Rows.Count
        Dim i As Integer = 0
        For Each tmprow As DataRow In dtx.Rows
            Application.DoEvents()
            i = i + 1
            bundCD = Trim(tmprow("BundCD") & "")
            presCD = Trim(tmprow("PresCD") & "")
            bundName = GetStr(Trim(tmprow("BundName") & ""), 0)
            ipsu = Val(Trim(tmprow("PresQty") & ""))
            bundCH = tmprow("BundCH") & ""
            userID = Trim(tmprow("Scruse") & "")
            coding1 = Trim(tmprow("BundCD1") & "")
            coding2 = Trim(tmprow("BundCD2") & "")
            Cnts = Val(Trim(tmprow("PresCnt") & ""))
            GG = Microsoft.VisualBasic.Left(Trim(tmprow("BundGubun") & ""), 2)

            ' The sort by bundcd keeps every line of a bundle together, so a header is written
            ' only when the code changes. The first two characters of BundGubun pick the HmCode
            ' (01→07, 02→08, 03→01, 04→03, 05→05), and anything else gives 99.
            If Trim(PrevBund) <> Trim(bundCD) Then
                hContentStyle = "99"
                Select Case Trim(GG)
                    Case "01"
                        hContentStyle = "07"
                    Case "02"
                        hContentStyle = "08"
                    Case "03"
                        hContentStyle = "01"
                    Case "04"
                        hContentStyle = "03"
                    Case "05"
                        hContentStyle = "05"
                End Select

                mcR.Initialize()
                ' Numeric bundle codes get a "GR" prefix, so "123" becomes "GR123". Non-numeric
                ' codes are kept as they are.
                mcR.Code = If(IsNumeric(bundCD), "GR" & bundCD, bundCD)
                mcR.Jinchal = "00"
                mcR.HmCode = hContentStyle
                mcR.Myung = bundName
                mcR.grpCheck = "0"
                Call mcTableInsert(mcR)

                ' Ucnt restarts at the number of note lines that mcConvSub wrote. With two notes,
                ' the first prescription line of the bundle gets Dup 3.
                Ucnt = mcConvSub(msCon, mcR, bundCD)
                PrevBund = bundCD
            End If

            Ucnt = Ucnt + 1

            mceR.Initialize()
            mceR.Code = mcR.Code
            mceR.Index = "A"
            mceR.Dup = Ucnt
            mceR.ysCode = kcomCodeMake(presCD, 0, "")
            ' For G codes the quantity is folded into the code and the daily amount is then reset
            ' to 1. For a three-character code, quantity 5 appends "05" to the first three
            ' characters. For a four-character code, quantity 2 appends "2" to the first four.
            If Microsoft.VisualBasic.Left(presCD, 1) = "G" Then
                If Len(presCD) = 3 Then
                    mceR.ysCode = Microsoft.VisualBasic.Left(mceR.ysCode, 3) & Format(ipsu, "00")
                    ipsu = 1
                ElseIf Len(presCD) = 4 Then
                    mceR.ysCode = Microsoft.VisualBasic.Left(mceR.ysCode, 4) & CStr(ipsu)
                    ipsu = 1
                End If
            End If
            mceR.Gupyeo = ""
            ' The fee is looked up for today's date. An empty hCode means the code was not found,
            ' so that code is converted from the old system and read again.
            wysR = oClass.ysReadFromCode(mceR.ysCode, Format(Now(), "yyyyMMdd"), "04", mceR.Gupyeo)
            If Trim(wysR.hCode) = "" Then
                Call yakSugaConvOne(msCon, presCD, "")
                wysR = oClass.ysReadFromCode(mceR.ysCode, Format(Now(), "yyyyMMdd"), "04", mceR.Gupyeo)
            End If

            mceR.ilto = CStr(ipsu)
            mceR.chongto = "1"
            mceR.Haesu = CStr(Cnts)
            ' A zero or non-numeric quantity or count is stored as 1 rather than 0.
            If Val(mceR.ilto) = 0 Then mceR.ilto = CStr(1)
            If Val(mceR.Haesu) = 0 Then mceR.Haesu = CStr(1)

            ' Sutakgu is compared as a string, so any value sorting after "00", such as "01", sets
            ' the daily amount to 1.1 for hCode "09".
            If Trim(wysR.hCode) = "09" And (Trim(wysR.Sutakgu) > "00") Then
                mceR.ilto = CStr(1.1)
            End If
            Call mceTableInsert(mceR)

            ' The label shows the position in source rows, for example "(3/40)", together with the
            ' current bundle code, its name and the built fee code.
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & i & "/" & iCnt & ")  => 코드:" & mcR.Code & " 묶음명칭:" & mcR.Myung & " 약수가코드:" & mceR.ysCode

            With motherForm.barSub
                .Value = CLng((i / iCnt) * 100)
                .Text = .Value & " %"
            End With
        Next tmprow
        dtx = Nothing
        oClass = Nothing

        ' Each condition becomes an mc code "CON-" plus its cnt, so cnt 7 gives "CON-7" with
        ' HmCode 98. It also gets one mcc row with Gubun "A" and Dup 1 that carries the same name.
        strSQL = " SELECT * FROM bs_condition "
        strSQL = strSQL + " ORDER BY cnt ASC "
        dtx = MSSQL_SELECT(msCon, strSQL, "")
        If dtx.Rows.Count > 0 Then
            For Each tmpROW As DataRow In dtx.Rows
                Dim Gubun As Integer = tmpROW("cnt")
                Dim myeong = GetStr(Trim(tmpROW("condition") & ""), 0)
                Dim juyogubun = GetStr(Trim(tmpROW("shortname") & ""), 0)

                mcR.Initialize()
                mcR.Code = "CON" & "-" & CStr(Gubun)
                mcR.Jinchal = "00"
                mcR.HmCode = 98
                mcR.Myung = myeong
                mcR.grpCheck = "0"
                Call mcTableInsert(mcR)

                mccR.Initialize()
                mccR.mcCode = mcR.Code
                mccR.Gubun = "A"
                mccR.Dup = CStr(1)
                mccR.Myung = myeong
                Call mccTableInsert(mccR)
            Next
        End If

        ' The condition table is disposed here. The bundle DataTable was only set to Nothing
        ' earlier.
        dtx.Dispose()
        dtx = Nothing
    End Sub

    ''' <summary>
    ''' Writes the extra order lines of one bundle as mce rows that have no fee code and carry
    ''' ordername as Chamgo. Dup runs from 1 in ordercnt order, and the number of rows written is
    ''' returned, which is 0 when none exist.
    ''' </summary>
    Private Function mcConvSub(ByVal msCon As SqlConnection, ByVal mcR As modComRecord.mcRecord, ByVal bundCD As String) As Integer
        Dim dtx As DataTable = Nothing
        Dim strSQL As String
        Dim cnt As Integer = 0
        Dim mceR As modComRecord.mceRecord
        mceR = New modComRecord.mceRecord

        strSQL = " SELECT * FROM bs_bundleaddorder "
        ' Single quotes in the bundle code are doubled before it goes into the SQL literal.
        strSQL = strSQL + " WHERE bundcd = '" & Replace(bundCD & "", "'", "''") & "' "
        strSQL = strSQL + " ORDER BY bundcd ASC, ordercnt ASC "
        dtx = modCommon.MSSQL_SELECT(msCon, strSQL, "")
        If dtx.Rows.Count > 0 Then
            For Each tmpROW As DataRow In dtx.Rows
                bundCD = Trim(tmpROW("BundCD") & "")
                Dim bundName = GetStr(Trim(tmpROW("BundName") & ""), 0)
                Dim dupCnt As Integer = tmpROW("ordercnt")
                Dim chamgo As String = GetStr(Trim(tmpROW("ordername") & ""), 0)
                Dim coding1 = Trim(tmpROW("BundCD1") & "")
                Dim coding2 = Trim(tmpROW("BundCD2") & "")
                Dim Gubun = Microsoft.VisualBasic.Left(Trim(tmpROW("BundGubun") & ""), 2)

                cnt = cnt + 1

                mceR.Initialize()
                ' Every note line is attached to the header code that mcConv already built,
                ' including any "GR" prefix, and not to the raw bundle code.
                mceR.Code = mcR.Code
                mceR.Index = "A"
                mceR.Dup = cnt
                mceR.ysCode = ""
                mceR.Chamgo = chamgo

                Call mceTableInsert(mceR)
            Next
        End If
        dtx = Nothing

        Return cnt
    End Function
End Class
