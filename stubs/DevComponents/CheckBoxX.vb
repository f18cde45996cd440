' Stand-in for DevComponents DotNetBar CheckBoxX: a plain CheckBox. With CheckBoxStyle RadioButton it
' behaves as a radio button: a click checks it, and checking it clears the other radio-style CheckBoxX
' of the same container.
Namespace DevComponents.DotNetBar

    Public Enum eCheckBoxStyle
        CheckBox
        RadioButton
    End Enum

End Namespace

Namespace DevComponents.DotNetBar.Controls

    Public Class CheckBoxX
        Inherits CheckBox

        Private mCheckBoxStyle As eCheckBoxStyle = eCheckBoxStyle.CheckBox

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle

        Public Property CheckBoxStyle As eCheckBoxStyle
            Get
                Return mCheckBoxStyle
            End Get
            Set(value As eCheckBoxStyle)
                mCheckBoxStyle = value
                ' A radio button is not unchecked by a click: OnClick checks it instead.
                AutoCheck = (value <> eCheckBoxStyle.RadioButton)
            End Set
        End Property

        ''' <summary>"Y" when checked, "N" when not; setting it checks or clears the box.</summary>
        Public Property CheckValue As Object
            Get
                Return If(Checked, "Y", "N")
            End Get
            Set(value As Object)
                Checked = (CStr(value) = "Y")
            End Set
        End Property

        Public Property TextColor As Color
            Get
                Return ForeColor
            End Get
            Set(value As Color)
                ForeColor = value
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If mCheckBoxStyle = eCheckBoxStyle.RadioButton Then Checked = True
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If Checked AndAlso mCheckBoxStyle = eCheckBoxStyle.RadioButton AndAlso Parent IsNot Nothing Then
                For Each c As Control In Parent.Controls
                    Dim other As CheckBoxX = TryCast(c, CheckBoxX)
                    If other IsNot Nothing AndAlso other IsNot Me AndAlso other.CheckBoxStyle = eCheckBoxStyle.RadioButton Then other.Checked = False
                Next
            End If
            MyBase.OnCheckedChanged(e)
        End Sub

    End Class

End Namespace
