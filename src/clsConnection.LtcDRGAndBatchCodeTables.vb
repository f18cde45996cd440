' Creates and upgrades MySQL tables through one pattern: each private Sub receives a connection, a
' database name and a table name, reads the table's schema with TableSchema_SetDataTable, and
' treats an empty result as a missing table. A missing table is built with one CREATE TABLE IF NOT
' EXISTS statement that holds the newest column set, keys and indexes, with Aria engine options
' appended when WSREC.DBEtc is "4". Every statement goes through DB_EXECUTE. LtcDRGListCreate and
' BesikCodeCreate also migrate an existing table in ordered steps, each gated by FieldExist,
' IndexExist or FieldTypeExist, so a step is skipped once its column, index or type is found. The
' other six methods only create and never alter an existing table, and within one call the schema
' is read once, so every check sees the table as it stood on entry.
Partial Public Class clsConnection

    '차등수가 리스트
    Private Sub LtcDRGListCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim SqlQuery As String = ""

        ' dt is not reloaded after any ALTER below, so all checks in this call read the schema as
        ' it stood on entry; a non-empty result takes the upgrade path and an empty one the create
        ' path in the Else branch.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then '테이블이 존재하는가?
            ' Upgrade from the oldest layout, detected by the absence of ldl_dc. Dropping the old
            ' primary key, adding ldl_auto and making it the new primary key happen in one
            ' statement because MySQL rejects an AUTO_INCREMENT column that is not part of a key,
            ' so adding it in a separate step would fail. The new index emrldlindex covers
            ' ldl_ymd, ldl_saup, ldl_chart and four more columns, ending with the new ldl_dc.
            If FieldExist(dt, "ldl_dc") = False Then
                '필드 추가
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " DROP PRIMARY KEY, "
                ' FIRST places ldl_auto at the start of the column list, and MySQL fills it for
                ' the rows already present with consecutive numbers 1, 2, 3 and onward, so the new
                ' key is unique from the start.
                SqlQuery += " ADD ldl_auto BIGINT NOT NULL AUTO_INCREMENT FIRST, "
                ' NOT NULL with default '0' means every row that existed before this upgrade reads
                ' ldl_dc = '0' afterwards.
                SqlQuery += " ADD ldl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
                SqlQuery += " ADD ldl_dcdate VARCHAR(20) DEFAULT '', "
                SqlQuery += " ADD ldl_dcuser VARCHAR(20) DEFAULT '', "
                SqlQuery += " ADD ldl_insign MEDIUMBLOB, "
                SqlQuery += " ADD ldl_upsign MEDIUMBLOB, "
                SqlQuery += " ADD ldl_dcsign MEDIUMBLOB, "
                SqlQuery += " ADD ldl_incert TEXT, "
                SqlQuery += " ADD ldl_upcert TEXT, "
                SqlQuery += " ADD ldl_dccert TEXT, "
                SqlQuery += " ADD ldl_etc11 VARCHAR(255) DEFAULT '', "
                SqlQuery += " ADD ldl_etc12 VARCHAR(255) DEFAULT '', "
                SqlQuery += " ADD ldl_etc13 VARCHAR(255) DEFAULT '', "
                SqlQuery += " ADD ldl_etc14 VARCHAR(255) DEFAULT '', "
                SqlQuery += " ADD ldl_etc15 VARCHAR(255) DEFAULT '', "

                SqlQuery += " ADD PRIMARY KEY ( ldl_auto ), "
                SqlQuery += " ADD INDEX emrldlindex ( ldl_ymd, ldl_saup, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' Replaces emrldlindex with emrldlindex1, the same seven columns with ldl_ymd moved
            ' from first to sixth place so the index leads with ldl_saup. DROP INDEX needs
            ' emrldlindex to be present; a table upgraded by the block above in this same call has
            ' just received it, and since the snapshot lacks emrldlindex1 this step runs right
            ' after it.
            If IndexExist(dt, "emrldlindex1") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " DROP INDEX emrldlindex, "
                SqlQuery += " ADD INDEX emrldlindex1 ( ldl_saup, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_ymd, ldl_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' Adds ldl_f1_w directly after ldl_f1_v, then shifts the data: the UPDATE has no
            ' WHERE, so every row copies ldl_f1_v into ldl_f1_w and resets ldl_f1_v to 0. A row
            ' holding ldl_f1_v = 3 ends with ldl_f1_w = 3 and ldl_f1_v = 0. The ADD must come
            ' first because the UPDATE names the new column, and the gate on ldl_f1_w makes the
            ' shift happen once; a second run would leave both columns at 0.
            If FieldExist(dt, "ldl_f1_w") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD ldl_f1_w INTEGER DEFAULT 0 AFTER ldl_f1_v "
                DB_EXECUTE(myCon, SqlQuery, DbName)

                SqlQuery = " UPDATE " & DbName & "." & tbName & " SET "
                SqlQuery += " ldl_f1_w = ldl_f1_v, "
                SqlQuery += " ldl_f1_v = 0 "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' Only ldl_beginymd is tested, but ldl_change is added in the same statement; the
            ' AFTER clauses chain them so ldl_startymd, ldl_change and ldl_beginymd end up
            ' adjacent in that order, as in the create path.
            If FieldExist(dt, "ldl_beginymd") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD ldl_change VARCHAR(1) NOT NULL DEFAULT 0 AFTER ldl_startymd, "
                SqlQuery += " ADD ldl_beginymd VARCHAR(8) NOT NULL AFTER ldl_change "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' Widens ldl_etc8 to TEXT when its type differs. The create path still declares
            ' ldl_etc8 as VARCHAR(255), so a newly created table skips this on the call that
            ' creates it and is widened on its next call; every other check in this branch already
            ' passes for such a table.
            If FieldTypeExist(dt, "ldl_etc8", "TEXT") = False Then
                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery += " MODIFY ldl_etc8 TEXT "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' ldl_enctype and the ldl_jumin width change share one statement and one gate, so they
            ' are issued together; adding ldl_enctype with DEFAULT 'Y' gives every existing row
            ' the value 'Y'.
            If FieldExist(dt, "ldl_enctype") = False Then
                SqlQuery = " ALTER TABLE " & tbName & " "
                SqlQuery += " ADD ldl_enctype VARCHAR(1) DEFAULT 'Y', "
                SqlQuery += " MODIFY ldl_jumin VARCHAR(48) NOT NULL "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' Adds emrldlindex2 over ldl_saup, ldl_startymd and ldl_dc next to emrldlindex1; it
            ' depends on no other step except that ldl_dc exists, which the first block ensures.
            If IndexExist(dt, "emrldlindex2") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD INDEX emrldlindex2 ( ldl_saup, ldl_startymd,  ldl_dc ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If
        Else '테이블이 없다면
            ' Create path: the table is built straight into its current layout, with ldl_auto as
            ' primary key, both current indexes and every column the upgrade steps add, so on the
            ' next call only the ldl_etc8 widening still applies. IF NOT EXISTS turns the
            ' statement into a no-op when the table exists even though the schema read came back
            ' empty.
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " ldl_auto BIGINT NOT NULL AUTO_INCREMENT, "
            SqlQuery += " ldl_ymd VARCHAR(8) NOT NULL, "
            SqlQuery += " ldl_saup VARCHAR(2) NOT NULL, "
            SqlQuery += " ldl_chart VARCHAR(8) NOT NULL, "
            SqlQuery += " ldl_yuhyung VARCHAR(2) NOT NULL, "
            SqlQuery += " ldl_ibymd VARCHAR(8) NOT NULL, "
            SqlQuery += " ldl_startymd VARCHAR(8) NOT NULL, "
            ' The numeric default 0 is stored as the string '0' in this VARCHAR(1) column, the
            ' same value ldl_dc defaults to.
            SqlQuery += " ldl_change VARCHAR(1) NOT NULL DEFAULT 0, "
            ' NOT NULL with no default: in strict SQL mode an INSERT that leaves out ldl_beginymd
            ' is rejected.
            SqlQuery += " ldl_beginymd VARCHAR(8) NOT NULL, "
            SqlQuery += " ldl_yoyangkiho VARCHAR(8) DEFAULT '', "
            SqlQuery += " ldl_suname VARCHAR(50) DEFAULT '', "
            SqlQuery += " ldl_sex VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_nai VARCHAR(3) DEFAULT '', "
            ' Already VARCHAR(48) here, the width the ldl_enctype step gives older tables.
            SqlQuery += " ldl_jumin VARCHAR(48) DEFAULT '', "
            SqlQuery += " ldl_byungsil VARCHAR(15) DEFAULT '', "
            SqlQuery += " ldl_gubun VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_stay VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_career VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_bphigh INTEGER DEFAULT 0, "
            SqlQuery += " ldl_bplow INTEGER DEFAULT 0, "
            SqlQuery += " ldl_b1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_b2 VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c1 VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c2 VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c3 VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c4 VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_a VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_b VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_c VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_d VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_e VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_f VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_g VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_h VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_i VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_j VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_k VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_l VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_m VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c5_n VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c6_a VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_c6_b1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_c6_b2 VARCHAR(8) DEFAULT '', "
            SqlQuery += " ldl_d1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d3 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d4 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d5 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d6 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d7 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d8 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d9 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d10 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d11 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d12_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d12_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_d12_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e3_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e3_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e3_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e3_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e3_e INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e3_f INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e3_g INTEGER DEFAULT 0, "
            SqlQuery += " ldl_e3_h INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_a1_a VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_f1_a1_b1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_a1_b2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_a2_a VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_f1_a2_b1 FLOAT DEFAULT 0, "
            SqlQuery += " ldl_f1_a2_b2 VARCHAR(8) DEFAULT '', "
            SqlQuery += " ldl_f1_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_e INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_f INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_g INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_h INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_i INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_j INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_k INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_l INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_m INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_n INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_o INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_p INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_q INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_r INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_s INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_t INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_u INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_v INTEGER DEFAULT 0, "
            ' Placed right after ldl_f1_v, the same position the upgrade step gives it with AFTER
            ' ldl_f1_v.
            SqlQuery += " ldl_f1_w INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f2_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f2_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f2_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f2_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f2_e INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f2_f INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f2_g INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f2_h INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g1_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g1_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g1_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g1_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g1_e INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g2_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g2_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g2_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g3_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g3_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g4 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_h1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_h21_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_h21_b1 FLOAT DEFAULT 0, "
            SqlQuery += " ldl_h21_b2 VARCHAR(8) DEFAULT '', "
            SqlQuery += " ldl_h22 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_h3_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_h3_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_h4_a VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_h4_b VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_i1_a1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i1_a2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i1_a3 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i1_a4 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i1_b1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i1_b2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i1_b3 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i1_b4 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i2_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i2_b VARCHAR(8) DEFAULT '', "
            SqlQuery += " ldl_i3 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i4_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i4_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i4_b1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i4_b2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i4_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i4_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i4_e INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_d1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_d2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_e INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_e1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_e2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_f INTEGER DEFAULT 0, "
            SqlQuery += " ldl_i5_g INTEGER DEFAULT 0, "
            SqlQuery += " ldl_j1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_e INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_f INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_g INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_h INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_i INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_j INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_k INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_l INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_tester VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_username VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_insertdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_updateuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_updatedate VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc3 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc4 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc5 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc6 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc7 VARCHAR(255) DEFAULT '', "
            ' Created as VARCHAR(255); the FieldTypeExist step turns it into TEXT on the next call
            ' that finds the table.
            SqlQuery += " ldl_etc8 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc9 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc10 VARCHAR(255) DEFAULT '', "
            ' The columns that ldlTableInsert writes besides the ones above.
            SqlQuery += " ldl_version VARCHAR(10) DEFAULT '', "
            SqlQuery += " ldl_jinchal VARCHAR(2) DEFAULT '', "
            SqlQuery += " ldl_index VARCHAR(2) DEFAULT '', "
            SqlQuery += " ldl_a10_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a10_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a10_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a10_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a11 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_b1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_b2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_b3 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_b4 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_b5 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_b6 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_b7 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a12_b8 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a13 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a14_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a14_b INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a14_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a14_d INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a14_e INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a14_f INTEGER DEFAULT 0, "
            SqlQuery += " ldl_a14_g INTEGER DEFAULT 0, "
            SqlQuery += " ldl_c7_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_c7_b1 FLOAT DEFAULT 0, "
            SqlQuery += " ldl_c7_b2 VARCHAR(8) DEFAULT '', "
            SqlQuery += " ldl_c7_c INTEGER DEFAULT 0, "
            SqlQuery += " ldl_c7_d1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_c7_d2 VARCHAR(8) DEFAULT '', "
            SqlQuery += " ldl_e3_g1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_e4 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_x INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_y INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_z INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_aa INTEGER DEFAULT 0, "
            SqlQuery += " ldl_f1_ab INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g1_a1 FLOAT DEFAULT 0, "
            SqlQuery += " ldl_g1_a2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g1_f INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g1_g INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g2_b1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g2_b2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_g2_b3 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_h23_a INTEGER DEFAULT 0, "
            SqlQuery += " ldl_h23_b1 FLOAT DEFAULT 0, "
            SqlQuery += " ldl_h23_b2 VARCHAR(8) DEFAULT '', "
            SqlQuery += " ldl_j2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_j3 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_j4 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_e1 FLOAT DEFAULT 0, "
            SqlQuery += " ldl_k1_e2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_j1 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_k1_j2 INTEGER DEFAULT 0, "
            SqlQuery += " ldl_adl INTEGER DEFAULT 0, "
            SqlQuery += " ldl_doctor VARCHAR(1) DEFAULT '', "
            SqlQuery += " ldl_doctorname VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_docdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_nurdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_docuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_nuruser VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_docsign MEDIUMBLOB, "
            SqlQuery += " ldl_nursign MEDIUMBLOB, "
            SqlQuery += " ldl_doccert TEXT, "
            SqlQuery += " ldl_nurcert TEXT, "
            SqlQuery += " ldl_linetext TEXT, "
            SqlQuery += " ldl_etc16 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc17 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc18 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc19 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc20 VARCHAR(255) DEFAULT '', "

            '추가 구분자 필드
            SqlQuery += " ldl_dc VARCHAR(1) NOT NULL DEFAULT '0', "
            SqlQuery += " ldl_dcdate VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_dcuser VARCHAR(20) DEFAULT '', "
            SqlQuery += " ldl_insign MEDIUMBLOB, "
            SqlQuery += " ldl_upsign MEDIUMBLOB, "
            SqlQuery += " ldl_dcsign MEDIUMBLOB, "
            SqlQuery += " ldl_incert TEXT, "
            SqlQuery += " ldl_upcert TEXT, "
            SqlQuery += " ldl_dccert TEXT, "
            SqlQuery += " ldl_etc11 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc12 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc13 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc14 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_etc15 VARCHAR(255) DEFAULT '', "
            SqlQuery += " ldl_enctype VARCHAR(1) DEFAULT 'Y', "

            ' The key and index definitions match what the upgrade steps end with, so for a table
            ' created here IndexExist finds emrldlindex1 and emrldlindex2 on the next call and the
            ' DROP of emrldlindex is never attempted.
            SqlQuery += " PRIMARY KEY ( ldl_auto ), "
            SqlQuery += " INDEX emrldlindex1 ( ldl_saup, ldl_chart, ldl_yuhyung, ldl_ibymd, ldl_startymd, ldl_ymd, ldl_dc ), "
            SqlQuery += " INDEX emrldlindex2 ( ldl_saup,  ldl_startymd,  ldl_dc )) "
            ' The engine options go after the closing parenthesis of the column list and are added
            ' only when WSREC.DBEtc equals "4"; otherwise the server's default engine applies.
            ' They take effect only at creation, because none of the ALTER statements above sets
            ' an engine.
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    'Batch ES Code
    Private Sub EdslBatchCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim SqlQuery As String = ""

        ' Create-only: when the schema read is non-empty nothing happens, so a column added here
        ' later reaches only databases that do not have the table yet. The three NOT NULL columns
        ' form the key, so a second row repeating all three of ed_gubun, ed_code and ed_sebucode
        ' is rejected while rows sharing any two are allowed.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then '테이블이 없으면 
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " ed_gubun CHAR(1) NOT NULL, "
            SqlQuery += " ed_code VARCHAR(5) NOT NULL, "
            SqlQuery += " ed_sebucode VARCHAR(5) NOT NULL, "
            SqlQuery += " ed_myung VARCHAR(255), "
            SqlQuery += " ed_yuhyung VARCHAR(50), "
            SqlQuery += " PRIMARY KEY ( ed_gubun, ed_code, ed_sebucode )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    '과별선택(진료들 정의)
    Private Sub I0601Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim SqlQuery As String = ""

        ' Create-only, like EdslBatchCreate; i0601_tongno, i0601_seosikno and i0601_yoyangkiho
        ' together identify a row, and i0601_chamjo, a TEXT column declared with no default, stays
        ' NULL when an INSERT omits it.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then '테이블이 없으면 
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " i0601_tongno VARCHAR(10) NOT NULL, "
            SqlQuery += " i0601_seosikno VARCHAR(4) NOT NULL, "
            SqlQuery += " i0601_yoyangkiho VARCHAR(8) NOT NULL, "

            SqlQuery += " i0601_damdang VARCHAR(20) DEFAULT '', "
            SqlQuery += " i0601_chamjo TEXT , "

            SqlQuery += " PRIMARY KEY ( i0601_tongno, i0601_seosikno, i0601_yoyangkiho )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub
    '과별선택(수가코드)
    Private Sub I0602Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim SqlQuery As String = ""

        ' Create-only; the four NOT NULL columns form the key, the same four-part shape that
        ' I0603Create gives its table under the i0603_ prefix.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then '테이블이 없으면 
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " i0602_tongno VARCHAR(10) NOT NULL, "
            SqlQuery += " i0602_sinno VARCHAR(10) NOT NULL, "
            SqlQuery += " i0602_singubun VARCHAR(1) NOT NULL, "
            ' i0602_lineno is text, so values sort as strings: '10' comes before '9' unless line
            ' numbers are zero-padded to a fixed width such as '009' and '010'.
            SqlQuery += " i0602_lineno VARCHAR(3) NOT NULL, "

            SqlQuery += " i0602_jojaegubun VARCHAR(1) DEFAULT '', "
            SqlQuery += " i0602_infogubun VARCHAR(1) DEFAULT '', "
            SqlQuery += " i0602_sinpcode VARCHAR(8) DEFAULT '', "
            SqlQuery += " i0602_pmyung VARCHAR(140) DEFAULT '', "
            SqlQuery += " i0602_infoneyong TEXT , "
            SqlQuery += " i0602_dataneyong TEXT , "
            SqlQuery += " i0602_guibsu VARCHAR(7) DEFAULT '', "
            SqlQuery += " PRIMARY KEY ( i0602_tongno, i0602_sinno, i0602_singubun, i0602_lineno )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub
    '과별선택(적용기간)
    Private Sub I0603Create(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim SqlQuery As String = ""

        ' Create-only; each key of i0603_tongno, i0603_sinno, i0603_singubun and i0603_lineno
        ' holds one i0603_datagubun value of up to three characters.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then '테이블이 없으면 
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " i0603_tongno VARCHAR(10) NOT NULL, "
            SqlQuery += " i0603_sinno VARCHAR(10) NOT NULL, "
            SqlQuery += " i0603_singubun VARCHAR(1) NOT NULL, "
            SqlQuery += " i0603_lineno VARCHAR(3) NOT NULL, "

            SqlQuery += " i0603_datagubun VARCHAR(3) DEFAULT '', "

            SqlQuery += " PRIMARY KEY ( i0603_tongno, i0603_sinno, i0603_singubun, i0603_lineno )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    '기본 점수 
    Private Sub BaseJumsuCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim SqlQuery As String = ""

        ' Create-only; bj_index is a single character and bj_ymd eight characters, and the pair is
        ' the key, so each index value has at most one row per bj_ymd string.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then '테이블이 없으면 
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "

            SqlQuery += " bj_index VARCHAR(1) NOT NULL, "
            SqlQuery += " bj_ymd VARCHAR(8) NOT NULL, "
            ' bj_jumsu is DOUBLE but the five rate columns are single-precision FLOAT, so a value
            ' such as 0.1 is held only approximately there and an exact equality test against it
            ' may not match.
            SqlQuery += " bj_jumsu DOUBLE DEFAULT 0, "
            SqlQuery += " bj_gasanyul4 FLOAT DEFAULT 0, "
            SqlQuery += " bj_gasanyul5 FLOAT DEFAULT 0, "
            SqlQuery += " bj_gasanyul6 FLOAT DEFAULT 0, "
            SqlQuery += " bj_gasanyul7 FLOAT DEFAULT 0, "
            SqlQuery += " bj_gasanyul8 FLOAT DEFAULT 0, "

            SqlQuery += " PRIMARY KEY ( bj_index, bj_ymd )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    '진료들 선택
    Private Sub BatchCodeCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim SqlQuery As String = ""

        ' Create-only; the key is bc_gubun, bc_index and bc_yscode, so one bc_yscode may appear
        ' several times as long as the bc_gubun or bc_index differs.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count = 0 Then '테이블이 없으면 
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " bc_gubun VARCHAR(2) NOT NULL, "
            SqlQuery += " bc_index VARCHAR(2) NOT NULL, "
            SqlQuery += " bc_yscode VARCHAR(8) NOT NULL, "
            SqlQuery += " bc_ysmyung VARCHAR(255) DEFAULT '', "
            SqlQuery += " bc_myung VARCHAR(255) DEFAULT '', "
            SqlQuery += " bc_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " bc_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " bc_etc3 VARCHAR(255) DEFAULT '', "

            SqlQuery += " PRIMARY KEY ( bc_gubun, bc_index, bc_yscode )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

    '서식의 코드
    Private Sub BesikCodeCreate(ByVal myCon As MySql.Data.MySqlClient.MySqlConnection, ByVal DbName As String, ByVal tbName As String)
        Dim SqlErr As String = ""
        Dim SqlQuery As String = ""

        ' As in LtcDRGListCreate, dt is read once; the three upgrade steps below run in order, and
        ' each later step relies on columns an earlier one adds.
        Dim dt As DataTable = TableSchema_SetDataTable(myCon, DbName, tbName)
        If dt.Rows.Count <> 0 Then '테이블이 있으면 
            ' Oldest layout: the key is dropped, bc_sgubun and three etc columns are added, and a
            ' six-column key including bc_sgubun is built, as three statements. The order matters:
            ' a table has only one primary key, so the old one must go before the new one is
            ' added, and the new key names bc_sgubun, which must exist by then.
            If FieldExist(dt, "bc_sgubun") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " DROP PRIMARY KEY "
                DB_EXECUTE(myCon, SqlQuery, DbName)

                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD bc_sgubun VARCHAR(2) NOT NULL, "
                SqlQuery += " ADD bc_etc1 VARCHAR(255) DEFAULT '', "
                SqlQuery += " ADD bc_etc2 VARCHAR(255) DEFAULT '', "
                SqlQuery += " ADD bc_etc3 VARCHAR(255) DEFAULT '' "
                DB_EXECUTE(myCon, SqlQuery, DbName)

                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD PRIMARY KEY ( bc_yanghan, bc_index, bc_yuhyung, bc_gubun, bc_secode, bc_sgubun ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' AFTER bc_sgubun depends on bc_sgubun existing, which the block above ensures within
            ' this same call; rows present before this step take the column default.
            If FieldExist(dt, "bc_endymd") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD bc_endymd VARCHAR(8) DEFAULT '99991231' AFTER bc_sgubun "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' Placed AFTER bc_endymd, so it relies on the step above having run on this or an
            ' earlier call.
            If FieldExist(dt, "bc_calory") = False Then
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " ADD bc_calory VARCHAR(20) DEFAULT '' AFTER bc_endymd "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

            ' Adds bc_startymd and widens the key to seven columns in one statement. Every
            ' existing row gets the same default start value, so rows unique on the six old key
            ' columns stay unique; afterwards a code with the same six key values can be stored
            ' again under a different bc_startymd, one row per start value.
            If FieldExist(dt, "bc_startymd") = False Then '삭제후 추가
                SqlQuery = " ALTER TABLE " & DbName & "." & tbName & " "
                SqlQuery += " DROP PRIMARY KEY, "
                SqlQuery += " ADD bc_startymd VARCHAR(8) NOT NULL DEFAULT '19950101' AFTER bc_secode, "
                SqlQuery += " ADD PRIMARY KEY ( bc_yanghan, bc_index, bc_yuhyung, bc_gubun, bc_secode, bc_sgubun, bc_startymd ) "
                DB_EXECUTE(myCon, SqlQuery, DbName)
            End If

        Else
            ' Create path: bc_startymd follows bc_secode, bc_endymd follows bc_sgubun and
            ' bc_calory follows bc_endymd, the same order the AFTER clauses give an upgraded
            ' table, and the seven-column key matches the last upgrade step, so every check above
            ' passes on the next call.
            SqlQuery = " CREATE TABLE IF NOT EXISTS " & DbName & "." & tbName & " ( "
            SqlQuery += " bc_yanghan CHAR(2) NOT NULL, "    '양.한 구분
            SqlQuery += " bc_index VARCHAR(1) NOT NULL DEFAULT '0', " '코드시작번호 0 기본
            SqlQuery += " bc_yuhyung VARCHAR(2) NOT NULL, " '유형

            SqlQuery += " bc_gubun VARCHAR(2) NOT NULL, " '문진, 신체, 검진
            SqlQuery += " bc_secode VARCHAR(2) NOT NULL, " '1.2.3.4.과별(문진),1.2.3부위(신체)
            SqlQuery += " bc_startymd VARCHAR(8) NOT NULL DEFAULT '19950101', " '적용시작일

            SqlQuery += " bc_semyung VARCHAR(255) DEFAULT '', "
            SqlQuery += " bc_yscode1 VARCHAR(8) DEFAULT '', "
            SqlQuery += " bc_yscode2 VARCHAR(8) DEFAULT '', "
            SqlQuery += " bc_yscode VARCHAR(8) DEFAULT '', "
            SqlQuery += " bc_syscode1 VARCHAR(8) DEFAULT '', "
            SqlQuery += " bc_syscode2 VARCHAR(8) DEFAULT '', "
            SqlQuery += " bc_sgubun VARCHAR(2) NOT NULL, " '수,점수,동의
            SqlQuery += " bc_endymd VARCHAR(8) DEFAULT '99991231', " '적용종료일
            SqlQuery += " bc_calory VARCHAR(20) DEFAULT '', "

            SqlQuery += " bc_etc1 VARCHAR(255) DEFAULT '', "
            SqlQuery += " bc_etc2 VARCHAR(255) DEFAULT '', "
            SqlQuery += " bc_etc3 VARCHAR(255) DEFAULT '', "

            ' All seven key columns are NOT NULL, and only bc_index and bc_startymd have defaults,
            ' so in strict SQL mode an INSERT must supply at least bc_yanghan, bc_yuhyung,
            ' bc_gubun, bc_secode and bc_sgubun.
            SqlQuery += " PRIMARY KEY ( bc_yanghan, bc_index, bc_yuhyung, bc_gubun, bc_secode, bc_sgubun, bc_startymd )) "
            If WSREC.DBEtc = "4" Then SqlQuery += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            DB_EXECUTE(myCon, SqlQuery, DbName)
        End If
    End Sub

End Class
