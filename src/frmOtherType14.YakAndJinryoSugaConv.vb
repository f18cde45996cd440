' Converts rows of the SQL Server table tb_수가 (read through msCon) into ys, jk and yj records in
' the myCon database, as part of the frmOtherType14 form. yakSugaConv walks every tb_수가 row
' grouped by 수가코드 and passes each group's 수가_ID list to yakSugaConvOne. jinryoSugaConv walks the
' distinct maincd values of mdh_prescribe and passes each code alone, so rows are then looked up
' by code. yakSugaConvOne maps each source row to a YsRecord and a JkRecord and inserts them, or
' links the row through sugaAdd when a matching jk entry already exists. Progress goes to
' motherForm.barSub and lblInfoSub, and Application.DoEvents keeps the form responsive during the
' long loops.
Imports System.Runtime.InteropServices
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord
Imports pelnodexModComRecord.modComRecord
Imports pelnodexCalculateStructure.modCalculateStructure
Imports pelnodexVarSetup.modVarSetup
Imports System.Data.SqlClient
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports pelnodexCalculateStructure
Imports System.Data.OracleClient
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType14
    Inherits DevComponents.DotNetBar.OfficeForm

    Private Sub ysTableAlter(ysTbl As String)
        ' Adds an index on ys_etc15, the column yakSugaConvOne fills with the source 수가코드. Any
        ' error is swallowed, such as MySQL rejecting a duplicate index name when this runs a
        ' second time.
        On Error Resume Next
        Dim SQL As String = " ALTER TABLE ys "
        SQL = SQL & " ADD INDEX ysconvindex ( ys_etc15 ) "
        My_EXECUTE(myCon, SQL, WSREC.DBDir)
        On Error GoTo 0
    End Sub
    Private Sub yakSugaConv(ByVal msCon As SqlConnection)
        Dim msSQL As String
        Dim msTable As DataTable
        Dim stdCount As Integer
        Dim I As Integer
        Dim sugaCode As String = ""
        Dim sugaName As String = ""
        Dim upCode As String = ""
        Dim upSugaId As Integer
        Dim pSugaIds As String = ""

        ' Clears the progress display before the run; every path through the loop below rewrites
        ' the bar and lblInfoSub.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "ys", True)    '약수가 table점검
        Call TableExist(myCon, "", WSREC.DBDir, "jk", True)    '단수가 table점검
        Call TableExist(myCon, "", WSREC.DBDir, "yj", True)    '약수가별용량 table점검

        ' Sorting by code and then ID puts all rows of one 수가코드 next to each other, which the
        ' grouping loop below depends on.
        msSQL = " Select 수가_ID, 수가코드 FROM tb_수가 "
        msSQL = msSQL & " ORDER BY 수가코드 ASC, 수가_ID "
        msTable = MSSQL_SELECT(msCon, msSQL, "")
        If msTable.Rows.Count < 1 Then
            msTable.Dispose()
            msTable = Nothing
            Exit Sub
        End If
        stdCount = msTable.Rows.Count
        For Each msRow As DataRow In msTable.Rows
            Application.DoEvents()
            I = I + 1
            upSugaId = msRow("수가_ID")
            sugaCode = RTrim(msRow("수가코드") & "")
            motherForm.lblInfoSub.Text = "약수가 변환 (" & I & "/" & stdCount & ")  => 약수가코드:" & sugaCode & " "

            ' Collects consecutive IDs that share a trimmed code and flushes the group when the
            ' code changes. For rows (A,5),(A,7),(B,2), this calls yakSugaConvOne("A","5, 7") on
            ' reaching B, and the final group ("B","2") is flushed after the loop. A blank first
            ' code matches the initial empty upCode, so it is grouped under "".
            If Trim(upCode) <> Trim(sugaCode) Then
                If Trim(pSugaIds) <> "" Then
                    yakSugaConvOne(msCon, upCode, pSugaIds)
                End If
                upCode = sugaCode
                pSugaIds = ""
            End If
            pSugaIds = If(Trim(pSugaIds) = "", upSugaId, pSugaIds & ", " & upSugaId)

            With motherForm.barSub
                ' For example, row 1 of 3 gives 33.33, which CLng rounds to 33 percent.
                .Value = CLng((I / stdCount) * 100)
                .Text = .Value & " %"
            End With
        Next
        ' The last group is never followed by a code change inside the loop, so it has to be
        ' flushed here.
        If Trim(pSugaIds) <> "" Then
            yakSugaConvOne(msCon, upCode, pSugaIds)
        End If
        MsgBox("약수가코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 상 사 (주)")
    End Sub

    Private Sub yakSugaConvOne(ByVal msCon As SqlConnection, Optional ByVal muCode As String = "", Optional ByVal 수가_IDs As String = "")
        Dim msSQL As String
        Dim msTable As DataTable
        Dim sSeq As String
        Dim sName As String
        Dim sGubun As String
        Dim sIns As String
        Dim sJongcd As String
        Dim sSutakgu As String
        Dim dBon As Double
        Dim dIll As Double
        Dim sPoint As Double
        Dim JepCode As String = ""
        Dim BbGubun As String
        Dim yRecord As modComRecord.YsRecord = Nothing
        Dim jRecord As modComRecord.JkRecord = Nothing

        ' With an ID list, the rows are selected by a literal IN list. Without one, they are
        ' selected by 수가코드 through a bound parameter. In both cases the oldest 적용일자 is inserted
        ' first.
        msSQL = " SELECT * FROM tb_수가 "
        If Trim(수가_IDs) <> "" Then
            msSQL = msSQL & " WHERE 수가_ID IN ( " & 수가_IDs & " ) "
            msSQL = msSQL & " ORDER BY 적용일자 ASC "
            msTable = MSSQL_SELECT(msCon, msSQL, "")
        Else
            msSQL = msSQL & " WHERE 수가코드 = @muCode "
            msSQL = msSQL & " ORDER BY 적용일자 ASC "
            msTable = msSelectByValue(msCon, msSQL, "@muCode", muCode)
        End If
        If msTable.Rows.Count < 1 Then
            msTable = Nothing
            Exit Sub
        End If
        For Each msRow As DataRow In msTable.Rows
            Application.DoEvents()
            sName = Trim(msRow("명칭") & "")
            sGubun = Trim(msRow("항목구분") & "")
            sIns = Trim(msRow("ins코드") & "")
            JepCode = Trim(msRow("특정코드") & "")
            sSutakgu = Trim(msRow("수탁구분") & "")


            dBon = msRow("보험단가")
            dIll = msRow("일반단가")
            sPoint = Val(Trim(msRow("점수") & ""))

            BbGubun = "0"
            ' A 특정코드 of BB in any letter case sets gubun "3", and everything else sets "0". The
            ' value later feeds boGu, jbGu and sjGu.
            Select Case UCase(JepCode)
                Case "BB"
                    BbGubun = "3"
                Case Else
            End Select


            yRecord.Initialize()
            yRecord.Code = muCodeMake(muCode)
            yRecord.Yakgu = Trim(msRow("ins구분") & "")
            yRecord.hmCode = muHmcodeSeek(Trim(msRow("구분코드") & ""), JepCode, yRecord.Yakgu)
            ' Rows for which muHmcodeSeek gives no hmCode are skipped completely, so nothing is
            ' written to ys, jk or yj for them.
            If Trim(yRecord.hmCode) = "" Then Continue For
            yRecord.Sutakgu = ""
            yRecord.Yoyangno = ""
            ' 수탁구분 is compared as a string, so "1" and "2" pass while "" and "0" do not. Only
            ' hmCode values starting with "09" take the 수탁 institution number and its dpCodeSeek
            ' code.
            If (Microsoft.VisualBasic.Left(yRecord.hmCode, 2) = "09") And (Trim(msRow("수탁구분") & "") >= "1") Then
                yRecord.Yoyangno = Trim(msRow("수탁기관번호") & "")
                yRecord.Sutakgu = If(Trim(yRecord.Yoyangno) <> "", dpCodeSeek("01", yRecord.Yoyangno, True), "")
            End If
            yRecord.Bunryu = Trim(msRow("분류번호") & "")
            yRecord.Danwi = ""
            yRecord.DCode = ""

            If Trim(yRecord.hmCode) = "0310" Then
                yRecord.Ilto = 3
                yRecord.Haesu = 3
                yRecord.Day = 1
            Else
                yRecord.Ilto = 1
                yRecord.Haesu = 1
                yRecord.Day = 1
            End If

            ' Maps the two-character hmCode prefix to buCode. Prefixes not listed keep whatever
            ' value Initialize gave buCode.
            Select Case Microsoft.VisualBasic.Left(yRecord.hmCode, 2)
                Case "03"
                    yRecord.buCode = "01"
                Case "04"
                    yRecord.buCode = "02"
                Case "06"
                    yRecord.buCode = "04"
                Case "09"
                    yRecord.buCode = "03"
                Case "10", "11", "12"
                    yRecord.buCode = "05"
            End Select
            yRecord.skCode = ""
            yRecord.Yewe = Trim(msRow("예외코드") & "")
            ' The string comparison clears empty values, values below "1" such as "0", and the
            ' value "99".
            If (Trim(yRecord.Yewe) < "1") Or (Trim(yRecord.Yewe) = "99") Then
                yRecord.Yewe = ""
            End If
            yRecord.gmCode = ""
            yRecord.Amp = ""
            yRecord.DayCheck = 0
            yRecord.HaesuCheck = 0
            yRecord.Yongbup = ""
            yRecord.Jobang = ""
            yRecord.Chamgo = ""
            yRecord.Sungbun = ""
            yRecord.UserName = ""
            yRecord.Minwg = 0
            yRecord.Maxwg = 0
            yRecord.Addwg = 0
            yRecord.MinIlto = 0
            yRecord.AddIlto = 0
            yRecord.WeChk = ""
            yRecord.Etc1 = ""
            yRecord.Etc2 = ""
            yRecord.Etc3 = "00000000000000"
            yRecord.Jinchal = ""
            yRecord.MaxIlto = 0
            yRecord.Etc4 = ""
            yRecord.Etc5 = ""
            yRecord.Etc6 = ""
            ' Stores the source code so converted ys rows can be matched back to their tb_수가 code.
            yRecord.Etc15 = muCode
            yRecord.Jungji = Replace(Trim(msRow("비적용일자") & ""), "-", "")


            ' For a "09" item that has a nonzero Sutakgu, the dose becomes 1.1 by 1. sGubun is
            ' forced to "1", and this later becomes every Gasan flag of the jk record or goes to
            ' sugaAdd.
            If (Microsoft.VisualBasic.Left(yRecord.hmCode, 2) = "09") And (Val(yRecord.Sutakgu) > 0) Then
                yRecord.Ilto = 1.1
                yRecord.Haesu = 1
                sGubun = "1"
            End If
            If ((Trim(Microsoft.VisualBasic.Left(yRecord.hmCode, 2)) = "03") Or (Trim(Microsoft.VisualBasic.Left(yRecord.hmCode, 2)) = "04")) And (Trim(yRecord.Yakgu) = "3") Then
                Call yakgaSeekFromYs(sIns, yRecord.Bunryu, yRecord.Sungbun, yRecord.gmCode)
            End If
            yRecord.Etc4 = "0"
            ' When jk already holds a master row whose code equals its own ycode for this ins코드,
            ' the row is added through sugaAdd. Continue For then skips the ys, jk and yj inserts,
            ' so that master is not duplicated.
            If (Trim(yRecord.Yakgu) = "1") And (Trim(sIns) <> "") Then
                msSQL = " SELECT jk_code FROM jk "
                msSQL = msSQL & " WHERE jk_code = jk_ycode "
                msSQL = msSQL & " AND jk_ycode = '" & MySqlHelper.EscapeString(sIns) & "'"
                If My_SELECT(myCon, msSQL, WSREC.DBDir).Rows.Count > 0 Then
                    Call sugaAdd(yRecord.Code, sIns, yRecord.Sutakgu, yRecord.Yoyangno, "", sGubun, yRecord.Ilto, yRecord.Haesu, yRecord.Day)
                    Continue For
                End If
            End If

            ' Prices default to 보험단가 and 일반단가. When Yakgu sorts below "3", a nonzero 점수 replaces
            ' both prices: Yakgu "1" with 점수 45.5 gives BoDanga, JbDanga and ilDanga of 45.5. A
            ' zero 점수 (Val also gives 0 for non-numeric text) keeps the prices and sets Etc4 to
            ' "1".
            Dim useSdanga As Double = dBon
            Dim useSilDanga As Double = dIll
            If Trim(yRecord.Yakgu) < "3" Then
                If sPoint = 0 Then
                    yRecord.Etc4 = "1"
                Else
                    useSdanga = sPoint
                    useSilDanga = sPoint
                End If
            End If
            ' The ys row is written first. The jk and yj records below are then built from the
            ' same yRecord values.
            Call ysTableInsert(yRecord)
            jRecord.Initialize()
            jRecord.Code = Trim(yRecord.Code)
            ' Dashes are removed from the date, so "YYYY-MM-DD" becomes "YYYYMMDD". The same is
            ' done for Jungji above.
            jRecord.Ymd = Replace(Trim(msRow("적용일자") & ""), "-", "")
            jRecord.yCode = sIns
            jRecord.KorMyung = SqlStr(sName, 0)
            jRecord.EngMyung = Trim(jRecord.KorMyung)
            jRecord.Tejang = 0
            jRecord.boGu = BbGubun
            jRecord.jbGu = BbGubun
            jRecord.sjGu = BbGubun
            jRecord.BoGasan = sGubun
            jRecord.JbGasan = sGubun
            jRecord.SjGasan = sGubun
            jRecord.GhCheck = ""
            jRecord.Smcheck = ""
            jRecord.NaiCheck = ""
            jRecord.Xraycheck = ""
            jRecord.MaCheck = ""
            jRecord.yCodeCheck = ""
            jRecord.BoDanga = useSdanga
            jRecord.BoKDanga = 0
            jRecord.Bosdanga = 0
            jRecord.jbDanga = useSdanga
            jRecord.Jbkdanga = 0
            jRecord.Jbsdanga = 0
            jRecord.ilDanga = useSilDanga
            jRecord.NoinCheck = ""
            jRecord.Extend = ""
            jRecord.Daeche = ""
            jRecord.UserName = ""
            jRecord.AddPct = "0"
            jRecord.MinusPct = "0"
            jRecord.Etc1 = ""
            jRecord.Etc2 = ""
            jRecord.Etc3 = ""
            jRecord.Dur = ""
            jRecord.Age = ""
            jRecord.AgeDanwi = ""
            jRecord.Tejang = 0
            ' Uses the same 03/04 prefix and Yakgu "3" test as the yakgaSeekFromYs call, here with
            ' the jk code, date, Tejang and BoKDanga.
            If ((Trim(Microsoft.VisualBasic.Left(yRecord.hmCode, 2)) = "03") Or (Trim(Microsoft.VisualBasic.Left(yRecord.hmCode, 2)) = "04")) And (Trim(yRecord.Yakgu) = "3") Then
                Call yakgaSeekFromJk(jRecord.yCode, jRecord.Ymd, jRecord.Tejang, "", "", "", jRecord.BoKDanga)
            End If

            ' jk is inserted before yj, and yj receives both finished records.
            Call jkTableInsert(jRecord)    ' 단수가 Insert
            Call yjTableInsert(yRecord, jRecord) ' 약수가별용량 insert

        Next
        msTable = Nothing
    End Sub

    Private Sub jinryoSugaConv(ByVal msCon As SqlConnection)
        Dim msSQL As String
        Dim msTable As DataTable
        Dim sSeq As String
        Dim sCode As String
        Dim sGroup1 As String
        Dim sName1 As String
        Dim sGroup2 As String
        Dim sName2 As String
        Dim sGroup3 As String
        Dim sName3 As String
        Dim groupNo As String = ""
        Dim ScanGroup As String = ""
        Dim stdCount As Integer
        Dim I As Integer

        ' DISTINCT over two columns can return a maincd several times, once for each unioncd. The
        ' ordering keeps those rows adjacent.
        msSQL = " SELECT DISTINCT maincd, unioncd FROM mdh_prescribe "
        msSQL = msSQL & " ORDER BY maincd ASC, unioncd ASC "
        msTable = MSSQL_SELECT(msCon, msSQL, "")
        If msTable.Rows.Count < 1 Then
            msTable = Nothing
            Exit Sub
        End If
        stdCount = msTable.Rows.Count
        For Each msRow As DataRow In msTable.Rows
            Application.DoEvents()
            I = I + 1
            sCode = Trim(msRow("maincd") & "")
            sName1 = Trim(msRow("unioncd") & "")
            ' Three-character codes that start with "G" are never converted. ScanGroup makes
            ' yakSugaConvOne run once per adjacent maincd: (A01,x),(A01,y),(G12,z),(B02,w)
            ' converts A01 and B02.
            If Not (Microsoft.VisualBasic.Left(sCode, 1) = "G" And Len(sCode) = 3) Then
                If Trim(ScanGroup) <> Trim(sCode) Then
                    ScanGroup = Trim(sCode)
                    ' An empty ID list makes yakSugaConvOne select tb_수가 by 수가코드 = maincd.
                    Call yakSugaConvOne(msCon, sCode, "")
                    motherForm.lblInfoSub.Text = "진료내역 약수가 변환 => 약수가코드:" & sCode
                End If
            End If

            ' The bar advances on every row, including skipped G codes and repeated maincd rows.
            With motherForm.barSub
                .Value = CLng((I / stdCount) * 100)
                .Text = .Value & " %"
            End With
        Next
        msTable.Dispose()
        msTable = Nothing
    End Sub
    ''' <summary>
    ''' Returns the trimmed gb_group of the first groupbase row matching all four values. Returns ""
    ''' when there is no match. Each value is escaped with MySqlHelper.EscapeString before it is
    ''' concatenated into the SQL.
    ''' </summary>
    Private Function groupSeekFromName(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, ByVal groupName As String) As String
        Dim msSQL As String
        Dim msTable As DataTable

        msSQL = " SELECT gb_group FROM groupbase "
        msSQL = msSQL & " WHERE gb_section = '" & MySqlHelper.EscapeString(Section) & "' "
        msSQL = msSQL & " AND gb_gubun = '" & MySqlHelper.EscapeString(Gubun) & "' "
        msSQL = msSQL & " AND gb_index = '" & MySqlHelper.EscapeString(groupIndex) & "' "
        msSQL = msSQL & " AND gb_groupname = '" & MySqlHelper.EscapeString(groupName) & "' "
        msTable = My_SELECT(myCon, msSQL, WSREC.DBDir)
        If msTable.Rows.Count < 1 Then
            Return ""
        End If
        Return Trim(msTable.Rows(0).Item("gb_group") & "")
    End Function
    ''' <summary>
    ''' Copies the section, gubun, index, group, name and the lGroup pair into a groupBaseRecord and
    ''' inserts it through groupBaseTableInsert.
    ''' </summary>
    Private Sub groupBaseAdd(ByVal Section As String, ByVal Gubun As String, ByVal groupIndex As String, ByVal Group As String, ByVal groupName As String, Optional ByRef lGroup As String = "", Optional ByRef lGroupName As String = "", Optional ByRef mGroup As String = "", Optional ByRef mGroupName As String = "")
        Dim mRec As modOtherStructure.groupBaseRecord = Nothing

        mRec.Initialize()
        mRec.Section = Section
        mRec.Gubun = Gubun
        mRec.Index = groupIndex
        mRec.Group = Group
        mRec.groupName = groupName
        mRec.lGroup = lGroup
        mRec.lgroupName = lGroupName
        Call groupBaseTableInsert(mRec)
    End Sub
    ''' <summary>
    ''' Resolves a tb_슬립오더 code to an hmCode. A missing slip gives "99". 지원코드 50, 51 and 52 give
    ''' "01", "05" and "03".
    ''' </summary>
    Private Function muMcHmcodeSeek(msCon As SqlConnection, 슬립코드 As String) As String
        Dim sSQL As String
        Dim sTABLE As DataTable
        Dim sBig As String
        Dim sName As String
        Dim hmCode As String = ""

        sSQL = " SELECT * FROM tb_슬립오더 "
        sSQL = sSQL & " WHERE 코드 = @slipCode "
        sTABLE = msSelectByValue(msCon, sSQL, "@slipCode", 슬립코드)
        If sTABLE.Rows.Count < 1 Then
            muMcHmcodeSeek = "99"
        Else
            sName = Trim(sTABLE.Rows(0).Item("명칭") & "")
            sBig = Trim(Trim(sTABLE.Rows(0).Item("지원코드") & ""))
            Select Case sBig
                Case "50"
                    hmCode = "01"
                Case "51"
                    hmCode = "05"
                Case "52"
                    hmCode = "03"
                Case Else
                    ' Any other 지원코드 gives the numeric slip code plus 30, so slip "12" gives "42",
                    ' and a kt entry "1942" is registered under the slip name. A non-numeric code
                    ' gives "30" because Val returns 0.
                    hmCode = Val(슬립코드) + 30
                    Call ktTableInsert("kt", "19" & hmCode, sName, "", "")
            End Select
            muMcHmcodeSeek = hmCode
        End If
        sTABLE.Dispose()
        sTABLE = Nothing
    End Function

    ''' <summary>
    ''' Runs one query with a single bound parameter, and a Nothing value is sent as "". If the
    ''' connection is closed, SqlDataAdapter.Fill opens it and closes it again. The command and
    ''' adapter are disposed when Fill returns.
    ''' </summary>
    Private Function msSelectByValue(ByVal msCon As SqlConnection, ByVal msSQL As String, ByVal paramName As String, ByVal paramValue As String) As DataTable
        Dim dt As New DataTable
        Using cmd As New SqlCommand(msSQL, msCon)
            cmd.Parameters.AddWithValue(paramName, If(paramValue, ""))
            Using da As New SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function


End Class
