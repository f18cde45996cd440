' Converts rows read from a SQL Server source into the local tables reached through myCon: bundle
' order lines into mce, usage texts into br, room setup into bs and bsbase, society rows into jh,
' and chart history into sjc. Each converter follows one pattern: ensure the target table exists,
' select the source rows in a fixed order, stop with a message box when none come back, then loop.
' In the loop it refills a reused record after Initialize, inserts it, and updates MotherForm's
' progress bar and label. Application.DoEvents in every loop keeps the form responsive while rows
' are converted.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexCalculateStructure.modCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports pelnodexVarSetup.modVarSetup
Imports DevComponents.DotNetBar2
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Writes one mce record for each bs_bundleaddorder row of the given bundle, all under mcR.Code
    ''' with index "A" and Dup numbered 1, 2, 3 in ordercnt order. Returns how many were written, or
    ''' 0 when the bundle has no rows. Single quotes in bundCD are doubled so the SQL literal stays
    ''' closed.
    ''' </summary>
    Private Function mcConvSub(ByVal msCon As SqlConnection, ByVal mcR As mcRecord, ByVal bundCD As String) As Integer
        Dim msR As DataTable
        Dim sqlq As String
        Dim nCnt As Integer
        Dim mceR As New mceRecord
        Dim MsCHART As String

        nCnt = 0

        sqlq = " SELECT * FROM bs_bundleaddorder "
        sqlq &= " WHERE bundcd = '" & Replace(bundCD, "'", "''") & "' "
        sqlq &= " ORDER BY bundcd ASC, ordercnt ASC "
        msR = MSSQL_SELECT(msCon, sqlq, "")
        If msR.Rows.Count > 0 Then
            For Each mdR As DataRow In msR.Rows
                bundCD = Trim(mdR("BundCD") & "")
                Call GetStr(Trim(mdR("BundName") & ""), 0)
                Dim nOrderCnt As Integer = CInt(mdR("ordercnt"))
                ' Chamgo takes the order name after it passes through GetStr with argument 0.
                Dim mCHARTCODE As String = GetStr(Trim(mdR("ordername") & ""), 0)
                Dim Stration As String = Trim(mdR("BundCD1") & "")
                Dim Ward As String = Trim(mdR("BundCD2") & "")
                Dim bundgbn As String = Microsoft.VisualBasic.Left(Trim(mdR("BundGubun") & ""), 2)

                nCnt += 1
                ' mceR is reused across rows, so Initialize clears anything left from the previous
                ' row before the fields are set.
                mceR.Initialize()
                mceR.Code = mcR.Code
                mceR.Index = "A"
                mceR.Dup = nCnt
                mceR.ysCode = ""
                mceR.Chamgo = mCHARTCODE
                mceTableInsert(mceR)
            Next
        End If
        msR = Nothing
        mcConvSub = nCnt
    End Function
    ''' <summary>
    ''' Replaces the br rows whose code begins with "04" or "13" with rows built from every
    ''' slipyb_sel entry.
    ''' </summary>
    Private Sub yongbupConv(ByVal msCon As SqlClient.SqlConnection)
        Dim msR As DataTable
        Dim sqlq As String
        Dim kCnt As Long
        Dim Jcnt As Long
        Dim brR As New brRecord
        Dim bunho As Long
        Dim Bun2 As String
        Dim bunho2 As Long
        Dim hangmok As String
        Dim data As String
        Dim yongbup As String
        Dim code As String
        Dim orgCode As String
        Dim myung As String

        yongbup = ""
        code = ""
        Call TableExist(myCon, "", WSREC.DBDir, "br", True)

        sqlq = " SELECT * From slipyb_sel "
        msR = MSSQL_SELECT(msCon, sqlq, "")
        If msR.Rows.Count < 1 Then
            msR = Nothing
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
            Exit Sub
        End If
        ' The delete runs only after the source is known to be non-empty, so an empty source
        ' leaves the existing br rows untouched.
        sqlq = " DELETE FROM br "
        sqlq &= " WHERE LEFT(br_code, 2) IN ( '04', '13' ) "
        Call My_EXECUTE(myCon, sqlq, WSREC.DBDir)

        kCnt = msR.Rows.Count
        Jcnt = 0
        For Each mdR As DataRow In msR.Rows
            Application.DoEvents()

            Jcnt += 1
            orgCode = Trim(mdR("code") & "")
            myung = GetStr(Trim(mdR("usetext") & ""), 0)

            ' Each source row becomes two br rows with the same text: source code "A1" is stored
            ' first as "13A1" and then, through the block below, as "04A1".
            yongbup = "13"

            code = yongbup & orgCode

            brR.Initialize()
            brR.Code = code
            brR.Myung = SqlStr(myung, 0)

            MotherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & code & " 용법내용:" & brR.Myung
            Call brTableInsert(brR)
            If Trim(yongbup) = "13" Then
                yongbup = "04"
                brR.Code = yongbup & orgCode
                Call brTableInsert(brR)
            End If
            With MotherForm.barSub
                ' kCnt is at least 1 here because of the early exit. For example, at row 3 of 8
                ' the value is 37.5, which CLng rounds to 38.
                .Value = CLng(Jcnt / kCnt * 100)
                .Text = .Value & " %"
            End With
        Next
        MsgBox("용법변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
    End Sub
    ''' <summary>
    ''' Inserts one bsbase row with index "0" and Dup 0 for a ward code. The station name defaults
    ''' to the code's first character plus "병동", so "300" gives "3병동", unless a non-blank dongName
    ''' is passed.
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String, Optional ByVal dongName As String = "")
        Dim bsBaseR As New bsBaseRecord

        bsBaseR.Index = "0"
        bsBaseR.Station = Dong
        bsBaseR.Dup = 0
        bsBaseR.Ward = ""
        bsBaseR.stationName = Microsoft.VisualBasic.Left(Dong, 1) & "병동"
        If Trim(dongName) <> "" Then
            bsBaseR.stationName = dongName
        End If
        bsBaseR.wardName = ""
        bsBaseR.Etc1 = ""
        bsBaseR.Etc2 = ""
        bsBaseR.Etc3 = ""

        Call bsBaseTableInsert(bsBaseR)
    End Sub
    ''' <summary>
    ''' Rebuilds bs from roomsetup, adding a bsbase entry each time the derived ward changes. bs is
    ''' emptied first, but only after the source is known to have rows.
    ''' </summary>
    Private Sub bsConv(ByVal msCon As SqlClient.SqlConnection)
        Dim msR As DataTable
        Dim sqlq As String
        Dim kCnt As Integer
        Dim Jcnt As Integer
        Dim bsR As New bsRecord
        Dim dong As String
        Dim DongName As String
        Dim Sil As String

        dong = "" : DongName = "" : Sil = ""

        MotherForm.barSub.Value = 0
        MotherForm.lblInfoMain.Text = ""
        MotherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "bs", True)
        Call TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        sqlq = " SELECT * FROM roomsetup "
        sqlq &= " ORDER BY room ASC, Bed ASC "
        msR = MSSQL_SELECT(msCon, sqlq, "")
        If msR.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
            msR = Nothing

            Exit Sub
        End If

        sqlq = " DELETE FROM bs "
        Call My_EXECUTE(myCon, sqlq, WSREC.DBDir)

        kCnt = msR.Rows.Count
        Jcnt = 0
        For Each mdR As DataRow In msR.Rows
            Application.DoEvents()

            Jcnt += 1

            Sil = Trim(mdR("room") & "")

            bsR.Initialize()

            ' The ward code is the numeric value of the room's first character followed by "00":
            ' room "305" gives "300". A first character that is not a digit gives Val 0, and so
            ' "000".
            bsR.Dong = Val(Microsoft.VisualBasic.Left(Sil, 1)) & "00"

            ' dong starts empty, so the first row always adds a ward. Because the rows arrive
            ' ordered by room, later rows add one only when the derived code differs from the
            ' previous row's.
            If Trim(dong) <> Trim(bsR.Dong) Then
                DongName = Microsoft.VisualBasic.Left(bsR.Dong, 1) & "병동"
                Call bsBaseAdd(bsR.Dong, DongName)

                dong = bsR.Dong
            End If

            ' Room "305" is stored as "0305". The untouched text stays in Etc3, and Etc2 carries
            ' the name of the ward most recently added.
            bsR.Sil = Format(Val(Sil), "0000")
            bsR.Bed = Val(Trim(mdR("bed") & ""))
            ' Every bed gets the same fixed start and end values.
            bsR.Symd = "19950101"
            bsR.Eymd = "99991231"
            bsR.Sex = ""
            bsR.Chamgo = ""
            bsR.Username = ""
            bsR.Gubun = ""
            bsR.Yewe = ""
            bsR.ysCode = ""
            bsR.Etc1 = ""
            bsR.Etc2 = DongName
            bsR.Etc3 = Sil

            MotherForm.lblInfoSub.Text = "병실자료 변환 (" & Jcnt & "/" & kCnt & ") => 병동:" & bsR.Dong & " 병실:" & bsR.Sil
            Call bsTableInsert(bsR)
            With MotherForm.barSub
                .Value = CLng(Jcnt / kCnt * 100)
                .Text = .Value & " %"
            End With
        Next
        msR = Nothing
        MsgBox("병실변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
    End Sub
    ''' <summary>
    ''' Loads bs_society rows into jh, classifying each by socgb. jh is not cleared first, so rows
    ''' are added to whatever it already holds.
    ''' </summary>
    Private Sub saupKihoConv(ByVal msCon As SqlClient.SqlConnection)
        Dim msR As DataTable
        Dim sqlq As String
        Dim kCnt As Integer
        Dim Jcnt As Integer
        Dim jhR As New jhRecord

        MotherForm.barSub.Value = 0
        MotherForm.lblInfoMain.Text = ""
        MotherForm.lblInfoSub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "jh", True)

        sqlq = " SELECT * FROM bs_society "
        sqlq &= " ORDER BY socgb ASC, soccd ASC  "
        msR = MSSQL_SELECT(msCon, sqlq, "")
        If msR.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
            msR = Nothing

            Exit Sub
        End If

        kCnt = msR.Rows.Count
        Jcnt = 0
        For Each mdR As DataRow In msR.Rows
            Application.DoEvents()

            Jcnt += 1

            jhR.Initialize()
            jhR.saupKiho = Trim(mdR("soccd") & "")
            jhR.saupMyung = SqlStr(Trim(mdR("socname") & ""), 0)

            Dim kindGbn As String = Trim(Trim(mdR("socgb") & ""))
            ' The mapping is: socgb "1" or "2" to "04", "3" to "05", "4" to "09" when the code is
            ' "100" and otherwise to "08", and anything else to blank.
            Select Case kindGbn
                Case "1", "2"
                    jhR.Yuhyung = "04"
                Case "3"
                    jhR.Yuhyung = "05"
                Case "4"
                    If Trim(jhR.saupKiho) = "100" Then
                        jhR.Yuhyung = "09"
                    Else
                        jhR.Yuhyung = "08"
                    End If
                Case Else
                    jhR.Yuhyung = ""
            End Select
            jhR.Hal = ""
            jhR.Username = ""
            jhR.Fax = ""
            jhR.Etc1 = ""
            If Trim(jhR.Yuhyung) = "07" Then
                jhR.Etc1 = jhR.saupKiho
            End If
            jhR.Etc2 = ""
            jhR.Etc3 = ""

            MotherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & Jcnt & "/" & kCnt & ") => 사업기호:" & jhR.saupKiho & " 사업명칭:" & jhR.saupMyung
            ' Rows with a blank Yuhyung are skipped, and "05" rows are kept only when saupKiho is
            ' exactly 7 characters. For example, socgb "3" with soccd "1234567" is inserted, while
            ' soccd "12345" is dropped.
            If Trim(jhR.Yuhyung) <> "" Then
                If Not (Trim(jhR.Yuhyung) = "05" And jhR.saupKiho.Length <> 7) Then
                    Call jhTableInsert(jhR)
                End If
            End If
            With MotherForm.barSub
                .Value = CLng(Jcnt / kCnt * 100)
                .Text = .Value & " %"
            End With
        Next
        msR = Nothing
        MsgBox("변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
    End Sub
    ''' <summary>
    ''' Merges historynew rows into one text per chart and hands each finished chart to sjcConvOne.
    ''' This relies on the chtno, ymd, row ordering to keep each chart's rows together and in date
    ''' order.
    ''' </summary>
    Private Sub sjcConv(ByVal msCon As SqlClient.SqlConnection)
        Dim msR As DataTable
        Dim sqlq As String
        Dim kCnt As Integer
        Dim Jcnt As Integer
        Dim sjcR As New sjcRecord

        Dim NIX_CHART, oldNIX_CHART As String
        Dim YMD As String
        Dim Jungsang, lastJungsang, ymdOld As String

        oldNIX_CHART = "" : NIX_CHART = "" : Jungsang = "" : lastJungsang = "" : ymdOld = ""

        MotherForm.barsub.Value = 0
        MotherForm.lblinfomain.Text = ""
        MotherForm.lblinfosub.Text = ""

        Call TableExist(myCon, "", WSREC.DBDir, "sjc", True)

        sqlq = " SELECT * FROM historynew "
        sqlq &= " ORDER BY chtno ASC, ymd ASC, row ASC "
        msR = MSSQL_SELECT(msCon, sqlq, "")
        If msR.Rows.Count < 1 Then
            MsgBox("주요증상 자료가 없습니다.!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
            msR = Nothing

            Exit Sub
        End If

        kCnt = msR.Rows.Count
        Jcnt = 0
        For Each mdR As DataRow In msR.Rows
            Application.DoEvents()

            Jcnt += 1
            NIX_CHART = Trim(mdR("chtno") & "")
            Jungsang = Trim(mdR("tx") & "")
            YMD = Trim(mdR("ymd") & "")

            ' A change of chart flushes the buffer of the previous chart. On the first row
            ' oldNIX_CHART is empty, so nothing is flushed.
            If Trim(oldNIX_CHART) <> Trim(NIX_CHART) Then
                If Trim(oldNIX_CHART) <> "" Then
                    Call sjcConvOne(oldNIX_CHART, lastJungsang)
                End If
                oldNIX_CHART = Trim(NIX_CHART)
                lastJungsang = ""
                ymdOld = ""
            End If
            MotherForm.lblinfosub.Text = "주요증상 변환 (" & Jcnt & "/" & kCnt & ") => 차트번호:" & NIX_CHART
            ' The first date of a chart opens the buffer as "yyyy-mm-dd:", and each later new date
            ' starts a new line with the date but no colon. Format inserts the dashes into the
            ' 8-digit value: "12345678" becomes "1234-56-78".
            If Trim(ymdOld) <> Trim(YMD) Then
                lastJungsang = If(Trim(lastJungsang) = "", Format(Val(YMD), "0000-00-00") & ":", lastJungsang & vbCrLf & Format(Val(YMD), "0000-00-00"))
                ymdOld = Trim(YMD)
            End If
            ' Every row appends its text after a space, so several rows on one date share a single
            ' line.
            lastJungsang = lastJungsang & " " & Jungsang
            With MotherForm.barsub
                .Value = CLng(Jcnt / kCnt * 100)
                .Text = .Value & " %"
            End With
        Next
        msR = Nothing
        ' The last chart is flushed here because a flush inside the loop happens only when the
        ' next chart appears.
        If Trim(lastJungsang) <> "" Then
            Call sjcConvOne(oldNIX_CHART, lastJungsang)
        End If
        MsgBox("주요증상 변환이 완료되었습니다.!!", MsgBoxStyle.Information, "샘 플 회 사 (주)")
    End Sub
    ''' <summary>
    ''' Returns the sjc_jc text of the index "0" sjc row for the chart, or "" when there is none.
    ''' The chart is escaped with MySqlHelper.EscapeString before it goes into the query.
    ''' </summary>
    Private Function sjcSeek(ByVal Chart As String) As String
        Dim sqlq As String
        Dim msR As DataTable

        sqlq = " SELECT sjc_jc FROM sjc "
        sqlq &= " WHERE  sjc_index = '0' "
        sqlq &= " AND sjc_chart = '" & MySqlHelper.EscapeString(Chart) & "' "
        msR = My_SELECT(myCon, sqlq, WSREC.DBDir)
        If msR.Rows.Count < 1 Then
            sjcSeek = ""
        Else
            sjcSeek = Trim(msR.Rows(0).Item("sjc_jc") & "")
        End If
        msR = Nothing
    End Function
    ''' <summary>
    ''' Maps the source chart number through otherChartSeek and inserts the merged text only when a
    ''' non-blank chart comes back. History for a chart that has no mapping is not stored.
    ''' </summary>
    Private Sub sjcConvOne(ByVal nixChart As String, ByVal Jungsang As String)
        Dim sjcR As New sjcRecord

        sjcR.Initialize()
        sjcR.Index = "0"
        sjcR.Chart = otherChartSeek(nixChart, 0, True)
        sjcR.Jc = SqlStr(Jungsang, 0)
        sjcR.Rtf = ""
        sjcR.Etc1 = ""
        sjcR.Etc2 = ""
        sjcR.Etc3 = ""

        If Trim(sjcR.Chart) <> "" Then
            Call sjcTableInsert(sjcR)
        End If
    End Sub
End Class
