' Each button runs a named command in the active BricsCAD drawing. It first queues Escape
' keystrokes to clear any command already in progress, then queues the command name. Buttons one
' to four are made visible when the embedded web browser finishes loading a page. The click
' handlers share no state; each one looks up the active document fresh when it is clicked.
Imports Bricscad.Runtime
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports System
Imports System.Windows.Forms
Imports System.Security.Permissions
Imports System.Runtime.InteropServices


Public Class Container1_VelroRa

    <PermissionSetAttribute(SecurityAction.Demand, Name:="FullTrust"), ComVisibleAttribute(True)> _
    Private Sub Container1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        ' With no drawing open there is nothing to send the command to.
        If doc Is Nothing Then Exit Sub
        ' Chr(27) is Escape, and it is sent twice so that both a running command and any nested
        ' prompt are cancelled before the new command arrives. The True argument activates the
        ' document, and neither string is echoed on the command line.
        doc.SendStringToExecute(Chr(27) + Chr(27), True, False, False)
        ' The trailing space acts as Enter and submits the command name. Queued strings run in
        ' order once the drawing is idle.
        doc.SendStringToExecute("HTRS ", True, False, False)

    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' This runs after every completed page load, so the buttons are set visible each time;
        ' Button5 is not touched here.
        Button1.Visible = True
        Button2.Visible = True
        Button3.Visible = True
        Button4.Visible = True
    End Sub

    Private Sub SplitContainer1_Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Panel2.Paint

    End Sub

    ''' <summary>
    ''' Buttons two to five follow the same pattern as Button1 and differ only in the command name
    ''' sent.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute(Chr(27) + Chr(27), True, False, False)
        doc.SendStringToExecute("GK5 ", True, False, False)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute(Chr(27) + Chr(27), True, False, False)
        doc.SendStringToExecute("GK6 ", True, False, False)

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute(Chr(27) + Chr(27), True, False, False)
        doc.SendStringToExecute("WGS84 ", True, False, False)

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim doc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute(Chr(27) + Chr(27), True, False, False)
        doc.SendStringToExecute("T7D ", True, False, False)

    End Sub
End Class 'Container1_VelroRa 
