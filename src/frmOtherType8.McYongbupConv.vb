' Copies bundle and dosage data from a SQL Server source into local tables through the shared
' `myCon` connection and `WSREC.DBDir`. `mcConv` reads each `tb_묶음코드` row and writes its header
' with `mcTableInsert` or `hmcTableInsert`, chosen by `한방구분`. It then writes the row's `tb_묶음내역`
' lines as numbered detail records into `mce` or `hmce`. `yongbupConv` turns `tb_복약코드` rows whose
' `복약구분` starts with `03` into `br` records. `toyakSeek` builds each record's six-character
' `Toyak` flag string. Both routines report progress through `motherForm.barSub` and
' `motherForm.lblInfoSub`.
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports cspModCommon.modCommon
Imports cspModComRecord.modComRecord
Imports cspVarSetup.modVarSetup
Imports cspCalculateStructure.modCalculateStructure
Imports milaVia.modOtherConversion
Imports milaVia.modOtherStructure
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevComponents.DotNetBar
Imports GrapeCity.Spreadsheet
Partial Public Class frmOtherType8
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "묶음 코드 변환"

    Private Sub mcConv(msCon As SqlConnection)
        Dim msWhere As String
        Dim tmpTable As DataTable
        Dim tmpSql As String
        Dim tmpTable1 As DataTable

        ' One header record and one detail record are reused for every row, and `Initialize`
        ' clears each before it is filled.
        Dim mcR As New mcRecord
        Dim mceR As New mceRecord

        Dim tmpCode As String
        Dim nRow1 As Integer
        Dim nRow2 As Integer

        Dim nIlsu As Integer = 0
        Dim tmpYsCode As String
        ' Holds the previous bundle's converted code, so a repeated code can be given a numbered
        ' suffix.
        Dim tmpYSCodeBack As String = ""
        Dim nDup As Integer = 0

        Dim tmpHanbang As String
        Dim hmcOld As String = ""
        Dim My_Query As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        ' When checked, all six target tables are emptied first; otherwise converted rows are
        ' added to what the tables already hold.
        If chkMcDelete.Checked = True Then
            My_Query = " DELETE FROM mc "
            Call My_EXECUTE(myCon, My_Query, WSREC.DBDir)
            My_Query = " DELETE FROM mcc "
            Call My_EXECUTE(myCon, My_Query, WSREC.DBDir)
            My_Query = " DELETE FROM mce "
            Call My_EXECUTE(myCon, My_Query, WSREC.DBDir)
            My_Query = " DELETE FROM hmc "
            Call My_EXECUTE(myCon, My_Query, WSREC.DBDir)
            My_Query = " DELETE FROM hmcc "
            Call My_EXECUTE(myCon, My_Query, WSREC.DBDir)
            My_Query = " DELETE FROM hmce "
            Call My_EXECUTE(myCon, My_Query, WSREC.DBDir)
        End If

        ' Sorting by `묶음코드` matters because the duplicate check below only compares each row with
        ' the row before it.
        msWhere = " SELECT * FROM tb_묶음코드 "
        msWhere = msWhere & " ORDER BY 묶음코드 ASC "
        tmpTable = MSSQL_SELECT(msCon, msWhere, "")
        If tmpTable.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "한 누 리 (주)")
            tmpTable = Nothing
            Exit Sub
        End If

        nRow1 = tmpTable.Rows.Count()
        nRow2 = 0

        For Each rs0 As DataRow In tmpTable.Rows
            ' `DoEvents` lets the form repaint the progress label and bar during the long loop.
            Application.DoEvents()
            nRow2 = nRow2 + 1

            hmcOld = Trim(rs0.Item("묶음코드") & "")
            tmpHanbang = Trim(rs0.Item("한방구분") & "")

            tmpCode = Trim(hmcOld)
            ' Codes longer than 8 by `HLen` are shortened with `mcCodeMake` before the duplicate
            ' check.
            If HLen(tmpCode) > 8 Then
                tmpCode = mcCodeMake(hmcOld, 8)
            End If

            ' If a shortened code equals the previous one, a counter suffix is added: the second
            ' row becomes `mcCodeMake(code, 6) & "-1"`, the third `"-2"`, and so on. The counter
            ' resets whenever a new code appears.
            If Trim(tmpYSCodeBack) <> Trim(tmpCode) Then
                nIlsu = 0
                tmpYSCodeBack = tmpCode
            Else
                nIlsu = nIlsu + 1
                tmpCode = mcCodeMake(tmpCode, 6) & "-" & nIlsu
            End If

            mcR.Initialize()
            mcR.Code = tmpCode
            mcR.Jinchal = "00"
            mcR.HmCode = "99"
            mcR.Myung = GetStr(Trim(rs0.Item("명칭") & ""), 0)
            mcR.grpCheck = "0"

            If Trim(tmpHanbang) = "1" Then
                Call hmcTableInsert(mcR)
            Else
                Call mcTableInsert(mcR)
            End If

            nDup = 0
            tmpSql = " SELECT * FROM tb_묶음내역 "
            ' Details are looked up by the original untruncated code, with single quotes doubled
            ' for the SQL literal.
            tmpSql = tmpSql & " WHERE 묶음코드 = '" & Replace(hmcOld, "'", "''") & "' "
            tmpSql = tmpSql & " ORDER BY 묶음순서 ASC "

            tmpTable1 = MSSQL_SELECT(msCon, tmpSql, "")
            If tmpTable1.Rows.Count < 1 Then
                tmpTable1 = Nothing
            Else
                For Each rs1 As DataRow In tmpTable1.Rows
                    Application.DoEvents()
                    tmpYsCode = Trim(rs1.Item("처방코드") & "")
                    ' `nDup` restarts at 0 for each bundle, so detail lines are numbered 1, 2, 3…
                    ' in `묶음순서` order.
                    nDup = nDup + 1

                    mceR.Initialize()
                    mceR.Code = mcR.Code
                    mceR.Index = "A"
                    mceR.Dup = nDup
                    ' Memo lines carry only the `메모` text in `Chamgo`; their other fields keep
                    ' their `Initialize` values.
                    If Trim(tmpYsCode) = "-메모-" Then
                        mceR.Chamgo = Trim(rs1.Item("메모") & "")
                    Else
                        mceR.ysCode = neoYscodeSeek(tmpYsCode)
                        mceR.ilto = "1"
                        ' Quantities default to "1" and are replaced only when the source value is
                        ' numeric.
                        If IsNumeric(Trim(rs1.Item("투여량") & "")) = True Then
                            mceR.ilto = CDbl(Trim(rs1.Item("투여량") & ""))
                        End If
                        mceR.chongto = "1"
                        If IsNumeric(Trim(rs1.Item("일수") & "")) = True Then
                            mceR.chongto = CInt(Trim(rs1.Item("일수") & ""))
                        End If
                        mceR.Haesu = "1"
                        If IsNumeric(Trim(rs1.Item("투여횟수") & "")) = True Then
                            mceR.Haesu = CInt(Trim(rs1.Item("투여횟수") & ""))
                        End If
                        ' A numeric zero for `ilto` or `Haesu` is forced back to 1. `chongto` has
                        ' no such rule and can stay 0.
                        If Val(mceR.ilto) = 0 Then mceR.ilto = 1
                        If Val(mceR.Haesu) = 0 Then mceR.Haesu = 1
                        mceR.Yongbup = Trim(rs1.Item("복약법") & "")
                        mceR.Yewe = ""
                        mceR.Gupyeo = ""
                    End If

                    motherForm.lblInfoSub.Text = "묶음코드변환 (" & nRow2 & "/" & nRow1 & ")" & _
                        "  => 묶음코드:" & mcR.Code & " 묶음명칭:" & mcR.Myung & " 약수가코드:" & mceR.ysCode
                    If Trim(tmpHanbang) = "1" Then
                        Call hmceTableInsert(mceR)
                    Else
                        Call mceTableInsert(mceR)
                    End If
                Next
                tmpTable1 = Nothing
            End If

            With motherForm.barSub
                ' Progress is a rounded percentage: row 3 of 8 gives 37.5, which `CLng` rounds to
                ' 38.
                .Value = CLng(nRow2 / nRow1 * 100)
                .Text = .Value & " %"
            End With
        Next rs0

        tmpTable = Nothing
    End Sub

    Private Function toyakSeek(시행시간 As String) As String
        Dim tmpToyak As String = "000000"
        Dim s() As String
        Dim myCount As Integer = 0
        Dim myStr As String

        ' `시행시간` is split on `|`; the first six pieces each become "1" if non-blank, else "0". For
        ' example, "a|b||c| |d" gives "110101".
        s = Split(시행시간, "|")
        ' Fewer than six pieces returns "000000". Pieces after the sixth are ignored.
        If UBound(s) < 5 Then
            toyakSeek = tmpToyak
            Exit Function
        End If

        tmpToyak = ""
        For myCount = 0 To 5
            If Trim(s(myCount)) <> "" Then
                myStr = "1"
            Else
                myStr = "0"
            End If

            tmpToyak = tmpToyak & myStr
        Next

        toyakSeek = tmpToyak
    End Function

    Private Sub yongbupConv(msCon As SqlConnection)
        Dim msWhere As String
        Dim tmpTable As DataTable

        Dim nRecord As Long
        Dim nCount As Long
        Dim tmpKind As String
        Dim tmpOldCode As String
        Dim tmpToyak As String

        Dim brR As brRecord
        Dim tmpBrCode As String = ""
        Dim tmpKeyCode As String = ""

        Call TableExist(myCon, "", WSREC.DBDir, "br", True)

        msWhere = " SELECT * From tb_복약코드 "
        msWhere = msWhere & " WHERE 복약구분 LIKE '03%' "
        msWhere = msWhere & " ORDER BY 복약구분 ASC, 복약코드 ASC "
        tmpTable = MSSQL_SELECT(msCon, msWhere, "")
        If tmpTable.Rows.Count < 1 Then
            tmpTable = Nothing
            MsgBox("용법자료가 없습니다.!!", MsgBoxStyle.Information, "한 누 리 (주)")
            Exit Sub
        End If

        ' Existing `br` rows with prefix `04` or `13` are removed first, so the rows inserted
        ' below replace them rather than adding to them.
        msWhere = " DELETE FROM br "
        msWhere = msWhere & " WHERE LEFT(br_code, 2) IN ( '04', '13' ) "
        Call My_EXECUTE(myCon, msWhere, WSREC.DBDir)

        nRecord = tmpTable.Rows.Count
        nCount = 0

        For Each rs As DataRow In tmpTable.Rows
            Application.DoEvents()
            nCount = nCount + 1
            tmpOldCode = Trim(rs.Item("복약코드") & "")
            tmpKind = Trim(rs.Item("복약구분") & "")
            tmpToyak = Trim(rs.Item("시행시간") & "")

            ' Each key is a two-character prefix plus the source `복약코드`, e.g. old code "0007"
            ' gives "130007".
            tmpBrCode = "13"
            tmpKeyCode = tmpBrCode & tmpOldCode

            brR.Initialize()
            brR.Code = tmpKeyCode
            brR.Myung = GetStr(Trim(rs.Item("복약내용") & ""), 0)    '명칭
            brR.Toyak = toyakSeek(tmpToyak)

            motherForm.lblInfoSub.Text = "용법자료 변환 => 용법코드:" & tmpKeyCode & " 용법내용:" & brR.Myung
            Call brTableInsert(brR)

            ' `tmpBrCode` was just set to "13", so this branch runs for every row. It stores a
            ' second copy of the same name and `Toyak` under the `04` prefix.
            If Trim(tmpBrCode) = "13" Then
                tmpBrCode = "04"
                brR.Code = tmpBrCode & tmpOldCode
                Call brTableInsert(brR)
            End If

            With motherForm.barSub
                .Value = CLng(nCount / nRecord * 100)
                .Text = .Value & " %"
            End With
        Next

        MsgBox("용법변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "한 누 리 (주)")

    End Sub

#End Region

End Class
