Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

    Private Sub P35_WeichenStellungsWahl(ByRef KzFehler As Boolean)
        KzFehler = False
        Dim GleisSym As Byte = GlAnl_GleisSymbol(Posx, Posy)
        Dim GleisAus As Byte = GlAnl_Ausrichtung(Posx, Posy)

        '----------------------------------
        'Gleis für Weichenwahl prüfen
        If GleisSym < 4 Or GleisSym > 11 Or GleisSym = 8 Or GleisSym = 11 Then
            ' Reached for symbols below 4 or above 11, and for 8 and 11. Only 4–7, 9 and 10 go on
            ' to the switch selection.
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F08-P3500"    'Aufruf ungültig: Standort kann keine Weiche sein - Tunnel oder Brücke
            P99_FehlerBehandlung()
            KzFehler = True
            Exit Sub
        End If
        '----------------------------------
        'Index WegWahl bei aktuellem Ziel suchen
        For xWeg = 0 To DiPla_DimWeg - 1
            ' DiPla_IndexZielGl is one above the target slot used in these arrays; every access in
            ' this method subtracts 1, so it must be at least 1 on entry.
            If DiPla_Weg_X(DiPla_Index, DiPla_IndexZielGl - 1, xWeg) = Posx And _
               DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl - 1, xWeg) = Posy Then
                Exit For
            End If
        Next
        ' A For loop that runs to its end leaves the counter one past the last index, so xWeg =
        ' DiPla_DimWeg here means no path entry of the current target lies at (Posx, Posy).
        If xWeg = DiPla_DimWeg Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F08-P3501"   'Weg zum aktuellen Ziel nicht vorhanden - Detail: (Fehl_Detail) xWeg = DiPla_DimWeg
            Fehl_Detail = True          'Detailanzeige / True -> aktiv
            P99_FehlerBehandlung()
            KzFehler = True
            Exit Sub
        End If
        '----------------------------------
        'Check Verschoben "V"-Kennung vorhanden  --> wenn weder "A" weder "V" --> Fehler!
        If DiPla_Weg_V(DiPla_Index, DiPla_IndexZielGl - 1, xWeg) <> "A" And _
           DiPla_Weg_V(DiPla_Index, DiPla_IndexZielGl - 1, xWeg) <> "V" Then
            ' Only "A" or "V" may pass. A slot already marked "V" by an earlier call is accepted
            ' again, and its W value is looked up anew.
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F08-P3502"   'Check V-Kennung Fahrweg "A" oder "V" nicht gefunden
            Fehl_Detail = True          'Detailanzeige / True -> aktiv
            P99_FehlerBehandlung()
            KzFehler = True
            Exit Sub
        End If
        '----------------------------------
        Dim RückrufStelle As Byte
        Dim RückrufStelleKollision As Byte

        '----------------------------------
        'Fahrstrassen-Wahl aufrufen
        RückrufStelle = xWeg     'Aufruferrichtung retten
        ' P14 is called with DiPla_IndexZielGl lowered by one, and both it and xWeg are put back
        ' afterwards. The reads below then use the same target slot and path slot as the checks
        ' above. RückrufStelle is a Byte, so xWeg must stay within 0–255.
        RückrufStelleKollision = DiPla_IndexZielGl     'Richtung retten / diese Richung wird bei der Weiche aber "invertiert"
        DiPla_IndexZielGl = DiPla_IndexZielGl - 1       'Index richtig zurückstellen für die Wahl der Weichenstrasse-Markierung
        Dim FahrStrL As Char
        Dim FahrStrM As Char
        P14_WeichenStrasseMarkieren(xWeg, xWeg, FahrStrL, FahrStrM)     'müsste eigentlich Folgerichtung haben - aber noch nicht bekannt... deshalb: Aufruferrichtung
        'Index zurückflippen!
        DiPla_IndexZielGl = RückrufStelleKollision
        xWeg = RückrufStelle
        '----------------------------------
        'Symbol und Marker bestimmen --> Weichen-Belegung, Ausrichtung der Weiche, Fahrstrasse-links-Mitte, Fahrstrasse-Rechts
        xWeg_Aufsatz = xWeg
        Dim FahrStrR As Char = DiPla_Weg_R(DiPla_Index, DiPla_IndexZielGl - 1, xWeg)   'Folgerichtung bringt < strasse-rechts >

        '----------------------------------
        'Wechsel ermitteln und setzen
        Dim WegVerlauf As String = GleisSym.ToString("00") & GleisAus.ToString("0") & FahrStrR & FahrStrL & FahrStrM
        ' The key has six characters: two digits of symbol, one digit of alignment, then R, L and
        ' M. For example, symbol 5 and alignment 2 give "052" followed by the three route
        ' characters. An alignment of 10 or more gives a seven-character key that no table entry
        ' can match.
        Dim WechselIndex As Long = 0

        ' The search assumes WechselWahl has at least 84 entries. The first 6 characters are
        ' compared and character 7 becomes the new W value. If nothing matches, V, W and
        ' WegVorschrift stay unchanged and KzFehler stays False, so no message is shown.
        For WechselIndex = 0 To 83 Step 1
            If Mid(WechselWahl(WechselIndex), 1, 6) = WegVerlauf Then               'passenden Wegverlauf suchen
                DiPla_Weg_V(DiPla_Index, DiPla_IndexZielGl - 1, xWeg) = "V"         'den gefundenen Weg als verschoben benennen
                DiPla_Weg_W(DiPla_Index, DiPla_IndexZielGl - 1, xWeg) = CChar(Mid(WechselWahl(WechselIndex), 7, 1))
                WegVorschrift = True
                WegVorsch_X = Posx
                WegVorsch_Y = Posy
                Exit For
            End If
        Next

    End Sub

    Private Sub P36_NeuesStartGleis()
        Dim ZielGleis As Byte
        Dim xZiel As Byte
        Dim xWeg As Byte

        '---------------------------------------------
        'Start-Signal Löschen --> 'BaumSGleis' und ggf. 'AltSGleis' markieren
        ZielGleis = DiPla_StartGleis(DiPla_Index)
        If ZielGleis <> 255 Then
            Posx = StaZi_Gleis_X(ZielGleis)
            Posy = StaZi_Gleis_Y(ZielGleis)
            Call P12_PixelEinstellung()
            P08_SymbolMarkieren("G", ZielGleis)
        End If

        '---------------------------------------------------------------
        If DiPla_ZielGleisPlus(DiPla_Index) = True Then
            ' StartBeiFolgeUrspr is used without a 255 check, so it must hold a valid track index
            ' whenever ZielGleisPlus is set.
            ZielGleis = StartBeiFolgeUrspr      'ursprüngliche Startgleis-Markierung löschen
            Posx = StaZi_Gleis_X(ZielGleis)
            Posy = StaZi_Gleis_Y(ZielGleis)
            Call P12_PixelEinstellung()
            P08_SymbolMarkieren("G", ZielGleis)
            'Folge-Eindeutiges Ziel
            ZielGleis = DiPla_ZielGleise(DiPla_Index, 0)
            ' Entries of 255 or 128 are not track indexes and are not looked up.
            If ZielGleis <> 255 And ZielGleis <> 128 Then
                Posx = StaZi_Gleis_X(ZielGleis)
                Posy = StaZi_Gleis_Y(ZielGleis)
                Call P12_PixelEinstellung()
                P08_SymbolMarkieren("G", ZielGleis)
            End If
            'Folge-Uneindeutiges Ziel
            ZielGleis = DiPla_ZielGleise(DiPla_Index, 1)
            If ZielGleis <> 255 And ZielGleis <> 128 Then
                Posx = StaZi_Gleis_X(ZielGleis)
                Posy = StaZi_Gleis_Y(ZielGleis)
                Call P12_PixelEinstellung()
                P08_SymbolMarkieren("G", ZielGleis)
            End If

        Else
            ' A 255 ends the target list, while a 128 is only skipped and the search goes on to
            ' later slots.
            For xZiel = 0 To 7
                If DiPla_ZielGleise(DiPla_Index, xZiel) = 255 Then
                    Exit For
                End If
                If DiPla_ZielGleise(DiPla_Index, xZiel) = 128 Then
                Else
                    ZielGleis = DiPla_ZielGleise(DiPla_Index, xZiel)
                    Posx = StaZi_Gleis_X(ZielGleis)
                    Posy = StaZi_Gleis_Y(ZielGleis)
                    Call P12_PixelEinstellung()
                    P08_SymbolMarkieren("G", ZielGleis)
                End If
            Next
        End If
        Call P16_WeichenStrMarkEntfernen()
        '---------------------------------------------------------------

        DiPla_StartGleis(DiPla_Index) = 255
        ' The clearing comes after the unmarking above, because the unmarking reads these same
        ' start and target entries. V is set to "X", so P35 rejects these path slots until an "A"
        ' or "V" is stored again.
        For xZiel = 0 To 7
            DiPla_ZielGleise(DiPla_Index, xZiel) = 255
            For xWeg = 0 To DiPla_DimWeg - 1
                DiPla_Weg_X(DiPla_Index, xZiel, xWeg) = 255
                DiPla_Weg_Y(DiPla_Index, xZiel, xWeg) = 255
                DiPla_Weg_N(DiPla_Index, xZiel, xWeg) = False
                DiPla_Weg_M(DiPla_Index, xZiel, xWeg) = False
                DiPla_Weg_S(DiPla_Index, xZiel, xWeg) = False
                DiPla_Weg_V(DiPla_Index, xZiel, xWeg) = "X"
                DiPla_Weg_W(DiPla_Index, xZiel, xWeg) = "X"
                DiPla_Weg_R(DiPla_Index, xZiel, xWeg) = "X"
            Next
        Next
        DiPla_ZielGleisPlus(DiPla_Index) = False
        DiPla_ZweitWeg(DiPla_Index) = False

        'alle mögl. Aktionen zurückrollen
        KzDiePlOk = False
        KzStaZiLoesch = False
        KzWegZwei = False
        KzDiePlLoesch = False
        KzDiePlUeb = False
        KzDiePlAend = False
        KzFolgeZielDefiniert = False

        Button4.ForeColor = Grau
        Button5.Image = Sym_DieZeiAend_Deakt
        Button6.ForeColor = Grau
        Button7.ForeColor = Grau
        Button8.Image = Sym_StaZiLoesch_Deakt
        Button9.ForeColor = Grau

        KzFahrStrWahl = False
        KzFahrStr_L = False
        KzFahrStr_M = False
        KzFahrStr_R = False
        Button10.Image = FahrStrIna_L
        Button11.Image = FahrStrIna_M
        Button12.Image = FahrStrIna_R

        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""

        Button14.Image = WeichenAnzeigeAktiv : KzWeichenAnzeige = True     'wird P34-NeueinstZiele gerufen = Neumarkierung der Gruppe und damit der Start

        GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Start-Adresse bestimmen (oder Adress-Verlegung betreiben)"
        GroupBox5.ForeColor = Color.Red             'Schriftfarbe einstellen
        GroupBox5.Refresh()

        P34_NeueinstZiele()     'DiPla_Index neu einstellen und ggf. Weichenstrassen zurücksetzen

        Me.Refresh()

    End Sub

    Private Sub P37_AktuelleSteuerStreckenGroesse()
        'Errechnet die aktuell erforderliche Grösse der Steuerungs-Übergabegrösse
        '-----------------------------------------------------------------
        'Fixgrösse = 15
        '2 Zeilen für jeden Eintrag
        '2 Zeilen einmalig, wenn ein Eintrag mit "Prio" vorhanden
        '4 Zeilen für jeden Eintrag mit Zweitweg
        '4 Zeilen für jedes weitere Ziel, wenn kein eindeutiges Gleis
        '-----------------------------------------------------------------
        Dim PossibleEntry As Boolean = False
        ' Example with three entries. Entry 0 has Prio and ZielGleisPlus. Entry 1 has Prio,
        ' ZweitWeg and ZielGleisPlus. Entry 2 has ZielGleisPlus False, with target slots 1 and 2
        ' filled and slot 3 at 255. The result is 15 + 3·2 + 2 (Prio once) + 4 + 2·4 = 35.
        AnzSX_Aktuell = 15
        Dim xDiePl As Byte
        Dim xZiel As Byte
        If DiPla_Index <> 0 Then
            ' Only entries below DiPla_Index are counted. With DiPla_Index = 0 the size stays at
            ' the fixed 15.
            For xDiePl = 0 To DiPla_Index - 1
                AnzSX_Aktuell = AnzSX_Aktuell + 2                           'Ankunftszeit
                If DiPla_Prioritaet(xDiePl) = True Then
                    If PossibleEntry = False Then
                        AnzSX_Aktuell = AnzSX_Aktuell + 2                       'einmalig 2-Zeilen
                        PossibleEntry = True
                    End If
                End If
                If DiPla_ZweitWeg(xDiePl) = True Then                       'Startzeit
                    AnzSX_Aktuell = AnzSX_Aktuell + 4
                End If
                If DiPla_ZielGleisPlus(xDiePl) = False Then                   'Nur wenn nicht eindeutiges Ziel
                    ' Slot 0 is not counted, since the first target is covered by the 2 lines per
                    ' entry. A 128 entry is counted like any other; only 255 ends the list. With
                    ' all 7 slots filled the loop adds 28.
                    For xZiel = 1 To 7
                        If DiPla_ZielGleise(xDiePl, xZiel) = 255 Then
                            Exit For
                        End If
                        AnzSX_Aktuell = AnzSX_Aktuell + 4
                    Next
                End If
            Next
        End If
    End Sub

    Private Sub P38_DienstplanExistenzPruefen(ByRef KzDiPlaFehlt As Boolean, ByRef FehlText As String)
        'Check ob Anfangs- und Endeknoten im Dienstplan fehlen
        'Beginn- und Endknoten abolute Voraussetzung für Wenddarstellung
        KzDiPlaFehlt = False
        FehlText = ""
        Dim xGleis As Byte

        If GBS_Gewuenscht = True Then
            If GBS_DiePlaAnalogie = False Then
                For xGleis = Gly_Low To Gly_High
                    ' A 255 in the end-track table means this row has no west end track. The
                    ' column found there is then used as x together with the row as y.
                    If GlAnl_EndGleiseWest(xGleis) <> 255 Then                                                                                  'Plan-Ende Gleis
                        If GlAnl_Start(GlAnl_EndGleiseWest(xGleis), xGleis) = 0 And _
                          GlAnl_StartZiel(GlAnl_EndGleiseWest(xGleis), xGleis) <> 255 And _
                          GlAnl_GleisSymbol(GlAnl_EndGleiseWest(xGleis), xGleis) <> 3 And _
                          GlAnl_Ziel(GlAnl_EndGleiseWest(xGleis), xGleis) <> True Then                                                          'Plan-Ende Start/in Dienstplan
                            KzDiPlaFehlt = True
                            Call P94_BuchstabenKennungErmitteln(GlAnl_StartZiel(GlAnl_EndGleiseWest(xGleis), xGleis), cBuchst)                  'Bahnhofs-Kennung ermitteln
                            ' Letters are joined with commas and nothing removes duplicates. A
                            ' station found at both the west and the east end appears twice.
                            If Len(FehlText) = 0 Then
                                FehlText = FehlText & cBuchst
                            Else
                                FehlText = FehlText & "," & cBuchst
                            End If
                        End If
                    End If
                Next
                ' This loop is the east-side copy of the west loop above, with the same four
                ' conditions. A change to one loop needs the same change in the other.
                For xGleis = Gly_Low To Gly_High
                    If GlAnl_EndGleiseOst(xGleis) <> 255 Then                                                                                   'Plan-Ende Gleis
                        If GlAnl_Start(GlAnl_EndGleiseOst(xGleis), xGleis) = 0 And _
                          GlAnl_StartZiel(GlAnl_EndGleiseOst(xGleis), xGleis) <> 255 And _
                          GlAnl_GleisSymbol(GlAnl_EndGleiseOst(xGleis), xGleis) <> 3 And _
                          GlAnl_Ziel(GlAnl_EndGleiseOst(xGleis), xGleis) <> True Then                                                           'Plan-Ende Start/in Dienstplan
                            KzDiPlaFehlt = True
                            Call P94_BuchstabenKennungErmitteln(GlAnl_StartZiel(GlAnl_EndGleiseOst(xGleis), xGleis), cBuchst)                   'Bahnhofs-Kennung ermitteln
                            If Len(FehlText) = 0 Then
                                FehlText = FehlText & cBuchst
                            Else
                                FehlText = FehlText & "," & cBuchst
                            End If
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    Private Sub P40_DienstplanLoeschen(ByVal KzSignaleLoeschen As Boolean)
        Dim xGleis As Byte
        If GlAnl_Name = Nothing Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "H"
            Fehl_Code = "H-F08-P4000"    'H-Aufruf kann nicht stattfinden - Keine Gleisplananlage geladen
            P99_FehlerBehandlung()
            Exit Sub
        End If

        If DiPla_Index > 0 Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "F"
            Fehl_Code = "F-F08-P4001"    'Frage: Sind Sie sicher, dass Sie den bestehenden Dienstplan löschen wollen ?
            Fehl_KzOpt1 = True
            Fehl_TextOpt1 = "Ja"
            Fehl_KzOpt2 = True
            Fehl_TextOpt2 = "Nein"
            P99_FehlerBehandlung()
            ' Only the second option ("Nein") aborts; any other return goes on to delete the plan.
            If Fehl_RetOpt2 = True Then
                Exit Sub
            End If
        Else
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "H"
            Fehl_Code = "H-F08-P4002"    'Dienstplan kann nicht gelöscht werden - ist noch nicht geladen oder noch nicht vorhanden !
            P99_FehlerBehandlung()
            Exit Sub
        End If

        KzVeraendert = True
        P55_DienstPlanLoeschen(False)

        P18_DetailAnzeigeVorbereiten()

        TextBox3.Text = "" : TextBox4.Text = "" : TextBox5.Text = ""

        PictureBox10.Image = Sym_DiZeile_Move_Inakt : PictureBox10.Enabled = False                    'Aktion "Zeile-verschieben" nicht mehr möglich
        PictureBox11.Image = Sym_DiPlan_Analyse_Inakt : PictureBox11.Enabled = False                  'Aktion "Analyse" nicht mehr möglich
        KzDiZeileMove = False : KzDiPlaAnalyse = False
        DienstplanZeileVerschiebenToolStripMenuItem.ForeColor = Color.LightGray
        DienstplanAnalyseToolStripMenuItem.ForeColor = Color.LightGray

        StaZi_VerlVon_X = 255
        StaZi_VerlVon_Y = 255
        ' The 52 signal slots are cleared, and P34 is run, only when KzSignaleLoeschen is True.
        ' Otherwise the signal positions survive the deletion.
        If KzSignaleLoeschen = True Then    'fehlerbehandlt wird unterschieden beim Löschen ob Signale beim Neuladen gelöscht werden
            For xGleis = 0 To 51
                StaZi_Gleis_X(xGleis) = 255         'alle Gleise, wo aktueller Dienstplan bearbeitet wird werden gelöscht
                StaZi_Gleis_Y(xGleis) = 255
                StaZi_Gleis_P(xGleis) = 255         'SignalStandort löschen
                StaZi_SchaSi_X(xGleis) = 255        'Signalanzeige löschen
                StaZi_SchaSi_Y(xGleis) = 255
            Next
        End If

        'Alle Start-Ziel-Aktivitäten rücksetzen
        GroupBox2.Enabled = False : GroupBox2.BackColor = Color.LightGray : GroupBox2.Cursor = Cursors.No    'definite Start/Stop-Steuerung
        Label3.ForeColor = Color.Gray
        Label4.ForeColor = Color.Gray

        If KzSignaleLoeschen = True Then    'fehlerbehandlt wird unterschieden beim Löschen ob Signale beim Neuladen gelöscht werden
            P34_NeueinstZiele()
        End If

        P03_AnlagenDateiPruefen()

        ' This is checked after P03, so a general stop flagged up to this point closes the form
        ' instead of going on.
        If KzGeneralStop = True Then
            Me.Close()
        End If

    End Sub

    Private Sub P41_ProgrammEinstellungen()
        Dim xGleis As Byte
        ' The warning is shown only for a named, loaded layout. For no layout or "[Neu]" the
        ' settings dialog opens without asking.
        If GlAnl_Name = Nothing Or GlAnl_Name = "[Neu]" Then
            'fehlerbehandlung läuft dann in Fom5ab
        Else
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "W"
            Fehl_Code = "W-F08-P4100"    'Warnung: Bei Programm-Parameter-Einstellungen wird die gesamte Oberfläche init. Wollen Sie so fortfahren ?
            Fehl_Detail = True          'Detailanzeige / True -> aktiv
            Fehl_KzOpt1 = True
            Fehl_TextOpt1 = "Ja"
            Fehl_KzOpt2 = True
            Fehl_TextOpt2 = "Nein"
            P99_FehlerBehandlung()
            ' "Nein" leaves before the dialog opens, so nothing is reset.
            If Fehl_RetOpt2 = True Then
                Exit Sub
            End If
        End If
        Dim Form5ab As New Form5                    'Programm-Einstellungen neu
        Form5ab.ShowDialog()
        ' Unlike P40, the plan and all 52 signal slots are always reset after the dialog closes.
        P55_DienstPlanLoeschen(True)
        P18_DetailAnzeigeVorbereiten()

        TextBox3.Text = "" : TextBox4.Text = "" : TextBox5.Text = ""

        StaZi_VerlVon_X = 255
        StaZi_VerlVon_Y = 255

        'Alle existierenden Signalstellungen rücksetzen
        For xGleis = 0 To 51
            StaZi_Gleis_X(xGleis) = 255
            StaZi_Gleis_Y(xGleis) = 255
            StaZi_Gleis_P(xGleis) = 255
            StaZi_SchaSi_X(xGleis) = 255
            StaZi_SchaSi_Y(xGleis) = 255
        Next
        P03_AnlagenDateiPruefen()

        If KzGeneralStop = True Then
            Me.Close()
        End If
    End Sub

    Private Sub P50_Export()
        'Dient zum Ablauf der Vorbereitung der Analysen
        'insbesondere bei BauAuspraegung 1+3
        GroupBox5.BackColor = Color.LightSteelBlue        'Normal-Form des Screens einstellen
        GroupBox5.ForeColor = Color.Red                   'zur Sicherheit - Overrule Weiss von der GleisAus-Windows
        KzWeiStrAus = False

        'Betriebsart für Info-Anzeige einstellen
        GroupBox5.Text = GlAnl_Name & " steht zum Export bereit"                'Betriebsart für Info-Anzeige einstellen

        'Zuerst GBS-Plausi laufen lassen wenn als Dateiname vorhanden
        If GBS_Verfuegbar = True Then
            ' KzExportAbbruch is read only after Form29 has been shown.
            Dim Form29ab As New Form29
            Form29ab.ShowDialog()
            If KzExportAbbruch = True Then
                Exit Sub
            End If
        End If

        If BauAuspraegung <> 2 Then
            ' With BauAuspraegung = 2 an empty plan may be exported. Every other value needs at
            ' least one entry.
            If DiPla_Index = 0 Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F08-B0200"       'Aufruf ungültig für BauAuspraegung <> 2 - keine Steuerstrecken und verschiebbaren Gleise vorhanden
                Fehl_Detail = True              'Detailanzeige / True -> aktiv
                P99_FehlerBehandlung()
                Exit Sub
            End If
        End If

        'End und Anfangsplausi in Dienstplan vorhanden?
        Dim KzDiPlaFehlt As Boolean
        Dim FehlText As String
        P38_DienstplanExistenzPruefen(KzDiPlaFehlt, FehlText)     'feststellen ob Anfang-Ende Dienstplan fehlen
        ' Each check below exits at its first failure, so one run reports only one problem.
        If KzDiPlaFehlt = True Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F08-B0206"               'Dienstplanvermittlung in "Drehscheibe" fehlt - Fehlte nicht ausgefahrene Gleise -->   Gleise--> (Fehl_Inserts)
            Fehl_Detail = True                      'Detailanzeige / True -> aktiv
            Fehl_Inserts(0) = FehlText              'Text:
            P99_FehlerBehandlung()
            Exit Sub
        End If
        'Alle Ziele einstellen
        Call P34_NeueinstZiele()

        'Pflichttermin eins: Start- und Ziel-Konflikte prüfen
        Dim KzZielkonflikt As Boolean
        Dim ZiKoOSt As Byte
        Dim ZiKoZiSt As Byte
        Call P26_ZielKonfliktPruefen(KzZielkonflikt, ZiKoOSt, ZiKoZiSt)       'Konfliktprüfung der "wirksamen" Startziele innerhalb des Dienstplans
        If KzZielkonflikt = True Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F08-B0201"               '- Zielkonflikt ermittelt:
            '---> Siehe Inserts erfolgte Startgleispos/Ziel-Gleispos.
            Fehl_Inserts(0) = ZiKoOSt.ToString      'Text:
            Fehl_Inserts(1) = ZiKoZiSt.ToString
            Fehl_Detail = True          'Detailanzeige / True -> aktiv
            P99_FehlerBehandlung()
            Exit Sub
        End If

        'Pflichttermin 2 - WendeKonflikt-Plausibilisierung
        Dim KzWendekonflikte As Boolean
        Dim AnfWendeGl As Byte
        P29_WendeKonflikteFeststellen(KzWendekonflikte, AnfWendeGl)       'Prüfung auf Wendekonflikte
        If KzWendekonflikte = True Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F08-P0202"               'Wendekonflikt entdeckt an Position --> siehe( xGleis)
            Fehl_Inserts(0) = AnfWendeGl.ToString   'Text:
            Fehl_Detail = True          'Detailanzeige / True -> aktiv
            P99_FehlerBehandlung()
            Exit Sub
        End If

        'Pflichttermin 3 - FehlendeZiele Plausibilisierung
        Dim KzFehlendeZiele As Boolean
        Dim FehlZie As Byte
        P31_FehlendeZieleFeststellen(KzFehlendeZiele, FehlZie)       'Prüfung auf fehlende Ziele
        If KzFehlendeZiele = True Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F08-P0203"               'Check fehlende Anfangsgleise - fehlende Quelle des Zug-Zuges bei Gleis --> siehe( xGleis)
            Fehl_Inserts(0) = FehlZie.ToString      'Text:
            Fehl_Detail = True          'Detailanzeige / True -> aktiv
            P99_FehlerBehandlung()
            Exit Sub
        End If

        'Pflichttermin 4 - WiderspruechlichenRichtungswechselPruefen
        '--> Start und Ziel immer im richtigen (Weg) "Spur" also entweder immer "links" oder "rechts" angewählt wird
        Call P32_WiderspruechlichenRichtungswechselPruefen(KzWendekonflikte, ZiKoOSt, ZiKoZiSt)       'Richtungswechsel-Prüfung
        ' The variables from P26 and P29 are reused here. KzWendekonflikte arrives False, because
        ' a True result from P29 exits above.
        If KzWendekonflikte = True Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F08-P0204"               'Prüfung Richtungswechsel auf "durchgehendes Spurbild" Start / Ziel
            Fehl_Inserts(0) = ZiKoOSt.ToString      'Inserts = Start-Spurbild  --  Ursprungs-/Start-Gleis
            Fehl_Inserts(1) = ZiKoZiSt.ToString     'Inserts = Folge-Spurbild  --  Ziel/Folge-Gleis
            Fehl_Detail = True          'Detailanzeige / True -> aktiv
            P99_FehlerBehandlung()
            Exit Sub
        End If


        'Beauftragung Check Dienstplan Widersprüche - ohne die Fahrt am Rande zu berücksichtigen
        Dim Anwendung As Char = "G"
        Dim KzEinfahrtOhneAusfahrt As Boolean
        ' When contradictions are found, only Form27 is shown and start/stop stays disabled. P33,
        ' P53 and the Form33 step are all skipped, so the plan is not marked ready.
        P71_DienstplanWiderspruechePruefen(Anwendung, KzWiderspruch)        'Programm zur Prüfung ob Widersprüche im Dienstplan existieren = Widersprüche in sich selber
        If KzWiderspruch = True Then    'Aufbereitung
            Beep()
            GroupBox2.Enabled = False                                                                               'Start-Stop-Aktion
            GroupBox2.BackColor = Color.LightGray : GroupBox2.Cursor = Cursors.No
            Label3.ForeColor = Color.Gray
            Label4.ForeColor = Color.Gray
            Dim Form27ab As New Form27
            Form27ab.ShowDialog()
        Else
            ' FehlText is always "" here: P38 empties it, and a non-empty result exits the method
            ' earlier.
            Call P33_EinfahrtenOhneAusfahrten(KzEinfahrtOhneAusfahrt, FehlText)     'Programm zur Prüfung ob Einfahrten ohne Ausfahrten vorhanden sind
            If KzEinfahrtOhneAusfahrt = True Then                                                                  'Für Dienstpläne mit Einfahrt-Ohne-Ausfahrt-möglicher Architektur
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "W"
                Fehl_Code = "W-F08-P0205"              'Einfahrt ohne Ausfahrt >>>>> an Gleis: bei Gleis: xGleis, wird durchgehende Verdrahtung mit "Ja" unterstellt ? Nein = Abbruch
                Fehl_Inserts(0) = FehlText
                Fehl_KzOpt1 = True                     'Button-1 aktivieren
                Fehl_TextOpt1 = "Ja"
                Fehl_KzOpt2 = True                     'Button-2 aktivieren
                Fehl_TextOpt2 = "Nein"
                Fehl_Detail = True             'Detailanzeige / True -> aktiv
                P99_FehlerBehandlung()
                If Fehl_RetOpt2 = True Then
                    Exit Sub
                End If
            End If

            'Plausibilitätsprüfung auf Widersprüche beendet
            'Signal-Stellungs-Steuersektor aktualisieren --> Vorbereitung Wenden
            'alle Werte bekommen die Funktion NeueZiele screenmarker für S-gleise wieder angezeigt und stehen in StaZi_Gleis P und S u.a.
            Call P53_SignalSteuerungenAktualisieren()
            ' Start/stop stays disabled while Form33 is open. It is enabled again after the dialog
            ' closes.
            GroupBox2.Enabled = False : GroupBox2.BackColor = Color.LightGray : GroupBox2.Cursor = Cursors.No    'Start-Stop-Aktion
            Label4.Text = "ist aktiv"
            Me.Refresh()

            'Jetzt die Wende-/Endgruppe markieren   --> Vorbereitung Wenden
            Dim Form33ab As New Form33
            Form33ab.ShowDialog()

            'Dienstplan bereinigen und Widerspruchsprüfung aufrufen
            PictureBox10.Image = Sym_DiZeile_Move_Inakt : PictureBox10.Enabled = False                    'Aktion "Zeile-verschieben" nicht mehr möglich
            PictureBox11.Image = Sym_DiPlan_Analyse_Aktiv : PictureBox11.Enabled = True                   'Aktion "Analyse" jetzt möglich
            KzDiZeileMove = False : KzDiPlaAnalyse = True
            DienstplanZeileVerschiebenToolStripMenuItem.ForeColor = Color.LightGray
            DienstplanAnalyseToolStripMenuItem.ForeColor = Color.Black
            GroupBox2.Enabled = True : GroupBox2.BackColor = Color.Lime : GroupBox2.Cursor = Cursors.Hand    'Start-Stop-Aktion
            Label4.Text = "starten"
            'GBS-Weichenstraßen Konflikte und Start / Ziel Zuweisung---> Restarbeiten Wenden

            If PlanEx_Main.KzFehler = True Then
                KzFehler = True
            Else
                KzAnzeigeKonflikte = True
                KzZielKonfliktAnzeige = True
                Button15.Image = ZielKonfliktAnzeigeAktiv
                Button3.Image = ZielKnotenAnzeigeAktiv
                KzSteuerstrAnzeige = True
                SteuerStreckenAnzeigenToolStripMenuItem.ForeColor = Color.Black
                GBSWeichenstraßenToolStripMenuItem.ForeColor = Color.Black
                KzGBSWeiStrAnz = True
                GBSWeichenstraßenAusschließenToolStripMenuItem.ForeColor = Color.LightGray
                KzGBSWeiStrAus = False
            End If
        End If

    End Sub


End Class
