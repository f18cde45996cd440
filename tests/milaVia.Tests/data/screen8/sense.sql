-- Screen 8's source: the SQL Server database Sense (네오 SENSE), shaped as frmOtherType8 reads it.
-- Screen8Tests loads it into the MariaDB database Sense (the TDS stand-in serves it); the CREATE
-- statements alone make the empty source. Charts 89000001 (외래) and 89000002 (입원, 2024-01-03 .. 10).

CREATE TABLE tb_요양기관정보 (요양기관ID INT, 데이터1 VARCHAR(100));
INSERT INTO tb_요양기관정보 VALUES (1, '89123456'), (2, '팔구병원'), (3, '홍팔구'), (5, '89898'), (15, '02-890-8989');

CREATE TABLE tb_사용자정보 (사용자ID VARCHAR(10), 진료지원코드 VARCHAR(10), 이름 VARCHAR(20), 입사일자 VARCHAR(10), 퇴사일자 VARCHAR(10), 면허번호 VARCHAR(10), 주민등록번호 VARCHAR(14), 직분 VARCHAR(1));
INSERT INTO tb_사용자정보 VALUES ('u1', '01', '김의사', '2020-01-01', '', '89001', '700101-1000000', '0'),
  ('u2', '02', '박한의', '2021-03-01', '', '89002', '710202-1000000', '0'), ('n1', '', '최간호', '2020-01-01', '', '', '', '2');

CREATE TABLE tb_진료지원 (진료지원코드 VARCHAR(10), 진료과목 VARCHAR(2), 진료지원실 VARCHAR(20), 담당자ID VARCHAR(10));
INSERT INTO tb_진료지원 VALUES ('01', '01', '내과', 'u1'), ('02', '80', '한방내과', 'u2');

CREATE TABLE tb_병동정보 (병동명 VARCHAR(20), 병실명 VARCHAR(20), 침대수 INT);
INSERT INTO tb_병동정보 VALUES ('3병동', '301', 4), ('3병동', '특실', 1), ('5병동', '501', 6);

CREATE TABLE tb_인적사항 (챠트번호 VARCHAR(10), 수진자명 VARCHAR(20), 정보번호 VARCHAR(13), 전화번호 VARCHAR(20), 우편번호 VARCHAR(7), 주소1 VARCHAR(50), 주소2 VARCHAR(50),
  처음내원일자 VARCHAR(10), 마지막내원일자 VARCHAR(10), 진료지원코드 VARCHAR(10), 이동전화 VARCHAR(20), 이메일 VARCHAR(30), 생일 VARCHAR(10), 비고사항 VARCHAR(50), 인적메모 VARCHAR(50));
INSERT INTO tb_인적사항 VALUES ('89000001', '김팔구', '890101', '02-8901', '089-01', '서울시', '1번지', '2023-05-01', '2024-01-05', '01', '010-8901', 'k@89.kr', '1989-01-01', '비고', '메모'),
  ('89000002', '이팔구', '850505', '02-8902', '', '부산시', '', '2023-01-01', '', '', '', '', '', '', '');

CREATE TABLE tb_인적사항_보험 (챠트번호 VARCHAR(10), 적용일자 VARCHAR(10), 보호종별 VARCHAR(2), 사업장기호 VARCHAR(10), 가입자명 VARCHAR(20), 보험증번호 VARCHAR(20), 보험구분 VARCHAR(1), 사고접수번호 VARCHAR(20), 지급보증번호 VARCHAR(20));
INSERT INTO tb_인적사항_보험 VALUES ('89000001', '2023-05-01', '', '8912345', '김팔구', '89111', '3', '', ''), ('89000002', '2023-01-01', '6', '', '이부모', '89222', '3', '', '');

CREATE TABLE tb_입원정보 (입원ID INT, 입원ID_S INT, 챠트번호 VARCHAR(10), 입원상태 VARCHAR(1), 정액정율구분 VARCHAR(1), 입원일자 VARCHAR(10), 입원시간 VARCHAR(8), 최초입원일자 VARCHAR(10),
  진료실코드 VARCHAR(10), 초재진구분 VARCHAR(1), 야간공휴구분 VARCHAR(1), 퇴원일자 VARCHAR(10), 퇴원시간 VARCHAR(8), 병동명 VARCHAR(20), 병실명 VARCHAR(20), 침대 VARCHAR(2),
  입원경로 VARCHAR(1), 도착경로 VARCHAR(1), 보호종별 VARCHAR(2), 진료과목 VARCHAR(2), 보험구분 VARCHAR(1));
