-- Screen 5 (frmOtherType5, 전능 Welvavik): the SQL Server database Welvavik_NC as the screen reads it,
-- made on MariaDB and served by the TDS stand-in. Charts 59000xx; treatment month 2024-03.
CREATE TABLE 요양기관기호 (요양기관기호 VARCHAR(10));
INSERT INTO 요양기관기호 VALUES ('59595959');
CREATE TABLE 소득공제집계표 (요양기관기호 VARCHAR(10), 청구번호 INT, 요양기관명칭 VARCHAR(40), 대표자 VARCHAR(20), 사업자등록번호 VARCHAR(12), 연락처 VARCHAR(20));
INSERT INTO 소득공제집계표 VALUES ('59595959', 1, '옛웰바빅의원', '이전대표', '1111111111', '02-111-1111'),
  ('59595959', 2, '웰바빅의원', '김대표', '5959595959', '02-590-5959'), ('11111111', 3, '다른기관', '남', '2', '3');
CREATE TABLE 직원마스터 (workposition VARCHAR(4), 직책 VARCHAR(4), 입사일 VARCHAR(10), 퇴사일 VARCHAR(10), 성명 VARCHAR(20), 의사면허번호 VARCHAR(10), 소속부서 VARCHAR(4));
INSERT INTO 직원마스터 VALUES ('1', '01', '2015-03-02', '', '김의사', '59001', '01'), ('2', '03', '2016-01-04', '2020-12-31', '박한의', '59002', '80'),
  ('3', '99', '2017-01-01', '', '최간호', '', '01'), ('0', '01', '2017-01-01', '', '무코드', '', '01');
CREATE TABLE 병실마스터 (병동코드 VARCHAR(4), 병실코드 VARCHAR(4), 실병상수 VARCHAR(4));
INSERT INTO 병실마스터 VALUES ('5', '01', '4'), ('5', '02', '2'), ('6', '01', '6');
CREATE TABLE 환자마스터 (환자번호 VARCHAR(10), 성명 VARCHAR(20), 주민번호 VARCHAR(14), 전화 VARCHAR(20), 우편번호 VARCHAR(7), 주소1 VARCHAR(60), 주소2 VARCHAR(60), 등록일시 DATETIME, 휴대전화 VARCHAR(20), 특이사항 VARCHAR(60));
INSERT INTO 환자마스터 VALUES ('5900001', '홍길동', '800101-1234567', '02-000-0001', '123-45', '서울시 중구', '1번지', '2020-01-02 09:00:00', '010-5900-0001', '페니실린'),
  ('5900002', '김영희', '850505-2234567', '', '', '부산시', '', NULL, '', ''), ('', '무번호', '', '', '', '', '', NULL, '', '');
CREATE TABLE 보험마스터 (환자번호 VARCHAR(10), 취득일 VARCHAR(10), 조합기호 VARCHAR(10), 피보성명 VARCHAR(20), 피보주민번호 VARCHAR(14), 증번호 VARCHAR(20), 보험종류 VARCHAR(4), 보장시설기호 VARCHAR(10),
  차량번호 VARCHAR(20), 사고자성명 VARCHAR(20), 사고일시 DATETIME, 업체명칭 VARCHAR(20), 업체코드 VARCHAR(10), 승인일시 DATETIME, 직장명 VARCHAR(20));
INSERT INTO 보험마스터 VALUES ('5900001', '2019-05-01', '5911111', '홍길동', '800101-1234567', '59010', '1', '', '', '', NULL, '', '', NULL, '웰바직장'),
  ('5900002', '', '59222', '김철수', '550505-1234567', '59020', '25', 'F59', '', '', NULL, '', '', NULL, ''),
  ('5900002', '2023-07-01', '', '', '', '59030', 'J', '', '59가5959', '김영희', '2023-06-30 14:05:09', '', '', NULL, '');
CREATE TABLE 진료마스터 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 진료일시 DATETIME, 특정기호 VARCHAR(10), 진료과목 VARCHAR(4), 진료실 VARCHAR(4), 보험구분 VARCHAR(4),
  초재진및입원구분코드 VARCHAR(4), 주야공구분 VARCHAR(4), 예외코드 VARCHAR(4), 보험최종번호 VARCHAR(10), 사용자 VARCHAR(10), 협의진찰 VARCHAR(1));
