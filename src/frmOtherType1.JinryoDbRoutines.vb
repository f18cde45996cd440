' Methods of the form that take one converted visit record (jrRecord) and carry it into the
' database: they update chart-level dates in wj, sw and bh, and they build bh, jn, js, jc, kb and
' jy records that are passed to separate insert helpers. The js, jc and jy builders number their
' rows through a Dup counter; tewonTalmeroInsert advances a counter the caller owns, by reference.
' The helpers at the end look up unit prices in ys/jk, clone a jk price row for a new date, and
' derive daily dose counts. SQL is assembled by concatenation on the shared myCon connection, with
' text values passed through sqlEscapeText.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports pelnodexModCommon
Partial Public Class frmOtherType1
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "injukDb관련"
    ''' <summary>
    ''' On Error Resume Next makes every failing statement below be skipped while the rest still
    ''' run, so one bad table does not stop the other updates; error handling is reset at the end.
    ''' Dates compare as strings, which orders correctly only for fixed-width yyyymmdd text.
    ''' </summary>
    Private Sub injukUpdate(ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        On Error Resume Next
        ' Moves the chart's first-visit date earlier, or fills it when it still holds '19990101'.
        ' Example: stored '20240310' with Ymd '20240305' becomes '20240305'; Ymd '20240320' leaves
        ' it unchanged.
        Dim iSql As String = " UPDATE wj SET "
        iSql = iSql & " wj_fymd = '" & sqlEscapeText(jrR.Ymd) & "' "
        iSql = iSql & " WHERE wj_chart = '" & sqlEscapeText(jrR.Chart) & "' "
        iSql = iSql & " AND ( wj_fymd = '19990101' OR wj_fymd > '" & sqlEscapeText(jrR.Ymd) & "' ) "
        Call My_EXECUTE(myCon, iSql, WSREC.DBDir)

        ' Department, clinic and last-visit date are overwritten only when this visit is newer
        ' than the stored last date or none is stored, so an older visit processed later cannot
        ' replace newer data.
        iSql = " UPDATE wj SET "
        iSql = iSql & " wj_jinchal = '" & sqlEscapeText(jrR.Jinchal) & "', "
        iSql = iSql & " wj_kwamok = '" & sqlEscapeText(jrR.Kwamok) & "', "
        iSql = iSql & " wj_lymd = '" & sqlEscapeText(jrR.Ymd) & "' "
        iSql = iSql & " WHERE wj_chart = '" & sqlEscapeText(jrR.Chart) & "' "
        iSql = iSql & " AND ( wj_lymd = '' OR wj_lymd < '" & sqlEscapeText(jrR.Ymd) & "' ) "
        Call My_EXECUTE(myCon, iSql, WSREC.DBDir)

        iSql = " UPDATE wj SET "
        iSql = iSql & " wj_lymd = '" & sqlEscapeText(jrR.Ymd) & "' "
        iSql = iSql & " WHERE wj_chart = '" & sqlEscapeText(jrR.Chart) & "' "
        iSql = iSql & " AND ( wj_lymd < '" & sqlEscapeText(jrR.Ymd) & "' OR wj_lymd = '') "
        Call My_EXECUTE(myCon, iSql, WSREC.DBDir)

        ' Copies the insurance type, category and insured name onto sw rows of the same chart
        ' under the same newer-visit condition.
        iSql = " UPDATE sw SET "
        iSql = iSql & " bh_yuhyung = '" & sqlEscapeText(jrR.Yuhyung) & "', "
        iSql = iSql & " bh_jongbl = '" & sqlEscapeText(jrR.Jongbl) & "', "
        iSql = iSql & " bh_piboname = '" & sqlEscapeText(jrR.Piboname) & "', "
        iSql = iSql & " wj_lymd = '" & sqlEscapeText(jrR.Ymd) & "' "
        iSql = iSql & " WHERE wj_chart = '" & sqlEscapeText(jrR.Chart) & "' "
        iSql = iSql & " AND ( wj_lymd < '" & sqlEscapeText(jrR.Ymd) & "' OR wj_lymd = '' ) "
        Call My_EXECUTE(myCon, iSql, WSREC.DBDir)

        ' The bh date moves earlier only on the row whose insurance type matches this visit; rows
        ' of other types for the chart keep their dates.
        iSql = " UPDATE bh SET "
        iSql = iSql & " bh_chymd = '" & sqlEscapeText(jrR.Ymd) & "' "
        iSql = iSql & " WHERE bh_chart = '" & sqlEscapeText(jrR.Chart) & "' "
        iSql = iSql & " AND bh_yuhyung = '" & sqlEscapeText(jrR.Yuhyung) & "' "
        iSql = iSql & " AND ( bh_chymd > '" & sqlEscapeText(jrR.Ymd) & "' OR bh_chymd = '19990101') "
        Call My_EXECUTE(myCon, iSql, WSREC.DBDir)
        On Error GoTo 0

    End Sub
#End Region

#Region "bhDb관련"
    ''' <summary>
    ''' Builds one new bh row from the visit. The wj key is looked up before Initialize, and Auto is
    ''' taken from bhAutoSeek only after Chart, Chymd and Yuhyung are set, replacing the 0 assigned
    ''' first.
    ''' </summary>
    Private Sub bhAddInsert(ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord)
        Dim bhR As New pelnodexCalculateStructure.clsCalculateStructure.bhRecord
        Dim wjAutoValue As Double = wjAutoSeek(jrR.Chart)
        bhR.Initialize()
        With bhR
            .Auto = 0
            .wjAuto = wjAutoValue
            .Chart = jrR.Chart
            .Chymd = jrR.Ymd
            .Yuhyung = jrR.Yuhyung
            .saupKiho = jrR.saupKiho
            .Jungno = jrR.Jungno
            .Piboname = jrR.Piboname
            ' Type "06" forces saupKiho to "55". Types "07" and "08" move Jungno and Piboname into
            ' Upchemyung and Sungkiho, crossed in opposite directions, then clear both source
            ' fields.
            Select Case Trim(.Yuhyung)
                Case "06" : .saupKiho = "55"
                Case "07"
                    .Upchemyung = Trim(.Jungno)
                    .Sungkiho = Trim(.Piboname)
                    .Jungno = "" : .Piboname = ""
                Case "08"
                    .Upchemyung = Trim(.Piboname)
                    .Sungkiho = Trim(.Jungno)
                    .Jungno = "" : .Piboname = ""
            End Select
            .Kwange = "5"
            .Jongbl = jrR.Jongbl
            .encType = WSREC.Setup237
            .Auto = bhAutoSeek(.Chart, .Chymd, .Yuhyung)
            Call bhTableInsert(bhR)
        End With
        bhR = Nothing
    End Sub
