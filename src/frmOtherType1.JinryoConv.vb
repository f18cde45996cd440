' Converts clinical records month by month for the business chosen in selR, writing them into
' monthly tables of that business's jinryo database. cmdJinryoConv_Click drives the run. It walks
' from the end month back to the start month, and for each month calls monthSelectRecordSetting to
' build a monthSelectRecord of date bounds and table names. It then may clear earlier rows through
' jinryoDelete, runs ibwonStart and/or wereStart according to selR.Weibgu, and calls HistoryAdd.
' ibwonCheck and usrAdmSeek are lookups that fill a usrJinryoRecord or ByRef strings. State is
' shared through selR, myCon, WSREC and motherForm's progress bar and labels.
Imports MySql.Data.MySqlClient
Imports DevComponents
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports System.Windows.Forms

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.modPelnodexCalculate
Imports pelnodexModComRecord

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm


    ''' <summary>
    ''' Fills msR for month Ym (yyyyMM) and returns False when a yearly source table is missing.
    ''' Fymd and Lymd are clipped to the selected range. For example, with Symd 20200315, Eymd
    ''' 20200510 and Ym 202004, Fymd is 20200401 and Lymd is "202004" plus NalsuGaesan2(2020, 4).
    ''' With Ym 202003, Fymd becomes 20200315.
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, Ym As String) As Boolean
        msR.Initialize()

        msR.Ym = Ym
        ' Only the first six characters (yyyyMM) of the selected dates are compared with Ym.
        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            ' When the start and end fall in the same month, both bounds come straight from the
            ' selection.
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        Else
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Fymd = Ym & "01"
                msR.Lymd = selR.Eymd
            Else
                msR.Fymd = Ym & "01"
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        End If
        ' Monthly target tables are named prefix plus yyyyMM inside WSREC.JinryoDir & Saup.
        ' TableExist is called on each with True, and its result is ignored.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym
        msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, "jinryo", msR.jinryoDbName, msR.syTable, True)

        ' Source tables are yearly, named prefix plus yyyy, in the "test" database. They are
        ' checked with False, so a missing one stops this month.
        msR.jsiTable = "jsi" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.disiTable = "disi" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.triTable = "tri" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.jsoTable = "jso" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.disoTable = "diso" & Microsoft.VisualBasic.Left(Ym, 4)
        msR.troTable = "tro" & Microsoft.VisualBasic.Left(Ym, 4)

        ' Weibgu "0" means both kinds; "1" selects the tables whose messages say inpatient (입원),
        ' and "2" the outpatient (외래) ones checked below.
        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
            If TableExist(myCon, "", "test", msR.jsiTable, False) = False Then
                MsgBox(" 입원 진료명단 데이터가 없습니다.!!" & vbCrLf & "진료자료복사 작업을 수행하세요.!!", vbInformation, "샘 플 시 스 템 (주)")
                Return False
            End If
            If TableExist(myCon, "", "test", msR.disiTable, False) = False Then
                MsgBox(" 입원 진료상병 데이터가 없습니다.!!" & vbCrLf & "진료자료복사 작업을 수행하세요.!!", vbInformation, "샘 플 시 스 템 (주)")
                Return False
            End If
            If TableExist(myCon, "", "test", msR.triTable, False) = False Then
                MsgBox(" 입원 진료내역 데이터가 없습니다.!!" & vbCrLf & "진료자료복사 작업을 수행하세요.!!", vbInformation, "샘 플 시 스 템 (주)")
                Return False
            End If
        End If

        If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
            If TableExist(myCon, "", "test", msR.jsoTable, False) = False Then
                MsgBox(" 외래 진료명단 데이터가 없습니다.!!" & vbCrLf & "진료자료복사 작업을 수행하세요.!!", vbInformation, "샘 플 시 스 템 (주)")
                Return False
            End If
            If TableExist(myCon, "", "test", msR.disoTable, False) = False Then
                MsgBox(" 외래 진료상병 데이터가 없습니다.!!" & vbCrLf & "진료자료복사 작업을 수행하세요.!!", vbInformation, "샘 플 시 스 템 (주)")
                Return False
            End If
            If TableExist(myCon, "", "test", msR.troTable, False) = False Then
                MsgBox(" 외래 진료내역 데이터가 없습니다.!!" & vbCrLf & "진료자료복사 작업을 수행하세요.!!", vbInformation, "샘 플 시 스 템 (주)")
                Return False
            End If
        End If
        ' Reached only when every source table required by Weibgu exists.
        Return True
    End Function

    ''' <summary>
    ''' Runs the whole conversion. Inputs are validated first, then shared tables are ensured, then
    ''' months are processed from latest to earliest while the main progress bar is updated.
    ''' </summary>
    Private Sub cmdJinryoConv_Click(sender As Object, e As EventArgs) Handles cmdJinryoConv.Click

        Dim Year As Integer
        Dim Month As Integer
        Dim Fymd As String
        Dim msR As monthSelectRecord
        msR = New monthSelectRecord()

        motherForm.barMain.Value = 0
        motherForm.lblInfoMain.Text = ""

        ' selR must be refreshed from the form here, because every later check and query reads it.
        selectRecordSetting()
        If Trim(selR.Saup) = "" Then
            MsgBox("사업자를 선택하세요.!!", vbInformation, "샘 플 시 스 템 (주)")
            Exit Sub
        End If

        ' Works as a string comparison because both dates are fixed-width yyyyMMdd.
        If Trim(selR.Symd) > Trim(selR.Eymd) Then
            MsgBox("시작일자가 종료일자 보다 큽니다.!!", vbInformation, "샘 플 시 스 템 (주)")
            Exit Sub
        End If

        ''2020-07-15 변환동 테이블 생성
        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)

        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)

        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)

        ' Buttons stay disabled for the whole loop and are re-enabled only after the last month.
        Call buttonEnabled(False)

        Dim mDateDiff As Integer
        ' Inclusive month count, used as the progress denominator. For 20200315 to 20200510,
        ' Format gives "2020-03-15" and "2020-05-10", DateDiff("m") is 2, and the result is 3.
        mDateDiff = DateDiff("m", Format(Val(selR.Symd), "0000-00-00"), Format(Val(selR.Eymd), "0000-00-00")) + 1

        Dim midx As Integer = 0
        ' Starts at the end month and steps backward until it passes the start month.
        Fymd = Microsoft.VisualBasic.Left(selR.Eymd, 6)
        Do While Trim(Fymd) >= Trim(Microsoft.VisualBasic.Left(selR.Symd, 6))
            ' Lets the form repaint and handle input between months.
            Application.DoEvents()

            Year = Val(Microsoft.VisualBasic.Left(Fymd, 4))
            Month = Val(Mid(Fymd, 5, 2))

            ' A month whose source tables are missing is skipped without being counted in midx, so
            ' the bar can finish below 100.
            If monthSelectRecordSetting(msR, Fymd) = True Then
                midx += 1
                If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "1" Then
                    motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 입원 데이터변환..."
                    ' Old rows of this kind are removed only when the user asked for it, and
                    ' before the new ones are written.
                    If selR.jinryoDelete = True Then
                        jinryoDelete(msR, "1")
                    End If


                    If ibwonStart(msR) = True Then

                        memoryDispose()
                        ' With a single kind selected, history is written right after that kind.
                        ' With "0", it is written once after both kinds, below.
                        If Trim(selR.Weibgu) <> "0" Then
                            Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable,
                                              msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                            memoryDispose()
                        End If

                    End If
                End If
                If Trim(selR.Weibgu) = "0" Or Trim(selR.Weibgu) = "2" Then
                    motherForm.lblInfoMain.Text = Format(myVal(msR.Ym), "0000년 00월") & " 외래 데이터변환..."
                    If selR.jinryoDelete = True Then
                        jinryoDelete(msR, "2")
                    End If

                    If wereStart(msR) = True Then
                        memoryDispose()
                        If Trim(selR.Weibgu) <> "0" Then
                            Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable,
                    msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                            memoryDispose()
                        End If
                    End If
                End If
                If Trim(selR.Weibgu) = "0" Then
                    Call HistoryAdd(msR.jinryoDbName, selR.Saup, selR.Weibgu, msR.Ym, msR.jrTable,
                    msR.jcTable, msR.jsTable, msR.jyTable, motherForm.barSub, motherForm.lblInfoSub, False)
                    memoryDispose()
                End If

                ' A fresh record is used for the next month; monthSelectRecordSetting also calls
                ' Initialize on it.
                msR = New monthSelectRecord
            End If
            With motherForm.barMain
                ' For example, midx 2 of mDateDiff 3 gives 66.67, which CLng rounds to 67.
                .Value = CLng(midx / mDateDiff * 100)
                .Text = .Value & " %"

            End With

            ' Steps back one month with year rollover: 202001 becomes 201912.
            Month = Month - 1
            If Month < 1 Then
                Year = Year - 1
                Month = 12
            End If

            Fymd = Format(Year, "0000") & Format(Month, "00")
        Loop

        Call buttonEnabled(True)

        MsgBox("진료자료변환 작업이 완료되었습니다.!!", vbInformation, "샘 플 시 스 템 (주)")
    End Sub
    ''' <summary>
    ''' Deletes rows of the selected business and the given Weibgu from the seven monthly tables of
    ''' msR, limited to Fymd through Lymd. Saup is escaped; Weibgu and the dates are concatenated as
    ''' given.
    ''' </summary>
    Private Sub jinryoDelete(msR As monthSelectRecord, Weibgu As String)
        Dim sql As String

        sql = " DELETE FROM " & msR.jrTable & " "
        sql = sql & " WHERE jr_saup = '" & MySqlHelper.EscapeString(selR.Saup & "") & "' "
        sql = sql & " AND jr_weibgu = '" & Weibgu & "' "
        sql = sql & " AND jr_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND jr_ymd <= '" & msR.Lymd & "' "

        My_EXECUTE(myCon, sql, msR.jinryoDbName)

        sql = " DELETE FROM " & msR.jcTable & " "
        sql = sql & " WHERE jc_saup = '" & MySqlHelper.EscapeString(selR.Saup & "") & "' "
        sql = sql & " AND jc_weibgu = '" & Weibgu & "' "
        sql = sql & " AND jc_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND jc_ymd <= '" & msR.Lymd & "' "

        My_EXECUTE(myCon, sql, msR.jinryoDbName)

        ' Unlike the other tables, jn has no date filter, so every row of this business and kind
        ' in that month's jn table is removed.
        sql = " DELETE FROM " & msR.jnTable & " "
        sql = sql & " WHERE jn_saup = '" & MySqlHelper.EscapeString(selR.Saup & "") & "' "
        sql = sql & " AND jn_weibgu = '" & Weibgu & "' "

        My_EXECUTE(myCon, sql, msR.jinryoDbName)

        sql = " DELETE FROM " & msR.jsTable & " "
        sql = sql & " WHERE js_saup = '" & MySqlHelper.EscapeString(selR.Saup & "") & "' "
        sql = sql & " AND js_weibgu = '" & Weibgu & "' "
        sql = sql & " AND js_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND js_ymd <= '" & msR.Lymd & "' "

        My_EXECUTE(myCon, sql, msR.jinryoDbName)

        sql = " DELETE FROM " & msR.jyTable & " "
        sql = sql & " WHERE jy_saup = '" & MySqlHelper.EscapeString(selR.Saup & "") & "' "
        sql = sql & " AND jy_weibgu = '" & Weibgu & "' "
        sql = sql & " AND jy_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND jy_ymd <= '" & msR.Lymd & "' "

        My_EXECUTE(myCon, sql, msR.jinryoDbName)

        sql = " DELETE FROM " & msR.kbTable & " "
        sql = sql & " WHERE kb_saup = '" & MySqlHelper.EscapeString(selR.Saup & "") & "' "
        sql = sql & " AND kb_weibgu = '" & Weibgu & "' "
        sql = sql & " AND kb_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND kb_ymd <= '" & msR.Lymd & "' "

        My_EXECUTE(myCon, sql, msR.jinryoDbName)

        sql = " DELETE FROM " & msR.syTable & " "
        sql = sql & " WHERE sy_saup = '" & MySqlHelper.EscapeString(selR.Saup & "") & "' "
        sql = sql & " AND sy_weibgu = '" & Weibgu & "' "
        sql = sql & " AND sy_ymd >= '" & msR.Fymd & "' "
        sql = sql & " AND sy_ymd <= '" & msR.Lymd & "' "

        My_EXECUTE(myCon, sql, msR.jinryoDbName)

    End Sub

    ''' <summary>
    ''' Looks up the inpatient header by joining it and ich on chart and admission date, and filters
    ''' on ujR.Chart and it_chamgo = iNumber. Only the first matching row is used. On no match it
    ''' returns False and leaves ujR unchanged.
    ''' </summary>
    Private Function ibwonCheck(ByRef ujR As usrJinryoRecord) As Boolean
        Dim sql As String
        Dim DtChk As DataTable

        ' The it and ich tables are read from WSREC.DBDir, where the click handler makes sure they
        ' exist before any month runs.
        sql = " SELECT it_jinchal, ch_yuhyung, ch_kwamok, ch_etc2 FROM it, ich "
        sql = sql & " WHERE it_chart = ch_chart "
        sql = sql & " AND it_ibymd = ch_ibymd "
        sql = sql & " AND it_chart = '" & MySqlHelper.EscapeString(ujR.Chart & "") & "' "
        sql = sql & " AND it_chamgo = '" & ujR.iNumber & "' "

        DtChk = My_SELECT(myCon, sql, WSREC.DBDir)
        If DtChk.Rows.Count < 1 Then
            Return False
        End If

        ' Each value is concatenated with "" before Trim, so a DBNull field becomes an empty
        ' string.
        ujR.Yuhyung = Trim(DtChk.Rows(0).Item("ch_yuhyung") & "")
        ujR.Jinchal = Trim(DtChk.Rows(0).Item("it_jinchal") & "")
        ujR.Kwamok = Trim(DtChk.Rows(0).Item("ch_kwamok") & "")
        ujR.Jongbl = Trim(DtChk.Rows(0).Item("ch_etc2") & "")

        DtChk = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Reads three fields from adm in the "test" database for this record's iNumber and uChart. All
    ''' three outputs are set to empty strings when no row matches.
    ''' </summary>
    Private Sub usrAdmSeek(ujR As usrJinryoRecord, ByRef saupKiho As String,
                            ByRef jungNO As String, ByRef Piboname As String)
        Dim DtAdm As DataTable
        Dim sql As String

        sql = " SELECT 필드20, 필드21, 필드22 FROM adm "
        ' iNumber is written unquoted here, unlike in ibwonCheck, so 필드1 is compared as a number.
        sql = sql & " WHERE 필드1 = " & ujR.iNumber & " "
        sql = sql & " AND 필드2 = '" & MySqlHelper.EscapeString(ujR.uChart & "") & "' "

        DtAdm = My_SELECT(myCon, sql, "test")
        If DtAdm.Rows.Count < 1 Then
            saupKiho = ""
            jungNO = ""
            Piboname = ""
        Else
            ' Each value is trimmed and passed through GetStr with 0 before it is returned through
            ' the ByRef parameters.
            saupKiho = pelnodexModCommon.modCommon.GetStr(Trim(DtAdm.Rows(0).Item("필드20") & ""), 0)
            jungNO = pelnodexModCommon.modCommon.GetStr(Trim(DtAdm.Rows(0).Item("필드21") & ""), 0)
            Piboname = pelnodexModCommon.modCommon.GetStr(Trim(DtAdm.Rows(0).Item("필드22") & ""), 0)
        End If
        DtAdm = Nothing

    End Sub

End Class
