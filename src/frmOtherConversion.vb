' A form whose buttons open other modal dialogs, each shown with ShowDialog and disposed once it
' closes. Command1 runs a two-step path in which a selection dialog is shown first, and then the
' value TYPE1NO, read after it closes, picks which dialog follows. The other command buttons skip
' the selection step and always open one fixed dialog. The exit button hides the form instead of
' closing it.
Imports FarPoint.Win.Spread
Imports MySql.Data.MySqlClient
Imports GrapeCity.Spreadsheet
Imports System.Data.OracleClient
Partial Public Class frmOtherConversion

    ''' <summary>
    ''' bReopened limits the retry to one nested call. For example, if TYPE1NO is "2" and then "5",
    ''' the nested call opens frmOtherType5 and returns, and then the outer call disposes its own
    ''' selection dialog.
    ''' </summary>
    Sub loadotherType20(Optional ByVal bReopened As Boolean = False)
        Dim otherType1 As New frmOtherType1
        otherType1.ShowDialog()
        ' Cases are matched as text, so a value such as "05" falls to Case Else rather than
        ' matching "5".
        Select Case TYPE1NO

            Case "0"
                Dim otherType2ase = New frmOtherType2
                otherType2ase.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so each branch
                ' disposes its dialog explicitly.
                otherType2ase.Dispose()

            Case "3"
                Dim otherType2ase = New frmOtherType3
                otherType2ase.ShowDialog()
                otherType2ase.Dispose()
            Case "4"
                Dim otherType = New frmOtherType4
                otherType.ShowDialog()
                otherType.Dispose()
            Case "5"
                Dim otherType = New frmOtherType5
                otherType.ShowDialog()
                otherType.Dispose()
            Case "6"
                Dim otherType = New frmOtherType6
                otherType.ShowDialog()
                otherType.Dispose()
            Case "7"
                Dim otherType = New frmOtherType7
                otherType.ShowDialog()
                otherType.Dispose()
            Case "8"
                Dim otherType = New frmOtherType8
                otherType.ShowDialog()
                otherType.Dispose()
            Case "9"
                Dim otherType = New frmOtherType9
                otherType.ShowDialog()
                otherType.Dispose()

            Case "10"
                Dim otherType = New frmOtherType10
                otherType.ShowDialog()
                otherType.Dispose()
            Case "11"
                Dim otherType = New frmOtherType11
                otherType.ShowDialog()
                otherType.Dispose()
            Case "12"
                Dim otherType = New frmOtherType12
                otherType.ShowDialog()
                otherType.Dispose()
            Case "13"
                Dim otherType = New frmOtherType13
                otherType.ShowDialog()
                otherType.Dispose()
            Case "14"
                Dim otherType = New frmOtherType14
                otherType.ShowDialog()
                otherType.Dispose()
            Case "15"
                Dim otherType = New frmOtherType15
                otherType.ShowDialog()
                otherType.Dispose()

            ' Any unmatched value, including "1" and "2", reopens the selection dialog once and
            ' then opens the dialog of the new choice; an unmatched value again returns without one.
            Case Else
                If Not bReopened Then Call loadotherType20(True)

        End Select
        ' The selection dialog is disposed only after the chosen dialog, or the nested retry, has
        ' finished.
        otherType1.Dispose()

    End Sub

    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click
        ' Called without an argument, so bReopened is False and one retry is allowed.
        Call loadotherType20()


    End Sub


    ''' <summary>
    ''' Button numbers do not follow form numbers; for example, Command7 opens frmOtherType5 and
    ''' Command9 opens frmOtherType8.
    ''' </summary>
    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click

        Dim frm = New frmOtherType3
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub Command3_Click(sender As Object, e As EventArgs) Handles Command3.Click

        Dim frm = New frmOtherType4
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub Command7_Click(sender As Object, e As EventArgs) Handles Command7.Click

        Dim frm = New frmOtherType5
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub Command6_Click(sender As Object, e As EventArgs) Handles Command6.Click

        Dim frm = New frmOtherType6
        frm.ShowDialog()
        frm.Dispose()
    End Sub
    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click

        Dim frm = New frmOtherType7
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub Command9_Click(sender As Object, e As EventArgs) Handles Command9.Click

        Dim frm = New frmOtherType8
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        ' Hiding keeps this instance and its control state alive, so showing it again returns the
        ' same form.
        Me.Hide()
    End Sub

    Private Sub frmOtherConversion_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
