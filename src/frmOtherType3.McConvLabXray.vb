' Converts bundle definitions from three source tables into the common bundle tables. Each routine
' reads its source rows through MSSQL_SELECT on the given connection. For each bundle it fills a
' reused mcRecord and passes it to mcTableInsert, and for each item it fills a reused mceRecord
' and passes it to mceTableInsert, with Dup counting items from 1 within the bundle. The general
' and lab routines query a separate item table for each header row, while the x-ray routine reads
' headers and items from one table. All three reset the motherForm progress bar and labels at the
' start and update them after each source row.
Option Strict Off
Option Explicit On

Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexCalculateStructure.clsType
Imports pelnodexCalculateStructure.clsHighPrice
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modComRecord
Imports System.Data.SqlClient
Imports pelnodexCalculateStructure
Imports pelnodexModComRecord

Partial Public Class frmOtherType3
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "기본소스"

    ''' <summary>
    ''' Converts every toiaTbl row into a bundle with HmCode "99", then adds its items from tomaTbl
    ''' with dosage, days, times, bigub and usage. When the source is empty it shows a "no bundles
    ''' to convert" message and inserts nothing.
    ''' </summary>
    Private Sub mcConv(ByVal msCon As SqlConnection)

        Dim sQuery As String
        Dim DR As DataTable
        Dim sQuery1 As String
        Dim DR1 As DataTable
        ' Both records are created once and reused; Initialize runs before each fill so values
        ' from the previous row do not carry over.
        Dim mcRec As modComRecord.mcRecord : mcRec = New modComRecord.mcRecord
        Dim mceRec As modComRecord.mceRecord : mceRec = New modComRecord.mceRecord
        Dim oCode As String
        Dim iTot As Integer
        Dim iRow As Integer
        Dim iCnt As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        sQuery = " SELECT * FROM " & tblR.toiaTbl & " "
        sQuery = sQuery & " ORDER BY toia_key ASC "
        DR = MSSQL_SELECT(msCon, sQuery, "")
        If DR.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "예 시 회 사 (주)")
            DR = Nothing
            Exit Sub
        End If
        iTot = DR.Rows.Count
        iRow = 0
        For Each objR As DataRow In DR.Rows
            Dim brainCode As String
            ' DoEvents lets the form repaint the labels and progress bar during the long loop.
            Application.DoEvents()
            iRow = iRow + 1
            brainCode = Trim(objR!toia_key & "")

            ' Codes longer than 8 characters after trimming lose all inner spaces, e.g. "AB 12 345
            ' 6" (11 chars) becomes "AB123456", while a short code such as "AB 123" keeps its
            ' space.
            oCode = Trim(brainCode)
            If Len(oCode) > 8 Then
                oCode = Replace(oCode, " ", "")
            End If

            mcRec.Initialize()
            mcRec.Code = oCode
            mcRec.Jinchal = "00"
            mcRec.HmCode = "99"
            mcRec.Myung = GetStr(Trim(objR!toia_name & ""), 0)
            mcRec.grpCheck = "0"
            ' The header is inserted before its items, and it is inserted even when the bundle has
            ' no items.
            Call mcTableInsert(mcRec)
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & iRow & "/" & iTot & ")  => 묶음코드:" & mcRec.Code & " 묶음명칭:" & mcRec.Myung
            ' Resetting the counter makes Dup restart at 1 for each bundle.
            iCnt = 0

            sQuery1 = " SELECT * FROM " & tblR.tomaTbl & " "
            ' The lookup uses brainCode rather than oCode, so it still matches the source key when
            ' spaces were stripped from oCode; single quotes are doubled so the key can sit inside
            ' a SQL literal.
            sQuery1 = sQuery1 & " WHERE toma_key = '" & Replace(brainCode, "'", "''") & "' "
            sQuery1 = sQuery1 & " ORDER BY toma_cnt ASC "
            DR1 = MSSQL_SELECT(msCon, sQuery1, "")
            If DR1.Rows.Count < 1 Then
                DR1 = Nothing
            Else
                For Each objR1 As DataRow In DR1.Rows
                    Dim oYangCode As String
                    Dim oBigub As String
                    Application.DoEvents()
                    oYangCode = Trim(objR1!toma_momu & "")
                    iCnt = iCnt + 1
                    mceRec.Initialize()
                    mceRec.Code = mcRec.Code
                    mceRec.Index = "A"
                    mceRec.Dup = iCnt
                    ' brainYscodeSeek maps the source item code to the ysCode stored on the item.
                    mceRec.ysCode = brainYscodeSeek(oYangCode)
                    mceRec.ilto = "1"
                    ' A blank or non-numeric dosage keeps the default "1"; a numeric one is parsed
                    ' as Single.
                    If IsNumeric(Trim(objR1!toma_dosage & "")) = True Then
                        mceRec.ilto = CSng(Trim(objR1!toma_dosage & ""))
                    End If
                    mceRec.chongto = "1"
                    ' Int drops the fraction, so a day value of "2.7" becomes 2.
                    If IsNumeric(Trim(objR1!toma_day & "")) = True Then
                        mceRec.chongto = Int(Trim(objR1!toma_day & ""))
                    End If

                    mceRec.Haesu = "1"
                    If IsNumeric(Trim(objR1!toma_times & "")) = True Then
                        mceRec.Haesu = Int(Trim(objR1!toma_times & ""))
                    End If

                    ' Zeros left after parsing are replaced with 1, e.g. times "0.5" gives Int 0,
                    ' which becomes 1; only zero is caught, not negative values.
                    If Val(mceRec.ilto) = 0 Then
                        mceRec.ilto = 1
                    End If
                    If Val(mceRec.Haesu) = 0 Then
                        mceRec.Haesu = 1
                    End If
                    If Val(mceRec.chongto) = 0 Then
                        mceRec.chongto = 1
                    End If
                    oBigub = Trim(objR1!toma_bigub & "")
                    ' Only bigub "1" and "2" are mapped; any other value leaves Gupyeo as
                    ' Initialize set it.
                    Select Case oBigub
                        Case "1"
                            mceRec.Gupyeo = "2"
                        Case "2"
                            mceRec.Gupyeo = "3"
                    End Select
                    mceRec.Yongbup = GetStr(Trim(objR1!toma_usag & ""), 0)
                    Call mceTableInsert(mceRec)
                Next
                DR1 = Nothing
            End If
            With motherForm
                ' CLng rounds halves to even: row 1 of 8 gives 12.5, shown as 12, and row 3 of 8
                ' gives 37.5, shown as 38.
                .barSub.Value = CLng(iRow / iTot * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next
        DR = Nothing
    End Sub


    ''' <summary>
    ''' Converts lab bundles from slabTbl into bundles whose HmCode depends on slab_gubun. Items
    ''' come from slabsTbl with dosage only; days and times are fixed at 1 and usage is left empty.
    ''' </summary>
    Private Sub mcConvLab(ByVal msCon As SqlConnection)

        Dim sQuery As String
        Dim DR As DataTable
        Dim sQuery1 As String
        Dim DR1 As DataTable
        Dim mcRec As modComRecord.mcRecord : mcRec = New modComRecord.mcRecord
        Dim mceRec As modComRecord.mceRecord : mceRec = New modComRecord.mceRecord
        Dim oCode As String
        Dim iTot As Integer
        Dim iRow As Integer
        Dim iCnt As Integer = 0

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        sQuery = " SELECT * FROM " & tblR.slabTbl & " "
        sQuery = sQuery & " WHERE slab_gubun IN ( 1, 2 ) "
        sQuery = sQuery & " ORDER BY slab_gubun ASC, slab_bunru ASC, slab_key ASC "
        DR = MSSQL_SELECT(msCon, sQuery, "")
        If DR.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "예 시 회 사 (주)")
            DR = Nothing
            Exit Sub
        End If
        iTot = DR.Rows.Count
        iRow = 0
        For Each objR As DataRow In DR.Rows
            Dim brainCode As String
            Dim oSaup As String
            Dim oBunru As String
            Application.DoEvents()
            iRow = iRow + 1
            oSaup = Trim(objR!slab_gubun & "")
            oBunru = Trim(objR!slab_bunru & "")
            brainCode = Trim(objR!slab_key & "")

            oCode = Trim(brainCode)
            If Len(oCode) > 8 Then
                oCode = Replace(oCode, " ", "")
            End If
            mcRec.Initialize()
            mcRec.Code = oCode
            mcRec.Jinchal = "00"
            ' slab_gubun "1" maps to HmCode "01" and "2" maps to "03".
            Select Case Trim(oSaup)
                Case "1"
                    mcRec.HmCode = "01"
                Case "2"
                    mcRec.HmCode = "03"
                Case Else
                    mcRec.HmCode = "99"
            End Select
            mcRec.Myung = GetStr(Trim(objR!slab_name & ""), 0)
            mcRec.grpCheck = "0"
            Call mcTableInsert(mcRec)
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & iRow & "/" & iTot & ")  => 묶음코드:" & mcRec.Code & " 묶음명칭:" & mcRec.Myung
            iCnt = 0

            ' DISTINCT merges rows with the same momu and dosage into one item. With no ORDER BY,
            ' Dup follows whatever row order the server returns. Only rows whose use flag is '1'
            ' and whose end date is '99991231' are taken.
            sQuery1 = " SELECT DISTINCT slabs_momu, slabs_dosage FROM " & tblR.slabsTbl & " "
            sQuery1 = sQuery1 & " WHERE slabs_gubun = '" & Replace(oSaup, "'", "''") & "' "
            sQuery1 = sQuery1 & " AND slabs_key = '" & Replace(brainCode, "'", "''") & "' "
            sQuery1 = sQuery1 & " AND slabs_use = '1' "
            sQuery1 = sQuery1 & " AND slabs_edate = '99991231' "
            DR1 = MSSQL_SELECT(msCon, sQuery1, "")
            If DR1.Rows.Count < 1 Then
                DR1 = Nothing
            Else
                For Each objR1 As DataRow In DR1.Rows
                    Dim oYangCode As String
                    Application.DoEvents()
                    oYangCode = Trim(objR1!slabs_momu & "")
                    iCnt = iCnt + 1
                    mceRec.Initialize()
                    mceRec.Code = mcRec.Code
                    mceRec.Index = "A"
                    mceRec.Dup = iCnt
                    mceRec.ysCode = brainYscodeSeek(oYangCode)
                    mceRec.ilto = "1"
                    If IsNumeric(Trim(objR1!slabs_dosage & "")) = True Then
                        mceRec.ilto = CSng(Trim(objR1!slabs_dosage & ""))
                    End If
                    ' Days and times are always 1 here, so the zero checks below can only change
                    ' ilto.
                    mceRec.chongto = "1"
                    mceRec.Haesu = "1"
                    If Val(mceRec.ilto) = 0 Then
                        mceRec.ilto = 1
                    End If
                    If Val(mceRec.Haesu) = 0 Then
                        mceRec.Haesu = 1
                    End If
                    If Val(mceRec.chongto) = 0 Then
                        mceRec.chongto = 1
                    End If
                    mceRec.Yongbup = ""
                    Call mceTableInsert(mceRec)
                Next
                DR1 = Nothing
            End If
            With motherForm
                .barSub.Value = CLng(iRow / iTot * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next
        DR = Nothing
    End Sub

    ''' <summary>
    ''' Converts x-ray bundles from sradpTbl, where each source row is one item. A header with
    ''' HmCode "05" is written only when the normalized key differs from the previous row's key.
    ''' </summary>
    Private Sub mcConvXray(ByVal msCon As SqlConnection)
        Dim sQuery As String
        Dim DR As DataTable

        Dim mcRec As modComRecord.mcRecord : mcRec = New modComRecord.mcRecord
        Dim mceRec As modComRecord.mceRecord : mceRec = New modComRecord.mceRecord


        Dim oCode As String

        Dim iTot As Integer
        Dim iRow As Integer
        Dim iCnt As Integer = 0

        Dim oYangCode As String
        Dim selectCode As String = ""

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        sQuery = " SELECT * FROM " & tblR.sradpTbl & " "
        ' This ordering decides which rows arrive next to each other, and that in turn decides how
        ' rows are grouped under a header below.
        sQuery = sQuery & " ORDER BY sradp_bunru1 ASC, sradp_bunru2 ASC, sradp_key ASC "

        DR = MSSQL_SELECT(msCon, sQuery, "")
        If DR.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "예 시 회 사 (주)")
            DR = Nothing
            Exit Sub
        End If
        iTot = DR.Rows.Count
        iRow = 0
        For Each objR As DataRow In DR.Rows
            Application.DoEvents()
            iRow = iRow + 1
            Dim sradpBunru1 As String = Trim(objR!sradp_bunru1 & "")
            Dim sradpBunru2 As String = Trim(objR!sradp_bunru2 & "")

            oCode = Trim(Trim(objR!sradp_key & ""))
            If Len(oCode) > 8 Then
                ' Long x-ray keys lose hyphens as well as spaces, e.g. "XR-12 3456" becomes
                ' "XR123456".
                oCode = Replace(Replace(oCode, " ", ""), "-", "")
            End If

            ' Consecutive rows with the same normalized code share one header and continue its Dup
            ' count. A code that reappears after a different code gets its header inserted again,
            ' with Dup starting over at 1.
            If Trim(selectCode) <> Trim(oCode) Then
                mcRec.Initialize()
                mcRec.Code = oCode
                mcRec.Jinchal = "00"
                mcRec.HmCode = "05"
                mcRec.Myung = GetStr(Trim(objR!sradp_name & ""), 0)
                mcRec.grpCheck = "0"
                ' Jungji takes the source end date as trimmed text.
                mcRec.Jungji = Trim(objR!sradp_e_date & "")
                Call mcTableInsert(mcRec)
                iCnt = 0
                selectCode = Trim(oCode)
            End If

            ' For continued rows, the label shows the code and name of the header row that opened
            ' the group.
            motherForm.lblInfoSub.Text = "묶음코드변환 (" & iRow & "/" & iTot & ")  => 묶음코드:" & mcRec.Code & " 묶음명칭:" & mcRec.Myung

            oYangCode = Trim(objR!sradp_momu & "")
            iCnt = iCnt + 1
            mceRec.Initialize()
            mceRec.Code = mcRec.Code
            mceRec.Index = "A"
            mceRec.Dup = iCnt
            mceRec.ysCode = brainYscodeSeek(oYangCode)
            mceRec.ilto = "1"
            If IsNumeric(Trim(objR!sradp_dosage & "")) = True Then
                mceRec.ilto = CSng(Trim(objR!sradp_dosage & ""))
            End If
            mceRec.chongto = "1"
            mceRec.Haesu = "1"
            If Val(mceRec.ilto) = 0 Then
                mceRec.ilto = 1
            End If
            If Val(mceRec.Haesu) = 0 Then
                mceRec.Haesu = 1
            End If
            If Val(mceRec.chongto) = 0 Then
                mceRec.chongto = 1
            End If

            mceRec.Yongbup = ""
            Call mceTableInsert(mceRec)

            With motherForm
                .barSub.Value = CLng(iRow / iTot * 100)
                .barSub.Text = .barSub.Value & " %"
            End With
        Next
        DR = Nothing
    End Sub


#End Region
#Region "Sub or Function"
    ''' <summary>
    ''' Returns the text before the first "^", e.g. "A123^X" gives "A123"; a string without "^" is
    ''' returned whole.
    ''' </summary>
    Private Function skCodeSlice(ByVal oCode As String) As String
        skCodeSlice = Split(oCode, "^")(0)
    End Function

#End Region
End Class
