Imports BricscadHost
Imports Teigha.DatabaseServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens a drawing in the stand-in host, which loads the plug-in as BricsCAD does, and answers
''' the dialogs that a click opens.
''' </summary>
Public Class Drawing
    Implements IDisposable

    Public ReadOnly Path As String = IO.Path.GetTempFileName()
    Public ReadOnly Host As MainWindow

    Public Sub New(ParamArray lines As String())
        File.WriteAllLines(Path, lines)
        Host = New MainWindow(Path)
        Host.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>The drawing file as the host last wrote it.</summary>
    Public Function Lines() As String()
        Return File.ReadAllLines(Path)
    End Function

    ''' <summary>Selects the entities on these lines of the drawing file (counted from 0).</summary>
    Public Sub SelectRows(ParamArray rows As Integer())
        Dim ids As New List(Of ObjectId)
        Using tr = Host.Document.Database.TransactionManager.StartTransaction()
            Dim all = DrawingFile.ModelSpaceOf(Host.Document.Database, tr).ToList()
            ids.AddRange(rows.Select(Function(r) all(r)))
        End Using
        Host.Document.Editor.SetImpliedSelection(ids.ToArray())
    End Sub

    Public Shared Function Palette() As Control
        Return Application.OpenForms.Cast(Of Form).SelectMany(Function(f) f.Controls.Cast(Of Control)).
            Last(Function(c) c.GetType().Name = "Container1_VelroRa")
    End Function

    Public Shared Sub Click(owner As Control, name As String)
        DirectCast(owner.Controls.Find(name, True).Single(), Button).PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
        File.Delete(Path)
    End Sub
End Class
