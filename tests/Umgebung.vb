Option Strict Off
Option Explicit On

''' <summary>
''' Sets up what the activated start of Form3_Main sets up (the tests begin behind the activation
''' check): tables, paths from the host's registry entries (P90), settings (P44), symbols (P01),
''' colours (P42), the catalogues of the host stand-in and the block parameters (P65).
''' Also answers the program's modal dialogs.
''' </summary>
Public Module Umgebung

    Private Bereit As Boolean
    Public Hauptform As Form3_Main

    Public Sub Einrichten()
        If Bereit Then Exit Sub
        Bereit = True
        Dim KzFehler As Boolean
        Dim Ordner As String = Application.StartupPath & "\"
        P00_TabellenDimensionieren()
        File.WriteAllText(Ordner & "Plx261.fsc", "TEST" & vbCrLf)
        Hauptform = New Form3_Main
        P90_RegistryEintraege(KzFehler, Hauptform)
        Assert.False(KzFehler)
        P44_ParameterLesen(KzFehler, Hauptform)
        P91_HandbuchReader(KzFehler, Hauptform)
        P01_Lesen_Symbole(Hauptform)
        P42_GrundfarbenEinstellen()
        P55_DienstPlanLoeschen(True)
        P41_BildschirmAufloesung()
        GleisStile = {"PlanEx Gleis"} : GleisStileId = {"0010"} : GleisStileAnz = 0
        Signale = Directory.GetFiles(Pfad_EEP & "Signale\Signale").Select(Function(d) Path.GetFileNameWithoutExtension(d)).OrderBy(Function(d) d).ToArray()
        SignaleAnz = CShort(Signale.Length - 1)
        SigName_E = SigNameV_E : SigName_A = SigNameV_A : SigName_KoE = SigNameV_KoE : SigName_KoA = SigNameV_KoA : SigName_Unsi = SigNameV_Unsi
        Sounds = Directory.GetFiles(Pfad_EEP & "Sounds\Kontakt").Select(Function(d) Path.GetFileName(d)).ToArray()
        SoundsAnz = CShort(Sounds.Length - 1)
        GlAnl_Winkel = Vor_Winkel : GlAnl_Abstand = Vor_Abstand : GlAnl_Radius = Vor_Radius
        P65_BlockParameterLesen(GlAnl_Winkel, GlAnl_Abstand, GlAnl_Radius, 1)
    End Sub

    ''' <summary>Answers each dialog of type T that opens with the button whose text starts
    ''' with Knopf, and records Fehl_Code at that moment. Ende stops it.</summary>
    Public Function Antworten(Of T As Form)(ByVal Knopf As String) As List(Of String)
        Dim Codes As New List(Of String)
        Ende()
        Uhr = New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If TypeOf f Is T AndAlso f.Visible Then
                                         For Each b As Button In Alle(Of Button)(f)
                                             If b.Visible AndAlso b.Text.StartsWith(Knopf) Then
                                                 Codes.Add(Fehl_Code)
                                                 b.PerformClick()
                                                 Exit Sub
                                             End If
                                         Next
                                     End If
                                 Next
                             End Sub
        Uhr.Start()
        Return Codes
    End Function

    Private Uhr As Timer

    Public Sub Ende()
        If Uhr IsNot Nothing Then Uhr.Stop() : Uhr.Dispose() : Uhr = Nothing
    End Sub

    Public Function Alle(Of T As Control)(ByVal c As Control) As List(Of T)
        Dim l As New List(Of T)
        For Each k As Control In c.Controls
            If TypeOf k Is T Then l.Add(CType(k, T))
            l.AddRange(Alle(Of T)(k))
        Next
        Return l
    End Function

End Module
