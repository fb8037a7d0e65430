Imports System.IO
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Teigha.Runtime

''' <summary>
''' BricsCAD calls Initialize when it loads the plug-in: the palette is shown in a palette set and
''' its browser loads the conversion page that lies beside VelroRa.dll.
''' </summary>
Public Class Start_VelroRa
    Implements IExtensionApplication

    Private Shared paleta As PaletteSet

    Public Sub Initialize() Implements IExtensionApplication.Initialize
        paleta = New PaletteSet("VelroRa")
        paleta.Add("VelroRa", myPalette)
        paleta.Visible = True
        myPalette.WebBrowser1.Navigate(Path.Combine(Path.GetDirectoryName(GetType(Start_VelroRa).Assembly.Location), "VelroRa.html"))
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    <CommandMethod("HTRS")>
    Public Sub HTRS()
        Prebaci_u_koordinatni_sustav("HTRS")
    End Sub

    <CommandMethod("GK5")>
    Public Sub GK5()
        Prebaci_u_koordinatni_sustav("GK5")
    End Sub

    <CommandMethod("GK6")>
    Public Sub GK6()
        Prebaci_u_koordinatni_sustav("GK6")
    End Sub

    <CommandMethod("WGS84")>
    Public Sub WGS84()
        Prebaci_u_koordinatni_sustav("WGS84")
    End Sub

    <CommandMethod("T7D")>
    Public Sub T7D()
        Application.ShowModalDialog(New frm_Ins_Pnt)
    End Sub
End Class
