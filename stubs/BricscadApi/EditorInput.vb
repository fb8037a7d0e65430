' Stand-in for BricsCAD's .NET API (Bricscad.EditorInput): selection by pick-first set only, and
' messages that the host shows.
Imports Teigha.DatabaseServices

Namespace Bricscad.EditorInput

    Public Enum PromptStatus
        OK
        Cancel
    End Enum

    Public Class SelectionSet
        Private ReadOnly ids As ObjectId()

        Friend Sub New(ids As ObjectId())
            Me.ids = ids
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return ids.Length
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return CType(ids.Clone(), ObjectId())
        End Function
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet

        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
    End Class

    Public Class Editor
        Private implied As ObjectId() = {}

        ''' <summary>Raised with each message written to the command line, for the host to show.</summary>
        Public Event MessageWritten(text As String)

        Public Sub WriteMessage(message As String)
            RaiseEvent MessageWritten(message)
        End Sub

        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            implied = If(selectedObjects, New ObjectId() {})
        End Sub

        ''' <summary>
        ''' Answers the pick-first selection; with none, the prompt counts as cancelled, since the
        ''' stand-in cannot pick objects on screen.
        ''' </summary>
        Public Function GetSelection() As PromptSelectionResult
            If implied.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(implied))
        End Function
    End Class

End Namespace
