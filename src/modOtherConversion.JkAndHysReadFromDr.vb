' Builds a JkRecord or a hysRecord from one DataRow by copying each jk_ or ys_ column into the
' matching field. Each function creates a new record, calls Initialize on it, then overwrites
' fields one column at a time. Any field not read here keeps whatever Initialize gives it. Text
' columns go through the same Trim(value & "") idiom, which turns DBNull into an empty string
' before trimming. The two functions share no state and can be called in any order, once per row.
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord

Partial Module modOtherConversion
    ''' <summary>
    ''' Expects a row that holds every jk_ column read below; a missing column name makes the
    ''' DataRow indexer throw ArgumentException, so any query feeding this must select all of them.
    ''' </summary>
    Public Function jkReadFromDr(dR As DataRow) As JkRecord
        Dim tempJk As JkRecord = New JkRecord

        ' Called before any assignment so that the new record starts from its initialized state
        ' rather than from bare field defaults.
        tempJk.Initialize()

        ' Appending "" makes a DBNull column yield "" instead of failing, and Trim then strips the
        ' padding, so a stored "  A01  " becomes "A01".
        tempJk.Code = Trim(dR("jk_code") & "")
        tempJk.Ymd = Trim(dR("jk_ymd") & "")
        tempJk.yCode = Trim(dR("jk_ycode") & "")
        ' The two name fields and the three gasan fields also pass through GetStr with 0, which
        ' receives the text only after it has been trimmed.
        tempJk.KorMyung = GetStr(Trim(dR("jk_kormyung") & ""), 0)
        tempJk.EngMyung = GetStr(Trim(dR("jk_engmyung") & ""), 0)
        tempJk.Tejang = Trim(dR("jk_tejang") & "")
        tempJk.boGu = Trim(dR("jk_bogu") & "")
        tempJk.BoGasan = GetStr(Trim(dR("jk_bogasan") & ""), 0)
        tempJk.jbGu = Trim(dR("jk_jbgu") & "")
        tempJk.JbGasan = GetStr(Trim(dR("jk_jbgasan") & ""), 0)
        tempJk.sjGu = Trim(dR("jk_sjgu") & "")
        tempJk.SjGasan = GetStr(Trim(dR("jk_sjgasan") & ""), 0)
        tempJk.GhCheck = Trim(dR("jk_ghcheck") & "")
        tempJk.Smcheck = Trim(dR("jk_smcheck") & "")
        tempJk.NaiCheck = Trim(dR("jk_naicheck") & "")
        tempJk.Xraycheck = Trim(dR("jk_xraycheck") & "")
        tempJk.MaCheck = Trim(dR("jk_macheck") & "")
        tempJk.yCodeCheck = Trim(dR("jk_ycodecheck") & "")
        ' The danga columns use the same text idiom, so a null price arrives as "" and not as 0.
        tempJk.BoDanga = Trim(dR("jk_bodanga") & "")
        tempJk.BoKDanga = Trim(dR("jk_bokdanga") & "")
        tempJk.Bosdanga = Trim(dR("jk_bosdanga") & "")
        tempJk.jbDanga = Trim(dR("jk_jbdanga") & "")
        tempJk.Jbkdanga = Trim(dR("jk_jbkdanga") & "")
        tempJk.Jbsdanga = Trim(dR("jk_jbsdanga") & "")
        tempJk.ilDanga = Trim(dR("jk_ildanga") & "")
        tempJk.NoinCheck = Trim(dR("jk_noincheck") & "")
        tempJk.Extend = Trim(dR("jk_extend") & "")
        tempJk.Daeche = Trim(dR("jk_daeche") & "")
        tempJk.UserName = Trim(dR("jk_username") & "")
        tempJk.AddPct = Trim(dR("jk_addpct") & "")
        tempJk.MinusPct = Trim(dR("jk_minuspct") & "")
        tempJk.Dur = Trim(dR("jk_dur") & "")
        tempJk.Age = Trim(dR("jk_age") & "")
        tempJk.AgeDanwi = Trim(dR("jk_agedanwi") & "")
        tempJk.Etc1 = Trim(dR("jk_etc1") & "")
        tempJk.Etc2 = Trim(dR("jk_etc2") & "")
        tempJk.Etc3 = Trim(dR("jk_etc3") & "")
        tempJk.Multiple = Trim(dR("jk_multiple") & "")
        tempJk.Etc4 = Trim(dR("jk_etc4") & "")
        tempJk.Etc5 = Trim(dR("jk_etc5") & "")
        tempJk.Etc6 = Trim(dR("jk_etc6") & "")
        tempJk.Etc7 = Trim(dR("jk_etc7") & "")
        tempJk.Etc8 = Trim(dR("jk_etc8") & "")
        tempJk.Etc9 = Trim(dR("jk_etc9") & "")
        tempJk.Etc10 = Trim(dR("jk_etc10") & "")
        Return tempJk
    End Function

    ''' <summary>
    ''' Mirrors jkReadFromDr for ys_ columns, with the same requirement that every column read below
    ''' exists in the row.
    ''' </summary>
    Public Function hysReadFromDr(dR As DataRow) As hysRecord
        Dim tempHys As hysRecord

        tempHys = New hysRecord
        tempHys.Initialize()

        tempHys.Code = Trim(dR("ys_code") & "")
        tempHys.hmCode = Trim(dR("ys_hmcode") & "")
        tempHys.Yakgu = Trim(dR("ys_yakgu") & "")
        tempHys.sutakGu = Trim(dR("ys_sutakgu") & "")
        tempHys.Yoyangno = Trim(dR("ys_yoyangno") & "")
        tempHys.Bunryu = Trim(dR("ys_bunryu") & "")
        tempHys.Danwi = Trim(dR("ys_danwi") & "")
        tempHys.DCode = Trim(dR("ys_dcode") & "")
        tempHys.Haesu = Trim(dR("ys_haesu") & "")
        tempHys.Ilto = Trim(dR("ys_ilto") & "")
        tempHys.Day = Trim(dR("ys_day") & "")
        tempHys.buCode = Trim(dR("ys_bucode") & "")
        tempHys.skCode = Trim(dR("ys_skcode") & "")
        tempHys.Jungji = Trim(dR("ys_jungji") & "")
        tempHys.Yewe = Trim(dR("ys_yewe") & "")
        tempHys.gmCode = Trim(dR("ys_gmcode") & "")
        tempHys.Amp = Trim(dR("ys_amp") & "")
        tempHys.DayCheck = Trim(dR("ys_daycheck") & "")
        tempHys.HaesuCheck = Trim(dR("ys_haesucheck") & "")
        tempHys.Yongbup = Trim(dR("ys_yongbup") & "")
        tempHys.Jobang = Trim(dR("ys_jobang") & "")
        tempHys.Chamgo = Trim(dR("ys_chamgo") & "")
        tempHys.Sungbun = Trim(dR("ys_sungbun") & "")
        tempHys.Username = Trim(dR("ys_username") & "")
        tempHys.Minwg = Trim(dR("ys_minwg") & "")
        tempHys.Maxwg = Trim(dR("ys_maxwg") & "")
        tempHys.Addwg = Trim(dR("ys_addwg") & "")
        tempHys.MinIlto = Trim(dR("ys_minilto") & "")
        tempHys.AddIlto = Trim(dR("ys_addilto") & "")
        tempHys.WeChk = Trim(dR("ys_wechk") & "")
        tempHys.spCode = Trim(dR("ys_spcode") & "")
        tempHys.hChk = Trim(dR("ys_hchk") & "")
        tempHys.notLDRG = Trim(dR("ys_notldrg") & "")
        tempHys.Bigup = Trim(dR("ys_bigup") & "")
        tempHys.boHoon = Trim(dR("ys_bohoon") & "")
        tempHys.Jinchal = Trim(dR("ys_jinchal") & "")
        ' Unlike the text lines, CDbl has no DBNull guard, so ys_maxilto must hold a numeric
        ' value; a null here raises InvalidCastException and no record is returned.
        tempHys.MaxIlto = CDbl(dR("ys_maxilto"))
        tempHys.notJumsu = Trim(dR("ys_notjumsu") & "")
        ' The four childilto columns follow the same numeric rule as ys_maxilto, each converted to
        ' Double without a null fallback.
        tempHys.childIlto1 = CDbl(dR("ys_childilto1"))
        tempHys.childIlto2 = CDbl(dR("ys_childilto2"))
        tempHys.childIlto3 = CDbl(dR("ys_childilto3"))
        tempHys.childIlto4 = CDbl(dR("ys_childilto4"))
        tempHys.subChk = Trim(dR("ys_subchk") & "")
        tempHys.Basis = Trim(dR("ys_basis") & "")
        tempHys.Etc1 = Trim(dR("ys_etc1") & "")
        tempHys.Etc2 = Trim(dR("ys_etc2") & "")
        tempHys.Etc3 = Trim(dR("ys_etc3") & "")
        tempHys.Etc4 = Trim(dR("ys_etc4") & "")
        tempHys.Etc5 = Trim(dR("ys_etc5") & "")
        ' Each call returns a freshly created record, so changes made by the caller do not touch
        ' the DataRow.
        Return tempHys
    End Function

End Module
