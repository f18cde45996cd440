' Reads the stored diagnosis rows for one patient code from a table in the nix database,
' optionally limited to one day. Each row is split into up to 12 diagnosis slots. Every slot with
' a code becomes one js record: header fields are copied from the jr record, and the slot's own
' code, date and details are added. Each record is inserted into the js table of the jinryo
' database.
Imports System.Data.SqlClient

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Returns False only when the query finds no rows. Otherwise it returns True after the loop,
    ''' even if every slot's code was blank and nothing was inserted.
    ''' </summary>
    Private Function jsConv(ByVal msCon As SqlClient.SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord, ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByVal disTbl As String, Optional ByVal onDay As Boolean = False, Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim i As Integer
        Dim rsTmp As DataTable
        Dim SQL As String
        Dim jsR As pelnodexCalculateStructure.clsCalculateStructure.jsRecord
        Dim disR As nixDisRecord
        Dim fromCode As String
        Dim fromPart As String

        jsR = New pelnodexCalculateStructure.clsCalculateStructure.jsRecord
        fromCode = ""
        fromPart = ""
        i = 0

        '주진단
        SQL = " SELECT * FROM " & msR.nixJDbName & ".." & disTbl & " "
        ' Single quotes are doubled so that a code containing an apostrophe stays inside the SQL
        ' literal.
        SQL = SQL & " WHERE code = '" & Replace(nlR.Code, "'", "''") & "' "
        If onDay = True Then
            SQL = SQL & " AND ymd = '" & Replace(nlR.Ymd, "'", "''") & "' "
        End If
        ' Ordering by key and then by no fixes the order in which Dup numbers are given out.
        SQL = SQL & " ORDER BY [key] ASC, no ASC "
        rsTmp = pelnodexModCommon.modCommon.MSSQL_SELECT(msCon, SQL, "")
        If rsTmp.Rows.Count < 1 Then
            rsTmp = Nothing
            Return False
        End If

        For Each row As DataRow In rsTmp.Rows
            disR = nixDisReadFromDr(row, onDay)
            For ni As Integer = 1 To 12
                ' Blank slots are skipped before i is incremented, so they use up no Dup number.
                If Trim(disR.ndsR(ni).Code) = "" Then Continue For
                i = i + 1
                ' The same jsR is filled for every slot, so it is reset first to keep values from
                ' the previous slot from carrying over.
                jsR.Initialize()
                jsR.jrAuto = jrR.Auto
                jsR.Saup = Trim(jrR.Saup)
                jsR.Weibgu = Trim(jrR.Weibgu)
                jsR.Chart = Trim(jrR.Chart)
                jsR.Yuhyung = Trim(jrR.Yuhyung)
                jsR.Jinchal = Trim(jrR.Jinchal)
                jsR.Dd = Trim(jrR.Dd)
                jsR.Ymd = Trim(jrR.Ymd)
                ' Dup runs across all rows. For example, three codes in the first row and two in
                ' the second are numbered 1 to 5.
                jsR.Dup = i
                fromPart = ""
                fromCode = Replace(disR.ndsR(ni).Code, ".", "")
                ' A trailing sign sets the part and is stripped from the code. For example,
                ' "M51.1-" loses its dot to become "M511-", which gives part "L" and code "M511".
                Select Case Microsoft.VisualBasic.Right(fromCode, 1)
                    Case "-"
                        fromPart = "L"
                        fromCode = Microsoft.VisualBasic.Left(fromCode, Len(fromCode) - 1)
                    Case "+"
                        fromPart = "R"
                        fromCode = Microsoft.VisualBasic.Left(fromCode, Len(fromCode) - 1)
                    Case "*"
                        fromPart = "B"
                        fromCode = Microsoft.VisualBasic.Left(fromCode, Len(fromCode) - 1)
                End Select
                jsR.skCode = fromCode
                jsR.Symd = disR.ndsR(ni).Day
                jsR.Kwamok = disR.ndsR(ni).Kwa
                jsR.Sanghae = disR.ndsR(ni).Sang
                jsR.SpecialCode = disR.ndsR(ni).Tuk
                jsR.Result = disR.ndsR(ni).Kulka
                jsR.Username = disR.ndsR(ni).disID
                jsR.Part = fromPart
                jsR.Js1 = ""
                jsR.Js2 = ""
                jsR.Js3 = ""
                jsR.docKind = jrR.Etc10
                jsR.docMeonheo = jrR.Etc11
                jsR.Etc4 = disR.ndsR(ni).Nm

                Call modOtherConversion.jsTableInsert(msR.jinryoDbName, msR.jsTable, jsR)
            Next ni
        Next row
        rsTmp = Nothing
        Return True
    End Function
End Class
