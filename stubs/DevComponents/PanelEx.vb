' Stand-in for DevComponents DotNetBar PanelEx: a plain Panel that keeps the style values it is given.
Namespace DevComponents.DotNetBar

    Public Class PanelEx
        Inherits Panel

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property DisabledBackColor As Color
        Public ReadOnly Property Style As New ItemStyleFrame

    End Class

End Namespace
