''' <summary>
''' Checks that brisi_visak_razmaka shrinks each run of spaces to one.
''' </summary>
Public Class ListRules
    <Fact>
    Public Sub BlankRunsBecomeOneBlank()
        Dim form As New VelroRa.frm_Ins_Pnt()
        Assert.Equal("1 2.5 -3 0", form.brisi_visak_razmaka("1  2.5     -3" & New String(" "c, 8) & "0"))
    End Sub
End Class
