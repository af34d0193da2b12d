' Confirms a settings dialog. Each numeric text box is validated, first for format and then for
' range. A trial track calculation checks that the angle, spacing and radius describe a computable
' geometry. The accepted values are then copied into shared program fields and PlanEx_Main, and
' the settings file is rewritten as one "Key=Value" line per setting. Each rejection sets the
' Fehl_* fields, calls P99_FehlerBehandlung and leaves the sub before any field is assigned or the
' file is opened. Validation must come first, because the later CShort and Convert calls would
' throw on non-numeric text.
Imports System.IO

Partial Public Class Form5
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Übernahme der Parameter
        Dim Hilf As Single
        Dim Kennung As Byte
        Dim HilfWinkel As Single, HilfAbstand As Single, HilfRadius As Single
        Dim KZSymboleAufg As Char
        Dim DateiParameter As FileStream
        ' Declared as Object, so every WriteLine and Close call on it is resolved at run time.
        Dim SWParameter As Object
        Dim DatenZeile As String
        Dim FehlerInEingabe As Boolean = False
        Dim BauLaenge As Decimal
        Dim Hilf1 As Single
        Dim Hilf2 As Single, HilfStrLaenge1 As Decimal
        Dim OberLeitg As Char
        'Validierung der Eingabewerte
        'Nachkommastellen  belassen, Zahlen zulässig
        P02_Validierung(TextBox3.Text, 3, FehlerInEingabe)
        ' FehlerInEingabe is only inspected after the whole batch, so a single bad box fails all
        ' of them. TextBox1, 2, 7 and 8 get no format check here and are covered only by the range
        ' pass below.
        P02_Validierung(TextBox4.Text, 3, FehlerInEingabe)
        P02_Validierung(TextBox5.Text, 3, FehlerInEingabe)
        P02_Validierung(TextBox6.Text, 3, FehlerInEingabe)
        P02_Validierung(TextBox9.Text, 3, FehlerInEingabe)
        P02_Validierung(TextBox10.Text, 4, FehlerInEingabe)
        P02_Validierung(TextBox11.Text, 3, FehlerInEingabe)
        P02_Validierung(TextBox12.Text, 3, FehlerInEingabe)
        P02_Validierung(TextBox13.Text, 3, FehlerInEingabe)
        P02_Validierung(TextBox14.Text, 4, FehlerInEingabe)
        P02_Validierung(TextBox15.Text, 3, FehlerInEingabe)
        P02_Validierung(TextBox16.Text, 2, FehlerInEingabe)
        P02_Validierung(TextBox17.Text, 6, FehlerInEingabe)
        P02_Validierung(TextBox18.Text, 3, FehlerInEingabe)
        ' Format errors report E-F05-BT100 with detail output; range errors report BT101 and
        ' failed geometry BT102.
        If FehlerInEingabe = True Then
            Call P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F05-BT100"
            Fehl_Detail = True
            Call P99_FehlerBehandlung()
            Exit Sub
        End If
        ' TextBox13 and TextBox15 get no range check because they are copied as text, not
        ' converted.
        Call P93_GrenzwertPruefung(TextBox7.Text, -100.0, +100.0, FehlerInEingabe)
        Call P93_GrenzwertPruefung(TextBox8.Text, 3.0, 15.0, FehlerInEingabe)
        Call P93_GrenzwertPruefung(TextBox1.Text, 3.0, 19.201, FehlerInEingabe)
        Call P93_GrenzwertPruefung(TextBox2.Text, 50.0, 1000, FehlerInEingabe)
        'BhfBau
        Call P93_GrenzwertPruefung(TextBox9.Text, 100.0, 1000, FehlerInEingabe)    'Bahnsteiglänge
        Call P93_GrenzwertPruefung(TextBox10.Text, 0.0, 3600, FehlerInEingabe)      'anmeldeverzug
        Call P93_GrenzwertPruefung(TextBox11.Text, 1, 101, FehlerInEingabe)         'Max Länge
        Call P93_GrenzwertPruefung(TextBox12.Text, 1, 101, FehlerInEingabe)         'max Breite
        Call P93_GrenzwertPruefung(TextBox14.Text, 0.0, 10, FehlerInEingabe)        'Wendeverzug
        Call P93_GrenzwertPruefung(TextBox16.Text, 0, 60, FehlerInEingabe)          'Signale 
        Call P93_GrenzwertPruefung(TextBox17.Text, -25, 100, FehlerInEingabe)       'Max Höhe
        'Nur Testbetrieb
        Call P93_GrenzwertPruefung(TextBox18.Text, 0.0, 240, FehlerInEingabe)     'Syncronisar s
        If FehlerInEingabe = True Then
            Call P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F05-BT101"
            Fehl_Detail = True
            Call P99_FehlerBehandlung()
            Exit Sub
        End If
        'Abstand des Gleisstücks berechnen
        HilfAbstand = Convert.ToSingle(TextBox8.Text)
        HilfWinkel = Convert.ToSingle(TextBox1.Text)
        HilfRadius = Convert.ToSingle(TextBox2.Text)
        'Check, ob die eigegebenen Parameter eine errechenbare Fläche beschreiben
        BauLaenge = GlAnl_LaengeObj
        Call P95_GleisParameterBerechnen(HilfWinkel, HilfAbstand, HilfRadius, 0, Kennung, Hilf)
        GlAnl_LaengeObj = BauLaenge
        'Überprüfen, ob Errechnung geklappt hat
        If KzSymbolFehler = True Then
            Call P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F05-BT102"
            Fehl_Detail = False
            Call P99_FehlerBehandlung()
            Exit Sub
        End If
        '
        'Farbgebung und Konstante Rasterung einstellen
        PlanEx_Main.GrundFarbeNr = GrundFarbeNr
        PlanEx_Main.EigColor = EigColor
        Call P42_GrundfarbenEinstellen()
        PlanEx_Main.KonstRaster = KonstRaster
        PlanEx_Main.ZoomStufeNeu = ZoomStufeNeu
        PlanEx_Main.GrundFarbeNr = GrundFarbeNr
        'BS-Auflösung einstellen
        PlanEx_Main.BSAufl = BSAufl
        ' BSAufl is compared as text. "0" keeps the form's own BildBreite and BildHöhe. Any value
        ' other than "0", "1" or "2" falls through to 1280 x 996.
        Select Case (BSAufl)
            Case "0"
                PlanEx_Main.BildBreite = BildBreite
                PlanEx_Main.BildHöhe = BildHöhe
            Case "1"
                PlanEx_Main.BildBreite = 1024
                PlanEx_Main.BildHöhe = 740
            Case "2"
                PlanEx_Main.BildBreite = 1152
                PlanEx_Main.BildHöhe = 836
            Case Else
                PlanEx_Main.BildBreite = 1280
                PlanEx_Main.BildHöhe = 996
        End Select

        'Pfade, daten ins Hauptprogramm übertragen
        Pfad_PlanEx = TextBox21.Text
        Pfad_EEP = TextBox22.Text
        Pfad_PDF = TextBox23.Text
        'Daten an Hauptprogramm übergeben
        TempGleisId = TextBox3.Text
        TempStrGlId = TextBox5.Text
        SteuStrId = TextBox4.Text
        Vor_GleisId = CShort(TextBox6.Text)
        HilfStrLaenge1 = Convert.ToDecimal(TextBox7.Text)
        ' Keeps two decimals as a whole number, e.g. 12.34 gives 1234. The ±100 limit keeps the
        ' result at most 10000, within Int16.
        Vor_GlHoehe = Convert.ToInt16(HilfStrLaenge1 * 100)               'Gleishöhe, kopiert als *100
        Vor_Winkel = Convert.ToSingle(TextBox1.Text)
        Vor_Abstand = Convert.ToSingle(TextBox8.Text)
        Vor_Radius = Convert.ToSingle(TextBox2.Text)
        Vor_LgBahnst = CShort(TextBox9.Text)
        Vor_AnmeldeVerz = CShort(TextBox10.Text)
        Vor_MaxLaenge = CShort(TextBox11.Text)
        Vor_MaxBreite = CShort(TextBox12.Text)
        WendeStrId = TextBox13.Text
        Vor_WendeVerz = CShort(TextBox14.Text)
        Vor_SignalFreigVerz = CShort(TextBox16.Text)
        TempWendeStrId = TextBox15.Text
        'Bauausprägung
        If RadioButton17.Checked = True Then
            Vor_Bauausprae = 0
        End If
        If RadioButton18.Checked = True Then
            Vor_Bauausprae = 1
        End If
        If RadioButton19.Checked = True Then
            Vor_Bauausprae = 2
        End If

        If RadioButton20.Checked Then   'GBS_GleisID
            ' The five buttons map in order to indexes 0 to 4 of GBS_GleisID_Ausw.
            GBS_GleisID = GBS_GleisID_Ausw(0)
        End If
        If RadioButton21.Checked Then   'GBS_GleisID
            GBS_GleisID = GBS_GleisID_Ausw(1)
        End If
        If RadioButton22.Checked Then   'GBS_GleisID
            GBS_GleisID = GBS_GleisID_Ausw(2)
        End If
        If RadioButton23.Checked Then   'GBS_GleisID
            GBS_GleisID = GBS_GleisID_Ausw(3)
        End If
        If RadioButton24.Checked Then   'GBS_GleisID
            GBS_GleisID = GBS_GleisID_Ausw(4)
        End If
        GBS_Hoehe = CShort(TextBox17.Text) * 100   'GBSHöhe
        GBS_SynchronZeit = CByte(TextBox18.Text)   'GBS Syncronisation
        ' These two calls run after the assignments and before writing, so the file records
        ' whatever they set, including the SigNameV_* values written below.
        Call P43_GrundfarbenUebernehmen()
        Call P04_SignaleUebernehmen()   'Mögliche Signale aus den Symboleinstellungen übernehmen
        'Parameter in Datei schreiben
        DateiParameter = New FileStream(Pfad_PlanEx & "Einstellungen\Parameter_20.txt", FileMode.Create)
        SWParameter = New StreamWriter(DateiParameter)
        ' The KonstRaster flag is written as J or N under the key KonstRast.
        If PlanEx_Main.KonstRaster = True Then
            KZSymboleAufg = "J"
        Else
            KZSymboleAufg = "N"
        End If
        ' Vor_Oberleitg is not set on this form; its current value is written as it stands.
        If Vor_Oberleitg Then
            OberLeitg = "J"
        Else
            OberLeitg = "N"
        End If

        'Daten in die Datei schreiben, Zeilenweise TextDatei
        DatenZeile = "PathPlanEx=" & Pfad_PlanEx
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "PathEEP   =" & Pfad_EEP
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "PathReader=" & Pfad_PDF
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "PathDarkTr=" & Pfad_DarkTr
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "PathShop  =" & Pfad_Shop
        SWParameter.WriteLine(DatenZeile)
        ' The five GBS lines appear only when GBS_Verfuegbar is set, so a reader of this file must
        ' accept their absence.
        If GBS_Verfuegbar Then
            DatenZeile = "GBS       =J"
            SWParameter.WriteLine(DatenZeile)
            ' Zero-padded fixed width, e.g. ID 7 is written as "007".
            DatenZeile = "GBSIdNr   =" & GBS_GleisID.ToString("000")
            SWParameter.WriteLine(DatenZeile)
            ' A negative height keeps its sign in front of the padding, e.g. -2500 is written as
            ' "-02500".
            DatenZeile = "GBSHoehe  =" & GBS_Hoehe.ToString("00000")
            SWParameter.WriteLine(DatenZeile)
            DatenZeile = "GBSSynch  =" & GBS_SynchronZeit.ToString("000")
            SWParameter.WriteLine(DatenZeile)
            DatenZeile = "GBSDiPlaAn=" & CStr(GBS_DiePlaAnalogie)
            SWParameter.WriteLine(DatenZeile)
        End If
        DatenZeile = "PathFM    =" & Pfad_FM
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "PlanColor =" & CStr(PlanEx_Main.GrundFarbeNr)
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "EigColor  =" & PlanEx_Main.EigColor
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "KonstRast =" & CStr(KZSymboleAufg)
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "ZoomStufe =" & CStr(PlanEx_Main.ZoomStufeNeu)
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "BSAufl    =" & CStr(PlanEx_Main.BSAufl)
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "TempGlId  =" & TempGleisId
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "TempStrId =" & TempStrGlId
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "SteuStrId =" & SteuStrId
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "WendeStrId=" & WendeStrId
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "TemWeStrId=" & TempWendeStrId
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "SigNameE  =" & SigNameV_E
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "SigNameA  =" & SigNameV_A
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "SigNameKoE=" & SigNameV_KoE
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "SigNameKoA=" & SigNameV_KoA
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "SigNameUns=" & SigNameV_Unsi
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "WendeVerz =" & Vor_WendeVerz.ToString("0000")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "AnmeldVerz=" & Vor_AnmeldeVerz.ToString("0000")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "SignalVerz=" & Vor_SignalFreigVerz.ToString("00")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "GlStilId  =" & Vor_GleisId.ToString("000")
        SWParameter.WriteLine(DatenZeile)
        ' Zero-padded to six digits, e.g. 1234 is written as "001234".
        DatenZeile = "GlHoehe   =" & Vor_GlHoehe.ToString("000000")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "Oberleitg =" & CStr(OberLeitg)
        SWParameter.WriteLine(DatenZeile)
        ' ToString without a culture uses the current culture's decimal separator, so 7.5 is
        ' written as "07.50" or "07,50" depending on the system. The same applies to Abstand.
        DatenZeile = "Winkel    =" & Vor_Winkel.ToString("00.00")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "Abstand   =" & Vor_Abstand.ToString("000.00")
        SWParameter.WriteLine(DatenZeile)
        ' The "0000" format rounds away fractions, e.g. a radius of 250.6 is written as "0251".
        DatenZeile = "Radius    =" & Vor_Radius.ToString("0000")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "LgBahnst  =" & Vor_LgBahnst.ToString("000")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "MaxLaenge =" & Vor_MaxLaenge.ToString("000")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "MaxBreite =" & Vor_MaxBreite.ToString("000")
        SWParameter.WriteLine(DatenZeile)
        DatenZeile = "BauAusPrae=" & Vor_Bauausprae.ToString("0")
        SWParameter.WriteLine(DatenZeile)

        'Weichenschalten möglich?
        If KzPassWeichenSchalten Then
            DatenZeile = "PaWeSchalt=J"
            SWParameter.WriteLine(DatenZeile)
        Else
            DatenZeile = "PaWeSchalt=N"
            SWParameter.WriteLine(DatenZeile)
        End If
        'Keine Strukturbetrieb?
        If KzStandardMerkmale Then
            DatenZeile = "KeineStMkm=N"
            SWParameter.WriteLine(DatenZeile)
        Else
            DatenZeile = "KeineStMkm=J"
            SWParameter.WriteLine(DatenZeile)
        End If
        'PlanExOrdner, Planex-Orderner möglich?
        If KzPlanExOrdner Then
            DatenZeile = "PlxOrdner=J"
            SWParameter.WriteLine(DatenZeile)
        Else
            DatenZeile = "PlxOrdner=N"
            SWParameter.WriteLine(DatenZeile)
        End If
        'SignalHaltBeachten vom Gleisabschnitt
        If KzSignalStopp Then
            DatenZeile = "SigStoppA=J"
            SWParameter.WriteLine(DatenZeile)
        Else
            DatenZeile = "SigStoppA=N"
            SWParameter.WriteLine(DatenZeile)
        End If
        'Laterne  verstecken
        If KzLaternenVerstecken Then
            DatenZeile = "LateVerst=J"
            SWParameter.WriteLine(DatenZeile)
        Else
            DatenZeile = "LateVerst=N"
            SWParameter.WriteLine(DatenZeile)
        End If
        'BS1-DKWs mit Laternen
        If BS1_DKW_Laterne Then
            DatenZeile = "BS1DKWLat=J"
            SWParameter.WriteLine(DatenZeile)
        Else
            DatenZeile = "BS1DKWLat=N"
            SWParameter.WriteLine(DatenZeile)
        End If
        ' Closing the writer flushes its buffer to the file. It runs before the form closes.
        SWParameter.Close()
        Me.Close()
    End Sub
End Class
