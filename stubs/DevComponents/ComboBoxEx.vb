' Stand-in for DevComponents DotNetBar ComboBoxEx: a plain ComboBox that draws its items as text itself,
' since the designers set DrawMode OwnerDrawFixed and attach no DrawItem handler.
Namespace DevComponents.DotNetBar.Controls

    Public Class ComboBoxEx
        Inherits ComboBox

        Public Property Style As eDotNetBarStyle

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < Items.Count Then
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

    End Class

End Namespace