INSERT INTO tb_입원정보 VALUES (801, 0, '89000002', '1', '0', '2024-01-03', '09:30:00', '', '01', '0', '0', '2024-01-10', '11:00:00', '3병동', '301', '2', '1', '1', '', '01', '3');

CREATE TABLE tb_입원병동 (입원ID INT, 입실일자 VARCHAR(10));
INSERT INTO tb_입원병동 VALUES (801, '2024-01-03');

CREATE TABLE tb_환자평가표기본 (일련번호 INT, 챠트번호 VARCHAR(10), 문서구분 INT, 요양개시일 VARCHAR(10), 요양종료일 VARCHAR(10), 작성자 VARCHAR(20), 작성일자 VARCHAR(10), 수정자 VARCHAR(20), 수정일자 VARCHAR(10),
  단계 VARCHAR(2), 산정코드 VARCHAR(10), 비고 VARCHAR(20), 입원ID INT, 입원일자 VARCHAR(10), 삭제구분 INT, 잠금여부 VARCHAR(1), 파일생성여부 VARCHAR(1), ADL VARCHAR(3), 작성자ID VARCHAR(10));

CREATE TABLE ss_수탁기관 (수탁ID INT, 수탁코드 VARCHAR(10), 수탁명칭 VARCHAR(30));
INSERT INTO ss_수탁기관 VALUES (3, '89300001', '팔구검사센터');

CREATE TABLE tb_처방코드 (처방코드ID INT, 처방코드 VARCHAR(10), 청구코드 VARCHAR(10), 행위구분 VARCHAR(1), 특정코드 VARCHAR(2), 코드구분 VARCHAR(1), 항목구분 VARCHAR(4), 수탁구분 VARCHAR(1),
  수탁기관기호 VARCHAR(10), 약품분류 VARCHAR(3), 상병코드 VARCHAR(6), 예외구분 VARCHAR(1), 복약법 VARCHAR(10), 처방금지일자 VARCHAR(10), 한글명칭 VARCHAR(30));
INSERT INTO tb_처방코드 VALUES (1, 'AA157', 'AA157', '', '', '2', '0101', '', '', '', '', '', '', '', '초진진찰료'),
  (2, 'T1', '648900010', '', '', '3', '0301', '', '', '111', '', '', 'TID', '', '팔구정'),
  (3, 'L1', 'L1', '', '', '2', 'LL01', '', '', '', '', '', '', '', '일반식');

CREATE TABLE tb_처방코드_단가 (처방코드 VARCHAR(10), 적용일자 VARCHAR(10), 보험단가 DECIMAL(10,2), 자보단가 DECIMAL(10,2), 일반단가 DECIMAL(10,2), 보험점수 DECIMAL(10,2), 자보점수 DECIMAL(10,2),
  급여구분 VARCHAR(2), 자보급여 VARCHAR(2), 산재급여 VARCHAR(2));
INSERT INTO tb_처방코드_단가 VALUES ('AA157', '2023-01-01', 15000, 15000, 15000, 150, 150, '1', '1', '1'), ('T1', '2023-01-01', 100, 100, 120, 0, 0, '1', '1', '1'),
  ('T1', '2024-01-01', 110, 110, 130, 0, 0, '1', '1', '1'), ('L1', '2023-01-01', 5000, 5000, 5000, 50, 50, '1', '1', '1');

CREATE TABLE tb_h_처방코드 (처방코드 VARCHAR(10), 청구코드 VARCHAR(10), 행위구분 VARCHAR(1), 코드구분 VARCHAR(1), 항목구분 VARCHAR(4), 약품분류 VARCHAR(3), 상병코드 VARCHAR(6), 복약법 VARCHAR(10),
  처방금지일자 VARCHAR(10), 한글명칭 VARCHAR(30));
INSERT INTO tb_h_처방코드 VALUES ('H1', '40011', '', '2', '0401', '', '', '', '', '침술');

