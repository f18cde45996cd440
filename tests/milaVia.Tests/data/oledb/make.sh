#!/usr/bin/env bash
# Makes the stand-ins of screen 7's Access files (SQLite files named .mdb, see stubs/OleDb) with
# Debian's sqlite3: <data>/환경/환경설정.mdb, <data>/진료자료/환자정보.mdb, <data>/기초자료/처방자료.mdb.
set -euo pipefail
cd "$(dirname "$0")"
rm -f 환경/환경설정.mdb 진료자료/환자정보.mdb 기초자료/처방자료.mdb
mkdir -p 환경 진료자료 기초자료
sqlite3 환경/환경설정.mdb <<'SQL'
PRAGMA page_size = 512;
CREATE TABLE 환경설정 ( 설정명칭 TEXT, 설정값 TEXT );
INSERT INTO 환경설정 VALUES ('요양기관번호', '11100001'), ('병원명', '예시의원'), ('의사성명0', '홍길동'),
  ('작성자주민번호', '8001011000000'), ('우편번호', '04524'), ('소재지', '서울특별시 중구 세종대로 1'),
  ('전화번호', '02-123-4567'), ('사업자번호', '123-45-67890'), ('출력매수', '2');
SQL
sqlite3 진료자료/환자정보.mdb <<'SQL'
PRAGMA page_size = 512;
CREATE TABLE 환자정보 ( 챠트번호 TEXT, 수진자명 TEXT, 생년월일 TEXT, 주민구분 TEXT, 성별 TEXT, 전화번호 TEXT,
  우편번호 TEXT, 주소1 TEXT, 주소2 TEXT, 최초접수일 TEXT, 최종내원일 TEXT, 메모1 TEXT, 메모2 TEXT,
  조합구분 TEXT, 조합기호 TEXT, 조합명칭 TEXT, 관계 TEXT, 피보험자 TEXT, 증번호 TEXT, 보호종별 TEXT );
CREATE TABLE 보험정보 ( 챠트번호 TEXT, 조합구분 TEXT, 조합기호 TEXT, 조합명칭 TEXT, 관계 TEXT, 피보험자 TEXT,
  증번호 TEXT, 보호종별 TEXT );
INSERT INTO 환자정보 VALUES
  ('00001', '김하나', '1980-05-12', '1', '남', '010-1234-5678', '04524', '서울특별시 중구', '1번지',
   '2003-02-01', '2023-04-05', '', '', '', '', '', '', '', '', ''),
  ('00002', '이두리', '1975-11-30', '2', '여', '02-555-0101', '', '부산광역시 해운대구', '2번지',
   '2001-07-15', '2022-12-20', '메모', '', '', '', '', '', '', '', ''),
  ('00003', '박세나', '1990-01-01', '2', '여', '', '', '', '', '2005-03-03', '2005-03-03', '', '', '', '', '', '', '', '', '');
INSERT INTO 보험정보 VALUES ('00001', '1', '31100001', '국민건강보험공단', '1', '김하나', '12345678901', ''),
  ('00002', '5', '1234567', '해운대구청', '3', '이서방', '98765432101', '1');
SQL
sqlite3 기초자료/처방자료.mdb <<'SQL'
PRAGMA page_size = 512;
CREATE TABLE 처방자료 ( 처방코드 TEXT, 한글명칭 TEXT );
INSERT INTO 처방자료 VALUES ('AA100', '진찰료'), ('zbc01', '묶음'), ('B2020', '소화제'), ('zbc02', '묶음2');
SQL
