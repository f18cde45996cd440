' Each tile click embeds one of fifteen forms in the right-hand panel through subFormLoad,
' replacing whatever was shown there. subFormLoad turns the chosen form into a borderless child
' that fills the panel, sets this form as its motherForm and runs its firstSetting before showing
' it. Closing this form disposes it, and disposal releases myCon.
Imports pelnodexModCommon

Public Class frmOtherConversion
    Private Sub mtileType1_Click(sender As Object, e As EventArgs) Handles mtileType1.Click
        subFormLoad(frmOtherType1)

    End Sub

    ''' <summary>
    ''' tForm is typed Object so any of the forms can be passed, which makes the calls on it
    ''' late-bound: a form lacking motherForm or firstSetting fails only when its tile is clicked.
    ''' </summary>
    Private Sub subFormLoad(tForm As Object)

        ' Clearing first keeps at most one embedded form in the panel.
        pnlRight.Controls.Clear()

        With tForm
            ' A top-level form cannot be a child control, so this must be False before the form is
            ' added to pnlRight.
            .TopLevel = False
            .FormBorderStyle = FormBorderStyle.None
            .Dock = DockStyle.Fill
            ' Set before firstSetting runs, so firstSetting can already reach this form.
            .motherForm = Me
            .firstSetting()
            .Show()
        End With

        pnlRight.Controls.Add(tForm)

    End Sub

    Private Sub mtileType2_Click(sender As Object, e As EventArgs) Handles mtileType2.Click
        subFormLoad(frmOtherType2)
    End Sub

    Private Sub frmOtherConversion_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If Not myCon Is Nothing Then
            ' Close runs only when Ping answers, but Dispose and clearing the reference always
            ' run.
            If myCon.Ping Then
                myCon.Close()
            End If
            myCon.Dispose()
            myCon = Nothing
        End If
    End Sub

    Private Sub frmOtherConversion_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Dispose raises Disposed, which runs the myCon cleanup above.
        Dispose()
    End Sub

    Private Sub mtileType3_Click(sender As Object, e As EventArgs) Handles mtileType3.Click
        subFormLoad(frmOtherType3)
    End Sub

    Private Sub mtileType4_Click(sender As Object, e As EventArgs) Handles mtileType4.Click
        subFormLoad(frmOtherType4)
    End Sub

    Private Sub mtileType5_Click(sender As Object, e As EventArgs) Handles mtileType5.Click
        subFormLoad(frmOtherType5)
    End Sub

    Private Sub mtileType6_Click(sender As Object, e As EventArgs) Handles mtileType6.Click
        subFormLoad(frmOtherType6)
    End Sub

    Private Sub mtileType7_Click(sender As Object, e As EventArgs) Handles mtileType7.Click
        subFormLoad(frmOtherType7)
    End Sub

    Private Sub mtileType8_Click(sender As Object, e As EventArgs) Handles mtileType8.Click
        subFormLoad(frmOtherType8)
    End Sub

    Private Sub mtileType9Click(sender As Object, e As EventArgs) Handles mtileType9.Click
        subFormLoad(frmOtherType9)
    End Sub

    Private Sub mtileType10_Click(sender As Object, e As EventArgs) Handles mtileType10.Click
        subFormLoad(frmOtherType10)
    End Sub

    Private Sub mtileType11_Click(sender As Object, e As EventArgs) Handles mtileType11.Click
        subFormLoad(frmOtherType11)
    End Sub

    Private Sub mtileType12_Click(sender As Object, e As EventArgs) Handles mtileType12.Click
        subFormLoad(frmOtherType12)
    End Sub

    Private Sub mtileType13_Click(sender As Object, e As EventArgs) Handles mtileType13.Click
        subFormLoad(frmOtherType13)
    End Sub

    Private Sub mtileType14_Click(sender As Object, e As EventArgs) Handles mtileType14.Click
        subFormLoad(frmOtherType14)
    End Sub

    Private Sub mtileType15_Click(sender As Object, e As EventArgs) Handles mtileType15.Click
        subFormLoad(frmOtherType15)
    End Sub
End Class
