' Converts each row of bs_req_hosp, read through the given SQL Server connection, into a dp
' record, taking rows in cnt order. Each row's reqgb picks the record group, and its hkind can set
' a fixed reference value. The record is then inserted and the progress bar on motherForm
' advances. kcomCodeSeek zero-pads short numeric codes to eight digits.
Imports cspModCommon

Partial Public Class frmOtherType11
    Inherits DevComponents.DotNetBar.OfficeForm

#Region "위탁검사요양기관 변환"
    Private Sub sutakConv(ByVal msCon As SqlClient.SqlConnection)
        Dim mySQL As String
        Dim adsMain As DataTable

        Dim i As Integer
        Dim s As Integer
        Dim dpir As New modOtherStructure.dpRecord

        motherForm.barSub.Value = 0
        motherForm.lblInfoMain.Text = ""
        motherForm.lblInfoSub.Text = ""
        ' The dp table is created before the source query, so it exists even when the run stops on
        ' an empty result.
        modCommon.TableCreate(modCommon.myCon, "", modCommon.WSREC.DBDir, "dp")

        mySQL = " SELECT * FROM bs_req_hosp "
        mySQL &= " ORDER BY cnt ASC "
        adsMain = modCommon.MSSQL_SELECT(msCon, mySQL, "")
        If adsMain.Rows.Count < 1 Then
            MsgBox("위탁검사 요양기관이 없습니다.!!", MsgBoxStyle.Information, "예 시 회 사 (주)")
            adsMain = Nothing
            Exit Sub
        End If
        s = adsMain.Rows.Count
        i = 0

        For Each dRow As DataRow In adsMain.Rows
            ' Lets the form repaint the progress bar while the loop runs.
            Application.DoEvents()
            i += 1

            Dim bohumCNT As Integer = CInt(dRow("cnt"))
            Dim reqgb As String = Trim(dRow("reqgb") & "")
            Dim hkind As String = Trim(dRow("hkind") & "")

            ' One record object is reused for every row, so it is reset here to keep the previous
            ' row's fields from carrying over.
            dpir.Initialize()

            ' A reqgb other than "0" or "1" leaves the record as initialized, yet it is still
            ' inserted.
            Select Case Trim(reqgb)
                Case "0"
                    dpir.Gubun = "04"
                    ' The count is padded to two digits, so 5 becomes "05".
                    dpir.Code = Format(bohumCNT, "00")
                    dpir.Yoyangkiho = Trim(dRow("hgiho") & "")
                    dpir.Myung = Trim(dRow("hname") & "")

                    Select Case Trim(hkind)
                        Case "1"
                            dpir.Chamgo = "3022304545"
                        Case "2"
                            dpir.Chamgo = "2518253737"
                        Case "3"
                            dpir.Chamgo = "2015202121"
                        Case "4"
                            dpir.Chamgo = "1511151515"
                    End Select

                Case "1" '일반기관
                    dpir.Gubun = "01"
                    dpir.Code = Format(bohumCNT, "00")
                    dpir.Yoyangkiho = Trim(dRow("hgiho") & "")
                    dpir.Myung = Trim(dRow("hname") & "")
                    dpir.Chamgo = "00"
            End Select

            Call modOtherConversion.dpTableInsert(dpir)

            With motherForm.barSub
                ' For example, the 3rd of 12 rows gives 3 / 12 * 100 = 25 %.
                .Value = CLng(i / s * 100)
                .Text = .Value & " %"
            End With
        Next

        adsMain = Nothing
        MsgBox("위탁검사요양기관 변환이 완료되었습니다.!!!", MsgBoxStyle.Information, "예 시 회 사 (주)")

    End Sub

    Private Function kcomCodeSeek(ByVal mainCD As String) As String

        If IsNumeric(mainCD) = True Then
            ' Example: "123" becomes "00000123". A non-numeric code, or one longer than eight
            ' characters, is returned as given.
            If Len(mainCD) <= 8 Then
                kcomCodeSeek = Format(Val(mainCD), "00000000")
            Else
                kcomCodeSeek = mainCD
            End If
        Else
            kcomCodeSeek = mainCD
        End If

    End Function
#End Region


End Class
