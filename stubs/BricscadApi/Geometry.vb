' Stand-in for BricsCAD's .NET API (Teigha.Geometry): the points that VelroRa reads and writes.
Namespace Teigha.Geometry

    Public Structure Point2d
        Public ReadOnly X As Double
        Public ReadOnly Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Point3d
        Public ReadOnly X As Double
        Public ReadOnly Y As Double
        Public ReadOnly Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure

End Namespace
