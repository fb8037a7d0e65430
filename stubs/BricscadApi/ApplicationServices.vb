' Stand-in for BricsCAD's .NET API (Bricscad.ApplicationServices): the active document and the
' application's modal dialogs. The stand-in host sets the active document, its main window, and
' listens for the strings that a document is sent.
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

Namespace Bricscad.ApplicationServices

    Public NotInheritable Class Application
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection

        ''' <summary>The window that modal dialogs are shown over; set by the host.</summary>
        Public Shared Property MainWindow As IWin32Window

        Public Shared Function ShowModalDialog(form As Form) As DialogResult
            Return form.ShowDialog(MainWindow)
        End Function
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As New Editor

        ''' <summary>Raised with each string sent to the command line, for the host to run.</summary>
        Public Event StringSent(text As String)

        Public Sub New(database As Database)
            Me.Database = database
        End Sub

        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            RaiseEvent StringSent(command)
        End Sub
    End Class

End Namespace