CREATE TABLE tb_h_처방코드_단가 (처방코드 VARCHAR(10), 적용일자 VARCHAR(10), 보험단가 DECIMAL(10,2), 자보단가 DECIMAL(10,2), 일반단가 DECIMAL(10,2), 보험점수 DECIMAL(10,2), 자보점수 DECIMAL(10,2),
  급여구분 VARCHAR(2), 자보급여 VARCHAR(2), 산재급여 VARCHAR(2));
INSERT INTO tb_h_처방코드_단가 VALUES ('H1', '2023-01-01', 3000, 3000, 3000, 30, 30, '1', '1', '1');

CREATE TABLE tb_묶음코드 (묶음코드 VARCHAR(20), 한방구분 VARCHAR(1), 명칭 VARCHAR(30));
INSERT INTO tb_묶음코드 VALUES ('감기1', '0', '감기묶음'), ('한방1', '1', '한방묶음');

CREATE TABLE tb_묶음내역 (묶음코드 VARCHAR(20), 묶음순서 INT, 처방코드 VARCHAR(10), 메모 VARCHAR(30), 투여량 VARCHAR(5), 일수 VARCHAR(5), 투여횟수 VARCHAR(5), 복약법 VARCHAR(10));
INSERT INTO tb_묶음내역 VALUES ('감기1', 1, 'T1', '', '1', '3', '3', 'TID'), ('감기1', 2, '-메모-', '식후 복용', '', '', '', ''), ('한방1', 1, 'H1', '', '1', '1', '1', '');

CREATE TABLE tb_복약코드 (복약구분 VARCHAR(4), 복약코드 VARCHAR(10), 시행시간 VARCHAR(40), 복약내용 VARCHAR(30));
INSERT INTO tb_복약코드 VALUES ('0301', 'TID', '08:00|||12:00||18:00', '1일3회 식후'), ('0101', 'X', '', '내복아님');

CREATE TABLE tb_치매검사결과 (챠트번호 VARCHAR(10), mmse검사실시일 VARCHAR(10), mmse검사결과 VARCHAR(5), cdr검사결과 VARCHAR(5), gds검사결과 VARCHAR(5));
INSERT INTO tb_치매검사결과 VALUES ('89000001', '2024-01-05', '24', '0.5', '3');

CREATE TABLE tb_기타메모내용 (메모종류ID INT, 챠트번호 VARCHAR(10), 메모내용 VARCHAR(50));
INSERT INTO tb_기타메모내용 VALUES (2, '89000001', '두통'), (1, '89000002', '요통');

CREATE TABLE tb_진료기본 (진료년 VARCHAR(4), 진료월 VARCHAR(2), 진료일 VARCHAR(2), 진료일자 VARCHAR(10), 챠트번호 VARCHAR(10), 진료번호 INT, 외래구분 VARCHAR(1), 초재진구분 VARCHAR(1),
  야간공휴구분 VARCHAR(1), 정액정율구분 VARCHAR(1), 보험구분 VARCHAR(1), 특정기호 VARCHAR(4), 진료실코드 VARCHAR(10), 진료과목 VARCHAR(2), 담당의사 VARCHAR(10), 진료시간 VARCHAR(8),
  입원ID VARCHAR(10), 증상 VARCHAR(50), 전달사항 VARCHAR(50), 처방전교부번호 INT, 처방전용법 VARCHAR(10), 처방전조제참고 VARCHAR(10), 처방전기간 INT, 처방일수 INT, 심사참고사항 VARCHAR(50),
  원내투약일수경구 INT, 원내투약일수주사 INT, 예외구분코드 VARCHAR(2), 진료결과 VARCHAR(1));
INSERT INTO tb_진료기본 VALUES ('2024', '01', '05', '2024-01-05', '89000001', 7001, '0', '0', '0', '0', '3', '', '01', '01', 'u1', '10:20:00', '', '', '', 89105, '', '', 3, 3, '심사 참고', 0, 0, '0', '1'),
  ('2024', '01', '04', '2024-01-04', '89000002', 7002, '1', '0', '0', '0', '3', '', '01', '01', 'u1', '09:00:00', '801', '', '', 0, '', '', 0, 1, '', 1, 0, '', ''),
  ('2024', '01', '12', '2024-01-12', '89000001', 7003, '0', '1', '0', '0', '3', '', '01', '01', 'u1', '11:00:00', '', '', '', 0, '', '', 0, 0, '', 0, 0, '0', '1'),
  ('2024', '01', '08', '2024-01-08', '89000001', 7004, '0', '1', '0', '0', '3', '', '02', '80', 'u2', '15:00:00', '', '', '', 0, '', '', 0, 0, '', 0, 0, '0', '1');