#End Region

#Region "jnDb관련"
    ''' <summary>
    ''' Only copies fields into a fresh jnRecord; nothing is written, so the caller must insert the
    ''' result.
    ''' </summary>
    Private Function jnRecordSetting(ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord) As pelnodexCalculateStructure.clsCalculateStructure.jnRecord
        Dim jnR As New pelnodexCalculateStructure.clsCalculateStructure.jnRecord
        jnR.Initialize()
        jnR.Saup = jrR.Saup
        jnR.Weibgu = jrR.Weibgu
        jnR.Chart = jrR.Chart
        jnR.Yuhyung = jrR.Yuhyung
        jnR.Jinchal = jrR.Jinchal
        jnR.saupKiho = jrR.saupKiho
        jnR.Suname = jrR.Suname
        jnR.Jumin = jrR.Jumin
        jnR.Jungno = jrR.Jungno
        jnR.Piboname = jrR.Piboname
        jnR.Jongbl = jrR.Jongbl
        jnR.Gongje = jrR.Gongje
        jnR.Gongsang = jrR.Gongsang
        jnR.Username = jrR.Username
        jnRecordSetting = jnR
    End Function
#End Region

#Region "jsDb관련"
    ''' <summary>
    ''' Returns False and inserts nothing when the source table has no rows for the patient.
    ''' Otherwise each row becomes one js record, numbered 1, 2, ... in 필드2 order. The table name is
    ''' concatenated unescaped.
    ''' </summary>
    Private Function usrJsConv(ByVal msR As monthSelectRecord, ByVal ujR As usrJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByVal usrJsTable As String) As Boolean
        Dim sqlStr As String, usrDt As DataTable
        Dim j As Integer = 0
        Dim jsR As New pelnodexCalculateStructure.clsCalculateStructure.jsRecord
        sqlStr = " SELECT * FROM " & usrJsTable & " "
        ' Inpatients (Weibgu "1") are keyed by iNumber and everyone else by uNumber. The number is
        ' placed unquoted, as a numeric comparison.
        If Trim(jrR.Weibgu) = "1" Then
            sqlStr = sqlStr & " WHERE 필드1 = " & ujR.iNumber & " "
        Else
            sqlStr = sqlStr & " WHERE 필드1 = " & ujR.uNumber & " "
        End If
        sqlStr = sqlStr & " ORDER BY 필드2 ASC "
        usrDt = My_SELECT(myCon, sqlStr, "test")
        If usrDt.Rows.Count < 1 Then
            usrDt = Nothing : Return False
        End If
        For Each usrDr As DataRow In usrDt.Rows
            j += 1
            jsR.Initialize()
            jsR.jrAuto = jrR.Auto
            jsR.Saup = VB.Trim(jrR.Saup)
            jsR.Weibgu = VB.Trim(jrR.Weibgu)
            jsR.Chart = VB.Trim(jrR.Chart)
            jsR.Yuhyung = VB.Trim(jrR.Yuhyung)
            jsR.Jinchal = VB.Trim(jrR.Jinchal)
            jsR.Dd = VB.Trim(jrR.Dd)
            jsR.Ymd = VB.Trim(jrR.Ymd)
            jsR.Dup = j
            ' Dots are removed from the code, so "AB.12" becomes "AB12".
            jsR.skCode = Replace(VB.Trim(usrDr.Item("필드5") & ""), ".", "")
            jsR.Symd = jsR.Ymd
            jsR.Kwamok = VB.Trim(usrDr.Item("필드10") & "")
            jsR.Sanghae = ""
            jsR.SpecialCode = VB.Trim(usrDr.Item("필드6") & "")
            jsR.Result = "1"
            jsR.Username = ""
            jsR.Part = "" : jsR.Js1 = "" : jsR.Js2 = "" : jsR.Js3 = ""
            jsR.docKind = jrR.Etc10
            jsR.docMeonheo = jrR.Etc11
            Call jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
            jsR = Nothing
        Next
        usrDt = Nothing
        Return True
    End Function
#End Region

#Region "jcDb관련"
    ''' <summary>
    ''' Splits the note text on backslashes and writes one jc record per non-blank piece. Blank
    ''' pieces do not advance Dup: "a\\b" yields Dup 1 for "a" and Dup 2 for "b". Always returns
    ''' True.
    ''' </summary>
    Private Function usrChamgoConv(ByVal msR As monthSelectRecord, ByVal ujR As usrJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByVal Chamgo As String) As Boolean
        Dim ckArry() As String, k As Integer, j As Integer = 0
        Dim jcR As New pelnodexCalculateStructure.clsCalculateStructure.jcRecord
        ckArry = Split(Chamgo, "\")
        For k = 0 To UBound(ckArry)
            ckArry(k) = GetStr(ckArry(k), 0)
            ' These remove the literal three-character texts "x0D"/"x0d" and "x0A"/"x0a", not
            ' control characters.
            ckArry(k) = Replace(Replace(ckArry(k), "x0D", ""), "x0d", "")
            ckArry(k) = Replace(Replace(ckArry(k), "x0A", ""), "x0a", "")
            If Trim(ckArry(k)) <> "" Then
                j += 1
                jcR.Initialize()
                jcR.jrAuto = jrR.Auto
                jcR.Saup = jrR.Saup
                jcR.Weibgu = jrR.Weibgu
                jcR.Chart = jrR.Chart
                jcR.Yuhyung = jrR.Yuhyung
                jcR.Jinchal = jrR.Jinchal
                jcR.Dd = Trim(jrR.Dd)
                jcR.Ymd = Trim(jrR.Ymd)
                jcR.Dup = j
                jcR.chGubun = "3" : jcR.spGubun = "" : jcR.spCode = ""
                jcR.ysCode = "" : jcR.jyDup = 0
                jcR.Chamgo = ckArry(k)
                jcR.Username = ""
                Call jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
                jcR = Nothing
            End If
        Next
        Return True
    End Function
#End Region

#Region "kbDb관련"
    ''' <summary>
    ''' kbR is passed ByRef, so the caller also receives the filled record. Returns False without
    ''' inserting when the value is zero.
    ''' </summary>
    Private Function usrGyobuConv(ByVal msR As monthSelectRecord, ByVal ujR As usrJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef kbR As pelnodexCalculateStructure.clsCalculateStructure.kbRecord) As Boolean
        Dim gyobuValue As Integer
        ' Only the last three characters count when the text is longer: "0001007" gives "007",
        ' which is 7. Non-numeric text makes CLng throw.
        If ujR.uGyobu.Length > 3 Then
            gyobuValue = CLng(VB.Right(ujR.uGyobu, 3))
        Else
            gyobuValue = CLng(ujR.uGyobu)
        End If
        If gyobuValue = 0 Then Return False
        kbR.Initialize()
        kbR.jrAuto = jrR.Auto
        kbR.Saup = jrR.Saup
        kbR.Weibgu = jrR.Weibgu
        kbR.Chart = jrR.Chart
        kbR.Yuhyung = jrR.Yuhyung
        kbR.Jinchal = jrR.Jinchal
        kbR.Dd = VB.Trim(jrR.Dd)
        kbR.Ymd = VB.Trim(jrR.Ymd)
        kbR.Gyobu = gyobuValue
        kbR.Gigan = ujR.uGigan
        kbR.Chongto = ujR.uChongto
        Call kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)
        Return True
    End Function
