' Prepares the conversion form's defaults, lets the user pick a data folder, copies the form's
' choices into selR as plain strings and flags, and locks the tabs during work. LineCheck turns
' comma-separated text into tab-separated text but leaves commas inside single quotes alone.
Imports MySql.Data.MySqlClient
Imports GrapeCity.Spreadsheet

Partial Public Class frmOtherType7
    Inherits DevComponents.DotNetBar.OfficeForm

    Public Function firstSetting() As Boolean

        dtpSymd.Value = "1999-01-01"
        dtpEymd.Value = Format(Now, "yyyy-MM-dd")


        ' The combo holds one disabled entry, so selectRecordSetting always reads "01" as Saup.
        With Me.cmbSaup
            .Items.Add("01 사업자")
            .Text = "01 사업자"
            .Enabled = False
        End With

        selR.Initialize()
        firstSetting = True

    End Function

    Private Sub cmdUDir_Click(sender As System.Object, e As System.EventArgs) Handles cmdDir.Click
        With fbdlgConv
            ' The dialog result is ignored, so the text box takes whatever SelectedPath holds,
            ' even after a cancel.
            .ShowDialog()
            txtDataDir.Text = .SelectedPath
        End With
    End Sub

    Private Function LineCheck(lineRec As String) As String

        Dim lineLen As Long = Len(lineRec)
        Dim oneunit, cellStr As String
        Dim i As Long
        Dim spaceKey As Boolean = False

        cellStr = ""

        For i = 1 To lineLen

            oneunit = Mid(lineRec, i, 1)
            ' Each quote toggles the quoted state and is kept in the output, so "a,'b,c',d"
            ' becomes "a<Tab>'b,c'<Tab>d".
            If Trim(oneunit) = "'" Then
                If spaceKey Then
                    spaceKey = False
                Else
                    spaceKey = True

                End If
            End If

            If Not spaceKey And Trim(oneunit) = "," Then
                oneunit = vbTab
            End If
            cellStr = cellStr & oneunit

        Next

        LineCheck = cellStr

    End Function

    Private Sub selectRecordSetting()
        With selR
            .dataDir = Trim(txtDataDir.Text)
            ' "0" stays when neither option is checked; Weibgu below follows the same rule.
            .hosGubun = "0"
            If optMedical.Checked Then
                .hosGubun = "1"   '의료
            ElseIf optLongterm.Checked Then
                .hosGubun = "2"   '요양
            End If
            .Saup = Microsoft.VisualBasic.Left(cmbSaup.Text, 2)
            .Weibgu = "0"
            If optIb.Checked Then
                .Weibgu = "1"   '입원
            ElseIf optWe.Checked Then
                .Weibgu = "2"   '외래
            End If
            ' Dates become eight-digit strings, so 1999-01-01 becomes "19990101".
            .Symd = Format(dtpSymd.Value, "yyyyMMdd")
            .Eymd = Format(dtpEymd.Value, "yyyyMMdd")

            .jinryoDelete = False
            If chkDel.Checked Then
                .jinryoDelete = True
            End If
        End With
    End Sub

    Private Sub buttonEnabled(nEnabled As Boolean)
        ' Locks the entire tab control rather than single buttons, so no conversion can start while
        ' one runs.
        tabConv.Enabled = nEnabled
    End Sub
End Class
