' Stand-in for DevComponents DotNetBar ProgressBarX: a bar (0..Maximum) that draws its Text over the filled part.
Namespace DevComponents.DotNetBar.Controls

    ''' <summary>
    ''' Fills Value's share of the range from Minimum to Maximum in flat light green, clamped to the
    ''' control's width, with Text on top when TextVisible is set; BackgroundStyle is never drawn.
    ''' </summary>
    Public Class ProgressBarX
        Inherits Control

        Private mValue As Integer
        Private mMaximum As Integer = 100

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property TextVisible As Boolean

        Public Property Minimum As Integer

        Public Property Maximum As Integer
            Get
                Return mMaximum
            End Get
            Set(value As Integer)
                mMaximum = value
                Invalidate()
            End Set
        End Property

        Public Property Value As Integer
            Get
                Return mValue
            End Get
            Set(value As Integer)
                mValue = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.Control)
            Dim span As Integer = Math.Max(1, mMaximum - Minimum)
            Dim part As Double = Math.Min(1.0, Math.Max(0.0, (mValue - Minimum) / span))
            e.Graphics.FillRectangle(Brushes.LightGreen, 0, 0, CInt(Width * part), Height)
            e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
            If TextVisible Then TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor)
        End Sub

    End Class

End Namespace
