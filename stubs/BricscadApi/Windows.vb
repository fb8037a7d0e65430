' Stand-in for BricsCAD's .NET API (Bricscad.Windows): a palette set is a tool window of its own
' that holds the palettes added to it.
Imports System.Drawing

Namespace Bricscad.Windows

    Public Class PaletteSet
        Private ReadOnly window As New Form With {
            .FormBorderStyle = FormBorderStyle.SizableToolWindow,
            .ShowInTaskbar = False,
            .AutoSize = True,
            .AutoSizeMode = AutoSizeMode.GrowAndShrink}

        Public Sub New(name As String)
            window.Text = name
        End Sub

        Public Sub Add(name As String, control As Control)
            window.Controls.Add(control)
        End Sub

        Public Property Visible As Boolean
            Get
                Return window.Visible
            End Get
            Set(value As Boolean)
                If value Then window.Show(Bricscad.ApplicationServices.Application.MainWindow) Else window.Hide()
            End Set
        End Property
    End Class

End Namespace
