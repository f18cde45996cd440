' Converts one visit's records from a source SQL Server database into the target tables: order
' lines (jy), notes (jc), prescription headers (kb), lab input rows and progress notes. Source
' database and table names come from monthSelectRecord, and each query picks the visit's rows by
' chart code and date, or by slip key. jyConv drives the order path. It clears the visit's old jy
' lines, inserts a row per slip item, then calls nixPsSlipSeek, nixPsSlipMemoConv and
' nixChSlipMemoConv to fill in prescription values and attach memos. The Dup and jcDup counters
' are passed ByRef through these calls so numbering runs on across them, and jrR.teChongto carries
' the longest discharge-medicine day count from jyConv to tewonTalmeroInsert. The two click
' handlers pick a capture folder and run the capture conversion with a checked connection and date
' range.
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord
Imports MySql.Data.MySqlClient
Imports milaVia.modOtherConversion
Imports pelnodexVarsetup.modVariable
Imports pelnodexVarsetup.modVariable.WSRECORD
Imports pelnodexModCommon
Imports milaVia.modOtherStructure

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Maps one slip row to a nixSlipRecord. Text columns get "" appended so a DBNull becomes an
    ''' empty string before Trim. Integer columns go through CInt, so a DBNull or non-numeric value
    ''' there raises an error. The per-item array comes from the same row through
    ''' nixSlipSubReadFromDr.
    ''' </summary>
    Private Function nixSlipReadFromDr(dR As DataRow) As nixSlipRecord
        Return New nixSlipRecord With {
            .Key = Trim(dR("key") & ""),
            .Code = Trim(dR("code") & ""),
            .Ymd = Trim(dR("ymd") & ""),
            .No = Trim(dR("no") & ""),
            .Gb1 = CInt(dR("gb1")),
            .Gb2 = CInt(dR("gb2")),
            .Gb3 = CInt(dR("gb3")),
            .Gb4 = CInt(dR("gb4")),
            .Gb5 = CInt(dR("gb5")),
            .Tn1 = CInt(dR("tn1")),
            .Tn2 = CInt(dR("tn2")),
            .Tt1 = Trim(dR("tt1") & ""),
            .Tt2 = Trim(dR("tt2") & ""),
            .joHap_Bun = CInt(dR("johap_bun")),
            .Johap = Trim(dR("johap") & ""),
            .kwanGe = Trim(dR("kwange") & ""),
            .boho_Sung = Trim(dR("boho_sung") & ""),
            .Jumin = Trim(dR("jumin") & ""),
            .Yulyek = Trim(dR("yulyek") & ""),
            .Nm = Trim(dR("nm") & ""),
            .pNm = Trim(dR("pnm") & ""),
            .Gb6 = CInt(dR("gb6")),
            .nssR = nixSlipSubReadFromDr(dR)
        }
    End Function
    ''' <summary>
    ''' Reads the outpatient prescription slip rows for the visit's chart, date and item code (tt1),
    ''' and uses only the row with the highest rowno. That row overwrites the Gyobu, Haesu and
    ''' Htoyak values jyConv has already set, and then its memos are converted. When no row matches,
    ''' jyR is left unchanged and no memo is written.
    ''' </summary>
    Private Sub nixPsSlipSeek(msCon As SqlConnection,
                              msR As monthSelectRecord,
                              nlR As nixListRecord,
                              nssR As nixSlipSubRecord,
                              jrR As jrRecord,
                              ByRef jyR As jyRecord,
                              ByRef jcDup As Integer)
        Dim qStr As String
        Dim sDt As DataTable
        ' The db..table form names the database with its default schema. Each value has its single
        ' quotes doubled so it stays inside the string literal.
        qStr = " SELECT rowno, seq, mday, mdos, mcap FROM " & msR.nixJDbName & ".." & msR.nixPsSlpTbl & " "
        qStr = qStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        qStr = qStr & " AND ymd =  '" & Replace(nlR.Ymd, "'", "''") & "' "
        qStr = qStr & " AND tt1 = '" & Replace(nssR.Code, "'", "''") & "' "
        qStr = qStr & " ORDER BY rowno DESC "
        sDt = MSSQL_SELECT(msCon, qStr, "")
        If sDt.Rows.Count < 1 Then
            sDt.Dispose()
            sDt = Nothing
            Exit Sub
        End If

        ' Val gives 0 for non-numeric text and drops leading zeros, so a seq of "00012" becomes
        ' 12.
        jyR.Gyobu = Val(sDt.Rows(0)("seq"))
        jyR.Haesu = Val(sDt.Rows(0)("mdos"))
        jyR.Htoyak = Val(sDt.Rows(0)("mcap"))
        ' Because of the DESC order, row 0 is the latest prescription row, and only memos tied to
        ' that rowno are converted.
        Dim rowNo As Integer = sDt.Rows(0)("rowNo")

        ' Gyobu was just set on the ByRef jyR, and the memo query needs it to find the matching
        ' seq.
        nixPsSlipMemoConv(msCon, msR, nlR, jrR, jyR, rowNo, jcDup)
        sDt.Dispose()
        sDt = Nothing
    End Sub
    ''' <summary>
    ''' Converts the memos of one prescription slip row into jc notes of kind "1"/"2". Each note is
    ''' tied to the order line through jyR.ysCode and jyR.mIlto, which jyConv set to the line's Dup
    ''' number. jcDup is ByRef, so any numbering jcInsertOne keeps carries on into later calls.
    ''' </summary>
    Private Sub nixPsSlipMemoConv(msCon As SqlConnection,
                                  msR As monthSelectRecord,
                                  ByRef nlR As nixListRecord,
                                  jrR As jrRecord,
                                  jyR As jyRecord,
                                  rowNo As Integer,
                                  ByRef jcDup As Integer)
        Dim qStr As String
        Dim sDt As DataTable
        qStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixPsMemTbl & " "
        qStr = qStr & " WHERE ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        ' seq is stored as zero-padded text, so Gyobu is padded back: 12 becomes "00012".
        qStr = qStr & " AND seq = '" & Format(jyR.Gyobu, "00000") & "' "
        qStr = qStr & " AND rowno = " & rowNo & " "
        sDt = MSSQL_SELECT(msCon, qStr, "")
        If sDt.Rows.Count < 1 Then
            sDt.Dispose()
            sDt = Nothing
            Exit Sub
        End If

        Dim aCode As String
        Dim mContents As String

        For Each sDr As DataRow In sDt.Rows
            aCode = SqlStr(Trim(sDr("tjcode") & ""), 0)
            mContents = SqlStr(Trim(sDr("Memo") & ""), 0)

            jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "2", aCode, mContents, jyR.ysCode, jyR.mIlto, False)
        Next

        sDt.Dispose()
        sDt = Nothing
    End Sub
    ''' <summary>
    ''' Converts the chart memos written for one item column (colno) on the visit date, in their no
    ''' order. Each becomes a jc note tied to the order line just inserted, through that line's
    ''' ysCode and mIlto.
    ''' </summary>
    Private Sub nixChSlipMemoConv(msCon As SqlConnection,
                                  msR As monthSelectRecord,
                                  ByRef nlR As nixListRecord,
                                  jrR As jrRecord,
                                  jyR As jyRecord,
                                  Col As Integer,
                                  ByRef jcDup As Integer)
        Dim qStr As String
        Dim sDt As DataTable
        qStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixChMemTbl & " "
        qStr = qStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        qStr = qStr & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        ' Col is the item position (1 to 30) that jyConv is processing, not a database row number.
        qStr = qStr & " AND colno = " & Col & " "
        qStr = qStr & " ORDER BY no ASC "
        sDt = MSSQL_SELECT(msCon, qStr, "")
        If sDt.Rows.Count < 1 Then
            sDt.Dispose()
            sDt = Nothing
            Exit Sub
        End If

        Dim aCode As String
        Dim mContents As String

        For Each sDr As DataRow In sDt.Rows
            aCode = SqlStr(Trim(sDr("tjcode") & ""), 0)
            mContents = SqlStr(Trim(sDr("Memo") & ""), 0)

            jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "1", "2", aCode, mContents, jyR.ysCode, jyR.mIlto, False)
        Next

        sDt.Dispose()
        sDt = Nothing
    End Sub
    Private Sub tewonTalmeroInsert(msR As monthSelectRecord,
                             jrR As jrRecord,
                             ByRef Dup As Integer)
        Dim jyR As New jyRecord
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

        ' The fee line has a fixed code, name and group codes, and is counted once a day, one
        ' time.
        jyR.ysCode = "00001000"
        jyR.Myung = "퇴원약조제료"
        jyR.Wecode = "*"
        jyR.hCode = "03"
        jyR.mCode = "22"
        jyR.Ilto = 1
        jyR.Haesu = 1
        jyR.Chongto = jrR.teChongto
        jyR.Htoyak = 1
        jyR.OrderDay = jyR.Ymd
        jyR.OrderChongto = jyR.Chongto
        jyR.TewonYak = "1"

        ' Unlike the order lines, which copy jrR.Etc9 into Etc8, this line puts the visit's
        ' Jinchal there.
        jyR.Etc8 = jyR.Jinchal
        jyR.Etc9 = jrR.Etc10
        jyR.Etc10 = jrR.Etc11
        jyR.rIlto = jyR.Dup

        jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)

        jyR = Nothing
    End Sub
    ''' <summary>
    ''' Returns True when at least one prescription slip row has the given chart, date and seq.
    ''' kbConv uses it to skip header rows that have no slip.
    ''' </summary>
    Private Function nixPsSlipExist(msCon As SqlConnection,
                                    msR As monthSelectRecord,
                                    nlR As nixListRecord,
                                    nixSeq As String) As Boolean
        Dim qStr As String
        Dim sDt As DataTable
        qStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixPsSlpTbl & " "
        qStr = qStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        qStr = qStr & " AND ymd =  '" & Replace(nlR.Ymd, "'", "''") & "' "
        qStr = qStr & " AND seq = '" & Replace(nixSeq, "'", "''") & "' "
        sDt = MSSQL_SELECT(msCon, qStr, "")

        If sDt.Rows.Count < 1 Then
            nixPsSlipExist = False
        Else
            nixPsSlipExist = True
        End If
        sDt.Dispose()
        sDt = Nothing
    End Function
    ''' <summary>
    ''' Writes one kb row for each prescription header (seq) of the visit that has a matching slip
    ''' row, in seq order. Each row has Gigan 3 and a day count taken from uday. Returns False only
    ''' when the visit has no header row at all; it returns True even if every seq was skipped.
    ''' </summary>
    Private Function kbConv(msCon As SqlConnection,
                            msR As monthSelectRecord,
                            nlR As nixListRecord,
                            jrR As jrRecord) As Boolean
        Dim qStr As String
        Dim sDt As DataTable
        Dim seq As String
        Dim kbR As New kbRecord
        qStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixPsHedTbl & " "
        qStr = qStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        qStr = qStr & " AND ymd  = '" & Replace(nlR.Ymd, "'", "''") & "' "
        qStr = qStr & " ORDER BY seq ASC "
        sDt = MSSQL_SELECT(msCon, qStr, "")

        If sDt.Rows.Count < 1 Then
            sDt = Nothing
            kbConv = False
            Exit Function
        End If

        For Each sDr As DataRow In sDt.Rows
            seq = Trim(sDr("seq") & "")
            If nixPsSlipExist(msCon, msR, nlR, seq) = True Then

                ' kbR is reused on every pass, so Initialize clears the previous header's values
                ' before the next insert.
                kbR.Initialize()
                kbR.jrAuto = jrR.Auto

                kbR.Saup = jrR.Saup
                kbR.Weibgu = jrR.Weibgu
                kbR.Chart = jrR.Chart
                kbR.Yuhyung = jrR.Yuhyung
                kbR.Jinchal = jrR.Jinchal
                kbR.Dd = Trim(jrR.Dd)
                kbR.Ymd = Trim(jrR.Ymd)

                '-<Key Item>-'
                kbR.Gyobu = Val(seq)
                kbR.Gigan = 3
                ' uday goes through CInt, so a DBNull there raises an error.
                kbR.Chongto = CInt(sDr("uday"))
                kbTableInsert(msR.jinryoDbName, msR.kbTable, kbR)

            End If
        Next

        sDt.Dispose()
        sDt = Nothing
        kbConv = True
    End Function
    ''' <summary>
    ''' Writes the visit's order lines into jy. Every filled item (code1 to code30) of the visit's
    ''' ch_slip rows becomes one row, numbered on from Dup in key and no order; the code goes through
    ''' test.tempcode (약수가등록), and a code with no fee yet is converted from talmero first, as
    ''' mcConv does. An item coded "M" is free text and becomes a jc note. An outpatient line takes its
    ''' prescription number, doses a day and dose from the prescription slip, and every line takes the
    ''' slip memos of its column. On an inpatient's discharge day, medicines (03) given for more than
    ''' one day are discharge medicines, and the discharge fee follows the lines. Returns False when the
    ''' visit has no slip row.
    ''' </summary>
    Private Function jyConv(msCon As SqlConnection,
                            msR As monthSelectRecord,
                            nlR As nixListRecord,
                            jrR As jrRecord,
                            ByRef Dup As Integer,
                            ByRef jcDup As Integer,
                            Optional oHanbang As Boolean = False) As Boolean
        Dim qStr As String
        Dim sDt As DataTable
        Dim nsR As nixSlipRecord
        Dim jyR As New jyRecord
        Dim wysR As wysRecord
        Dim calObj As Object
        Dim tewon As Boolean

        qStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixChSlpTbl & " "
        qStr = qStr & " WHERE [key] = '" & Replace(nlR.Key, "'", "''") & "' "
        qStr = qStr & " ORDER BY [key] ASC, no ASC "
        sDt = MSSQL_SELECT(msCon, qStr, "")
        If sDt.Rows.Count < 1 Then
            sDt = Nothing
            Return False
        End If

        ' A visit converted again gets its lines anew.
        jyDateDelete(msR.jinryoDbName, msR.jyTable, jrR)
        ' The calculation class is loaded by reflection and held as Object, so ysReadFromCode is
        ' bound late, at run time.
        calObj = DllReflection("pelnodexCalculate.dll", "clsCalculate")
        ' The discharge case applies only to an inpatient (Weibgu "1") whose discharge date equals
        ' this visit's date.
        tewon = Trim(jrR.Weibgu) = "1" And Trim(nlR.Teymd) = Trim(jrR.Ymd)
        ' Reset so that a day count left over from an earlier visit cannot trigger a fee line for
        ' this one.
        jrR.teChongto = 0

        For Each sDr As DataRow In sDt.Rows
            nsR = nixSlipReadFromDr(sDr)
            For ii As Integer = 1 To 30
                With nsR.nssR(ii)
                    ' Blank items are skipped without using a Dup number, so line numbers stay
                    ' consecutive.
                    If Trim(.Code) = "" Then Continue For
                    If UCase(Trim(.Code)) = "M" Then
                        ' A free-text item becomes a jc note and takes no Dup number, so it does
                        ' not appear among the jy lines.
                        jcInsertOne(msR.jinryoDbName, msR.jcTable, jrR, jcDup, "3", "", "", SqlStr(.Nm, 0), "", 0, oHanbang)
                        Continue For
                    End If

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

                    jyR.ysCode = tempCodeSeek(.Code)
                    wysR = calObj.ysReadFromCode(jyR.ysCode, jyR.Ymd, jyR.Yuhyung, "")
                    If Trim(wysR.hCode) = "" Then
                        yakSugaConvOne(msCon, .Code)
                        ' The code is looked up again after conversion. If hCode is still blank,
                        ' the line is inserted anyway with empty group codes, and its name falls
                        ' back to the slip's own name.
                        jyR.ysCode = tempCodeSeek(.Code)
                        wysR = calObj.ysReadFromCode(jyR.ysCode, jyR.Ymd, jyR.Yuhyung, "")
                    End If
                    jyR.Myung = wysR.korMyung
                    If Trim(jyR.Myung) = "" Then jyR.Myung = .Nm
                    jyR.hCode = wysR.hCode
                    jyR.mCode = wysR.mCode
                    jyR.Gu = wysR.Gu
                    jyR.Yakgu = wysR.Yakgu
                    jyR.Sutakgu = wysR.Sutakgu

                    ' A zero dose or day count counts as 1; a medicine of Yakgu 3 is taken three times a
                    ' day, as in the bundles.
                    jyR.Ilto = .Dos
                    If jyR.Ilto = 0 Then jyR.Ilto = 1
                    jyR.Chongto = .Day
                    If jyR.Chongto = 0 Then jyR.Chongto = 1
                    ' Only a medicine (03) with Yakgu "3" is split into three doses. For example,
                    ' a daily dose of 6 gives Haesu 3 and Htoyak 2, and any other line gives Haesu
                    ' 1 with Htoyak equal to the dose.
                    jyR.Haesu = If(Trim(jyR.hCode) = "03" And Trim(jyR.Yakgu) = "3", 3, 1)
                    jyR.Htoyak = jyR.Ilto / jyR.Haesu
                    ' The usage code is prefixed "04" for inpatients and "13" otherwise, so an
                    ' outpatient usage of "2" becomes "132".
                    If Trim(.Yb) <> "" Then jyR.Yongbup = IIf(Trim(jrR.Weibgu) = "1", "04", "13") & Trim(.Yb)

                    If Trim(jrR.Weibgu) = "1" Then
                        ' Only inpatients get Wecode, and a non-numeric Yewe is replaced by "*".
                        ' Outpatient lines keep the value Initialize gave.
                        jyR.Wecode = IIf(IsNumeric(Trim(wysR.Yewe)), Trim(wysR.Yewe), "*")
                    End If
                    ' An outside test (09 with a lab) goes to that lab, counted 1.1.
                    If Trim(jyR.hCode) = "09" And Trim(jyR.Sutakgu) > "00" Then
                        jyR.dpGubun = "01"
                        jyR.dpCode = Format(Val(jyR.Sutakgu), "00")
                        jyR.Ilto = 1.1
                    End If

                    ' Dup must be set before nixPsSlipSeek, because the prescription memos it
                    ' writes use jyR.mIlto to point to this line.
                    Dup = Dup + 1
                    jyR.Dup = Dup
                    jyR.mIlto = Dup
                    If Trim(jrR.Weibgu) <> "1" Then nixPsSlipSeek(msCon, msR, nlR, nsR.nssR(ii), jrR, jyR, jcDup)

                    jyR.OrderDay = jyR.Ymd
                    jyR.OrderChongto = jyR.Chongto
                    ' Only medicines given for more than one day count as discharge medicines, and
                    ' teChongto keeps the largest day count. For courses of 7, 14 and 3 days it
                    ' ends at 14.
                    If tewon And Trim(jyR.hCode) = "03" And jyR.Chongto > 1 Then
                        jyR.TewonYak = "1"
                        If jyR.Chongto > jrR.teChongto Then jrR.teChongto = jyR.Chongto
                    End If
                    jyR.Etc8 = jrR.Etc9
                    jyR.Etc9 = jrR.Etc10
                    jyR.Etc10 = jrR.Etc11

                    jyTableInsert(msR.jinryoDbName, msR.jyTable, jyR)
                    ' Column memos are added after the line is inserted and use the item position
                    ' ii as the column number.
                    nixChSlipMemoConv(msCon, msR, nlR, jrR, jyR, ii, jcDup)
                End With
            Next ii
        Next
        sDt.Dispose()
        sDt = Nothing

        ' The fee line is written only when at least one discharge medicine was found, and it is
        ' numbered after the last order line.
        If jrR.teChongto > 0 Then tewonTalmeroInsert(msR, jrR, Dup)

        Return True
    End Function
    ''' <summary>
    ''' Copies the visit's lab rows into input rows, one for each source row in key and no order.
    ''' Gubun is "S", Header is "0", and Dup comes from the source no. nm1 becomes Section and nm2
    ''' to nm20 fill Var(1) to Var(19). Returns False when the visit has no lab row.
    ''' </summary>
    Private Function nixEyeLabConv(msCon As SqlConnection,
                               msR As monthSelectRecord,
                               nlR As nixListRecord,
                               jrR As jrRecord) As Boolean
        Dim qStr As String
        Dim sDt As DataTable
        Dim inputR As New inputRecord
        qStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixLabEtcTbl & " "
        qStr = qStr & " WHERE code = '" & Replace(nlR.Code, "'", "''") & "' "
        qStr = qStr & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        qStr = qStr & " ORDER BY [key] ASC, no ASC "

        sDt = MSSQL_SELECT(msCon, qStr, "")

        If sDt.Rows.Count < 1 Then
            sDt = Nothing
            nixEyeLabConv = False
            Exit Function
        End If
        For Each sDr As DataRow In sDt.Rows

            inputR.Initialize()
            inputR.Gubun = "S"
            inputR.Header = "0"
            inputR.Chart = Trim(jrR.Chart)
            inputR.Ymd = Trim(jrR.Ymd)
            inputR.Time = ""

            inputR.Dup = Val(Trim(sDr("no") & ""))
            inputR.RL = SqlStr(Trim(sDr("sw") & ""), 0)

            inputR.Section = SqlStr(Trim(sDr("nm1") & ""), 0)
            inputR.user = ""
            ' Rows whose side is "우" are shifted down two places, so a source no of 5 becomes Dup
            ' 3.
            If Trim(inputR.RL) = "우" Then
                inputR.Dup = inputR.Dup - 2
            End If
            inputR.Var(1) = SqlStr(Trim(sDr("nm2") & ""), 0)
            inputR.Var(2) = SqlStr(Trim(sDr("nm3") & ""), 0)
            inputR.Var(3) = SqlStr(Trim(sDr("nm4") & ""), 0)
            inputR.Var(4) = SqlStr(Trim(sDr("nm5") & ""), 0)
            inputR.Var(5) = SqlStr(Trim(sDr("nm6") & ""), 0)
            inputR.Var(6) = SqlStr(Trim(sDr("nm7") & ""), 0)
            inputR.Var(7) = SqlStr(Trim(sDr("nm8") & ""), 0)
            inputR.Var(8) = SqlStr(Trim(sDr("nm9") & ""), 0)
            inputR.Var(9) = SqlStr(Trim(sDr("nm10") & ""), 0)
            inputR.Var(10) = SqlStr(Trim(sDr("nm11") & ""), 0)
            inputR.Var(11) = SqlStr(Trim(sDr("nm12") & ""), 0)
            inputR.Var(12) = SqlStr(Trim(sDr("nm13") & ""), 0)
            inputR.Var(13) = SqlStr(Trim(sDr("nm14") & ""), 0)
            inputR.Var(14) = SqlStr(Trim(sDr("nm15") & ""), 0)

            inputR.Var(15) = SqlStr(Trim(sDr("nm16") & ""), 0)
            inputR.Var(16) = SqlStr(Trim(sDr("nm17") & ""), 0)
            inputR.Var(17) = SqlStr(Trim(sDr("nm18") & ""), 0)
            inputR.Var(18) = SqlStr(Trim(sDr("nm19") & ""), 0)
            inputR.Var(19) = SqlStr(Trim(sDr("nm20") & ""), 0)
            inputTableInsert(inputR)

        Next

        sDt.Dispose()
        sDt = Nothing
        nixEyeLabConv = True
    End Function
    ''' <summary>
    ''' Joins the visit's historynew tx lines into one progress note, in row order, separated by
    ''' CRLF. The table name has no database prefix, so it is read from the connection's current
    ''' database. Blank lines before the first text are dropped and later ones kept: rows "", "A",
    ''' "", "B" give "A", an empty line, then "B".
    ''' </summary>
    Private Function progressNoteConv(msCon As SqlConnection,
                                      msR As monthSelectRecord,
                                      nlR As nixListRecord,
                                      jrR As jrRecord) As Boolean
        Dim sDt As DataTable
        Dim qStr As String
        Dim progress As String
        Dim Tx As String

        progress = ""

        qStr = " SELECT * FROM historynew "
        qStr = qStr & " WHERE chtno = '" & Replace(nlR.Code, "'", "''") & "' "
        qStr = qStr & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        qStr = qStr & " ORDER BY row ASC "
        sDt = MSSQL_SELECT(msCon, qStr, "")

        If sDt.Rows.Count < 1 Then
            sDt = Nothing
            progressNoteConv = False
            Exit Function
        Else

            For Each sDr As DataRow In sDt.Rows

                Tx = Trim(sDr("tx") & "")

                If Trim(progress) = "" Then
                    progress = Tx
                Else
                    progress = progress & vbCrLf & Tx
                End If

            Next
            sDt.Dispose()
            sDt = Nothing

            ' The whole visit becomes a single note with Dup 1 and no time, RTF, user or entry
            ' date.
            progConvOne(jrR, 1, "", progress, "", "", "")

            progressNoteConv = True
        End If
    End Function
    ''' <summary>
    ''' Builds one progress note of kind "A" carrying the visit's identity fields from jrR, and
    ''' inserts it. inUser fills both Username and inUser, and every update, cancel, sign and
    ''' certificate field is left blank.
    ''' </summary>
    Private Sub progConvOne(jrR As jrRecord,
                            ByRef progDup As Integer,
                            progTime As String,
                            Progress As String,
                            progressRTF As String,
                            inUser As String,
                            inDate As String)
        Dim pR As New progressNoteRecord
        pR.Initialize()

        pR.Auto = 0
        pR.Gubun = "A"
        pR.Saup = jrR.Saup
        pR.Weibgu = jrR.Weibgu
        pR.Chart = jrR.Chart
        pR.Yuhyung = jrR.Yuhyung
        pR.Jinchal = jrR.Jinchal
        pR.Ymd = jrR.Ymd

        pR.Dup = progDup
        pR.Time = progTime
        pR.Progess = SqlStr(Progress, 0)
        pR.Rtf = SqlStr(progressRTF, 0)
        pR.Username = inUser
        pR.Etc1 = ""
        pR.Etc2 = ""
        pR.Etc3 = ""
        pR.Etc4 = ""
        pR.Etc5 = ""
        pR.Dc = ""

        pR.inDate = inDate
        pR.upDate = ""
        pR.dcDate = ""

        pR.inUser = inUser
        pR.upUser = ""
        pR.dcUser = ""

        pR.inSign = ""
        pR.upSign = ""
        pR.dcSign = ""

        pR.inCert = ""
        pR.upCert = ""
        pR.dcCert = ""

        pR.Etc6 = ""
        pR.Etc7 = ""
        pR.Etc8 = ""
        pR.Etc9 = ""
        pR.Etc10 = ""

        progressNoteTableInsert(pR)
    End Sub
    Private Sub cmdIDir_Click(sender As Object, e As EventArgs) Handles cmdIDir.Click
        With fbdlgConv
            ' SelectedPath is copied only when the dialog is confirmed. The capture handler
            ' later rejects an empty or non-existent folder.
            If .ShowDialog() = DialogResult.OK Then
                txtIDir.Text = .SelectedPath
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs the capture conversion for the chosen date range. selectRecordSetting fills selR, and
    ''' then the "nix" database is opened with selR's server and login. The folder and the date
    ''' order are checked next, and every early exit closes the connection first. Buttons are
    ''' disabled while captureConv runs.
    ''' </summary>
    Private Sub cmdCapture_Click(sender As Object, e As EventArgs) Handles cmdCapture.Click

        Dim saupCon As SqlConnection = Nothing
        Dim cSymd As String
        Dim cEymd As String

        ' Fixed-width year-month-day digits make the string comparison below follow date order.
        cSymd = Format(dtpCSymd.Value, "yyyyMMdd")
        cEymd = Format(dtpCEymd.Value, "yyyyMMdd")

        Call selectRecordSetting()

        If SQLConnection(saupCon, selR.Server, "nix",
                               selR.ID, selR.Password) = False Then
            Msg("Sql Server에 연결할 수 없습니다.", MessageBoxButtons.OK, 1, "")
            Exit Sub
        End If

        selR.imageDir = Trim(txtIDir.Text)
        If Trim(selR.imageDir) = "" Or System.IO.Directory.Exists(selR.imageDir) = False Then
            MsgBox("닉스 캡쳐 디렉토리를 선택하세요.!!", vbInformation, "예 제 회 사 (주)")
            saupCon.Close()
            Exit Sub
        End If

        If Trim(cSymd) > Trim(cEymd) Then
            Msg("시작일자가 종료일자 보다 큽니다.!!", MessageBoxButtons.OK, 1, "")
            saupCon.Close()
            Exit Sub
        End If

        '<이미지 테이블 점검>'
        TableExist(myCon, "cap", WSREC.DBDir, "ca", True)

        Call buttonEnabled(False)
        Try

        Call captureConv(saupCon, cSymd, cEymd)

        Finally
        Call buttonEnabled(True)

        ' The connection is closed after the conversion, also when it fails.
        saupCon.Close()
        saupCon = Nothing
        End Try
        ' The completion message is reached only when captureConv returns normally. An exception
        ' passes through the Finally block and skips the message.
        MsgBox("캡쳐자료변환이 완료되었습니다.!!!", vbInformation, "예 제 회 사 (주)")

    End Sub

End Class
