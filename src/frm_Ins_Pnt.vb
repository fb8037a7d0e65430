' Copies drawing objects from one set of surveyed coordinates to another, and writes object
' coordinates to text files. Two loaders fill ListView1 and ListView2 from text files whose lines
' read "number x y z". The transform button takes each selected object and looks up its reference
' point text among the ListView1 rows. It then places a clone at the coordinates on the same row
' index of ListView2 and leaves the original where it is. The export button writes the reference
' points of selected objects in that same line format, so an export can be loaded back as either
' list; matching everywhere is by exact text after rounding to three decimals. brisi_visak_razmaka
' collapses blank runs for both loaders and the export, and dodaj_upis_u_datoteku appends to the
' file whose name the export first puts in SaveFileDialog1.
Imports System.IO
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.Windows
Imports System.Math
Imports System.Runtime.InteropServices
''' <summary>
''' The buttons share state only through controls: ListView1 holds the coordinates looked up in the
''' drawing, ListView2 the coordinates that replace them row by row, and SaveFileDialog1.FileName
''' the export target that dodaj_upis_u_datoteku appends to.
''' </summary>
Public Class frm_Ins_Pnt

    ''' <summary>
    ''' Closes the form and leaves lists, files and drawing as they are.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills ListView1, the list Button4 searches for coordinates found in the drawing. Each kept
    ''' line becomes one row whose text is the first field and whose subitems 1 to 3 hold x, y and z
    ''' as text. Rows keep file order, and Button4 pairs ListView1 row i with ListView2 row i by
    ''' position. The line order therefore decides the pairing, and the first field is only shown.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' With On Error Resume Next a failing statement is passed over and the next one runs, so a
        ' bad line or a dialog error doesn't end the handler with an exception.
        On Error Resume Next
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.DefaultExt = ".txt"
        OpenFileDialog1.Filter = "TXT Files (*.txt*)|*.txt"
        OpenFileDialog1.Multiselect = True
        OpenFileDialog1.RestoreDirectory = True
        ' The list changes only on OK; Cancel keeps the current rows.
        Dim c As DialogResult = OpenFileDialog1.ShowDialog()
        If c = DialogResult.OK Then

            ' Clearing first makes a second load replace the list instead of extending it, which
            ' would shift the row pairing with ListView2.
            ListView1.Items.Clear()
            Dim red_teksta As String
            Dim reader As StreamReader = File.OpenText(OpenFileDialog1.FileName)
            ' A file that cannot be opened leaves reader Nothing and the list empty.
            If reader Is Nothing Then Exit Sub
            ' Peek returns -1 once no characters are left, so the loop ends after the last line,
            ' whether or not that line ends with a line break.
            Do While reader.Peek >= 0
                red_teksta = reader.ReadLine
                ' Blank runs are collapsed before the split on single blanks, so "7   12.5  3.1 0"
                ' becomes "7 12.5 3.1 0" and splits into four fields. A line that starts with a
                ' blank keeps one leading blank, which gives an empty first field: " 7 12.5 3.1 0"
                ' yields row text "", x "7", y "12.5", z "3.1".
                red_teksta = brisi_visak_razmaka(red_teksta)
                ' Lines with no blank after collapsing, such as empty lines or a single token, are
                ' skipped, and so are lines of fewer than four fields. Kept lines are read as
                ' number, x, y, z, and any fields beyond the fourth are ignored.
                If InStr(1, red_teksta, " ") = 0 Then
                    Continue Do
                End If
                Dim s_array As String()
                s_array = red_teksta.Split(New Char() {" "c})
                If s_array.Length < 4 Then Continue Do
                Dim objekt As ListViewItem
                objekt = ListView1.Items.Add(s_array(0)) ' br:
                ' Values written without a leading zero get one, so the same value written as ".5"
                ' or as "0.5" in a file ends up as the same text "0.5" in the list. x, y and z are
                ' each treated this way in turn.
                If Strings.Left(s_array(1), 1) = "." Then
                    s_array(1) = "0" & s_array(1)
                    s_array(1) = s_array(1).Replace(" ", "")
                End If
                ' For a negative value the zero goes after the sign. With "-.25", Left keeps "-",
                ' then "0" is added, and Right drops the first character to leave ".25", which
                ' gives "-0.25". The positive case above can't have fired first, because such a
                ' field begins with "-".
                If Strings.Left(s_array(1), 2) = "-." Then
                    s_array(1) = Strings.Left(s_array(1), 1) + "0" + Strings.Right(s_array(1), s_array(1).Length - 1)
                    s_array(1) = s_array(1).Replace(" ", "")
                End If
                If Strings.Left(s_array(2), 1) = "." Then
                    s_array(2) = "0" & s_array(2)
                    s_array(2) = s_array(2).Replace(" ", "")
                End If
                If Strings.Left(s_array(2), 2) = "-." Then
                    s_array(2) = Strings.Left(s_array(2), 1) + "0" + Strings.Right(s_array(2), s_array(2).Length - 1)
                    s_array(2) = s_array(2).Replace(" ", "")
                End If
                If Strings.Left(s_array(3), 1) = "." Then
                    s_array(3) = "0" & s_array(3)
                    s_array(3) = s_array(3).Replace(" ", "")
                End If
                If Strings.Left(s_array(3), 2) = "-." Then
                    s_array(3) = Strings.Left(s_array(3), 1) + "0" + Strings.Right(s_array(3), s_array(3).Length - 1)
                    s_array(3) = s_array(3).Replace(" ", "")
                End If
                ' Subitems are added after the row text in x, y, z order, so SubItems(1) to
                ' SubItems(3) in Button4 address x, y and z.
                objekt.SubItems.Add(s_array(1))
                objekt.SubItems.Add(s_array(2))
                objekt.SubItems.Add(s_array(3))
            Loop
            reader.Close()

        End If
    End Sub

    ''' <summary>
    ''' Exports the reference points of selected objects as lines "n x y z", the format the list
    ''' loaders read, so an export of the source objects can serve as the file for ListView1. The
    ''' output file is chosen first and emptied, then appended to line by line through
    ''' dodaj_upis_u_datoteku. Objects of other types are passed over, and the drawing isn't
    ''' changed.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        On Error Resume Next
        ' Starts as an empty string, so the first write below leaves an empty file.
        Dim serijski_broj As String = ""

        SaveFileDialog1.Filter = "TXT Files (*.txt*)|*.txt"
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' Writing the empty text with append False creates the file or empties an existing
            ' one. This must come before any dodaj_upis_u_datoteku call, because that method
            ' appends only to a file that already exists. It also keeps lines of an earlier export
            ' out of the new one.
            My.Computer.FileSystem.WriteAllText(SaveFileDialog1.FileName, serijski_broj, False)


        Else
            ' Cancelling the save dialog ends the export before the form hides or a selection is
            ' asked for.
            Exit Sub
        End If


        ' The form is hidden while objects are picked in the drawing, and it is shown again once
        ' every line is written.
        Me.Hide()
        ' The active document's database is the one read.
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' A cancelled selection writes no lines, but the file chosen above has already been
        ' emptied by then.
        Dim selection As PromptSelectionResult = doc.Editor.GetSelection()
        If selection.Status = PromptStatus.OK Then
            'ovo ide u trans.
            Dim SS As SelectionSet
            SS = selection.Value
            Dim idlist As ObjectIdCollection
            idlist = New ObjectIdCollection(SS.GetObjectIds)
            Dim id As ObjectId
            ' brojac advances for every selected object, whether it writes a line or not, so
            ' numbers can skip. Selecting a circle, a hatch and a line in that order gives one
            ' line numbered 1 for the circle and two lines numbered 3 for the line's ends.
            Dim brojac As Integer = 0
            For Each id In idlist

                brojac = brojac + 1
                ' Each object gets its own transaction, and the object is only read; nothing is
                ' appended to model space here.
                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Dim ent As Entity = DirectCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                    ' Block references are exported at their insertion point.
                    If TypeOf (ent) Is BlockReference Then
                        Dim blockRef As BlockReference = DirectCast(ent, BlockReference)

                        ' Coordinates are rounded to three decimals before printing, so 12.34567
                        ' becomes 12.346, and any comma becomes a period so the file always uses
                        ' periods as decimal marks.
                        Dim X_coor As String = Str(Math.Round(blockRef.Position.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(blockRef.Position.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        Dim z_coor As Double = (Math.Round(blockRef.Position.Z, 3))

                        ' Example: brojac 3 at (12.5, 7.25, 0) builds "3  12.5  7.25  0", because
                        ' Str adds a leading blank to each non-negative value. brisi_visak_razmaka
                        ' then reduces this to "3 12.5 7.25 0", the format the list loaders read
                        ' back.
                        serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                        serijski_broj = brisi_visak_razmaka(serijski_broj)
                        dodaj_upis_u_datoteku(serijski_broj)

                    End If
                    ' Points are exported at their Position.
                    If TypeOf (ent) Is DBPoint Then
                        Dim db_point As DBPoint = DirectCast(ent, DBPoint)

                        Dim X_coor As String = Str(Math.Round(db_point.Position.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(db_point.Position.Y, 3))
                        y_coor = y_coor.Replace(",", ".")

                        Dim z_coor As Double = (Math.Round(db_point.Position.Z, 3))

                        serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                        serijski_broj = brisi_visak_razmaka(serijski_broj)
                        dodaj_upis_u_datoteku(serijski_broj)

                    End If
                    ' Single-line text is exported at its Position.
                    If TypeOf (ent) Is DBText Then
                        Dim db_text As DBText = DirectCast(ent, DBText)

                        Dim X_coor As String = Str(Math.Round(db_text.Position.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(db_text.Position.Y, 3))
                        y_coor = y_coor.Replace(",", ".")

                        Dim z_coor As Double = (Math.Round(db_text.Position.Z, 3))

                        serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                        serijski_broj = brisi_visak_razmaka(serijski_broj)
                        dodaj_upis_u_datoteku(serijski_broj)

                    End If
                    ' Multiline text is exported at its Location.
                    If TypeOf (ent) Is MText Then
                        Dim mtext As MText = DirectCast(ent, MText)

                        Dim X_coor As String = Str(Math.Round(mtext.Location.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(mtext.Location.Y, 3))
                        y_coor = y_coor.Replace(",", ".")

                        Dim z_coor As Double = (Math.Round(mtext.Location.Z, 3))

                        serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                        serijski_broj = brisi_visak_razmaka(serijski_broj)
                        dodaj_upis_u_datoteku(serijski_broj)

                    End If
                    ' Circles, and arcs below, are exported by centre only; radius and angles
                    ' aren't written.
                    If TypeOf (ent) Is Circle Then
                        Dim circle As Circle = DirectCast(ent, Circle)

                        Dim X_coor As String = Str(Math.Round(circle.Center.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(circle.Center.Y, 3))
                        y_coor = y_coor.Replace(",", ".")

                        Dim z_coor As Double = (Math.Round(circle.Center.Z, 3))

                        serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                        serijski_broj = brisi_visak_razmaka(serijski_broj)
                        dodaj_upis_u_datoteku(serijski_broj)

                    End If
                    If TypeOf (ent) Is Arc Then
                        Dim arc As Arc = DirectCast(ent, Arc)

                        Dim X_coor As String = Str(Math.Round(arc.Center.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(arc.Center.Y, 3))
                        y_coor = y_coor.Replace(",", ".")

                        Dim z_coor As Double = (Math.Round(arc.Center.Z, 3))

                        serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                        serijski_broj = brisi_visak_razmaka(serijski_broj)
                        dodaj_upis_u_datoteku(serijski_broj)

                    End If
                    ' A line writes two lines with the same number, the start point first and then
                    ' the end point. Button4 looks up both to rebuild the line.
                    If TypeOf (ent) Is Line Then
                        Dim line As Line = DirectCast(ent, Line)

                        Dim X_coor As String = Str(Math.Round(line.StartPoint.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(line.StartPoint.Y, 3))
                        y_coor = y_coor.Replace(",", ".")

                        Dim z_coor As Double = (Math.Round(line.StartPoint.Z, 3))

                        serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                        serijski_broj = brisi_visak_razmaka(serijski_broj)
                        dodaj_upis_u_datoteku(serijski_broj)

                        X_coor = Str(Math.Round(line.EndPoint.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        y_coor = Str(Math.Round(line.EndPoint.Y, 3))
                        y_coor = y_coor.Replace(",", ".")

                        z_coor = (Math.Round(line.EndPoint.Z, 3))

                        serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                        serijski_broj = brisi_visak_razmaka(serijski_broj)
                        dodaj_upis_u_datoteku(serijski_broj)

                    End If
                    Dim vertexID As ObjectId
                    ' Lightweight polyline vertices are 2D points, so each is written with z 0
                    ' whatever the polyline's elevation, and Button4 looks these vertices up with
                    ' z text "0". One line is written per vertex, all carrying the object's
                    ' number.
                    If TypeOf (ent) Is Polyline Then

                        Dim broj_vrhova As Integer
                        Dim polyline As Polyline = DirectCast(ent, Polyline)
                        broj_vrhova = polyline.NumberOfVertices
                        Dim bulge As Double
                        Dim i As Integer
                        For i = 0 To broj_vrhova - 1 Step 1
                            Dim point As Point2d = polyline.GetPoint2dAt(i)
                            bulge = polyline.GetBulgeAt(i)
                            Dim start_width As Double = polyline.GetStartWidthAt(i)
                            Dim end_width As Double = polyline.GetEndWidthAt(i)

                            Dim X_coor As String = Str(Math.Round(point.X, 3))
                            X_coor = X_coor.Replace(",", ".")
                            Dim y_coor As String = Str(Math.Round(point.Y, 3))
                            y_coor = y_coor.Replace(",", ".")

                            Dim z_coor As Double = 0

                            serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                            serijski_broj = brisi_visak_razmaka(serijski_broj)
                            dodaj_upis_u_datoteku(serijski_broj)

                        Next


                    End If
                    ' For 2D and 3D polylines each vertex is its own database object. It is opened
                    ' by id through this transaction and written in the polyline's vertex order.
                    If TypeOf (ent) Is Polyline2d Then

                        Dim polyline As Polyline2d = DirectCast(ent, Polyline2d)

                        For Each vertexID In polyline
                            Dim vertex As Vertex2d = DirectCast(trans.GetObject(vertexID, OpenMode.ForRead), Vertex2d)

                            Dim X_coor As String = Str(Math.Round(vertex.Position.X, 3))
                            X_coor = X_coor.Replace(",", ".")
                            Dim y_coor As String = Str(Math.Round(vertex.Position.Y, 3))
                            y_coor = y_coor.Replace(",", ".")

                            Dim z_coor As Double = (Math.Round(vertex.Position.Z, 3))

                            serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                            serijski_broj = brisi_visak_razmaka(serijski_broj)
                            dodaj_upis_u_datoteku(serijski_broj)

                        Next


                    End If
                    If TypeOf (ent) Is Polyline3d Then

                        Dim polyline As Polyline3d = DirectCast(ent, Polyline3d)

                        For Each vertexID In polyline
                            Dim vertex As PolylineVertex3d = DirectCast(trans.GetObject(vertexID, OpenMode.ForRead), PolylineVertex3d)

                            Dim X_coor As String = Str(Math.Round(vertex.Position.X, 3))
                            X_coor = X_coor.Replace(",", ".")
                            Dim y_coor As String = Str(Math.Round(vertex.Position.Y, 3))
                            y_coor = y_coor.Replace(",", ".")

                            Dim z_coor As Double = (Math.Round(vertex.Position.Z, 3))

                            serijski_broj = brojac & " " & X_coor & " " & y_coor & " " & Str(z_coor)
                            serijski_broj = brisi_visak_razmaka(serijski_broj)
                            dodaj_upis_u_datoteku(serijski_broj)

                        Next


                    End If

                    ' The commit ends a transaction that only read; the drawing is unchanged.
                    trans.Commit()
                    trans.Dispose()
                End Using

            Next

        End If
        ' The form is shown again even when the selection was cancelled.
        Me.Show()
    End Sub
    ''' <summary>
    ''' Appends one line to the file named by SaveFileDialog1.FileName, opening and closing the file
    ''' on each call so each line is on disk before the next object is read. When the file doesn't
    ''' exist, nothing is written and no error is raised, which is why Button5 creates the file
    ''' before the first call. The result is always True.
    ''' </summary>
    Function dodaj_upis_u_datoteku(ByVal red_teksta As String)

        If My.Computer.FileSystem.FileExists(SaveFileDialog1.FileName) Then

            Dim writer As StreamWriter
            writer = File.AppendText(SaveFileDialog1.FileName)
            writer.WriteLine(red_teksta)
            writer.Flush()
            writer.Close()

        End If
        Return True
    End Function

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk

    End Sub

    Private Sub frm_Ins_Pnt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Shrinks runs of blanks to single blanks by replacing runs of eight, then seven, and so on
    ''' down to two, longest first. A pass can leave a shorter run that a later pass catches: ten
    ''' blanks become one plus two, and that three-blank run is cut to one by the three-blank pass.
    ''' Only the blank character is touched, so tabs stay; a line separated only by tabs has no
    ''' blank and is skipped by the loaders. A single leading or trailing blank is kept.
    ''' </summary>
    Function brisi_visak_razmaka(ByVal str_string As String) As String

        str_string = str_string.Replace("        ", " ")
        str_string = str_string.Replace("       ", " ")
        str_string = str_string.Replace("      ", " ")
        str_string = str_string.Replace("     ", " ")
        str_string = str_string.Replace("    ", " ")
        str_string = str_string.Replace("   ", " ")
        str_string = str_string.Replace("  ", " ")
        Return str_string

    End Function
    ''' <summary>
    ''' Fills ListView2 with the target coordinates the same way Button2 fills ListView1: row i here
    ''' gives the new position for whatever matches row i there. Its dialog lists all files first,
    ''' so lines are read whatever the file extension.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error Resume Next
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.DefaultExt = "*.*"
        OpenFileDialog1.Filter = "All files (*.*)|*.*|Text files (*.txt)|*.txt"

        OpenFileDialog1.Multiselect = True
        OpenFileDialog1.RestoreDirectory = True
        Dim a As DialogResult = OpenFileDialog1.ShowDialog()
        If a = DialogResult.OK Then

            ' Clearing keeps the row indices in step with a fresh ListView1 load; Button4 then
            ' compares the two counts.
            ListView2.Items.Clear()
            Dim red_teksta As String
            Dim reader As StreamReader = File.OpenText(OpenFileDialog1.FileName)
            ' A file that cannot be opened leaves reader Nothing and the list empty.
            If reader Is Nothing Then Exit Sub
            Do While reader.Peek >= 0
                red_teksta = reader.ReadLine
                ' Blank runs are collapsed here too, so spacing in the target file doesn't change
                ' the fields.
                red_teksta = brisi_visak_razmaka(red_teksta)
                If InStr(1, red_teksta, " ") = 0 Then
                    Continue Do
                End If

                Dim s_array As String()
                s_array = red_teksta.Split(New Char() {" "c})
                If s_array.Length < 4 Then Continue Do
                Dim objekt As ListViewItem
                ' The row text is the first field. Button4 reads only subitems 1 to 3 of this
                ' list, so the number shown here plays no part in the transform.
                objekt = ListView2.Items.Add(s_array(0)) ' br:
                If Strings.Left(s_array(1), 1) = "." Then
                    s_array(1) = "0" & s_array(1)
                    s_array(1) = s_array(1).Replace(" ", "")
                End If
                If Strings.Left(s_array(1), 2) = "-." Then
                    s_array(1) = Strings.Left(s_array(1), 1) + "0" + Strings.Right(s_array(1), s_array(1).Length - 1)
                    s_array(1) = s_array(1).Replace(" ", "")
                End If
                If Strings.Left(s_array(2), 1) = "." Then
                    s_array(2) = "0" & s_array(2)
                    s_array(2) = s_array(2).Replace(" ", "")
                End If
                If Strings.Left(s_array(2), 2) = "-." Then
                    s_array(2) = Strings.Left(s_array(2), 1) + "0" + Strings.Right(s_array(2), s_array(2).Length - 1)
                    s_array(2) = s_array(2).Replace(" ", "")
                End If
                If Strings.Left(s_array(3), 1) = "." Then
                    s_array(3) = "0" & s_array(3)
                    s_array(3) = s_array(3).Replace(" ", "")
                End If
                If Strings.Left(s_array(3), 2) = "-." Then
                    s_array(3) = Strings.Left(s_array(3), 1) + "0" + Strings.Right(s_array(3), s_array(3).Length - 1)
                    s_array(3) = s_array(3).Replace(" ", "")
                End If
                ' x, y and z are kept as text. Button4 converts them with CDbl only when a row is
                ' used, so a non-numeric value shows up only for the object that hits that row.
                objekt.SubItems.Add(s_array(1))
                objekt.SubItems.Add(s_array(2))
                objekt.SubItems.Add(s_array(3))
            Loop
            reader.Close()

        End If
    End Sub

    ''' <summary>
    ''' Clones selected objects onto new positions by point pairs. For each object, its reference
    ''' point text is looked up in ListView1, and a clone is placed at the ListView2 coordinates of
    ''' the same row. Originals are opened only for reading and stay where they are, while clones go
    ''' to model space. Lines need both ends matched, polylines have each matched vertex moved and
    ''' the rest kept, and any other type is passed over.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        On Error Resume Next
        ' An empty ListView1 ends the handler with a message saying the point list is empty,
        ' before the form hides.
        If ListView1.Items.Count = 0 Then
            MsgBox("Lista točaka je prazna!", vbOKOnly, "VelroRa")
            Exit Sub
        End If
        ' Rows are paired by index, so both lists need the same count; otherwise a message says
        ' the lists differ in rows, and nothing is selected. Equal counts don't prove that the
        ' rows correspond; the line order in the two files decides that.
        If ListView1.Items.Count <> ListView2.Items.Count Then
            MsgBox("Liste točaka nemaju isti broj redova!", vbOKOnly, "VelroRa")
            Exit Sub
        End If

        ' The form is hidden so objects can be picked in the drawing.
        Me.Hide()


        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim selection As PromptSelectionResult = doc.Editor.GetSelection()
        ' A cancelled selection adds nothing; the progress bar is still reset and the form still
        ' closes below.
        If selection.Status = PromptStatus.OK Then
            'ovo ide u trans.

            Dim SS As SelectionSet
            SS = selection.Value
            Dim idlist As ObjectIdCollection
            idlist = New ObjectIdCollection(SS.GetObjectIds)
            Dim id As ObjectId
            Dim brojac As Integer = 0
            ' The palette's progress bar runs from 0 to the object count plus one and advances
            ' once per object. With four objects it reaches 4 of 5 and is reset to 0 at the end.
            Module1_VelroRa.myPalette.MyVerticalProgressBar1.Minimum = 0
            Module1_VelroRa.myPalette.MyVerticalProgressBar1.Maximum = SS.Count + 1
            Module1_VelroRa.myPalette.MyVerticalProgressBar1.Value = brojac
            ' Ids are walked in the order the selection returns them, and brojac here only drives
            ' the progress bar.
            For Each id In idlist
                ' Err tells below whether any statement failed for this object.
                Err.Clear()
                brojac = brojac + 1
                Module1_VelroRa.myPalette.MyVerticalProgressBar1.Value = brojac
                ' One transaction per object means a failure on one object discards only that
                ' object's clones. Model space is opened for writing because every clone is
                ' appended there, whichever space the source sits in.
                Using trans As Transaction = db.TransactionManager.StartTransaction()
                    Dim bt As BlockTable = DirectCast(trans.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    Dim btr As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    ' The source is opened read-only; it is cloned and never modified.
                    Dim ent As Entity = DirectCast(trans.GetObject(id, OpenMode.ForRead), Entity)
                    If TypeOf (ent) Is BlockReference Then
                        Dim blockRef As BlockReference = DirectCast(ent, BlockReference)
                        ' The match key is built like an export line: rounded to three decimals,
                        ' comma to period, then every blank removed. This removes Str's leading
                        ' blank, so 12.5 gives "12.5" and -3.2 gives "-3.2". The comparison with
                        ' ListView1 is exact text, so list values must be written the way these
                        ' rounded values print: "12.500" won't match "12.5".
                        Dim X_coor As String = Str(Math.Round(blockRef.Position.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(blockRef.Position.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        Dim z_coor As String = Str(Math.Round(blockRef.Position.Z, 3))
                        z_coor = z_coor.Replace(",", ".")

                        X_coor = X_coor.Replace(" ", "")
                        y_coor = y_coor.Replace(" ", "")
                        z_coor = z_coor.Replace(" ", "")


                        ' Rows are scanned from the top, and Exit For stops at the first row whose
                        ' x, y and z all match. When a point appears twice in ListView1, only the
                        ' first row's target is used, and at most one clone is made per object.
                        For i = 0 To ListView1.Items.Count - 1 Step 1

                            If ListView1.Items(i).SubItems(1).Text = X_coor And _
                               ListView1.Items(i).SubItems(2).Text = y_coor And _
                               ListView1.Items(i).SubItems(3).Text = z_coor Then

                                ' This For runs exactly once with decimalni_uzorak = 0.6. Its ToString
                                ' formats 0.6 with the current culture's decimal separator, so
                                ' Mid(...,2,1) yields "." or ",". The list values are rewritten to
                                ' that separator because CDbl parses with the current culture. For
                                ' example, "12.5" becomes "12,5" under a comma culture.
                                For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                    Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                    Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                    Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                        rtg1 = rtg1.Replace(",", ".")
                                        rtg2 = rtg2.Replace(",", ".")
                                        rtg3 = rtg3.Replace(",", ".")
                                    End If
                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                        rtg1 = rtg1.Replace(".", ",")
                                        rtg2 = rtg2.Replace(".", ",")
                                        rtg3 = rtg3.Replace(".", ",")
                                    End If


                                    Dim clonedBlockRef As BlockReference
                                    ' The clone keeps the source's block, layer, scale and
                                    ' rotation, and only Position is replaced, so the block is
                                    ' moved, not turned. Appending it to model space and
                                    ' registering it with the transaction makes it part of the
                                    ' drawing on commit.
                                    clonedBlockRef = blockRef.Clone()
                                    clonedBlockRef.Position = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    btr.AppendEntity(clonedBlockRef)
                                    trans.AddNewlyCreatedDBObject(clonedBlockRef, True)

                                Next
                                Exit For
                            End If
                        Next i
                    End If
                    ' Points are matched and placed by Position.
                    If TypeOf (ent) Is DBPoint Then
                        Dim db_point As DBPoint = DirectCast(ent, DBPoint)
                        Dim X_coor As String = Str(Math.Round(db_point.Position.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(db_point.Position.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        Dim z_coor As String = Str(Math.Round(db_point.Position.Z, 3))
                        z_coor = z_coor.Replace(",", ".")

                        X_coor = X_coor.Replace(" ", "")
                        y_coor = y_coor.Replace(" ", "")
                        z_coor = z_coor.Replace(" ", "")


                        For i = 0 To ListView1.Items.Count - 1 Step 1

                            If ListView1.Items(i).SubItems(1).Text = X_coor And _
                               ListView1.Items(i).SubItems(2).Text = y_coor And _
                               ListView1.Items(i).SubItems(3).Text = z_coor Then

                                For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                    Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                    Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                    Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                        rtg1 = rtg1.Replace(",", ".")
                                        rtg2 = rtg2.Replace(",", ".")
                                        rtg3 = rtg3.Replace(",", ".")
                                    End If
                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                        rtg1 = rtg1.Replace(".", ",")
                                        rtg2 = rtg2.Replace(".", ",")
                                        rtg3 = rtg3.Replace(".", ",")
                                    End If


                                    Dim clonedPnt As DBPoint
                                    clonedPnt = db_point.Clone()
                                    clonedPnt.Position = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    btr.AppendEntity(clonedPnt)
                                    trans.AddNewlyCreatedDBObject(clonedPnt, True)

                                Next
                                Exit For
                            End If
                        Next i

                    End If
                    ' Single-line text is matched by Position.
                    If TypeOf (ent) Is DBText Then
                        Dim db_text As DBText = DirectCast(ent, DBText)
                        Dim X_coor As String = Str(Math.Round(db_text.Position.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(db_text.Position.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        Dim z_coor As String = Str(Math.Round(db_text.Position.Z, 3))
                        z_coor = z_coor.Replace(",", ".")

                        X_coor = X_coor.Replace(" ", "")
                        y_coor = y_coor.Replace(" ", "")
                        z_coor = z_coor.Replace(" ", "")


                        For i = 0 To ListView1.Items.Count - 1 Step 1

                            If ListView1.Items(i).SubItems(1).Text = X_coor And _
                               ListView1.Items(i).SubItems(2).Text = y_coor And _
                               ListView1.Items(i).SubItems(3).Text = z_coor Then

                                For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                    Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                    Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                    Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                        rtg1 = rtg1.Replace(",", ".")
                                        rtg2 = rtg2.Replace(",", ".")
                                        rtg3 = rtg3.Replace(",", ".")
                                    End If
                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                        rtg1 = rtg1.Replace(".", ",")
                                        rtg2 = rtg2.Replace(".", ",")
                                        rtg3 = rtg3.Replace(".", ",")
                                    End If


                                    Dim clonedText As DBText
                                    clonedText = db_text.Clone()
                                    ' Left-justified text sits at Position, any other at AlignmentPoint.
                                    clonedText.Position = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    clonedText.AlignmentPoint = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    btr.AppendEntity(clonedText)
                                    trans.AddNewlyCreatedDBObject(clonedText, True)

                                Next
                                Exit For
                            End If
                        Next i

                    End If
                    ' Multiline text is matched and placed by Location.
                    If TypeOf (ent) Is MText Then
                        Dim mtext As MText = DirectCast(ent, MText)
                        Dim X_coor As String = Str(Math.Round(mtext.Location.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(mtext.Location.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        Dim z_coor As String = Str(Math.Round(mtext.Location.Z, 3))
                        z_coor = z_coor.Replace(",", ".")

                        X_coor = X_coor.Replace(" ", "")
                        y_coor = y_coor.Replace(" ", "")
                        z_coor = z_coor.Replace(" ", "")


                        For i = 0 To ListView1.Items.Count - 1 Step 1

                            If ListView1.Items(i).SubItems(1).Text = X_coor And _
                               ListView1.Items(i).SubItems(2).Text = y_coor And _
                               ListView1.Items(i).SubItems(3).Text = z_coor Then

                                For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                    Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                    Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                    Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                        rtg1 = rtg1.Replace(",", ".")
                                        rtg2 = rtg2.Replace(",", ".")
                                        rtg3 = rtg3.Replace(",", ".")
                                    End If
                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                        rtg1 = rtg1.Replace(".", ",")
                                        rtg2 = rtg2.Replace(".", ",")
                                        rtg3 = rtg3.Replace(".", ",")
                                    End If


                                    Dim clonedMText As MText
                                    clonedMText = mtext.Clone()
                                    clonedMText.Location = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    btr.AppendEntity(clonedMText)
                                    trans.AddNewlyCreatedDBObject(clonedMText, True)

                                Next
                                Exit For
                            End If
                        Next i

                    End If
                    ' Circles are matched by centre, and the clone keeps the radius.
                    If TypeOf (ent) Is Circle Then
                        Dim circle As Circle = DirectCast(ent, Circle)
                        Dim X_coor As String = Str(Math.Round(circle.Center.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(circle.Center.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        Dim z_coor As String = Str(Math.Round(circle.Center.Z, 3))
                        z_coor = z_coor.Replace(",", ".")

                        X_coor = X_coor.Replace(" ", "")
                        y_coor = y_coor.Replace(" ", "")
                        z_coor = z_coor.Replace(" ", "")


                        For i = 0 To ListView1.Items.Count - 1 Step 1

                            If ListView1.Items(i).SubItems(1).Text = X_coor And _
                               ListView1.Items(i).SubItems(2).Text = y_coor And _
                               ListView1.Items(i).SubItems(3).Text = z_coor Then

                                For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                    Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                    Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                    Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                        rtg1 = rtg1.Replace(",", ".")
                                        rtg2 = rtg2.Replace(",", ".")
                                        rtg3 = rtg3.Replace(",", ".")
                                    End If
                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                        rtg1 = rtg1.Replace(".", ",")
                                        rtg2 = rtg2.Replace(".", ",")
                                        rtg3 = rtg3.Replace(".", ",")
                                    End If


                                    Dim clonedCircle As Circle
                                    clonedCircle = circle.Clone()
                                    clonedCircle.Center = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    btr.AppendEntity(clonedCircle)
                                    trans.AddNewlyCreatedDBObject(clonedCircle, True)

                                Next
                                Exit For
                            End If
                        Next i

                    End If
                    ' Arcs are matched by centre. Radius and start and end angles are kept, so the
                    ' clone is the same arc at the new centre.
                    If TypeOf (ent) Is Arc Then
                        Dim arc As Arc = DirectCast(ent, Arc)
                        Dim X_coor As String = Str(Math.Round(arc.Center.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(arc.Center.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        Dim z_coor As String = Str(Math.Round(arc.Center.Z, 3))
                        z_coor = z_coor.Replace(",", ".")

                        X_coor = X_coor.Replace(" ", "")
                        y_coor = y_coor.Replace(" ", "")
                        z_coor = z_coor.Replace(" ", "")


                        For i = 0 To ListView1.Items.Count - 1 Step 1

                            If ListView1.Items(i).SubItems(1).Text = X_coor And _
                               ListView1.Items(i).SubItems(2).Text = y_coor And _
                               ListView1.Items(i).SubItems(3).Text = z_coor Then

                                For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                    Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                    Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                    Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                        rtg1 = rtg1.Replace(",", ".")
                                        rtg2 = rtg2.Replace(",", ".")
                                        rtg3 = rtg3.Replace(",", ".")
                                    End If
                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                        rtg1 = rtg1.Replace(".", ",")
                                        rtg2 = rtg2.Replace(".", ",")
                                        rtg3 = rtg3.Replace(".", ",")
                                    End If


                                    Dim clonedArc As Arc
                                    clonedArc = arc.Clone()
                                    clonedArc.Center = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    btr.AppendEntity(clonedArc)
                                    trans.AddNewlyCreatedDBObject(clonedArc, True)

                                Next
                                Exit For
                            End If
                        Next i

                    End If
                    ' A line is cloned only when both its start and its end point are found in
                    ' ListView1. The start is searched first, and its ListView2 values are kept in
                    ' rg1 to rg3, while the end's values come from its own row. For example, a
                    ' start at (0,0,0) on row 2 and an end at (10,0,0) on row 5 give a clone from
                    ' the row 2 target to the row 5 target. If the start isn't found, the end
                    ' search is skipped and nothing is added.
                    If TypeOf (ent) Is Line Then
                        Dim line As Line = DirectCast(ent, Line)
                        Dim X_coor As String = Str(Math.Round(line.StartPoint.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        Dim y_coor As String = Str(Math.Round(line.StartPoint.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        Dim z_coor As String = Str(Math.Round(line.StartPoint.Z, 3))
                        z_coor = z_coor.Replace(",", ".")

                        X_coor = X_coor.Replace(" ", "")
                        y_coor = y_coor.Replace(" ", "")
                        z_coor = z_coor.Replace(" ", "")
                        ' Set only when the start point matched; it guards the end search below.
                        Dim pronadjena_startna_tg = False

                        Dim kk As Integer = 0
                        Dim rg1 As String = "0"
                        Dim rg2 As String = "0"
                        Dim rg3 As String = "0"
                        ' rg1 to rg3 are read from row kk before the test, so when a match leaves
                        ' the loop they still hold that row's ListView2 values. After a full pass
                        ' without a match they hold the last row's values, which go unused.
                        Do While kk < ListView1.Items.Count
                            rg1 = ListView2.Items(kk).SubItems(1).Text
                            rg2 = ListView2.Items(kk).SubItems(2).Text
                            rg3 = ListView2.Items(kk).SubItems(3).Text

                            If ListView1.Items(kk).SubItems(1).Text = X_coor And _
                               ListView1.Items(kk).SubItems(2).Text = y_coor And _
                               ListView1.Items(kk).SubItems(3).Text = z_coor Then
                                ' Exit Do inside this one-pass For leaves both the For and the Do
                                ' at once, so kk stays on the matched row.
                                For decimalni_uzorak As Double = 0.6 To 0.6 Step 1
                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                        rg1 = rg1.Replace(",", ".")
                                        rg2 = rg2.Replace(",", ".")
                                        rg3 = rg3.Replace(",", ".")
                                    End If
                                    If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                        rg1 = rg1.Replace(".", ",")
                                        rg2 = rg2.Replace(".", ",")
                                        rg3 = rg3.Replace(".", ",")
                                    End If
                                    pronadjena_startna_tg = True
                                    Exit Do
                                Next
                            End If
                            kk = kk + 1
                        Loop

                        ' The end point key is built the same way, overwriting the start's key
                        ' variables, which aren't needed after the search above.
                        X_coor = Str(Math.Round(line.EndPoint.X, 3))
                        X_coor = X_coor.Replace(",", ".")
                        y_coor = Str(Math.Round(line.EndPoint.Y, 3))
                        y_coor = y_coor.Replace(",", ".")
                        z_coor = Str(Math.Round(line.EndPoint.Z, 3))
                        z_coor = z_coor.Replace(",", ".")

                        X_coor = X_coor.Replace(" ", "")
                        y_coor = y_coor.Replace(" ", "")
                        z_coor = z_coor.Replace(" ", "")


                        If pronadjena_startna_tg = True Then

                            ' The end point takes the first ListView1 row that matches, the same
                            ' rule the start used.
                            For i = 0 To ListView1.Items.Count - 1 Step 1

                                If ListView1.Items(i).SubItems(1).Text = X_coor And _
                                   ListView1.Items(i).SubItems(2).Text = y_coor And _
                                   ListView1.Items(i).SubItems(3).Text = z_coor Then

                                    For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                        Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                        Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                        Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                        If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                            rtg1 = rtg1.Replace(",", ".")
                                            rtg2 = rtg2.Replace(",", ".")
                                            rtg3 = rtg3.Replace(",", ".")
                                        End If
                                        If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                            rtg1 = rtg1.Replace(".", ",")
                                            rtg2 = rtg2.Replace(".", ",")
                                            rtg3 = rtg3.Replace(".", ",")
                                        End If

                                        Dim clonedLine As Line
                                        clonedLine = line.Clone()
                                        ' StartPoint comes from the start's target row and
                                        ' EndPoint from the end's; all six values went through the
                                        ' separator step before CDbl.
                                        clonedLine.StartPoint = New Point3d(CDbl(rg1), CDbl(rg2), CDbl(rg3))
                                        clonedLine.EndPoint = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                        btr.AppendEntity(clonedLine)
                                        trans.AddNewlyCreatedDBObject(clonedLine, True)


                                    Next
                                    Exit For
                                End If
                            Next i
                        End If
                    End If

                    ' The lightweight polyline is cloned, and the clone is edited vertex by vertex
                    ' while the original stays. Each vertex whose x, y and z "0" match a ListView1
                    ' row takes that row's ListView2 x and y, and vertices without a match keep
                    ' their place. The clone is appended even when no vertex matched, which leaves
                    ' a copy on top of the original.
                    If TypeOf (ent) Is Polyline Then
                        Dim t_vertex As Integer = 0
                        Dim org_polyline As Polyline = DirectCast(ent, Polyline)
                        Dim clone_polyline As Polyline = DirectCast(org_polyline.Clone, Polyline)
                        Dim broj_vrhova As Integer
                        broj_vrhova = clone_polyline.NumberOfVertices
                        Dim bulge As Double
                        Dim z_coor As String
                        Dim i As Integer
                        ' Bulge and widths are read before the vertex is replaced, so the new
                        ' vertex carries the same segment shape and widths.
                        For i = 0 To broj_vrhova - 1 Step 1
                            Dim point As Point2d = clone_polyline.GetPoint2dAt(i)
                            bulge = clone_polyline.GetBulgeAt(i)
                            Dim start_width As Double = clone_polyline.GetStartWidthAt(i)
                            Dim end_width As Double = clone_polyline.GetEndWidthAt(i)

                            Dim X_coor As String = Str(Math.Round(point.X, 3))
                            X_coor = X_coor.Replace(",", ".")
                            Dim y_coor As String = Str(Math.Round(point.Y, 3))
                            y_coor = y_coor.Replace(",", ".")
                            ' Lightweight polyline vertices are 2D, so the key's z is "0", and
                            ' matching rows must have z written as 0, as Button5 writes these
                            ' vertices. The target row's z is read, but only its x and y build the
                            ' new point.
                            z_coor = "0"
                            z_coor = z_coor.Replace(",", ".")

                            X_coor = X_coor.Replace(" ", "")
                            y_coor = y_coor.Replace(" ", "")
                            z_coor = z_coor.Replace(" ", "")

                            Dim j As Integer
                            For j = 0 To ListView1.Items.Count - 1 Step 1


                                If ListView1.Items(j).SubItems(1).Text = X_coor And _
                                   ListView1.Items(j).SubItems(2).Text = y_coor And _
                                   ListView1.Items(j).SubItems(3).Text = z_coor Then

                                    For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                        Dim rtg1 As String = ListView2.Items(j).SubItems(1).Text
                                        Dim rtg2 As String = ListView2.Items(j).SubItems(2).Text
                                        Dim rtg3 As String = ListView2.Items(j).SubItems(3).Text

                                        If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                            rtg1 = rtg1.Replace(",", ".")
                                            rtg2 = rtg2.Replace(",", ".")
                                            rtg3 = rtg3.Replace(",", ".")
                                        End If
                                        If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                            rtg1 = rtg1.Replace(".", ",")
                                            rtg2 = rtg2.Replace(".", ",")
                                            rtg3 = rtg3.Replace(".", ",")
                                        End If


                                        Dim new_point As New Point2d(CDbl(rtg1), CDbl(rtg2))

                                        ' Removing vertex i and adding the new one at i keeps the
                                        ' vertex count and order, so the outer index still points
                                        ' at the right vertex for the next pass.
                                        clone_polyline.RemoveVertexAt(i)
                                        clone_polyline.AddVertexAt(i, new_point, bulge, start_width, end_width)

                                    Next
                                    Exit For
                                End If
                            Next j

                        Next
                        ' The edited clone joins model space once all vertices have been checked.
                        btr.AppendEntity(clone_polyline)
                        trans.AddNewlyCreatedDBObject(clone_polyline, True)


                    End If
                    Dim vertexID As ObjectId
                    ' For a 2D polyline the clone is appended and registered before its vertices
                    ' are walked, so each vertex is reached by id through this transaction and
                    ' opened for writing. Each vertex takes the target of the first ListView1 row
                    ' that matches it, and unmatched vertices keep their place.
                    If TypeOf (ent) Is Polyline2d Then

                        Dim org_polyline As Polyline2d = DirectCast(ent, Polyline2d)
                        Dim clone_polyline As Polyline2d = DirectCast(org_polyline.Clone, Polyline2d)
                        btr.AppendEntity(clone_polyline)
                        trans.AddNewlyCreatedDBObject(clone_polyline, True)

                        For Each vertexID In clone_polyline
                            Dim vertex As Vertex2d = DirectCast(trans.GetObject(vertexID, OpenMode.ForWrite), Vertex2d)

                            Dim X_coor As String = Str(Math.Round(vertex.Position.X, 3))
                            X_coor = X_coor.Replace(",", ".")
                            Dim y_coor As String = Str(Math.Round(vertex.Position.Y, 3))
                            y_coor = y_coor.Replace(",", ".")
                            Dim z_coor As String = Math.Round(vertex.Position.Z, 3)
                            z_coor = z_coor.Replace(",", ".")

                            X_coor = X_coor.Replace(" ", "")
                            y_coor = y_coor.Replace(" ", "")
                            z_coor = z_coor.Replace(" ", "")

                            Dim i As Integer

                            For i = 0 To ListView1.Items.Count - 1 Step 1


                                If ListView1.Items(i).SubItems(1).Text = X_coor And _
                                   ListView1.Items(i).SubItems(2).Text = y_coor And _
                                   ListView1.Items(i).SubItems(3).Text = z_coor Then

                                    For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                        Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                        Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                        Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                        If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                            rtg1 = rtg1.Replace(",", ".")
                                            rtg2 = rtg2.Replace(",", ".")
                                            rtg3 = rtg3.Replace(",", ".")
                                        End If
                                        If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                            rtg1 = rtg1.Replace(".", ",")
                                            rtg2 = rtg2.Replace(".", ",")
                                            rtg3 = rtg3.Replace(".", ",")
                                        End If
                                        ' The vertex takes all three target values, z included.
                                        vertex.Position = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    Next
                                    Exit For
                                End If
                            Next i
                        Next vertexID


                    End If
                    ' 3D polylines are handled the same way, with PolylineVertex3d vertices and
                    ' full 3D target points; the clone is again appended before its vertices are
                    ' opened.
                    If TypeOf (ent) Is Polyline3d Then

                        Dim org_polyline As Polyline3d = DirectCast(ent, Polyline3d)
                        Dim clone_polyline As Polyline3d = DirectCast(org_polyline.Clone, Polyline3d)
                        btr.AppendEntity(clone_polyline)
                        trans.AddNewlyCreatedDBObject(clone_polyline, True)

                        For Each vertexID In clone_polyline
                            Dim vertex As PolylineVertex3d = DirectCast(trans.GetObject(vertexID, OpenMode.ForWrite), PolylineVertex3d)

                            Dim X_coor As String = Str(Math.Round(vertex.Position.X, 3))
                            X_coor = X_coor.Replace(",", ".")
                            Dim y_coor As String = Str(Math.Round(vertex.Position.Y, 3))
                            y_coor = y_coor.Replace(",", ".")
                            Dim z_coor As String = Math.Round(vertex.Position.Z, 3)
                            z_coor = z_coor.Replace(",", ".")

                            X_coor = X_coor.Replace(" ", "")
                            y_coor = y_coor.Replace(" ", "")
                            z_coor = z_coor.Replace(" ", "")


                            Dim i As Integer

                            For i = 0 To ListView1.Items.Count - 1 Step 1


                                If ListView1.Items(i).SubItems(1).Text = X_coor And _
                                   ListView1.Items(i).SubItems(2).Text = y_coor And _
                                   ListView1.Items(i).SubItems(3).Text = z_coor Then

                                    For decimalni_uzorak As Double = 0.6 To 0.6 Step 1

                                        Dim rtg1 As String = ListView2.Items(i).SubItems(1).Text
                                        Dim rtg2 As String = ListView2.Items(i).SubItems(2).Text
                                        Dim rtg3 As String = ListView2.Items(i).SubItems(3).Text

                                        If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                            rtg1 = rtg1.Replace(",", ".")
                                            rtg2 = rtg2.Replace(",", ".")
                                            rtg3 = rtg3.Replace(",", ".")
                                        End If
                                        If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                            rtg1 = rtg1.Replace(".", ",")
                                            rtg2 = rtg2.Replace(".", ",")
                                            rtg3 = rtg3.Replace(".", ",")
                                        End If
                                        vertex.Position = New Point3d(CDbl(rtg1), CDbl(rtg2), CDbl(rtg3))
                                    Next

                                    Exit For
                                End If
                            Next i
                        Next vertexID


                    End If

                    ' Commits this object's clones before the next object is opened, unless a
                    ' statement failed, such as a list value that is no number.
                    If Err.Number = 0 Then trans.Commit()
                    trans.Dispose()
                End Using


            Next


        End If


        ' The palette bar is reset, and the form closes instead of showing again as the export
        ' does.
        Module1_VelroRa.myPalette.MyVerticalProgressBar1.Value = 0
        Me.Close()
    End Sub
End Class
