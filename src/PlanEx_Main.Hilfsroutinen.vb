Option Strict Off
Option Explicit On

Imports Microsoft.Win32

Partial Public Class PlanEx_Main

#Region "Public Declarations"


    'GleisBildStellwerk
    Public Shared GBS_Dimension As Short
    Public Shared sTest As Boolean


#End Region

#Region "Procedure Declarations"
    Public Shared Sub P90_RegistryEintraege(ByRef KzFehler As Boolean, ByRef MyForm As Form3_Main)

        '-----------------------------------------------------------------------------
        ' Prüft die korrekten Registry-Einträge durch lesen der Pfade EEP
        '  P32 Registry_Eintraege prüfen
        '---------------------------------------------------------------------------------
        Dim Anwendungs_Pfad As String
        Dim EEP_Version As Double
        Dim EEP_VERS As String
        Dim RegistryEintrag As RegistryKey
        Dim CIDInfo As String

        Anwendungs_Pfad = System.Windows.Forms.Application.StartupPath
        'Prüfung ob Testversion von Progrmmierer
        If Mid(Anwendungs_Pfad, 1, 16) = "C:\Dokumente und" Then
            sTest = True
            Pfad_PlanEx = "C:\Programme\PlanEx\"
        Else
            Pfad_PlanEx = Anwendungs_Pfad & "\"
        End If

        KzFehler = False

        ' Die Prüfung zu CIDP zu anderem Verfahren - 18.07.16
        If System.IO.File.Exists(Pfad_PlanEx & "Plx261.fsc") = True Then       ' Datei wird eingelesen
            Dim objReader As System.IO.StreamReader = System.IO.File.OpenText(Pfad_PlanEx & "Plx261.fsc")
            ' Only the first line is kept. An empty file leaves CIDInfo unset, so CIDP ends up
            ' Nothing.
            Do While objReader.Peek() > -1
                CIDInfo = objReader.ReadLine()
                Exit Do
            Loop
            objReader.Close()
            CIDP = CIDInfo                                                       ' dient auch zur Übersichtlichkeit der Daten
            CIDInfo = ""

        Else ' Datei Plx261.fsc fehlt - Setup-Daten einlesen
            Dim objReader3 As System.IO.StreamReader = System.IO.File.OpenText(Pfad_PlanEx & "FS_Setup_PLX261.txt")
            ' Reads to the end, so only the last line of the setup file is kept.
            Do While objReader3.Peek() > -1
                CIDInfo = objReader3.ReadLine()
            Loop
            CIDPgm = "226519"
            CIDTxt = Mid(CIDInfo, 1, Len(Trim(CIDInfo)))
            objReader3.Close()

            Dim MyCID226519 As Form37 = New Form37
            MyCID226519.ShowDialog()            ' Fremd-Programm - Fehler geht an Prog Steuerung

            ' Every path in this branch ends with KzFehler = True, so the registry and style-file
            ' steps never run on a start without Plx261.fsc.
            Select Case CIDArt
                Case "A"c
                    KzFehler = True
                    Exit Sub
                Case "M"c
                    Dim MyCIDM As Form38 = New Form38
                    MyCIDM.ShowDialog()

                Case "P"c
                    Dim MyCIDP As Form39 = New Form39
                    MyCIDP.ShowDialog()
            End Select
            KzFehler = True
            Exit Sub

        End If


        'Registry Einträge lesen und prüfen auf Aktualität
        RegistryEintrag = Registry.ClassesRoot.OpenSubKey("Software\Software Untergrund\EEXP", False)
        If RegistryEintrag IsNot Nothing Then
            ' The trailing backslash lets the style paths below be appended directly.
            Pfad_EEP = RegistryEintrag.GetValue("ResBase") & "\"
            EEP_Version = RegistryEintrag.GetValue("VERSION")
            RegistryEintrag.Close()
        End If
        ' Pads to six digits before the text comparison. Only the two listed values pass; any
        ' other version, and a missing key (version 0), shows A-C01-P9000 and sets KzFehler.
        EEP_VERS = EEP_Version.ToString("000000")

        Select Case EEP_VERS
            Case Is = "393216" 'EEP  16.1
            Case Is = "327680" 'EEP  15.1

            Case Else
                ' für die Zukunft
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "A"c
                Fehl_Code = "A-C01-P9000"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                KzFehler = True
                Exit Sub

        End Select
        ' sTest is set only for the start-up path tested above. In that case the simulator's style
        ' folders are left untouched.
        If sTest Then
        Else 'Diese Kopierteile bei Programmierung nicht erforderlich



            ' The third argument True overwrites any copy already in the simulator folder.
            If System.IO.File.Exists(Pfad_PlanEx & "Einstellungen\PlanEx_Gleis.def") Then
                My.Computer.FileSystem.CopyFile(Pfad_PlanEx & "Einstellungen\PlanEx_Gleis.def", Pfad_EEP & "Gleisstile\Gleise\PlanEx_Gleis.def", True)
            End If

            If System.IO.File.Exists(Pfad_PlanEx & "Einstellungen\Temp_PlanEx_WendeGleis.def") Then
                My.Computer.FileSystem.CopyFile(Pfad_PlanEx & "Einstellungen\Temp_PlanEx_WendeGleis.def", Pfad_EEP & "Gleisstile\Gleise\Temp_PlanEx_WendeGleis.def", True)
            End If

            If System.IO.File.Exists(Pfad_PlanEx & "Einstellungen\PlanEx_SteuerStrecke.def") Then
                My.Computer.FileSystem.CopyFile(Pfad_PlanEx & "Einstellungen\PlanEx_SteuerStrecke.def", Pfad_EEP & "Gleisstile\Sonstiges\PlanEx_SteuerStrecke.def", True)
            End If

            'Tiefere Ebene Strassen
            '********************
            If System.IO.File.Exists(Pfad_EEP & "Gleisstile\Strassen\PlanEx_Strasse.def") Then
                ' Removes this file from the simulator folder whenever it is present; nothing is
                ' copied in its place.
                My.Computer.FileSystem.DeleteFile(Pfad_EEP & "Gleisstile\Strassen\PlanEx_Strasse.def")
            End If

        End If
    End Sub
    Public Shared Sub P91_HandbuchReader(ByRef KzFehler As Boolean, ByRef MyForm As Form3_Main)

        '---------------------------------------------------------------------------------
        ' Prüft die PDF-Handbuch - Reader - Verknüüpfung
        '
        '  P10 HandbuchReader prüfen *.pdf
        '---------------------------------------------------------------------------------
        Dim PDFPfad As String
        Dim RegistryEintragPDF As RegistryKey
        Dim x As Short

        ' A non-blank path other than "PathReader" counts as already found, so the registry is not
        ' read again.
        If Len(RTrim(Pfad_PDF)) <> 0 And Pfad_PDF <> "PathReader" Then GoTo Handbuch_Verknuepfung

        Try

            'Pfad holen, kann bei Usern fehlen ---> via try darf nur abgefragt werden
            RegistryEintragPDF = Registry.ClassesRoot.OpenSubKey("Software\Adobe\Acrobat\Exe", False)

            If Pfad_PDF = Nothing Or Pfad_PDF = "" Or Pfad_PDF = "PathReader" Then
                Pfad_PDF = ""

                PDFPfad = RegistryEintragPDF.GetValue("")         ' Mit Anf- u. Endzeichen


                ' Drops every double quote (Asc 34), so "C:\Reader\r.exe" in quotes becomes
                ' C:\Reader\r.exe.
                For x = 1 To Len(RTrim(PDFPfad))
                    If Asc(Mid(PDFPfad, x, 1)) <> 34 Then Pfad_PDF = Pfad_PDF & Mid(PDFPfad, x, 1)
                Next
            End If
            RegistryEintragPDF.Close()

        Catch

            Pfad_PDF = ""
            P92_TextHandbuchReaderFehlt()

        End Try