INSERT INTO 진료마스터 VALUES ('5900001', '1', '2024-03-05 10:30:00', '', '01', '1', '1', '11', '2', '', '', 'user59', ''),
  ('5900002', '2', '2024-03-10 14:00:00', '', '01', '2', '25', '0', '', '', '', 'user59', ''),
  ('5900001', '3', '2024-04-02 09:00:00', '', '01', '1', '1', '21', '', '', '', 'user59', '');
CREATE TABLE 병실환자 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 입원일시 DATETIME, 퇴원일시 DATETIME, 병동코드 VARCHAR(4), 병실코드 VARCHAR(4), 입원경로 VARCHAR(2));
INSERT INTO 병실환자 VALUES ('5900002', '2', '2024-03-10 14:00:00', '2024-04-12 11:00:00', '5', '01', '12');
CREATE TABLE 병실환자청구기간 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 청구월 VARCHAR(6), 청구시작일 DATETIME, 청구종료일 DATETIME, 장기입원구분 VARCHAR(1));
CREATE TABLE 특정정보대상자 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 등록번호 VARCHAR(20), 특정기호 VARCHAR(10));
INSERT INTO 특정정보대상자 VALUES ('5900002', '2', NULL, 'V59');
CREATE TABLE 환자메모 (환자번호 VARCHAR(10), 메모사항 VARCHAR(200));
INSERT INTO 환자메모 VALUES ('5900001', '고혈압 관찰'), ('5900002', NULL);
CREATE TABLE 병원전용코드 (병원전용코드 VARCHAR(20), 연합회코드 VARCHAR(20), 병원전용분류 VARCHAR(10), 코드구분 VARCHAR(2), 급여구분 VARCHAR(2), 수탁검사구분 VARCHAR(2), 적용단위 VARCHAR(10),
  예외약품코드 VARCHAR(4), 중단일자 VARCHAR(10), 적용일 VARCHAR(10), 병원전용명칭 VARCHAR(60), 보험단가 DECIMAL(12,2), 일반단가 DECIMAL(12,2));
INSERT INTO 병원전용코드 VALUES ('590001', 'A59000001', 'J31', '3', '1', '0', 'T', '', '', '2020-01-01', '웰바정', 100, 0),
  ('W59LAB', 'B5900002', 'S41', '5', '1', '1', '회', '', '', '2021-01-01', '혈액검사', 2000, 3000),
  ('590003', 'A59000003', 'J31', '2', '1', '0', 'T', '', '', '2020-01-01', '제외약', 10, 10);
CREATE TABLE 병원약속자료 (요양기관기호 VARCHAR(10), 병원약속코드 VARCHAR(20), 병원약속명 VARCHAR(40), 병원전용코드 VARCHAR(20), 줄번호 INT, 급여구분 VARCHAR(2), 일투 VARCHAR(10), 메모 VARCHAR(10), 용법 VARCHAR(10));
INSERT INTO 병원약속자료 VALUES ('59595959', 'MC59', '감기세트', '590001', 1, '1', '3', '2.7', 'TID'), ('59595959', 'MC59', '감기세트', 'W59LAB', 2, '2', '', '', ''),
  ('11111111', 'MCX', '다른기관세트', '590001', 1, '1', '1', '', '');
CREATE TABLE 처방전용법 (용법코드 VARCHAR(10), 용법명칭 VARCHAR(60));
INSERT INTO 처방전용법 VALUES ('T59', '1일 3회 식후');
CREATE TABLE 처방내역 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 처방일시 DATETIME, 외래입원 VARCHAR(1), 최종번호 INT, 병원전용코드 VARCHAR(20), 연합회코드 VARCHAR(20),
  일투 VARCHAR(10), 용법 VARCHAR(10), 일수 VARCHAR(10), 단가 DECIMAL(12,2));
INSERT INTO 처방내역 VALUES ('5900001', '1', '2024-03-05 10:30:00', '1', 1, '590001', 'A59000001', '1', '3/1', '7', 100),
  ('5900001', '1', '2024-03-05 10:30:00', '1', 2, 'W59LAB', 'B5900002', '', '', '', 2000),
  ('5900002', '2', '2024-03-11 09:00:00', '2', 1, '590001', 'A59000001', '1', '3/1', '1', 100),
  ('5900001', '3', '2024-04-02 09:00:00', '1', 1, '590001', 'A59000001', '1', '3/1', '5', 100);
