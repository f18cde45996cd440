' Converts records from another system into this program's local tables. itConvOne turns one
' source row into an admission record and then two child records that carry that admission's key,
' so the order of inserts matters. Before inserting, it makes sure a matching bh record exists
' through bhInsert. sutakConv rebuilds the dp list of outsourced-test institutions from distinct
' unit values read over the SQL Server connection. nixCodeMake is a standalone code formatter.
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon
Imports milaVia.modOtherStructure
Imports System.Data.SqlClient
Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Writes it, then ich, then bsh. ich and bsh copy myitR.Auto, so the it row must exist and its
    ''' key must be known first. Returns True on every path shown.
    ''' </summary>
    Private Function itConvOne(ByVal msCon As SqlConnection, ByVal dR As DataRow, ByVal Ibymd As String, ByVal Teymd As String) As Boolean
        Dim myitR As cspCalculateStructure.clsCalculateStructure.itRecord = New cspCalculateStructure.clsCalculateStructure.itRecord
        Dim ComChart As String
        Dim DasomYuhyung As String = ""
        Dim mybhR As cspCalculateStructure.clsCalculateStructure.bhRecord = New cspCalculateStructure.clsCalculateStructure.bhRecord
        Dim wjAuto As Double = 0
        Dim Gongsang As String = ""
        ComChart = Trim(dR("di_chart") & "")
        DasomYuhyung = Trim(dR("di_yuhyung") & "")
        '요양기호 가져오기
        mybhR.Initialize()
        ' The later uses of mybhR.saupKiho, mybhR.Jongbl and Gongsang read only what this call
        ' leaves in them.
        mybhR.Yuhyung = dasomYuhyungSeek(DasomYuhyung, mybhR.saupKiho, mybhR.Jongbl, Gongsang)
        '==================================================================================================================
        '입원테이블에 insert
        '===================================================================================================================
        myitR.Initialize()
        ' wjAuto goes into the same call and is later copied to mybhR.wjAuto.
        myitR.Chart = otherChartSeek(ComChart, wjAuto, True)
        myitR.Ibymd = Ibymd
        myitR.IbTime = ""
        myitR.Fymd = Trim(myitR.Ibymd)
        myitR.Saup = "01"
        myitR.Jinchal = "01"
        myitR.Chojae = "2"
        myitR.Teymd = Teymd
        myitR.TeTime = ""
        myitR.Gubun = "0"
        ' A discharge date switches Gubun from "0" to "2". Because TeTime was just set to "", a
        ' discharged row always gets "1200". An admission with no discharge date keeps Gubun "0"
        ' and an empty TeTime, and ich copies both.
        If Trim(myitR.Teymd) <> "" Then
            myitR.Gubun = "2"
            If Trim(myitR.TeTime) = "" Then
                myitR.TeTime = "1200"
            End If
        End If
        myitR.bsCode = ""
        myitR.doLoad = "3"
        myitR.ibLoad = "2"
        myitR.Chamgo = SqlStr(Trim(dR("di_memo") & ""), 0)
        myitR.sangGubun = "0"
        myitR.teDaegi = "0"
        myitR.Username = ""
        myitR.Etc1 = ""
        myitR.Etc2 = 0
        myitR.Etc3 = ""
        myitR.Etc4 = "0"
        myitR.Etc5 = ""
        myitR.encType = UCase(WSREC.Setup237)
        myitR.Gongsang = Gongsang
        mybhR.wjAuto = wjAuto
        mybhR.Chart = myitR.Chart
        mybhR.Chymd = myitR.Ibymd
        mybhR.Kwange = "1"
        With myitR
            '21.02.04 자격
            If InjukSeek(myitR.Chart, mybhR.Yuhyung, myitR.Ibymd, "", .Suname, .Jumin, "", "", "", .Sex, .birthDay) = False Then
                mybhR.Piboname = .Suname
                bhInsert(mybhR)
                InjukSeek(myitR.Chart, mybhR.Yuhyung, myitR.Ibymd, "", .Suname, .Jumin, "", "", "", .Sex, .birthDay)
            End If
        End With
        itTableInsert(myitR)
        ' If the insert leaves Auto at 0, the key is read back by chart and admission date.
        If myitR.Auto = 0 Then myitR.Auto = itAutoSeek(myitR.Chart, myitR.Ibymd)
        ' Example: an Ibymd of "20210204" is shown as "2021년 02월 04일".
        motherForm.lblInfoSub.Text = "입퇴원변환 => 차트번호:" & myitR.Chart & "  수진자명:" & myitR.Suname & "  입원일자:" & Format(Val(myitR.Ibymd), "0000년 00월 00일")
        '======================================================================================================================================
        'ich insert
        '======================================================================================================================================
        Dim myichR As cspCalculateStructure.clsCalculateStructure.ichRecord = New cspCalculateStructure.clsCalculateStructure.ichRecord
        myichR.Initialize()
        myichR.itAuto = myitR.Auto
        myichR.Chart = Trim(myitR.Chart)
        myichR.Ibymd = Trim(myitR.Ibymd)
        myichR.Saup = Trim(myitR.Saup)
        myichR.Etc2 = mybhR.Jongbl
        myichR.Yuhyung = mybhR.Yuhyung
        myichR.Jabo = "0"
        myichR.Kwamok = "03"
        myichR.ToyakIlsu = 0
        myichR.simChk = "0"
        myichR.Etc1 = 0
        myichR.Sang = 0
        myichR.bonKumak = 0
        myichR.Etc3 = ""
        myichR.Etc4 = "0"
        myichR.Etc5 = "0"
        myichR.Startymd = Trim(myitR.Ibymd)
        ' Endymd stays empty for a patient who has not been discharged.
        myichR.Endymd = Trim(myitR.Teymd)
        myichR.TeTime = Trim(myitR.TeTime)
        myichR.Gubun = myitR.Gubun
        ichTableInsert(myichR)
        '=========================================================================================================================================
        'bsh insert
        '=========================================================================================================================================
        Dim mybshR As cspCalculateStructure.clsCalculateStructure.bshRecord = New cspCalculateStructure.clsCalculateStructure.bshRecord
        mybshR.Initialize()
        mybshR.itAuto = myitR.Auto
        mybshR.Chart = myitR.Chart
        mybshR.Ibymd = myitR.Ibymd
        mybshR.Ymd = myitR.Ibymd
        ' The history entry is fixed at 12:00 on the admission date, whatever the admission time.
        mybshR.Time = "1200"
        mybshR.bsCode = myitR.bsCode
        mybshR.Jinchal = myitR.Jinchal
        mybshR.Sayu = ""
        bshTableInsert(mybshR)
        '=========================================================================================================================================
        Return True
    End Function
    ''' <summary>
    ''' Writes at most one bh row per call. It prefers the newest row for the chart and type dated
    ''' on or before Chymd and updates only its codes. Failing that, it moves the newest later-dated
    ''' row back to Chymd. It inserts only when neither exists. Example: the only row is dated
    ''' 20210301 and Chymd is 20210204. The first query is empty, the second finds that row, and its
    ''' date becomes 20210204.
    ''' </summary>
    Private Sub bhInsert(ByVal bhR As bhRecord)
        Dim myDt As DataTable
        Dim tmpCommand As String = " SELECT * FROM bh "
        tmpCommand = tmpCommand & " WHERE bh_chart = '" & Replace(bhR.Chart, "'", "''") & "' "
        tmpCommand = tmpCommand & " AND bh_yuhyung = '" & Replace(bhR.Yuhyung, "'", "''") & "' "
        ' Dates are compared as strings, so this relies on the fixed yyyymmdd form.
        tmpCommand = tmpCommand & " AND bh_chymd <= '" & Replace(bhR.Chymd, "'", "''") & "' "
        tmpCommand = tmpCommand & " ORDER BY bh_chymd DESC "
        myDt = My_SELECT(myCon, tmpCommand, WSREC.DBDir)

        If myDt.Rows.Count < 1 Then
            myDt.Dispose()
            myDt = Nothing
            tmpCommand = " SELECT * FROM bh "
            tmpCommand = tmpCommand & " WHERE bh_chart = '" & Replace(bhR.Chart, "'", "''") & "' "
            tmpCommand = tmpCommand & " AND bh_yuhyung = '" & Replace(bhR.Yuhyung, "'", "''") & "' "
            tmpCommand = tmpCommand & " AND bh_chymd > '" & Replace(bhR.Chymd, "'", "''") & "' "
            tmpCommand = tmpCommand & " ORDER BY bh_chymd DESC "
            myDt = My_SELECT(myCon, tmpCommand, WSREC.DBDir)

            If myDt.Rows.Count < 1 Then
                bhTableInsert(bhR)
            Else
                ' Row 0 is the latest date because of ORDER BY bh_chymd DESC.
                Dim wjAuto As Double = myDt.Rows(0).Item("bh_auto")

                tmpCommand = " UPDATE bh SET "
                tmpCommand = tmpCommand & " bh_chymd = '" & Replace(bhR.Chymd, "'", "''") & "', "
                tmpCommand = tmpCommand & " bh_saupkiho = '" & Replace(bhR.saupKiho, "'", "''") & "', "
                tmpCommand = tmpCommand & " bh_acceptno = '" & Replace(bhR.acceptNO, "'", "''") & "', "
                tmpCommand = tmpCommand & " bh_vouchno = '" & Replace(bhR.vouchNO, "'", "''") & "' "
                ' The key is concatenated unquoted as a number.
                tmpCommand = tmpCommand & " WHERE bh_auto = " & wjAuto & " "
                My_EXECUTE(myCon, tmpCommand, WSREC.DBDir)
            End If
        Else
            ' Unlike the branch above, bh_chymd is left unchanged, because this row already falls
            ' on or before the admission date.
            Dim wjAuto As Double = myDt.Rows(0).Item("bh_auto")
            tmpCommand = " UPDATE bh SET "
            tmpCommand = tmpCommand & " bh_saupkiho = '" & Replace(bhR.saupKiho, "'", "''") & "', "
            tmpCommand = tmpCommand & " bh_acceptno = '" & Replace(bhR.acceptNO, "'", "''") & "', "
            tmpCommand = tmpCommand & " bh_vouchno = '" & Replace(bhR.vouchNO, "'", "''") & "' "
            tmpCommand = tmpCommand & " WHERE bh_auto = " & wjAuto & " "
            My_EXECUTE(myCon, tmpCommand, WSREC.DBDir)
        End If
        myDt.Dispose()
        myDt = Nothing
    End Sub
    ''' <summary>
    ''' Replaces every dp row of gubun "01" except code "00". Codes are numbered "01", "02" and so
    ''' on, following the ascending unit order of the source query.
    ''' </summary>
    Private Sub sutakConv(ByVal msCon As SqlConnection)
        Dim wjDt As DataTable
        Dim tmpCommand As String
        Dim maxR, jjR As Integer
        Dim mydp As dpRecord = New dpRecord
        Dim sutakCounter As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        TableCreate(myCon, "", WSREC.DBDir, "dp")
        'dp
        tmpCommand = " SELECT DISTINCT unit FROM talmero "
        tmpCommand = tmpCommand & " WHERE ( br1 = 30 OR br1 = 31 )"
        tmpCommand = tmpCommand & " AND unit <> '' "
        tmpCommand = tmpCommand & " AND br4 < 2 "
        tmpCommand = tmpCommand & " ORDER BY unit ASC "
        wjDt = MSSQL_SELECT(msCon, tmpCommand, "")
        ' The check runs before the DELETE, so an empty source leaves the existing dp list
        ' untouched.
        If wjDt.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", MsgBoxStyle.Information, "예 제 시 스 템 (주)")
            wjDt = Nothing
            Exit Sub
        End If
        tmpCommand = " DELETE FROM dp "
        tmpCommand = tmpCommand & " WHERE dp_gubun IN ( '01' ) "
        tmpCommand = tmpCommand & " AND dp_code <> '00' "
        ' Code "00" survives the delete, while the new rows start at "01", so the two do not
        ' collide.
        My_EXECUTE(myCon, tmpCommand, WSREC.DBDir)
        maxR = wjDt.Rows.Count
        jjR = 0
        For Each wjRow As DataRow In wjDt.Rows
            ' Lets the form repaint the progress bar during the loop.
            Application.DoEvents()
            jjR = jjR + 1
            sutakCounter = sutakCounter + 1
            mydp.Initialize()
            mydp.Gubun = "01"
            ' Past 99 rows the format widens, so the 100th code is "100".
            mydp.Code = Format(sutakCounter, "00")
            mydp.Yoyangkiho = Trim(wjRow.Item("Unit") & "")
            mydp.Myung = ""
            mydp.Chamgo = "00"
            dpTableInsert(mydp)

            With motherForm.barSub
                ' Example: with 3 units, the bar shows 33 and then 67. CLng rounds halves to even,
                ' so 1 of 8 gives 12.5, which shows as 12.
                .Value = CLng(jjR / maxR * 100)
                .Text = .Value & " %"
            End With
        Next
        wjDt = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 제 시 스 템 (주)")
    End Sub

    ''' <summary>
    ''' Checks a leading "0" first. For example, "0123" becomes "/123" rather than being padded. Any
    ''' other numeric text is padded to eight digits, so "4567" becomes "00004567". Anything else,
    ''' including an empty string, is returned unchanged.
    ''' </summary>
    Private Function nixCodeMake(ByVal nixCode As String) As String
        If Strings.Left(nixCode, 1) = "0" Then
            nixCodeMake = "/" & Trim(Mid(nixCode, 2))
        ElseIf IsNumeric(nixCode) Then
            nixCodeMake = Format(Val(nixCode), "00000000")
        Else
            nixCodeMake = nixCode
        End If
    End Function

End Class
