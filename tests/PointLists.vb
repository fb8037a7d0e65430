Imports Teigha.DatabaseServices

''' <summary>
''' Results are read from the drawing file, the written list or the dialog's ListViews; list files
''' reach the dialog through file dialogs that a timer answers.
''' </summary>
Public Class PointLists
    ''' <summary>
    ''' Joins each row's cells with single spaces, so a row compares as one string such as "1 0.5
    ''' -0.5 2".
    ''' </summary>
    Private Shared Function Rows(dialog As Form, list As String) As String()
        Return DirectCast(dialog.Controls.Find(list, True).Single(), ListView).Items.Cast(Of ListViewItem).
            Select(Function(item) String.Join(" ", item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function

    Private Shared Function ListFile(ParamArray lines As String()) As String
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>
    ''' The answer is armed before the click because the click opens a modal file dialog and does
    ''' not return until that dialog closes.
    ''' </summary>
    Private Shared Sub Load(dialog As Form, button As String, file As String)
        Answer(FileName(file))
        Drawing.Click(dialog, button)
    End Sub

    <Fact>
    Public Sub T7dOpensTheDialogAndZatvoriClosesIt()
        Using d As New Drawing("POINT 1 2 3")
            Dim shown As Form = Nothing
            d.T7D(Sub(dialog)
                      shown = dialog
                      Assert.True(dialog.Modal)
                      Drawing.Click(dialog, "Button1")
                  End Sub)
            Assert.False(shown.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub NapraviListuWritesARowPerPointNumberedPerObject()
        Dim list = Path.GetTempFileName() & ".txt"
        Using d As New Drawing("POINT 5480000.1234 5070000.5 12.5", "LINE 1 2 3 -4.5 5 6", "POLYLINE3D 1 1 1 2 2 2",
                               "LWPOLYLINE 10 20 0 0 0 30.25 40 0.5 1 1", "CIRCLE 7 8 9 1")
            Dim ids = d.Ids()
            Dim vertex = DirectCast(d.Open(ids(2)), Polyline3d).First()
            ' The third selected item is a vertex of the 3D polyline rather than a whole object.
            d.Select(ids(0), ids(1), vertex, ids(3), ids(4))
            d.T7D(Sub(dialog)
                      Load(dialog, "Button5", list)
                      Drawing.Click(dialog, "Button1")
                  End Sub)
        End Using
        ' Rows are numbered by their position in the selection: the vertex, number 3, writes no
        ' row, the line writes one row per end, the LWPOLYLINE's vertices get z 0, and
        ' 5480000.1234 becomes 5480000.123.
        Assert.Equal({"1 5480000.123 5070000.5 12.5", "2 1 2 3", "2 -4.5 5 6", "4 10 20 0", "4 30.25 40 0", "5 7 8 9"}, File.ReadAllLines(list))
    End Sub

    <Fact>
    Public Sub UbaciListuFillsEachListFromItsFile()
        ' The blank line and the one-field line are dropped, the fifth field is ignored, runs of
        ' spaces count as one, and .5 is shown as 0.5.
        Dim original = ListFile("1   .5 -.5  2", "", "single", "2 3.25" & New String(" "c, 8) & "-4 5 extra")
        Dim converted = ListFile("7 -.25 .75 0")
        Using d As New Drawing("POINT 1 2 3")
            d.T7D(Sub(dialog)
                      Load(dialog, "Button2", original)
                      Load(dialog, "Button3", converted)
                      Assert.Equal({"1 0.5 -0.5 2", "2 3.25 -4 5"}, Rows(dialog, "ListView1"))
                      Assert.Equal({"7 -0.25 0.75 0"}, Rows(dialog, "ListView2"))
                      Drawing.Click(dialog, "Button1")
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub UbaciListuLeavesAListEmptyWhenItsFileCannotBeOpened()
        Dim locked = ListFile("1 1 2 3")
        ' The lock, held with FileShare.None until the test ends, makes both reads fail; both
        ' lists stay empty and the dialog still closes with Button1.
        Using d As New Drawing("POINT 1 2 3"), lock As New FileStream(locked, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            d.T7D(Sub(dialog)
                      Load(dialog, "Button2", locked)
                      Load(dialog, "Button3", locked)
                      Assert.Empty(Rows(dialog, "ListView1"))
                      Assert.Empty(Rows(dialog, "ListView2"))
                      Drawing.Click(dialog, "Button1")
                  End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub KonvertirajCopiesMatchedObjectsToTheConvertedRows()
        ' Row 3 differs from row 2 only in z: the LWPOLYLINE vertex 4 5 0 matches row 3 and the
        ' circle 4 5 6 matches row 2, so z takes part in the match.
        Dim originals = {"POINT 1 2 3", "LINE 1 2 3 4 5 6", "LWPOLYLINE 4 5 0 0 0 7 8 0.5 1 1",
                         "POLYLINE2D 1 2 3 9 9 9", "POINT 50 50 50", "CIRCLE 4 5 6 2", "TEXT 4 5 6 0 0 0 Hi"}
        Using d As New Drawing(originals)
            d.Select(d.Ids().ToArray())
            d.T7D(Sub(dialog)
                      Load(dialog, "Button2", ListFile("1 1 2 3", "2 4 5 6", "3 4 5 0"))
                      Load(dialog, "Button3", ListFile("1 101 102 103", "2 104 105 106", "3 204 205 200"))
                      Drawing.Click(dialog, "Button4")
                  End Sub)
            ' Unmatched points stay put: POINT 50 50 50 gets no copy, the polylines' second
            ' vertices keep their place, the LWPOLYLINE keeps elevation 0 rather than 200, and the
            ' TEXT's second point takes the first point's new value.
            Drawing.AssertLines(originals.Concat({
                "POINT 101 102 103",
                "LINE 101 102 103 104 105 106",
                "LWPOLYLINE 204 205 0 0 0 7 8 0.5 1 1",
                "POLYLINE2D 101 102 103 9 9 9",
                "CIRCLE 104 105 106 2",
                "TEXT 104 105 106 104 105 106 Hi"}), d.Lines())
        End Using
    End Sub

    <Fact>
    Public Sub KonvertirajRefusesAnEmptyListAndListsOfDifferentLengths()
        Using d As New Drawing("POINT 1 2 3")
            d.Select(d.Ids().ToArray())
            Dim shown As New List(Of String)
            d.T7D(Sub(dialog)
                      ' Each message box is modal, so an answer is armed before each click: the
                      ' first click meets empty lists, the second meets lists of two rows and one
                      ' row.
                      Answer(Acknowledge(shown))
                      Drawing.Click(dialog, "Button4")
                      Load(dialog, "Button2", ListFile("1 1 2 3", "2 4 5 6"))
                      Load(dialog, "Button3", ListFile("1 101 102 103"))
                      Answer(Acknowledge(shown))
                      Drawing.Click(dialog, "Button4")
                      Assert.True(dialog.Visible)
                      Drawing.Click(dialog, "Button1")
                  End Sub)
            Assert.Equal({"Lista točaka je prazna!", "Liste točaka nemaju isti broj redova!"}, shown)
            Assert.Equal({"POINT 1 2 3"}, d.Lines())
        End Using
    End Sub
End Class
