' Converts source tables copied into the "test" database into the program's own patient records in
' the WSREC.DBDir database, with both reached through the shared myCon connection. injukConv reads
' every row of a patient source table in 필드11 order. It maps each row onto a wj record and a bh
' record, writes both plus a piinformation row, and shows progress on motherForm's bar and labels.
' In chart-character mode, rows that usrChart flags go to patientc instead, and a second pass over
' patientc runs afterwards with addConv True. itConv walks the adm table and hands each row to
' itConvOne.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports pelnodexModCommon

Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' patTbl names the source table in the "test" database. addConv True marks the second pass
    ''' over patientc, which skips the patientc reset and the completion message.
    ''' </summary>
    Private Sub injukConv(ByVal patTbl As String, Optional ByVal addConv As Boolean = False)
        Dim dt As DataTable
        Dim SqlS As String
        Dim wjR As pelnodexCalculateStructure.clsCalculateStructure.wjRecord
        wjR = New pelnodexCalculateStructure.clsCalculateStructure.wjRecord
        Dim bhR As pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        bhR = New pelnodexCalculateStructure.clsCalculateStructure.bhRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' TableExist with True is called for every target table before any insert, and wjAlter
        ' runs on wj after them.
        TableExist(myCon, "", WSREC.DBDir, "wj", True)
        TableExist(myCon, "", WSREC.DBDir, "wjlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bh", True)
        TableExist(myCon, "", WSREC.DBDir, "bhlog", True)
        TableExist(myCon, "", WSREC.DBDir, "sw", True)
        TableExist(myCon, "", WSREC.DBDir, "piinformation", True)
        TableExist(myCon, "", WSREC.DBDir, "jh", True)
        wjAlter()

        ' patientc is dropped and recreated on the first pass of each run, so the rows CharChartSave writes always
        ' start from an empty table.
        If selR.charChart = True And selR.chartToIlyun = False And addConv = False Then
            If TableExist(myCon, "", "test", "patientc", False) = True Then
                SqlS = " DROP TABLE patientc "
                My_EXECUTE(myCon, SqlS, "test")
            End If
            PatCreate("patientc")
        End If
        ' The fixed "55" jh entry of type "06" is added before the loop, so it exists even when no
        ' row adds its own.
        jhAdd("55", "일반환자", "06")

        SqlS = " SELECT * FROM " & patTbl & " "
        SqlS = SqlS & " ORDER BY 필드11 ASC "
        dt = My_SELECT(myCon, SqlS, "test")
        ' An empty source shows a message and returns; by then the target tables and patientc may
        ' already have been created.
        If dt.Rows.Count < 1 Then
            MsgBox("변환할 인적사항이 없습니다.!!" & vbCrLf &
                   "기초자료 복사작업을 수행하세요.!!",
                   vbInformation, "샘 플 컴 퍼 니 (주)")
            dt = Nothing
            Exit Sub
        End If

        Dim iMaxno As Long = dt.Rows.Count
        Dim ik As Long = 0
        For Each dtR As DataRow In dt.Rows
            Application.DoEvents()
            ik = ik + 1
            ' Appending "" turns a DBNull field into an empty string before Trim; every field read
            ' below uses the same pattern.
            Dim patCno As String = Trim(dtR!필드1 & "")
            Dim newCno As String
            Dim chartUse As Boolean = False

            ' chartUse is read right after this call to decide whether the row goes to patientc
            ' instead of being converted.
            newCno = usrChart(Trim(patCno), chartUse, addConv)

            ' Rows sent to patientc skip every wj, bh and piinformation write for this pass.
            If selR.charChart And selR.chartToIlyun = False And chartUse = True Then
                CharChartSave(dtR)
                GoTo nextI
            End If

            wjR.Initialize()
            wjR.Auto = 0
            wjR.Chart = newCno
            wjR.Suname = GetStr(Trim(dtR!필드2 & ""), 0)
            wjR.cSuname = wjR.Suname
            wjR.Jumin = Replace(Trim(dtR!필드5 & ""), "-", "")
            wjR.Tel = Trim(dtR!필드8 & "")
            wjR.Post = Replace(Trim(dtR!필드6 & ""), "-", "")
            wjR.Bunji = ""
            wjR.Gongje = ""
            wjR.Fymd = Replace(Trim(dtR!필드12 & ""), "-", "")
            wjR.Lymd = ""
            wjR.Chamgo = GetStr(Trim(dtR!필드10 & ""), 0)
            wjR.Rtf = ""
            wjR.Kwamok = ""
            wjR.Jinchal = Trim(dtR!필드22 & "")
            wjR.Xray = ""
            wjR.ibDC = "000"
            wjR.weDC = "000"
            wjR.Mansung = "1"
            wjR.USERNAME = ""
            wjR.hpTel = ""
            wjR.Email = Trim(dtR!필드25 & "")
            wjR.Hanbang = ""
            wjR.Etc1 = ""
            wjR.Etc2 = ""
            wjR.Etc3 = ""
            wjR.Um = ""
            wjR.Black = ""
            wjR.Memo = Trim(dtR!필드9 & "")
            wjR.Wekuk = ""
            wjR.birthDay = ""
            wjR.Etc4 = ""
            wjR.Etc5 = ""
            wjR.Etc6 = ""
            wjR.Etc7 = ""
            wjR.Etc8 = ""
            wjR.ptSeq = 0
            wjR.Juso = Trim(dtR!필드7 & "")
            wjR.Etc9 = ""
            wjR.Etc10 = ""
            wjR.Etc11 = ""
            wjR.Etc12 = ""
            wjR.Etc13 = ""
            wjR.Etc14 = ""
            wjR.Etc15 = ""
            wjR.encType = WSREC.Setup237
            wjR.Sex = ""
            wjR.bigupChk = ""
            wjR.Marry = ""
            wjR.motherJumin = ""
            wjR.motherName = ""
            wjR.Pregnant = "0"

            ' After GetStr, backslashes become spaces and the literal text markers x0D and x0A, in
            ' upper or lower case, are removed; only Memo and Chamgo get this cleanup.
            wjR.Memo = Replace(Replace(Replace(Replace(Replace(GetStr(wjR.Memo, 0), "\", " "), "x0D", ""), "x0A", ""), "x0d", ""), "x0a", "")
            wjR.Chamgo = Replace(Replace(Replace(Replace(Replace(GetStr(wjR.Chamgo, 0), "\", " "), "x0D", ""), "x0A", ""), "x0d", ""), "x0a", "")

            ' A blank postcode or one of six zeros clears Post and moves the whole address from
            ' Juso into Bunji.
            If Trim(wjR.Post) = "000000" Or Trim(wjR.Post) = "" Then
                wjR.Post = ""
                wjR.Bunji = Trim(wjR.Juso)
            ElseIf Trim(wjR.Post) = "" Then

            End If

            patient1Seek(patCno, wjR.hpTel, wjR.Fymd)
            ' Any first-visit date still blank after patient1Seek falls back to 19950101, so
            ' bhR.Chymd below is never blank.
            If Trim(wjR.Fymd) = "" Then
                wjR.Fymd = "19950101"
            End If
            ' These fixed codes overwrite the Jinchal value read from 필드22 above.
            wjR.Jinchal = "01"
            wjR.Kwamok = "23"

            wjR.Juso = GetStr(wjR.Juso, 0)
            wjR.Bunji = GetStr(wjR.Bunji, 0)

            ' birthDay and Sex are both derived from the hyphen-stripped resident number.
            wjR.birthDay = birthDaySeek(wjR.Jumin)
            wjR.Sex = sexSeek(wjR.Jumin)
            ' Xray keeps the source chart number, so each converted record can be traced back to
            ' its source row.
            wjR.Xray = patCno
            motherForm.lblInfoSub.Text = "인적사항변환(" & ik & "/" & iMaxno & ") => 차트번호:" & wjR.Chart & "  수진자명:" & wjR.Suname
            ' A key of 0 means no wj row exists for the chart yet. With chartNotReConv set,
            ' existing charts are skipped entirely, including their bh and piinformation rows.
            wjR.Auto = wjAutoSeek(wjR.Chart)
            If wjR.Auto > 0 AndAlso selR.chartNotReConv = True Then GoTo nextI '차트번호가 있으면 변환을 하지 않는다...
            wjTableInsert(wjR)
            ' After a fresh insert the key is looked up again, so bhR.wjAuto links to the new wj
            ' row.
            If wjR.Auto = 0 Then
                wjR.Auto = wjAutoSeek(wjR.Chart)
            End If

            bhR.Initialize()
            bhR.Auto = 0
            bhR.wjAuto = wjR.Auto
            bhR.Chart = wjR.Chart
            bhR.Chymd = wjR.Fymd
            bhR.Yuhyung = Trim(dtR!필드15 & "")
            bhR.saupKiho = GetStr(Trim(dtR!필드13 & ""), 0)
            bhR.Kwange = Trim(dtR!필드19 & "")
            bhR.Piboname = GetStr(Replace(Trim(dtR!필드18 & ""), "-", ""), 0)
            bhR.Pibojumin = Replace(Trim(dtR!필드20 & ""), "-", "")
            bhR.Jungno = Replace(Trim(dtR!필드16 & ""), "-", "")
            bhR.Jongbl = ""
            bhR.Upchemyung = ""
            bhR.Sungkiho = ""
            bhR.Sagoymd = ""
            bhR.Okymd = ""
            bhR.USERNAME = ""
            bhR.acceptNO = ""
            bhR.vouchNO = ""
            bhR.Etc1 = ""
            bhR.Etc2 = ""
            bhR.Etc3 = ""
            bhR.Etc4 = ""
            bhR.Etc5 = ""
            bhR.encType = WSREC.Setup237

            Dim jhName As String = GetStr(Trim(dtR!필드14 & ""), 0)

            ' The source type code in 필드15 is mapped through usrYuhyungSeek, which also receives
            ' the other bh fields and the patient name.
            bhR.Yuhyung = usrYuhyungSeek(bhR.Yuhyung, bhR.Jongbl, bhR.saupKiho, bhR.Jungno,
                                         bhR.Upchemyung, bhR.Sungkiho, bhR.Pibojumin, wjR.Suname)
            ' A jh entry is added only for a non-blank saupKiho when the type is 07 or 08, or the
            ' type is 04 with a key whose length is not 7. For example, type 04 with "1234567" is
            ' skipped, while type 04 with "12345678" is added.
            If Trim(bhR.saupKiho) <> "" And ((Trim(bhR.Yuhyung) = "04" And Len(bhR.saupKiho) <> 7) Or
               Trim(bhR.Yuhyung) = "07" Or Trim(bhR.Yuhyung) = "08") Then
                jhAdd(bhR.saupKiho, jhName, bhR.Yuhyung)
            End If
            ' When the insured name matches the patient or is blank, the relationship is 1 and a
            ' blank name is filled with the patient's name. Any other name, such as patient A with
            ' insured B, gives 5.
            If Trim(wjR.Suname) = Trim(bhR.Piboname) Then
                bhR.Kwange = "1"
            ElseIf Trim(bhR.Piboname) = "" Then
                bhR.Piboname = Trim(wjR.Suname)
                bhR.Kwange = "1"
            Else
                bhR.Kwange = "5"
            End If
            ' The bh key is looked up by chart, date and type before the insert, so bhTableInsert
            ' receives any existing key.
            bhR.Auto = bhAutoSeek(bhR.Chart, bhR.Chymd, bhR.Yuhyung)
            bhTableInsert(bhR)
            piInformationAdd("01", wjR.Jumin, wjR.Fymd, wjR.Suname, "본인")
            ' Both records are cleared after each converted row.
            bhR = Nothing
            wjR = Nothing
' Skipped and diverted rows jump here, so progress still advances. For example, row 3 of 8 gives
' 37.5, which CLng rounds to 38.
nextI:
            With motherForm.barSub
                .Value = CLng((ik / iMaxno) * 100)
                .Text = .Value & " %"
            End With
        Next
        dt = Nothing
        ' Only the top-level call runs the patientc pass and shows the message. Because that pass
        ' has addConv True, it cannot start another pass.
        If addConv = False Then
            If selR.charChart = True Then injukConv("patientc", True)

            MsgBox("인적사항변환이 완료되었습니다.!!!",
                vbInformation, "샘 플 컴 퍼 니 (주)")
        End If
    End Sub
    Private Sub injukConv_De()
    End Sub

    ''' <summary>
    ''' Reads the facility code (setup 001) and the hospital name (setup 005) for Saup, then writes
    ''' one row with MySQL REPLACE INTO. REPLACE INTO deletes any row with the same unique key
    ''' before inserting. Jumin goes in unquoted as the SQL expression Encryptsql returns, and
    ''' pi_indate takes server time as yyyyMMddHHmmss.
    ''' </summary>
    Private Sub piInformationAdd(Saup As String, Jumin As String,
                                 Ymd As String, Suname As String, Relationship As String)
        Dim SqlS As String
        Dim jhK1, Hospital As String

        jhK1 = ServerSetupRead(Saup, "001") '요양기관코드...
        Hospital = ServerSetupRead(Saup, "005")

        SqlS = " REPLACE INTO piinformation "
        SqlS = SqlS & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        SqlS = SqlS & " VALUES ( "
        SqlS = SqlS & " '" & MySqlHelper.EscapeString(Saup & "") & "', '" & MySqlHelper.EscapeString(jhK1 & "") & "', " & Encryptsql(Jumin) & ", '" & MySqlHelper.EscapeString(Ymd & "") & "', '" & MySqlHelper.EscapeString(Suname & "") & "', '" & MySqlHelper.EscapeString(Relationship & "") & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        SqlS = SqlS & " NULL, '" & MySqlHelper.EscapeString(Hospital & "") & "', '', '', '', '', '' ) "
        My_EXECUTE(myCon, SqlS, WSREC.DBDir)
    End Sub

    Private Sub injukConv1()
    End Sub

    ''' <summary>
    ''' Makes sure the admission tables exist, reads adm in 필드1 order, and passes each row to
    ''' itConvOne with False and an empty string, updating progress as injukConv does.
    ''' </summary>
    Private Sub itConv()
        Dim dt As DataTable
        Dim SqlS As String
        Dim iMaxno, ik As Long

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "it", True)
        TableExist(myCon, "", WSREC.DBDir, "ich", True)
        TableExist(myCon, "", WSREC.DBDir, "itlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ichlog", True)
        TableExist(myCon, "", WSREC.DBDir, "bsh", True)
        TableExist(myCon, "", WSREC.DBDir, "bshlog", True)
        TableExist(myCon, "", WSREC.DBDir, "ltcdrglist", True)

        SqlS = " SELECT * FROM adm "
        SqlS = SqlS & " ORDER BY 필드1 ASC "
        dt = My_SELECT(myCon, SqlS, "test")
        ' An empty adm table shows a message and returns before any row is processed.
        If dt.Rows.Count < 1 Then
            MsgBox("변환할 입퇴원이 없습니다.!!" & vbCrLf &
                   "기초자료 복사작업을 수행하세요.!!",
                   vbInformation, "샘 플 컴 퍼 니 (주)")
            dt = Nothing
            Exit Sub
        End If

        iMaxno = dt.Rows.Count
        ik = 0

        For Each dtR As DataRow In dt.Rows
            Application.DoEvents()
            ik = ik + 1

            itConvOne(dtR, False, "")

            With motherForm.barSub
                .Value = CLng((ik / iMaxno) * 100)
                .Text = .Value & " %"
            End With
        Next
        dt = Nothing
        MsgBox("입퇴원변환이 완료되었습니다.!!!",
               vbInformation, "샘 플 컴 퍼 니 (주)")
    End Sub

End Class