Handbuch_Verknuepfung:

   End Sub
    Public Shared Sub P92_TextHandbuchReaderFehlt()

        ' Must come first, because it resets Fehl_Detail to False.
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "E"c
        Fehl_Code = "E-C01-P9200"
        Fehl_Detail = True
        P99_FehlerBehandlung()
 
   End Sub
    Public Shared Sub P93_GrenzwertPruefung(ByRef f As String, ByRef GLow As Single, ByRef GHigh As Single, ByRef KzFehl As Boolean)

        '-----------------------------------------------------------------------------
        ' Prüft die eingegebenen Werte und setzt (setting) die flags
        '---------------------------------------------------------------------------------
        Dim AW As Single
        Dim x As Byte

        ' A flag that is already set is returned unchanged, so several checks can be chained and
        ' the first failure is kept.
        If KzFehl Then GoTo P93Ende
        KzFehl = False

        For x = 1 To Len(RTrim(f))

            'Prüfen ob die Werte den Vorgaben entsprechen
            If Mid(f, x, 1) = "." Or Mid(f, x, 1) = "," Then
                ' This rewrites the caller's string, because f is ByRef: "2.5" comes back as
                ' "2,5".
                Mid(f, x, 1) = ","
            ElseIf (Mid(f, x, 1) < "0" Or Mid(f, x, 1) > "9") And Mid(f, x, 1) <> "-" And Mid(f, x, 1) <> "." Then
                KzFehl = True
                GoTo P93Ende
            End If
        Next x

        ' Convert.ToSingle uses the current culture, so the comma is read as a decimal separator
        ' only under a culture that uses it.
        If Not Single.TryParse(f, AW) Then
            KzFehl = True
            GoTo P93Ende
        End If

        'Prüfen ob die Werte in den zugesicherten Wertegrenzen liegen
        If (AW < GLow) Or (AW > GHigh) Then
            KzFehl = True
        Else
        End If

