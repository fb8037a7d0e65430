Imports System.Globalization
Imports System.Runtime.ExceptionServices
Imports BricscadHost
Imports Teigha.DatabaseServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A drawing opened in the stand-in host, which loads the plug-in as BricsCAD does.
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

    ''' <summary>The model-space entities, in the order of the drawing file.</summary>
    Public Function Ids() As List(Of ObjectId)
        Using tr = Host.Document.Database.TransactionManager.StartTransaction()
            Return DrawingFile.ModelSpaceOf(Host.Document.Database, tr).ToList()
        End Using
    End Function

    Public Function Open(id As ObjectId) As DBObject
        Using tr = Host.Document.Database.TransactionManager.StartTransaction()
            Return tr.GetObject(id, OpenMode.ForRead)
        End Using
    End Function

    Public Sub [Select](ParamArray selected As ObjectId())
        Host.Document.Editor.SetImpliedSelection(selected)
    End Sub

    Public Shared Function Palette() As Control
        Return Application.OpenForms.Cast(Of Form).SelectMany(Function(f) f.Controls.Cast(Of Control)).
            Last(Function(c) TypeOf c Is VelroRa.Container1_VelroRa)
    End Function

    Public Shared Sub Click(owner As Control, name As String)
        DirectCast(owner.Controls.Find(name, True).Single(), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Presses the palette's T7D button and runs steps on the dialog that it opens; a failure in
    ''' the steps closes the dialog and fails the test.
    ''' </summary>
    Public Sub T7D(steps As Action(Of Form))
        Dim failure As Exception = Nothing
        Dim ran = False
        Answer(Sub(dialog)
                   ran = True
                   Try
                       Assert.IsType(Of VelroRa.frm_Ins_Pnt)(dialog)
                       steps(dialog)
                   Catch ex As Exception
                       failure = ex
                       dialog.Close()
                   End Try
               End Sub)
        Click(Palette(), "Button5")
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
        Assert.True(ran, "T7D opened no dialog")
    End Sub

    ''' <summary>Compares drawing-file lines, numbers to the millimetre.</summary>
    Public Shared Sub AssertLines(expected As IEnumerable(Of String), actual As IEnumerable(Of String))
        Assert.Equal(expected.Count(), actual.Count())
        For Each pair In expected.Zip(actual, Function(e, a) {e, a})
            Dim e = pair(0).Split(" "c), a = pair(1).Split(" "c)
            Assert.True(e.Length = a.Length, pair(1) & " is not " & pair(0))
            For i = 0 To e.Length - 1
                Dim x, y As Double
                If Double.TryParse(e(i), NumberStyles.Float, CultureInfo.InvariantCulture, x) AndAlso Double.TryParse(a(i), NumberStyles.Float, CultureInfo.InvariantCulture, y) Then
                    Assert.True(Math.Abs(x - y) < 0.001, pair(1) & " is not " & pair(0))
                Else
                    Assert.Equal(e(i), a(i))
                End If
            Next
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
        File.Delete(Path)
    End Sub
End Class
