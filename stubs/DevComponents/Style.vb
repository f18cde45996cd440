' Stand-in for DevComponents DotNetBar: the style objects and enumerations that the designer files set.
' They only hold the values; the stand-in controls draw as plain Windows Forms controls.
Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' ItemStyleFrame creates its four ColorEx values along with itself, so designer code can set a
    ''' member such as BackColor1.Color directly. ElementStyle.Class starts as an empty string
    ''' rather than Nothing.
    ''' </summary>
    Public Enum eColorSchemePart
        None
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
        BarBackground
        BarBackground2
        BarDockedBorder
        ItemBackground
        ItemBackground2
    End Enum

    Public Enum eCornerType
        Inherit
        Square
        Rounded
        Diagonal
    End Enum

    Public Enum eBorderType
        None
        SingleLine
    End Enum

    Public Enum eDotNetBarStyle
        OfficeXP
        Office2003
        VS2005
        Office2007
        Office2010
        Windows7
        StyleManagerControlled
        Metro
        OfficeMobile2014
        Office2016
    End Enum

    Public Enum eOrientation
        Horizontal
        Vertical
    End Enum

    Public Enum eStyleBorderType
        None
        Solid
    End Enum

    Public Enum eStyleTextAlignment
        Near
        Center
        Far
    End Enum

    Public Enum eShortcut
        None
        AltDown
        AltDownArrow
    End Enum

    Public Class ColorEx
        Public Property ColorSchemePart As eColorSchemePart
        Public Property Color As Color
    End Class

    ''' <summary>PanelEx.Style</summary>
    Public Class ItemStyleFrame
        Public Property Alignment As StringAlignment
        Public Property BackColor1 As New ColorEx
        Public Property BackColor2 As New ColorEx
        Public Property BorderColor As New ColorEx
        Public Property ForeColor As New ColorEx
        Public Property Border As eBorderType
        Public Property GradientAngle As Integer
    End Class

    ''' <summary>BackgroundStyle, TileStyle and the like.</summary>
    Public Class ElementStyle
        Public Property [Class] As String = ""
        Public Property CornerType As eCornerType
        Public Property CornerDiameter As Integer
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorGradientAngle As Integer
        Public Property BorderColorSchemePart As eColorSchemePart
        Public Property BorderTopColorSchemePart As eColorSchemePart
        Public Property BorderTop As eStyleBorderType
        Public Property BorderBottom As eStyleBorderType
        Public Property BorderLeft As eStyleBorderType
        Public Property BorderRight As eStyleBorderType
        Public Property BorderTopWidth As Integer
        Public Property BorderBottomWidth As Integer
        Public Property BorderLeftWidth As Integer
        Public Property BorderRightWidth As Integer
        Public Property TextAlignment As eStyleTextAlignment
        Public Property TextLineAlignment As eStyleTextAlignment
        Public Property TextColorSchemePart As eColorSchemePart
    End Class

End Namespace
