' Converts diagnosis rows from a disease table into jsRecord entries and inserts each one into the
' target table. Each row has up to twelve code slots, and every filled slot becomes one insert. A
' trailing marker on each code sets Part, and the patient fields come from jrR. Returns False when
' no rows match.
Option Strict Off
Option Explicit On

Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.Data.SqlClient
Imports cspCalculateStructure.clsCalculateStructure
Imports cspModCommon.modCommon

Partial Public Class frmOtherType13
    Inherits DevComponents.DotNetBar.OfficeForm

    '다른컴에서 넘어 왔을 경우 동작
    '==========================================================================================================
    Private Function jsConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord,
                            ByVal jrR As jrRecord, ByVal disTbl As String, Optional ByVal onDay As Boolean = False,
                            Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim i As Integer
        Dim Dt As DataTable
        Dim strSql As String
        Dim jsR As New cspCalculateStructure.clsCalculateStructure.jsRecord

        Dim nDisR As nixDisRecord
        Dim disNm As String = ""
        Dim disStr As String = ""
        Dim oneKey As Integer = 0

        ' The database and table names are joined with ".." so the default schema is used; only
        ' the code and ymd values have their single quotes doubled.
        strSql = " SELECT * FROM " & msR.nixJDbName & ".." & disTbl & " "
        strSql = strSql & " WHERE code = '" & Replace(nlR.Code, "'", "''") & "' "
        ' When onDay is set, the query is limited to the record's date, and the same flag is
        ' passed to the row reader.
        If onDay = True Then
            strSql = strSql & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        End If
        ' Ordering by key and then no fixes the insert order, and so the Dup numbers.
        strSql = strSql & " ORDER BY [key] ASC, no ASC "

        Dt = MSSQL_SELECT(msCon, strSql, "")
        ' An empty result returns False with nothing inserted.
        If Dt.Rows.Count < 1 Then
            Dt = Nothing
            Return False
        End If

        For Each tmpRow As DataRow In Dt.Rows
            nDisR = nixDisReadFromDr(tmpRow, onDay)
            For i = 1 To 12
                ' A blank slot is skipped without using up a Dup number.
                If Trim(nDisR.ndsR(i).Code) = "" Then Continue For
                ' oneKey runs across all rows, so three codes in row one and two in row two get
                ' Dup 1 to 5.
                oneKey += 1
                ' The same jsR instance is reused for every insert, so it is reset for each slot.
                jsR.Initialize()
                jsR.jrAuto = jrR.Auto
                jsR.Saup = Trim(jrR.Saup)
                jsR.Weibgu = Trim(jrR.Weibgu)
                jsR.Chart = Trim(jrR.Chart)
                jsR.Yuhyung = Trim(jrR.Yuhyung)
                jsR.Jinchal = Trim(jrR.Jinchal)
                jsR.Dd = Trim(jrR.Dd)
                jsR.Ymd = Trim(jrR.Ymd)
                jsR.Dup = oneKey
                disStr = ""
                ' Dots are removed first, then one trailing marker is stripped: "J45.9-" becomes
                ' "J459" with Part "L", "+" gives "R", "*" gives "B", and no marker leaves Part
                ' empty.
                disNm = Replace(nDisR.ndsR(i).Code, ".", "")
                Select Case Microsoft.VisualBasic.Right(disNm, 1)
                    Case "-"
                        disStr = "L"
                        disNm = Microsoft.VisualBasic.Left(disNm, Len(disNm) - 1)
                    Case "+"
                        disStr = "R"
                        disNm = Microsoft.VisualBasic.Left(disNm, Len(disNm) - 1)
                    Case "*"
                        disStr = "B"
                        disNm = Microsoft.VisualBasic.Left(disNm, Len(disNm) - 1)
                End Select

                jsR.skCode = disNm

                jsR.Symd = nDisR.ndsR(i).Day
                jsR.Kwamok = nDisR.ndsR(i).Kwa

                jsR.Sanghae = nDisR.ndsR(i).Sang
                jsR.SpecialCode = nDisR.ndsR(i).Tuk

                jsR.Result = nDisR.ndsR(i).Kulka
                jsR.Username = nDisR.ndsR(i).disID
                jsR.Part = disStr
                jsR.Js1 = ""
                jsR.Js2 = ""
                jsR.Js3 = ""
                jsR.docKind = jrR.Etc10
                jsR.docMeonheo = jrR.Etc11
                jsR.Etc4 = nDisR.ndsR(i).Nm
                modOtherConversion.jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
            Next i
        Next tmpRow
        Dt = Nothing
        ' Returns True once any row was read, even if every slot was blank.
        Return True
    End Function

End Class
