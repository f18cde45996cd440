' Brings one MySQL statistics table in line with a fixed column layout. It reads the table's
' current column list once, then either upgrades an existing table or creates a new one. Upgrading
' runs a chain of ALTER TABLE statements, each skipped when one marker column already exists.
' Creating runs a single CREATE TABLE that already has all the upgraded columns. Later ALTER
' blocks place columns AFTER columns that earlier blocks add or rename, so the blocks must run in
' the order written.
Imports pelnodexModComRecord.modComRecord

Imports MySql.Data.MySqlClient
Partial Public Class clsConnection

    ''' <summary>
    ''' Upgrades or creates table tbName in database DbName on an open connection. Any statement
    ''' error comes from DB_EXECUTE, and no later block is skipped by this method on that account.
    ''' </summary>
    Private Sub StCreate(ByVal myCon As MySqlConnection, ByVal DbName As String, ByVal tbName As String)

        ' Every branch reassigns this buffer with "=" before appending. A stale statement from an
        ' earlier block therefore never leaks into the next one.
        Dim SqlStr As String = ""
        Dim MyTable As DataTable
        ' The schema snapshot is taken once, before any ALTER runs. Each FieldExist check below
        ' tests the table as it was on entry, not as the earlier blocks in this call have changed
        ' it.
        MyTable = TableSchema_SetDataTable(myCon, DbName, tbName)

        ' A non-empty schema result means the table already has columns, so it is upgraded in
        ' place. An empty result falls through to CREATE TABLE.
        If MyTable.Rows.Count <> 0 Then

            ' Every block tests only a single marker column, normally the first one it adds. If
            ' the marker exists, the block's other columns are assumed to exist as well and the
            ' whole block is skipped.
            If FieldExist(MyTable, "st_drugmargin") = False Then
                SqlStr = " ALTER TABLE " + DbName + "." + tbName + " "
                ' Both columns in this block have no AFTER clause, so MySQL appends them at the
                ' end of the existing table. A fresh table from the CREATE branch puts them after
                ' st_etc5 instead, so column positions can differ between upgraded and fresh
                ' tables.
                SqlStr += " ADD st_drugmargin DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_schong DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' Adds the g and b pairs for hansisul and hanmulri. Block four later anchors
            ' st_ghansisulchung, st_ghanmulrichung and st_ghanchupyak AFTER these columns, so this
            ' block must run first.
            If FieldExist(MyTable, "st_ghansisul") = False Then
                SqlStr = " ALTER TABLE " + DbName + "." + tbName + " "
                SqlStr += " ADD st_ghansisul DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_ghanmulri DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_bhansisul DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_bhanmulri DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' The test is on st_gtoyak2, the new name, because CHANGE removes the old name. After
            ' one successful run the marker exists and the rename is not tried again.
            If FieldExist(MyTable, "st_gtoyak2") = False Then
                SqlStr = " ALTER TABLE " + DbName + "." + tbName + " "
                ' CHANGE renames and redefines in one step, so the old columns st_gtoyak,
                ' st_btoyak, st_gjusa and st_bjusa must still exist when this runs. The next block
                ' relies on the new names st_gtoyak2, st_btoyak2, st_gjusa2 and st_bjusa2 as AFTER
                ' anchors.
                SqlStr += " CHANGE st_gtoyak  st_gtoyak2 DOUBLE DEFAULT 0, "
                SqlStr += " CHANGE st_btoyak  st_btoyak2 DOUBLE DEFAULT 0, "
                SqlStr += " CHANGE st_gjusa  st_gjusa2 DOUBLE DEFAULT 0, "
                SqlStr += " CHANGE st_bjusa  st_bjusa2 DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If
            ' This is the largest upgrade, gated on st_gjinchung alone. It adds a chung and an all
            ' column beside most g columns, plus several complete new groups.
            If FieldExist(MyTable, "st_gjinchung") = False Then
                SqlStr = " ALTER TABLE " + DbName + "." + tbName + " "
                ' Each AFTER names either an existing column or one added earlier in this same
                ' statement. For example, st_gjinall goes AFTER st_gjinchung, which the clause
                ' before it adds, giving the order st_gjin, st_gjinchung, st_gjinall.
                SqlStr += " ADD st_gjinchung DOUBLE DEFAULT 0 AFTER st_gjin, "
                SqlStr += " ADD st_gjinall DOUBLE DEFAULT 0 AFTER st_gjinchung, "

                SqlStr += " ADD st_gibchung DOUBLE DEFAULT 0 AFTER st_gib, "
                SqlStr += " ADD st_giball DOUBLE DEFAULT 0 AFTER st_gibchung, "

                SqlStr += " ADD st_gdietchung DOUBLE DEFAULT 0 AFTER st_gdiet, "
                SqlStr += " ADD st_gdietall DOUBLE DEFAULT 0 AFTER st_gdietchung, "

                ' New categories are built as a run of four columns anchored on the previous run.
                ' st_gtoyak1 goes after st_bdiet, then st_gtoyak1chung, st_gtoyak1all and
                ' st_btoyak1 chain after one another.
                SqlStr += " ADD st_gtoyak1 DOUBLE DEFAULT 0 AFTER st_bdiet, "
                SqlStr += " ADD st_gtoyak1chung DOUBLE DEFAULT 0 AFTER st_gtoyak1, "
                SqlStr += " ADD st_gtoyak1all DOUBLE DEFAULT 0 AFTER st_gtoyak1chung, "
                SqlStr += " ADD st_btoyak1 DOUBLE DEFAULT 0 AFTER st_gtoyak1all, "

                ' These anchors exist only because the rename block above has already run.
                ' st_gtoyak2 and st_btoyak2 are names that block creates.
                SqlStr += " ADD st_gtoyak2chung DOUBLE DEFAULT 0 AFTER st_gtoyak2, "
                SqlStr += " ADD st_gtoyak2all DOUBLE DEFAULT 0 AFTER st_gtoyak2chung, "
                SqlStr += " ADD st_gjusa1 DOUBLE DEFAULT 0 AFTER st_btoyak2, "
                SqlStr += " ADD st_gjusa1chung DOUBLE DEFAULT 0 AFTER st_gjusa1, "
                SqlStr += " ADD st_gjusa1all DOUBLE DEFAULT 0 AFTER st_gjusa1chung, "
                SqlStr += " ADD st_bjusa1 DOUBLE DEFAULT 0 AFTER st_gjusa1all, "

                SqlStr += " ADD st_gjusa2chung DOUBLE DEFAULT 0 AFTER st_gjusa2, "
                SqlStr += " ADD st_gjusa2all DOUBLE DEFAULT 0 AFTER st_gjusa2chung, "

                SqlStr += " ADD st_gmachichung DOUBLE DEFAULT 0 AFTER st_gmachi, "
                SqlStr += " ADD st_gmachiall DOUBLE DEFAULT 0 AFTER st_gmachichung, "

                SqlStr += " ADD st_gsusulchung DOUBLE DEFAULT 0 AFTER st_gsusul, "
                SqlStr += " ADD st_gsusulall DOUBLE DEFAULT 0 AFTER st_gsusulchung, "

                SqlStr += " ADD st_glabchung DOUBLE DEFAULT 0 AFTER st_glab, "
                SqlStr += " ADD st_glaball DOUBLE DEFAULT 0 AFTER st_glabchung, "

                SqlStr += " ADD st_gxraychung DOUBLE DEFAULT 0 AFTER st_gxray, "
                SqlStr += " ADD st_gxrayall DOUBLE DEFAULT 0 AFTER st_gxraychung, "
                SqlStr += " ADD st_gxraychiryo DOUBLE DEFAULT 0 AFTER st_bxray, "
                SqlStr += " ADD st_gxraychiryochung DOUBLE DEFAULT 0 AFTER st_gxraychiryo, "
                SqlStr += " ADD st_gxraychiryoall DOUBLE DEFAULT 0 AFTER st_gxraychiryochung, "
                SqlStr += " ADD st_bxraychiryo DOUBLE DEFAULT 0 AFTER st_gxraychiryoall, "

                SqlStr += " ADD st_gjaeryochung DOUBLE DEFAULT 0 AFTER st_gjaeryo,"
                SqlStr += " ADD st_gjaeryoall DOUBLE DEFAULT 0 AFTER  st_gjaeryochung,"

                SqlStr += " ADD st_gihakchung DOUBLE DEFAULT 0 AFTER st_gihak,"
                SqlStr += " ADD st_gihakall DOUBLE DEFAULT 0 AFTER st_gihakchung,"

                SqlStr += " ADD st_gjongchung DOUBLE DEFAULT 0 AFTER st_gjong,"
                SqlStr += " ADD st_gjongall DOUBLE DEFAULT 0 AFTER st_gjongchung,"

                SqlStr += " ADD st_gbloodchung DOUBLE DEFAULT 0 AFTER st_gblood,"
                SqlStr += " ADD st_gbloodall DOUBLE DEFAULT 0 AFTER st_gbloodchung,"

                SqlStr += " ADD st_gctchung DOUBLE DEFAULT 0 AFTER st_gct,"
                SqlStr += " ADD st_gctall DOUBLE DEFAULT 0 AFTER st_gctchung,"

                SqlStr += " ADD st_gmrichung DOUBLE DEFAULT 0 AFTER st_gmri,"
                SqlStr += " ADD st_gmriall DOUBLE DEFAULT 0 AFTER st_gmrichung,"
                ' st_gpet starts a new four-column group anchored on st_bmri. The group is then
                ' extended by the three clauses after it, each AFTER the one before.
                SqlStr += " ADD st_gpet DOUBLE DEFAULT 0 AFTER st_bmri,"
                SqlStr += " ADD st_gpetchung DOUBLE DEFAULT 0 AFTER st_gpet,"
                SqlStr += " ADD st_gpetall DOUBLE DEFAULT 0 AFTER st_gpetchung,"
                SqlStr += " ADD st_bpet DOUBLE DEFAULT 0 AFTER st_gpetall,"

                SqlStr += " ADD st_gsonochung DOUBLE DEFAULT 0 AFTER st_gsono,"
                SqlStr += " ADD st_gsonoall DOUBLE DEFAULT 0 AFTER st_gsonochung,"

                SqlStr += " ADD st_gbochung DOUBLE DEFAULT 0 AFTER st_gbo,"
                SqlStr += " ADD st_gboall DOUBLE DEFAULT 0 AFTER st_gbochung,"

                ' This is the only non-numeric column the upgrades add. It is VARCHAR(2) with the
                ' string default '0', and the np group that follows is anchored on it.
                SqlStr += " ADD st_bonindex VARCHAR(2) DEFAULT '0' AFTER st_bsun, "
                SqlStr += " ADD st_gnp DOUBLE DEFAULT 0 AFTER st_bonindex,"
                SqlStr += " ADD st_gnpchung DOUBLE DEFAULT 0 AFTER st_gnp,"
                SqlStr += " ADD st_gnpall DOUBLE DEFAULT 0 AFTER st_gnpchung,"
                SqlStr += " ADD st_bnp DOUBLE DEFAULT 0 AFTER st_gnpall,"

                SqlStr += " ADD st_gdrg DOUBLE DEFAULT 0 AFTER st_bnp,"
                SqlStr += " ADD st_gdrgchung DOUBLE DEFAULT 0 AFTER st_gdrg,"
                SqlStr += " ADD st_gdrgall DOUBLE DEFAULT 0 AFTER st_gdrgchung,"
                SqlStr += " ADD st_bdrg DOUBLE DEFAULT 0 AFTER st_gdrgall,"

                SqlStr += " ADD st_gldrgchung DOUBLE DEFAULT 0 AFTER st_gldrg,"
                SqlStr += " ADD st_gldrgall DOUBLE DEFAULT 0 AFTER st_gldrgchung,"
                SqlStr += " ADD st_gkitachung DOUBLE DEFAULT 0 AFTER st_gkita,"
                SqlStr += " ADD st_gkitaall DOUBLE DEFAULT 0 AFTER st_gkitachung,"
                ' Unlike its neighbours, st_gasankumak gets only a chung column and no all column.
                ' The CREATE branch matches this.
                SqlStr += " ADD st_gasankumakchung DOUBLE DEFAULT 0 AFTER st_gasankumak,"

                SqlStr += " ADD st_gchongchung DOUBLE DEFAULT 0 AFTER st_gchong,"
                SqlStr += " ADD st_gchongall DOUBLE DEFAULT 0 AFTER st_gchongchung,"

                ' st_sanghan goes after st_daebul. The CREATE branch lists st_sanghan directly
                ' after st_daebul too, so its position matches.
                SqlStr += " ADD st_sanghan DOUBLE DEFAULT 0 AFTER st_daebul, "
                SqlStr += " ADD st_ghansisulchung DOUBLE DEFAULT 0 AFTER st_ghansisul,"
                SqlStr += " ADD st_ghansisulall DOUBLE DEFAULT 0 AFTER st_ghansisulchung,"
                SqlStr += " ADD st_ghanmulrichung DOUBLE DEFAULT 0 AFTER st_ghanmulri,"
                SqlStr += " ADD st_ghanmulriall DOUBLE DEFAULT 0 AFTER st_ghanmulrichung,"

                ' This hanchupyak group anchors on st_bhanmulri, which the hansisul/hanmulri block
                ' above adds. The block six clause for st_s_hanchupyak in turn anchors on
                ' st_bhanchupyak, which is created here.
                SqlStr += " ADD st_ghanchupyak DOUBLE DEFAULT 0 AFTER st_bhanmulri, "
                SqlStr += " ADD st_ghanchupyakchung DOUBLE DEFAULT 0 AFTER st_ghanchupyak, "
                SqlStr += " ADD st_ghanchupyakall DOUBLE DEFAULT 0 AFTER st_ghanchupyakchung, "
                SqlStr += " ADD st_bhanchupyak DOUBLE DEFAULT 0 AFTER st_ghanchupyakall, "

                ' The kumak columns form one chain, each AFTER the previous one and starting after
                ' st_bhanchupyak. Reordering or dropping a line would break the anchor of the
                ' clause that follows it.
                SqlStr += " ADD st_chongkumak DOUBLE DEFAULT 0 AFTER st_bhanchupyak,"
                SqlStr += " ADD st_boninkumak DOUBLE DEFAULT 0 AFTER st_chongkumak,"
                SqlStr += " ADD st_chungkumak DOUBLE DEFAULT 0 AFTER st_boninkumak,"
                SqlStr += " ADD st_jangkumak DOUBLE DEFAULT 0 AFTER st_chungkumak,"
                SqlStr += " ADD st_jiwonkumak DOUBLE DEFAULT 0 AFTER st_jangkumak,"
                SqlStr += " ADD st_allkumak DOUBLE DEFAULT 0 AFTER st_jiwonkumak,"
                SqlStr += " ADD st_bigupkumak DOUBLE DEFAULT 0 AFTER st_allkumak,"
                SqlStr += " ADD st_allchongkumak DOUBLE DEFAULT 0 AFTER st_bigupkumak,"
                SqlStr += " ADD st_achongkumak DOUBLE DEFAULT 0 AFTER st_allchongkumak,"
                SqlStr += " ADD st_bchongkumak DOUBLE DEFAULT 0 AFTER st_achongkumak,"
                SqlStr += " ADD st_bchungkumak DOUBLE DEFAULT 0 AFTER st_bchongkumak,"
                SqlStr += " ADD st_pregkumak DOUBLE DEFAULT 0 AFTER st_bchungkumak,"
                ' The last clause carries no trailing comma, which keeps the ALTER TABLE list
                ' valid. Any clause appended after it must add the comma here.
                SqlStr += " ADD st_pregbigup DOUBLE DEFAULT 0 AFTER st_pregkumak"

                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

            ' The marker is written with capital C. The CREATE branch and the st_s_ldrgchong
            ' anchor below use the same name in the same or lower case.
            If FieldExist(MyTable, "st_gldrgChong") = False Then
                SqlStr = " ALTER TABLE " + DbName + "." + tbName + " "
                ' This block has no AFTER clauses, so its four columns are appended at the end of
                ' the existing table.
                SqlStr += " ADD st_gldrgChong DOUBLE  DEFAULT 0, "
                SqlStr += " ADD st_gldrgChongchung  DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_gldrgChongall  DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_bldrgChong  DOUBLE DEFAULT 0 "
                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

            ' Must run after every block above. Its AFTER anchors include columns added there:
            ' st_btoyak1, st_bjusa1, st_bpet, st_bnp, st_bdrg and st_bhanchupyak from block four,
            ' and st_bldrgchong from the block just above.
            If FieldExist(MyTable, "st_s_jin") = False Then
                ' Unlike the statements above, the table name here has no DbName prefix. It
                ' resolves in whatever database the statement runs against when DB_EXECUTE
                ' executes it with DbName.
                SqlStr = " ALTER TABLE " + tbName + " "
                ' Each st_s_ column is placed directly after its b counterpart. For example,
                ' st_s_jin follows st_bjin, completing the run st_gjin, st_gjinchung, st_gjinall,
                ' st_bjin, st_s_jin that the CREATE branch uses.
                SqlStr += " ADD st_s_jin DOUBLE DEFAULT 0 AFTER st_bjin, "
                SqlStr += " ADD st_s_ib DOUBLE DEFAULT 0 AFTER st_bib, "
                SqlStr += " ADD st_s_diet DOUBLE DEFAULT 0 AFTER st_bdiet, "

                SqlStr += " ADD st_s_toyak1 DOUBLE DEFAULT 0 AFTER st_btoyak1, "
                SqlStr += " ADD st_s_toyak2 DOUBLE DEFAULT 0 AFTER st_btoyak2, "
                SqlStr += " ADD st_s_jusa1 DOUBLE DEFAULT 0 AFTER st_bjusa1, "
                SqlStr += " ADD st_s_jusa2 DOUBLE DEFAULT 0 AFTER st_bjusa2, "

                SqlStr += " ADD st_s_machi DOUBLE DEFAULT 0 AFTER st_bmachi, "
                SqlStr += " ADD st_s_susul DOUBLE DEFAULT 0 AFTER st_bsusul, "
                SqlStr += " ADD st_s_lab DOUBLE DEFAULT 0 AFTER st_blab, "
                SqlStr += " ADD st_s_xray DOUBLE DEFAULT 0 AFTER st_bxray, "
                SqlStr += " ADD st_s_xraychiryo DOUBLE DEFAULT 0 AFTER st_bxraychiryo, "
                SqlStr += " ADD st_s_jaeryo DOUBLE DEFAULT 0 AFTER st_bjaeryo, "

                SqlStr += " ADD st_s_ihak DOUBLE DEFAULT 0 AFTER st_bihak, "
                SqlStr += " ADD st_s_jong DOUBLE DEFAULT 0 AFTER st_bjong, "
                SqlStr += " ADD st_s_blood DOUBLE DEFAULT 0 AFTER st_bblood, "
                SqlStr += " ADD st_s_ct DOUBLE DEFAULT 0 AFTER st_bct, "
                SqlStr += " ADD st_s_mri DOUBLE DEFAULT 0 AFTER st_bmri, "
                SqlStr += " ADD st_s_pet DOUBLE DEFAULT 0 AFTER st_bpet, "
                SqlStr += " ADD st_s_sono DOUBLE DEFAULT 0 AFTER st_bsono, "
                SqlStr += " ADD st_s_bo DOUBLE DEFAULT 0 AFTER st_bbo, "
                SqlStr += " ADD st_s_kita DOUBLE DEFAULT 0 AFTER st_bkita, "

                SqlStr += " ADD st_s_hansisul DOUBLE DEFAULT 0 AFTER st_bhansisul, "
                SqlStr += " ADD st_s_hanmulri DOUBLE DEFAULT 0 AFTER st_bhanmulri, "
                SqlStr += " ADD st_s_hanchupyak DOUBLE DEFAULT 0 AFTER st_bhanchupyak, "
                SqlStr += " ADD st_s_ldrg DOUBLE DEFAULT 0 AFTER st_bldrg, "
                SqlStr += " ADD st_s_np DOUBLE DEFAULT 0 AFTER st_bnp, "
                SqlStr += " ADD st_s_drg DOUBLE DEFAULT 0 AFTER st_bdrg, "
                ' This anchor is written in lower case while the block above added st_bldrgChong.
                ' MySQL column names are not case-sensitive, so the AFTER still finds it.
                SqlStr += " ADD st_s_ldrgchong DOUBLE DEFAULT 0 AFTER st_bldrgchong, "
                SqlStr += " ADD st_s_chong DOUBLE DEFAULT 0 AFTER st_bchong, "
                ' The below and wdrg groups have no AFTER clause. They land at the end of the
                ' table in the order listed, matching their trailing position in the CREATE
                ' branch.
                SqlStr += " ADD st_gbelow DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_gbelowchung DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_gbelowall DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_bbelow DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_s_below DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_gwdrg DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_gwdrgchung DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_gwdrgall DOUBLE DEFAULT 0, "
                SqlStr += " ADD st_bwdrg DOUBLE DEFAULT 0, "
                ' This is the final clause, so it has no comma. Adding columns to this block means
                ' putting a comma back on this line.
                SqlStr += " ADD st_s_wdrg DOUBLE DEFAULT 0 "

                DB_EXECUTE(myCon, SqlStr, DbName)
            End If

        Else

            ' Reached when the schema lookup returned no rows. The table name is unqualified here
            ' as well, so the target database is the one the statement runs in.
            SqlStr = " CREATE TABLE " + tbName + " ( "
            ' st_snauto is the primary key and has no AUTO_INCREMENT. Each insert must therefore
            ' supply a unique value itself.
            SqlStr += " st_snauto BIGINT NOT NULL, "
            SqlStr += " st_ymd VARCHAR(8) NOT NULL, "
            SqlStr += " st_sunapgu VARCHAR(1) NOT NULL, "
            ' Columns mostly come in runs of five per category: g, gchung, gall, b and s_. This
            ' gives a fresh table the same grouping that the upgrade blocks build with their AFTER
            ' chains.
            SqlStr += " st_gjin DOUBLE DEFAULT 0, "
            SqlStr += " st_gjinchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gjinall DOUBLE DEFAULT 0, "
            SqlStr += " st_bjin DOUBLE DEFAULT 0, "
            SqlStr += " st_s_jin DOUBLE DEFAULT 0, "
            SqlStr += " st_gib DOUBLE DEFAULT 0, "
            SqlStr += " st_gibchung DOUBLE DEFAULT 0, "
            SqlStr += " st_giball DOUBLE DEFAULT 0, "
            SqlStr += " st_bib DOUBLE DEFAULT 0, "
            SqlStr += " st_s_ib DOUBLE DEFAULT 0, "
            SqlStr += " st_gdiet DOUBLE DEFAULT 0, "
            SqlStr += " st_gdietchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gdietall DOUBLE DEFAULT 0, "
            SqlStr += " st_bdiet DOUBLE DEFAULT 0, "
            SqlStr += " st_s_diet DOUBLE DEFAULT 0, "
            SqlStr += " st_gtoyak1 DOUBLE DEFAULT 0, "
            SqlStr += " st_gtoyak1chung DOUBLE DEFAULT 0, "
            SqlStr += " st_gtoyak1all DOUBLE DEFAULT 0, "
            SqlStr += " st_btoyak1 DOUBLE DEFAULT 0, "
            SqlStr += " st_s_toyak1 DOUBLE DEFAULT 0, "
            ' The toyak and jusa groups use the post-rename names with suffixes 1 and 2. A newly
            ' created table never has the old st_gtoyak or st_gjusa names, and the rename block's
            ' marker check then skips it on later runs.
            SqlStr += " st_gtoyak2 DOUBLE DEFAULT 0, "
            SqlStr += " st_gtoyak2chung DOUBLE DEFAULT 0, "
            SqlStr += " st_gtoyak2all DOUBLE DEFAULT 0, "
            SqlStr += " st_btoyak2 DOUBLE DEFAULT 0, "
            SqlStr += " st_s_toyak2 DOUBLE DEFAULT 0, "
            SqlStr += " st_gjusa1 DOUBLE DEFAULT 0, "
            SqlStr += " st_gjusa1chung DOUBLE DEFAULT 0, "
            SqlStr += " st_gjusa1all DOUBLE DEFAULT 0, "
            SqlStr += " st_bjusa1 DOUBLE DEFAULT 0, "
            SqlStr += " st_s_jusa1 DOUBLE DEFAULT 0, "
            SqlStr += " st_gjusa2 DOUBLE DEFAULT 0, "
            SqlStr += " st_gjusa2chung DOUBLE DEFAULT 0, "
            SqlStr += " st_gjusa2all DOUBLE DEFAULT 0, "
            SqlStr += " st_bjusa2 DOUBLE DEFAULT 0, "
            SqlStr += " st_s_jusa2 DOUBLE DEFAULT 0, "
            SqlStr += " st_gmachi DOUBLE DEFAULT 0, "
            SqlStr += " st_gmachichung DOUBLE DEFAULT 0, "
            SqlStr += " st_gmachiall DOUBLE DEFAULT 0, "
            SqlStr += " st_bmachi DOUBLE DEFAULT 0, "
            SqlStr += " st_s_machi DOUBLE DEFAULT 0, "
            SqlStr += " st_gsusul DOUBLE DEFAULT 0, "
            SqlStr += " st_gsusulchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gsusulall DOUBLE DEFAULT 0, "
            SqlStr += " st_bsusul DOUBLE DEFAULT 0, "
            SqlStr += " st_s_susul DOUBLE DEFAULT 0, "
            SqlStr += " st_glab DOUBLE DEFAULT 0, "
            SqlStr += " st_glabchung DOUBLE DEFAULT 0, "
            SqlStr += " st_glaball DOUBLE DEFAULT 0, "
            SqlStr += " st_blab DOUBLE DEFAULT 0, "
            SqlStr += " st_s_lab DOUBLE DEFAULT 0, "
            SqlStr += " st_gxray DOUBLE DEFAULT 0, "
            SqlStr += " st_gxraychung DOUBLE DEFAULT 0, "
            SqlStr += " st_gxrayall DOUBLE DEFAULT 0, "
            SqlStr += " st_bxray DOUBLE DEFAULT 0, "
            SqlStr += " st_s_xray DOUBLE DEFAULT 0, "
            SqlStr += " st_gxraychiryo DOUBLE DEFAULT 0, "
            SqlStr += " st_gxraychiryochung DOUBLE DEFAULT 0, "
            SqlStr += " st_gxraychiryoall DOUBLE DEFAULT 0, "
            SqlStr += " st_bxraychiryo DOUBLE DEFAULT 0, "
            SqlStr += " st_s_xraychiryo DOUBLE DEFAULT 0, "
            SqlStr += " st_gjaeryo DOUBLE DEFAULT 0, "
            SqlStr += " st_gjaeryochung DOUBLE DEFAULT 0, "
            SqlStr += " st_gjaeryoall DOUBLE DEFAULT 0, "
            SqlStr += " st_bjaeryo DOUBLE DEFAULT 0, "
            SqlStr += " st_s_jaeryo DOUBLE DEFAULT 0, "
            ' These paired g/b columns, like st_g1 to st_b5 further down, have no chung, all or s_
            ' companions. None of the upgrade blocks above add any for them.
            SqlStr += " st_g100 DOUBLE DEFAULT 0, "
            SqlStr += " st_b100 DOUBLE DEFAULT 0, "
            SqlStr += " st_gihak DOUBLE DEFAULT 0, "
            SqlStr += " st_gihakchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gihakall DOUBLE DEFAULT 0, "
            SqlStr += " st_bihak DOUBLE DEFAULT 0, "
            SqlStr += " st_s_ihak DOUBLE DEFAULT 0, "
            SqlStr += " st_gjong DOUBLE DEFAULT 0, "
            SqlStr += " st_gjongchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gjongall DOUBLE DEFAULT 0, "
            SqlStr += " st_bjong DOUBLE DEFAULT 0, "
            SqlStr += " st_s_jong DOUBLE DEFAULT 0, "
            SqlStr += " st_gct DOUBLE DEFAULT 0, "
            SqlStr += " st_gctchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gctall DOUBLE DEFAULT 0, "
            SqlStr += " st_bct DOUBLE DEFAULT 0, "
            SqlStr += " st_s_ct DOUBLE DEFAULT 0, "
            SqlStr += " st_gmri DOUBLE DEFAULT 0, "
            SqlStr += " st_gmrichung DOUBLE DEFAULT 0, "
            SqlStr += " st_gmriall DOUBLE DEFAULT 0, "
            SqlStr += " st_bmri DOUBLE DEFAULT 0, "
            SqlStr += " st_s_mri DOUBLE DEFAULT 0, "
            SqlStr += " st_gpet DOUBLE DEFAULT 0, "
            SqlStr += " st_gpetchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gpetall DOUBLE DEFAULT 0, "
            SqlStr += " st_bpet DOUBLE DEFAULT 0, "
            SqlStr += " st_s_pet DOUBLE DEFAULT 0, "
            SqlStr += " st_gsono DOUBLE DEFAULT 0, "
            SqlStr += " st_gsonochung DOUBLE DEFAULT 0, "
            SqlStr += " st_gsonoall DOUBLE DEFAULT 0, "
            SqlStr += " st_bsono DOUBLE DEFAULT 0, "
            SqlStr += " st_s_sono DOUBLE DEFAULT 0, "
            SqlStr += " st_gbo DOUBLE DEFAULT 0, "
            SqlStr += " st_gbochung DOUBLE DEFAULT 0, "
            SqlStr += " st_gboall DOUBLE DEFAULT 0, "
            SqlStr += " st_bbo DOUBLE DEFAULT 0, "
            SqlStr += " st_s_bo DOUBLE DEFAULT 0, "
            SqlStr += " st_gblood DOUBLE DEFAULT 0, "
            SqlStr += " st_gbloodchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gbloodall DOUBLE DEFAULT 0, "
            SqlStr += " st_bblood DOUBLE DEFAULT 0, "
            SqlStr += " st_s_blood DOUBLE DEFAULT 0, "
            SqlStr += " st_gsun DOUBLE DEFAULT 0, "
            SqlStr += " st_bsun DOUBLE DEFAULT 0, "
            ' Defined with the same VARCHAR(2) and string default '0' as the ALTER in block four.
            ' Upgraded and fresh tables therefore agree on its type.
            SqlStr += " st_bonindex VARCHAR(2) DEFAULT '0', "
            SqlStr += " st_gnp DOUBLE DEFAULT 0, "
            SqlStr += " st_gnpchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gnpall DOUBLE DEFAULT 0, "
            SqlStr += " st_bnp DOUBLE DEFAULT 0, "
            SqlStr += " st_s_np DOUBLE DEFAULT 0, "
            SqlStr += " st_gdrg DOUBLE DEFAULT 0, "
            SqlStr += " st_gdrgchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gdrgall DOUBLE DEFAULT 0, "
            SqlStr += " st_bdrg DOUBLE DEFAULT 0, "
            SqlStr += " st_s_drg DOUBLE DEFAULT 0, "
            SqlStr += " st_gldrg DOUBLE DEFAULT 0, "
            SqlStr += " st_gldrgchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gldrgall DOUBLE DEFAULT 0, "
            SqlStr += " st_bldrg DOUBLE DEFAULT 0, "
            SqlStr += " st_s_ldrg DOUBLE DEFAULT 0, "
            SqlStr += " st_gkita DOUBLE DEFAULT 0, "
            SqlStr += " st_gkitachung DOUBLE DEFAULT 0, "
            SqlStr += " st_gkitaall DOUBLE DEFAULT 0, "
            SqlStr += " st_bkita DOUBLE DEFAULT 0, "
            SqlStr += " st_s_kita DOUBLE DEFAULT 0, "
            SqlStr += " st_g1 DOUBLE DEFAULT 0, "
            SqlStr += " st_b1 DOUBLE DEFAULT 0, "
            SqlStr += " st_g2 DOUBLE DEFAULT 0, "
            SqlStr += " st_b2 DOUBLE DEFAULT 0, "
            SqlStr += " st_g3 DOUBLE DEFAULT 0, "
            SqlStr += " st_b3 DOUBLE DEFAULT 0, "
            SqlStr += " st_g4 DOUBLE DEFAULT 0, "
            SqlStr += " st_b4 DOUBLE DEFAULT 0, "
            SqlStr += " st_g5 DOUBLE DEFAULT 0, "
            SqlStr += " st_b5 DOUBLE DEFAULT 0, "
            ' Apart from st_ymd, st_sunapgu and st_bonindex, these are the only non-DOUBLE
            ' columns. st_incode and st_etc4 and st_etc5 default to an empty string, and st_ilsu
            ' is an integer.
            SqlStr += " st_incode VARCHAR(60) DEFAULT '', "
            SqlStr += " st_inkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_gasanyul DOUBLE DEFAULT 0, "
            SqlStr += " st_gasankumak DOUBLE DEFAULT 0, "
            SqlStr += " st_gasankumakchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gchong DOUBLE DEFAULT 0, "
            SqlStr += " st_gchongchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gchongall DOUBLE DEFAULT 0, "
            SqlStr += " st_bchong DOUBLE DEFAULT 0, "
            SqlStr += " st_s_chong DOUBLE DEFAULT 0, "
            SqlStr += " st_gbon DOUBLE DEFAULT 0, "
            SqlStr += " st_bbon DOUBLE DEFAULT 0, "
            SqlStr += " st_gchung DOUBLE DEFAULT 0, "
            SqlStr += " st_bchung DOUBLE DEFAULT 0, "
            SqlStr += " st_ilsu INT(4) DEFAULT 0, "
            SqlStr += " st_daebul DOUBLE DEFAULT 0, "
            SqlStr += " st_sanghan DOUBLE DEFAULT 0, "
            SqlStr += " st_etc1 DOUBLE DEFAULT 0, "
            SqlStr += " st_etc2 DOUBLE DEFAULT 0, "
            SqlStr += " st_etc3 DOUBLE DEFAULT 0, "
            SqlStr += " st_etc4 VARCHAR(255) DEFAULT '', "
            SqlStr += " st_etc5 VARCHAR(255) DEFAULT '', "
            ' From here the list reproduces, in block order, the columns that the upgrade blocks
            ' add without AFTER or as new groups. A fresh table then passes every FieldExist
            ' marker check on the next call, so no ALTER runs.
            SqlStr += " st_drugmargin DOUBLE DEFAULT 0, "
            SqlStr += " st_schong DOUBLE DEFAULT 0, "
            SqlStr += " st_ghansisul DOUBLE DEFAULT 0, "
            SqlStr += " st_ghansisulchung DOUBLE DEFAULT 0, "
            SqlStr += " st_ghansisulall DOUBLE DEFAULT 0, "
            SqlStr += " st_ghanmulri DOUBLE DEFAULT 0, "
            SqlStr += " st_ghanmulrichung DOUBLE DEFAULT 0, "
            SqlStr += " st_ghanmulriall DOUBLE DEFAULT 0, "
            SqlStr += " st_bhansisul DOUBLE DEFAULT 0, "
            SqlStr += " st_s_hansisul DOUBLE DEFAULT 0, "
            SqlStr += " st_bhanmulri DOUBLE DEFAULT 0, "
            SqlStr += " st_s_hanmulri DOUBLE DEFAULT 0, "

            SqlStr += " st_ghanchupyak DOUBLE DEFAULT 0, "
            SqlStr += " st_ghanchupyakchung DOUBLE DEFAULT 0, "
            SqlStr += " st_ghanchupyakall DOUBLE DEFAULT 0, "
            SqlStr += " st_bhanchupyak DOUBLE DEFAULT 0, "
            SqlStr += " st_s_hanchupyak DOUBLE DEFAULT 0, "


            SqlStr += " st_chongkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_boninkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_chungkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_jangkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_jiwonkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_allkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_bigupkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_allchongkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_achongkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_bchongkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_bchungkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_pregkumak DOUBLE DEFAULT 0, "
            SqlStr += " st_pregbigup DOUBLE DEFAULT 0, "

            ' The capital-C spelling matches the marker that block five tests. The lower-case
            ' st_s_ldrgchong beside it matches the block six clause.
            SqlStr += " st_gldrgChong DOUBLE  DEFAULT 0, "
            SqlStr += " st_gldrgChongchung  DOUBLE DEFAULT 0, "
            SqlStr += " st_gldrgChongall  DOUBLE DEFAULT 0, "
            SqlStr += " st_bldrgChong  DOUBLE DEFAULT 0, "
            SqlStr += " st_s_ldrgchong DOUBLE DEFAULT 0, "

            SqlStr += " st_gbelow DOUBLE DEFAULT 0, "
            SqlStr += " st_gbelowchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gbelowall DOUBLE DEFAULT 0, "
            SqlStr += " st_bbelow DOUBLE DEFAULT 0, "
            SqlStr += " st_s_below DOUBLE DEFAULT 0, "
            SqlStr += " st_gwdrg DOUBLE DEFAULT 0, "
            SqlStr += " st_gwdrgchung DOUBLE DEFAULT 0, "
            SqlStr += " st_gwdrgall DOUBLE DEFAULT 0, "
            SqlStr += " st_bwdrg DOUBLE DEFAULT 0, "
            SqlStr += " st_s_wdrg DOUBLE DEFAULT 0, "


            ' The column list and the parenthesis close here, and nothing follows unless the
            ' engine options below are appended. The two trailing spaces keep those options
            ' separated from the closing parenthesis.
            SqlStr += " PRIMARY KEY ( st_snauto ))  "

            ' When the shared record's DBEtc setting is "4", table options are added to the
            ' statement. For any other value the server's default engine and row format apply.
            If WSREC.DBEtc = "4" Then
                ' Selects MariaDB's Aria storage engine with page row format and Transactional=0.
                ' These options go after the closing parenthesis of the column list.
                SqlStr += " ENGINE=Aria, Row_Format=Page, Transactional=0 "
            End If
            ' This is a single statement, so the table either gets the full column set at once or
            ' is not created. On the next call an empty schema result sends execution back to this
            ' branch.
            DB_EXECUTE(myCon, SqlStr, DbName)

        End If

    End Sub

End Class
