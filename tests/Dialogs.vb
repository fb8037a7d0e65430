Imports System.Reflection

''' <summary>
''' Answers the modal dialog that the next click opens: a timer, started before the click, waits
''' up to ten seconds for a form that was not open before and hands it to the answer.
''' </summary>
Public Module Dialogs

    Public Sub Answer(answerWith As Action(Of Form))
        Dim before = Application.OpenForms.Cast(Of Form).ToList()
        Dim timer As New Timer With {.Interval = 20}
        Dim ticks = 0
        AddHandler timer.Tick,
            Sub()
                ticks += 1
                Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso Not before.Contains(f))
                If dialog Is Nothing AndAlso ticks < 500 Then Return
                timer.Dispose()
                If dialog IsNot Nothing Then answerWith(dialog)
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Types the file name into a file dialog and accepts it.</summary>
    Public Function FileName(path As String) As Action(Of Form)
        Return Sub(dialog)
                   Controls(dialog).OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = path
                   Controls(dialog).OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
               End Sub
    End Function

    ''' <summary>Notes a message box's text in shown, then presses its button.</summary>
    Public Function Acknowledge(shown As List(Of String)) As Action(Of Form)
        Return Sub(box)
                   shown.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                   Controls(box).OfType(Of Button).First().PerformClick()
               End Sub
    End Function

    Private Function Controls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

End Module
