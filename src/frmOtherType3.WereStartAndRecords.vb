' Converts one month of outpatient visit rows from a SQL Server source into calculation records
' and writes them to the target tables. wereStart and wereStartH each select the month's visit
' rows joined to the doctor table, split between them by the doctor's dctr_gwam value. For each
' row they copy the columns into a brainJinryoRecord, build a jrRecord with jrStructureSetting,
' insert a jnRecord, and pass the row on to the further conversion methods. Source table names
' come from the form's tblR, and the month range and target tables come from the monthSelectRecord
' passed in. Both loops report progress on motherForm's sub bar and label.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports FarPoint.Win.Spread
Imports System.Data.OracleClient
Imports pelnodexModCommon.modCommon
Partial Public Class frmOtherType3
	Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Holds the source table names that the queries splice straight into their FROM clauses, so
    ''' each field must already be a usable table name before wereStart or wereStartH runs.
    ''' </summary>
    Private Structure tableRecord
        Public medmTbl As String
        Public dctrTbl As String
        Public bedmTbl As String
        Public orgmTbl As String
        Public chamTbl As String
        Public chamEtcTbl As String
        Public chaoTbl As String
        Public iinfTbl As String
        Public iinfsTbl As String
        Public bhisTbl As String
        Public suorTbl As String
        Public mommTbl As String
        Public momnTbl As String
        Public danbTbl As String
        Public danjTbl As String
        Public daniTbl As String
        Public usagTbl As String
        Public toiaTbl As String
        Public tomaTbl As String
        Public slabTbl As String
        Public slabsTbl As String
        Public sradpTbl As String
        Public hotkeyTbl As String
        Public hotkeysTbl As String
        Public ijubTbl As String
        Public ichbTbl As String
        Public idamTbl As String
        Public idisTbl As String
        Public ojubTbl As String
        Public odisTbl As String
        Public odamTbl As String
        Public cbangTbl As String
        Public ochbTbl As String

        ''' <summary>
        ''' Blanks every table name; any query built before the names are set again would have an
        ''' empty table name.
        ''' </summary>
        Public Sub Initialize()
            medmTbl = ""
            dctrTbl = ""
            bedmTbl = ""
            orgmTbl = ""
            chamTbl = ""
            chamEtcTbl = ""
            chaoTbl = ""
            iinfTbl = ""
            iinfsTbl = ""
            bhisTbl = ""
            suorTbl = ""
            mommTbl = ""
            momnTbl = ""
            danbTbl = ""
            danjTbl = ""
            daniTbl = ""
            usagTbl = ""
            toiaTbl = ""
            tomaTbl = ""
            slabTbl = ""
            slabsTbl = ""
            sradpTbl = ""
            hotkeyTbl = ""
            hotkeysTbl = ""
            ijubTbl = ""
            ichbTbl = ""
            idamTbl = ""
            idisTbl = ""
            ojubTbl = ""
            odisTbl = ""
            odamTbl = ""
            cbangTbl = ""
            ochbTbl = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Describes one month being converted: Fymd and Lymd bound the visit-date range (both ends
    ''' inclusive in the queries), Ym feeds the progress label, and jinryoDbName with the jn/jc
    ''' table fields names where converted rows are inserted.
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
        Dim jinryoDbName As String
        Dim syTable As String
        Dim jsiTable As String
        Dim disiTable As String
        Dim triTable As String
        Dim jsoTable As String
        Dim disoTable As String
        Dim troTable As String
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
            jsiTable = ""
            disiTable = ""
            triTable = ""
            jsoTable = ""
            disoTable = ""
            troTable = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Pairs a day string with three unit prices; Initialize clears the string and zeroes all three
    ''' prices.
    ''' </summary>
    Private Structure usrDangaRecord
        Dim Ymd As String
        Dim boDanga As Double
        Dim jbDanga As Double
        Dim ilDanga As Double
        Sub Initialize()
            Ymd = ""
            boDanga = 0
            jbDanga = 0
            ilDanga = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Converts the visits whose doctor's dctr_gwam sorts below '80'. It returns False only when
    ''' the month has no such rows, and True once any row exists, whatever the per-row conversions
    ''' do.
    ''' </summary>
    Private Function wereStart(ByVal mscon As SqlConnection, ByVal msR As monthSelectRecord) As Boolean
        Dim jrTable As DataTable = Nothing
        Dim Sql As String
        Dim FLAG As Boolean
        Dim dRow As DataRow
        Dim brainR As brainJinryoRecord
        Dim jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        Dim jnR As pelnodexCalculateStructure.clsCalculateStructure.jnRecord
        
        Dim totalCnt As Integer
        Dim currCnt As Integer
        Dim jrChk As String
        Dim jrchk2 As String
        Dim syDup As Integer
        Dim jyDup As Integer
        Dim jcCnt As Integer

        jrchk2 = ""
        jrChk = ""

        FLAG = False

        brainR = New brainJinryoRecord
        jrR = New pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        jnR = New pelnodexCalculateStructure.clsCalculateStructure.jnRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""
        ' The join keeps only visits whose hospital id and doctor key match a doctor row.
        ' dctr_gwam is compared as a string, so '79' lands here while '80' and '9' both go to
        ' wereStartH.
        Sql = " SELECT a.* FROM " & tblR.ojubTbl & " a , " & tblR.dctrTbl & " b "
        Sql = Sql & vbLf & " WHERE a.ojub_hid = b.dctr_hid  "
        Sql = Sql & vbLf & " AND a.ojub_dctr = b.dctr_key "
        Sql = Sql & vbLf & " AND b.dctr_gwam < '80' "
        ' Doubling single quotes keeps a quote inside the date text from ending the SQL literal
        ' early.
        Sql = Sql & vbLf & " AND a.ojub_date >= '" & Replace(msR.Fymd, "'", "''") & "' "
        Sql = Sql & vbLf & " AND a.ojub_date <= '" & Replace(msR.Lymd, "'", "''") & "' "
        ' The sort keeps a patient's rows for the same date and doctor next to each other, because the
        ' duplicate check below only compares each row with the one just before it.
        Sql = Sql & vbLf & " ORDER BY a.ojub_cham ASC, a.ojub_date ASC, a.ojub_dctr ASC "

        ' An empty result returns False before any progress text or insert happens.
        jrTable = MSSQL_SELECT(mscon, Sql, "")
        If jrTable.Rows.Count < 1 Then
            jrTable = Nothing
            wereStart = False
            Exit Function
        End If
        wereStart = True
        totalCnt = jrTable.Rows.Count
        currCnt = 0
        ' DoEvents on each row keeps the form repainting and responsive during a long month.
        For Each dRow In jrTable.Rows
            System.Windows.Forms.Application.DoEvents()


            currCnt = currCnt + 1

            ' brainR is reused for every row, so it is re-initialized before the row's columns are
            ' copied in; the Chart number is looked up from the patient key rather than read from
            ' the row.
            brainR.Initialize()
            brainR.hid = Trim(dRow.Item("ojub_hid") & "")
            brainR.Cham = Trim(dRow.Item("ojub_cham") & "")
            brainR.Yymmdd = Trim(dRow.Item("ojub_date") & "")
            brainR.ID = Trim(dRow.Item("ojub_dctr") & "")
            brainR.Orgm = Trim(dRow.Item("ojub_orgm") & "")
            brainR.Jeung = Trim(dRow.Item("ojub_jeung") & "")
            brainR.Dae = Trim(dRow.Item("ojub_dae") & "")
            brainR.tPrt = Trim(dRow.Item("ojub_tprt") & "")
            brainR.Part = Trim(dRow.Item("ojub_part") & "")
            brainR.Bohoja = Trim(dRow.Item("ojub_Bohoja") & "")
            brainR.Chojae = Trim(dRow.Item("ojub_chojae") & "")
            brainR.Juya = Trim(dRow.Item("ojub_Juya") & "")
            brainR.Time = Trim(dRow.Item("ojub_time") & "")
            brainR.Bunup = Trim(dRow.Item("ojub_exce") & "")
            brainR.mCode = Trim(dRow.Item("ojub_Mcode") & "")
            brainR.Preg = Trim(dRow.Item("ojub_Preg") & "")
            brainR.homeTend = Trim(dRow.Item("ojub_home_tend") & "")
            brainR.Chart = brainChartSeek(brainR.Cham)


            ' The key is patient, date and doctor concatenated with no separator, and it is
            ' compared with the previous row's key below.
            jrchk2 = brainR.Cham & brainR.Yymmdd & brainR.ID
            jrStructureSetting(jrR, msR, brainR, dRow, "2")
            ' Val turns the digit strings into numbers so the custom format can split them into
            ' the year, month and day parts shown in the label.
            motherForm.lblinfosub.Text = "외래진료내역변환 => (" & currCnt & "/" & totalCnt & ")  변환년월:" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."

            jnR = jnRecordSetting(jrR)

            jcCnt = 0

            ' Only the first row of each patient/date/doctor run inserts a jn record and converts
            ' its notes, so two source rows for the same visit give one jn row. jcCnt is zeroed
            ' first so WereJCConv2 numbers the notes from 1.
            If Trim(jrChk) <> Trim(jrchk2) Then
                jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)
                Me.WereJCConv2(mscon, msR, brainR, jrR, jcCnt)
                jrChk = jrchk2
            End If

            ' Unlike the block above, this runs for every source row, duplicates included.
            Me.wereJsConv(mscon, msR, brainR, jrR)


            ' syDup is reset for each row, and the same jyDup and syDup variables are handed to
            ' both conversions that follow.
            syDup = 0

            Me.wereJyConv(mscon, msR, brainR, jrR, jyDup, syDup)
            Me.wereKbConv(mscon, msR, brainR, jrR, jyDup, syDup)
            With motherForm.barSub
                ' With 3 of 8 rows done, 3 / 8 * 100 = 37.5 and CLng rounds to the even value 38;
                ' with 1 of 8, 12.5 becomes 12.
                .Value = CLng(currCnt / totalCnt * 100)
                .Text = .Value & " %"
            End With

        Next
        jrTable = Nothing
    End Function


    ''' <summary>
    ''' Turns the note rows (ochb table) of one visit into jc records. The visit is matched on
    ''' hospital id, patient, date, tPrt and doctor. Dup is shared with the caller and counts up
    ''' across the inserted rows.
    ''' </summary>
    Private Function WereJCConv2(ByVal mscon As SqlConnection, _
                                 ByVal msR As monthSelectRecord, _
                                 ByVal bjR As brainJinryoRecord, _
                                 ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, _
                                 ByRef Dup As Integer) As Boolean

        Dim Sql As String
        Dim jcTable As DataTable
        Dim dRow As DataRow
        Dim jcR As pelnodexCalculateStructure.clsCalculateStructure.jcRecord

        jcR = New pelnodexCalculateStructure.clsCalculateStructure.jcRecord

        Sql = " SELECT * FROM " & tblR.ochbTbl & "  "
        Sql = Sql & vbLf & " WHERE ochb_hid = '" & Replace(bjR.hid, "'", "''") & "' "
        Sql = Sql & vbLf & " AND ochb_cham = '" & Replace(bjR.Cham, "'", "''") & "' "
        Sql = Sql & vbLf & " AND ochb_date = '" & Replace(bjR.Yymmdd, "'", "''") & "' "
        Sql = Sql & vbLf & " AND ochb_tprt = '" & Replace(bjR.tPrt, "'", "''") & "' "
        Sql = Sql & vbLf & " AND ochb_dctr = '" & Replace(bjR.ID, "'", "''") & "' "

        jcTable = MSSQL_SELECT(mscon, Sql, "")

        ' Returns False when the visit has no note rows at all; True otherwise, even if every row
        ' is then skipped.
        If jcTable.Rows.Count < 1 Then
            jcTable = Nothing
            WereJCConv2 = False
            Exit Function
        End If
        For Each dRow In jcTable.Rows
            ' Rows with a blank ochb_ref1 are skipped before Dup is raised, so the sequence
            ' numbers cover only inserted rows: ref1 values "a", "", "b" are stored with Dup 1 and
            ' 2.
            If Trim(Trim(dRow("ochb_ref1") & "")) = "" Then Continue For
            Dup += 1
            jcR.Initialize()
            ' Each jc record takes its link and visit fields from the jrRecord built by the
            ' caller, so jrStructureSetting must have run first.
            jcR.jrAuto = jrR.Auto
            jcR.Saup = jrR.Saup
            jcR.Weibgu = jrR.Weibgu
            jcR.Chart = jrR.Chart
            jcR.Yuhyung = jrR.Yuhyung
            jcR.Jinchal = jrR.Jinchal
            jcR.Dd = Trim(jrR.Dd)
            jcR.Ymd = Trim(jrR.Ymd)
            jcR.Dup = Dup
            jcR.chGubun = "1"
            jcR.spGubun = "1"
            jcR.spCode = "MX999"
            jcR.ysCode = ""
            jcR.jyDup = 0

            ' The note text goes into Chamgo; the code fields above are fixed constants, the same
            ' for every note row.
            jcR.Chamgo = GetStr(Trim(dRow("ochb_ref1") & ""), 0)
            jcR.Username = ""
            jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)

        Next
        jcTable = Nothing
        WereJCConv2 = True

    End Function

    ''' <summary>
    ''' Converts the visits whose doctor's dctr_gwam sorts at or above '80', with the same return
    ''' rule as wereStart. Here every source row inserts its own jn record with no duplicate check,
    ''' and Part is read from ojub_tprt.
    ''' </summary>
    Private Function wereStartH(ByVal mscon As SqlConnection, ByVal msR As monthSelectRecord) As Boolean
        Dim jrTable As DataTable = Nothing
        Dim Sql As String
        Dim FLAG As Boolean
        Dim dRow As DataRow
        Dim brainR As brainJinryoRecord
        Dim jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        Dim jnR As pelnodexCalculateStructure.clsCalculateStructure.jnRecord

        Dim totalCnt As Integer
        Dim currCnt As Integer

        Dim jrChk As String
        Dim jyDup As Integer
        Dim jcCnt As Integer
        
        FLAG = False

        brainR = New brainJinryoRecord
        jrR = New pelnodexCalculateStructure.clsCalculateStructure.jrRecord
        jnR = New pelnodexCalculateStructure.clsCalculateStructure.jnRecord
        
        motherForm.barSub.Value = 0
        motherForm.lblInfoSub.Text = ""
        Sql = " SELECT a.* FROM " & tblR.ojubTbl & " a , " & tblR.dctrTbl & " b "
        Sql = Sql & vbLf & " WHERE a.ojub_hid = b.dctr_hid "
        Sql = Sql & vbLf & " AND a.ojub_dctr = b.dctr_key "
        Sql = Sql & vbLf & " AND b.dctr_gwam >= '80' "
        Sql = Sql & vbLf & " AND a.ojub_date >= '" & Replace(msR.Fymd, "'", "''") & "' "
        Sql = Sql & vbLf & " AND a.ojub_date <= '" & Replace(msR.Lymd, "'", "''") & "' "
        ' Rows are ordered by patient and date only, since nothing here compares neighbouring
        ' rows.
        Sql = Sql & vbLf & " ORDER BY a.ojub_cham ASC, a.ojub_date ASC "

        jrTable = MSSQL_SELECT(mscon, Sql, "")
        If jrTable.Rows.Count < 1 Then
            jrTable = Nothing
            wereStartH = False
            Exit Function
        End If
        wereStartH = True
        totalCnt = jrTable.Rows.Count
        currCnt = 0
        jcCnt = 0
        For Each dRow In jrTable.Rows
            System.Windows.Forms.Application.DoEvents()


            currCnt = currCnt + 1

            brainR.Initialize()
            brainR.Cham = Trim(dRow.Item("ojub_cham") & "")
            brainR.Yymmdd = Trim(dRow.Item("ojub_date") & "")
            brainR.ID = Trim(dRow.Item("ojub_dctr") & "")
            brainR.Orgm = Trim(dRow.Item("ojub_orgm") & "")
            brainR.Jeung = Trim(dRow.Item("ojub_jeung") & "")
            brainR.Dae = Trim(dRow.Item("ojub_dae") & "")
            brainR.Part = Trim(dRow.Item("ojub_tprt") & "")
            brainR.Bohoja = Trim(dRow.Item("ojub_Bohoja") & "")
            brainR.Chojae = Trim(dRow.Item("ojub_chojae") & "")
            brainR.Juya = Trim(dRow.Item("ojub_Juya") & "")
            brainR.Time = Trim(dRow.Item("ojub_time") & "")
            brainR.Bunup = Trim(dRow.Item("ojub_exce") & "")
            brainR.mCode = Trim(dRow.Item("ojub_Mcode") & "")
            brainR.Preg = Trim(dRow.Item("ojub_Preg") & "")
            brainR.Chart = brainChartSeek(brainR.Cham)

            jrchk = brainR.Cham & brainR.Yymmdd & brainR.ID
            ' jrR is cleared for each row before it is filled, so no field carries over from the
            ' previous visit.
            jrR.Initialize()

            jrStructureSetting(jrR, msR, brainR, dRow, "2")

            jnR = jnRecordSetting(jrR)
            jnTableInsert(msR.jinryoDbName, msR.jnTable, jnR)
            motherForm.lblinfosub.Text = "외래진료내역변환 => (" & currCnt & "/" & totalCnt & ")  변환년월:" & Format(Val(msR.Ym), "0000년 00월") & " 차트번호:" & jrR.Chart & " 수진자명:" & jrR.Suname & " 진료일자:" & Format(Val(jrR.Ymd), "0000년 00월 00일") & " 자료 변환중..."
          

            Me.wereJsConv(mscon, msR, brainR, jrR)

            ' jyDup starts again at zero for each row before wereJyConvH receives it.
            jyDup = 0

            Me.wereJyConvH(mscon, msR, brainR, jrR, jyDup)
           
            With motherForm.barSub
                .Value = CLng(currCnt / totalCnt * 100)
                .Text = .Value & " %"
            End With

        Next
        jrTable = Nothing
    End Function


    ''' <summary>
    ''' Any text whose first character is "1" selects the first business type; anything else,
    ''' including an empty box, selects the second.
    ''' </summary>
    Private Sub cmbYh_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYh.DropDownClosed
        If Trim(Microsoft.VisualBasic.Left(cmbYh.Text, 1)) = "1" Then
            cmbSaup.Text = "01 사업자"
        Else
            cmbSaup.Text = "02 사업자"
        End If
    End Sub

    ''' <summary>
    ''' Clicking the label fills the server, login and password boxes with fixed default values.
    ''' </summary>
    Private Sub lblBase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBase.Click
        txtServer.Text = "192.168.1.195"
        txtID.Text = "sa"
        txtPassword.Text = "<password>"
    End Sub
    ''' <summary>
    ''' Carries the raw visit columns from the source row into jrStructureSetting and the conversion
    ''' methods. The two loops fill different subsets, so only the fields each loop sets should be
    ''' relied on downstream.
    ''' </summary>
    Private Structure brainJinryoRecord
        Dim hid As String
        Dim Cham As String
        Dim Yymmdd As String
        Dim ID As String
        Dim Orgm As String
        Dim Jeung As String
        Dim Dae As String
        Dim tPrt As String
        Dim Part As String
        Dim Bohoja As String
        Dim Chojae As String
        Dim Juya As String
        Dim Time As String
        Dim Bunup As String
        Dim Vcode As String
        Dim mCode As String
        Dim Selindex As String
        Dim Preg As String
        Dim Ibymd As String
        Dim Teyakilsu As Integer
        Dim homeTend As String
        Dim Chart As String
        Dim Yuhyung As String
        Dim Jinchal As String
        Dim Kwamok As String
        Dim Jongbl As String
        
        Sub Initialize()
            Cham = ""
            Yymmdd = ""
            ID = ""
            Orgm = ""
            Jeung = ""
            Dae = ""
            Part = ""
            Bohoja = ""
            Chojae = ""
            Juya = ""
            Time = ""
            Bunup = ""
            Vcode = ""
            mCode = ""
            Selindex = ""
            Preg = ""
            Ibymd = ""
            Teyakilsu = 0
            homeTend = ""
            Chart = ""
            Yuhyung = ""
            Jinchal = ""
            Kwamok = ""
            Jongbl = ""
        End Sub

    End Structure

    Private Sub cmdIlyun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIlyun.Click

    End Sub
End Class
