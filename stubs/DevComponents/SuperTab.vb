' Stand-in for DevComponents DotNetBar SuperTabControl, SuperTabControlPanel and SuperTabItem: the control
' draws a strip with one tab per visible item; selecting a tab (SelectedTabIndex, SelectedTab or a click on
' the strip) shows the panel attached to it and hides the others.
Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' A panel is shown only when it is the selected item's AttachedControl or names that item as
    ''' its TabItem. ShowSelected applies this rule again when the selection changes, when items are
    ''' added to Tabs, when a child control is added, and at EndInit. It also runs when either link
    ''' is set, but only once the item or panel belongs to the control. Tab rectangles are measured
    ''' again from the text on each paint and each click.
    ''' </summary>
    Public Enum eSuperTabStyle
        Office2007
        Office2010BackstageBlue
    End Enum

    Public Class SuperTabItem
        Inherits BaseItem

        Private mAttachedControl As Control
        Friend Owner As SuperTabControl

        Public Property GlobalItem As Boolean

        Public Property AttachedControl As Control
            Get
                Return mAttachedControl
            End Get
            Set(value As Control)
                mAttachedControl = value
                If Owner IsNot Nothing Then Owner.ShowSelected()
            End Set
        End Property

    End Class

    Public Class SuperTabControlPanel
        Inherits Panel

        Private mTabItem As SuperTabItem

        Public Property TabItem As SuperTabItem
            Get
                Return mTabItem
            End Get
            Set(value As SuperTabItem)
                mTabItem = value
                Dim owner As SuperTabControl = TryCast(Parent, SuperTabControl)
                If owner IsNot Nothing Then owner.ShowSelected()
            End Set
        End Property

    End Class

    Public Class SuperTabControlBoxItem
        Inherits BaseItem
    End Class

    Public Class SuperTabMenuBox
        Inherits BaseItem
    End Class

    ''' <summary>SuperTabControl.ControlBox: the menu and close boxes at the end of the strip (not drawn here).</summary>
    Public Class SuperTabControlBox
        Inherits BaseItem

        Public ReadOnly Property CloseBox As New SuperTabControlBoxItem
        Public ReadOnly Property MenuBox As New SuperTabMenuBox
        Public ReadOnly Property SubItems As New SubItemsCollection

    End Class

    Public Class SuperTabControl
        Inherits Control
        Implements ISupportInitialize

        Private Const StripHeight As Integer = 26
        Private WithEvents mTabs As New SubItemsCollection
        Private mSelectedTabIndex As Integer = -1

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property ControlBox As New SuperTabControlBox
        ''' <summary>
        ''' ReorderTabsEnabled and TabStyle are only stored here. The tabs cannot be dragged into a
        ''' new order, and the strip looks the same for every style, whereas DotNetBar's control
        ''' supports both.
        ''' </summary>
        Public Property ReorderTabsEnabled As Boolean
        Public Property SelectedTabFont As Font
        Public Property TabFont As Font
        Public Property TabStyle As eSuperTabStyle

        Public ReadOnly Property Tabs As SubItemsCollection
            Get
                Return mTabs
            End Get
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return mSelectedTabIndex
            End Get
            Set(value As Integer)
                mSelectedTabIndex = value
                ShowSelected()
            End Set
        End Property

        Public Property SelectedTab As SuperTabItem
            Get
                If mSelectedTabIndex < 0 OrElse mSelectedTabIndex >= mTabs.Count Then Return Nothing
                Return TryCast(mTabs(mSelectedTabIndex), SuperTabItem)
            End Get
            Set(value As SuperTabItem)
                SelectedTabIndex = mTabs.IndexOf(value)
            End Set
        End Property

        ' The panels dock below the tab strip.
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim r As Rectangle = ClientRectangle
                Return New Rectangle(r.X, r.Y + StripHeight, r.Width, Math.Max(0, r.Height - StripHeight))
            End Get
        End Property

        ''' <summary>Shows the panel of the selected tab and hides the other panels.</summary>
        Friend Sub ShowSelected()
            Dim selected As SuperTabItem = SelectedTab
            For Each c As Control In Controls
                Dim panel As SuperTabControlPanel = TryCast(c, SuperTabControlPanel)
                If panel Is Nothing Then Continue For
                Dim shown As Boolean = selected IsNot Nothing AndAlso (selected.AttachedControl Is panel OrElse panel.TabItem Is selected)
                panel.Visible = shown
                If shown Then panel.BringToFront()
            Next
            Invalidate()
        End Sub

        Private Sub mTabs_ItemsAdded(sender As Object, e As EventArgs) Handles mTabs.ItemsAdded
            For Each item As BaseItem In mTabs
                Dim tab As SuperTabItem = TryCast(item, SuperTabItem)
                If tab IsNot Nothing Then tab.Owner = Me
            Next
            ShowSelected()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            ShowSelected()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ShowSelected()
        End Sub

        ' The strip's tabs: each visible item with its rectangle, left to right.
        Private Function TabBounds(g As Graphics) As List(Of KeyValuePair(Of SuperTabItem, Rectangle))
            Dim list As New List(Of KeyValuePair(Of SuperTabItem, Rectangle))
            Dim x As Integer = 0
            For Each item As BaseItem In mTabs
                Dim tab As SuperTabItem = TryCast(item, SuperTabItem)
                If tab Is Nothing OrElse Not tab.Visible Then Continue For
                Dim w As Integer = TextRenderer.MeasureText(g, tab.Text, If(SelectedTabFont, Font)).Width + 16
                list.Add(New KeyValuePair(Of SuperTabItem, Rectangle)(tab, New Rectangle(x, 0, w, StripHeight - 1)))
                x += w
            Next
            Return list
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.Control)
            Dim selected As SuperTabItem = SelectedTab
            For Each pair As KeyValuePair(Of SuperTabItem, Rectangle) In TabBounds(e.Graphics)
                Dim isSelected As Boolean = pair.Key Is selected
                If isSelected Then e.Graphics.FillRectangle(SystemBrushes.Window, pair.Value)
                e.Graphics.DrawRectangle(SystemPens.ControlDark, pair.Value)
                Dim tabFont As Font = If(isSelected, If(SelectedTabFont, Font), If(Me.TabFont, Font))
                TextRenderer.DrawText(e.Graphics, pair.Key.Text, tabFont, pair.Value, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, StripHeight - 1, Width, StripHeight - 1)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Using g As Graphics = CreateGraphics()
                For Each pair As KeyValuePair(Of SuperTabItem, Rectangle) In TabBounds(g)
                    If pair.Value.Contains(e.Location) Then SelectedTab = pair.Key
                Next
            End Using
        End Sub

    End Class

End Namespace
