' Stand-in for DevComponents DotNetBar ButtonX: a plain Button; TextAlignment maps onto TextAlign,
' the colour and symbol settings only hold their values.
Namespace DevComponents.DotNetBar

    Public Enum eButtonColor
        BlueWithBackground
        OrangeWithBackground
        BlueOrb
        Flat
    End Enum

    Public Enum eButtonTextAlignment
        Center
        Left
        Near
    End Enum

    Public Class ButtonX
        Inherits Button

        Private mTextAlignment As eButtonTextAlignment = eButtonTextAlignment.Center

        ''' <summary>
        ''' DotNetBar's ButtonX paints with its colour, pulse and symbol settings, but this plain
        ''' Button never reads them.
        ''' </summary>
        Public Property ColorTable As eButtonColor
        Public Property PulseSpeed As Integer
        Public Property Style As eDotNetBarStyle
        Public Property Symbol As String = ""
        Public Property SymbolColor As Color
        Public Property SymbolSize As Single

        Public Property TextAlignment As eButtonTextAlignment
            Get
                Return mTextAlignment
            End Get
            Set(value As eButtonTextAlignment)
                mTextAlignment = value
                TextAlign = If(value = eButtonTextAlignment.Center, ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft)
            End Set
        End Property

    End Class

End Namespace
