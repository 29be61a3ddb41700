''' <summary>
''' KillCALROZO wirkt nur unter Windows CE; auf jeder anderen Plattform kehrt es sofort zurück.
''' </summary>
Public Class KillCALROZOTests

    <Fact>
    Public Sub AusserhalbCE_EndetOhneAktion()
        Dim Ausgabe As String = Nothing
        Dim Code As Integer = Programm.Starten("KillCALROZO.exe", "", Ausgabe)

        Assert.Equal(0, Code)
        Assert.Equal("", Ausgabe)
    End Sub

End Class
