' Copies bundle definitions and herbal drug-price codes from Oracle tables into local tables,
' reporting progress on the parent form's bar and labels. mcConv writes one mc row per bas040t
' bundle and one numbered mce row for each of its bas055t members. yakSugaConvH writes one hys row
' per bas510t code and one or more hjk price rows from fyaksuga history. It then writes an hyj row
' built from the hys record and the last hjk record. Both conversions reset the progress display
' and pass their target table names to TableExist before reading any source rows.
Option Explicit On

Imports MySql.Data.MySqlClient
Imports System.Data.OracleClient

Imports pelnodexCalculateStructure.modCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord


Partial Public Class frmOtherType2
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Reads bundles ordered by macode and, for each one, inserts the header first and then its
    ''' member lines, so every mce row follows the mc row with the same code.
    ''' </summary>
    Private Sub mcConv(orCon As OracleConnection)
        Dim mccTable As DataTable
        Dim selectQuery As String
        Dim dupQuery As String
        Dim dupTable As DataTable

        Dim dupRow As DataRow

        Dim mcRec As mcRecord
        mcRec = Nothing

        Dim mceRec As mceRecord
        mceRec = Nothing

        Dim mcCode As String

        Dim recCount As Integer
        Dim tmpRecCount As Integer

        Dim dup As Integer = 0

        ' Clears the shared progress bar and labels so a previous conversion's values are not
        ' shown during this run.
        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "mc", True)
        TableExist(myCon, "", WSREC.DBDir, "mcc", True)
        TableExist(myCon, "", WSREC.DBDir, "mce", True)

        ' In SQL a NULL codetype1 does not satisfy <> '1', so rows with no codetype1 are left out
        ' as well as those equal to '1'.
        selectQuery = " SELECT * FROM bas040t "
        selectQuery = selectQuery & " WHERE codetype1 <> '1' "
        selectQuery = selectQuery & " ORDER BY macode ASC "
        mccTable = or_Select(orCon, selectQuery)

        ' With no source rows the method shows a message and returns before writing any header or
        ' detail row.
        If mccTable.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "예 제 회 사 (주)")
            mccTable = Nothing
            Exit Sub
        End If

        recCount = mccTable.Rows.Count
        tmpRecCount = 0

        For Each cMccRow As DataRow In mccTable.Rows
            System.Windows.Forms.Application.DoEvents()
            tmpRecCount = tmpRecCount + 1

            ' Appending "" turns a DBNull column value into an empty string before Trim.
            mcCode = Trim(cMccRow.Item("macode") & "")

            ' The same record variable serves every row, so Initialize clears values left from the
            ' previous bundle before the fields are set.
            mcRec.Initialize()

            mcRec.Code = mcCode
            mcRec.Jinchal = "00"
            mcRec.HmCode = "99"
            mcRec.Myung = GetStr(Trim(cMccRow.Item("makorname") & ""), 0)
            mcRec.grpCheck = "0"

            mcTableInsert(mcRec)

            ' The counter restarts for each bundle, so member lines are numbered 1, 2, 3… within
            ' each bundle code.
            dup = 0

            dupQuery = " SELECT * FROM bas055t "
            ' Single quotes in the code are doubled so the value stays inside the SQL string
            ' literal.
            dupQuery = dupQuery & " WHERE grpcode = '" & Replace(mcCode, "'", "''") & "' "
            dupTable = or_Select(orCon, dupQuery)

            If dupTable.Rows.Count < 1 Then
                dupTable = Nothing
            Else

                For Each dupRow In dupTable.Rows
                    System.Windows.Forms.Application.DoEvents()
                    dup = dup + 1

                    mceRec.Initialize()

                    mceRec.Code = mcRec.Code
                    mceRec.Index = "A"
                    mceRec.Dup = dup
                    mceRec.ysCode = friposCodeSeek(Trim(dupRow.Item("maCode") & ""))
                    ' Each numeric field starts at a default of 1 and is replaced only when the
                    ' column parses as a number. For example, maqty "0.5" gives 0.5, while "abc"
                    ' keeps 1.
                    mceRec.ilto = "1"

                    If IsNumeric(Trim(dupRow.Item("maqty") & "")) Then
                        mceRec.ilto = CSng(Trim(dupRow.Item("maqty") & ""))
                    End If

                    mceRec.chongto = "1"

                    If IsNumeric(Trim(dupRow.Item("maday") & "")) Then
                        ' Int rounds down, so a maday of "2.7" is stored as 2.
                        mceRec.chongto = Int(Trim(dupRow.Item("maday") & ""))
                    End If

                    mceRec.Haesu = "1"
                    If IsNumeric(Trim(dupRow.Item("macnt") & "")) Then
                        mceRec.Haesu = Int(Trim(dupRow.Item("macnt") & ""))
                    End If

                    ' Only quantity and count are checked for zero, and a zero in either becomes
                    ' 1. A chongto of 0 from maday is kept.
                    If Val(mceRec.ilto) = 0 Then mceRec.ilto = 1
                    If Val(mceRec.Haesu) = 0 Then mceRec.Haesu = 1

                    motherForm.lblInfoSub.Text = "묶음코드변환 (" & tmpRecCount & "/" & recCount & ")  => " & "묶음코드:" & mcRec.Code & " 묶음명칭:" & mcRec.Myung & " 약수가코드:" & mceRec.ysCode

                    mceTableInsert(mceRec)

                Next

                dupTable = Nothing
            End If

            ' The bar advances once per bundle, not per member line. For example, 3 of 8 gives
            ' 37.5, which CLng rounds to 38.
            motherForm.barSub.Value = CLng((tmpRecCount / recCount) * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"

        Next

        mccTable = Nothing

        MsgBox("묶음코드변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 제 회 사 (주)")

    End Sub

    ''' <summary>
    ''' For each bas510t code it builds an hys record, refreshes the temp table, writes hjk price
    ''' rows, and then writes one hyj row.
    ''' </summary>
    Private Sub yakSugaConvH(orCon As OracleConnection)

        Dim codeTable As DataTable
        Dim selectQuery As String

        Dim recCount As Integer
        Dim tmpRecCount As Integer

        Dim hysRec As hysRecord
        hysRec = Nothing
        Dim hjkRec As hjkRecord
        hjkRec = Nothing

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        TableExist(myCon, "", WSREC.DBDir, "hys", True)
        TableExist(myCon, "", WSREC.DBDir, "hjk", True)
        TableExist(myCon, "", WSREC.DBDir, "hyj", True)

        ' The temp table is created once here, then emptied and refilled for every code inside the
        ' loop.
        Call tempTableCreate()

        ' The filter takes codetype1 equal to '1' or NULL and a codeflag string greater than 'B'.
        ' Because of SQL NULL rules, rows whose incomeflag is NULL fail the <> '52' test and are
        ' dropped.
        selectQuery = " SELECT * FROM bas510t "
        selectQuery = selectQuery & " WHERE ( codetype1 = '1' OR codetype1 IS NULL ) "
        selectQuery = selectQuery & " AND codeflag > 'B' "
        selectQuery = selectQuery & " AND incomeflag <> '52' "
        selectQuery = selectQuery & " ORDER BY macode ASC "
        codeTable = or_Select(orCon, selectQuery)

        ' Unlike mcConv, an empty result ends the method without any message.
        If codeTable.Rows.Count < 1 Then
            codeTable = Nothing
            Exit Sub
        End If

        recCount = codeTable.Rows.Count
        tmpRecCount = 0

        For Each codeRow As DataRow In codeTable.Rows
            System.Windows.Forms.Application.DoEvents()
            tmpRecCount = tmpRecCount + 1

            Dim maCode As String
            Dim mbCode As String
            Dim mark As String
            Dim bilClsFlag As String


            Dim gubun As String

            maCode = Trim(codeRow.Item("maCode") & "")
            ' The standard code is used when present; a blank stdrdcode falls back to edpscode.
            mbCode = Trim(codeRow.Item("stdrdcode") & "")
            If Trim(mbCode) = "" Then
                mbCode = Trim(codeRow.Item("edpscode") & "")
            End If


            bilClsFlag = Trim(codeRow.Item("bilClsFlag") & "")

            hysRec.Initialize()

            hysRec.Code = friposCodeSeek(maCode)
            hysRec.Yakgu = friposHYakguSeek(Trim(codeRow.Item("codeflag") & ""))
            hysRec.hmCode = hmCodeSeek(bilClsFlag, Trim(codeRow.Item("actCode") & ""))

            ' Rows whose hmCode lookup comes back blank are skipped entirely. No hys, hjk or hyj
            ' row is written for them, and the progress bar is not updated on that pass.
            If Trim(hysRec.hmCode) = "" Then Continue For

            hysRec.sutakGu = ""
            hysRec.Yoyangno = ""
            hysRec.Bunryu = ""
            hysRec.Danwi = ""
            hysRec.DCode = ""
            hysRec.Ilto = 1
            hysRec.Haesu = 1
            hysRec.Day = 1
            ' Only codes whose hmCode starts with "03" get buCode "01"; all others keep the value
            ' Initialize gave them.
            gubun = Microsoft.VisualBasic.Left(hysRec.hmCode, 2)

            If gubun = "03" Then
                hysRec.buCode = "01"
            End If
            hysRec.skCode = ""
            hysRec.Yewe = "*"
            hysRec.gmCode = ""
            hysRec.Amp = ""
            hysRec.DayCheck = 0
            hysRec.HaesuCheck = 0
            hysRec.Yongbup = ""
            hysRec.Jobang = ""
            hysRec.Chamgo = ""
            hysRec.Sungbun = ""
            hysRec.Username = ""
            hysRec.Minwg = 0
            hysRec.Maxwg = 0
            hysRec.Addwg = 0
            hysRec.MinIlto = 0
            hysRec.AddIlto = 0
            hysRec.WeChk = ""
            hysRec.Etc1 = ""
            hysRec.Etc2 = ""
            hysRec.Etc3 = "000"
            hysRec.Jinchal = ""
            hysRec.MaxIlto = 0
            hysRec.Etc4 = ""
            hysRec.Etc5 = ""
            hysRec.Jungji = Trim(codeRow.Item("endDate") & "")

            hysTableInsert(hysRec)

            motherForm.lblInfoSub.Text = "약수가 변환 => 약수가코드:" & hysRec.Code & " 약수가명칭:" & Trim(codeRow.Item("makorname") & "")

            ' The temp table is cleared before each code, so it holds only the bas515t rows for
            ' the current code.
            Call tmpTableDelete()
            Call tempAdd(orCon, hysRec.Code, Trim(codeRow.Item("maCode") & ""), "bas515t")

            '-------금액--------------------------------------
            Dim sQuery As String
            Dim sTable As DataTable

            sQuery = " SELECT * FROM fyaksuga "
            ' Backslashes are doubled for the MySQL literal and quotes are doubled, so the code
            ' A'B\ becomes A''B\\.
            sQuery = sQuery & " WHERE fy_yscode = '" & Replace(Replace(hysRec.Code, "\", "\\"), "'", "''") & "' "
            ' The outer query has already run, so selectQuery can be reused for the price lookup.
            selectQuery = sQuery
            selectQuery = selectQuery & " ORDER BY fy_ymd ASC "

            ' Ascending date order lets the carry-forward below move from the oldest price to the
            ' newest.
            sTable = My_SELECT(myCon, selectQuery, "test")

            ' With no price history, one hjk row is written using bas510t's startDate, with every
            ' price set to 0.
            If sTable.Rows.Count < 1 Then

                hjkRec.Initialize()
                hjkRec.Code = Trim(hysRec.Code)
                hjkRec.Ymd = Trim(codeRow.Item("startDate") & "")
                mark = Trim(codeRow.Item("priceflag") & "")
                hjkRec.yCode = mbCode

                hjkRec.korMyung = GetStr(Trim(codeRow.Item("makorname") & ""), 0)
                hjkRec.engMyung = Trim(hjkRec.korMyung)
                hjkRec.boGu = "0"
                hjkRec.jbGu = "0"
                hjkRec.sjGu = "0"
                hjkRec.boGasan = Trim(codeRow.Item("codetype2") & "")
                hjkRec.jbGasan = Trim(codeRow.Item("codetype2") & "")
                hjkRec.sjGasan = Trim(codeRow.Item("codetype2") & "")

                ' A blank codetype2 sets all three gasan fields to "1".
                If Trim(hjkRec.boGasan) = "" Then
                    hjkRec.boGasan = "1"
                    hjkRec.jbGasan = "1"
                    hjkRec.sjGasan = "1"
                End If

                ' priceflag "2" maps to gu "3", "3" maps to "4", and anything else stays "0". This
                ' branch does not treat "8" like "2", unlike the history branch.
                Select Case mark
                    Case "2"
                        hjkRec.boGu = "3"
                        hjkRec.jbGu = "3"
                        hjkRec.sjGu = "3"
                    Case "3"
                        hjkRec.boGu = "4"
                        hjkRec.jbGu = "4"
                        hjkRec.sjGu = "4"

                End Select

                hjkRec.GhCheck = ""
                hjkRec.SmCheck = ""
                hjkRec.NaiCheck = ""
                hjkRec.XrayCheck = ""
                hjkRec.MaCheck = ""
                hjkRec.yCodeCheck = ""
                hjkRec.BoDanga = 0
                hjkRec.BoKDanga = 0
                hjkRec.BoSDanga = 0
                hjkRec.jbDanga = 0
                hjkRec.JbKDanga = 0
                hjkRec.JbSDanga = 0
                hjkRec.IlDanga = 0
                hjkRec.NoinCheck = ""

                hjkRec.Extend = ""
                hjkRec.Daeche = ""
                hjkRec.Username = ""
                hjkRec.AddPct = "0"
                hjkRec.MinusPct = "0"

                hjkRec.Etc1 = ""
                hjkRec.Etc2 = ""
                hjkRec.Etc3 = ""
                hjkRec.Dur = ""
                hjkRec.Age = ""
                hjkRec.ageDanwi = ""
                hjkRec.Tejang = 0

                hjkTableInsert(hjkRec)

            Else

                Dim priceYmd As String

                Dim lastBoDanga As String
                Dim lastJbDanga As String
                Dim lastIlDanga As String
                Dim boDanga As String
                Dim jbDanga As String
                Dim ilDanga As String


                ' The carried values start at 0, so the first history row has nothing to inherit.
                lastBoDanga = 0
                lastJbDanga = 0
                lastIlDanga = 0


                For Each priceRow As DataRow In sTable.Rows

                    priceYmd = Trim(priceRow.Item("fy_ymd") & "")
                    boDanga = priceRow.Item("fy_bodanga")
                    ilDanga = priceRow.Item("fy_ildanga")
                    jbDanga = priceRow.Item("fy_jbdanga")

                    ' A zero price takes the previous row's nonzero value. For example, with rows
                    ' (bo 100, jb 0, il 0) then (bo 0, jb 0, il 0), the first row gets jb and il
                    ' of 100 from bo, and the second row inherits 100 for all three.
                    If Val(boDanga) = 0 And Val(lastBoDanga) <> 0 Then boDanga = lastBoDanga
                    If Val(jbDanga) = 0 And Val(lastJbDanga) <> 0 Then jbDanga = lastJbDanga
                    If Val(ilDanga) = 0 And Val(lastIlDanga) <> 0 Then ilDanga = lastIlDanga

                    If Trim(jbDanga) = 0 Then jbDanga = boDanga
                    If Trim(ilDanga) = 0 Then ilDanga = boDanga
                    ' Yakgu "1" overrides the fallbacks and makes the jb and il prices equal to
                    ' bo.
                    If Trim(hysRec.Yakgu) = "1" Then
                        jbDanga = boDanga
                        ilDanga = boDanga
                    End If

                    ' The values are saved after all fallbacks, so the next row inherits the final
                    ' prices rather than the raw column values.
                    lastBoDanga = boDanga
                    lastJbDanga = jbDanga
                    lastIlDanga = ilDanga

                    hjkRec.Initialize()
                    hjkRec.Code = Trim(hysRec.Code)
                    hjkRec.Ymd = Trim(priceYmd)

                    hjkRec.yCode = mbCode

                    hjkRec.korMyung = GetStr(Trim(codeRow.Item("makorname") & ""), 0)
                    hjkRec.engMyung = Trim(hjkRec.korMyung)
                    hjkRec.boGu = "0"
                    hjkRec.jbGu = "0"
                    hjkRec.sjGu = "0"
                    hjkRec.boGasan = Trim(codeRow.Item("codetype2") & "")
                    hjkRec.jbGasan = Trim(codeRow.Item("codetype2") & "")
                    hjkRec.sjGasan = Trim(codeRow.Item("codetype2") & "")

                    If Trim(hjkRec.boGasan) = "" Then
                        hjkRec.boGasan = "1"
                        hjkRec.jbGasan = "1"
                        hjkRec.sjGasan = "1"
                    End If

                    mark = Trim(codeRow.Item("priceflag") & "")

                    Select Case mark
                        Case "2", "8"
                            hjkRec.boGu = "3"
                            hjkRec.jbGu = "3"
                            hjkRec.sjGu = "3"
                        Case "3"
                            hjkRec.boGu = "4"
                            hjkRec.jbGu = "4"
                            hjkRec.sjGu = "4"

                    End Select

                    hjkRec.GhCheck = ""
                    hjkRec.SmCheck = ""
                    hjkRec.NaiCheck = ""
                    hjkRec.XrayCheck = ""
                    hjkRec.MaCheck = ""
                    hjkRec.yCodeCheck = ""
                    hjkRec.BoDanga = boDanga
                    hjkRec.BoKDanga = 0
                    hjkRec.BoSDanga = 0
                    hjkRec.jbDanga = jbDanga
                    hjkRec.JbKDanga = 0
                    hjkRec.JbSDanga = 0
                    hjkRec.IlDanga = ilDanga
                    hjkRec.NoinCheck = ""

                    hjkRec.Extend = ""
                    hjkRec.Daeche = ""
                    hjkRec.Username = ""
                    hjkRec.AddPct = "0"
                    hjkRec.MinusPct = "0"

                    hjkRec.Etc1 = ""
                    hjkRec.Etc2 = ""
                    hjkRec.Etc3 = ""
                    hjkRec.Dur = ""
                    hjkRec.Age = ""
                    hjkRec.ageDanwi = ""

                    hjkRec.Tejang = 0

                    hjkTableInsert(hjkRec)

                Next
            End If


            sTable = Nothing

            '----------------------------------------------------
            hyjTableInsert(hysRec, hjkRec)

            motherForm.barSub.Value = CLng((tmpRecCount / recCount) * 100)
            motherForm.barSub.Text = motherForm.barSub.Value & " %"

        Next

        codeTable = Nothing

        MsgBox("한방약수가코드 변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 제 회 사 (주)")

    End Sub

    ''' <summary>
    ''' Looks up baspoint by exact pointname with quotes doubled. It returns the trimmed edicode of
    ''' the first match, or an empty string when nothing matches.
    ''' </summary>
    Private Function hyCodeSeek(orCon As OracleConnection, hyMyung As String) As String

        Dim selectQuery As String
        Dim pointTable As DataTable

        selectQuery = " SELECT * FROM baspoint "
        selectQuery = selectQuery & " WHERE pointname = '" & Replace(hyMyung, "'", "''") & "' "

        pointTable = or_Select(orCon, selectQuery)

        If pointTable.Rows.Count < 1 Then
            hyCodeSeek = ""
        Else
            hyCodeSeek = Trim(pointTable.Rows(0).Item("edicode") & "")
        End If

        pointTable = Nothing

    End Function


End Class
