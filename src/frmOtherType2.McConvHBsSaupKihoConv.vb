' Converts three kinds of reference data read from an Oracle connection: grouped codes with their
' items, rooms with their wards, and workplace codes. Each conversion reads rows with or_Select,
' fills one reusable record per row and passes it to an insert helper. Before inserting, each one
' calls TableExist on its target tables. Each loop calls Application.DoEvents and updates
' motherForm's progress bar and sub label per row, and shows a message box at the end or when no
' source rows exist. monthSelectRecordSetting prepares a monthSelectRecord for one year-month: its
' date range, clipped to selR.Symd and selR.Eymd, and its per-month table names.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient
Imports pelnodexModCommon.modCommon
Imports pelnodexCalculateStructure.calcModule
Imports pelnodexModComRecord.modComRecord

Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Writes one hmc record for each bas510t row whose codetype1 is not '1', in macode order.
    ''' Under each one it writes one hmce record for each bas525t row whose grpcode equals that
    ''' macode.
    ''' </summary>
    Private Sub mcConvH(ByVal orCon As OracleClient.OracleConnection) '한방묶음
        Dim l_Rtn As DataTable
        Dim mainSql As String
        Dim l_Rtn2 As DataTable
        Dim subSql As String
        ' mcR and mceR are reused for every row, so Initialize is called before each fill to clear
        ' the previous row's values.
        Dim mcR As mcRecord = New mcRecord
        Dim mceR As mceRecord = New mceRecord
        Dim wdCode As String
        Dim totCnt, retCnt, rowCnt As Integer

        rowCnt = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' hmcc is prepared here along with hmc and hmce, although this method writes only to hmc
        ' and hmce.
        TableExist(myCon, "", WSREC.DBDir, "hmc", True)
        TableExist(myCon, "", WSREC.DBDir, "hmcc", True)
        TableExist(myCon, "", WSREC.DBDir, "hmce", True)

        mainSql = " SELECT * FROM bas510t "
        mainSql = mainSql & " WHERE codetype1 <> '1' "
        mainSql = mainSql & " ORDER BY macode ASC "

        l_Rtn = or_Select(orCon, mainSql)

        If l_Rtn.Rows.Count < 1 Then
            MsgBox("변환할 한방 묶음이 없습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
            l_Rtn = Nothing
            Exit Sub
        End If

        totCnt = l_Rtn.Rows.Count
        retCnt = 0

        For Each dRow As DataRow In l_Rtn.Rows
            Application.DoEvents()

            retCnt = retCnt + 1

            wdCode = Trim(dRow("macode") & "")
            mcR.Initialize()

            mcR.Code = wdCode
            ' Every converted group gets the same fixed Jinchal "00", HmCode "99" and grpCheck
            ' "0".
            mcR.Jinchal = "00"
            mcR.HmCode = "99"
            mcR.Myung = GetStr(Trim(dRow("makorname") & ""), 0)
            mcR.grpCheck = "0"
            Call hmcTableInsert(mcR)

            ' Resetting rowCnt per group makes Dup number the detail rows 1, 2, 3… within each
            ' group.
            rowCnt = 0

            subSql = " SELECT * FROM bas525t "
            ' Doubling single quotes lets a code that contains an apostrophe sit inside the SQL
            ' string literal.
            subSql = subSql & " WHERE grpcode = '" & wdCode.Replace("'", "''") & "' "

            l_Rtn2 = or_Select(orCon, subSql)

            If l_Rtn2.Rows.Count < 1 Then
                l_Rtn2 = Nothing
            Else
                For Each dRow2 As DataRow In l_Rtn2.Rows
                    Application.DoEvents()

                    rowCnt = rowCnt + 1

                    mceR.Initialize()

                    mceR.Code = mcR.Code
                    mceR.Index = "A"
                    mceR.Dup = rowCnt

                    mceR.ysCode = friposCodeSeek(Trim(dRow2("maCode") & ""))
                    ' ilto starts as "1" and is replaced only by a numeric maqty, kept fractional
                    ' through CSng (for example "2.5" gives 2.5). A numeric maday is truncated by
                    ' Int ("7.9" gives 7).
                    mceR.ilto = "1"
                    If IsNumeric(Trim(dRow2("maqty") & "")) Then
                        mceR.ilto = CSng(Trim(dRow2("maqty") & ""))
                    End If
                    mceR.chongto = "1"
                    If IsNumeric(Trim(dRow2("maday") & "")) Then
                        mceR.chongto = Int(Trim(dRow2("maday") & ""))
                    End If
                    mceR.Haesu = "1"

                    ' A numeric maqty of 0 is forced back to 1. A zero maday is not corrected, so
                    ' chongto can still be 0.
                    If Val(mceR.ilto) = 0 Then mceR.ilto = 1
                    If Val(mceR.Haesu) = 0 Then mceR.Haesu = 1

                    ' Each of point1 to point3 is mapped separately through hyCodeSeek, using the
                    ' same Oracle connection.
                    mceR.Hyul1 = hyCodeSeek(orCon, Trim(dRow2("point1") & ""))
                    mceR.Hyul2 = hyCodeSeek(orCon, Trim(dRow2("point2") & ""))
                    mceR.Hyul3 = hyCodeSeek(orCon, Trim(dRow2("point3") & ""))

                    motherForm.lblInfoSub.Text = "묶음코드변환 (" & retCnt & "/" & totCnt & ")  " & _
                                                 "=> 묶음코드:" & mcR.Code & " 묶음명칭:" & mcR.Myung & " " & _
                                                 "약수가코드:" & mceR.ysCode

                    Call hmceTableInsert(mceR)
                Next
                l_Rtn2 = Nothing
            End If

            With motherForm.barSub
                ' CLng rounds the ratio. For example, 1 of 3 gives 33.3 and then 33, and 2 of 3
                ' gives 66.7 and then 67.
                .Value = CLng(retCnt / totCnt * 100)
                .Text = .Value & " %"
            End With

        Next

        l_Rtn = Nothing

        MsgBox("한방묶음코드 변환이 완료되었습니다.!!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Builds the ward-level bsbase entry. stationName is the first character of Dong followed by
    ''' "병동", so Dong "300" gives "3병동".
    ''' </summary>
    Private Sub bsBaseAdd(ByVal Dong As String) '병실코드
        Call bsBaseTableInsert(New bsBaseRecord With {.Index = "0", .Station = Dong, .Dup = 0, .Ward = "", .stationName = Microsoft.VisualBasic.Left(Dong, 1) & "병동", .wardName = "", _
                                                      .Etc1 = "", .Etc2 = "", .Etc3 = ""})
    End Sub

    ''' <summary>
    ''' Writes one bs record per bas150t row, ordered by ward and then room, and adds a bsbase entry
    ''' whenever the ward changes.
    ''' </summary>
    Private Sub bsConv(ByVal orCon As OracleClient.OracleConnection) '병실코드
        Dim l_Rtn As DataTable
        Dim mainSql As String
        Dim totCnt As Integer
        Dim retCnt As Integer
        Dim bsR As bsRecord = New bsRecord
        Dim tempDong As String

        tempDong = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "bs", True)
        TableExist(myCon, "", WSREC.DBDir, "bsbase", True)

        mainSql = " SELECT * FROM bas150t "
        mainSql = mainSql & " ORDER BY wardcode ASC, roomcode ASC "

        l_Rtn = or_Select(orCon, mainSql)

        If l_Rtn.Rows.Count < 1 Then
            MsgBox("병실 자료가 없습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
            l_Rtn = Nothing
            Exit Sub
        End If

        totCnt = l_Rtn.Rows.Count
        retCnt = 0

        For Each dRow As DataRow In l_Rtn.Rows
            Application.DoEvents()

            retCnt = retCnt + 1

            bsR.Initialize()

            ' Val removes leading zeros before "00" is appended, so wardcode "03" gives "300". A
            ' non-numeric wardcode gives "000".
            bsR.Dong = Val(Trim(dRow("wardcode") & "")) & "00"
            bsR.Sil = Trim(dRow("roomcode") & "")
            ' Numeric room codes are zero-padded to four digits ("12" gives "0012"). Other room
            ' codes keep their trimmed text.
            If IsNumeric(bsR.Sil) Then
                bsR.Sil = Format(Val(bsR.Sil), "0000")
            End If
            bsR.Symd = "19950101"
            bsR.Eymd = "99991231"
            bsR.Bed = dRow("realbed")
            bsR.Sex = ""
            bsR.Chamgo = ""
            bsR.Username = ""
            bsR.Gubun = ""
            bsR.Yewe = ""
            bsR.ysCode = ""
            bsR.Etc1 = ""
            bsR.Etc2 = ""
            bsR.Etc3 = ""

            motherForm.lblInfoSub.Text = "병실자료 변환 (" & retCnt & "/" & totCnt & ")" & _
                                         " => 병동:" & bsR.Dong & " 병실:" & bsR.Sil

            ' bsBaseAdd runs only when Dong differs from the previous row's Dong. Because of the
            ' sort order, each run of rows in one ward normally produces a single bsbase entry.
            If Trim(tempDong) <> Trim(bsR.Dong) Then
                Call bsBaseAdd(bsR.Dong)
                tempDong = bsR.Dong
            End If

            Call bsTableInsert(bsR)

            With motherForm.barSub
                .Value = CLng(retCnt / totCnt * 100)
                .Text = .Value & " %"
            End With
        Next

        l_Rtn = Nothing

        MsgBox("병실변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Converts bas080t rows into jh workplace records. There is no ORDER BY, so insert order
    ''' follows whatever the source returns.
    ''' </summary>
    Private Sub saupKihoConv(ByVal orCon As OracleClient.OracleConnection)
        Dim l_Rtn As DataTable
        Dim mainSql As String
        Dim totCnt As Integer
        Dim retCnt As Integer

        Dim jhR As jhRecord = New jhRecord
        Dim tempStr As String

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "jh", True)

        mainSql = " SELECT * FROM bas080t "

        l_Rtn = or_Select(orCon, mainSql)

        If l_Rtn.Rows.Count < 1 Then
            MsgBox("사업장기호 자료가 없습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
            l_Rtn = Nothing
            Exit Sub
        End If

        totCnt = l_Rtn.Rows.Count
        retCnt = 0

        For Each dRow As DataRow In l_Rtn.Rows
            Application.DoEvents()

            retCnt = retCnt + 1

            jhR.Initialize()

            jhR.saupKiho = Trim(dRow("asscode") & "")
            jhR.saupMyung = SqlStr(Trim(dRow("assname") & ""), 0)
            tempStr = Trim(dRow("section") & "")

            ' The workplace type comes only from the section column; the other three arguments are
            ' passed as empty strings.
            jhR.Yuhyung = friposYuhyungSeek(tempStr, "", "", "")
            jhR.Hal = ""
            jhR.Username = ""
            jhR.Fax = ""
            jhR.Etc1 = ""
            jhR.Etc2 = ""
            jhR.Etc3 = ""

            motherForm.lblInfoSub.Text = "사업장기호 자료변환 (" & retCnt & "/" & totCnt & ")" & _
                                         " => 사업기호:" & jhR.saupKiho & _
                                         " 사업명칭:" & jhR.saupMyung

            ' Rows with a blank type are skipped. Type "05" is inserted only when saupKiho is
            ' exactly 7 characters: "05" with "1234567" is inserted, "05" with "12345" is not.
            ' Skipped rows still advance the progress bar.
            If Trim(jhR.Yuhyung) <> "" Then
                If Not (Trim(jhR.Yuhyung) = "05" And Not jhR.saupKiho.Length = 7) Then
                    Call jhTableInsert(jhR)
                End If
            End If

            With motherForm.barSub
                .Value = CLng(retCnt / totCnt * 100)
                .Text = .Value & " %"
            End With
        Next

        l_Rtn = Nothing

        MsgBox("변환이 완료되었습니다.!!", vbInformation + vbOKOnly, "예 시 회 사 (주)")
    End Sub

    ''' <summary>
    ''' Fills msR for the month Ym, given as YYYYMM. Fymd is selR.Symd when Ym is the start month of
    ''' selR, otherwise Ym &amp; "01". Lymd is selR.Eymd when Ym is the end month, otherwise Ym
    ''' followed by NalsuGaesan2(year, month).
    ''' </summary>
    Private Function monthSelectRecordSetting(ByRef msR As monthSelectRecord, ByVal Ym As String, ByVal hanGubun As String) As Boolean
        Dim dbKind As String

        msR.Initialize()

        msR.Ym = Ym

        If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Symd, 6)) Then
            msR.Fymd = selR.Symd
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Lymd = selR.Eymd
            Else
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        Else
            If Trim(Ym) = Trim(Microsoft.VisualBasic.Left(selR.Eymd, 6)) Then
                msR.Fymd = Ym & "01"
                msR.Lymd = selR.Eymd
            Else
                msR.Fymd = Ym & "01"
                msR.Lymd = Ym & NalsuGaesan2(Val(Microsoft.VisualBasic.Left(Ym, 4)), Val(Mid(Ym, 5, 2)))
            End If
        End If

        ' All seven per-month table names share the Ym suffix, so every call for the same month
        ' targets the same set of tables.
        msR.jrTable = "jr" & Ym
        msR.jcTable = "jc" & Ym
        msR.jnTable = "jn" & Ym
        msR.jsTable = "js" & Ym
        msR.jyTable = "jy" & Ym
        msR.kbTable = "kb" & Ym
        msR.syTable = "sy" & Ym

        ' hanGubun "1" selects MisDir with kind "hjinryo". Any other value selects JinryoDir with
        ' kind "jinryo". In both cases selR.Saup is appended to form the database name.
        If Trim(hanGubun) = "1" Then
            msR.jinryoDbName = WSREC.MisDir & selR.Saup
            dbKind = "hjinryo"
        Else
            msR.jinryoDbName = WSREC.JinryoDir & selR.Saup
            dbKind = "jinryo"
        End If

        TableExist(myCon, dbKind, msR.jinryoDbName, msR.jrTable, True)
        TableExist(myCon, dbKind, msR.jinryoDbName, msR.jcTable, True)
        TableExist(myCon, dbKind, msR.jinryoDbName, msR.jnTable, True)
        TableExist(myCon, dbKind, msR.jinryoDbName, msR.jsTable, True)
        TableExist(myCon, dbKind, msR.jinryoDbName, msR.jyTable, True)
        TableExist(myCon, dbKind, msR.jinryoDbName, msR.kbTable, True)
        TableExist(myCon, dbKind, msR.jinryoDbName, msR.syTable, True)

        ' The function returns True on every path, so callers get no failure signal from it.
        monthSelectRecordSetting = True
    End Function
End Class
