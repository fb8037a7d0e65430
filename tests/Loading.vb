''' <summary>
''' Checks that opening a drawing registers the plug-in's five commands and shows the palette, and
''' that its page, once loaded in the palette's browser, makes the four buttons visible.
''' </summary>
Public Class Loading
    <Fact>
    Public Sub LoadingRegistersTheCommandsAndShowsThePalette()
        Using d As New Drawing("POINT 1 2 3")
            Assert.Equal({"GK5", "GK6", "HTRS", "T7D", "WGS84"}, d.Host.Commands.Keys.OrderBy(Function(k) k))
            Assert.True(Drawing.Palette().Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TheLoadedPageShowsTheButtons()
        Using d As New Drawing("POINT 1 2 3")
            Dim palette = Drawing.Palette()
            Dim buttons = {"Button1", "Button2", "Button3", "Button4"}.Select(Function(n) palette.Controls.Find(n, True).Single()).ToList()
            ' The buttons are hidden first, so only the page's script, run before Navigate
            ' returns, can show them again.
            buttons.ForEach(Sub(b) b.Visible = False)
            Dim browser = DirectCast(palette.Controls.Find("WebBrowser1", True).Single(), WebBrowser)
            browser.Navigate(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VelroRa.html"))
            Assert.All(buttons, Sub(b) Assert.True(b.Visible))
        End Using
    End Sub
End Class
