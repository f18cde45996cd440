' Converts patient details and insurance records from an Access database under the chosen data
' directory into the program's own tables. injukConv opens the source file, makes sure the target
' tables exist, and joins the patient and insurance tables ordered by first visit date. For each
' joined row it builds and inserts a wj record, then reads back that record's auto key. It then
' builds a bh record linked to that key, inserts it, and adds a personal-information row through
' piInformationAdd. Progress is shown on motherForm's bar and labels, while hmCodeSeek and ysAlter
' are separate helpers for code remapping and altering the ys table.
Imports pelnodexModCommon

Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "인적사항변환"
    ''' <summary>
    ''' Rows are handled one at a time, and the wj insert must come before the bh insert because
    ''' bh.wjAuto takes the key read back after wjTableInsert.
    ''' </summary>
    Private Sub injukConv()
        Dim iCON As OleDb.OleDbConnection = Nothing
        Dim iDBS As String
        Dim msDATA As System.Data.DataTable
        Dim mStrQuery As String
        Dim wj As New pelnodexCalculateStructure.clsCalculateStructure.wjRecord
        Dim bh As New pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        Dim mCount As Long, rCount As Long

        Dim bJumin As String = ""
        Dim mstr As String
        Dim mTabel As String

        ' The source path is appended to the trimmed directory text, so "C:\data" gives
        ' "C:\data\진료자료\환자정보.mdb".
        iDBS = Trim(txtDataDir.Text) & "\진료자료\환자정보.mdb"
        mbLoad(iCON, iDBS)

        '접수 참조
        modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "jh", True)
        '---------------------------------------------------------------------------------------------

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "wj", True)          '인적사항
        modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "wjlog", True)       '인적사항로그
        modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "bh", True)          '보험정보
        modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "bhlog", True)       '보험정보로그
        modCommon.TableExist(modCommon.myCon, "", WSREC.DBDir, "piinformation", True)        '개인정보

        wjAlter()

        ' The join on chart number skips patients that have no insurance row, and a patient with
        ' several insurance rows is processed once per row.
        mStrQuery = " SELECT * FROM 환자정보 a, 보험정보 b "
        mStrQuery = mStrQuery & ControlChars.Lf & " WHERE a.챠트번호 = b.챠트번호 "
        mStrQuery = mStrQuery & ControlChars.Lf & " ORDER BY a.최초접수일 ASC "

        msDATA = mbSelect(iCON, mStrQuery)

        '환자인적사항
        If msDATA.Rows.Count = 0 Then
            Msg("인적사항 자료가 없습니다.", MessageBoxButtons.OK, 1, "")
            msDATA = Nothing
            GoTo Movie_Exit
        End If

        mCount = msDATA.Rows.Count
        rCount = 0

        For Each Row As DataRow In msDATA.Rows
            ' DoEvents lets the form repaint the progress labels during a long loop.
            Application.DoEvents()
            rCount = rCount + 1

            mstr = Trim(Row("a.챠트번호") & "")
            mstr = GetStr(mstr, 0)
            wj.Initialize()
            wj.Auto = 0


            ' bJumin is cleared before each call so a value from the previous patient cannot carry
            ' over; a non-empty value after the call wins over the lookup table and the birth date
            ' fallback.
            bJumin = ""
            wj.Chart = ByungComChartSeek(mstr, bJumin)
            wj.Suname = GetStr(Trim(Row("수진자명") & ""), 0)
            wj.cSuname = wj.Suname
            If bJumin <> "" Then
                wj.Jumin = bJumin
            Else
                wj.Jumin = TempJuminSeek(mstr)
                If wj.Jumin = "" Then
                    ' As a last fallback, birth date "1980-05-12" and 주민구분 "1" become "198005121".
                    wj.Jumin = Replace(Trim(Row("생년월일") & ""), "-", "") & Trim(Row("주민구분") & "")
                End If
            End If
            wj.birthDay = Replace(Trim(Row("생년월일") & ""), "-", "")
            ' Any value other than "남", including an empty one, gives "F".
            If Trim(Row("성별") & "") = "남" Then
                wj.Sex = "M"
            Else
                wj.Sex = "F"
            End If

            ' With no birth date, both birthday and sex are taken from wj.Jumin, replacing the sex
            ' read from the row.
            If wj.birthDay = "" Then
                wj.birthDay = birthDaySeek(wj.Jumin)
                wj.Sex = sexSeek(wj.Jumin)
            End If

            wj.Tel = Trim(Row("전화번호") & "")
            wj.Post = Replace(Replace(Trim(Row("우편번호") & ""), "-", ""), "-", "")

            ' Bunji holds both address parts when there is no postal code and only 주소2 when there
            ' is one; the check further down can overwrite it again.
            If wj.Post = "" Then
                wj.Bunji = Trim(Row("주소1") & "") & Space(1) & Trim(Row("주소2") & "")
            Else
                wj.Bunji = Trim(Row("주소2") & "")
            End If

            wj.Bunji = GetStr(wj.Bunji, 0)

            wj.Gongje = ""
            ' An empty first visit date defaults to "19950101"; otherwise dashes are removed, so
            ' "2003-07-01" becomes "20030701".
            wj.Fymd = IIf(Trim(Row("최초접수일") & "") = "", "19950101", Replace(Trim(Row("최초접수일") & ""), "-", ""))
            wj.Fymd = GetStr(wj.Fymd, 0)
            wj.Lymd = Replace(Trim(Row("최종내원일") & ""), "-", "")
            wj.Lymd = GetStr(wj.Lymd, 0)
            wj.Chamgo = GetStr(Trim(Row("메모1") & "") & Space(1) & Trim(Row("메모2") & ""), 0)
            wj.Rtf = ""

            ' The prefix is taken from the number as stored, so "010-1234-5678" gives HpNo
            ' "01012345678", while "02-123-4567" leaves HpNo empty.
            mTabel = Microsoft.VisualBasic.Left(wj.Tel, 3)

            If mTabel = "010" OrElse mTabel = "011" OrElse mTabel = "016" OrElse mTabel = "017" OrElse mTabel = "018" OrElse mTabel = "019" Then
                wj.HpNo = Replace(wj.Tel, "-", "")
            Else
                wj.HpNo = ""
            End If

            '미사용
            wj.Xray = ""
            wj.ibDC = "000"
            wj.weDC = "000"
            wj.Mansung = "1"
            wj.USERNAME = ""

            wj.hpTel = ""
            wj.Email = ""
            wj.Hanbang = ""
            wj.Etc1 = ""
            wj.Etc2 = ""
            wj.Etc3 = ""
            wj.Um = ""
            wj.Black = ""
            wj.Memo = ""
            wj.Wekuk = ""
            wj.Etc4 = ""
            wj.Etc5 = ""
            wj.Etc6 = ""
            wj.Etc7 = ""
            wj.Etc8 = ""
            wj.ptSeq = 0
            wj.Juso = Trim(Row("주소1") & "") & Space(1) & Trim(Row("주소2") & "")
            wj.Etc9 = ""
            wj.Etc10 = ""
            wj.Etc11 = ""
            wj.Etc12 = ""
            wj.Etc13 = ""
            wj.Etc14 = ""
            wj.Etc15 = ""
            wj.encType = WSREC.Setup237
            wj.bigupChk = ""
            wj.Marry = ""
            wj.motherJumin = ""
            wj.motherName = ""
            wj.Pregnant = "0"                                                         '임신여부 2016-01-25 추가

            '2011-02-08 메모, 챠트 Rtf 삭제로 인해 ^M/^J 제거
            wj.Memo = Replace(Replace(Replace(Replace(Replace(GetStr(wj.Memo, 0), "\", " "), "x0D", ""), "x0A", ""), "x0d", ""), "x0a", "")
            ' Backslashes become spaces, and the literal text "x0D"/"x0A" is removed in either
            ' case; these are character sequences, not control characters.
            wj.Chamgo = Replace(Replace(Replace(Replace(Replace(GetStr(wj.Chamgo, 0), "\", " "), "x0D", ""), "x0A", ""), "x0d", ""), "x0a", "")
            '------------------------------------------------------------------------------

            If Trim(wj.Post) = "000000" Or Trim(wj.Post) = "" Then
                wj.Post = ""
                wj.Bunji = Trim(wj.Juso)
            ElseIf Trim(wj.Post) <> "" Then
            End If

            ' Every converted patient gets the same fixed codes "01" and "23".
            wj.Jinchal = "01"
            wj.Kwamok = "23"

            wj.Juso = GetStr(wj.Juso, 0) 'Modify s
            wj.Bunji = GetStr(wj.Bunji, 0) 'Modify e

            ' Xray is reused to keep the source chart number after being blanked above.
            wj.Xray = mstr

            motherForm.lblInfoSub.Text = "인적사항변환(" & rCount & "/" & mCount & ") => 차트번호:" & wj.Chart & "  수진자명:" & wj.Suname

            ' If no key is found before the insert, the lookup is repeated after wjTableInsert so
            ' the bh record can link to the stored row.
            wj.Auto = wjAutoSeek(wj.Chart)
            wjTableInsert(wj)

            If wj.Auto = 0 Then
                wj.Auto = wjAutoSeek(wj.Chart)
            End If

            bh.Initialize()
            bh.Auto = 0
            bh.wjAuto = wj.Auto

            If wj.Auto = 0 Then
                '메시지
                MsgBox("1")
            End If

            bh.Chart = wj.Chart
            ' The insurance start date copies wj.Fymd, so the "19950101" default also applies
            ' here.
            bh.Chymd = wj.Fymd
            bh.Yuhyung = GetStr(Trim(Row("b.조합구분") & ""), 0)
            bh.saupKiho = GetStr(Trim(Row("b.조합기호") & ""), 0)
            ' Val plus the "00" format turns "1" into "01"; non-numeric text gives "00", which the
            ' range check below changes to "05".
            bh.Kwange = Format(Val(GetStr(Trim(Row("b.관계") & ""), 0)), "00")
            bh.Piboname = GetStr(Replace(Trim(Row("b.피보험자") & ""), "-", ""), 0)
            bh.Pibojumin = ""
            bh.Jungno = GetStr(Replace(Trim(Row("b.증번호") & ""), "-", ""), 0)
            ' The protection class is kept only when the type is "05" and is blank otherwise.
            bh.Jongbl = GetStr(IIf(Trim(bh.Yuhyung) = "05", Format(Trim(Row("b.보호종별") & ""), "00"), ""), 0)

            bh.Upchemyung = ""
            bh.Sungkiho = ""
            bh.Sagoymd = ""
            bh.Okymd = ""
            bh.USERNAME = ""
            bh.acceptNO = ""
            bh.vouchNO = ""
            bh.Etc1 = ""
            bh.Etc2 = ""
            bh.Etc3 = ""
            bh.Etc4 = ""
            bh.Etc5 = ""
            bh.encType = WSREC.Setup237

            Dim mSaupName As String = GetStr(Trim(Row("b.조합명칭") & ""), 0)

            ' The mapped type returned here replaces the source type, and the checks below use the
            ' mapped value.
            bh.Yuhyung = byungcomYuhyungSeek(bh.Yuhyung, bh.Jongbl, bh.saupKiho, bh.Jungno, bh.Upchemyung, bh.Sungkiho, bh.Pibojumin, wj.Suname)

            ' Type "06" forces the code to "1"; otherwise a code longer than 8 characters has its
            ' dashes removed, so "1234-5678-9" becomes "123456789".
            If bh.Yuhyung = "06" Then
                bh.saupKiho = "1"
            Else
                If bh.saupKiho.Length > 8 Then
                    bh.saupKiho = GetStr(Replace(bh.saupKiho, "-", ""), 0)
                End If
            End If

            ' This is a string comparison on two-digit text, so "00" or "07" becomes "05".
            If Trim(bh.Kwange) < "01" Or Trim(bh.Kwange) > "05" Then
                bh.Kwange = "05"
            End If
            '------------------------------------------------------------------------------

            bh.Auto = bhAutoSeek(bh.Chart, bh.Chymd, bh.Yuhyung)
            bhTableInsert(bh)
            ' Every converted row also writes a personal-information entry with code "01" and
            ' relationship "본인".
            Call piInformationAdd("01", wj.Jumin, wj.Fymd, wj.Suname, "본인")

            bh = Nothing
            wj = Nothing

            With motherForm.barSub
                ' Floating division then CLng, so 37 of 150 gives 24.67, which rounds to 25.
                .Value = CLng(rCount / mCount * 100)
                .Text = .Value & " %"

            End With
        Next Row

        msDATA = Nothing

        iCON.Close()
        iCON = Nothing

        MsgBox("인적사항변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "가 나 의 료 정 보 (주)")
Movie_Exit:
    End Sub

    ''' <summary>
    ''' Looks up byungcominjuk where 필드1 equals the chart number, and returns 필드3 of the first match
    ''' with dashes removed, or "" when there is no match.
    ''' </summary>
    Private Function TempJuminSeek(bChart As String) As String
        Dim mStrQuery As String
        Dim iDATA As System.Data.DataTable

        mStrQuery = " SELECT * FROM byungcominjuk"
        mStrQuery = mStrQuery & ControlChars.Lf & " WHERE 필드1 = '" & SqlText(bChart) & "' "

        iDATA = modCommon.My_SELECT(myCon, mStrQuery, "test")

        If iDATA.Rows.Count = 0 Then
            Return ""
        Else
            Return Replace(iDATA.Rows(0).Item("필드3"), "-", "")
        End If
    End Function

    ''' <summary>
    ''' The institution code and sign come from server setup keys "001" and "005" for the given
    ''' code. REPLACE INTO overwrites a row with the same unique key instead of adding another.
    ''' </summary>
    Private Sub piInformationAdd(Saup As String, Jumin As String, Ymd As String, Suname As String, Relationship As String)
        Dim mKiho As String = ServerSetupRead(Saup, "001")
        Dim mSign As String = ServerSetupRead(Saup, "005")
        Dim mStrQuery As String

        mStrQuery = " REPLACE INTO piinformation "
        mStrQuery = mStrQuery & " ( pi_saup, pi_yoyangkiho, pi_jumin, pi_ymd, pi_suname, pi_relationship, pi_username, pi_indate, pi_sign, pi_hospital, pi_etc1, pi_etc2, pi_etc3, pi_etc4, pi_etc5 ) "
        mStrQuery = mStrQuery & " VALUES ( "
        ' The Encryptsql result goes into the statement unquoted, so it must return a complete SQL
        ' expression. pi_indate is set from now() as yyyymmddhhmmss.
        mStrQuery = mStrQuery & " '" & SqlText(Saup) & "', '" & SqlText(mKiho) & "', " & Encryptsql(Jumin) & ", '" & SqlText(Ymd) & "', '" & SqlText(Suname) & "', '" & SqlText(Relationship) & "', '', DATE_FORMAT(now(),'%Y%m%d%H%i%s'), "
        mStrQuery = mStrQuery & " NULL, '" & SqlText(mSign) & "', '', '', '', '', '' ) "

        modCommon.My_EXECUTE(myCon, mStrQuery, WSREC.DBDir)
    End Sub

#End Region

    ''' <summary>
    ''' Remaps mCode in place and sets haesu and ilto through ByRef. For "03", "01" becomes "10"
    ''' with 3/3, "02" becomes "20" with 1/1, and any other value leaves all three unchanged.
    ''' </summary>
    Private Sub hmCodeSeek(ByVal hCode As String, ByVal bBunryu As String, ByRef mCode As String, ByRef haesu As String, ByRef ilto As String)
        Dim T1 As String
        T1 = Trim(hCode)

        Select Case T1
            Case "03"

                Select Case Trim(mCode)
                    Case "01"
                        mCode = "10"
                        haesu = "3"
                        ilto = "3"
                    Case "02"
                        mCode = "20"
                        haesu = "1"
                        ilto = "1"
                End Select

            ' For "04", haesu and ilto are 1. Code "03" maps by bBunryu 6/7/8 to 30/31/32, stays
            ' "03" for any other bBunryu, and unlisted codes become "50".
            Case "04"
                haesu = "1"
                ilto = "1"

                Select Case Trim(mCode)
                    Case "01"
                        mCode = "10"
                    Case "02"
                        mCode = "20"
                    Case "03"

                        Select Case Trim(bBunryu)
                            Case "6"
                                mCode = "30"
                            Case "7"
                                mCode = "31"
                            Case "8"
                                mCode = "32"
                        End Select
                    Case "04"
                        mCode = "41"
                    Case Else
                        mCode = "50"

                End Select
            Case Else
                haesu = "1"
                ilto = "1"
                ' The second character plus "0" is used, so "02" becomes "20".
                mCode = Mid(mCode, 2, 1) & "0"
        End Select

    End Sub

    ''' <summary>
    ''' The column change and the index are sent in one statement.
    ''' </summary>
    Private Sub ysAlter()
        Dim mstrQuery As String

        ' Any error raised, for example when the index already exists, is ignored so the
        ' conversion can go on.
        On Error Resume Next

        mstrQuery = " ALTER TABLE ys "
        mstrQuery = mstrQuery & ControlChars.Lf & " MODIFY ys_etc15 VARCHAR(20) NOT NULL, "
        mstrQuery = mstrQuery & ControlChars.Lf & " ADD INDEX ysotherindex ( ys_code, ys_etc15 ) "
        modCommon.My_EXECUTE(myCon, mstrQuery, WSREC.DBDir)

        On Error GoTo 0

    End Sub

End Class
