-- Screen 14's source: the SQL Server database hospital (명의_보령제약), shaped as frmOtherType14 reads it.
-- Screen14Tests loads it into the MariaDB database hospital (the TDS stand-in serves it); the CREATE
-- statements alone make the empty source. Charts 14900001 (외래) and 14900002 (입원, 2024-01-03 .. 10).

CREATE TABLE tb_병원 (병원_ID INT, 데이터 VARCHAR(100));
INSERT INTO tb_병원 VALUES (1, '일사구의원'), (2, '홍일사'), (3, '149-81-00001'), (5, '서울시 일사구로 1'), (8, '무시'), (15, '02-149-1490');

CREATE TABLE tb_직원 (지원코드 VARCHAR(10), 직종 VARCHAR(2), 이름 VARCHAR(20), 입사일 VARCHAR(10), 퇴사일 VARCHAR(10), 면허번호 VARCHAR(10), 과목 VARCHAR(2), 전문의번호 VARCHAR(10));
INSERT INTO tb_직원 VALUES ('01', '02', '김일사', '2020-01-01', '', '14901', '01', '701'), ('02', '02', '박한의', '', '2023-12-31', '14902', '80', ''),
  ('09', '05', '최간호', '2020-01-01', '', '', '', '');

CREATE TABLE tb_병실 (병실명 VARCHAR(20), 침대수 INT);
INSERT INTO tb_병실 VALUES ('301', 4), ('302', 2), ('501', 6), ('특실', 1);

CREATE TABLE tb_조합자료 (조합구분 VARCHAR(1), 조합기호 VARCHAR(10), 조합명칭 VARCHAR(30));
INSERT INTO tb_조합자료 VALUES ('1', '14900011', '일사구회사'), ('4', '1490001', '일사구구청'), ('4', '149', '짧은기호'), ('6', '49', '일사구지역');

CREATE TABLE tb_인적사항 (챠트번호 VARCHAR(10), 수진자명 VARCHAR(20), 주민등록번호 VARCHAR(14), 전화번호 VARCHAR(20), 우편번호 VARCHAR(7), 주소1 VARCHAR(50), 주소2 VARCHAR(50),
  처음내원일 VARCHAR(10), 마지막내원일 VARCHAR(10), 인적메모 VARCHAR(50), 이동전화 VARCHAR(20), 이메일 VARCHAR(30), 비고 VARCHAR(50));
INSERT INTO tb_인적사항 VALUES ('14900001', '김일사', '800101-1490001', '02-1490', '149-01', '서울시', '1번지', '2023-05-01', '2024-01-05', '메모', '010-1490', 'k@149.kr', '비고'),
  ('14900002', '이일사', '500505-2490002', '', '', '부산시', '', '', '', '', '', '', '');

CREATE TABLE tb_인적조합 (챠트번호 VARCHAR(10), 적용일자 VARCHAR(10), 피주민번호 VARCHAR(14), 피보험자명 VARCHAR(20), 조합기호 VARCHAR(10), 관계 VARCHAR(1), 보험증번호 VARCHAR(20), 보호종별 VARCHAR(2));
INSERT INTO tb_인적조합 VALUES ('14900001', '2023-05-01', '800101-1490001', '김일사', '14900011', '0', '149111', '');

CREATE TABLE tb_입원정보 (일련번호 INT, 챠트번호 VARCHAR(10), 진료구분 VARCHAR(1), 입원상태 VARCHAR(1), 진료과목 VARCHAR(2), 입원일 VARCHAR(10), 입원시간 VARCHAR(8), 진료지원 VARCHAR(10),
  초재진구분 VARCHAR(2), 퇴원일 VARCHAR(10), 퇴원시간 VARCHAR(8), 병실명 VARCHAR(20), 침대명 VARCHAR(2), 도착경로 VARCHAR(1), 입원경로 VARCHAR(1), 입원사유 VARCHAR(50),
  보증우편번호 VARCHAR(7), 보증주소1 VARCHAR(50), 보증주소2 VARCHAR(50), 보증인 VARCHAR(20), 보증전화번호 VARCHAR(20), 보증이동전화 VARCHAR(20));
