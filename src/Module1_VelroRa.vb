' Copies selected drawing objects to coordinates computed by a script in the palette's web page,
' and leaves each original where it is. Prebaci_u_koordinatni_sustav reads the user's selection
' and opens one transaction per object. It clones the entity and sends each defining point to the
' script function goTransformJ as an "x,y" string, together with the caller's system argument. The
' returned "x/y" values go into the clone, which is then added to model space. The shared palette
' supplies the web page and the progress bar, errors are suppressed line by line, and the Err
' check at the end of each object decides whether that object's copies are committed.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Bricscad.Windows



Imports Teigha.Geometry
Imports Teigha.Runtime
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Module Module1_VelroRa
    ''' <summary>
    ''' One palette instance is shared by every call. Its WebBrowser1 document has to define
    ''' goTransformJ, because every conversion below is a script call on that document. Its
    ''' MyVerticalProgressBar1 is moved by the selection loop.
    ''' </summary>
    Public myPalette As New Container1_VelroRa
    ''' <summary>
    ''' When True, each handled object writes its type and the time of day to the command line; the
    ''' flag is read again for every object.
    ''' </summary>
    Public Debug_ As Boolean = False

    ''' <summary>
    ''' sustav is untyped and is passed unchanged as the second script argument for every point, so
    ''' one call converts the whole selection with the same setting. Only block references, points,
    ''' text, MText, circles, arcs, lines and the three polyline kinds get a copy; any other
    ''' selected object only moves the progress bar.
    ''' </summary>
    Public Sub Prebaci_u_koordinatni_sustav(ByVal sustav)

        ' With this in force a failing statement does not stop the method: execution goes on with
        ' the next line, and Err keeps the error number for the Commit check at the end of each
        ' object.
        On Error Resume Next

        Dim db As Database
        Dim doc As Document
        Dim sset As PromptSelectionResult
        Dim brojac As Integer = 0

        doc = Application.DocumentManager.MdiActiveDocument

        db = doc.Database
        ' If the user cancels or selects nothing, the status is not OK and the method does nothing
        ' but reset the progress bar.
        sset = doc.Editor.GetSelection()

        If sset.Status = PromptStatus.OK Then
            Dim ss As SelectionSet = sset.Value

            myPalette.MyVerticalProgressBar1.Minimum = 0
            ' The maximum is one more than the object count, so after the last object the bar
            ' stops one short of full; for example, 4 objects leave it at 4 of 5.
            myPalette.MyVerticalProgressBar1.Maximum = ss.Count + 1
            myPalette.MyVerticalProgressBar1.Value = brojac

            Dim idArray As ObjectIdCollection

            ' The ids are collected before the loop starts, so copies added to model space during
            ' the loop are not in the collection and are not converted again.
            idArray = New ObjectIdCollection(ss.GetObjectIds())
            For Each id As ObjectId In idArray
                ' Err tells below whether any statement failed for this object.
                Err.Clear()
                Dim acBlkTbl As BlockTable
                Dim acBlkTblRec As BlockTableRecord
                Dim sPoint As String
                Dim ent As Entity

                ' Each selected object has its own transaction, so a failure on one object
                ' discards only that object's copies, and objects handled earlier stay committed.
                Using Tx As Transaction = db.TransactionManager.StartTransaction()
                    acBlkTbl = Tx.GetObject(db.BlockTableId, OpenMode.ForRead)
                    ' Every copy goes into model space, whatever space its original sits in, so
                    ' model space is opened for write in each transaction.
                    acBlkTblRec = Tx.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' The clone is what gets changed and added. The original keeps its position,
                    ' so it is only read, which also works on a locked layer.
                    ent = Tx.GetObject(id, OpenMode.ForRead)

                    ' The counter moves before the type checks, so every selected object is
                    ' counted, including those that get no copy.
                    brojac = brojac + 1
                    myPalette.MyVerticalProgressBar1.Value = brojac
                    If TypeOf ent Is BlockReference Then 'OK
                        If Debug_ = True Then doc.Editor.WriteMessage("BlockReference  " & Vrijeme().ToString)
                        Dim ent2 As BlockReference = CType(ent, BlockReference)
                        Dim ent3 As BlockReference = CType(ent2.Clone(), BlockReference)
                        ' Str writes a period as the decimal mark and puts a leading space before
                        ' a non-negative number. So X = 1234.56789 and Y = 5678.1, rounded to
                        ' three places, give " 1234.568" and " 5678.1". After joining and removing
                        ' spaces they become "1234.568,5678.1", where the comma only separates the
                        ' two values.
                        Dim x As String = Str(Math.Round(ent3.Position.X, 3))
                        x = x.Replace(",", ".")
                        Dim y As String = Str(Math.Round(ent3.Position.Y, 3))
                        y = y.Replace(",", ".")
                        ' Z is never sent to the script; the copy keeps the original height,
                        ' rounded to three places.
                        Dim z As Double = Math.Round(ent3.Position.Z, 3)

                        Dim s = x & "," & y
                        s = s.Replace(" ", "")
                        ' The script gets the point string and sustav and is expected to return
                        ' the two converted values separated by "/". The returned object is
                        ' converted implicitly to a String.
                        Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                        ' A result without "/" leaves this branch empty: the clone is never added
                        ' and the object gets no copy. An empty or missing result counts the same
                        ' way, because InStr returns 0 for it.
                        If InStr(1, xy, "/") = 0 Then
                        Else
                            ' Only the first two parts are used. A result with nothing after the
                            ' "/" gives an empty second part; its conversion below fails, Err is
                            ' set, and nothing of this object is committed.
                            Dim t = xy.Split("/")
                            Dim xy1 As String = t(0)
                            Dim xy2 As String = t(1)
                            ' The string form of 0.6 is "0.6" or "0,6" depending on the current
                            ' culture, so its second character is the decimal separator that the
                            ' String to Double conversion in New Point3d expects.
                            Dim decimalni_uzorak As Double = 0.6

                            ' Both values are rewritten to that separator. With a comma culture,
                            ' "1234.568" becomes "1234,568" and converts to 1234.568, whichever
                            ' mark the script used.
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                xy1 = xy1.Replace(",", ".")
                                xy2 = xy2.Replace(",", ".")
                            End If
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                xy1 = xy1.Replace(".", ",")
                                xy2 = xy2.Replace(".", ",")
                            End If
                            ' The String arguments are converted to Double here under the current
                            ' culture. Only the clone moves, and it is registered with the
                            ' transaction so that the commit keeps it.
                            ent3.Position = New Point3d(xy1, xy2, z)
                            acBlkTblRec.AppendEntity(ent3)
                            Tx.AddNewlyCreatedDBObject(ent3, True)
                        End If
                    End If
                    ' A point goes through the same steps as a block reference, applied to its
                    ' Position.
                    If TypeOf ent Is DBPoint Then 'OK
                        Dim ent2 As DBPoint = CType(ent, DBPoint)
                        If Debug_ = True Then doc.Editor.WriteMessage("DBPoint  " & Vrijeme().ToString)
                        Dim ent3 As DBPoint = CType(ent2.Clone(), DBPoint)
                        Dim x As String = Str(Math.Round(ent3.Position.X, 3))
                        x = x.Replace(",", ".")
                        Dim y As String = Str(Math.Round(ent3.Position.Y, 3))
                        y = y.Replace(",", ".")
                        Dim z As Double = Math.Round(ent3.Position.Z, 3)

                        Dim s = x & "," & y
                        s = s.Replace(" ", "")
                        Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                        If InStr(1, xy, "/") = 0 Then
                        Else
                            Dim t = xy.Split("/")
                            Dim xy1 As String = t(0)
                            Dim xy2 As String = t(1)
                            Dim decimalni_uzorak As Double = 0.6

                            If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                xy1 = xy1.Replace(",", ".")
                                xy2 = xy2.Replace(",", ".")
                            End If
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                xy1 = xy1.Replace(".", ",")
                                xy2 = xy2.Replace(".", ",")
                            End If
                            ent3.Position = New Point3d(xy1, xy2, z)
                            acBlkTblRec.AppendEntity(ent3)
                            Tx.AddNewlyCreatedDBObject(ent3, True)
                        End If
                    End If
                    ' Text goes through the same steps as a block reference, plus the alignment
                    ' point step below.
                    If TypeOf ent Is DBText Then 'OK
                        Dim ent2 As DBText = CType(ent, DBText)
                        If Debug_ = True Then doc.Editor.WriteMessage("DBText  " & Vrijeme().ToString)
                        Dim ent3 As DBText = CType(ent2.Clone(), DBText)
                        Dim x As String = Str(Math.Round(ent3.Position.X, 3))
                        x = x.Replace(",", ".")
                        Dim y As String = Str(Math.Round(ent3.Position.Y, 3))
                        y = y.Replace(",", ".")
                        Dim z As Double = Math.Round(ent3.Position.Z, 3)

                        Dim s = x & "," & y
                        s = s.Replace(" ", "")
                        Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                        If InStr(1, xy, "/") = 0 Then
                        Else
                            Dim t = xy.Split("/")
                            Dim xy1 As String = t(0)
                            Dim xy2 As String = t(1)
                            Dim decimalni_uzorak As Double = 0.6

                            If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                xy1 = xy1.Replace(",", ".")
                                xy2 = xy2.Replace(",", ".")
                            End If
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                xy1 = xy1.Replace(".", ",")
                                xy2 = xy2.Replace(".", ",")
                            End If
                            ' The converted point goes to Position, where left-justified text
                            ' sits, and to AlignmentPoint, which places any other justification.
                            ent3.Position = New Point3d(xy1, xy2, z)
                            ent3.AlignmentPoint = New Point3d(xy1, xy2, z)
                            acBlkTblRec.AppendEntity(ent3)
                            Tx.AddNewlyCreatedDBObject(ent3, True)
                        End If
                    End If
                    ' MText is placed by Location, so that is the one point converted; every other
                    ' property comes over unchanged with the clone.
                    If TypeOf ent Is MText Then 'OK
                        Dim ent2 As MText = CType(ent, MText)
                        If Debug_ = True Then doc.Editor.WriteMessage("MText  " & Vrijeme().ToString)
                        Dim ent3 As MText = CType(ent2.Clone(), MText)
                        Dim x As String = Str(Math.Round(ent3.Location.X, 3))
                        x = x.Replace(",", ".")
                        Dim y As String = Str(Math.Round(ent3.Location.Y, 3))
                        y = y.Replace(",", ".")
                        Dim z As Double = Math.Round(ent3.Location.Z, 3)

                        Dim s = x & "," & y
                        s = s.Replace(" ", "")
                        Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                        If InStr(1, xy, "/") = 0 Then
                        Else
                            Dim t = xy.Split("/")
                            Dim xy1 As String = t(0)
                            Dim xy2 As String = t(1)
                            Dim decimalni_uzorak As Double = 0.6

                            If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                xy1 = xy1.Replace(",", ".")
                                xy2 = xy2.Replace(",", ".")
                            End If
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                xy1 = xy1.Replace(".", ",")
                                xy2 = xy2.Replace(".", ",")
                            End If
                            ent3.Location = New Point3d(xy1, xy2, z)
                            acBlkTblRec.AppendEntity(ent3)
                            Tx.AddNewlyCreatedDBObject(ent3, True)
                        End If
                    End If
                    ' For a circle only the center is converted; the radius comes from the clone
                    ' unchanged.
                    If TypeOf ent Is Circle Then 'OK
                        Dim ent2 As Circle = CType(ent, Circle)
                        If Debug_ = True Then doc.Editor.WriteMessage("Circle  " & Vrijeme().ToString)
                        Dim ent3 As Circle = CType(ent2.Clone(), Circle)
                        Dim x As String = Str(Math.Round(ent3.Center.X, 3))
                        x = x.Replace(",", ".")
                        Dim y As String = Str(Math.Round(ent3.Center.Y, 3))
                        y = y.Replace(",", ".")
                        Dim z As Double = Math.Round(ent3.Center.Z, 3)

                        Dim s = x & "," & y
                        s = s.Replace(" ", "")
                        Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                        If InStr(1, xy, "/") = 0 Then
                        Else
                            Dim t = xy.Split("/")
                            Dim xy1 As String = t(0)
                            Dim xy2 As String = t(1)
                            Dim decimalni_uzorak As Double = 0.6

                            If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                xy1 = xy1.Replace(",", ".")
                                xy2 = xy2.Replace(",", ".")
                            End If
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                xy1 = xy1.Replace(".", ",")
                                xy2 = xy2.Replace(".", ",")
                            End If
                            ent3.Center = New Point3d(xy1, xy2, z)
                            acBlkTblRec.AppendEntity(ent3)
                            Tx.AddNewlyCreatedDBObject(ent3, True)
                        End If
                    End If
                    ' For an arc only the center is converted; the radius and the start and end
                    ' angles come from the clone unchanged.
                    If TypeOf ent Is Arc Then 'OK

                        Dim ent2 As Arc = CType(ent, Arc)
                        If Debug_ = True Then doc.Editor.WriteMessage("Arc  " & Vrijeme().ToString)
                        Dim ent3 As Arc = CType(ent2.Clone(), Arc)
                        Dim x As String = Str(Math.Round(ent3.Center.X, 3))
                        x = x.Replace(",", ".")
                        Dim y As String = Str(Math.Round(ent3.Center.Y, 3))
                        y = y.Replace(",", ".")
                        Dim z As Double = Math.Round(ent3.Center.Z, 3)

                        Dim s = x & "," & y
                        s = s.Replace(" ", "")
                        Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                        If InStr(1, xy, "/") = 0 Then
                        Else
                            Dim t = xy.Split("/")
                            Dim xy1 As String = t(0)
                            Dim xy2 As String = t(1)
                            Dim decimalni_uzorak As Double = 0.6

                            If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                xy1 = xy1.Replace(",", ".")
                                xy2 = xy2.Replace(",", ".")
                            End If
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                xy1 = xy1.Replace(".", ",")
                                xy2 = xy2.Replace(".", ",")
                            End If
                            ent3.Center = New Point3d(xy1, xy2, z)
                            acBlkTblRec.AppendEntity(ent3)
                            Tx.AddNewlyCreatedDBObject(ent3, True)
                        End If
                    End If
                    ' Both end points are converted by separate script calls before either result
                    ' is checked. The line is added only when both results contain "/"; if either
                    ' one fails, no copy is added.
                    If TypeOf ent Is Line Then 'OK
                        Dim ent2 As Line = CType(ent, Line)
                        If Debug_ = True Then doc.Editor.WriteMessage("Line  " & Vrijeme().ToString)
                        Dim ent3 As Line = CType(ent2.Clone(), Line)
                        Dim x As String = Str(Math.Round(ent3.StartPoint.X, 3))
                        x = x.Replace(",", ".")
                        Dim y As String = Str(Math.Round(ent3.StartPoint.Y, 3))
                        y = y.Replace(",", ".")
                        ' Start and end keep their own rounded Z, so a sloped line stays sloped in
                        ' the copy.
                        Dim z_ As Double = Math.Round(ent3.StartPoint.Z, 3)
                        Dim s = x & "," & y
                        s = s.Replace(" ", "")

                        Dim x1 As String = Str(Math.Round(ent3.EndPoint.X, 3))
                        x1 = x1.Replace(",", ".")
                        Dim y1 As String = Str(Math.Round(ent3.EndPoint.Y, 3))
                        y1 = y1.Replace(",", ".")
                        Dim z1_ As Double = Math.Round(ent3.EndPoint.Z, 3)
                        Dim s1 = x1 & "," & y1
                        s1 = s1.Replace(" ", "")

                        Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})
                        Dim xy1 As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s1, sustav})

                        If InStr(1, xy, "/") = 0 Or InStr(1, xy1, "/") = 0 Then
                        Else
                            Dim t = xy.Split("/")
                            Dim xx_ As String = t(0)
                            Dim yy_ As String = t(1)
                            Dim decimalni_uzorak As Double = 0.6

                            If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                xx_ = xx_.Replace(",", ".")
                                yy_ = yy_.Replace(",", ".")
                            End If
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                xx_ = xx_.Replace(".", ",")
                                yy_ = yy_.Replace(".", ",")
                            End If
                            ent3.StartPoint = New Point3d(xx_, yy_, z_)

                            ' The end point result is split and given the culture's separator the
                            ' same way as the start point, using the same sample value.
                            Dim ee = xy1.Split("/")
                            Dim xx1_ As String = ee(0)
                            Dim yy1_ As String = ee(1)

                            If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                xx1_ = xx1_.Replace(",", ".")
                                yy1_ = yy1_.Replace(",", ".")
                            End If
                            If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                xx1_ = xx1_.Replace(".", ",")
                                yy1_ = yy1_.Replace(".", ",")
                            End If
                            ent3.EndPoint = New Point3d(xx1_, yy1_, z1_)

                            acBlkTblRec.AppendEntity(ent3)
                            Tx.AddNewlyCreatedDBObject(ent3, True)
                        End If

                    End If
                    ' For a lightweight polyline each vertex is converted in place on the clone. A
                    ' vertex whose result lacks "/" stays at its old point and sets greska, which
                    ' is never reset, so a single failed vertex is enough to keep the copy from
                    ' being added.
                    If TypeOf ent Is Polyline Then 'OK
                        If Debug_ = True Then doc.Editor.WriteMessage("Polyline  " & Vrijeme().ToString)
                        Dim greska As Integer = 0
                        Dim pline_ As Polyline = ent
                        Dim pline As Polyline = CType(pline_.Clone(), Polyline)

                        Dim numVertices As Integer = pline.NumberOfVertices
                        ' numVertices is read once. Each vertex is removed and re-added at the
                        ' same index, so the count never changes and every index stays valid.
                        For i As Integer = 0 To numVertices - 1

                            'Gets the point at the index i.
                            Dim currentPoint As Point2d = pline.GetPoint2dAt(i)

                            'Gets bulge, startWidth and endWidth.
                            Dim bulge As Double = pline.GetBulgeAt(i)
                            Dim startWidth As Double = pline.GetStartWidthAt(i)
                            Dim endWidth As Double = pline.GetEndWidthAt(i)

                            ' Only X and Y of each vertex are sent; the polyline's elevation comes
                            ' over with the clone unchanged.
                            Dim x As String = Str(Math.Round(currentPoint.X, 3))
                            x = x.Replace(",", ".")
                            Dim y As String = Str(Math.Round(currentPoint.Y, 3))
                            y = y.Replace(",", ".")
                            Dim s = x & "," & y
                            s = s.Replace(" ", "")
                            Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                            If InStr(1, xy, "/") = 0 Then
                                greska = 1
                            Else
                                Dim t = xy.Split("/")
                                Dim xx As String = t(0)
                                Dim yy As String = t(1)

                                Dim decimalni_uzorak As Double = 0.6

                                If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                    xx = xx.Replace(",", ".")
                                    yy = yy.Replace(",", ".")
                                End If
                                If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                    xx = xx.Replace(".", ",")
                                    yy = yy.Replace(".", ",")
                                End If
                                ' The new point is built from the strings under the current
                                ' culture. The vertex is then replaced at the same index using the
                                ' bulge and widths saved above, so arcs and widths of the segment
                                ' stay the same.
                                currentPoint = New Point2d(xx, yy)

                                ' Replace the vertex at index i
                                pline.RemoveVertexAt(i)
                                ' Add a vertex at index i with currentPoint and the bulge allows to create an arc.

                                pline.AddVertexAt(i, currentPoint, bulge, startWidth, endWidth)
                            End If

                        Next
                        ' The copy is added once, after every vertex is handled, and only when
                        ' all of them converted.
                        If greska = 0 Then ' append the new polyline in the blocktable
                            acBlkTblRec.AppendEntity(pline)
                            Tx.AddNewlyCreatedDBObject(pline, True)
                        Else
                            'ne zapisuj
                        End If
                    End If
                    ' The 2D polyline copy is appended first, and its vertices are then opened for
                    ' write by ObjectId through the transaction. Unlike the lightweight polyline,
                    ' a failed vertex does not stop the copy from being added: the copy is erased
                    ' instead, and the erase takes effect with the commit.
                    If TypeOf ent Is Polyline2d Then 'radi
                        If Debug_ = True Then doc.Editor.WriteMessage("Polyline2d  " & Vrijeme().ToString)

                        Dim greska As Integer = 0
                        Dim pline_ As Polyline2d = ent
                        Dim pline As Polyline2d = CType(pline_.Clone(), Polyline2d)

                        acBlkTblRec.AppendEntity(pline)
                        Tx.AddNewlyCreatedDBObject(pline, True)

                        ' Each vertex keeps its own Z, rounded to three places, and the loop goes
                        ' on converting vertices after a failure.
                        For Each ver As ObjectId In pline
                            Dim ver1 As Vertex2d = Tx.GetObject(ver, OpenMode.ForWrite)
                            Dim currentPoint As Point3d = ver1.Position

                            Dim x As String = Str(Math.Round(currentPoint.X, 3))
                            x = x.Replace(",", ".")
                            Dim y As String = Str(Math.Round(currentPoint.Y, 3))
                            y = y.Replace(",", ".")
                            Dim z As Double = Math.Round(currentPoint.Z, 3)
                            Dim s = x & "," & y
                            s = s.Replace(" ", "")
                            Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                            If InStr(1, xy, "/") = 0 Then
                                greska = 1
                            Else
                                Dim t = xy.Split("/")
                                Dim xx As String = t(0)
                                Dim yy As String = t(1)

                                Dim decimalni_uzorak As Double = 0.6

                                If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                    xx = xx.Replace(",", ".")
                                    yy = yy.Replace(",", ".")
                                End If
                                If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                    xx = xx.Replace(".", ",")
                                    yy = yy.Replace(".", ",")
                                End If
                                ver1.Position = New Point3d(xx, yy, z)
                            End If

                            If greska = 1 Then ' neispravna tranformacija
                                pline.Erase()
                            End If
                        Next
                    End If
                    ' A 3D polyline follows the same pattern as the 2D one: the copy is appended
                    ' first, its vertices are converted in place with their Z kept, and the copy
                    ' is erased once any vertex fails.
                    If TypeOf ent Is Polyline3d Then 'radi
                        If Debug_ = True Then doc.Editor.WriteMessage("Polyline3d  " & Vrijeme().ToString)
                        Dim greska As Integer = 0
                        Dim pline_ As Polyline3d = ent
                        Dim pline As Polyline3d = CType(pline_.Clone(), Polyline3d)

                        acBlkTblRec.AppendEntity(pline)
                        Tx.AddNewlyCreatedDBObject(pline, True)

                        For Each ver As ObjectId In pline
                            Dim ver1 As PolylineVertex3d = Tx.GetObject(ver, OpenMode.ForWrite)
                            Dim currentPoint As Point3d = ver1.Position

                            Dim x As String = Str(Math.Round(currentPoint.X, 3))
                            x = x.Replace(",", ".")
                            Dim y As String = Str(Math.Round(currentPoint.Y, 3))
                            y = y.Replace(",", ".")
                            Dim z As Double = Math.Round(currentPoint.Z, 3)
                            Dim s = x & "," & y
                            s = s.Replace(" ", "")
                            Dim xy As String = myPalette.WebBrowser1.Document.InvokeScript("goTransformJ", New String() {s, sustav})

                            If InStr(1, xy, "/") = 0 Then
                                greska = 1
                            Else
                                Dim t = xy.Split("/")
                                Dim xx As String = t(0)
                                Dim yy As String = t(1)

                                Dim decimalni_uzorak As Double = 0.6

                                If Mid(decimalni_uzorak.ToString, 2, 1) = "." Then
                                    xx = xx.Replace(",", ".")
                                    yy = yy.Replace(",", ".")
                                End If
                                If Mid(decimalni_uzorak.ToString, 2, 1) = "," Then
                                    xx = xx.Replace(".", ",")
                                    yy = yy.Replace(".", ",")
                                End If
                                ver1.Position = New Point3d(xx, yy, z)

                            End If
                            If greska = 1 Then ' neispravna tranformacija
                                pline.Erase()
                            End If
                        Next

                    End If

                    ' Commit makes the copies that were added and not erased for this object
                    ' permanent. After any failed statement nothing is committed, so no copy is
                    ' left at an unconverted or another object's point.
                    If Err.Number = 0 Then Tx.Commit()
                    Tx.Dispose()

                End Using
            Next
        End If
        ' The reset also runs after a cancelled selection, so the bar starts empty for the next
        ' call.
        myPalette.MyVerticalProgressBar1.Value = 0
    End Sub


    ''' <summary>
    ''' Returns the current time of day as text in the current culture's format; the debug messages
    ''' above use it as their time stamp.
    ''' </summary>
    Function Vrijeme()
        Return TimeOfDay.ToString
    End Function

End Module
