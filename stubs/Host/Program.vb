' Stand-in for BricsCAD itself: `BricscadHost.exe DRAWING` opens the drawing and loads the plug-in.
Public Module Program

    <STAThread>
    Public Sub Main(args As String())
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: BricscadHost.exe DRAWING")
            Environment.Exit(2)
        End If
        Application.Run(New MainWindow(args(0)))
    End Sub

End Module