#End Region    'gyobuConvert

#Region "jyDb관련"
#Region "tewonTalmero"
    ''' <summary>
    ''' Dup is incremented before use, so a caller passing 4 gets this row as Dup 5 and keeps 5 for
    ''' its next row. The codes and the once-a-day, once-per-dose quantities are fixed, and only the
    ''' total days come from the visit.
    ''' </summary>
    Private Sub tewonTalmeroInsert(ByVal msR As monthSelectRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef Dup As Integer)
        Dim jyR As New pelnodexCalculateStructure.clsCalculateStructure.jyRecord
        Dup = Dup + 1
        jyR.Initialize()
        jyR.Auto = 0
        jyR.jrAuto = jrR.Auto
        jyR.Saup = jrR.Saup
        jyR.Weibgu = jrR.Weibgu
        jyR.Chart = jrR.Chart
        jyR.Yuhyung = jrR.Yuhyung
        jyR.Jinchal = jrR.Jinchal
        jyR.Dd = Trim(jrR.Dd)
        jyR.Ymd = Trim(jrR.Ymd)
        jyR.Dup = Dup
        jyR.ysCode = "퇴원약" : jyR.Myung = "퇴원약조제료"
        jyR.Wecode = "*" : jyR.hCode = "03" : jyR.mCode = "22"
        jyR.Ilto = 1
        jyR.Haesu = 1
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1                                       'htoyak
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"
        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11
        ' rIlto takes the sequence number, not a dose count.
        jyR.rIlto = jyR.Dup
        Call jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
        jyR = Nothing
    End Sub
#End Region    'tewonTalmero
#End Region    'jyDb관련

#Region "기타관련"
    ''' <summary>
    ''' Takes the newest jk price row dated on or before Ymd (descending order plus LIMIT 1).
    ''' Returns False, leaving the ByRef outputs untouched, when no such row exists.
    ''' </summary>
    Private Function ysSeek(ByVal ysCode As String, ByVal Ymd As String, ByVal Yuhyung As String, ByRef hCode As String, ByRef mCode As String, ByRef Wecode As String, ByRef Danga As Double, ByRef Gu As String) As Boolean
        Dim sqlStr As String, ysDt As DataTable
        sqlStr = " SELECT ys_hmcode, ys_yewe, jk_bodanga, jk_jbdanga, jk_ildanga FROM ys, jk "
        sqlStr = sqlStr & " WHERE ys_code = jk_code "
        sqlStr = sqlStr & " AND ys_code = '" & sqlEscapeText(ysCode) & "' "
        sqlStr = sqlStr & " AND jk_ymd <= '" & sqlEscapeText(Ymd) & "' "
        sqlStr = sqlStr & " ORDER BY jk_ymd DESC "
        sqlStr = sqlStr & " LIMIT 1 "
        ysDt = My_SELECT(myCon, sqlStr, WSREC.DBDir)
        If ysDt.Rows.Count < 1 Then
            ysDt = Nothing : Return False
        End If
        ' ys_hmcode is split by position: "0322" gives hCode "03" and mCode "22".
        hCode = VB.Left(VB.Trim(ysDt.Rows(0).Item("ys_hmCode") & ""), 2)
        mCode = VB.Mid(VB.Trim(ysDt.Rows(0).Item("ys_hmCode") & ""), 3, 2)
        Wecode = VB.Trim(ysDt.Rows(0).Item("ys_yewe") & "")
        Danga = 0
        ' The default price is the insured price. Type "06" switches to the general price and "07"
        ' to the other price column, and Gu "2" is checked last, so it overrides both with the
        ' general price. A non-numeric column leaves 0. CSng passes each price through single
        ' precision.
        If IsNumeric(ysDt.Rows(0).Item("jk_bodanga") & "") = True Then Danga = CSng(ysDt.Rows(0).Item("jk_bodanga"))
        If VB.Trim(Yuhyung) = "06" Then
            Danga = 0
            If IsNumeric(ysDt.Rows(0).Item("jk_ildanga") & "") = True Then Danga = CSng(ysDt.Rows(0).Item("jk_ildanga"))
        End If
        If VB.Trim(Yuhyung) = "07" Then
            Danga = 0
            If IsNumeric(ysDt.Rows(0).Item("jk_jbdanga") & "") = True Then Danga = CSng(ysDt.Rows(0).Item("jk_jbdanga"))
        End If
        If VB.Trim(Gu) = "2" Then
            Danga = 0
            If IsNumeric(ysDt.Rows(0).Item("jk_ildanga") & "") = True Then Danga = CSng(ysDt.Rows(0).Item("jk_ildanga"))
        End If
        ysDt = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Finds the earliest existing price row dated on or after Jkymd, copies it, and inserts it
    ''' again under Jkymd with the given prices. When no such row exists, nothing is inserted.
    ''' </summary>
    Private Sub jkAddInsert(ByVal ysCode As String, ByVal Jkymd As String, ByVal yCode As String, ByVal Yakgu As String, ByVal usrGasan As String, ByVal boDanga As Double, ByVal jbDanga As Double, ByVal ilDanga As Double)
        Dim jkDt As DataTable, sqlStr As String, jkR As New pelnodexModComRecord.modComRecord.JkRecord
        sqlStr = " SELECT * FROM jk "
        sqlStr = sqlStr & " WHERE jk_code = '" & sqlEscapeText(ysCode) & "' "
        sqlStr = sqlStr & " AND jk_ymd >= '" & sqlEscapeText(Jkymd) & "' "
        sqlStr = sqlStr & " ORDER BY jk_ymd ASC "
        sqlStr = sqlStr & " LIMIT 1 "
        jkDt = My_SELECT(myCon, sqlStr, WSREC.DBDir)
        If jkDt.Rows.Count < 1 Then
            jkDt = Nothing : Exit Sub
        End If
        jkR = jkReadFromDr(jkDt.Rows(0))
        jkR.Ymd = Jkymd
        jkR.BoDanga = boDanga : jkR.jbDanga = jbDanga : jkR.ilDanga = ilDanga
        ' A zero price is derived from a percentage held in WSREC: characters 1-3 normally,
        ' characters 4-6 when usrGasan is "2". Example: with "110120" and boDanga 1000 the result
        ' is 1100, or 1200 for usrGasan "2".
        If jbDanga = 0 Then
            If VB.Trim(usrGasan) = "2" Then
                jkR.jbDanga = boDanga * (VB.Mid(WSREC.JaboPer, 4, 3) / 100)
            Else
                jkR.jbDanga = boDanga * (VB.Left(WSREC.JaboPer, 3) / 100)
            End If
        End If
        If ilDanga = 0 Then
            If VB.Trim(usrGasan) = "2" Then
                jkR.ilDanga = boDanga * (VB.Mid(WSREC.IlbanPer, 4, 3) / 100)
            Else
                jkR.ilDanga = boDanga * (VB.Left(WSREC.IlbanPer, 3) / 100)
            End If
        End If
        jkR.Tejang = 0 : jkR.Dur = "" : jkR.Age = "" : jkR.AgeDanwi = "" : jkR.BoKDanga = 0
        ' This is a string comparison, so "3" to "9" pass but "10" does not.
        If VB.Trim(Yakgu) > "2" And VB.Trim(jkR.yCode) <> "" Then
            yakgaSeekFromJk(jkR.yCode, jkR.Ymd, jkR.Tejang, jkR.Dur, jkR.Age, jkR.AgeDanwi, jkR.BoKDanga)
        End If
        Call jkTableInsert(jkR)
        jkDt = Nothing : jkR = Nothing
    End Sub

    ''' <summary>
    ''' Counts the "1" characters in the pattern: "1010" gives 2, and an empty pattern gives 0.
    ''' </summary>
    Private Function yongbupHaesuSeek(ByVal Yongbup As String) As Integer
        Dim H As Integer, ccH As Integer = 0
        For H = 1 To Len(Yongbup)
            If Mid(Yongbup, H, 1) = "1" Then ccH = ccH + 1
        Next H
        yongbupHaesuSeek = ccH
    End Function

    ''' <summary>
    ''' A nonzero count from the usage pattern wins. Otherwise, forms coded LQ, SS or SY at
    ''' characters 8-9 of Sungbun take 1. Other forms take 3 if the daily total is divisible by 3,
    ''' else 2 if divisible by 2, else 1. Example: 6 gives 3 because 3 is tested first, 4 gives 2,
    ''' and 5 gives 1.
    ''' </summary>
    Private Function yHaesuSeek(ByVal Sungbun As String, ByVal Ilto As Double, ByVal Yongbup As String) As Integer
        Dim Gubun As String, Haesu As Integer
        Dim pNum As Integer = 0
        If Trim(Yongbup) <> "" Then pNum = yongbupHaesuSeek(Yongbup)
        If pNum = 0 Then
            Gubun = UCase(Mid(Sungbun, 8, 2))
            If Gubun = "LQ" OrElse Gubun = "SS" OrElse Gubun = "SY" Then yHaesuSeek = 1 : Exit Function
            If myMod(Ilto, 3) = 0 Then
                Haesu = 3
            ElseIf myMod(Ilto, 2) = 0 Then
                Haesu = 2
            Else
                Haesu = 1
            End If
            yHaesuSeek = Haesu
        Else
            yHaesuSeek = pNum
        End If
    End Function

    ''' <summary>
    ''' Appending "" turns Nothing into an empty string. Backslashes are doubled before quotes:
    ''' "it's\a" becomes "it''s\\a".
    ''' </summary>
    Private Function sqlEscapeText(ByVal textValue As String) As String
        sqlEscapeText = Replace(Replace(textValue & "", "\", "\\"), "'", "''")
    End Function

#End Region

End Class
