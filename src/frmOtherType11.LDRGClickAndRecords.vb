' Converts data for a chosen business and date range from a SQL Server database into local tables,
' one month at a time. The click handler checks the selection and opens the source connection. It
' then calls TableExist for each local table and walks the months from the end month back to the
' start month. For each month that qualifies, it calls a conversion routine chosen by that month
' and updates the main form's progress bar. The two structures hold per-month settings and the
' fields of one treatment row.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports System.Data.OleDb
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType11
	Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Reads the selection through selectRecordSetting and then works on the shared selR values.
    ''' Every exit before buttonEnabled(False) leaves the buttons as they were.
    ''' </summary>
    Private Sub cmdLDRG_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLDRG.Click
        Dim workYm As String
        Dim workYYYY As Integer
        Dim workMM As Integer
        Dim workTreatDatePercent As Integer
        Dim totRecord As Integer
        Dim monthRecord As monthSelectRecord
        Dim msSqlCon As SqlClient.SqlConnection = Nothing
        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        selectRecordSetting()

        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            Exit Sub
        ElseIf Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            Exit Sub
        End If

        ' The source catalogue is fixed as kcomdb1. If the connection fails, the handler returns
        ' before any table check or conversion.
        If modOtherConversion.SQLConnection(msSqlCon, selR.Server, "kcomdb1", selR.ID, selR.Password) = False Then
            Exit Sub
        End If

        ' Every listed local table goes through TableExist before any month is processed.
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)

        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)

        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)

        TableExist(myCon, "", WSREC.DBDir, "pnelist", True)
        TableExist(myCon, "", WSREC.DBDir, "seplist", True)

        TableExist(myCon, "", WSREC.DBDir, "ns", True)
        TableExist(myCon, "", WSREC.DBDir, "nslogs", True)

        TableExist(myCon, "", WSREC.DBDir, "vs", True)
        TableExist(myCon, "", WSREC.DBDir, "vslog", True)

        TableExist(myCon, "", WSREC.DBDir, "progressnote", True)

        ' Buttons stay disabled until the Finally block runs, even if a conversion throws.
        buttonEnabled(False)
        Try

        ' Counts calendar months inclusively, so days are ignored. For example, 20190915 to
        ' 20191203 gives DateDiff 3, plus 1, so 4 months.
        totRecord = DateAndTime.DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00"), vbSunday) + 1
        workTreatDatePercent = 0
        ' The loop starts at the end month and moves backwards.
        workYm = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        ' yyyymm strings compare correctly because both sides are six digits.
        Do While Trim(workYm) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' Lets the form repaint and update the progress label during long conversions.
            System.Windows.Forms.Application.DoEvents()
            workYYYY = Val(Microsoft.VisualBasic.Left(workYm, 4))
            workMM = Val(Mid(workYm, 5, 2))
            ' Only months whose settings load successfully add to the counter. If some months
            ' fail, the bar can finish below 100.
            If monthSelectRecordSetting(monthRecord, workYm, selR.hanGubun) = True Then
                With monthRecord
                    workTreatDatePercent = workTreatDatePercent + 1
                    motherForm.lblInfoMain.Text = Format(myVal(monthRecord.Ym), "0000년 00월") + " 데이터변환..."
                    ' Conversion runs only when hosGubun is "2", the month is 200801 or later, and
                    ' Weibgu is not "2". Other months just advance the bar.
                    If selR.hosGubun = "2" And Microsoft.VisualBasic.Left(monthRecord.Ym, 6) >= "200801" And Not Trim(selR.Weibgu) = "2" Then
                        ' The routine is chosen by the cutoff month. 201910 uses LDRGListConv, and
                        ' 201911 onward uses LDRGListConv090.
                        If Trim(monthRecord.Ym) < "201911" Then
                            LDRGListConv(msSqlCon, selR.Saup, monthRecord.Ym)
                        Else
                            LDRGListConv090(msSqlCon, selR.Saup, monthRecord.Ym)
                        End If
                        ' Runs after whichever LDRG routine was chosen, for each qualifying month.
                        specifyLIstConv(msSqlCon, selR.Saup, monthRecord.Ym)

                    End If
                End With

                ' Clears the record so the next month starts from a fresh value.
                monthRecord = Nothing
            End If

            With motherForm.barMain
                ' Percent of months done. With 2 of 4 months processed, the bar shows 50 %.
                .Value = CLng((workTreatDatePercent / totRecord) * 100)
                .Text = .Value & " %"
            End With
            ' Steps one month back and wraps the year, so 201901 becomes 201812.
            workMM = workMM - 1
            If workMM < 1 Then
                workYYYY = workYYYY - 1
                workMM = 12
            End If
            workYm = Format(workYYYY, "0000") & Format(workMM, "00")
        Loop
        Finally
        ' Runs on success or on an exception. An exception still propagates afterwards, so the
        ' completion message below is skipped.
        buttonEnabled(True)

        msSqlCon.Close()
        msSqlCon = Nothing
        End Try

        ' Reached only when every month finished without an exception.
        MsgBox("환자평가표 변환 작업이 완료되었습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")


    End Sub


    ''' <summary>
    ''' Per-month settings filled by monthSelectRecordSetting. Initialize sets every field to an
    ''' empty string.
    ''' </summary>
    Private Structure monthSelectRecord

        Dim Ym As String       '료양연월'
        Dim Fymd As String       '?-시작일'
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
        Public Sub Initialize()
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
    ''' Holds one treatment row. Initialize clears the strings, sets both integer chart fields to 0,
    ''' and gives Jabo the default "0" rather than empty.
    ''' </summary>
    Private Structure kcomTreatmentRecord
        Dim hosptialGb As String
        Dim kChart1 As Integer
        Dim kChart2 As Integer
        Dim insuranGb As String
        Dim Gwa As String
        Dim treatDate As String
        Dim treatGb As String
        Dim treatResult As String
        Dim Condition As String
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
        Public Sub Initialize()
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

End Class
