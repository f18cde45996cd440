' The main window as its users run it: each tile loads its conversion screen into pnlRight, and
' closing the window releases the shared connection.
Public Class MainWindowTests

    <Fact>
    Public Sub Each_tile_loads_its_screen_and_closing_releases_the_connection()
        Connect()
        Dim main As New frmOtherConversion
        main.Show()
        Dim tiles As Control = main.Controls.Find("metroTilePanel1", True).Single()
        For n As Integer = 1 To 15
            ' The tile panel shows each tile as a button that carries the tile.
            Dim tile As Button = tiles.Controls.OfType(Of Button).Single(Function(b) CType(b.Tag, DevComponents.DotNetBar.BaseItem).Name = "mtileType" & n)
            tile.PerformClick()
            Dim screen As Form = CType(main.pnlRight.Controls.Cast(Of Control).Single(), Form)
            Assert.Equal("frmOtherType" & n, screen.GetType().Name)
            Assert.Same(main, CObj(screen).motherForm)
            Assert.True(screen.Visible)
        Next
        main.Close()
        Assert.Null(myCon)
    End Sub

End Class
