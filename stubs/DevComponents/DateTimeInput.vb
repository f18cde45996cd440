' Stand-in for DevComponents DotNetBar DateTimeInput: a plain DateTimePicker (Value As Date); the drop-down
' button and month calendar settings only hold their values.
Namespace DevComponents.Editors

    Public Class InputButtonSettings
        Public Property Shortcut As DevComponents.DotNetBar.eShortcut
        Public Property Visible As Boolean
    End Class

End Namespace

Namespace DevComponents.Editors.DateTimeAdv

    Public Class MonthCalendarItem
        Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property CommandsBackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property NavigationBackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public Property CalendarDimensions As Size
        Public Property ClearButtonVisible As Boolean
        Public Property DisplayMonth As Date
        Public Property TodayButtonVisible As Boolean
    End Class

    Public Class DateTimeInput
        Inherits DateTimePicker
        Implements ISupportInitialize

        Public Sub New()
            Format = DateTimePickerFormat.Short
        End Sub

        Public ReadOnly Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public ReadOnly Property ButtonDropDown As New DevComponents.Editors.InputButtonSettings
        ''' <summary>
        ''' Setting this only stores the flag, while DotNetBar's DateTimeInput opens or closes its
        ''' popup calendar with it.
        ''' </summary>
        Public Property IsPopupCalendarOpen As Boolean
        Public ReadOnly Property MonthCalendar As New MonthCalendarItem
        Public Property Style As DevComponents.DotNetBar.eDotNetBarStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