INSERT INTO tb_입원정보 VALUES (901, '14900002', '1', '1', '', '2024-01-03', '09:30:00', '01', '01', '2024-02-10', '11:00:00', '301', '2', '1', '1', '폐렴',
  '', '', '', '이보호', '02-1492', '');

CREATE TABLE tb_입원병실 (챠트번호 VARCHAR(10), 입원정보 INT, 변경일자 VARCHAR(10), 변경시간 VARCHAR(8), 병실명 VARCHAR(20), 침대명 VARCHAR(2));
INSERT INTO tb_입원병실 VALUES ('14900002', 901, '2024-01-03', '09:30', '301', '2'), ('14900002', 901, '2024-01-20', '14:00', '501', '1');

CREATE TABLE tb_수가 (수가_ID INT, 수가코드 VARCHAR(10), 명칭 VARCHAR(30), 항목구분 VARCHAR(1), ins코드 VARCHAR(10), 특정코드 VARCHAR(2), 수탁구분 VARCHAR(1), 수탁기관번호 VARCHAR(10),
  보험단가 DECIMAL(10,2), 일반단가 DECIMAL(10,2), 점수 DECIMAL(10,2), ins구분 VARCHAR(1), 구분코드 VARCHAR(2), 분류번호 VARCHAR(3), 예외코드 VARCHAR(2), 비적용일자 VARCHAR(10), 적용일자 VARCHAR(10));
INSERT INTO tb_수가 VALUES (1, 'AA157', '초진진찰료', '0', 'AA157', '', '', '', 15000, 15000, 0, '1', '11', '', '', '', '2023-01-01'),
  (2, '649001', '일사구정', '0', '649001490', '', '', '', 100, 120, 0, '3', '31', '111', '', '', '2023-01-01'),
  (3, '649001', '일사구정', '0', '649001490', '', '', '', 110, 130, 0, '3', '31', '111', '', '', '2024-01-01'),
  (4, 'B1490', '혈액검사', '0', 'B1490', '', '', '', 2000, 2000, 0, '1', '91', '', '', '', '2023-01-01'),
  (5, '649002', '일사구주', '0', '649002490', '', '', '', 500, 500, 0, '3', '41', '', '', '', '2023-01-01');

CREATE TABLE tb_슬립오더 (코드 VARCHAR(10), 명칭 VARCHAR(30), 지원코드 VARCHAR(2));
INSERT INTO tb_슬립오더 VALUES ('1', '처방', '52'), ('5', '물리치료', '60');

CREATE TABLE tb_약속수가 (약속코드 VARCHAR(10), 명칭 VARCHAR(30), 슬립코드 VARCHAR(10));
INSERT INTO tb_약속수가 VALUES ('149', '감기묶음', '1'), ('P149', '물리묶음', '5');

CREATE TABLE tb_약속수가D (약속코드 VARCHAR(10), 순서번호 INT, 수가코드 VARCHAR(10), 수량 VARCHAR(5), 일수 VARCHAR(5), Divide VARCHAR(5), 복약법 VARCHAR(10));
INSERT INTO tb_약속수가D VALUES ('149', 1, '649001', '3', '3', '3', '식후30분'), ('149', 2, '649002', '', '1', '', ''), ('P149', 1, 'B1490', '1', '1', '1', '');

CREATE TABLE tb_기타참조 (코드 VARCHAR(10), 일련번호 VARCHAR(3), 데이터 VARCHAR(50));
INSERT INTO tb_기타참조 VALUES ('용법', '1', '1일3회'), ('복약법', '2', '식후30분'), ('직종', '1', '의사');

CREATE TABLE tb_환자점검 (챠트번호 VARCHAR(10), 진단일 VARCHAR(8), MMSE_Date VARCHAR(8), CDR_Date VARCHAR(8), GDs_Date VARCHAR(8), MMSE VARCHAR(5), CDR VARCHAR(5), GDS VARCHAR(5));
INSERT INTO tb_환자점검 VALUES ('14900001', '20240105', '', '20240105', '00000000', '', '0.5', ''), ('14900001', '20240110', '20240110', '', '00000000', '24', '', '');

