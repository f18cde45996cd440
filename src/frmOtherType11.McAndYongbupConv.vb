' Converts master data from a SQL Server source into target tables through modOtherConversion
' insert routines: bundle orders become mc/mce/mcc rows, usage codes become br rows, and two
' helpers insert single group and station base records. mcConv first empties mc, mce and mcc.
' Then, for each new bundle code, it writes a header row, lets mcConvSub append that bundle's
' add-order notes, and numbers its own prescription lines after them. The Dup sequence is shared
' between the two methods through mcConvSub's return value. Progress and status text go to
' motherForm's bar and labels, and Application.DoEvents keeps the form responsive inside the
' loops.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

    '---------------------------------------------------------------------------------------------------------------
    '   그룹 기본정보를 그룹 테이블로 등록한다.
    Private Sub groupBaseAdd(Section As String, Gubun As String, groupIndex As String, Group As String, groupName As String, Optional ByRef lGroup As String = "", Optional ByRef lGroupName As String = "", Optional ByRef mGroup As String = "", Optional ByRef mGroupName As String = "")
        ' Initialize resets the record before it is filled from the arguments and passed to
        ' groupBaseTableInsert; lGroup and lGroupName are copied as given, so their empty defaults
        ' are stored when the caller omits them.
        Dim iSugaR As New modOtherStructure.groupBaseRecord

        iSugaR.Initialize()

        '   기본정보 설정
        iSugaR.Section = Section
        iSugaR.Gubun = Gubun
        iSugaR.Index = groupIndex
        iSugaR.Group = Group
        iSugaR.groupName = groupName

        iSugaR.lGroup = lGroup
        iSugaR.lgroupName = lGroupName

        Call modOtherConversion.groupBaseTableInsert(iSugaR)
    End Sub
    '---------------------------------------------------------------------------------------------------------------
    '   묶음예약(bs_bundlepres) 자료을 검사항목 테이블로 등록한다.
    '---------------------------------------------------------------------------------------------------------------
    Private Sub mcConv(ByVal msCon As SqlConnection)
        Dim iDt As DataTable
        Dim strSQL As String
        Dim iMcr As New pelnodexModComRecord.modComRecord.mcRecord
        Dim iMcer As New pelnodexModComRecord.modComRecord.mceRecord
        Dim iMccr As New pelnodexModComRecord.modComRecord.mccRecord

        Dim jTot As Integer, jCount As Integer
        Dim dup As Integer = 0
        '---------------------------------------------------------------------------------------------------------------
        Dim bundCD As String, presCD As String, bundName As String
        Dim presQty As Double, presCNT As Integer, Scruse As String
        Dim bundGubun As String, oldGubun As String
        Dim bundGubunname As String = ""
        Dim xtype As String, strCode As String
        Dim bundCD1 As String, bundCD2 As String
        Dim cBundCh As Integer
        '---------------------------------------------------------------------------------------------------------------
        Dim iSugaN As pelnodexCalculateStructure.clsCalculateStructure.wysRecord = Nothing
        Dim clsCalculate As Object = Nothing
        '====================================================================================================================================================================
        '   변환대상의 묶음자료를 읽어온다.
        '====================================================================================================================================================================
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        Dim strDELETE As String = ""

        '   mc, mce, mcc 자료를 초기화 한다.
        strDELETE = " DELETE FROM mc "
        ' The three target tables are emptied before the source is read, so if bs_bundlepres turns
        ' out empty the method exits with mc, mce and mcc already cleared.
        Call My_EXECUTE(myCon, strDELETE, WSREC.DBDir)
        strDELETE = " DELETE FROM mce "
        Call My_EXECUTE(myCon, strDELETE, WSREC.DBDir)
        strDELETE = " DELETE FROM mcc "
        Call My_EXECUTE(myCon, strDELETE, WSREC.DBDir)

        strSQL = " SELECT * FROM bs_bundlepres "
        ' Ordering by bundcd keeps all rows of one bundle adjacent, which the change test on
        ' oldGubun relies on to write each mc header once; bundch orders the lines inside a
        ' bundle.
        strSQL = strSQL & " ORDER BY bundcd ASC, bundch ASC "
        '   데이터를 읽는다.
        iDt = MSSQL_SELECT(msCon, strSQL, "")

        If iDt.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "가 나 시 스 템 (주)")
            iDt = Nothing
            Exit Sub
        End If

        '   개별수가 구조체 사용변수 설정
        clsCalculate = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        jTot = iDt.Rows.Count
        jCount = 0

        For Each row As DataRow In iDt.Rows
            Application.DoEvents()
            jCount += 1

            ' Appending an empty string before Trim turns a DBNull column into an empty string
            ' instead of raising an error.
            bundCD = Trim(row("BundCD") & "")
            presCD = Trim(row("PresCD") & "")
            bundName = GetStr(Trim(row("BundName") & ""), 0)

            presQty = Val(Trim(row("PresQty") & ""))
            cBundCh = row("BundCH") & ""
            Scruse = Trim(row("Scruse") & "")
            '---------------------------------------------------------------------------------------------------------------
            bundCD1 = Trim(row("BundCD1") & "")
            bundCD2 = Trim(row("BundCD2") & "")
            presCNT = Val(Trim(row("PresCnt") & ""))
            ' Only the first two characters of BundGubun are kept, matching the two-digit cases
            ' mapped below.
            bundGubun = Microsoft.VisualBasic.Left(Trim(row("BundGubun") & ""), 2)
            '-----------------------------------------------------------------------------------------------------------------------------------------
            If Trim(oldGubun) <> Trim(bundCD) Then
                ' Maps the source category to HmCode: 01 to 07, 02 to 08, 03 to 01, 04 to 03, 05
                ' to 05, and any other value keeps 99.
                strCode = "99"

                Select Case Trim(bundGubun)
                    Case "01"
                        strCode = "07"
                    Case "02"
                        strCode = "08"
                    Case "03"
                        strCode = "01"
                    Case "04"
                        strCode = "03"
                    Case "05"
                        strCode = "05"
                End Select

                iMcr.Initialize()
                iMcr.Code = bundCD
                iMcr.Jinchal = "00"

                iMcr.HmCode = strCode
                iMcr.Myung = bundName
                iMcr.grpCheck = "0"
                Call modOtherConversion.mcTableInsert(iMcr)
                ' mcConvSub writes the bundle's add-order notes as mce rows numbered from 1 and
                ' returns how many it wrote; the prescription lines continue from that count, e.g.
                ' two notes make the first line Dup 3.
                dup = mcConvSub(msCon, iMcr, bundCD)
                oldGubun = bundCD
            End If
            '----------------------------------------------------------------------------------------------
            dup = dup + 1
            iMcer.Initialize()
            iMcer.Code = iMcr.Code
            iMcer.Index = "A"
            iMcer.Dup = dup
            iMcer.ysCode = kcomCodeSeek(presCD)

            ' Codes starting with G carry the quantity inside the lookup code: with a 3-character
            ' presCD and presQty 5 the code becomes the first three lookup characters plus "05";
            ' with 4 characters, presQty 5 just appends "5". The quantity is then set to 1 because
            ' it is already encoded in the code.
            If Microsoft.VisualBasic.Left(presCD, 1) = "G" Then
                If Len(presCD) = 3 Then
                    iMcer.ysCode = Microsoft.VisualBasic.Left(iMcer.ysCode, 3) & Format(presQty, "00")
                    presQty = 1
                ElseIf Len(presCD) = 4 Then
                    iMcer.ysCode = Microsoft.VisualBasic.Left(iMcer.ysCode, 4) & presQty
                    presQty = 1
                End If
            End If

            iMcer.Gupyeo = ""
            ' Looks up the price entry for today's date with the fixed argument "04"; the returned
            ' hCode and Sutakgu drive the checks below.
            iSugaN = clsCalculate.ysReadFromCode(iMcer.ysCode, Format(Now, "yyyyMMdd"), "04", iMcer.Gupyeo)

            ' When no price entry is found, that source code is converted individually so it
            ' exists in the target, and read again.
            If Trim(iSugaN.hCode) = "" Then
                ' yakSugaConvOne is given the original presCD, while the retry looks up the same
                ' derived ysCode; if the reread still finds nothing, the line is inserted anyway.
                yakSugaConvOne(msCon, presCD, "")
                iSugaN = clsCalculate.ysReadFromCode(iMcer.ysCode, Format(Now, "yyyyMMdd"), "04", iMcer.Gupyeo)
            End If

            iMcer.ilto = presQty

            iMcer.chongto = "1"
            iMcer.Haesu = presCNT

            ' A zero or blank quantity or count is stored as 1, so each line has at least one unit
            ' and one repetition.
            If Val(iMcer.ilto) = 0 Then iMcer.ilto = 1
            If Val(iMcer.Haesu) = 0 Then iMcer.Haesu = 1
            ' For hCode 09 with a Sutakgu that sorts after "00" as text, the daily quantity is set
            ' to 1.1 regardless of the source quantity.
            If Trim(iSugaN.hCode) = "09" And Trim(iSugaN.Sutakgu) > "00" Then
                iMcer.ilto = 1.1
            End If

            Call modOtherConversion.mceTableInsert(iMcer)
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & jCount & "/" & jTot & ")  " & "=> 코드:" & iMcr.Code & " 묶음명칭:" & iMcr.Myung & " 약수가코드:" & iMcer.ysCode
            ' Progress is the percentage of rows read, e.g. row 3 of 8 gives 37.5, which CLng
            ' rounds to 38.
            motherForm.barSub.Value = CLng(jCount / jTot * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next

        iDt = Nothing
        clsCalculate = Nothing

        '   환자상태 변환처리
        strSQL = " SELECT * FROM bs_condition "
        strSQL = strSQL & " ORDER BY cnt ASC "
        '   데이터를 읽는다.
        iDt = MSSQL_SELECT(msCon, strSQL, "")
        If iDt.Rows.Count > 0 Then
            For Each row As DataRow In iDt.Rows
                Dim cnt As Integer = row("cnt")
                Dim condition As String = GetStr(Trim(row("condition") & ""), 0)
                Dim shortname As String = GetStr(Trim(row("shortname") & ""), 0)

                iMcr.Initialize()
                iMcr.Code = "CON-" & cnt
                iMcr.Jinchal = "00"

                iMcr.HmCode = 98
                iMcr.Myung = condition
                iMcr.grpCheck = "0"
                Call modOtherConversion.mcTableInsert(iMcr)

                iMccr.Initialize()
                iMccr.mcCode = iMcr.Code
                iMccr.Gubun = "A"
                iMccr.Dup = 1
                iMccr.Myung = condition
                Call modOtherConversion.mccTableInsert(iMccr)
            Next
        End If
        iDt.Dispose()
        iDt = Nothing
    End Sub
    '---------------------------------------------------------------------------------------------------------------
    '   묶음예약추가지시(bs_bundleaddorder) 자료을 검사항목 테이블 하위로 등록한다.
    '---------------------------------------------------------------------------------------------------------------
    Private Function mcConvSub(ByVal msCon As SqlConnection, ByVal mcR As pelnodexModComRecord.modComRecord.mcRecord, ByVal bundCD As String) As Integer
        Dim iDt As DataTable
        Dim strSQL As String
        Dim dup As Integer = 0
        Dim iMcer As New pelnodexModComRecord.modComRecord.mceRecord
        '---------------------------------------------------------------------------------------------------------------
        Dim bundName As String, ordername As String
        Dim bundGubun As String, oldGubun As String
        Dim cnt As Integer
        Dim xtype As String, strCode As String
        Dim bundCD1 As String, bundCD2 As String
        '---------------------------------------------------------------------------------------------------------------
        strSQL = " SELECT * FROM bs_bundleaddorder "
        ' Single quotes in the bundle code are doubled so the value stays a valid string literal
        ' in the concatenated query.
        strSQL = strSQL & " WHERE bundcd = '" & Replace(bundCD, "'", "''") & "' "
        strSQL = strSQL & " ORDER BY bundcd ASC, ordercnt ASC "
        '   데이터를 읽는다.
        iDt = MSSQL_SELECT(msCon, strSQL, "")

        If iDt.Rows.Count > 0 Then
            For Each row As DataRow In iDt.Rows
                bundCD = Trim(row("BundCD") & "")
                bundName = GetStr(Trim(row("BundName") & ""), 0)

                cnt = row("ordercnt")
                ordername = GetStr(Trim(row("ordername") & ""), 0)

                bundCD1 = Trim(row("BundCD1") & "")
                bundCD2 = Trim(row("BundCD2") & "")
                bundGubun = Microsoft.VisualBasic.Left(Trim(row("BundGubun") & ""), 2)
                '---------------------------------------------------------------------------------------------------------------
                dup = dup + 1
                iMcer.Initialize()
                iMcer.Code = mcR.Code
                iMcer.Index = "A"
                iMcer.Dup = dup
                ' Note rows carry no drug code; the order name goes into Chamgo instead.
                iMcer.ysCode = ""
                iMcer.Chamgo = ordername

                Call modOtherConversion.mceTableInsert(iMcer)
            Next
        End If
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        iDt = Nothing

        ' Returns 0 when the bundle has no add-order rows, so mcConv numbers its lines from 1.
        mcConvSub = dup
    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    '   용법마스타 자료를 읽어 용법테이블로 삽입한다.
    '----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub yongbupConv(ByVal msCon As SqlConnection)
        Dim iDt As DataTable
        Dim strSQL As String
        Dim jTot As Long, jCount As Long
        Dim iBrr As New modOtherStructure.brRecord
        '------------------------------------------------------------------------------------------
        Dim Code As String, Myung As String, [Short] As String
        Dim cdseq As Integer
        Dim cd_m As String, cd_l As String, cd_n As String
        Dim cd_s As String, cd_ac As String, cd_e As String
        Dim cduses As String, cd_hs As String, cd_bl As String, cd_be As String
        Dim brCode As String
        Dim oldGubun As String = "", oldBundGubun As String = ""
        '------------------------------------------------------------------------------------------
        Call TableExist(myCon, "", WSREC.DBDir, "br", True)

        strSQL = " SELECT * From bs_cdstate "
        strSQL += " ORDER BY cdcode "
        '   데이터를 읽는다.
        iDt = MSSQL_SELECT(msCon, strSQL, "")
        ' When the source has no rows the method exits before deleting, so existing 04 and 13
        ' codes in br are left in place.
        If iDt.Rows.Count < 1 Then
            iDt = Nothing
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "가 나 시 스 템 (주)")
            Exit Sub
        End If
        '------------------------------------------------------------------------------------------
        '   용법테이블의 04, 13 코드를 Clear 한다.
        strSQL = " DELETE FROM br "
        ' Only the two prefixes this method writes are removed; br rows with other prefixes
        ' survive the conversion.
        strSQL += " WHERE LEFT(br_code, 2) IN ( '04', '13' ) "
        Call My_EXECUTE(myCon, strSQL, WSREC.DBDir)
        '------------------------------------------------------------------------------------------
        jTot = iDt.Rows.Count
        jCount = 0

        For Each row As DataRow In iDt.Rows
            Application.DoEvents()
            jCount += 1
            Code = Trim(row("cdcode") & "")
            Myung = GetStr(Trim(row("cdname") & ""), 0)
            cdseq = Val(Trim(row("cdseq") & ""))
            cduses = Trim(row("cduses") & "")

            cd_m = Trim(row("cd_m") & "")
            cd_l = Trim(row("cd_l") & "")
            cd_n = Trim(row("cd_n") & "")
            cd_s = Trim(row("cd_s") & "")

            cd_ac = Trim(row("cd_ac") & "")
            cd_e = Trim(row("cd_e") & "")
            cd_hs = Trim(row("cd_hs") & "")
            cd_bl = Trim(row("cd_bl") & "")
            cd_be = Trim(row("cd_be") & "")
            '--------------------------------------------------------------------------------------------------------------------------------------
            '   시간용법 부위별 코드는  13을 붙인다.
            oldGubun = "13"
            brCode = oldGubun & Code

            iBrr.Initialize()
            iBrr.Code = brCode
            iBrr.Myung = Myung
            ' Username is 1 when any of cd_ac, cd_bl or cd_be is marked V, otherwise 2.
            iBrr.Username = IIf(cd_ac = "V" Or cd_bl = "V" Or cd_be = "V", "1", "2")

            ' Toyak is a four-character flag string: position 1 from cd_m or cd_ac, 2 from cd_l or
            ' cd_bl, 3 from cd_e or cd_be, 4 from cd_hs; e.g. cd_m and cd_be marked V gives 1010.
            iBrr.Toyak = If(cd_m = "V" Or cd_ac = "V", "1", "0") & IIf(cd_l = "V" Or cd_bl = "V", "1", "0") & _
                         IIf(cd_e = "V" Or cd_be = "V", "1", "0") & IIf(cd_hs = "V", "1", "0")
            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & brCode & " 용법내용:" & iBrr.Myung
            Call modOtherConversion.brTableInsert(iBrr)

            ' oldGubun was set to 13 just above, so this branch runs for every row and reinserts
            ' iBrr with only its Code changed.
            If Trim(oldGubun) = "13" Then
                '   일반
                oldGubun = "04"
                iBrr.Code = oldGubun & Code
                Call modOtherConversion.brTableInsert(iBrr)
            End If

            '------------------------------------------------------------------------------------------
            motherForm.barSub.Value = CLng(jCount / jTot * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"
        Next

        ' The completion message appears once after all rows, whereas mcConv ends without one.
        MsgBox("용법변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "가 나 시 스 템 (주)")
    End Sub

    '------------------------------------------------------------------------------------
    '   병동마스타 구성코드로 변환하기 위하여 병동 초기값을 설정한다.
    '------------------------------------------------------------------------------------
    Private Sub bsBaseAdd(Dong As String, Optional dongName As String = "")
        ' Builds a station-level base record with Index 0, Dup 0 and empty ward and extra fields
        ' before inserting it.
        Dim iBsBaseR As New modOtherStructure.bsBaseRecord

        iBsBaseR.Index = "0"
        iBsBaseR.Station = Dong
        iBsBaseR.Dup = 0

        iBsBaseR.Ward = ""
        ' The default station name is the first character of Dong followed by 병동, e.g. Dong 3A
        ' gives 3병동; a non-blank dongName replaces it.
        iBsBaseR.stationName = Microsoft.VisualBasic.Left(Dong, 1) & "병동"
        If Trim(dongName) <> "" Then
            iBsBaseR.stationName = dongName
        End If

        iBsBaseR.wardName = ""

        iBsBaseR.Etc1 = ""
        iBsBaseR.Etc2 = ""
        iBsBaseR.Etc3 = ""

        Call modOtherConversion.bsBaseTableInsert(iBsBaseR)
    End Sub

End Class
