Option Strict Off
Option Explicit On

Public Class HauptfensterTests

    Public Sub New()
        Einrichten()
    End Sub

    <Fact>
    Public Sub Start_ohne_Freischaltungsdatei_fragt_nach_dem_Antrag_und_beendet()
        Dim Fsc As String = Pfad_PlanEx & "Plx261.fsc"
        File.Move(Fsc, Fsc & ".weg")
        Try
            Dim KzFehler As Boolean
            Antworten(Of Form37)("Abbrechen")
            P90_RegistryEintraege(KzFehler, Hauptform)
            Assert.True(KzFehler)
            Assert.Equal("A"c, CIDArt)
        Finally
            Ende()
            File.Move(Fsc & ".weg", Fsc)
        End Try
    End Sub

    <Fact>
    Public Sub Meldung_gibt_die_gewaehlte_Option_an_den_Aufrufer()
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "F"c
        Fehl_Code = "F-F08-P4001"
        Fehl_KzOpt1 = True : Fehl_TextOpt1 = "Ja"
        Fehl_KzOpt2 = True : Fehl_TextOpt2 = "Nein"
        Dim Codes = Antworten(Of Form28)("Nein")
        P99_FehlerBehandlung()
        Ende()
        Assert.Equal({"F-F08-P4001"}, Codes.ToArray())
        Assert.False(Fehl_RetOpt1)
        Assert.True(Fehl_RetOpt2)
    End Sub

End Class