CREATE TABLE tb_진료상병 (챠트번호 VARCHAR(10), 진료년 VARCHAR(4), 진료월 VARCHAR(2), 진료일 VARCHAR(2), 상병번호 INT, 상병코드 VARCHAR(10), 진료과목 VARCHAR(2), 상해외인 VARCHAR(6),
  특정기호 VARCHAR(4), 수정ID VARCHAR(10), 의증 VARCHAR(1), 상병명칭 VARCHAR(50));
INSERT INTO tb_진료상병 VALUES ('89000001', '2024', '01', '05', 1, 'J00', '01', '', '', 'u1', '0', '급성 비인두염'), ('89000001', '2024', '01', '05', 2, 'R05', '', '', '', 'u1', '1', '기침');

CREATE TABLE tb_h_진료상병 LIKE tb_진료상병;

CREATE TABLE tb_진료처방 (챠트번호 VARCHAR(10), 진료번호 INT, 처방순서 INT, 처방코드 VARCHAR(10), 투여량 DECIMAL(8,2), 투여횟수 INT, 일수 INT, 복약법 VARCHAR(20), 원외구분 VARCHAR(1), 단가 DECIMAL(10,2));
INSERT INTO tb_진료처방 VALUES ('89000001', 7001, 1, 'AA157', 1, 1, 1, '', '0', 15000), ('89000001', 7001, 2, 'T1', 1, 3, 3, 'TID', '1', 110),
  ('89000002', 7002, 1, 'T1', 1, 3, 1, 'TID', '0', 110), ('89000002', 7002, 2, 'L1', 1, 3, 1, '', '0', 5000), ('89000001', 7003, 1, 'T1', 1, 3, 5, 'TID', '1', 110);

CREATE TABLE tb_h_진료처방 LIKE tb_진료처방;
INSERT INTO tb_h_진료처방 VALUES ('89000001', 7004, 1, 'H1', 1, 1, 1, '합곡/족삼리', '0', 3000);

CREATE TABLE tb_self처방 (입원ID_s INT, 투약시작일 VARCHAR(10), 투약종료일 VARCHAR(10), 약품명 VARCHAR(30), 횟수 INT, 투여량 DECIMAL(8,2), 복약법 VARCHAR(10));
INSERT INTO tb_self처방 VALUES (801, '2024-01-03', '2024-01-06', '자가 혈압약', 1, 1, 'QD');

CREATE TABLE tb_진료증상 (챠트번호 VARCHAR(10), 진료일자 VARCHAR(10), 진료번호 INT, 담당의사 VARCHAR(10), 수정일자 VARCHAR(19), 증상 VARCHAR(100));
INSERT INTO tb_진료증상 VALUES ('89000001', '2024-01-05', 7001, 'u1', '2024-01-05 10:30:00', '콧물, 기침 3일');

CREATE TABLE tb_간호일지 (챠트번호 VARCHAR(10), 입원ID VARCHAR(10), 기록일 VARCHAR(10), 기록번호 INT, 일지내용 VARCHAR(100), 처치기록 VARCHAR(100), 기록시간 VARCHAR(8), 수정자ID VARCHAR(10));
INSERT INTO tb_간호일지 VALUES ('89000002', '801', '2024-01-04', 1, '수면 양호', '', '22:00:00', 'n1');

CREATE TABLE tb_인적사항_바이탈 (챠트번호 VARCHAR(10), 등록일자 VARCHAR(10), 등록시간 VARCHAR(8), 바이탈코드 INT, 바이탈01 VARCHAR(10), 바이탈02 VARCHAR(10), 바이탈03 VARCHAR(10),
  바이탈04 VARCHAR(10), 바이탈05 VARCHAR(10), 수정ID VARCHAR(10), 수정일자 VARCHAR(19));
INSERT INTO tb_인적사항_바이탈 VALUES ('89000002', '2024-01-04', '08:00:00', 10, '120/80', '72', '36.5', '18', '', 'n1', '2024-01-04 08:10:00');

CREATE TABLE tb_환자평가표내용 (챠트번호 VARCHAR(10), 평가표ID INT, 평가표모드 INT, 평가표내용 VARCHAR(200));
