' Fills the connection fields, date range and business combo with defaults, then initializes selR
' and calls tmpCreate, always returning True.
Imports System.Data.OleDb
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports System.Drawing.Printing
Imports pelnodexModCommon

Partial Public Class frmOtherType5
    Inherits DevComponents.DotNetBar.OfficeForm

    Public Function firstSetting() As Boolean
        txtServer.Text = COMNAME
        txtDatabase.Text = "Welvavik_NC"
        txtID.Text = "sa"
        txtPassword.Text = ""
        ' Formatting Now to a date-only string and converting it back drops the time, so a 15:30
        ' run sets both pickers to today at midnight.
        dtpSymd.Value = Format(Now, "yyyy-MM-dd")
        dtpEymd.Value = Format(Now, "yyyy-MM-dd")

        With cmbSaup
            .Items.Add("01 사업자")
            .Items.Add("02 사업자")
            .Text = "01 사업자"
            ' Locks the combo on the first entry so users cannot switch it.
            .Enabled = False
        End With
        selR.Initialize()
        tmpCreate()
        Return True
    End Function

End Class
