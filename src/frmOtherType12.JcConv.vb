' Reads the rows whose [key] equals the given record's key from the table that msR names. It
' writes one jcRecord into msR.jcTable for each non-blank column from pre1 to pre30. Every written
' record copies its header fields from jrR. Dup is passed by reference and goes up by one for each
' record written, so numbering carries on across calls that share the same counter. The function
' returns False when no row matches and True otherwise.
Imports System.Data.SqlClient
Imports pelnodexModCommon

Partial Public Class frmOtherType12
    Inherits DevComponents.DotNetBar.OfficeForm

    ''' <summary>
    ''' Dup must hold the last number already used. For example, if Dup is 2 on entry and only pre1
    ''' and pre4 hold text, the records get Dup 3 and 4, and the caller sees 4 afterwards.
    ''' </summary>
    Private Function jcConv(ByVal msCon As SqlConnection, ByVal msR As monthSelectRecord, ByVal nlR As nixListRecord,
                                ByVal jrR As pelnodexCalculateStructure.clsCalculateStructure.jrRecord, ByRef Dup As Integer,
                                Optional ByVal oHanbang As Boolean = False) As Boolean
        Dim MyDt As DataTable
        Dim MyStr As String
        Dim TmpStr As String
        Dim jcR As pelnodexCalculateStructure.clsCalculateStructure.jcRecord

        jcR = New pelnodexCalculateStructure.clsCalculateStructure.jcRecord

        ' The database and table names are joined into the SQL as they are. Only the key is
        ' quoted, with each apostrophe doubled, and appending "" turns a Nothing key into an empty
        ' string.
        MyStr = " SELECT * FROM " & msR.nixJDbName & ".." & msR.nixChPreTbl & " "
        MyStr = MyStr & " WHERE [key] = '" & Replace(nlR.Key & "", "'", "''") & "' "
        MyStr = MyStr & " ORDER BY [key] ASC "

        MyDt = modCommon.MSSQL_SELECT(msCon, MyStr, "")

        ' When no row matches, nothing is inserted and Dup keeps its value.
        If MyDt.Rows.Count < 1 Then
            MyDt = Nothing

            jcConv = False
            Exit Function
        End If

        For Each MyDr As DataRow In MyDt.Rows
            ' The columns are visited in order from pre1 to pre30, so Dup numbers follow column
            ' order. Appending "" turns a DBNull column into an empty string.
            For ii As Integer = 1 To 30
                Select Case ii
                    Case 1
                        TmpStr = Trim(MyDr("pre1") & "")
                    Case 2
                        TmpStr = Trim(MyDr("pre2") & "")
                    Case 3
                        TmpStr = Trim(MyDr("pre3") & "")
                    Case 4
                        TmpStr = Trim(MyDr("pre4") & "")
                    Case 5
                        TmpStr = Trim(MyDr("pre5") & "")
                    Case 6
                        TmpStr = Trim(MyDr("pre6") & "")
                    Case 7
                        TmpStr = Trim(MyDr("pre7") & "")
                    Case 8
                        TmpStr = Trim(MyDr("pre8") & "")
                    Case 9
                        TmpStr = Trim(MyDr("pre9") & "")
                    Case 10
                        TmpStr = Trim(MyDr("pre10") & "")
                    Case 11
                        TmpStr = Trim(MyDr("pre11") & "")
                    Case 12
                        TmpStr = Trim(MyDr("pre12") & "")
                    Case 13
                        TmpStr = Trim(MyDr("pre13") & "")
                    Case 14
                        TmpStr = Trim(MyDr("pre14") & "")
                    Case 15
                        TmpStr = Trim(MyDr("pre15") & "")
                    Case 16
                        TmpStr = Trim(MyDr("pre16") & "")
                    Case 17
                        TmpStr = Trim(MyDr("pre17") & "")
                    Case 18
                        TmpStr = Trim(MyDr("pre18") & "")
                    Case 19
                        TmpStr = Trim(MyDr("pre19") & "")
                    Case 20
                        TmpStr = Trim(MyDr("pre20") & "")
                    Case 21
                        TmpStr = Trim(MyDr("pre21") & "")
                    Case 22
                        TmpStr = Trim(MyDr("pre22") & "")
                    Case 23
                        TmpStr = Trim(MyDr("pre23") & "")
                    Case 24
                        TmpStr = Trim(MyDr("pre24") & "")
                    Case 25
                        TmpStr = Trim(MyDr("pre25") & "")
                    Case 26
                        TmpStr = Trim(MyDr("pre26") & "")
                    Case 27
                        TmpStr = Trim(MyDr("pre27") & "")
                    Case 28
                        TmpStr = Trim(MyDr("pre28") & "")
                    Case 29
                        TmpStr = Trim(MyDr("pre29") & "")
                    Case 30
                        TmpStr = Trim(MyDr("pre30") & "")
                    Case Else
                        TmpStr = ""
                End Select

                ' A blank or whitespace-only column writes no record and uses no Dup number.
                If Trim(TmpStr) <> "" Then
                    Dup = Dup + 1

                    ' The same jcR instance is reused for every entry, so Initialize runs before
                    ' each fill.
                    jcR.Initialize()

                    jcR.jrAuto = jrR.Auto
                    jcR.Saup = jrR.Saup
                    jcR.Weibgu = jrR.Weibgu
                    jcR.Chart = jrR.Chart
                    jcR.Yuhyung = jrR.Yuhyung
                    jcR.Jinchal = jrR.Jinchal
                    jcR.Dd = Trim(jrR.Dd)
                    jcR.Ymd = Trim(jrR.Ymd)
                    jcR.Dup = Dup
                    ' Every record written here has chGubun set to "3". spGubun, spCode and ysCode
                    ' are empty and jyDup is 0.
                    jcR.chGubun = "3"
                    jcR.spGubun = ""
                    jcR.spCode = ""
                    jcR.ysCode = ""
                    jcR.jyDup = 0
                    ' The trimmed column text goes into Chamgo after passing through
                    ' modCommon.SqlStr with 0.
                    jcR.Chamgo = modCommon.SqlStr(TmpStr, 0)
                    jcR.Username = ""

                    ' Each insert goes to the jinryo database and jc table named in msR, one call
                    ' per non-blank column.
                    modOtherConversion.jcTableInsert(msR.jinryoDbName, msR.jcTable, jcR)
                End If
            Next ii
        Next

        MyDt.Dispose()
        MyDt = Nothing

        ' True is returned even when the matching rows had every pre column blank, so no record
        ' was written.
        jcConv = True
    End Function

End Class