CREATE TABLE 상병내역 (환자번호 VARCHAR(10), 외래입원 VARCHAR(1), 내원번호 VARCHAR(10), 개시일 DATETIME, 최종번호 INT, 상병코드 VARCHAR(10), 진료과목 VARCHAR(4), 상해외인 VARCHAR(10), 특정기호 VARCHAR(10));
INSERT INTO 상병내역 VALUES ('5900001', '1', '1', '2024-03-05 00:00:00', 1, 'J00.0', '01', '', '');
CREATE TABLE 환자처방전 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 과목코드 VARCHAR(4), 처방일시 DATETIME, 발행번호 INT, 유효기간 VARCHAR(4));
INSERT INTO 환자처방전 VALUES ('5900001', '1', '01', '2024-03-05 10:30:00', 59001, '3');
CREATE TABLE 참고사항 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 처방일시 DATETIME, MX999 VARCHAR(60), MS004 VARCHAR(60), MS006 VARCHAR(60), MS007 VARCHAR(60), MS008 VARCHAR(60),
  MS009 VARCHAR(60), MT014 VARCHAR(60), MT015 VARCHAR(60), MT016 VARCHAR(60), MT052 VARCHAR(60));
INSERT INTO 참고사항 VALUES ('5900001', '1', '2024-03-05 10:30:00', '특이소견 59', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL);
CREATE TABLE 참고사항세부내역 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 처방일시 DATETIME, 특정코드 VARCHAR(10), 특정내역 VARCHAR(60), 최종번호 INT);
INSERT INTO 참고사항세부내역 VALUES ('5900001', '1', '2024-03-05 10:30:00', 'MT018', '세부내역 59', 1);
CREATE TABLE 환자병록 (환자번호 VARCHAR(10), 내원번호 VARCHAR(10), 진료일시 DATE, 병록명칭 VARCHAR(60), 최종번호 INT);
INSERT INTO 환자병록 VALUES ('5900001', '1', '2024-03-05', '두통 호소', 1);
CREATE TABLE 면담기록지 (환자번호 VARCHAR(10), 처방일시 DATETIME, 면담종류 VARCHAR(1), 최종번호 INT, 면담내용 VARCHAR(200));
INSERT INTO 면담기록지 VALUES ('5900001', '2024-03-05 11:00:00', '2', 1, '경과 양호'), ('5900002', '2024-03-11 10:00:00', '1', 1, '간호기록 59');
CREATE TABLE 폐렴패혈증 (환자번호 VARCHAR(10), 입원일시 DATETIME, 평가일 DATETIME, 구분 VARCHAR(1), 항목1 VARCHAR(1), 항목2 VARCHAR(1), 항목3 VARCHAR(1),
  항목4 VARCHAR(1), 항목5 VARCHAR(1), 항목6 VARCHAR(1), 평가자 VARCHAR(20));
INSERT INTO 폐렴패혈증 VALUES ('5900002', '2024-03-10 14:00:00', '2024-03-12 00:00:00', '1', 'Y', 'N', 'Y', '', '', 'y', '간호사59'),
  ('5900002', '2024-03-10 14:00:00', '2024-04-03 00:00:00', '2', 'N', 'Y', 'Y', 'Y', 'Y', '', '간호사59'),
  ('5900009', '2024-03-10 14:00:00', '2024-03-12 00:00:00', '1', 'Y', 'Y', 'Y', 'Y', 'Y', 'Y', '없는환자');
