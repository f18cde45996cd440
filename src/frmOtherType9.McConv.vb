' Converts each bundled prescription set into one master record and its detail rows. Rows are read
' sorted by code, so a change of code starts a new master record (mcTableInsert), and every row
' with a non-blank code adds one numbered detail (mceTableInsert). Drug price codes are checked
' through a late-bound calculation object, and codes with no current record are converted on
' demand. After the main table, three department tables and mcConvSub2 are processed with the same
' group counter.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports cspModComRecord.modComRecord
Imports cspModCommon
Imports cspModCommon.modCommon
Imports FarPoint.Win.Spread
Imports cspCalculateStructure.clsCalculateStructure

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Needs motherForm's progress bar and labels. The whole filtered table is loaded into memory
    ''' before any rows are converted.
    ''' </summary>
    Private Sub mcConv(ByVal msCon As SqlClient.SqlConnection)
        Dim yak As DataTable
        Dim sql As String
        Dim pmcRecord As mcRecord
        pmcRecord = New mcRecord
        Dim pmceRecord As mceRecord
        pmceRecord = New mceRecord

        Dim iCode As String
        Dim iRows As Integer, i As Integer
        Dim iDupCount As Integer = 0
        Dim sYakCode As String
        Dim sPrevCode As String = ""
        Dim iPrevYakCode As String = ""
        Dim iCodeDupCount As Integer = 0
        Dim sSugaCode As String
        Dim sName As String
        Dim iGroupDupCount As Integer = 0
        Dim sJaeryoApply As String = ""
        Dim pWysRecord As wysRecord = Nothing

        Dim yLink As Object = Nothing

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""

        sql = " SELECT * FROM dbbasic..약속처방 "
        sql = sql & " WHERE 삭제 = '' "
        ' Sorting by 코드 then 순번 keeps rows of one bundle together, which the sPrevCode comparison
        ' below depends on to detect where a bundle starts.
        sql = sql & " ORDER BY 코드 ASC, 순번 ASC "
        yak = modCommon.MSSQL_SELECT(msCon, sql, "")

        If yak.Rows.Count < 1 Then
            MsgBox("변환할 묶음이 없습니다.!!", MsgBoxStyle.Information, "가 람 정 보 (주)")
            yak = Nothing
            Exit Sub
        End If

        ' With Option Strict Off, yLink is late bound, so ysReadFromCode is resolved only at run
        ' time.
        yLink = DllReflection("pelnodexCalculate.dll", "clsCalculate")

        iRows = yak.Rows.Count
        i = 0
        For Each dataRow As DataRow In yak.Rows
            Application.DoEvents()
            i = i + 1

            sYakCode = Trim(dataRow("코드") & "")
            ' This value of 분류 is used only for the group insert of a new bundle. The detail step
            ' later overwrites it with 보험적용.
            sJaeryoApply = Trim(dataRow("분류") & "")
            If Trim(sYakCode) <> "" Then
                If Trim(sPrevCode) <> Trim(sYakCode) Then
                    iCode = Trim(sYakCode)
                    If HLen(iCode) > 8 Then
                        iCode = mcCodeMake(sYakCode, 8)
                    End If

                    ' Compares against the previous generated code, not the raw one. Three long
                    ' codes that all give X become X, then mcCodeMake(X,6) & "-1", then "-2",
                    ' because iPrevYakCode stays X.
                    If Trim(iPrevYakCode) = Trim(iCode) Then
                        iCodeDupCount = iCodeDupCount + 1
                        iCode = mcCodeMake(iCode, 6) & "-" & iCodeDupCount
                    Else
                        iCodeDupCount = 0
                        iPrevYakCode = iCode
                    End If

                    'Mcode insert
                    pmcRecord.Initialize()
                    pmcRecord.Code = iCode
                    pmcRecord.Jinchal = "00"
                    pmcRecord.HmCode = "99"
                    pmcRecord.Myung = GetStr(Trim(dataRow("명칭") & ""), 0)
                    pmcRecord.grpCheck = "0"

                    If Trim(sJaeryoApply) <> "" Then
                        mcGroupInsert("00", "99", "0", sJaeryoApply, iGroupDupCount, pmcRecord.Lgroup, pmcRecord.LgroupName, pmcRecord.Mgroup, pmcRecord.MgroupName, pmcRecord.Sgroup, pmcRecord.SgroupName)
                    End If

                    mcTableInsert(pmcRecord)

                    ' Restarts detail numbering at 1 for every new bundle.
                    iDupCount = 0
                    sPrevCode = sYakCode
                End If

                sSugaCode = Trim(dataRow("수가코드") & "")
                sName = Trim(dataRow("처방명칭") & "")
                sJaeryoApply = Trim(dataRow("보험적용") & "")

                iDupCount = iDupCount + 1
                pmceRecord.Initialize()
                ' The detail takes the master's generated code, which can differ from the raw 코드
                ' when that code was rebuilt or suffixed.
                pmceRecord.Code = pmcRecord.Code
                pmceRecord.Index = "A"
                pmceRecord.Dup = iDupCount
                ' A row without a price code becomes a note-only detail that holds the
                ' prescription name.
                If Trim(sSugaCode) = "" Then
                    pmceRecord.Chamgo = Trim(dataRow("처방명칭") & "")
                Else
                    pmceRecord.ysCode = epYscodeSeek(sSugaCode)
                    pmceRecord.Gupyeo = ""
                    ' The insurance flag "1" maps to "3" and "2" maps to "2". Any other value
                    ' leaves Gupyeo empty.
                    Select Case Trim(sJaeryoApply)
                        Case "1"
                            pmceRecord.Gupyeo = "3"
                        Case "2"
                            pmceRecord.Gupyeo = "2"
                    End Select

                    ' The lookup uses today's date. pWysRecord is read again after yakSugaConvOne runs,
                    ' so the check further down sees the record after conversion.
                    pWysRecord = yLink.ysReadFromCode(pmceRecord.ysCode, Format(Now, "yyyyMMdd"), "04", pmceRecord.Gupyeo)

                    ' An empty hCode means there is no price record for today. The code is
                    ' converted and then looked up again.
                    If Trim(pWysRecord.hCode) = "" Then
                        yakSugaConvOne(msCon, sSugaCode)
                        pWysRecord = yLink.ysReadFromCode(pmceRecord.ysCode, Format(Now, "yyyyMMdd"), "04", pmceRecord.Gupyeo)

                    End If


                    pmceRecord.ilto = "1"
                    ' Non-numeric values keep the default "1".
                    If IsNumeric(Trim(dataRow("투여량") & "")) = True Then
                        pmceRecord.ilto = CDbl(Trim(dataRow("투여량") & ""))
                    End If

                    pmceRecord.chongto = "1"
                    If IsNumeric(Trim(dataRow("일수") & "")) = True Then
                        pmceRecord.chongto = CInt(Trim(dataRow("일수") & ""))
                    End If

                    pmceRecord.Haesu = "1"
                    If IsNumeric(Trim(dataRow("횟수") & "")) = True Then
                        pmceRecord.Haesu = CInt(Trim(dataRow("횟수") & ""))
                    End If

                    ' A numeric zero also falls back to 1, so a 투여량 of "0" ends up as 1.
                    If Val(pmceRecord.ilto) = 0 Then
                        pmceRecord.ilto = 1
                    End If

                    If Val(pmceRecord.Haesu) = 0 Then
                        pmceRecord.Haesu = 1
                    End If


                    pmceRecord.Yongbup = Trim(dataRow("용법") & "")

                    pmceRecord.Yewe = ""

                    '-----------------------------------------------------------------------------------
                    '각 처방에 맞추어 데이터를 변환하여야 한다.
                    '-----------------------------------------------------------------------------------
                    If Trim(pWysRecord.hCode) = "09" And Trim(pWysRecord.Sutakgu) > "00" Then
                        pmceRecord.ilto = 1.1
                    End If
                End If

                mceTableInsert(pmceRecord)
                ' Rows whose code is blank skip this insert but still advance the progress bar.
                motherForm.lblInfoSub.Text = "묶음코드변환 (" & i & "/" & iRows & ")  => 코드:" & pmcRecord.Code & " 묶음명칭:" & pmcRecord.Myung & " 약수가코드:" & pmceRecord.ysCode

            End If

            With motherForm.barSub
                ' For example, row 3 of 12 gives 3 / 12 * 100 = 25, which is shown as "25 %".
                .Value = CLng(i / iRows * 100)
                .Text = .Value & " %"
            End With

        Next

        yak = Nothing
        yLink = Nothing

        ' These calls run only after the main table is finished, and each receives the same
        ' iGroupDupCount value.
        Call mcConvSub(msCon, "dbbasic..약속처방_부서별", iGroupDupCount)
        Call mcConvSub(msCon, "dbbasic..약속처방_부서별lab", iGroupDupCount)
        Call mcConvSub(msCon, "dbbasic..약속처방_부서별산소in", iGroupDupCount)

        Call mcConvSub2(msCon, iGroupDupCount)

    End Sub

End Class
