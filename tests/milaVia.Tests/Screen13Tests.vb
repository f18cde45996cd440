' Screen 13 (frmOtherType13, 다솜): each visible job run from the screen as the main window opens it.
' The uploads read files that the tests write (a CP949 text export, an .xlsx) or the Spread test file
' data/spread/dasomibwon.xls into the staging tables test.dasominjuk / test.dasomibwon; the
' conversions read those into this part's own target database s13milavia (WSREC.DBDir during a test).
' Source charts start with 139 (the .xls holds 1001 and 00077).
Imports System.IO

Public Class Screen13Tests
    Implements IDisposable

    Private Const Target As String = "s13milavia"
    Private Const Charts As String = "('1001', '00077') OR di_chart LIKE '139%'"
    Private ReadOnly saved As pelnodexVarSetup.clsVarSetup.SuRec
    Private ReadOnly main As frmOtherConversion
    Private ReadOnly screen As frmOtherType13
    Private ReadOnly made As New List(Of String)

    Public Sub New()
        Connect()
        saved = WSREC
        WSREC.DBDir = Target
        Exec("DROP DATABASE IF EXISTS " & Target, "test")
        Exec("CREATE DATABASE " & Target, "test")
        ComNameSeek()
        ' As frmOtherConversion.subFormLoad opens the screen.
        main = New frmOtherConversion
        screen = New frmOtherType13
        OpenInMainWindow(main, screen)
        main.Show()
        screen.dasomTableCreate()
        Cleanup()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cleanup()
        Exec("DROP DATABASE IF EXISTS " & Target, "test")
        For Each f In made
            File.Delete(f)
        Next
        Release(main)
        WSREC = saved
    End Sub

    Private Shared Sub Cleanup()
        Exec("DELETE FROM dasominjuk WHERE di_chart IN " & Charts, "test")
        Exec("DELETE FROM dasomibwon WHERE di_chart IN " & Charts, "test")
        Exec("CREATE TABLE IF NOT EXISTS otherchart (oc_chart VARCHAR(10) NOT NULL, oc_suname VARCHAR(50) NOT NULL, oc_jumin VARCHAR(48) NOT NULL, PRIMARY KEY (oc_chart))", "test")
        Exec("DELETE FROM otherchart WHERE oc_chart IN " & Charts.Replace("di_chart", "oc_chart"), "test")
    End Sub

    Private Shared Sub Exec(sql As String, db As String)
        Assert.NotEqual(-1, My_EXECUTE(myCon, sql, db))
    End Sub

    Private Shared Function Rows(sql As String, Optional db As String = Target) As String()
        Return My_SELECT(myCon, sql, db).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Trim(v & "")))).ToArray()
    End Function

    ''' <summary>
    ''' Clicks a button that opens the file dialog; the dialog is answered with file through its Open
    ''' button when the file exists, else it is closed (Cancel), as a user would.
    ''' </summary>
    Private Function ClickWithFile(button As DevComponents.DotNetBar.ButtonX, file As String) As List(Of String)
        screen.fdlgConv.FileName = If(file, "")
        Dim shown As List(Of String) = Nothing
        If file IsNot Nothing AndAlso IO.File.Exists(file) Then
            WithFileOpened(Sub() shown = Answer(Sub() button.PerformClick()))
        Else
            WithFileDialog(Sub() shown = Answer(Sub() button.PerformClick()), DialogResult.Cancel)
        End If
        Return shown
    End Function

    Private Function Click(button As DevComponents.DotNetBar.ButtonX) As List(Of String)
        Return Answer(Sub() button.PerformClick())
    End Function

    Private Function TempFile(name As String) As String
        Dim f As String = Path.Combine(Path.GetTempPath(), "screen13-" & Guid.NewGuid().ToString("N") & "-" & name)
        made.Add(f)
        Return f
    End Function

    <Fact>
    Public Sub Patient_export_upload_stages_dasominjuk()
        Dim csv As String = TempFile("injuk.csv")
        File.WriteAllText(csv, "차트번호,수진자명,주민번호,피보험자,유형,최초내원,최종내원,전화,핸드폰,주소,이메일,메모" & vbCrLf &
                               "139001,김 일삼,390101-1234567,,국민건강,2039.03.01,2039.03.05,02-139-0001,010-139-0001,삼구로 1,a@b.kr,첫'방문" & vbCrLf &
                               ",빈차트,390303-1234567,,일반,,,,,,," & vbCrLf, Text.Encoding.GetEncoding(949))
        Assert.Equal({"인적사항파일 업로드가 완료되었습니다.!!"}, ClickWithFile(screen.cmdConv5, csv))
        ' The header and a row without a chart are skipped; blanks leave the name, dots the dates, quotes the text.
        Assert.Equal({"139001|김일삼|3901011234567||국민건강|20390301|20390305|02-139-0001|010-139-0001|삼구로 1|a@b.kr|첫방문"},
                     Rows("SELECT * FROM dasominjuk WHERE di_chart IN " & Charts, "test"))
    End Sub

    <Fact>
    Public Sub Patients_write_wj_and_bh()
        Exec("INSERT INTO dasominjuk VALUES ('139001', '김일삼', '3901011234567', '', '국민건강', '20390301', '', '02-139-0001', '010-139-0001', '삼구로 1', '', '메모'), " &
             "('139002', '박이삼', '3902022234567', '박부모', '의료급여2종', '', '', '', '', '', '', '')", "test")
        Exec("INSERT INTO otherchart VALUES ('139002', '박이삼', " & Encryptsql("3902022000001") & ")", "test")
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(screen.cmdConv6))
        ' New patients take the next free charts and keep the source chart in wj_xray; the resident
        ' number comes from otherchart, else the first seven digits of the staged one.
        Dim wj As String() = {"00000001|139001|김일삼|3901011000000|20390301|20390301|02-139-0001|010-139-0001|삼구로 1|메모",
                              "00000002|139002|박이삼|3902022000001|19950101|19950101||||"}
        Assert.Equal(wj, Rows("SELECT wj_chart, wj_xray, wj_suname, " & Decryptsql("wj_jumin") & ", wj_fymd, wj_lymd, wj_tel, wj_hptel, wj_juso, wj_chamgo FROM wj ORDER BY 1"))
        ' 국민 is 04; 의료 2종 is 05 class 2; the insured is the patient himself when unnamed.
        Dim bh As String() = {"00000001|20390301|04||1|김일삼", "00000002|19950101|05|2|5|박부모"}
        Assert.Equal(bh, Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_jongbl, bh_kwange, bh_piboname FROM bh ORDER BY 1"))
        Assert.Equal(100, main.barSub.Value)
        ' A second run finds the patients by wj_xray and keeps their charts.
        Click(screen.cmdConv6)
        Assert.Equal(wj, Rows("SELECT wj_chart, wj_xray, wj_suname, " & Decryptsql("wj_jumin") & ", wj_fymd, wj_lymd, wj_tel, wj_hptel, wj_juso, wj_chamgo FROM wj ORDER BY 1"))
        Assert.Equal(bh, Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_jongbl, bh_kwange, bh_piboname FROM bh ORDER BY 1"))
    End Sub

    ' The Spread stand-in reads an .xls (made with LibreOffice) and an .xlsx through the
    ' screen's hidden grid: values by .Value, the memo column by .Text through its number format.
    <Fact>
    Public Sub Admission_sheets_upload_stages_dasomibwon_and_otherchart()
        Assert.Equal({"인적사항파일 업로드가 완료되었습니다.!!"}, ClickWithFile(screen.cmdConv19, Path.Combine(AppDir, "data", "spread", "dasomibwon.xls")))
        Dim xlsx As String = TempFile("ibwon.xlsx")
        WriteXlsx(xlsx, "yyyy-mm-dd", {New Object() {"번호", "차트번호", "수진자명", "주민번호", "유형", "입원일", "퇴원일", "진료과", "메모", "사업장기호"},
                                       New Object() {1, 139003, "최삼삼", "390303-1234567", "국민", "2039.03.01", "2039.03.10", "내과", #3/5/2039#, "13900001"}})
        ClickWithFile(screen.cmdConv19, xlsx)
        ' The numbered row without a chart is skipped; a numeric chart keeps its digits, a text one its zeros.
        Assert.Equal({"00077|김영희|9002022345678|21|20240201||외과|3.5|",
                      "1001|홍길동|8001011234567|11|20240115|20240120|내과|재원중|12345678",
                      "139003|최삼삼|3903031234567|국민|20390301|20390310|내과|2039-03-05|13900001"},
                     Rows("SELECT di_chart, di_suname, " & Decryptsql("di_jumin") & ", di_yuhyung, di_ibymd, di_teymd, di_kwamyung, di_memo, di_saupkiho FROM dasomibwon WHERE di_chart IN " & Charts & " ORDER BY 1", "test"))
        Assert.Equal({"00077|김영희|9002022345678", "1001|홍길동|8001011234567", "139003|최삼삼|3903031234567"},
                     Rows("SELECT oc_chart, oc_suname, " & Decryptsql("oc_jumin") & " FROM otherchart WHERE oc_chart IN " & Charts.Replace("di_chart", "oc_chart") & " ORDER BY 1", "test"))
    End Sub

    <Fact>
    Public Sub Admissions_write_it_ich_bsh_and_the_missing_insurance()
        ' The patient as 인적사항 left it: in wj (source chart in wj_xray), with no insurance yet.
        TableExist(myCon, "", Target, "wj", True)
        TableExist(myCon, "", Target, "bh", True)
        Exec("INSERT INTO wj (wj_auto, wj_chart, wj_suname, wj_jumin, wj_xray, wj_sex, wj_birthday, wj_enctype) VALUES (1, '00000001', '김일삼', " & Encryptsql("3901011234567") & ", '139001', '1', '19390101', 'Y')", Target)
        Exec("INSERT INTO dasomibwon VALUES ('139001', '김일삼', " & Encryptsql("3901011234567") & ", '국민', '20390301', '20390310', '내과', '첫입원', ''), " &
             "('139001', '김일삼', " & Encryptsql("3901011234567") & ", '국민', '20390401', '', '내과', '', '')", "test")
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(screen.cmdConv7))
        ' A discharge date closes the stay at 12:00 (gubun 2); a stay without one stays open (gubun 0).
        Assert.Equal({"00000001|20390301|20390310|2|1200|김일삼|3901011234567|첫입원", "00000001|20390401||0||김일삼|3901011234567|"},
                     Rows("SELECT it_chart, it_ibymd, it_teymd, it_gubun, it_tetime, it_suname, " & Decryptsql("it_jumin") & ", it_chamgo FROM it ORDER BY 2"))
        Assert.Equal({"00000001|20390301|04|20390301|20390310|2", "00000001|20390401|04|20390401||0"},
                     Rows("SELECT ch_chart, ch_ibymd, ch_yuhyung, ch_startymd, ch_endymd, ch_gubun FROM ich ORDER BY 2"))
        Assert.Equal({"00000001|20390301|20390301|01", "00000001|20390401|20390401|01"},
                     Rows("SELECT bsh_chart, bsh_ibymd, bsh_ymd, bsh_jinchal FROM bsh ORDER BY 2"))
        ' The patient had no 국민 insurance: one is added from the first admission.
        Assert.Equal({"00000001|20390301|04|1"}, Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_kwange FROM bh"))
        Assert.Equal("입퇴원변환 => (2/2)", main.lblInfoMain.Text)
        Assert.Equal(100, main.barSub.Value)
    End Sub

    <Fact>
    Public Sub Conversions_without_staged_rows_say_so()
        Exec("DELETE FROM dasominjuk", "test")
        Exec("DELETE FROM dasomibwon", "test")
        Assert.Equal({"변환할 인적사항이 없습니다.!!"}, Click(screen.cmdConv6))
        Assert.Equal({"변환할 입퇴원이 없습니다.!!"}, Click(screen.cmdConv7))
        ' The target tables are made all the same.
        Assert.Equal({"bh", "bsh", "ich", "it", "piinformation", "sjc", "sw", "wj"},
                     Rows("SELECT table_name FROM information_schema.tables WHERE table_schema = '" & Target & "' AND table_name NOT LIKE '%log' ORDER BY 1"))
        Assert.True(screen.tabConv.Enabled)
    End Sub

    <Fact>
    Public Sub Uploads_without_a_chosen_file_ask_for_one()
        Assert.Equal({"인적사항 엑셀파일을 선택하세요.!!"}, ClickWithFile(screen.cmdConv5, Nothing))
        Assert.Equal({"인적사항 엑셀파일을 선택하세요.!!"}, ClickWithFile(screen.cmdConv19, Path.Combine(Path.GetTempPath(), "screen13-none.xls")))
        Assert.Empty(Rows("SELECT * FROM dasominjuk WHERE di_chart IN " & Charts, "test"))
        Assert.True(screen.tabConv.Enabled)
    End Sub

    <Fact>
    Public Sub A_cancelled_dialog_does_not_upload_the_file_chosen_before()
        Dim csv As String = TempFile("injuk.csv")
        File.WriteAllText(csv, "차트번호,수진자명,주민번호,피보험자,유형,최초내원,최종내원,전화,핸드폰,주소,이메일,메모" & vbCrLf &
                               "139001,김일삼,390101-1234567,,국민건강,2039.03.01,,,,,," & vbCrLf, Text.Encoding.GetEncoding(949))
        ' The dialog still holds the file of an earlier upload; the user cancels it this time.
        screen.fdlgConv.FileName = csv
        Dim shown As List(Of String) = Nothing
        WithFileDialog(Sub() shown = Answer(Sub() screen.cmdConv5.PerformClick()), DialogResult.Cancel)
        Assert.Equal({"인적사항 엑셀파일을 선택하세요.!!"}, shown)
        Assert.Empty(Rows("SELECT * FROM dasominjuk WHERE di_chart IN " & Charts, "test"))
    End Sub

End Class
