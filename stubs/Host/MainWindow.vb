' Stand-in for BricsCAD itself: the main window lists the drawing's model-space entities (the
' rows selected there are the pick-first selection), takes commands on its command line and shows
' the messages written to it. Plug-ins are loaded as NETLOAD does.
Imports System.IO
Imports System.Reflection
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Public Class MainWindow
    Inherits Form

    Public ReadOnly Property Document As Document
    Public ReadOnly Property Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly drawingPath As String
    Private ReadOnly entities As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = SelectionMode.MultiExtended, .IntegralHeight = False}
    Private ReadOnly rowIds As New List(Of ObjectId)
    Private ReadOnly commandLine As New TextBox With {.Dock = DockStyle.Bottom}
    Private ReadOnly messages As New TextBox With {.Dock = DockStyle.Bottom, .Multiline = True, .ReadOnly = True, .Height = 90, .ScrollBars = ScrollBars.Vertical}
    Private pending As String = ""

    Public Sub New(drawing As String)
        drawingPath = drawing
        Text = "BricscadHost - " & Path.GetFileName(drawing)
        Width = 700
        Height = 500
        Controls.Add(entities)
        Controls.Add(messages)
        Controls.Add(commandLine)
        Dim db As New Database()
        DrawingFile.Load(drawing, db)
        Document = New Document(db)
        Application.DocumentManager.MdiActiveDocument = Document
        Application.MainWindow = Me
        AddHandler Document.StringSent, AddressOf Execute
        AddHandler Document.Editor.MessageWritten, AddressOf ShowMessage
        AddHandler entities.SelectedIndexChanged, Sub() Document.Editor.SetImpliedSelection(SelectedIds().ToArray())
        AddHandler commandLine.KeyDown, AddressOf CommandLine_KeyDown
        RefreshList()
        Netload(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VelroRa.dll"))
    End Sub

    ''' <summary>
    ''' Loads a plug-in: registers each CommandMethod by its name and calls Initialize of each
    ''' IExtensionApplication. Mono's WebBrowser takes its engine from MONO_BROWSER_ENGINE.
    ''' </summary>
    Public Sub Netload(assemblyPath As String)
        Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", "webkit")
        Dim plugin = Assembly.LoadFrom(assemblyPath)
        For Each type In plugin.GetTypes()
            For Each method In type.GetMethods()
                Dim command = method.GetCustomAttribute(Of CommandMethodAttribute)()
                If command IsNot Nothing Then Commands(command.GlobalName) = method
            Next
        Next
        For Each type In plugin.GetTypes().Where(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
            DirectCast(Activator.CreateInstance(type), IExtensionApplication).Initialize()
        Next
    End Sub

    ''' <summary>
    ''' Takes input as the command line does: Escape cancels what is typed so far, and a blank or a
    ''' line end runs the command named before it.
    ''' </summary>
    Public Sub Execute(input As String)
        For Each ch In input
            If ch = ChrW(27) Then
                pending = ""
            ElseIf ch = " "c OrElse ch = vbCr OrElse ch = vbLf Then
                Dim name = pending
                pending = ""
                If name <> "" Then RunCommand(name)
            Else
                pending &= ch
            End If
        Next
    End Sub

    Private Sub RunCommand(name As String)
        Dim method As MethodInfo = Nothing
        If Not Commands.TryGetValue(name, method) Then
            ShowMessage("Unknown command: " & name & vbCrLf)
            Return
        End If
        Try
            method.Invoke(If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType)), Nothing)
        Catch ex As TargetInvocationException
            ShowMessage(name & ": " & ex.InnerException.Message & vbCrLf)
        End Try
        RefreshList()
        DrawingFile.Save(drawingPath, Document.Database)
    End Sub

    ''' <summary>Lists model space again, keeping the rows selected whose entities remain.</summary>
    Private Sub RefreshList()
        Dim selected = SelectedIds().ToList()
        entities.BeginUpdate()
        entities.Items.Clear()
        rowIds.Clear()
        Using tr = Document.Database.TransactionManager.StartTransaction()
            For Each id In DrawingFile.ModelSpaceOf(Document.Database, tr)
                rowIds.Add(id)
                entities.Items.Add(id.ToString() & " " & DrawingFile.Describe(tr.GetObject(id, OpenMode.ForRead), tr))
            Next
            tr.Commit()
        End Using
        For i = 0 To rowIds.Count - 1
            If selected.Contains(rowIds(i)) Then entities.SetSelected(i, True)
        Next
        entities.EndUpdate()
    End Sub

    Private Function SelectedIds() As IEnumerable(Of ObjectId)
        Return entities.SelectedIndices.Cast(Of Integer).Select(Function(i) rowIds(i))
    End Function

    Private Sub ShowMessage(text As String)
        messages.AppendText(text)
    End Sub

    Private Sub CommandLine_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Dim typed = commandLine.Text
            commandLine.Clear()
            Execute(typed & vbCr)
        End If
    End Sub

End Class
