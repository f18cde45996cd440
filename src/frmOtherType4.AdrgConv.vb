' Finds the newest assessment row in wadlr that applies to a patient's admission and passes it to
' a save routine chosen by its kind and version or date. adrgConv queries the table, baReadFromDr
' turns the first row into a brainADRRecord, and a nested Select Case picks the save routine.
' odamrCheck separately returns one text field from wodamr for a numeric key.
Option Strict Off
Option Explicit On

Imports System.Math
Imports pelnodexCalculateStructure.clsCalculateStructure
Imports pelnodexGroupDB
Imports pelnodexModCommon.modCommon
Imports pelnodexModComRecord.modCommonRecord
Imports CHNV2DRec
Imports CHNV2DB
Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Spreadsheet
Imports GrapeCity.Spreadsheet.Drawing
Imports CHNV2DocRec
Imports CHNV2Doc
Imports GrapeCity.Spreadsheet.Shapes
Imports CHNV2Service

Partial Public Class frmOtherType4
    Inherits DevComponents.DotNetBar.OfficeForm
    'adrgKind = "6"  ver = "2" or "3"
    '부속간편관리는 기존 콘버젼에서 버전3일때 처리가 되어있지 않아 없는 화면이지만 넣어함.20190101
    Private Function odamrCheck(ByVal msCon As SqlClient.SqlConnection, ByVal refCon As Integer) As String
        ' Returns the trimmed odamr_dctr_lics of the first row matching refCon, or an empty string
        ' when no row matches. Appending "" turns a DBNull column into empty text before Trim.
        Dim dt As DataTable = Nothing
        Dim sSql As String = ""

        sSql = " SELECT * FROM wodamr "
        sSql &= " WHERE odamr_key = " & refCon & " "
        dt = MSSQL_SELECT(msCon, sSql, "")
        If dt.Rows.Count < 1 Then
            Return ""
        Else
            Return Trim(dt.Rows(0)("odamr_dctr_lics") & "")
        End If
    End Function
    ''' <summary>
    ''' Starts from an initialized record, then copies each adlr_ column trimmed, with adl_Sum
    ''' converted by CInt. Only the last three columns append "" first, so they alone accept a null
    ''' value.
    ''' </summary>
    Private Function baReadFromDr(ByVal dR As DataRow) As brainADRRecord
        Dim brR As brainADRRecord
        brR = New brainADRRecord
        brR.Initialize()

        brR.Cham = Trim(dR("adlr_cham"))
        brR.in_Date = Trim(dR("adlr_in_date"))
        brR.tPrt = Trim(dR("adlr_tprt"))
        brR.mDate = Trim(dR("adlr_date"))
        brR.Kind = Trim(dR("adlr_kind"))
        brR.Ver = Trim(dR("adlr_ver"))
        brR.Content = Trim(dR("adlr_content"))
        brR.cons_Dctr = Trim(dR("adlr_cons_dctr"))
        brR.cons_Name = Trim(dR("adlr_cons_name"))
        brR.User = Trim(dR("adlr_user"))
        brR.write_Date = Trim(dR("adlr_write_date"))
        brR.adl_Sum = CInt(dR("adlr_adl_sum"))
        brR.aCode = Trim(dR("adlr_acode"))
        brR.edit_Date = Trim(dR("adlr_edit_date"))
        brR.trans_Date = Trim(dR("adlr_trans_date"))
        brR.orig_inDate = Trim(dR("adlr_orig_indate"))
        brR.close_Date = Trim(dR("adlr_close_date"))
        brR.close_User = Trim(dR("adlr_close_user"))
        brR.fCode = Trim(dR("adlr_fcode"))
        brR.Desc = Trim(dR("adlr_desc"))
        brR.Desc1 = Trim(dR("adlr_1"))
        brR.Desc2 = Trim(dR("adlr_2"))
        brR.Desc3 = Trim(dR("adlr_3"))
        brR.mmse_Yn = Trim(dR("adlr_mmse_yn"))
        brR.h_Foley = Trim(dR("adlr_h_foley"))
        brR.l_Foley = Trim(dR("adlr_l_foley"))
        brR.hbA1c = Trim(dR("adlr_hba1c"))
        brR.d_Adl = Trim(dR("adlr_d_adl"))
        brR.n_Adl = Trim(dR("adlr_n_adl"))
        brR.l_Urine = Trim(dR("adlr_l_urine"))
        brR.h_New_Bedsore = Trim(dR("adlr_h_new_bedsore"))
        brR.l_New_Bedsore = Trim(dR("adlr_l_new_bedsore"))
        brR.h_Bad_Bedsore = Trim(dR("adlr_h_bad_bedsore"))
        brR.Weight = Trim(dR("adlr_weight"))
        brR.d_OutRoom = Trim(dR("adlr_d_outroom"))
        brR.n_OutRoom = Trim(dR("adlr_n_outroom"))
        brR.h_Good_Bedsore = Trim(dR("adlr_h_good_bedsore"))
        brR.cons_ID = Trim(dR("adlr_cons_id"))
        brR.low_Pain = Trim(dR("adlr_low_pain"))
        brR.good_Adl = Trim(dR("adlr_good_adl"))
        brR.same_Adl = Trim(dR("adlr_same_adl"))
        brR.long_Patient = Trim(dR("adlr_long_patient"))
        brR.eDate = Trim(dR("adlr_edate") & "")
        brR.wdctr_Name = Trim(dR("adlr_wdctr_name") & "")
        brR.wdctr_Id = Trim(dR("adlr_wdctr_id") & "")

        Return brR
    End Function
    Private Function adrgConv(ByVal msCon As SqlClient.SqlConnection,
                             ByVal bjR As brainJinryoRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord) As Boolean
        Dim dt As DataTable = Nothing
        Dim sSql As String
        Dim brR As brainADRRecord
        brR = New brainADRRecord

        ' Restricts rows to the patient's cham and admission date with adlr_date not later than
        ' the start date. Sorting newest first makes row 0 the most recent assessment that
        ' applies. Single quotes are doubled so each value stays one SQL literal.
        sSql = " SELECT * FROM wadlr  "
        sSql &= " WHERE adlr_cham = '" & Replace(bjR.Cham, "'", "''") & "' "
        sSql &= " AND adlr_in_date = '" & Replace(bjR.Ibymd, "'", "''") & "' "
        sSql &= " AND adlr_date <= '" & Replace(bjR.Startymd, "'", "''") & "' "
        sSql &= " ORDER BY adlr_date DESC "
        dt = MSSQL_SELECT(msCon, sSql, "")
        ' With no applicable assessment nothing is saved and False is returned. Any row found
        ' gives True, even when its kind matches no case below.
        If dt.Rows.Count < 1 Then
            dt = Nothing
            Return False
        End If
        brR = baReadFromDr(dt.Rows(0))
        ' Kind "6" goes to ltcDRGSave090 for version "3" and to ltcDRGSave for any other version.
        ' For kinds "2", "3" and "4", the mDate comparison is an ordinal string comparison, so it
        ' orders correctly only when both values are fixed-width digit strings. Dates at or past
        ' the threshold go to specifySave with 1, 2 or 3. Earlier dates go to pneSave, to SEPSave,
        ' or, for kind "4", to no save at all.
        Select Case Trim(brR.Kind)
            Case "6"
                Select Case Trim(brR.Ver)
                    Case "3"
                        ltcDRGSave090(brR, bjR, jrR)
                    Case Else
                        ltcDRGSave(brR, bjR, jrR)
                End Select
            Case "2"
                If Trim(brR.mDate) >= "20191101" Then
                    specifySave(brR, bjR, jrR, 1)
                Else
                    pneSave(brR, bjR, jrR)
                End If
            Case "3"
                If Trim(brR.mDate) >= "20191101" Then  'specifyDB
                    specifySave(brR, bjR, jrR, 2)
                Else
                    SEPSave(brR, bjR, jrR)
                End If
            Case "4"
                If Trim(brR.mDate) >= "20191101" Then
                    specifySave(brR, bjR, jrR, 3)
                End If
        End Select
        dt = Nothing
        Return True
    End Function
End Class
