' Stand-in for DevComponents DotNetBar GroupPanel, ReflectionLabel and TextBoxX: plain Panel (with a
' border), Label (drawing its text without markup) and TextBox that keep the style values they are given.
Namespace DevComponents.DotNetBar.Controls

    Public Class GroupPanel
        Inherits Panel

        Public Sub New()
            BorderStyle = BorderStyle.FixedSingle
        End Sub

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property DisabledBackColor As Color
        Public ReadOnly Property Style As New ElementStyle
        Public ReadOnly Property StyleMouseDown As New ElementStyle
        Public ReadOnly Property StyleMouseOver As New ElementStyle

    End Class

    Public Class ReflectionLabel
        Inherits Label

        Public ReadOnly Property BackgroundStyle As New ElementStyle

        ' The designers give the title in DotNetBar's markup (<b><font ...>); it is drawn without the tags.
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim plain As String = System.Text.RegularExpressions.Regex.Replace(Text, "<[^>]*>", "")
            TextRenderer.DrawText(e.Graphics, plain, Font, ClientRectangle, ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
        End Sub

    End Class

    Public Class TextBoxX
        Inherits TextBox

        Public ReadOnly Property Border As New ElementStyle
        Public Property PreventEnterBeep As Boolean

    End Class

End Namespace
