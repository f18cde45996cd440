' Reads assessment records for one visit from the dbchart list and data tables and passes each to
' a save routine chosen by its category, version and start date. adrgConv drives the flow. It
' selects undeleted list rows matching the visit's 입원연번, 등록번호 and 내원일, converts each with
' epaReadFromDr, looks up the author name, then loads the detail rows through ADRGSubSeek.
' odamrCheck is a separate lookup returning the trimmed odamr_dctr_lics value for a wodamr key.
Imports pelnodexModCommon

Partial Public Class frmOtherType9
    Inherits DevComponents.DotNetBar.OfficeForm
    Private Function odamrCheck(msCon As SqlClient.SqlConnection, refCon As Integer) As String
        Dim dtTemp As DataTable = Nothing
        Dim strSQL As String = ""
        Dim returndata As String

        strSQL = " SELECT * FROM wodamr "
        strSQL += " WHERE odamr_key = " & refCon & " "
        dtTemp = modCommon.MSSQL_SELECT(msCon, strSQL, "")

        ' Only the first matching row is read, and a missing key yields an empty string rather
        ' than Nothing.
        If dtTemp.Rows.Count < 1 Then
            returndata = ""
        Else
            ' Appending an empty string turns a DBNull column into "" before Trim runs.
            returndata = Trim(dtTemp.Rows(0)("odamr_dctr_lics") & "")
        End If

        Return returndata

    End Function
    Private Function epaReadFromDr(dR As DataRow) As emrProADRGRecord
        Dim rtnVal As New emrProADRGRecord
        rtnVal.Initialize()

        ' 순번, 입원연번 and 단가 are copied as raw column values, while the text columns go through & ""
        ' and Trim, which maps DBNull to an empty string.
        rtnVal.순번 = dR("순번")
        rtnVal.입원연번 = dR("입원연번")
        rtnVal.등록번호 = Trim(dR("등록번호") & "")
        rtnVal.구분 = Trim(dR("구분") & "")
        rtnVal.개시일 = Trim(dR("개시일") & "")
        rtnVal.종료일 = Trim(dR("종료일") & "")
        rtnVal.작성자 = Trim(dR("작성자") & "")
        rtnVal.산정코드 = Trim(dR("산정코드") & "")
        rtnVal.상태 = Trim(dR("상태") & "")
        rtnVal.단가 = dR("단가")
        rtnVal.버전 = Trim(dR("버전") & "")
        rtnVal.치매평가점수 = Trim(dR("치매평가점수") & "")

        rtnVal.심사완료 = Trim(dR("심사완료") & "")
        ' Val gives 0 for empty or non-numeric text, so a DBNull 청구일련번호 becomes "" and then 0.
        rtnVal.청구일련번호 = Val(Trim(dR("청구일련번호") & ""))
        rtnVal.등록 = Trim(dR("등록") & "")
        rtnVal.등록일시 = Trim(dR("등록일시") & "")
        rtnVal.수정 = Trim(dR("수정") & "")
        rtnVal.수정일시 = Trim(dR("수정일시") & "")
        rtnVal.삭제 = Trim(dR("삭제") & "")
        rtnVal.삭제일시 = Trim(dR("삭제일시") & "")

        Return rtnVal

    End Function
    Private Function ADRGSubSeek(msCon As SqlClient.SqlConnection, epaR As emrProADRGRecord) As String()
        Dim returnVal() As String = Nothing
        Dim strSQL As String
        Dim dtTemp As DataTable = Nothing
        Dim cnt As Integer = 0

        ' Slot 0 is left as Nothing and data starts at index 1, so UBound equals the row count.
        ' For example, three rows give UBound 3 and no rows give 0.
        Array.Resize(returnVal, 1)
        cnt = 0

        strSQL = " SELECT * FROM dbchart..장기요양점검표_자료  "
        strSQL += " WHERE 순번 = '" & epaR.순번 & "' "
        '같은 ADRG에 대한 정보가 중복저장되어있을수 있음
        strSQL += " AND 삭제 = '' "
        ' The ordering by 분류1 carries through to the array order the save routines receive.
        strSQL += " ORDER BY 분류1 ASC "

        dtTemp = modCommon.MSSQL_SELECT(msCon, strSQL, "")

        If dtTemp.Rows.Count > 0 Then
            For Each tmpRow As DataRow In dtTemp.Rows
                cnt += 1
                Array.Resize(returnVal, cnt + 1)
                returnVal(cnt) = Trim(tmpRow("자료") & "")
            Next
        End If

        dtTemp.Dispose()
        dtTemp = Nothing

        Return returnVal

    End Function
    Private Function adrgConv(msCon As SqlClient.SqlConnection, epjR As emrProJinryoRecord, jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord) As Boolean
        Dim epaR As New emrProADRGRecord
        Dim dtTemp As DataTable = Nothing
        Dim strSQL As String


        '기존 데이터 후순위로 마이그레이션 데이터 저장하므로 입력상태 확인 불필요
        strSQL = " SELECT * FROM dbchart..장기요양점검표_목록  "
        strSQL += " WHERE 입원연번 = '" & epjR.입원연번 & "' "
        strSQL += " AND 등록번호 = '" & Replace(epjR.등록번호, "'", "''") & "' "
        strSQL += " AND 개시일 = '" & Replace(epjR.내원일, "'", "''") & "' "
        strSQL += " AND 삭제 = '' "

        dtTemp = modCommon.MSSQL_SELECT(msCon, strSQL, "")

        ' With no list row there is nothing to convert, and False tells the caller so.
        If dtTemp.Rows.Count < 1 Then
            dtTemp.Dispose()
            dtTemp = Nothing

            Return False
        End If

        For Each tmpRow As DataRow In dtTemp.Rows
            epaR = epaReadFromDr(tmpRow)
            epaR.작성자이름 = epUserNameSeek(msCon, epaR.작성자)

            epaR.평가표자료 = ADRGSubSeek(msCon, epaR)

            ' A record whose detail array holds only the empty slot 0 is skipped.
            If UBound(epaR.평가표자료) >= 1 Then
                Select Case Trim(epaR.구분)
                    Case "환자평가표"
                        ' Version 090 has its own save routine, and every other version, blank
                        ' included, goes to ltcDRGSave.
                        Select Case Trim(epaR.버전)
                            Case "090"
                                ltcDRGSave090(epaR, epjR, jrR)
                            Case Else
                                ltcDRGSave(epaR, epjR, jrR)
                        End Select
                    Case "폐렴"
                        ' The start date is compared as text, which orders correctly only for the
                        ' same zero-padded date form. Records on or after the cutoff use the
                        ' shared specifySave with 1, 2 or 3 per category.
                        If (Trim(epaR.개시일) >= "2019-11-01") Then
                            specifySave(epaR, epjR, jrR, 1)
                        Else
                            pneSave(epaR, epjR, jrR)
                        End If
                    Case "패혈증"
                        If (Trim(epaR.개시일) >= "2019-11-01") Then
                            specifySave(epaR, epjR, jrR, 2)
                        Else
                            SEPSave(epaR, epjR, jrR)
                        End If
                    ' 체내출혈 records before the cutoff, and any other 구분 value, are not saved.
                    Case "체내출혈"
                        If (Trim(epaR.개시일) >= "2019-11-01") Then
                            specifySave(epaR, epjR, jrR, 3)
                        End If
                End Select
            End If

        Next

        dtTemp.Dispose()
        dtTemp = Nothing

        ' True is returned whenever a list row existed, even if every row was skipped.
        Return True

    End Function

End Class