P93Ende:
   End Sub
    Public Shared Sub P94_BuchstabenKennungErmitteln(ByRef s As Byte, ByRef b As Char)

        '-----------------------------------------------------------------------------
        ' Hilfs-Programm zum Ermitteln der Buchstaben-Codes
        ' Wert 0 bis 25 ergibt A bis Z
        ' Wert 26 bis 51 ergibt a bis z
        '---------------------------------------------------------------------------------
        Dim c As Byte

        ' 65 is 'A'; adding 71 maps 26 to 97, 'a'. For example, s = 27 gives 'b'. Values above 51
        ' give characters past 'z'.
        If s < 26 Then
            c = s + 65
        Else
            c = s + 71
        End If
        b = Chr(c)
    End Sub
    Public Shared Sub P95_GleisParameterBerechnen(ByRef Para_Winkel As Single, ByRef Para_Abstand As Single, ByRef Para_Radius As Single, ByRef KzMeldung As Byte, ByRef FehlerGrund As Byte, ByRef FehlerWert As Single)

        '----------------------------------------------------------------------------------------------
        ' Diese Prozedur berechnet die Gleislängen anhand der Angaben Winkel, Abstand und Radius
        '
        ' Hierin bedeuten:  GGG = Gesamt_Gerad_Gleis - Bereich der geraden Gleisfläche
        '                   GGD = Gesamt_Diagonal_Gleis - Bereich der diagonalen Gleisfläche
        '                   WGK = Weiche_Gerades_Gleis_kurz
        '                   WGL = Weiche_Gerades_Gleis_Lang
        '                   WD  = Weiche_Diagonal
        '                   MD  = Mittel_Diagonal_Gleis
        '                   B   = Bogen_Gleis
        '                   KzSymbolFehler - Flag wird dann gesetzt, wenn ein sinnvolles Gleissymbol nicht zu erstellen ist.
        '----------------------------------------------------------------------------------------------
        Dim Abstand_c As Double
        Dim WinkelArc_Alpha As Double
        Dim WinkelArc_Beta As Double
        Dim WinkelArc_Gamma As Double
        Dim WinkelArc_DelAlpha As Double
        Dim WinkelArc_Sehne As Double
        Dim WinkelArc_Basis As Double
        Dim Radius_r As Double
        Dim Winkel_G As Double
        Dim Alpha As Double
        Dim Winkel_Sehne As Double
        Dim Winkel_Basis As Double
        Dim Winkel_Basis_Kopie As Double

        Dim Bspl_Winkel As Byte = 0
        Dim KzGgd As Byte = 0
        Dim Ov1_GrundForm(7, 3) As String

        KzSymbolFehler = False
        FehlerGrund = 0                               'Fehler-Code löschen

        'Ist ein Ausgangsparameter kleiner als 1?
        '---------------------------------------------------------
        If Para_Winkel < 1 Or Para_Abstand < 1 Or Para_Radius < 1 Then
            KzSymbolFehler = True
            GoTo Symbol_Fehler                    'Parameter mit Null-Einträgen erzeugen keine Werte
        End If


        '   Berechnung der bekannten Dreiecksgrößen
        '-------------------------------------------------------------------
        Winkel_G = Para_Winkel                     ' Winkel
        Abstand_c = Para_Abstand                   ' Strecke c
        Radius_r = Para_Radius                     ' Radius uebernehmen

        Alpha = 90 - Winkel_G
        WinkelArc_Alpha = Winkel_G * Math.PI / 180         ' Umrechnung ARC-Winkel Alpha
        WinkelArc_Beta = Alpha * Math.PI / 180             ' Umrechnung ARC-Winkel Beta
        WinkelArc_Gamma = Winkel_G / 2 * Math.PI / 180      ' Umrechnung ARC-Winkel Gamma (Halber Winkel G)

        WinkelArc_DelAlpha = (90 - Winkel_G / 2) * Math.PI / 180

        ' Berechnung der Gesamtlängen
        '-------------------------------------------------------------------
        Ges_Laenge_Diagol = Abstand_c / Math.Sin(WinkelArc_Alpha)
        Ges_Laenge_Gerade = (Abstand_c / Math.Sin(WinkelArc_Alpha) * Math.Sin(WinkelArc_Beta))
        ' Arc length r * PI * G / 180; with r = 20 and G = 45 this is 15.708.
        Bogen_Laenge = Radius_r * 2 * Math.PI / 360 * Winkel_G

        ' Sehnenlänge aus dem gleichschenkligen Dreieck
        Winkel_Sehne = Winkel_G
        Winkel_Basis = (180 - Winkel_Sehne) / 2
        Winkel_Basis_Kopie = Winkel_Basis
        WinkelArc_Sehne = Winkel_Sehne * Math.PI / 180
        WinkelArc_Basis = Winkel_Basis * Math.PI / 180
        ' Law of sines in the isosceles triangle with two sides equal to the radius; this equals 2
        ' * r * sin(G/2). With r = 20 and G = 45 the chord is about 15.307.
        Sehnen_Laenge = Radius_r / Math.Sin(WinkelArc_Basis) * Math.Sin(WinkelArc_Sehne)

        Hoehe_Diff = Sehnen_Laenge * Math.Sin(WinkelArc_Gamma)
        Mittel_Laenge_Gerade = Sehnen_Laenge * Math.Sin(WinkelArc_DelAlpha)

        ' Berechnung der Weichenstückgrößen
        ' ---------------------------------
        Weichen_Laenge_Diag = ((Abstand_c / 2) - Hoehe_Diff) / Math.Sin(WinkelArc_Alpha)
        Weichen_Lng_Gerade_Lang = ((Abstand_c / 2) - Hoehe_Diff) / Math.Sin(WinkelArc_Alpha) * Math.Sin(WinkelArc_Beta)
        Weichen_Lng_Gerade_Kurz = Ges_Laenge_Gerade - Weichen_Lng_Gerade_Lang - Mittel_Laenge_Gerade
        Mittel_Laenge_Diagol = Ges_Laenge_Diagol - (Weichen_Laenge_Diag * 2)

        ' Fehlerprüfung auf zu kurze Weichenstücke (kleiner 3)
        '##############################################################################################
        If Weichen_Laenge_Diag < 3 Or Weichen_Lng_Gerade_Lang < 3 Or Weichen_Lng_Gerade_Kurz < 3 Then
            KzSymbolFehler = True
            FehlerGrund = 1
            ' When several switch pieces are below 3, FehlerWert keeps the last one tested, with
            ' WGK taking precedence.
            If Weichen_Laenge_Diag < 3 Then FehlerWert = Weichen_Laenge_Diag
            If Weichen_Lng_Gerade_Lang < 3 Then FehlerWert = Weichen_Lng_Gerade_Lang
            If Weichen_Lng_Gerade_Kurz < 3 Then FehlerWert = Weichen_Lng_Gerade_Kurz
        End If

        'Die diagonale Gesamtlänge darf 100 nicht überschreiten
        '##############################################################################################
        If Ges_Laenge_Diagol > 100 Then
            KzSymbolFehler = True
            FehlerGrund = 2
            FehlerWert = Ges_Laenge_Diagol
        End If

        'Die gerade Gesamtlänge darf 100 nicht überschreiten
        '##############################################################################################
        If Ges_Laenge_Gerade > 100 Then
            KzSymbolFehler = True
            FehlerGrund = 3
            FehlerWert = Ges_Laenge_Gerade
        End If

        ' Bogen_Laenge < G/10 reduces to r < 18/PI, so this fails exactly when the radius is below
        ' about 5.73, whatever the angle.
        If Bogen_Laenge < Winkel_G / 10 Then
            KzSymbolFehler = True
            FehlerGrund = 4
            FehlerWert = Bogen_Laenge
        End If


        If KzSymbolFehler Then

            ' Only KzMeldung = 1 shows the dialog; any other value fails silently and the caller
            ' must test KzSymbolFehler.
            If KzMeldung = 1 Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"c
                Fehl_Code = "E-C01-P9500"
                Fehl_Detail = True
                P99_FehlerBehandlung()
            End If

        Else

            ' Updated only on success, so a failed call leaves the previous value in place.
            GlAnl_LaengeObj = Ges_Laenge_Gerade * 100

        End If

