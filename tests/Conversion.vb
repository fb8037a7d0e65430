''' <summary>
''' Expected coordinates come from Debian's cs2cs with the page's own definitions.
''' </summary>
Public Class Conversion
    <Fact>
    Public Sub HtrsButtonCopiesEachSupportedTypeToTheConvertedPoint()
        ' Only the coordinates change in the expected copies; every other field, such as the
        ' radius 5 or the text, is kept.
        Dim originals = {
            "POINT 5480000 5070000 12.5",
            "LINE 5480000 5070000 0 5480100.5 5070200.25 3",
            "TEXT 5483000 5073000 0 5483001 5073001 0 Hello world",
            "MTEXT 5484000 5074000 0 Some text",
            "CIRCLE 5481000 5071000 0 5",
            "ARC 5482000 5072000 1 7 0 1.5",
            "INSERT BLK 5485000 5075000 2",
            "LWPOLYLINE 5480000 5070000 0 0 0 5480010 5070010 0.5 1 1",
            "POLYLINE2D 5480000 5070000 0 5480010 5070010 0",
            "POLYLINE3D 5480000 5070000 1 5480010 5070010 2"}
        Using d As New Drawing(originals)
            d.Select(d.Ids().ToArray())
            Dim palette = Drawing.Palette()
            Drawing.Click(palette, "Button1")
            ' Copies are appended after all the originals, in the same order; the TEXT copy's
            ' second point repeats its converted first point rather than a conversion of 5483001
            ' 5073001.
            Drawing.AssertLines(originals.Concat({
                "POINT 362974.0348 5071962.2939 12.5",
                "LINE 362974.0348 5071962.2939 0 363078.3010 5072160.6649 3",
                "TEXT 366030.5224 5074906.0473 0 366030.5224 5074906.0473 0 Hello world",
                "MTEXT 367049.3512 5075887.2870 0 Some text",
                "CIRCLE 363992.8642 5072943.5508 0 5",
                "ARC 365011.6934 5073924.8019 1 7 0 1.5",
                "INSERT BLK 368068.1797 5076868.5208 2",
                "LWPOLYLINE 362974.0348 5071962.2939 0 0 0 362984.2231 5071972.1065 0.5 1 1",
                "POLYLINE2D 362974.0348 5071962.2939 0 362984.2231 5071972.1065 0",
                "POLYLINE3D 362974.0348 5071962.2939 1 362984.2231 5071972.1065 2"}), d.Lines())
            Dim bar = DirectCast(palette.Controls.Find("MyVerticalProgressBar1", True).Single(), ProgressBar)
            ' With ten objects selected, the bar's maximum is 11, and its value is back at 0 once
            ' the conversion ends.
            Assert.Equal(11, bar.Maximum)
            Assert.Equal(0, bar.Value)
        End Using
    End Sub

    <Fact>
    Public Sub TypedCommandsConvertToTheirOwnSystem()
        Using d As New Drawing("POINT 400000 5070000 7")
            d.Select(d.Ids().ToArray())
            For Each name In {"HTRS", "GK5", "GK6", "WGS84"}
                ' Each name is typed as at the command line and ended with vbCr, and each run adds
                ' one copy of the selected point.
                d.Host.Execute(name & vbCr)
            Next
            ' The HTRS copy repeats the original's coordinates; the WGS84 copy is written with
            ' nine decimals, the others with four.
            Drawing.AssertLines({
                "POINT 400000 5070000 7",
                "POINT 400000 5070000 7",
                "POINT 5517050.0676 5068733.5263 7",
                "POINT 6283723.3000 5072471.8588 7",
                "POINT 15.214420369 45.762635738 7"}, d.Lines())
        End Using
    End Sub

    <Fact>
    Public Sub PointsThatFitNoSystemAddNoCopy()
        ' Each object has a point at x 3000000; one such vertex is enough for a polyline to get no
        ' copy, even though its other vertices alone would convert.
        Dim originals = {
            "POINT 3000000 5070000 0",
            "LWPOLYLINE 5480000 5070000 0 0 0 3000000 5070010 0 0 0",
            "POLYLINE2D 5480000 5070000 0 3000000 5070010 0 5480020 5070020 0",
            "POLYLINE3D 5480000 5070000 1 3000000 5070010 2 5480020 5070020 3"}
        Using d As New Drawing(originals)
            d.Select(d.Ids().ToArray())
            Drawing.Click(Drawing.Palette(), "Button1")
            Assert.Equal(originals, d.Lines())
        End Using
    End Sub

    <Fact>
    Public Sub ConversionStillWorksAfterTheT7dDialog()
        Using d As New Drawing("POINT 400000 5070000 7")
            d.Select(d.Ids().ToArray())
            ' Button1 closes the T7D dialog; Button2 afterwards still gives the copy 5517050.0676
            ' 5068733.5263, the same one the GK5 command gives for this point.
            d.T7D(Sub(dialog) Drawing.Click(dialog, "Button1"))
            Drawing.Click(Drawing.Palette(), "Button2")
            Drawing.AssertLines({"POINT 400000 5070000 7", "POINT 5517050.0676 5068733.5263 7"}, d.Lines())
        End Using
    End Sub
End Class
