' Stand-in for BricsCAD itself: its drawing files are plain text, one model-space entity a line,
' with '.' decimals:
'   POINT x y z | LINE x1 y1 z1 x2 y2 z2 | CIRCLE x y z radius | ARC x y z radius start end
'   TEXT px py pz ax ay az text | MTEXT x y z text | INSERT name x y z
'   LWPOLYLINE, then x y bulge startwidth endwidth for each vertex
'   POLYLINE2D or POLYLINE3D, then x y z for each vertex
Imports System.Globalization
Imports System.IO
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module DrawingFile

    Public Sub Load(path As String, db As Database)
        Using tr = db.TransactionManager.StartTransaction()
            Dim modelSpace = ModelSpaceOf(db, tr)
            Dim number = 0
            For Each line In File.ReadAllLines(path)
                number += 1
                If line.Trim() = "" Then Continue For
                Dim ent = Parse(line.Trim())
                If ent Is Nothing Then Throw New FormatException(path & ":" & number & ": " & line)
                modelSpace.AppendEntity(ent)
                tr.AddNewlyCreatedDBObject(ent, True)
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Only model-space entities are written, one line each, so the rest of what a BricsCAD drawing
    ''' holds, such as block definitions, layers or entity properties, is not kept.
    ''' </summary>
    Public Sub Save(path As String, db As Database)
        Using tr = db.TransactionManager.StartTransaction()
            File.WriteAllLines(path, ModelSpaceOf(db, tr).Select(Function(id) Describe(tr.GetObject(id, OpenMode.ForRead), tr)))
            tr.Commit()
        End Using
    End Sub

    Public Function ModelSpaceOf(db As Database, tr As Transaction) As BlockTableRecord
        Dim table = DirectCast(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
        Return DirectCast(tr.GetObject(table(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
    End Function

    ''' <summary>The entity's line in a drawing file.</summary>
    Public Function Describe(obj As DBObject, tr As Transaction) As String
        Select Case True
            Case TypeOf obj Is DBPoint
                Return "POINT " & Text(DirectCast(obj, DBPoint).Position)
            Case TypeOf obj Is Line
                Dim l = DirectCast(obj, Line)
                Return "LINE " & Text(l.StartPoint) & " " & Text(l.EndPoint)
            Case TypeOf obj Is Arc
                Dim a = DirectCast(obj, Arc)
                Return "ARC " & Text(a.Center) & " " & Text(a.Radius, a.StartAngle, a.EndAngle)
            Case TypeOf obj Is Circle
                Dim c = DirectCast(obj, Circle)
                Return "CIRCLE " & Text(c.Center) & " " & Text(c.Radius)
            Case TypeOf obj Is DBText
                Dim t = DirectCast(obj, DBText)
                Return "TEXT " & Text(t.Position) & " " & Text(t.AlignmentPoint) & " " & t.TextString
            Case TypeOf obj Is MText
                Dim m = DirectCast(obj, MText)
                Return "MTEXT " & Text(m.Location) & " " & m.Contents
            Case TypeOf obj Is BlockReference
                Dim b = DirectCast(obj, BlockReference)
                Return "INSERT " & b.Name & " " & Text(b.Position)
            Case TypeOf obj Is Polyline
                Dim p = DirectCast(obj, Polyline)
                Return "LWPOLYLINE" & String.Concat(Enumerable.Range(0, p.NumberOfVertices).Select(
                    Function(i) " " & Text(p.GetPoint2dAt(i).X, p.GetPoint2dAt(i).Y, p.GetBulgeAt(i), p.GetStartWidthAt(i), p.GetEndWidthAt(i))))
            Case TypeOf obj Is Polyline2d
                Return "POLYLINE2D" & String.Concat(DirectCast(obj, Polyline2d).Select(
                    Function(id) " " & Text(DirectCast(tr.GetObject(id, OpenMode.ForRead), Vertex2d).Position)))
            Case TypeOf obj Is Polyline3d
                Return "POLYLINE3D" & String.Concat(DirectCast(obj, Polyline3d).Select(
                    Function(id) " " & Text(DirectCast(tr.GetObject(id, OpenMode.ForRead), PolylineVertex3d).Position)))
        End Select
        Throw New NotSupportedException(obj.GetType().Name)
    End Function

    Private Function Parse(line As String) As Entity
        Dim f = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim n = Function(i As Integer) Double.Parse(f(i), CultureInfo.InvariantCulture)
        Dim p = Function(i As Integer) New Point3d(n(i), n(i + 1), n(i + 2))
        Select Case f(0).ToUpperInvariant()
            Case "POINT"
                Return New DBPoint(p(1))
            Case "LINE"
                Return New Line(p(1), p(4))
            Case "CIRCLE"
                Return New Circle With {.Center = p(1), .Radius = n(4)}
            Case "ARC"
                Return New Arc With {.Center = p(1), .Radius = n(4), .StartAngle = n(5), .EndAngle = n(6)}
            Case "TEXT"
                Return New DBText With {.Position = p(1), .AlignmentPoint = p(4), .TextString = Rest(line, 7)}
            Case "MTEXT"
                Return New MText With {.Location = p(1), .Contents = Rest(line, 4)}
            Case "INSERT"
                Return New BlockReference(p(2), f(1))
            Case "LWPOLYLINE"
                Dim pl As New Polyline()
                For i = 1 To f.Length - 5 Step 5
                    pl.AddVertexAt(pl.NumberOfVertices, New Point2d(n(i), n(i + 1)), n(i + 2), n(i + 3), n(i + 4))
                Next
                Return pl
            Case "POLYLINE2D"
                Dim pl As New Polyline2d()
                For i = 1 To f.Length - 3 Step 3
                    pl.AppendVertex(New Vertex2d(p(i)))
                Next
                Return pl
            Case "POLYLINE3D"
                Dim pl As New Polyline3d()
                For i = 1 To f.Length - 3 Step 3
                    pl.AppendVertex(New PolylineVertex3d(p(i)))
                Next
                Return pl
        End Select
        Return Nothing
    End Function

    ''' <summary>What follows the first count fields of the line, blanks inside it kept.</summary>
    Private Function Rest(line As String, count As Integer) As String
        Dim parts = line.Split(New Char() {" "c}, count + 1, StringSplitOptions.RemoveEmptyEntries)
        Return If(parts.Length > count, parts(count), "")
    End Function

    Private Function Text(point As Point3d) As String
        Return Text(point.X, point.Y, point.Z)
    End Function

    Private Function Text(ParamArray values As Double()) As String
        Return String.Join(" ", values.Select(Function(v) v.ToString("R", CultureInfo.InvariantCulture)))
    End Function

End Module
