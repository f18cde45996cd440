' Stand-in for DevComponents DotNetBar LabelX: a plain Label; TextAlignment/TextLineAlignment map onto TextAlign.
Namespace DevComponents.DotNetBar

    Public Class LabelX
        Inherits Label

        Private mAlign As StringAlignment = StringAlignment.Near
        Private mLineAlign As StringAlignment = StringAlignment.Center

        ''' <summary>
        ''' Nothing here reads BackgroundStyle, so background and border settings made on it never
        ''' show, unlike DotNetBar's LabelX, which paints them.
        ''' </summary>
        Public ReadOnly Property BackgroundStyle As New ElementStyle

        Public Property TextAlignment As StringAlignment
            Get
                Return mAlign
            End Get
            Set(value As StringAlignment)
                mAlign = value
                SetAlign()
            End Set
        End Property

        Public Property TextLineAlignment As StringAlignment
            Get
                Return mLineAlign
            End Get
            Set(value As StringAlignment)
                mLineAlign = value
                SetAlign()
            End Set
        End Property

        Private Sub SetAlign()
            ' ContentAlignment values are bit flags: row (top/middle/bottom) times column (left/center/right).
            Dim row As Integer = If(mLineAlign = StringAlignment.Near, 1, If(mLineAlign = StringAlignment.Center, 16, 256))
            Dim col As Integer = If(mAlign = StringAlignment.Near, 1, If(mAlign = StringAlignment.Center, 2, 4))
            TextAlign = CType(row * col, ContentAlignment)
        End Sub

    End Class

End Namespace
