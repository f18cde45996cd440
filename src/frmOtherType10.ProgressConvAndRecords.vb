' Converts one month of progress-record rows from a SQL Server treatment table into the program's
' own records. progressConvStart selects the rows between msR.Fymd and msR.Lymd and copies each
' into a reused kcomTreatmentRecord. It derives the chart number and admission data, fills a
' jrRecord, and hands it to progConvOne, while updating motherForm's sub progress bar and label.
' monthSelectRecord supplies the date range and table name; kcomTreatmentRecord carries the
' per-row working values.
Option Strict Off
Option Explicit On

Imports DevComponents.DotNetBar
Imports System.Text.RegularExpressions   '//정규식 table
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic.Strings
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType10
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "** 경과기록(jgkumas1) 에서 kcom HOSPITAL DB Import code *"
    ''' <summary>
    ''' Returns False only when the query yields no rows; otherwise it returns True after walking
    ''' every row, even if all were skipped for an empty Condition. oHanbang changes the label
    ''' prefix here and is passed on to jrStructureSetting and ichStartYmdSeek.
    ''' </summary>
    Private Function progressConvStart(ByVal msCon As System.Data.SqlClient.SqlConnection, ByVal msR As monthSelectRecord, Weibgu As String, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim myTbl As DataTable
        Dim sqlq As String
        Dim i As Integer
        Dim jinClass As Object
        Dim mCount As Integer
        Dim jr As jrRecord
        Dim kcomTreatR As kcomTreatmentRecord

        ' Both records are created once and reused for every row; kcomTreatR is reset at the top
        ' of each pass so no row's values carry into the next.
        jr = New jrRecord
        kcomTreatR = New kcomTreatmentRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""

        sqlq = " SELECT * FROM " & msR.mdhTTable & " "
        ' Single quotes are doubled so the range values stay inside their SQL string literals.
        sqlq = sqlq & " WHERE treatdate >= '" & Replace(msR.Fymd, "'", "''") & "' "
        sqlq = sqlq & " AND treatdate <= '" & Replace(msR.Lymd, "'", "''") & "' "

        ' The hospital filter reads selR.Weibgu, not the Weibgu parameter; a value of "0" leaves
        ' the filter off.
        If Trim(selR.Weibgu) <> "0" Then
            sqlq = sqlq & " AND hosptialgb = '" & Replace(selR.Weibgu, "'", "''") & "' "
        End If
        ' Rows arrive grouped by date, then chart, insurance and hospital code, and progConvOne
        ' receives them in that order.
        sqlq = sqlq & " ORDER BY treatdate ASC, chartno1 ASC, chartno2 ASC, insurangb ASC, hosptialgb ASC "

        myTbl = MSSQL_SELECT(msCon, sqlq, "")
        If myTbl.Rows.Count < 1 Then
            myTbl.Dispose()
            myTbl = Nothing
            Return False
        End If

        jinClass = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        mCount = myTbl.Rows.Count
        i = 0

        For Each dr As DataRow In myTbl.Rows
            ' DoEvents lets the form repaint the bar and label between rows.
            Application.DoEvents()
            i = i + 1

            kcomTreatR.Initialize()
            kcomTreatR.hosptialGb = Trim(dr("Hosptialgb") & "")
            kcomTreatR.kChart1 = dr("ChartNO1")
            kcomTreatR.kChart2 = dr("ChartNO2")
            kcomTreatR.treatDate = Trim(dr("treatDate") & "")
            kcomTreatR.insuranGb = Trim(dr("Insurangb") & "")
            ' Only the first two characters of treatGb are kept.
            kcomTreatR.treatGb = Strings.Left(Trim(dr("treatGb") & ""), 2)
            kcomTreatR.treatResult = Trim(dr("TreatResult") & "")
            kcomTreatR.Condition = GetStr(Trim(dr("Condition") & ""), 0)
            ' A Condition made only of blanks becomes empty, so the test below skips that row.
            If Trim(kcomTreatR.Condition) = "" Then kcomTreatR.Condition = ""
            kcomTreatR.claimMemo = Trim(dr("ClaimMemo") & "")
            kcomTreatR.Gwa = Trim(dr("Gwa") & "")

            kcomTreatR.jinTime = Trim(dr("jintime") & "")
            kcomTreatR.hcChk = Trim(dr("hcchk") & "")

            ' Rows without progress text are not converted, but they still count toward the
            ' progress bar.
            If Trim(kcomTreatR.Condition) = "" Then
            Else
                kcomTreatR.Weibgu = kcomTreatR.hosptialGb
                kcomTreatR.Ymd = Replace(kcomTreatR.treatDate, "-", "")
                ' Chart is built from both integer chart parts; Weibgu copies the row's
                ' hosptialGb.
                kcomTreatR.Chart = kcomChartMake(kcomTreatR.kChart1, kcomTreatR.kChart2)

                ' Admission dates and bsCode are looked up only when Weibgu is "1", which the
                ' label shows as 입원; other rows keep the empty defaults from Initialize.
                If Trim(kcomTreatR.Weibgu) = "1" Then
                    kcomTreatR.Ibymd = ibymdSeekFromDate(kcomTreatR.Chart, kcomTreatR.Ymd, kcomTreatR.FIbymd, 0, kcomTreatR.Teymd)
                End If

                jrStructureSetting(jr, msR, kcomTreatR, dr, Weibgu, oHanbang)

                If Trim(kcomTreatR.Weibgu) = "1" Then
                    kcomTreatR.Startymd = ichStartYmdSeek(jr.Chart, kcomTreatR.Ibymd, jr.Yuhyung, jr.Ymd, kcomTreatR.Endymd, kcomTreatR.Jabo, oHanbang)
                    kcomTreatR.bsCode = bsCodeSeek(myCon, jr.Chart, kcomTreatR.Ibymd, jr.Ymd, "")
                End If
                ' Format fills the digit placeholders from the right, so a Ym of 123456 prints as
                ' 1234년 56월.
                motherForm.lblinfosub.Text = IIf(oHanbang, "한방 : ", "양방 : ") & IIf(Trim(jr.Weibgu) = "1", "입원", "외래") & "경과기록 변환 => " & " 변환년월 : " & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jr.Chart & " 수진자명:" & jr.Suname & " 진료일자:" & Format(Val(jr.Ymd), "0000년 00월 00일") & " 자료 변환중..."
                progConvOne(jr, 1, kcomTreatR.jinTime, kcomTreatR.Condition, "", "", "")
            End If

            With motherForm.barSub
                ' CLng rounds the percentage: with 3 rows, row 1 gives 33.33 → 33, row 2 gives
                ' 66.67 → 67 and row 3 gives 100.
                .Value = CLng(i / mCount * 100)
                .Text = .Value & " %"
            End With
        Next

        myTbl = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Month-level settings: Ym, Fymd and Lymd give the month and its date range, and the *Table
    ''' fields hold table names; only mdhTTable is read in this file.
    ''' </summary>
    Private Structure monthSelectRecord
        Dim Ym As String
        Dim Fymd As String
        Dim Lymd As String
        Dim jrTable As String
        Dim jcTable As String
        Dim jnTable As String
        Dim jsTable As String
        Dim jyTable As String
        Dim kbTable As String
        Dim syTable As String
        Dim jinryoDbName As String
        Dim jinryoGu As String

        Dim mdhTTable As String
        Dim mdhDTable As String
        Dim mdhPTable As String
        Dim mdhPOTable As String
        Dim mdhBTable As String
        Dim mdhITable As String

        Sub Initialize()
            Ym = ""
            Fymd = ""
            Lymd = ""
            jrTable = ""
            jcTable = ""
            jnTable = ""
            jsTable = ""
            jyTable = ""
            kbTable = ""
            syTable = ""

            jinryoDbName = ""
            jinryoGu = ""

            mdhTTable = ""
            mdhDTable = ""
            mdhPTable = ""
            mdhPOTable = ""
            mdhBTable = ""
            mdhITable = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Working copy of one treatment row plus the values derived from it during conversion.
    ''' </summary>
    Private Structure kcomTreatmentRecord
        Dim hosptialGb As String            '//주치의 병원 외래 or 입원 1/2
        Dim kChart1 As Integer
        Dim kChart2 As Integer
        Dim insuranGb As String
        Dim Gwa As String
        '//kcom-X 2DB Import 전용 변수
        Dim treatDate As String
        Dim treatGb As String
        Dim treatResult As String
        Dim Condition As String         '//경과내용
        Dim claimMemo As String
        Dim jinTime As String
        Dim hcChk As String

        Dim Chart As String
        Dim Ymd As String
        Dim FIbymd As String
        Dim Ibymd As String
        Dim Teymd As String
        Dim Startymd As String
        Dim Endymd As String
        Dim Jabo As String
        Dim bsCode As String
        Dim Weibgu As String
        Dim bonGubun As String
        Dim admNumber As String

        ''' <summary>
        ''' Clears every field to empty text or zero, except Jabo, which restarts at "0".
        ''' </summary>
        Sub Initialize()
            hosptialGb = ""
            kChart1 = 0
            kChart2 = 0
            insuranGb = ""
            Gwa = ""

            treatDate = ""
            treatGb = ""
            treatResult = ""
            Condition = ""
            claimMemo = ""
            jinTime = ""
            hcChk = ""

            Chart = ""
            Ymd = ""
            FIbymd = ""
            Ibymd = ""
            Teymd = ""
            Startymd = ""
            Endymd = ""
            Jabo = "0"
            bsCode = ""
            Weibgu = ""
            bonGubun = ""
            admNumber = ""
        End Sub
    End Structure
#End Region

End Class