Symbol_Fehler:
    End Sub
    Public Shared Sub P96_ParamterVariablenEinsetzen(ByRef Parm As String, ByRef Wert As Single)

        '------------------------------------------------------------------------------
        ' Paramter-Variablen einsetzen
        ' Die Parameter werden ermittelt und in Gleisstruktur eingetragen
        '-------------------------------------------------------------------------------
        Dim Txt As String


        ' The code is matched after trailing blanks are trimmed. All values come from the last P95
        ' call and are narrowed to Single; an unknown code yields 0.
        Txt = RTrim(Parm)

        Select Case Txt
            Case Is = "GGG"              ' Gerades-Gleis - GesamtLaenge
                Wert = Ges_Laenge_Gerade

            Case Is = "GGD"                       ' Gerades-Gleis diagonal - GesamtLaenge
                Wert = Ges_Laenge_Diagol

            Case Is = "WGK"                           ' Weiche - Gerade kurz - Laenge
                Wert = Weichen_Lng_Gerade_Kurz

            Case Is = "WGL"                ' Weiche - Gerade lang  - Laenge
                Wert = Weichen_Lng_Gerade_Lang

            Case Is = "WD"                          ' Weiche - Diagonale - Laenge
                Wert = Weichen_Laenge_Diag

            Case Is = "MD"                          ' Mittig Diagonale - Laenge
                Wert = Mittel_Laenge_Diagol

            Case Is = "B"                        ' Bogen - Länge
                Wert = Bogen_Laenge

            Case Is = "GGG-WGL"                ' Gerade oberer Schenkel
                Wert = Ges_Laenge_Gerade - Weichen_Lng_Gerade_Lang

            Case Is = "GGG-WGK"                ' Gerade unterer Schenkel kurz
                Wert = Ges_Laenge_Gerade - Weichen_Lng_Gerade_Kurz
            Case Is = "GGD-WD"                ' Diagonale Strecke ohne Weiche
                Wert = Ges_Laenge_Diagol - Weichen_Laenge_Diag

            Case Is = "GGG-WKZ"                ' Gerade ohne beide kurzen Weichenstücke
                ' Subtracts the short switch piece once for each end.
                Wert = Ges_Laenge_Gerade - (Weichen_Lng_Gerade_Kurz * 2)

            Case Else                               ' Ungültige Parameter
                Wert = 0
        End Select

    End Sub
    Public Shared Sub P97_Naechster_GBS_Index()

        '-----------------------------------------------------------------------------
        'P04 Nächster GBS_Index
        '-------------------------------------------------------------------------------
        GBS_Index = GBS_Index + 1

        'Prüfen ob Feld groesser - dann
        If GBS_Index < GBS_Dimension Then

        Else

            GBS_Dimension = GBS_Dimension + 10

        End If

        'Neue Feldgröße festlegen
        ReDim Preserve GBS_GleisNr(GBS_Dimension)                                     'Nr der Gleisanlage
        ReDim Preserve GBS_PosInGleis(GBS_Dimension)                              'Relative Position der Gleisanlage im Gleis

        ReDim Preserve GBS_Name(GBS_Dimension)                                      'GBS Name der Gleisanlage
        ReDim Preserve GBS_Typ(GBS_Dimension)                                          'Typ der Gleisanlage
        ReDim Preserve GBS_SigNr(GBS_Dimension)                                        'Signal-Nr für Ausfahrt
        ReDim Preserve GBS_KoZiNr(GBS_Dimension)                                        'Kontrolliziel-Nr

        ReDim Preserve GBS_KeyIdNr(GBS_Dimension)                                       'KeyId-Nr - reserviert

    End Sub
    Public Shared Sub P98_FehlerBehandlungGrundstellen()

        '--------------------------------------------------------------------------------------
        ' ERR60    Prozedur zu Grundstellungen für alle Fehlerformen
        ' Grundstellungen
        '--------------------------------------------------------------------------------------

        Fehl_Detail = False            ' Standardwert Detaildarstellung

        ' Fehl_Inserts must already hold at least one element before the first call.
        Fehl_Inserts(0) = Nothing
        Fehl_KzOpt1 = False : Fehl_TextOpt1 = Nothing
        Fehl_KzOpt2 = False : Fehl_TextOpt2 = Nothing
        Fehl_KzOpt3 = False : Fehl_TextOpt3 = Nothing

    End Sub
    Public Shared Sub P99_FehlerBehandlung()

        Dim MyFormERR As Form28 = New Form28

        '-------------------------------------------------------------------------
        ' ERRA  Standard-Fehler: Darstellung
        '------------------------------------------------------------------------------------
        MyFormERR.ShowDialog()
        MyFormERR.Dispose()

    End Sub
#End Region

End Class
