' Screen 9 (frmOtherType9, EMR): its jobs run from the screen's buttons on a source that the tests
' make in dbbasic, dbinfor, dbchart and dbslip (SQL Server databases, served by the TDS stand-in
' from the MariaDB databases of the same names). Several jobs empty their target table first
' (doctor, bs, dp, br), so the screen writes into target databases of this part (WSREC.DBDir,
' JinryoDir and MisDir point at them while a test runs), which are dropped afterwards.
' Charts and codes of this part start with 9909.
Public Class Screen9Tests
    Implements IDisposable

    Private Const Db As String = "milavia_s9"
    Private savedDir As String, savedJinryo As String, savedMis As String

    Public Sub New()
        Connect()
        ComNameSeek()
        Run("DROP DATABASE IF EXISTS " & Db, "DROP DATABASE IF EXISTS jinryo_s901", "CREATE DATABASE " & Db, "CREATE DATABASE jinryo_s901",
            "CREATE DATABASE IF NOT EXISTS dbbasic", "CREATE DATABASE IF NOT EXISTS dbinfor", "CREATE DATABASE IF NOT EXISTS dbchart", "CREATE DATABASE IF NOT EXISTS dbslip")
        ' The connection's current database may be one that was dropped; the program only changes
        ' it when the name differs.
        myCon.ChangeDatabase(Db)
        savedDir = WSREC.DBDir : savedJinryo = WSREC.JinryoDir : savedMis = WSREC.MisDir
        WSREC.DBDir = Db : WSREC.JinryoDir = "jinryo_s9" : WSREC.MisDir = "hjinryo_s9"
        Source("dbbasic.병원정보", "적용일, 요양기관기호, 산재기호, 명칭, 대표자, 청구담당성명, 청구담당주민번호, 우편번호, 주소, 전화번호, 전송번호, 사업자번호")
        Source("dbbasic.사용자정보", "코드, 직종, 삭제, 근무기간1 DATE, 근무기간2 DATE, 등록일시 DATETIME, 성명, 표시성명, 면허번호, 부서코드")
        Source("dbbasic.병실정보", "병동, 병실, 병상 INT, 적용일 DATE")
        Source("dbbasic.조합정보", "보험유형, 조합기호, 명칭")
        Source("dbbasic.수탁의뢰기관정보", "기관기호, 명칭")
        Source("dbbasic.수가정보", "코드, 전산코드, 명칭, EDI구분, 양한방, 행위, 관련코드, 보험, 자보, 산재, 항, 목, 수탁의뢰, 수탁의뢰기관, 효능, 투여량, 횟수, 일수, 예외사유, 용법, 사용중지일1")
        Source("dbbasic.단가정보", "코드, 적용일, 보험수가 DOUBLE, 자보수가 DOUBLE, 산재수가 DOUBLE, 상대가치점수 DOUBLE")
        Source("dbbasic.약속처방", "코드, 순번 INT, 삭제, 분류, 명칭, 수가코드, 처방명칭, 보험적용, 투여량, 일수, 횟수, 용법")
        Source("dbbasic.약속처방_부서별", "구분, 코드, 순번 INT, 삭제, 수가계산, 분류, 명칭, 수가코드, 수가명칭, 보험적용, 처방명칭, 회투여량, 일수, 일횟수, 용법코드")
        Source("dbbasic.약속처방통합", "과코드구분, 과코드, 그룹1, 그룹2, 순번 INT, 삭제, 처방그룹코드, 처방코드, 처방코드구분, 처방세부분류, 처방명칭, 보험적용, 투여량, 일수, 횟수, 용법, 예외사유, Remark")
        Source("dbbasic.용법정보", "분류, 코드, 명칭, 식전, 아침, 점심, 저녁, 취침전, 행위산정")
        Source("dbinfor.환자정보", "등록번호, 성명, 생년월일, 자택전화, 휴대전화, 우편번호, 도로명주소, 주소, 최초내원일, 최종내원일, 최종진료의, 이메일수신, 진료실공용메모, 메모, 자격취득일, 조합기호, 보험유형, 대상구분, 보호자성명, 증번호")
        Source("dbinfor.자보정보", "등록번호, 순번 INT, 접수번호, 지불보증번호")
        Source("dbinfor.입원정보", "연번 INT, 등록번호, 삭제, 입원일, 입원시각, 최초입원일, 퇴원일, 퇴원시각, 병실, 병상 INT, 주치의, 진료과, 내원경로1, 내원경로2, 조합기호, 보험유형, 대상구분, 차상위구분")
        Source("dbinfor.내원정보", "연번 INT, 입원연번 INT, 등록번호, 외래입원, 내원일, 주야, 보험유형, 조합기호, 증번호, 차상위구분, 대상구분, 산정특례, 산정특례미적용, 진료과, 진료의, 내원구분, 내원시각, 수납시각, 전달내용, 원무전달내용, FU참고사항, 진행현황, 의약분업예외, 본인부담여부, 진료확인번호, 장기요양정액, 성명, 임부여부, 병실, 퇴원약조제일수 INT, 삭제")
        Source("dbinfor.전실전과정보", "입원연번 INT, 적용일, 구분, 변경후, 병상후, 주치의후, 삭제")
        Source("dbinfor.원외처방발급정보", "처방번호, 내원일, 교부번호 INT, 삭제")
        Source("dbinfor.환자별공통메모", "등록번호, 메모")
        Source("dbchart.장기요양점검표_목록", "순번 INT, 입원연번 INT, 등록번호, 개시일, 구분, 삭제")
        Source("dbchart.KMMSE", "등록번호, 작성일, KMMSE총점, CDR, GDS, 등록, 등록일시 DATETIME, 삭제")
        Source("dbchart.증상정보", "등록번호, 입원연번 INT, 처방번호 INT, 증상, 등록, 등록일시 DATETIME, 삭제")
        Source("dbslip.진단정보", "처방번호 INT, 입원연번 INT, 등록번호, 순번 INT, 상병코드, 상병명칭, 진료과목, 특정기호, 등록, RL, 의증")
        Source("dbslip.처방정보", "처방번호 INT, 입원연번 INT, 등록번호, 순번 INT, 처방코드, 처방명칭, 보험적용, 투여량, 횟수, 일수, 용법, 예외사유, 삭제")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WSREC.DBDir = savedDir : WSREC.JinryoDir = savedJinryo : WSREC.MisDir = savedMis
        Run("DROP DATABASE IF EXISTS " & Db, "DROP DATABASE IF EXISTS jinryo_s901")
        myCon.ChangeDatabase(savedDir)
        If TableExist(myCon, "", "test", "otherchart") Then Run("DELETE FROM test.otherchart WHERE oc_chart LIKE '9909%'")
        For Each t As String In made
            Run("DROP TABLE IF EXISTS " & t)
        Next
    End Sub

    Private ReadOnly made As New List(Of String)

    ' A source table; a column named without a type is text that defaults to '', numbers default to 0.
    Private Sub Source(table As String, columns As String)
        Dim cols = columns.Split(","c).Select(Function(c) c.Trim()).Select(Function(c) If(Not c.Contains(" "), c & " VARCHAR(200) NOT NULL DEFAULT ''", If(c.Contains("DATE"), c & " NULL", c & " NOT NULL DEFAULT 0")))
        Run("DROP TABLE IF EXISTS " & table, "CREATE TABLE " & table & " (" & String.Join(", ", cols) & ")")
        made.Add(table)
    End Sub

    Private Sub Run(ParamArray sqls As String())
        For Each sql As String In sqls
            Call New MySqlCommand(sql, myCon).ExecuteNonQuery()
        Next
    End Sub

    Private Function Rows(sql As String, Optional dbName As String = Db) As String()
        Return My_SELECT(myCon, sql, dbName).Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) v & ""))).ToArray()
    End Function

    Private Function Jinryo(sql As String) As String()
        Return Rows(sql, "jinryo_s901")
    End Function

    ' Opens the screen as the main window's subFormLoad does, in the shown main window.
    Private Function Open(main As frmOtherConversion) As frmOtherType9
        main.Show()
        Dim screen As New frmOtherType9
        OpenInMainWindow(main, screen)
        Return screen
    End Function

    ' Sets the screen's inputs, clicks one of its buttons (on the tab that holds it) and returns
    ' the messages shown; check looks at the main window afterwards. The upload's file dialog is
    ' answered with its Open button when setUp put in the name of a file that exists, else it is
    ' cancelled.
    Private Function Click(button As Func(Of frmOtherType9, Button), Optional setUp As Action(Of frmOtherType9) = Nothing, Optional check As Action(Of frmOtherConversion) = Nothing) As List(Of String)
        Using main As New frmOtherConversion
            Dim screen = Open(main)
            If setUp IsNot Nothing Then setUp(screen)
            Dim b = button(screen)
            If screen.SuperTabControlPanel2.Contains(b) Then screen.tabConv.SelectedTab = screen.SuperTabItem2
            Dim shown As List(Of String) = Nothing
            If IO.File.Exists(screen.fdlgConv.FileName) Then
                WithFileOpened(Sub() shown = Answer(Sub() b.PerformClick()))
            Else
                WithFileDialog(Sub() shown = Answer(Sub() b.PerformClick()), DialogResult.Cancel)
            End If
            If check IsNot Nothing Then check(main)
            Click = shown
        End Using
        Reopen()
    End Function

    Private Sub Outpatients(s As frmOtherType9, symd As Date, eymd As Date)
        s.optWe.Checked = True
        s.dtpSymd.Value = symd
        s.dtpEymd.Value = eymd
    End Sub

    ' Target tables as earlier jobs or the product leave them.
    Private Sub Target(ParamArray tables As String())
        For Each t In tables
            TableExist(myCon, "", Db, t, True)
        Next
    End Sub

    ' The patient 99090041 as the patient job leaves it: wj (found by its source number in wj_xray)
    ' and a bh row of type 06.
    Private Sub Patient()
        Target("wj", "bh")
        Run("INSERT INTO " & Db & ".wj (wj_chart, wj_suname, wj_jumin, wj_birthday, wj_sex, wj_xray, wj_enctype) VALUES ('99090041', '김환자', " & Encryptsql("9001151234567") & ", '19900115', '1', '99090041', 'Y')",
            "INSERT INTO " & Db & ".bh (bh_wjauto, bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_jungno, bh_piboname, bh_jongbl, bh_enctype) SELECT wj_auto, wj_chart, '20200101', '06', '1', '', '김환자', '', 'Y' FROM " & Db & ".wj")
    End Sub

    ' A drug, a commissioned test, a herbal code (left out) and a type-1 code not commissioned (left out).
    Private Sub Fees()
        Run("INSERT INTO dbbasic.수가정보 VALUES ('9909001', '644900010', '구공정', '3', '', '', '', '급여', '급여', '비급여', '3', '1', '', '', '111', '1', '3', '1', '', 'TID', '2099-12-31'), " &
            "('C9909', 'C9909', '구공검사', '1', '', '', '', '급여', '급여', '100%', '9', '', '1', '99090081', '', '', '', '', '', '', ''), " &
            "('9909H', '', '구공한약', '3', 'H', '', '', '급여', '', '', '3', '1', '', '', '', '', '', '', '', '', ''), ('9909X', '', '빠진검사', '1', '', '', '', '급여', '', '', '9', '', '', '', '', '', '', '', '', '', '')",
            "INSERT INTO dbbasic.단가정보 VALUES ('9909001', '2023-01-01', 100, 100, 100, 0), ('9909001', '2024-01-01', 120, 130, 140, 0), ('C9909', '2024-01-01', 5000, 5500, 6000, 80.5)")
    End Sub

    ' One outpatient visit on 2024-03-05 with its diagnosis, orders, prescription issue and
    ' symptom note; a visit in February and a deleted one. The fee codes are not converted yet.
    Private Sub Visits()
        Patient()
        Fees()
        Target("ys", "jk", "yj")
        Run("INSERT INTO dbinfor.내원정보 (연번, 입원연번, 등록번호, 외래입원, 내원일, 주야, 보험유형, 조합기호, 진료과, 진료의, 내원구분, 내원시각, FU참고사항, 성명, 삭제) VALUES " &
            "(101, 0, '99090041', 'O', '2024-03-05', 'D', '11', '1', '01', '99091', '001', '09:30', '다음주 재진', '김환자', ''), (102, 0, '99090041', 'O', '2024-02-28', 'D', '11', '1', '01', '99091', '004', '10:00', '', '김환자', ''), " &
            "(103, 0, '99090041', 'O', '2024-03-06', 'D', '11', '1', '01', '99091', '004', '10:00', '', '김환자', 'Y')",
            "INSERT INTO dbslip.진단정보 VALUES (101, 0, '99090041', 1, 'J00', '급성 비인두염', '', '', '김원장', 'R', '')",
            "INSERT INTO dbslip.처방정보 VALUES (101, 0, '99090041', 1, '9909001', '구공정', '급여', '1', '3', '3', 'TID', '', ''), (101, 0, '99090041', 2, '', '메모', '', '', '', '', '', '', ''), " &
            "(101, 0, '99090041', 3, 'C9909', '구공검사', '비급여', '1', '1', '1', '', '', ''), (101, 0, '99090041', 4, '9909001', '취소', '', '', '', '', '', '', 'Y')",
            "INSERT INTO dbinfor.원외처방발급정보 VALUES ('101', '2024-03-05', 5, '')",
            "INSERT INTO dbchart.증상정보 VALUES ('99090041', 0, 101, '기침 3일', '김원장', '2024-03-05 09:40:00', '')")
    End Sub

    <Fact>
    Public Sub Hospital_info_writes_the_latest_row_into_the_setup_keys()
        Run("INSERT INTO dbbasic.병원정보 VALUES ('2020-01-01', '99000001', '', '옛이름', '', '', '', '', '', '', '', ''), ('2024-01-01', '99090001', '99-0901-0', '구공요양병원', '김대표', '이청구', '9901011234567', '09909', '서울시 구공로 9', '02-990-9000', '02-990-9001', '9909000001')")
        Assert.Equal({"병원정보 변환이 완료되었습니다.!!"}, Click(Function(s) s.cmdConv1))
        ' A long-term care hospital (the screen's default) also sets 00/003, 00/111 and 01/026.
        Assert.Equal({"00|001|구공요양병원", "00|003|Y", "00|111|Y,20071231", "00|171|Y", "01|001|99090001", "01|002|9909010", "01|003|구공요양병원", "01|005|구공요양병원",
                      "01|006|김대표", "01|007|9909000001", "01|008|02-990-9000", "01|009|02-990-9001", "01|011|09909", "01|012|서울시 구공로 9", "01|013|병원", "01|014|2",
                      "01|015|김대표", "01|024|이청구", "01|025|9901011234567", "01|026|Y", "01|031|M", "01|032|", "01|043|Y"},
                     Rows("SELECT su_kwamok, su_no, su_value FROM setup ORDER BY su_kwamok, su_no"))
    End Sub

    <Fact>
    Public Sub Doctors_replace_the_doctor_table()
        Target("doctor")
        Run("INSERT INTO " & Db & ".doctor (doctor_code, doctor_name) VALUES ('99', '옛의사')",
            "INSERT INTO dbbasic.사용자정보 VALUES ('9909D2', 'D', '', '2021-05-01', '2023-12-31', '2021-05-01 09:00:00', '박구공', '박한의', '99092', '80'), ('9909D1', 'D', '', '2020-03-01', '2099-12-31', '2020-03-01 09:00:00', '김구공', '김원장', '99091', '01'), " &
            "('9909D3', 'D', 'Y', '2019-01-01', NULL, '2019-01-01 09:00:00', '삭제의사', '', '99093', '01'), ('9909N1', 'N', '', '2018-01-01', NULL, '2018-01-01 09:00:00', '간호사', '', '', '01')")
        Assert.Equal({"의사정보 변환이 완료되었습니다.!!"}, Click(Function(s) s.cmdConv2, check:=Sub(m) Assert.Equal(100, m.barSub.Value)))
        ' Codes follow the start dates; an end in 2099 means still working; 과 80 and above is a 한의사 of business 02.
        Assert.Equal({"01|20200301|01||김원장|김구공|99091|01|의사|1|99091", "02|20210501|02|20231231|박한의|박구공|99092|80|한의사|3|99092"},
                     Rows("SELECT doctor_code, doctor_ymd, doctor_saup, doctor_jungji, doctor_myung, doctor_name, doctor_meonheo, doctor_kwamok, doctor_jong, doctor_kind, doctor_etc10 FROM doctor ORDER BY doctor_code"))
    End Sub

    <Fact>
    Public Sub Rooms_replace_bs_with_one_station_a_ward()
        Target("bs")
        Run("INSERT INTO " & Db & ".bs (bs_dong, bs_sil, bs_bed) VALUES ('900', '0999', 1)",
            "INSERT INTO dbbasic.병실정보 VALUES ('3A', '306', 4, '2024-01-01'), ('3A', '305', 2, '2024-01-01'), ('5병동', '501', 1, '2024-02-01')")
        Assert.Equal({"병실변환이 완료되었습니다.!!"}, Click(Function(s) s.cmdConv3))
        Assert.Equal({"300|0305|02|20240101|99991231|3A|305", "300|0306|04|20240101|99991231|3A|306", "500|0501|01|20240201|99991231|5병동|501"},
                     Rows("SELECT bs_dong, bs_sil, bs_bed, bs_symd, bs_eymd, bs_etc2, bs_etc3 FROM bs ORDER BY bs_dong, bs_sil"))
        Assert.Equal({"300|3A", "500|5병동"}, Rows("SELECT bsb_station, bsb_stationname FROM bsbase WHERE bsb_station IN ('300', '500') ORDER BY bsb_station"))
    End Sub

    <Fact>
    Public Sub Insurer_codes_become_jh_rows_by_insurance_type()
        Run("INSERT INTO dbbasic.조합정보 VALUES ('11', '99090011', '구공직장'), ('51', '9909051', '구공보호'), ('55', '99090551', '긴보호'), ('21', '99090021', '구공자보')")
        Assert.Equal({"변환이 완료되었습니다.!!"}, Click(Function(s) s.cmdConv4))
        ' Type 05 only with a seven-character code; type 07 keeps its code in jh_etc1.
        Assert.Equal({"99090011|구공직장|06|", "99090021|구공자보|07|99090021", "9909051|구공보호|05|"},
                     Rows("SELECT jh_saupkiho, jh_saupmyung, jh_yuhyung, jh_etc1 FROM jh ORDER BY jh_saupkiho"))
    End Sub

    <Fact>
    Public Sub Excel_upload_keeps_resident_numbers_by_chart()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "screen9-injuk.xlsx")
        WriteXlsx(file, "yyyy-mm-dd", {New Object() {"차트", "성명", "주민번호"}, New Object() {"99090031", "김엑셀", "990101-1234567"}, New Object() {"", "빈차트", "9901011234567"},
                                       New Object() {"99090032", "주민없음", ""}, New Object() {"9909A", "문자차트", "9902021234567"}})
        Assert.Equal({"인적사항파일 업로드가 완료되었습니다.!!"}, Click(Function(s) s.cmdConv5, Sub(s) s.fdlgConv.FileName = file))
        ' Rows without a chart or a resident number are skipped.
        Assert.Equal({"99090031|김엑셀|9901011234567", "9909A|문자차트|9902021234567"},
                     Rows("SELECT oc_chart, oc_suname, " & Decryptsql("oc_jumin") & " FROM otherchart WHERE oc_chart LIKE '9909%' ORDER BY oc_chart", "test"))
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub Patients_become_wj_and_bh_rows()
        injukTableCreate()
        otherChartTableInsert("99090041", "김환자", "9001151234567")
        Run("INSERT INTO dbinfor.환자정보 VALUES ('99090041', '김환자', '1990-01-15', '02-990-0041', '010-9909-0041', '09-909', '서울시 도로명 41', '서울시 지번 41', '2020-01-02', '2024-03-05', '99091', 'kim@9909', '공용메모', '메모41', '2020-01-02', '99090011', '11', '', '', ''), " &
            "('99090042', '이자보', '', '', '', '', '', '서울시 지번 42', '', '', '', '', '', '', '', '', '21', '', '박보호', '0'), " &
            "('99090043', '최보호', '1950-05-05', '', '', '', '', '', '2021-01-01', '', '', '', '', '', '2022-02-02', '9909051', '51', '의료급여1종', '', '0')",
            "INSERT INTO dbinfor.자보정보 VALUES ('99090042', 1, 'J-1', 'G-1'), ('99090042', 2, 'J-2', 'G-2')")
        Assert.Equal({"인적사항변환이 완료되었습니다.!!!"}, Click(Function(s) s.cmdConv6, check:=Sub(m) Assert.Equal("인적사항변환(3/3) => 차트번호:99090043  수진자명:최보호", m.lblInfoSub.Text)))
        ' The resident number comes from the uploaded list; without one it is made of the birth date.
        ' The road-name address wins; missing visit dates fall back to 19950101.
        Assert.Equal({"99090041|김환자|9001151234567|19900115|M|02-990-0041|서울시 도로명 41|20200102|20240305|공용메모|메모41|99090041",
                      "99090042|이자보|0000000|18000000|F||서울시 지번 42|19950101|19950101|||99090042",
                      "99090043|최보호|50050000000|19500505|F|||20210101|20210101|||99090043"},
                     Rows("SELECT wj_chart, wj_suname, " & Decryptsql("wj_jumin") & ", wj_birthday, wj_sex, wj_tel, wj_juso, wj_fymd, wj_lymd, wj_chamgo, wj_memo, wj_xray FROM wj ORDER BY wj_chart"))
        ' Type 11 becomes 06 with code 1; 21 is 자동차보험 with the latest 자보 numbers; 51 is
        ' 의료급여 of the 종별 from 대상구분, its 증번호 0 left blank.
        Assert.Equal({"99090041|20200102|06|1|1|김환자||||", "99090042|19950101|07||5|박보호|0||J-2|G-2", "99090043|20220202|05|9909051|1|최보호||1||"},
                     Rows("SELECT bh_chart, bh_chymd, bh_yuhyung, bh_saupkiho, bh_kwange, bh_piboname, bh_jungno, bh_jongbl, bh_acceptno, bh_vouchno FROM bh ORDER BY bh_chart"))
    End Sub

    <Fact>
    Public Sub Admissions_become_it_ich_by_month_and_bsh()
        Patient()
        Target("bs")
        Run("INSERT INTO " & Db & ".bs (bs_dong, bs_sil, bs_etc3) VALUES ('300', '0305', '305'), ('300', '0306', '306')",
            "INSERT INTO dbinfor.입원정보 VALUES (1, '99090041', '', '2024-01-20', '10:30', '', '2024-03-10', '11:00', '305', 2, '99091', '01', '1', '2', '9909051', '51', '의료급여1종', ''), " &
            "(2, '99090041', 'Y', '2023-01-01', '', '', '', '', '', 0, '', '', '', '', '', '11', '', ''), (3, '99090041', '', '2023-05-01', '08:00', '', '2023-05-10', '09:00', '306', 1, '', '01', '', '', '', '11', '', '')",
            "INSERT INTO dbinfor.내원정보 (연번, 입원연번, 등록번호, 내원일, 내원구분, 주야) VALUES (11, 1, '99090041', '2024-01-20', '004', 'N')",
            "INSERT INTO dbinfor.전실전과정보 VALUES (1, '2024-02-01', '전실', '306', '3', '', '')",
            "INSERT INTO dbchart.장기요양점검표_목록 VALUES (1, 1, '99090041', '2024-02-15', '환자평가표', '')")
        Assert.Equal({"입퇴원변환이 완료되었습니다.!!!"}, Click(Function(s) s.cmdConv7))
        ' 초재진 comes from the admission day's visit (004 at night is 4, none is 7); the bed follows the room.
        Assert.Equal({"20230501|0800|20230510|0900|2|300030601|7|김환자", "20240120|1030|20240310|1100|2|300030502|4|김환자"},
                     Rows("SELECT it_ibymd, it_ibtime, it_teymd, it_tetime, it_gubun, it_bscode, it_chojae, it_suname FROM it WHERE it_chart = '99090041' ORDER BY it_ibymd"))
        ' A stay over several months is cut at each month's end; the assessment of 02-15 starts a
        ' period that closes the one before it. The care type 05 of a long-term care hospital is 1 in etc4.
        Assert.Equal({"20230501|20230501|20230510|06|2||0",
                      "20240120|20240120|20240131|05|1|1|1", "20240120|20240201|20240214|05|1|1|1", "20240120|20240215|20240229|05|1|1|1", "20240120|20240301|20240310|05|2|1|1"},
                     Rows("SELECT ch_ibymd, ch_startymd, ch_endymd, ch_yuhyung, ch_gubun, ch_etc2, ch_etc4 FROM ich WHERE ch_chart = '99090041' ORDER BY ch_ibymd, ch_startymd"))
        ' A stay without transfers keeps its admission room; a transfer takes the new room and bed.
        Assert.Equal({"20230501|20230501|300030601", "20240120|20240201|300030603"}, Rows("SELECT bsh_ibymd, bsh_ymd, bsh_bscode FROM bsh ORDER BY bsh_ibymd"))
    End Sub

    <Fact>
    Public Sub Labs_are_numbered_again_in_dp()
        Target("dp")
        Run("INSERT INTO " & Db & ".dp (dp_gubun, dp_code, dp_yoyangkiho) VALUES ('01', '00', '기본'), ('01', '05', '옛검사'), ('02', '01', '다른구분')",
            "INSERT INTO dbbasic.수탁의뢰기관정보 VALUES ('99090082', '구공랩'), ('99090081', '구공검사센터')")
        Assert.Equal({"위탁검사요양기관 변환이 완료되었습니다.!!!"}, Click(Function(s) s.cmdConv8))
        Assert.Equal({"01|00|기본|", "01|01|99090081|구공검사센터", "01|02|99090082|구공랩", "02|01|다른구분|"},
                     Rows("SELECT dp_gubun, dp_code, dp_yoyangkiho, dp_myung FROM dp ORDER BY dp_gubun, dp_code"))
    End Sub

    <Fact>
    Public Sub Fee_codes_become_ys_jk_and_yj()
        Fees()
        Target("dp")
        Run("INSERT INTO " & Db & ".dp (dp_gubun, dp_code, dp_yoyangkiho) VALUES ('01', '03', '99090081')")
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(Function(s) s.cmdConv9))
        ' Numeric codes are padded to eight digits; a commissioned test takes its lab's dp code and dose 1.1.
        Assert.Equal({"09909001|0310|3|||1|3|1|01|TID||0", "C9909|0923|1|03|99090081|1.1|||03|||1"},
                     Rows("SELECT ys_code, ys_hmcode, ys_yakgu, ys_sutakgu, ys_yoyangno, ys_ilto, ys_haesu, ys_day, ys_bucode, ys_yongbup, ys_jungji, ys_etc4 FROM ys ORDER BY ys_code"))
        ' Prices by date; a type-1 code without a jk row of its own takes money, not points.
        Assert.Equal({"09909001|20230101|644900010|||3|100|100|100", "09909001|20240101|644900010|||3|120|130|140", "C9909|20240101|C9909|||4|5000|5500|6000"},
                     Rows("SELECT jk_code, jk_ymd, jk_ycode, jk_bogu, jk_jbgu, jk_sjgu, jk_bodanga, jk_jbdanga, jk_ildanga FROM jk ORDER BY jk_code, jk_ymd"))
        Assert.Equal({"09909001|644900010|120|20240101", "C9909|C9909|5000|20240101"}, Rows("SELECT ys_code, jk_ycode, jk_bodanga, jk_ymd FROM yj ORDER BY ys_code"))
    End Sub

    ' A code without prices after one with prices: its yj row takes no price of the code before.
    <Fact>
    Public Sub Fee_code_without_prices_takes_no_price_of_the_code_before()
        Fees()
        Target("dp")
        Run("INSERT INTO dbbasic.수가정보 VALUES ('D9909', '644900020', '구공새약', '3', '', '', '', '급여', '급여', '급여', '3', '1', '', '', '', '1', '1', '1', '', '', '')")
        Assert.Equal({"약수가코드변환이 완료되었습니다.!!!"}, Click(Function(s) s.cmdConv9))
        Assert.Equal({"D9909|||"}, Rows("SELECT ys_code, jk_ycode, jk_bodanga, jk_ymd FROM yj WHERE ys_code = 'D9909'"))
    End Sub

    <Fact>
    Public Sub Bundles_become_mc_and_mce_with_their_groups()
        Fees()
        Target("ys", "jk", "yj")
        Run("INSERT INTO dbbasic.약속처방 VALUES ('9909MC', 1, '', '감기', '구공감기세트', '9909001', '구공정', '1', '1', '3', '3', 'TID'), ('9909MC', 2, '', '감기', '구공감기세트', '', '물 많이 드세요', '', '', '', '', ''), ('9909OLD', 1, 'Y', '', '삭제세트', '9909001', '', '', '', '', '', '')",
            "INSERT INTO dbbasic.약속처방_부서별 VALUES ('CT', '9909CT', 1, '', 'Y', '영상', '구공CT', 'C9909', '구공검사', '비급여', '', '1', '1', '1', '')",
            "INSERT INTO dbbasic.약속처방통합 VALUES ('공통', '01', '구공그룹', '구공묶음', 1, '', '', '9909001', '', '', '구공정', '비급여', '2', '3', '3', 'TID', '', '식후')")
        Assert.Equal({"묶음코드변환이 완료되었습니다.!!!"}, Click(Function(s) s.cmdConv10))
        Assert.Equal({"9909CT|20|구공CT|G0002|영상", "9909MC|99|구공감기세트|G0001|감기", "공통01|38|구공묶음|G0003|구공그룹"},
                     Rows("SELECT mc_code, mc_hmcode, mc_myung, mc_lgroup, mc_lgroupname FROM mc ORDER BY mc_code"))
        ' A row without a fee code is a note; 보험적용 1 is 3 and 비급여 is 2.
        Assert.Equal({"9909CT|1|C9909|2|1|1|1||", "9909MC|1|09909001|3|1|3|3|TID|", "9909MC|2|||||||물 많이 드세요", "공통01|1|09909001|2|2|3|3|TID|식후"},
                     Rows("SELECT mce_code, mce_dup, mce_yscode, mce_gupyeo, mce_ilto, mce_chongto, mce_haesu, mce_yongbup, mce_chamgo FROM mce ORDER BY mce_code, mce_dup"))
        Assert.Equal({"99|G0001|감기", "20|G0002|영상", "38|G0003|구공그룹"}, Rows("SELECT gb_gubun, gb_group, gb_groupname FROM groupbase ORDER BY gb_group"))
        ' Fee codes that were not converted yet are converted from the source on the way.
        Assert.Equal({"09909001", "C9909"}, Rows("SELECT ys_code FROM ys ORDER BY ys_code"))
    End Sub

    <Fact>
    Public Sub Usages_become_br_codes()
        Target("br")
        Run("INSERT INTO " & Db & ".br (br_code, br_myung) VALUES ('139999', '옛용법'), ('059999', '다른용법')",
            "INSERT INTO dbbasic.용법정보 VALUES ('내복약', '9901', '하루 세번 식후', 'N', 'N', 'Y', 'Y', 'Y', ''), ('주사', '9902', '근육주사', '', '', '', '', '', 'KK020')")
        Assert.Equal({"용법변환이 완료되었습니다.!!!"}, Click(Function(s) s.cmdConv11))
        ' Oral use is written under 13 and 04 (04 and 13 are cleared first), injections under 14.
        Assert.Equal({"049901|하루 세번 식후|2||0111", "059999|다른용법|||", "139901|하루 세번 식후|2||0111", "149902|근육주사||20|"},
                     Rows("SELECT br_code, br_myung, br_username, br_mcode, br_toyak FROM br ORDER BY br_code"))
    End Sub

    <Fact>
    Public Sub Dementia_results_become_dementiaresultlist()
        Patient()
        Run("INSERT INTO dbchart.KMMSE VALUES ('99090041', '2024-02-10', '25', '0.5', '3', '간호사1', '2024-02-10 10:00:00', ''), ('99099999', '2024-02-10', '20', '', '', '', '2024-02-10 10:00:00', ''), ('99090041', '2024-01-10', '10', '', '', '', '2024-01-10 10:00:00', 'Y')")
        Assert.Equal({"변환이 완료되었습니다.!!"}, Click(Function(s) s.cmdConv13))
        ' An unknown patient and a deleted result are left out; a result holds for six months.
        Assert.Equal({"99090041|20240210|20240810|김환자|34|25|0.5|3|20240210100000|간호사1"},
                     Rows("SELECT drl_chart, drl_symd, drl_eymd, drl_suname, drl_age, drl_mmse, drl_cdr, drl_gds, drl_indate, drl_inuser FROM dementiaresultlist"))
    End Sub

    <Fact>
    Public Sub Common_memos_become_sjc()
        Patient()
        Run("INSERT INTO dbinfor.환자별공통메모 VALUES ('99090041', '페니실린 알레르기'), ('99099999', '무명')")
        Assert.Equal({"주요증상 변환이 완료되었습니다.!!"}, Click(Function(s) s.cmdConv14))
        Assert.Equal({"0|99090041|페니실린 알레르기"}, Rows("SELECT sjc_index, sjc_chart, sjc_jc FROM sjc"))
    End Sub

    <Fact>
    Public Sub Basic_checks_of_a_day_merge_into_one_kc_row()
        Patient()
        Source("dbchart.기초검사자료", "등록번호, 순번 INT, 항목, 값, 입력일, 입력시각, 등록")
        Run("INSERT INTO dbchart.기초검사자료 VALUES ('99090041', 1, '몸무게', '70', '2024-03-05', '09:30', '간호사1'), ('99090041', 2, '혈압', '120/80', '2024-03-05', '09:31', '간호사2'), " &
            "('99099999', 3, '체온', '36.5', '2024-03-05', '09:32', '')")
        Assert.Equal({"주요증상 변환이 완료되었습니다.!!"}, Click(Function(s) s.cmdConv15))
        ' The second item of the day only fills its own column; an unknown patient is left out.
        Assert.Equal({"99090041|20240305|0930|70|120/80|간호사1"}, Rows("SELECT kc_chart, kc_ymd, kc_kctime, kc_1, kc_3, kc_username FROM kc"))
    End Sub

    <Fact>
    Public Sub Treatment_records_of_a_month_fill_the_monthly_tables()
        Visits()
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"},
                     Click(Function(s) s.cmdJinryoConv, Sub(s) Outpatients(s, #2024-03-01#, #2024-03-31#),
                           Sub(m)
                               Assert.Equal(100, m.barMain.Value)
                               Assert.Equal("2024년 03월 양방외래 데이터변환...", m.lblInfoMain.Text)
                           End Sub))
        Assert.Equal({"99090041|06|01|20240305|1|0930|김환자|1"}, Jinryo("SELECT jr_chart, jr_yuhyung, jr_jinchal, jr_ymd, jr_chojae, jr_time, jr_suname, jr_saupkiho FROM jr202403"))
        Assert.Equal({"99090041|06|김환자"}, Jinryo("SELECT jn_chart, jn_yuhyung, jn_suname FROM jn202403"))
        Assert.Equal({"1|MX999|다음주 재진"}, Jinryo("SELECT jc_dup, jc_spcode, jc_chamgo FROM jc202403"))
        Assert.Equal({"1|J00|R|김원장|급성 비인두염"}, Jinryo("SELECT js_dup, js_skcode, js_part, js_username, js_etc4 FROM js202403"))
        ' Orders: a note row and a deleted one give no line; the drug of the outside prescription
        ' takes its issue number, and the prescription its longest days.
        Assert.Equal({"1|09909001|구공정|||03|10|1|3|3|TID|5", "2|C9909|구공검사|2||09|23|1|1|1||0"},
                     Jinryo("SELECT jy_dup, jy_yscode, jy_myung, jy_gu, jy_wecode, jy_hcode, jy_mcode, jy_ilto, jy_haesu, jy_chongto, jy_yongbup, jy_gyobu FROM jy202403 ORDER BY jy_dup"))
        Assert.Equal({"5|7|3"}, Jinryo("SELECT kb_gyobu, kb_gigan, kb_chongto FROM kb202403"))
        Assert.Equal({"09909001", "C9909"}, Rows("SELECT ys_code FROM ys ORDER BY ys_code"))
        Assert.Equal({"99090041|20240305|094000|기침 3일|김원장"}, Rows("SELECT prog_chart, prog_ymd, prog_time, prog_progress, prog_username FROM progressnote"))
    End Sub

    <Fact>
    Public Sub Treatment_records_on_new_databases_make_the_fee_tables_they_read()
        Visits()
        ' New target databases: 약수가등록 has not made ys, jk and yj.
        Run("DROP TABLE " & Db & ".ys, " & Db & ".jk, " & Db & ".yj")
        Assert.Equal({"진료자료변환 작업이 완료되었습니다.!!"}, Click(Function(s) s.cmdJinryoConv, Sub(s) Outpatients(s, #2024-03-01#, #2024-03-31#)))
        Assert.Equal({"1|09909001", "2|C9909"}, Jinryo("SELECT jy_dup, jy_yscode FROM jy202403 ORDER BY jy_dup"))
    End Sub

    <Fact>
    Public Sub Progress_notes_come_from_the_symptoms_of_each_visit()
        Visits()
        Assert.Equal({"경과자료변환 작업이 완료되었습니다.!!"}, Click(Function(s) s.cmdProgress, Sub(s) Outpatients(s, #2024-03-01#, #2024-03-31#), Sub(m) Assert.Equal(100, m.barMain.Value)))
        Assert.Equal({"A|2|99090041|06|01|20240305|1|094000|기침 3일|김원장"},
                     Rows("SELECT prog_gubun, prog_weibgu, prog_chart, prog_yuhyung, prog_jinchal, prog_ymd, prog_dup, prog_time, prog_progress, prog_username FROM progressnote"))
    End Sub

    <Fact>
    Public Sub Treatment_jobs_refuse_a_start_after_the_end()
        Visits()
        For Each job As Func(Of frmOtherType9, Button) In {Function(s As frmOtherType9) s.cmdJinryoConv, Function(s As frmOtherType9) s.cmdProgress}
            Assert.Equal({"시작일자가 종료일자 보다 큽니다.!!"}, Click(job, Sub(s) Outpatients(s, #2024-03-31#, #2024-03-01#)))
        Next
        Assert.Empty(Jinryo("SHOW TABLES"))
        Assert.Empty(Rows("SHOW TABLES LIKE 'progressnote'"))
    End Sub

    <Fact>
    Public Sub Only_visits_inside_the_dates_are_converted_month_by_month()
        Patient()
        Run("INSERT INTO dbinfor.내원정보 (연번, 등록번호, 외래입원, 내원일, 보험유형, 진료의, 내원시각) VALUES " &
            "(201, '99090041', 'O', '2024-02-14', '11', '99091', '09:00'), (202, '99090041', 'O', '2024-02-15', '11', '99091', '09:00'), " &
            "(203, '99090041', 'O', '2024-03-10', '11', '99091', '09:00'), (204, '99090041', 'O', '2024-03-11', '11', '99091', '09:00'), (205, '99090041', 'I', '2024-03-01', '11', '99091', '09:00')")
        Click(Function(s) s.cmdJinryoConv, Sub(s) Outpatients(s, #2024-02-15#, #2024-03-10#), Sub(m) Assert.Equal(100, m.barMain.Value))
        Assert.Equal({"20240215"}, Jinryo("SELECT jr_ymd FROM jr202402"))
        Assert.Equal({"20240310"}, Jinryo("SELECT jr_ymd FROM jr202403"))
    End Sub

    <Fact>
    Public Sub Converting_a_month_again_replaces_its_rows()
        Visits()
        For i As Integer = 1 To 2
            Click(Function(s) s.cmdJinryoConv, Sub(s) Outpatients(s, #2024-03-01#, #2024-03-31#))
        Next
        Assert.Equal({"1|1|1|2|1"}, Jinryo("SELECT (SELECT COUNT(*) FROM jr202403), (SELECT COUNT(*) FROM jc202403), (SELECT COUNT(*) FROM js202403), (SELECT COUNT(*) FROM jy202403), (SELECT COUNT(*) FROM kb202403)"))
        Assert.Equal({"1"}, Rows("SELECT COUNT(*) FROM progressnote"))
    End Sub

    <Fact>
    Public Sub An_empty_source_is_reported_and_leaves_the_target_as_it_was()
        Target("doctor", "bs", "br", "dp")
        Run("INSERT INTO " & Db & ".doctor (doctor_code, doctor_name) VALUES ('99', '옛의사')", "INSERT INTO " & Db & ".bs (bs_dong, bs_sil) VALUES ('900', '0999')",
            "INSERT INTO " & Db & ".br (br_code) VALUES ('139999')", "INSERT INTO " & Db & ".dp (dp_gubun, dp_code) VALUES ('01', '05')")
        Assert.Equal({"의사정보 자료가 없습니다.!!"}, Click(Function(s) s.cmdConv2))
        Assert.Equal({"병실 자료가 없습니다.!!"}, Click(Function(s) s.cmdConv3))
        Assert.Equal({"변환할 인적사항이 없습니다.!!"}, Click(Function(s) s.cmdConv6))
        Assert.Equal({"변환할 입퇴원이 없습니다.!!"}, Click(Function(s) s.cmdConv7))
        Assert.Equal({"위탁검사 요양기관이 없습니다.!!"}, Click(Function(s) s.cmdConv8))
        Assert.Equal({"용법자료가 없습니다.!!"}, Click(Function(s) s.cmdConv11))
        Assert.Equal({"99|900|139999|05"}, Rows("SELECT doctor_code, bs_dong, br_code, dp_code FROM doctor, bs, br, dp"))
    End Sub

    <Fact>
    Public Sub Excel_upload_without_a_file_stops()
        Assert.Equal({"인적사항 엑셀파일을 선택하세요.!!"}, Click(Function(s) s.cmdConv5, Sub(s) s.fdlgConv.FileName = IO.Path.Combine(IO.Path.GetTempPath(), "screen9-none.xlsx")))
    End Sub

End Class
