' Stand-in for BricsCAD's .NET API (Teigha.DatabaseServices): a small in-memory drawing database
' with one block table and its model space, transactions over it, and the entity types that
' VelroRa copies.
Imports Teigha.Geometry

Namespace Teigha.DatabaseServices

    Public Enum OpenMode
        ForRead
        ForWrite
    End Enum

    Public Structure ObjectId
        Friend ReadOnly Handle As Long

        Friend Sub New(handle As Long)
            Me.Handle = handle
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId(0)
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Handle = 0
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "(" & Handle & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)

        Public Sub New()
        End Sub

        Public Sub New(ids As ObjectId())
            MyBase.New(ids)
        End Sub
    End Class

    Public Class Database
        Private ReadOnly objects As New Dictionary(Of Long, DBObject)
        Private nextHandle As Long = 1

        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property TransactionManager As New TransactionManager(Me)

        Public Sub New()
            Dim table As New BlockTable()
            BlockTableId = Add(table)
            table.Records(BlockTableRecord.ModelSpace) = Add(New BlockTableRecord())
        End Sub

        ''' <summary>Gives the object a handle of this database; its vertices get theirs too.</summary>
        Friend Function Add(obj As DBObject) As ObjectId
            ' Failures are thrown here as InvalidOperationException or ArgumentException whose
            ' message is the status name, unlike BricsCAD, which throws Teigha.Runtime.Exception
            ' carrying an ErrorStatus.
            If Not obj.ObjectId.IsNull Then Throw New InvalidOperationException("eAlreadyInDb")
            obj.ObjectId = New ObjectId(nextHandle)
            obj.Database = Me
            objects(nextHandle) = obj
            nextHandle += 1
            For Each child In obj.Children()
                Add(child)
            Next
            Return obj.ObjectId
        End Function

        Friend Function Lookup(id As ObjectId) As DBObject
            Dim obj As DBObject = Nothing
            If Not objects.TryGetValue(id.Handle, obj) Then Throw New ArgumentException("eInvalidObjectId " & id.ToString())
            Return obj
        End Function
    End Class

    Public Class TransactionManager
        Private ReadOnly db As Database

        Friend Sub New(db As Database)
            Me.db = db
        End Sub

        Public Function StartTransaction() As Transaction
            Return New Transaction(db)
        End Function
    End Class

    ''' <summary>
    ''' Opens the database's own objects. Objects appended during the transaction stay only if it
    ''' is committed; Dispose without Commit takes them out again.
    ''' </summary>
    Public Class Transaction
        Implements IDisposable

        Private ReadOnly db As Database
        Private ReadOnly added As New List(Of DBObject)
        Private committed As Boolean

        Friend Sub New(db As Database)
            Me.db = db
        End Sub

        ''' <summary>
        ''' The mode is ignored, so an object opened ForRead can still be changed, unlike BricsCAD,
        ''' which throws eNotOpenForWrite when such an object is modified.
        ''' </summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Dim obj = db.Lookup(id)
            If obj.IsErased Then Throw New InvalidOperationException("eWasErased")
            Return obj
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If obj.Database IsNot db Then Throw New InvalidOperationException("eNotInDatabase")
            If add Then added.Add(obj)
        End Sub

        Public Sub Commit()
            committed = True
        End Sub

        ''' <summary>
        ''' Without Commit only the appended objects are erased and changes made to existing objects
        ''' stay, unlike BricsCAD, where a transaction that is not committed undoes every change
        ''' made within it.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not committed Then
                For Each obj In added
                    If Not obj.IsErased Then obj.Erase()
                Next
            End If
            added.Clear()
        End Sub
    End Class

    Public MustInherit Class DBObject
        Public Property ObjectId As ObjectId
        Public Property Database As Database
        Public Property IsErased As Boolean
        Friend Owner As BlockTableRecord

        ''' <summary>A copy that is in no database until it is appended.</summary>
        Public Overridable Function Clone() As Object
            Dim copy = DirectCast(MemberwiseClone(), DBObject)
            copy.ObjectId = ObjectId.Null
            copy.Database = Nothing
            copy.IsErased = False
            copy.Owner = Nothing
            Return copy
        End Function

        Public Sub [Erase]()
            If IsErased Then Throw New InvalidOperationException("eWasErased")
            IsErased = True
            If Owner IsNot Nothing Then Owner.Remove(ObjectId)
        End Sub

        Friend Overridable Function Children() As IEnumerable(Of DBObject)
            Return New DBObject() {}
        End Function
    End Class

    Public MustInherit Class Entity
        Inherits DBObject
    End Class

    Public Class BlockTable
        Inherits DBObject

        Friend ReadOnly Records As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Return Records(name)
            End Get
        End Property
    End Class

    Public Class BlockTableRecord
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Public Const ModelSpace As String = "*Model_Space"
        Private ReadOnly entities As New List(Of ObjectId)

        ''' <summary>
        ''' This works even when the record was opened ForRead, as ModelSpaceOf opens it, unlike
        ''' BricsCAD, which needs the record open ForWrite before an entity can be appended.
        ''' </summary>
        Public Function AppendEntity(entity As Entity) As ObjectId
            Dim id = Database.Add(entity)
            entity.Owner = Me
            entities.Add(id)
            Return id
        End Function

        Friend Sub Remove(id As ObjectId)
            entities.Remove(id)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return entities.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BlockReference
        Inherits Entity

        Public Property Name As String
        Public Property Position As Point3d

        ''' <summary>
        ''' This constructor takes a block name, unlike BricsCAD, whose BlockReference constructor
        ''' takes the ObjectId of a block table record.
        ''' </summary>
        Public Sub New(position As Point3d, name As String)
            Me.Position = position
            Me.Name = name
        End Sub
    End Class

    Public Class DBPoint
        Inherits Entity

        Public Property Position As Point3d

        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
    End Class

    Public Class DBText
        Inherits Entity

        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property TextString As String
    End Class

    Public Class MText
        Inherits Entity

        Public Property Location As Point3d
        Public Property Contents As String
    End Class

    Public Class Circle
        Inherits Entity

        Public Property Center As Point3d
        Public Property Radius As Double
    End Class

    Public Class Arc
        Inherits Entity

        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double
    End Class

    Public Class Line
        Inherits Entity

        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d

        Public Sub New(startPoint As Point3d, endPoint As Point3d)
            Me.StartPoint = startPoint
            Me.EndPoint = endPoint
        End Sub
    End Class

    ''' <summary>The lightweight polyline: 2D vertices, each with a bulge and two widths.</summary>
    Public Class Polyline
        Inherits Entity

        Private Structure Vertex
            Public Point As Point2d
            Public Bulge, StartWidth, EndWidth As Double
        End Structure

        Private vertices As New List(Of Vertex)

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return vertices.Count
            End Get
        End Property

        Public Sub AddVertexAt(index As Integer, point As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            vertices.Insert(index, New Vertex With {.Point = point, .Bulge = bulge, .StartWidth = startWidth, .EndWidth = endWidth})
        End Sub

        Public Sub RemoveVertexAt(index As Integer)
            vertices.RemoveAt(index)
        End Sub

        Public Function GetPoint2dAt(index As Integer) As Point2d
            Return vertices(index).Point
        End Function

        Public Function GetBulgeAt(index As Integer) As Double
            Return vertices(index).Bulge
        End Function

        Public Function GetStartWidthAt(index As Integer) As Double
            Return vertices(index).StartWidth
        End Function

        Public Function GetEndWidthAt(index As Integer) As Double
            Return vertices(index).EndWidth
        End Function

        Public Overrides Function Clone() As Object
            Dim copy = DirectCast(MyBase.Clone(), Polyline)
            copy.vertices = New List(Of Vertex)(vertices)
            Return copy
        End Function
    End Class

    Public Class Vertex2d
        Inherits Entity

        Public Property Position As Point3d

        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
    End Class

    Public Class PolylineVertex3d
        Inherits Entity

        Public Property Position As Point3d

        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
    End Class

    ''' <summary>
    ''' A polyline whose vertices are database objects of their own: enumerating it gives their
    ''' ids, which they get when the polyline is appended.
    ''' </summary>
    Public MustInherit Class VertexPolyline(Of TVertex As Entity)
        Inherits Entity
        Implements IEnumerable(Of ObjectId)

        Private vertices As New List(Of TVertex)

        ''' <summary>
        ''' The vertex is only kept in the list and gets its id when the polyline itself is added,
        ''' unlike BricsCAD, where the polyline must already be in a database and each appended
        ''' vertex joins that database at once.
        ''' </summary>
        Public Sub AppendVertex(vertex As TVertex)
            vertices.Add(vertex)
        End Sub

        Friend Overrides Function Children() As IEnumerable(Of DBObject)
            Return vertices
        End Function

        Public Overrides Function Clone() As Object
            Dim copy = DirectCast(MyBase.Clone(), VertexPolyline(Of TVertex))
            copy.vertices = vertices.Select(Function(v) DirectCast(v.Clone(), TVertex)).ToList()
            Return copy
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return vertices.Select(Function(v) v.ObjectId).ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Polyline2d
        Inherits VertexPolyline(Of Vertex2d)
    End Class

    Public Class Polyline3d
        Inherits VertexPolyline(Of PolylineVertex3d)
    End Class

End Namespace