CREATE TABLE 환자평가표 (
  환자번호 VARCHAR(10), 입원일시 DATETIME, 평가일 DATETIME, 평가구분 VARCHAR(1), 입원전상태 VARCHAR(2), 교육수준 VARCHAR(2), 혈압1 VARCHAR(4), 혈압2 VARCHAR(4),
  b_1 VARCHAR(10),
  b_2 VARCHAR(10),
  c_1 VARCHAR(10),
  c_2 VARCHAR(10),
  c_3 VARCHAR(10),
  c_4 VARCHAR(10),
  c_5a VARCHAR(10),
  c_5b VARCHAR(10),
  c_5c VARCHAR(10),
  c_5d VARCHAR(10),
  c_5e VARCHAR(10),
  c_5f VARCHAR(10),
  c_5g VARCHAR(10),
  c_5h VARCHAR(10),
  c_5i VARCHAR(10),
  c_5j VARCHAR(10),
  c_5k VARCHAR(10),
  c_5l VARCHAR(10),
  c_5m VARCHAR(10),
  c_5n VARCHAR(10),
  c_6a VARCHAR(10),
  c_6b1 VARCHAR(10),
  c_6b2 VARCHAR(10),
  d_1 VARCHAR(10),
  d_2 VARCHAR(10),
  d_3 VARCHAR(10),
  d_4 VARCHAR(10),
  d_5 VARCHAR(10),
  d_6 VARCHAR(10),
  d_7 VARCHAR(10),
  d_8 VARCHAR(10),
  d_9 VARCHAR(10),
  d_10 VARCHAR(10),
  d_11 VARCHAR(10),
  d_12a VARCHAR(10),
  d_12b VARCHAR(10),
  d_12c VARCHAR(10),
  e_1 VARCHAR(10),
  e_2 VARCHAR(10),
  e_3a VARCHAR(10),
  e_3b VARCHAR(10),
  e_3c VARCHAR(10),
  e_3d VARCHAR(10),
  e_3e VARCHAR(10),
  e_3f VARCHAR(10),
  e_3g VARCHAR(10),
  e_3h VARCHAR(10),
  f_1a VARCHAR(10),
  f_1b VARCHAR(10),
  f_1c VARCHAR(10),
  f_1d VARCHAR(10),
  f_1e VARCHAR(10),
  f_1f VARCHAR(10),
  f_1g VARCHAR(10),
  f_1h VARCHAR(10),
  f_1i VARCHAR(10),
  f_1j VARCHAR(10),
  f_1k VARCHAR(10),
  f_1l VARCHAR(10),
  f_1m VARCHAR(10),
  f_1n VARCHAR(10),
  f_1o VARCHAR(10),
  f_1p VARCHAR(10),
  f_1q VARCHAR(10),
  f_1r VARCHAR(10),
  f_1s VARCHAR(10),
  f_1t VARCHAR(10),
  f_1u VARCHAR(10),
  f_1v VARCHAR(10),
  f_1w VARCHAR(10),
  f_2a VARCHAR(10),
  f_2b VARCHAR(10),
  f_2c VARCHAR(10),
  f_2d VARCHAR(10),
  f_2e VARCHAR(10),
  f_2f VARCHAR(10),
  f_2g VARCHAR(10),
  f_2h VARCHAR(10),
  g_1a VARCHAR(10),
  g_1b VARCHAR(10),
  g_1c VARCHAR(10),
  g_1d VARCHAR(10),
  g_1e VARCHAR(10),
  g_3a VARCHAR(10),
  g_3b VARCHAR(10),
  g_4 VARCHAR(10),
  h_1 VARCHAR(10),
  h_3a VARCHAR(10),
  h_3b VARCHAR(10),
  h_4a VARCHAR(10),
  h_4b VARCHAR(10),
  i_1a1 VARCHAR(10),
  i_1a2 VARCHAR(10),
  i_1b1 VARCHAR(10),
  i_1b2 VARCHAR(10),
  i_1c1 VARCHAR(10),
  i_1c2 VARCHAR(10),
  i_1d1 VARCHAR(10),
  i_1d2 VARCHAR(10),
  i_2a VARCHAR(10),
  i_2b VARCHAR(10),
  i_3 VARCHAR(10),
  i_4a VARCHAR(10),
  i_4b VARCHAR(10),
  i_4c VARCHAR(10),
  i_4d VARCHAR(10),
  i_4e VARCHAR(10),
  i_5a VARCHAR(10),
  i_5b VARCHAR(10),
  i_5c VARCHAR(10),
  i_5d VARCHAR(10),
  i_5e VARCHAR(10),
  i_5f VARCHAR(10),
  i_5g VARCHAR(10),
  j_1 VARCHAR(10),
  k_1a VARCHAR(10),
  k_1b VARCHAR(10),
  k_1c VARCHAR(10),
  k_1d VARCHAR(10),
  k_1e VARCHAR(10),
  k_1f VARCHAR(10),
  k_1g VARCHAR(10),
  k_1h VARCHAR(10),
  k_1i VARCHAR(10),
  k_1j VARCHAR(10),
  k_1k VARCHAR(10),
  k_1l VARCHAR(10),
  k_2 VARCHAR(10),
  평가자 VARCHAR(20));
INSERT INTO 환자평가표 (환자번호, 입원일시, 평가일, 평가구분, 입원전상태, 교육수준, 혈압1, 혈압2, b_1, c_5b, d_10, e_3h, f_1w, i_1d2, k_1l, 평가자)
  VALUES ('5900002', '2024-03-10 14:00:00', '2024-03-15 00:00:00', '1', '2', '3', '130', '85', '1', 'Y', '4', '1', '2', '3', '1', '간호사59'),
  ('5900009', NULL, '2024-03-15 00:00:00', '1', '', '', '', '', '', '', '', '', '', '', '', '없는환자');
