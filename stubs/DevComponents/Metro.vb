' Stand-in for DevComponents DotNetBar's items and metro tiles: MetroTilePanel lays its MetroTileItems
' out as buttons, and a click on a button raises the item's Click event.
Namespace DevComponents.DotNetBar

    Public Class BaseItem
        Inherits Component

        Public Event Click As EventHandler

        Public Property Name As String = ""
        Public Overridable Property Text As String = ""
        Public Property Visible As Boolean = True

        ''' <summary>Raises Click, as a click on the item's button does.</summary>
        Public Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

    End Class

    Public Class SubItemsCollection
        Inherits List(Of BaseItem)

        Friend Event ItemsAdded As EventHandler

        ''' <summary>
        ''' Only AddRange rebuilds the panel's buttons here, so items changed through Add, Insert or
        ''' Remove leave the panel as it was, unlike DotNetBar, where changes to the collection
        ''' update the display.
        ''' </summary>
        Public Overloads Sub AddRange(items As BaseItem())
            MyBase.AddRange(items)
            RaiseEvent ItemsAdded(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro

    Public Enum eMetroTileColor
        [Default]
    End Enum

    Public Class MetroTileItem
        Inherits BaseItem

        Public Property ImageIndent As Point
        Public Property ImageTextAlignment As ContentAlignment
        Public Property Symbol As String = ""
        Public Property SymbolColor As Color
        Public Property SymbolSize As Single
        Public Property TileColor As eMetroTileColor
        Public Property TileSize As Size = New Size(110, 60)
        Public ReadOnly Property TileStyle As New ElementStyle
        Public Property TitleText As String = ""
        Public Property TitleTextAlignment As ContentAlignment

    End Class

    Public Class MetroTilePanel
        Inherits FlowLayoutPanel

        Private WithEvents mItems As New SubItemsCollection

        Public Sub New()
            AutoScroll = True
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property DragDropSupport As Boolean
        Public Property ItemSpacing As Integer
        Public Property LicenseKey As String

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return mItems
            End Get
        End Property

        Public Property LayoutOrientation As eOrientation
            Get
                Return If(FlowDirection = FlowDirection.TopDown, eOrientation.Vertical, eOrientation.Horizontal)
            End Get
            Set(value As eOrientation)
                FlowDirection = If(value = eOrientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight)
            End Set
        End Property

        Private Sub mItems_ItemsAdded(sender As Object, e As EventArgs) Handles mItems.ItemsAdded
            Controls.Clear()
            For Each item As BaseItem In mItems
                Dim tile As MetroTileItem = TryCast(item, MetroTileItem)
                If tile Is Nothing OrElse Not tile.Visible Then Continue For
                ' Each visible tile becomes a plain Button sized by TileSize and captioned with
                ' TitleText only, so Symbol, colours, TileStyle and the item's Text are never
                ' drawn, unlike DotNetBar's metro tiles.
                Dim btn As New Button With {.Name = tile.Name, .Size = tile.TileSize, .Tag = tile}
                btn.Margin = New Padding(ItemSpacing \ 2)
                AddHandler btn.Click, Sub(s, a) tile.RaiseClick()
                Controls.Add(btn)
            Next
            RefreshTitles()
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            RefreshTitles()
            MyBase.OnVisibleChanged(e)
        End Sub

        ' The designer sets TitleText after AddRange, so the button captions are read again when the panel shows.
        Private Sub RefreshTitles()
            For Each c As Control In Controls
                Dim tile As MetroTileItem = TryCast(c.Tag, MetroTileItem)
                If tile IsNot Nothing Then c.Text = tile.TitleText
            Next
        End Sub

    End Class

End Namespace