-- 진료 of 2024-01: visit 1 of 14900001 (외래, 01-05, 원외처방전 5) and visit 2 of 14900002 (입원, 01-03).
CREATE TABLE tb_진료기본202401 (일련번호 INT, 년 VARCHAR(4), 월 VARCHAR(2), 일 VARCHAR(2), 챠트번호 VARCHAR(10), 진료번호 VARCHAR(10), 진료구분 VARCHAR(1), 초재진구분 VARCHAR(2),
  IO구분 VARCHAR(1), 증상 VARCHAR(50), 처방전교부번호 INT, 처방전용법 VARCHAR(50), 처방전조제참고 VARCHAR(50), 처방전기간 INT, 심사참고사항 VARCHAR(50), 조제구분 VARCHAR(1),
  조제예외구분 VARCHAR(2), 진료지원 VARCHAR(10), 의사아이디 VARCHAR(10), 진료과목 VARCHAR(2), 진료시간 VARCHAR(8), 접수자 VARCHAR(10), 접수시간 VARCHAR(8), 전달사항 VARCHAR(50),
  진료상태 VARCHAR(1), 입원정보 VARCHAR(10), 수정아이디 VARCHAR(10), 수정일 VARCHAR(20), 본인부담코드 VARCHAR(10), 선택기관본인부담코드 VARCHAR(10), 진료확인번호 VARCHAR(20));
INSERT INTO tb_진료기본202401 VALUES (1, '2024', '01', '05', '14900001', '1', '1', '01', '0', '감기', 5, '', '', 3, '심사 참고', '1', '', '01', 'd1', '01', '10:20:00', '', '10:20:00', '', '1', '', '', '', '', '', ''),
  (2, '2024', '01', '03', '14900002', '2', '1', '01', '1', '폐렴', 0, '', '', 0, '', '0', '', '01', 'd1', '01', '09:30:00', '', '09:30:00', '', '1', '901', '', '', '', '', '');

CREATE TABLE tb_진료상병202401 (일련번호 INT, 년 VARCHAR(4), 월 VARCHAR(2), 일 VARCHAR(2), 챠트번호 VARCHAR(10), 진료번호 VARCHAR(10), 주상병 VARCHAR(1), 상병코드 VARCHAR(10),
  상병명칭 VARCHAR(50), 진료과목 VARCHAR(2), 특정기호 VARCHAR(5), 의사아이디 VARCHAR(10), 배제진단 VARCHAR(1));
INSERT INTO tb_진료상병202401 VALUES (1, '2024', '01', '05', '14900001', '1', '0', 'R05', '기침', '', '', 'd1', '0'), (2, '2024', '01', '05', '14900001', '1', '1', 'J00', '감기', '', '', 'd1', '0'),
  (3, '2024', '01', '03', '14900002', '2', '1', 'J18.9', '폐렴', '', '', 'd1', '1');

CREATE TABLE tb_진료치료202401 (일련번호 INT, 년 VARCHAR(4), 월 VARCHAR(2), 일 VARCHAR(2), 챠트번호 VARCHAR(10), 진료번호 VARCHAR(10), 수가코드 VARCHAR(10), 수량 VARCHAR(5),
  Divide VARCHAR(5), 일수 VARCHAR(5), 복약법 VARCHAR(10), 단가 DECIMAL(10,2), 특정내역 VARCHAR(50));
INSERT INTO tb_진료치료202401 VALUES (1, '2024', '01', '05', '14900001', '1', 'AA157', '1', '1', '1', '', 15000, ''), (2, '2024', '01', '05', '14900001', '1', '649001', '3', '3', '3', '식후30분', 110, ''),
  (3, '2024', '01', '05', '14900001', '1', 'B1490', '1', '1', '1', '', 2000, ''), (4, '2024', '01', '03', '14900002', '2', '649001', '3', '3', '1', '', 110, '야간 투약'),
  (5, '2024', '01', '03', '14900002', '2', 'B1490', '', '', '', '', 2000, '');
