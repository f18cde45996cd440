' Builds billing-detail, period and price rows for a patient visit and writes them to the
' database. ysSeek takes a jrRecord visit and fills a jyRecord with the jk price row for a code
' that is in effect on the visit date. tewonTalmeroInsert and GyobuConv copy the visit's
' identifying fields into a new jy or kb record and insert it. jkAddInsert clones the next jk row
' on or after a date under that date, with new prices. The queries use the shared myCon connection
' and WSREC settings, and the inserts go through helpers that take the target database and table
' from monthSelectRecord.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModComRecord.modComRecord
Imports pelnodexModCommon.modCommon

Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Copies the visit's key fields from jrR into kbR, sets Gigan to "3", takes Gyobu and Chongto
    ''' from the arguments, and inserts the row into msR.kbTable. It returns True once the insert
    ''' call has returned, and kbR keeps the values it was given.
    ''' </summary>
    Private Function GyobuConv(msR As frmOtherType7.monthSelectRecord, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, mkCon As OleDb.OleDbConnection, bChart As String, Gyobu As Integer, Chongto As Integer, ByRef kbR As pelnodexCalculateStructure.clsCalculateStructure.kbRecord) As Boolean
        '
        kbR.Initialize()
        '
        kbR.jrAuto = jrR.Auto
        kbR.Saup = jrR.Saup
        kbR.Weibgu = jrR.Weibgu
        kbR.Chart = jrR.Chart
        kbR.Yuhyung = jrR.Yuhyung
        kbR.Jinchal = jrR.Jinchal
        kbR.Dd = Trim(jrR.Dd)
        kbR.Ymd = Trim(jrR.Ymd)
        kbR.Gyobu = Gyobu
        kbR.Gigan = "3" '기간
        kbR.Chongto = Chongto
        Call kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)
        '
        Return True
    End Function

    ''' <summary>
    ''' Dup is passed ByRef and increased before use, so the caller's counter moves on with each
    ''' call. If Dup is 3 on entry, the row is stored with Dup 4 and rIlto 4, and the caller sees 4
    ''' afterwards.
    ''' </summary>
    Private Sub tewonTalmeroInsert(msR As frmOtherType7.monthSelectRecord, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef Dup As Integer)

        Dim jyR As New pelnodexCalculateStructure.clsCalculateStructure.jyRecord

        Dup += 1
        jyR.Initialize()
        jyR.Auto = 0.0#
        jyR.jrAuto = jrR.Auto
        jyR.Saup = jrR.Saup
        jyR.Weibgu = jrR.Weibgu
        jyR.Chart = jrR.Chart
        jyR.Yuhyung = jrR.Yuhyung
        jyR.Jinchal = jrR.Jinchal
        jyR.Dd = Trim(jrR.Dd)
        jyR.Ymd = Trim(jrR.Ymd)
        jyR.Dup = Dup
        jyR.ysCode = "00001000"
        jyR.Myung = "퇴원약조제료"
        jyR.Wecode = "*"
        jyR.hCode = "03"
        jyR.mCode = "22"
        jyR.Ilto = 1.0#
        jyR.Haesu = 1
        ' The amount comes from the visit's teChongto field, and OrderChongto below mirrors it.
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1.0#
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"
        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11
        jyR.rIlto = jyR.Dup
        Call jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        jyR = Nothing

    End Sub

    Private Function ysSeek(ysCode As String, Ymd As String, Yuhyung As String, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef jyR As pelnodexCalculateStructure.clsCalculateStructure.jyRecord) As Boolean

        Dim mySql As String
        Dim dt As DataTable

        mySql = " SELECT jk_kormyung, jk_bodanga, jk_jbdanga, jk_ildanga, ys_hmcode, ys_yakgu, "
        mySql += " ys_sutakgu, ys_yoyangno, jk_bogasan, jk_jbgasan, jk_sjgasan, ys_yewe, "
        mySql += " ys_dcode, ys_amp, jk_ycode, jk_tejang, jk_ghcheck, jk_smcheck, "
        mySql += " jk_naicheck, jk_xraycheck, jk_macheck, jk_ycodecheck, jk_noincheck, "
        mySql += " jk_ymd, ys_bucode, ys_wechk, jk_addpct, jk_minuspct, ys_sungbun, "
        mySql += " jk_dur, jk_age, jk_agedanwi, ys_ilto "
        ' The ys and jk rows are joined on the code, and the newest jk row dated on or before Ymd
        ' is kept. The comparison is on strings, so Ymd must sort the same way as jk_ymd.
        mySql += " FROM ys AS y, jk AS k "
        mySql += " WHERE ys_code = jk_code "
        mySql += " AND ys_code = '" & Replace(ysCode, "'", "''") & "'"
        mySql += " And jk_ymd <= '" & Replace(Ymd, "'", "''") & "' "
        mySql += " ORDER BY jk_ymd DESC"
        mySql += " LIMIT 1 "
        dt = My_SELECT(myCon, mySql, WSREC.DBDir)
        ' If no price row applies, the function returns False and leaves jyR as it was.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            ysSeek = False
            Exit Function
        End If

        jyR.Myung = dt.Rows(0).Item("jk_kormyung") & ""

        '보험가
        If Trim(dt.Rows(0).Item("jk_bodanga") & "") = "" And Not IsNumeric(Trim(dt.Rows(0).Item("jk_bodanga") & "")) Then
            jyR.Danga = 0.0#
        Else
            jyR.Danga = dt.Rows(0).Item("jk_bodanga")
        End If

        '비급여
        If Trim(jrR.Yuhyung) = "06" Then
            If Trim(dt.Rows(0).Item("jk_ildanga") & "") = "" And Not IsNumeric(Trim(dt.Rows(0).Item("jk_ildanga") & "")) Then
                jyR.Danga = 0.0#
            Else
                jyR.Danga = dt.Rows(0).Item("jk_ildanga")
            End If
        End If

        '조합 '2007.12
        If Trim(jrR.Yuhyung) = "07" Then
            If Trim(dt.Rows(0).Item("jk_jbdanga") & "") = "" And Not IsNumeric(Trim(dt.Rows(0).Item("jk_jbdanga") & "")) Then
                jyR.Danga = 0.0#
            Else
                jyR.Danga = dt.Rows(0).Item("jk_jbdanga")
            End If
        End If

        '식대 내원일수가 실제 내원 자료가 아니라서..absent를 식대로 간주하여 사용할때의 대책
        '2005.11.18
        If Trim(jyR.Gu) = "2" Then
            If Trim(dt.Rows(0).Item("jk_ildanga") & "") = "" And Not IsNumeric(Trim(dt.Rows(0).Item("jk_ildanga") & "")) Then
                jyR.Danga = 0.0#
            Else
                jyR.Danga = dt.Rows(0).Item("jk_ildanga")
            End If
        End If
        jyR.Jumsu = jyR.Danga
        '
        jyR.hCode = Microsoft.VisualBasic.Left(dt.Rows(0).Item("ys_hmcode") & "", 2)
        jyR.mCode = Microsoft.VisualBasic.Right(dt.Rows(0).Item("ys_hmcode") & "", 2)
        jyR.Yakgu = dt.Rows(0).Item("ys_yakgu") & ""
        ' Gasan follows the same pattern as the price: bo by default, jb for "07" and sj for "08".
        ' These two tests compare jrR.Yuhyung without trimming it.
        jyR.Gasan = dt.Rows(0).Item("jk_bogasan") & ""
        If jrR.Yuhyung = "07" Then
            jyR.Gasan = dt.Rows(0).Item("jk_jbgasan") & ""
        End If
        If jrR.Yuhyung = "08" Then
            jyR.Gasan = dt.Rows(0).Item("jk_sjgasan") & ""
        End If
        jyR.Sutakgu = Trim(dt.Rows(0).Item("ys_sutakgu") & "")
        jyR.Yoyangno = dt.Rows(0).Item("ys_yoyangno") & ""
        ' Sutakgu and Yoyangno are kept only when all three conditions hold. The last test
        ' compares strings, so "01" passes and "00" does not.
        If Trim(jyR.hCode) = "09" And Trim(jyR.Yakgu) = "1" And Trim(jyR.Sutakgu) > "00" Then
        Else
            jyR.Sutakgu = ""
            jyR.Yoyangno = ""
        End If
        jyR.Yewe = dt.Rows(0).Item("ys_yewe") & ""
        jyR.dCode = dt.Rows(0).Item("ys_dcode") & ""
        jyR.Amp = dt.Rows(0).Item("ys_amp") & ""
        If Trim(jyR.Amp) = "1" Then jyR.Amp = "Y"
        jyR.yCode = dt.Rows(0).Item("jk_ycode") & ""
        jyR.Tejang = dt.Rows(0).Item("jk_tejang") & ""
        If Trim(dt.Rows(0).Item("jk_tejang") & "") = "" Or Trim(dt.Rows(0).Item("jk_tejang") & "") = "0" Then
            jyR.Tejang = 0.0#
        End If
        ' The stored flag is inverted for gh, nai and noin, where a "Y" in the database becomes
        ' "N". The xray, ma, ycode and we flags are copied as they are.
        jyR.ghChk = IIf(Trim(dt.Rows(0).Item("jk_ghcheck") & "") = "Y", "N", "Y")
        jyR.smChk = IIf(Trim(dt.Rows(0).Item("jk_smcheck") & "") = "Y", "N", "Y")
        jyR.smChk = "N"
        jyR.naiChk = IIf(Trim(dt.Rows(0).Item("jk_naicheck") & "") = "Y", "N", "Y")
        jyR.xrayChk = IIf(Trim(dt.Rows(0).Item("jk_xraycheck") & "") = "Y", "Y", "N")
        jyR.maChk = IIf(Trim(dt.Rows(0).Item("jk_macheck") & "") = "Y", "Y", "N")
        jyR.ycodeChk = IIf(Trim(dt.Rows(0).Item("jk_ycodecheck") & "") = "Y", "Y", "N")
        jyR.noinChk = IIf(Trim(dt.Rows(0).Item("jk_noincheck") & "") = "Y", "N", "Y")
        jyR.weChk = IIf(Trim(dt.Rows(0).Item("ys_wechk") & "") = "Y", "Y", "N")
        jyR.AddPct = Val(dt.Rows(0).Item("jk_addpct"))
        ' A blank, "0" or non-numeric jk_addpct leaves AddPct at 0.
        If Trim(dt.Rows(0).Item("jk_addpct") & "") = "" Or
           Trim(dt.Rows(0).Item("jk_addpct") & "") = "0" Or
           Not IsNumeric(dt.Rows(0).Item("jk_addpct")) Then

            jyR.AddPct = 0
            '
        End If
        jyR.MinusPct = Val(dt.Rows(0).Item("jk_minuspct"))
        If Trim(dt.Rows(0).Item("jk_minuspct") & "") = "" Or
           Trim(dt.Rows(0).Item("jk_minuspct") & "") = "0" Or
           Not IsNumeric(dt.Rows(0).Item("jk_minuspct")) Then

            jyR.MinusPct = Val(dt.Rows(0).Item("jk_minuspct"))

        End If

        jyR.Jy4 = Trim(dt.Rows(0).Item("ys_sungbun") & "") '2004.08.24
        jyR.Jy1 = Trim(dt.Rows(0).Item("jk_dur") & "") '2004.09.28
        jyR.Jy2 = Trim(dt.Rows(0).Item("jk_age") & "") '2004.09.28
        jyR.Jy3 = Trim(dt.Rows(0).Item("jk_agedanwi") & "") '2004.09.28
        dt = Nothing

        Return True
    End Function

    ''' <summary>
    ''' The template is the earliest jk row for the code dated on or after Jkymd. If there is none,
    ''' nothing is inserted.
    ''' </summary>
    Private Sub jkAddInsert(ysCode As String, Jkymd As String, yCode As String, Yakgu As String, usrGasan As String, boDanga As Double, jbDanga As Double, ilDanga As Double)

        Dim dt As DataTable
        Dim mySql As String

        Dim jkR As New pelnodexModComRecord.modComRecord.JkRecord

        mySql = " SELECT * FROM jk "
        mySql += " WHERE jk_code = '" & Replace(ysCode, "'", "''") & "' "
        mySql += " AND jk_ymd >= '" & Replace(Jkymd, "'", "''") & "' "
        mySql += " ORDER BY jk_ymd ASC "
        mySql += " LIMIT 1 "
        dt = My_SELECT(myCon, mySql, WSREC.DBDir)
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Exit Sub
        End If
        ' All of the template's columns are copied, and then the row is re-dated to Jkymd and
        ' given the three prices passed in.
        jkR = jkReadFromDr(dt.Rows(0))
        jkR.Ymd = Jkymd
        jkR.BoDanga = boDanga
        jkR.jbDanga = jbDanga
        jkR.ilDanga = ilDanga
        '조합단가
        If jbDanga = 0.0# Then
            If Trim(usrGasan) = "2" Then
                jkR.jbDanga = boDanga * (CDbl(Mid(WSREC.JaboPer, 4, 3)) / 100)
            Else
                jkR.jbDanga = boDanga * (CDbl(Microsoft.VisualBasic.Left(WSREC.JaboPer, 3)) / 100)
            End If
        End If
        '일반단가
        If ilDanga = 0.0# Then
            If Trim(usrGasan) = "2" Then
                jkR.ilDanga = boDanga * (CDbl(Mid(WSREC.IlbanPer, 4, 3)) / 100)
            Else
                jkR.ilDanga = boDanga * (CDbl(Microsoft.VisualBasic.Left(WSREC.IlbanPer, 3)) / 100)
            End If
        End If

        ' These fields are cleared so that, when the lookup below is skipped, the new row does not
        ' carry over the template's values.
        jkR.Tejang = 0
        jkR.Dur = ""
        jkR.Age = ""
        jkR.AgeDanwi = ""
        jkR.BoKDanga = 0
        '제제이면 
        If Trim(Yakgu) > "2" And Trim(jkR.yCode) <> "" Then
            Call yakgaSeekFromJk(jkR.yCode, jkR.Ymd, jkR.Tejang, jkR.Dur, jkR.Age, jkR.AgeDanwi, jkR.BoKDanga)
        End If
        ' The row is inserted whether or not the lookup ran.
        Call jkTableInsert(jkR)
        dt = Nothing
        jkR = Nothing
    End Sub
End Class
