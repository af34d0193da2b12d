Option Explicit On

Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

#Region " Variablen"
#End Region

    Private Sub PictureBox9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox9.Click
        'Aufruf der Prozedur zur Dienstplan-Protokolldatei
        P95_DienstplanProtokollDatei()

    End Sub

    Private Sub PictureBox10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox10.Click
        'Aufruf der Prozedur zur Verschiebung einer Dienstplanzeile
        P96_DienstplanZeileVerschieben()

    End Sub

    Private Sub PictureBox11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox11.Click
        'Aufruf der Prozedur zur Analyse des Dienstplans
        P97_DienstplanAnalyse()

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        'Aufruf der Prozedur zur Einleitung einer Dienplanänderung
        P94_DienstplanZeileAendern()

    End Sub

    ''' <summary>
    ''' DiPla_Index is saved first and put back at the end, so it only points at the clicked row
    ''' while P14_WeichenStrasseMarkieren runs. When the selection is cleared,
    ''' P16_WeichenStrMarkEntfernen runs with the row kept in IndexStrMark, which is the row marked
    ''' last.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        'Auswahl beim Dienstplan
        Dim DiPlaAktIndex As Byte

        'Änderung bei Stammdaten-Übernahme oder Löschung eines Signals
        If KzDiePlUeb = True Or KzStaZiLoesch = True Then
            ' While a master-data takeover or a signal deletion is pending, a selection only beeps
            ' and shows the details again. Flags, buttons, DiPla_Index and markings stay as they
            ' were.
            Beep()
            P19_DetailsAnzeigen()
            Return

        End If

        'gewählten Dienstplanindex spreichern
        DiPlaAktIndex = PlanEx_Main.DiPla_Index

        ' SelectedItems decides which branch runs, but the row index is taken from FocusedItem.
        If ListView1.SelectedItems.Count > 0 Then
            'Planzeile markiert, Löschung ist noch möglich
            'Momentane Auswahl speichern
            DiePlLoeIndex = CByte(ListView1.FocusedItem.Index)

            'Kennzeichen zur Löschung und Änderung setzen, Buttons einfärben
            KzDiePlLoesch = True
            KzDiePlAend = True
            Button8.Image = PlanEx_Main.Sym_StaZiLoesch_Aktiv
            Button5.Image = PlanEx_Main.Sym_DieZeiAend_Aktiv

            'momentanen Index auf den gewählten Dienstplan-Index setzen
            PlanEx_Main.DiPla_Index = CByte(ListView1.FocusedItem.Index)

            'Diplaindex wird als Zielspeicher-index eingesetzt
            PlanEx_Main.DiPla_IndexZielGl = 0

            'gewählte Fahrstraße markieren, Maximierung auf DimWeg-1, da Signale ggf. Überschreibung verhindern
            P14_WeichenStrasseMarkieren(0, CByte(PlanEx_Main.DiPla_DimWeg - 1), ControlChars.NullChar, ControlChars.NullChar)
            ' Repaint after marking so the highlighted route appears at once.
            PictureBox8.Refresh()
            'Dienstplan-Index zwischenspeichern (für ggf.Änderung)
            IndexStrMark = PlanEx_Main.DiPla_Index
        Else
            'Planzeile nicht markiert, Löschung ist nicht möglich
            'Kennzeichen zur Löschung setzen, Buttons wieder löschen
            KzDiePlLoesch = False
            KzDiePlAend = False
            Button8.Image = PlanEx_Main.Sym_StaZiLoesch_Deakt
            Button5.Image = PlanEx_Main.Sym_DieZeiAend_Deakt
            'Wert Dienstplanindex wieder zurücksetzen
            PlanEx_Main.DiPla_Index = IndexStrMark
            'Diplaindex wird als Zielspeicher-index eingesetzt
            PlanEx_Main.DiPla_IndexZielGl = 1
            'markierte Flanke gelb umfärben
            P16_WeichenStrMarkEntfernen()

        End If

        'vorher gewählten Dienstplan-Index wieder zurückzählen
        PlanEx_Main.DiPla_Index = DiPlaAktIndex

    End Sub

    Private Sub HScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        'Betätigung ScrollBar horizontal
        PictureBox8.Left = -1 * HScrollBar1.Value

    End Sub

    Private Sub VScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        'Betätigung ScrollBar vertikal
        PictureBox8.Top = -1 * VScrollBar1.Value

    End Sub

    Private Sub P01_ZoomStufenEinst()
        'Zoomstufen einstellen
        Dim PiBoxStart As Point        'Start linke obere Ecke des Grundriss-PictureBox
        Dim LaufIndex As Short

        'Einstellung der Zoomstufen PlanEx_Main.ZoomStufeRadioBut
        Select Case (PlanEx_Main.ZoomStufe)

            Case 0                      'Zoom 12
                ' Every level gives 101 positions per axis: 1200 / 12, 1700 / 17, 3500 / 35 and
                ' 5100 / 51 are each 100 steps. This matches the 0 to 100 layout index range.
                PlanEx_Main.GrPlanTab = 1200
                PlanEx_Main.GrPlanQua = 12
                'Startposition, Teilmenge der gesamten Anlage, sichtbare Punkte, Konct. im Max-Fall 135 (Pan max)
                PiBoxStart = New Point(CInt(-288 + (PlanEx_Main.DiffBreite / 2)), CInt(-300 + (PlanEx_Main.DiffHöhe / 2)))
                LaufIndex = CShort(270 - PlanEx_Main.DiffBreite)
                If LaufIndex < 1 Then
                    ' Maximum is set before Value because a scrollbar rejects a Value above its
                    ' current Maximum. At zoom levels 0 and 1 the horizontal maximum and value
                    ' fall back to 1 when the window is wider than the range.
                    HScrollBar1.Maximum = 1
                Else
                    HScrollBar1.Maximum = 270 - PlanEx_Main.DiffBreite
                End If
                VScrollBar1.Maximum = 710 - PlanEx_Main.DiffHöhe     'Pan max
                LaufIndex = CShort(135 - (PlanEx_Main.DiffBreite / 2))
                If LaufIndex < 1 Then
                    HScrollBar1.Value = 1
                Else
                    ' Odd widths round to even: DiffBreite 101 gives CInt(84.5) = 84.
                    HScrollBar1.Value = CInt(135 - PlanEx_Main.DiffBreite / 2)   'zeigt Grundriss mittig
                End If
                VScrollBar1.Value = CInt(335 - PlanEx_Main.DiffHöhe / 2)

            Case 1                      'Zoom 17
                PlanEx_Main.GrPlanTab = 1700
                PlanEx_Main.GrPlanQua = 17
                'Startposition, Teilmenge der gesamten Anlage, sichtbare Punkte, Konct. im Max-Fall 387 (Pan max)
                PiBoxStart = New Point(CInt(-534 + (PlanEx_Main.DiffBreite / 2)), CInt(-551 + (PlanEx_Main.DiffHöhe / 2)))
                LaufIndex = CShort(774 - PlanEx_Main.DiffBreite)
                If LaufIndex < 1 Then
                    HScrollBar1.Maximum = 1
                Else
                    HScrollBar1.Maximum = 774 - PlanEx_Main.DiffBreite
                End If
                VScrollBar1.Maximum = 1214 - PlanEx_Main.DiffHöhe    'Pan max
                LaufIndex = CShort(387 - (PlanEx_Main.DiffBreite / 2))
                If LaufIndex < 1 Then
                    HScrollBar1.Value = 1
                Else
                    HScrollBar1.Value = CInt(387 - PlanEx_Main.DiffBreite / 2)   'zeigt Grundriss mittig
                End If
                VScrollBar1.Value = CInt(607 - PlanEx_Main.DiffHöhe / 2)

            Case 2                      'Zoom 35
                PlanEx_Main.GrPlanTab = 3500
                PlanEx_Main.GrPlanQua = 35
                'Startposition, Teilmenge der gesamten Anlage, sichtbare Punkte, Konct. im Max-Fall 1296 (Pan max)
                PiBoxStart = New Point(CInt(-1430 + (PlanEx_Main.DiffBreite / 2)), CInt(-1465 + (PlanEx_Main.DiffHöhe / 2)))
                HScrollBar1.Maximum = 2592 - PlanEx_Main.DiffBreite
                VScrollBar1.Maximum = 3032 - PlanEx_Main.DiffHöhe     'Pan max
                HScrollBar1.Value = CInt(1296 - PlanEx_Main.DiffBreite / 2)
                VScrollBar1.Value = CInt(1516 - PlanEx_Main.DiffHöhe / 2)

            ' Any level other than 0, 1 or 2 is laid out as the 51-pixel level.
            Case Else                   'Zoom 51
                PlanEx_Main.GrPlanTab = 5100
                PlanEx_Main.GrPlanQua = 51
                'Startposition, Teilmenge der gesamten Anlage, sichtbare Punkte, Konct. im Max-Fall 2104 (Pan max)
                PiBoxStart = New Point(CInt(-2245 + (PlanEx_Main.DiffBreite / 2)), CInt(-2245 + (PlanEx_Main.DiffHöhe / 2)))
                HScrollBar1.Maximum = 4208 - PlanEx_Main.DiffBreite
                VScrollBar1.Maximum = 4648 - PlanEx_Main.DiffHöhe     'Pan max
                HScrollBar1.Value = CInt(2104 - PlanEx_Main.DiffBreite / 2)
                VScrollBar1.Value = CInt(2324 - PlanEx_Main.DiffHöhe / 2)

        End Select

        PictureBox8.Location = PiBoxStart

    End Sub

    Private Sub P02_EditBereichGrundst()
        'Editbereich Gleispläne eindecken
        Dim MyP8Graphics As Graphics
        MyP8Graphics = System.Drawing.Graphics.FromImage(PictureBox8.Image)

        ' The whole 101 x 101 grid is covered with the background tile of the current zoom level.
        ' Positions run from 0 to GrPlanTab inclusive.
        For LaufIndex As Short = 0 To PlanEx_Main.GrPlanTab Step PlanEx_Main.GrPlanQua
            For LaufIndex1 As Short = 0 To PlanEx_Main.GrPlanTab Step PlanEx_Main.GrPlanQua
                'Bild Grundst. kopieren - Zeilenanfang links, Tabulatur absolut
                MyP8Graphics.DrawImage(PlanEx_Main.GlSym_Grund(PlanEx_Main.ZoomStufe), LaufIndex, LaufIndex1)
            Next LaufIndex1
        Next LaufIndex

        MyP8Graphics.Dispose()
        PictureBox8.Refresh()

    End Sub

    Private Sub P03_AnlagenDateiPruefen()
        'Gleisanlagendatei prüfen auf doppelte Einträge
        Dim Anl_Index As Byte         'Laufindex Symboliste
        Dim LaufIndex As Byte         'Laufindex für Startziel-Indizes (zw. 0 und 100)

        For Anl_Index = 0 To 100
            For LaufIndex = 0 To 100
                ' The first nonzero error entry stops the check. Start/target determination,
                ' numbering and drawing then do not run, and KzGeneralStop halts the program run.
                If PlanEx_Main.GlAnl_FehlerNr(Anl_Index, LaufIndex) <> 0 Then
                    'Fehler 08: Doppelung in GleisAnlage
                    PlanEx_Main.P98_FehlerBehandlungGrundstellen()                   'Fehlertextstring DatNa holen, Alarm-Anzeige
                    ' These fields are set after P98_FehlerBehandlungGrundstellen and before
                    ' P99_FehlerBehandlung shows the error. Keep that order.
                    PlanEx_Main.Fehl_Art = "E"c                            'Fehlerart = Endfehler
                    PlanEx_Main.Fehl_Code = "E-F08-P0300"
                    PlanEx_Main.Fehl_Detail = True                   'mit detaillierter Fehleranzeige
                    PlanEx_Main.P99_FehlerBehandlung()                               'Fehler anzeigen und behandeln
                    PlanEx_Main.KzGeneralStop = True                                 'kein Programmdurchlauf, Verlassen Timer1
                    Exit Sub

                End If
            Next LaufIndex
        Next Anl_Index

        'Ermittlung der Start-Ziel-Gleise
        P06_StartZielGleiseErmitteln()

        'Vergabe der Gleisnummern - nur wenn Anlagen-Name vorhanden
        If PlanEx_Main.GlAnl_Name <> vbNullString And PlanEx_Main.GlAnl_Name <> "[Neu]" Then
            'Einzelgleisnumerierung
            PlanEx_Main.P61_EinzelGleisNumerierung()
            'Weichennumerierung
            PlanEx_Main.P64_WeichenNumerierung()
        End If

        'Anzeige der Grundstellung
        P04_AnlagenDateiAnzeigen()

    End Sub

    Private Sub P04_AnlagenDateiAnzeigen()
        'Gleispläne je nach LaufIndex (Anlagen-Datei) anzeigen
        Dim MyP8Graphics As Graphics
        Dim MyTempGraphics As Graphics
        Dim Grundausr As Byte
        Dim EndAusr As Byte
        Dim xTab As Short
        Dim yTab As Short
        Dim SymbolNr As Byte

        MyP8Graphics = System.Drawing.Graphics.FromImage(PictureBox8.Image)
        'Graphics-Fläche für Symbole, Zoomstufenabhängig
        MyTempGraphics = System.Drawing.Graphics.FromImage(PlanEx_Main.GlSym_Temp(PlanEx_Main.ZoomStufe))

        ' GlSym_Temp is one scratch bitmap per zoom level. It is overwritten for each cell and
        ' must be complete before it is copied.
        For i As Byte = PlanEx_Main.Glx_Low To PlanEx_Main.Glx_High
            For j As Byte = PlanEx_Main.Gly_Low To PlanEx_Main.Gly_High

                'nur aufzeichnen mit SymbolNummer ungleich 255
                If PlanEx_Main.GlAnl_GleisSymbol(i, j) <> 255 Then
                    ' Numbered cells come from P07_StartZielGleiseKennzeichnen, which does not
                    ' call P03_SymbolDrehen. Their direction comes from the overlay chosen by
                    ' orientation.
                    If PlanEx_Main.GlAnl_StartZiel(i, j) <> 255 Then
                        'Start/Zielkennzeichnung anbringen - Gleis und Weiche
                        P07_StartZielGleiseKennzeichnen(PlanEx_Main.GlAnl_StartZiel(i, j), PlanEx_Main.GlAnl_GleisSymbol(i, j), PlanEx_Main.GlAnl_Ausrichtung(i, j))
                    Else
                        SymbolNr = PlanEx_Main.GlAnl_GleisSymbol(i, j)
                        ' Symbol 12 with orientation 1 or 3 is drawn as symbol 16. The same number
                        ' is passed to P03_SymbolDrehen.
                        If SymbolNr = 12 Then
                            If PlanEx_Main.GlAnl_Ausrichtung(i, j) = 1 Or PlanEx_Main.GlAnl_Ausrichtung(i, j) = 3 Then
                                SymbolNr = 16
                            Else
                                SymbolNr = 12
                            End If
                        End If

                        'Eintragung Basissymbole ohne Start- oder Zielmarkierung
                        MyTempGraphics.DrawImage(PlanEx_Main.GlSym_Bild(PlanEx_Main.ZoomStufe, SymbolNr, 0), 0, 0)

                        'Orientierung Symbol und Anlage noch ungleich? Drehen
                        If PlanEx_Main.Symbol_Ausrichtung <> PlanEx_Main.GlAnl_Ausrichtung(i, j) Then
                            Grundausr = PlanEx_Main.Symbol_Ausrichtung
                            EndAusr = PlanEx_Main.GlAnl_Ausrichtung(i, j)
                            PlanEx_Main.P03_SymbolDrehen(SymbolNr, Grundausr, EndAusr, PlanEx_Main.ZoomStufe)
                        End If
                    End If

                    ' Cell to pixel position: at zoom level 1 (17 px), cell (10, 4) lands at (170,
                    ' 68).
                    xTab = CShort(i * PlanEx_Main.GrPlanQua)                 'Zeilenanfang links, abs. Lage
                    yTab = CShort(j * PlanEx_Main.GrPlanQua)                 'Tabulatur absolut
                    'Bild des Gleissymbols kopieren
                    MyP8Graphics.DrawImage(PlanEx_Main.GlSym_Temp(PlanEx_Main.ZoomStufe), xTab, yTab)
                    'Markierungskennzeichen Pos. Symbolliste löschen
                    PlanEx_Main.GlAnl_Markiert(i, j) = 0
                End If

            Next j
        Next i

        MyTempGraphics.Dispose()
        MyP8Graphics.Dispose()
        PictureBox8.Refresh()

    End Sub

    Private Sub P05_AnzeigeBereichGrundst()
        'Bereich Gleispläne eindecken
        Dim MyP8Graphics As Graphics
        MyP8Graphics = System.Drawing.Graphics.FromImage(PictureBox8.Image)

        ' Same background fill as P02_EditBereichGrundst.
        For LaufIndex As Short = 0 To PlanEx_Main.GrPlanTab Step PlanEx_Main.GrPlanQua
            For LaufIndex1 As Short = 0 To PlanEx_Main.GrPlanTab Step PlanEx_Main.GrPlanQua
                'Bild Grundst. kopieren - Zeilenanfang links, Tabulatur absolut
                MyP8Graphics.DrawImage(PlanEx_Main.GlSym_Grund(PlanEx_Main.ZoomStufe), LaufIndex, LaufIndex1)
            Next LaufIndex1
        Next LaufIndex

        MyP8Graphics.Dispose()
        PictureBox8.Refresh()

    End Sub

    Private Sub P06_StartZielGleiseErmitteln()
        'Ermittlung der Start-Ziel-Gleise - Alle Gleisendpunkte
        Dim StaZiIndex As Byte           'Laufindex der Gleise (bis 51)
        Dim PruefIndex As Byte           'Laufindex Prüfung vorhandener Start-Ziel-Gleise (bis 51)
        Dim LaufIndex As Byte            'Laufindex der Endgleise (bis 100)
        Dim LaufIndex1 As Byte           'Laufindex der Tabulatur-x (bis 100)
        Dim LaufIndex2 As Byte           'Laufindex der Tabulatur-y (bis 100)
        Dim AnlIndex1 As Byte            'Anl.-Index x (bis 100)
        Dim GleisSym As Byte             'Gleissymbol in Gleisplänen
        Dim GleisAusr As Byte

        'neue Anlage - Grundstellungen
        If Mid(PlanEx_Main.Anlage_Version, 1, 6) = "PLX000" Then
            PlanEx_Main.P57_GleisTabellenGrundstellen()                                  'interne Tabellen löschen (Startziel, VorgRückm ...)
            PlanEx_Main.P55_DienstPlanLoeschen(True)                                     'Dienstplan löschen

        Else
            'bereits bestehende Anlage
            'alte Anlage vor 23.04.2017 - keine Einträge zu Gleis-Halbsignal-Richtung
            If Mid(PlanEx_Main.Anlage_Version, 1, 3) = "MTS" Then GoTo SchleifenEndeOhneStartZiele
            'Signalrichtungszuordnungen vornehmen
            For StaZiIndex = 0 To 51
                ' Directions are recomputed from the layout for every stored entry. A west-edge
                ' track runs "O", an east-edge track "W", and a signal with orientation 0 or 1
                ' runs "O".
                If PlanEx_Main.StaZi_Gleis_X(StaZiIndex) <> 255 Then
                    'Eintrag als Symbol in TabFeld vorhanden - LaufIndex als Sortierkriterium
                    LaufIndex1 = PlanEx_Main.StaZi_Gleis_X(StaZiIndex)
                    LaufIndex2 = PlanEx_Main.StaZi_Gleis_Y(StaZiIndex)
                    GleisSym = PlanEx_Main.GlAnl_GleisSymbol(LaufIndex1, LaufIndex2)
                    GleisAusr = PlanEx_Main.GlAnl_Ausrichtung(LaufIndex1, LaufIndex2)

                    Select Case GleisSym
                        Case 0, 2                               'Gleis, Prellbock
                            'Endgleis West?
                            If PlanEx_Main.GlAnl_EndGleiseWest(LaufIndex2) = LaufIndex1 Then PlanEx_Main.StaZi_GleisRicht(StaZiIndex) = "O"c
                            'Endgleis Ost?
                            If PlanEx_Main.GlAnl_EndGleiseOst(LaufIndex2) = LaufIndex1 Then PlanEx_Main.StaZi_GleisRicht(StaZiIndex) = "W"c

                        Case 3, 12                              'Block/Einfahrsignal/Ausfahrsignal
                            'nach West oder Ost gerichtet?
                            If GleisAusr = 0 Or GleisAusr = 1 Then
                                PlanEx_Main.StaZi_GleisRicht(StaZiIndex) = "O"c
                            Else
                                PlanEx_Main.StaZi_GleisRicht(StaZiIndex) = "W"c
                            End If

                    End Select

                End If
            Next StaZiIndex

            'vorhandene Start-Ziel-Gleise wieder in die Gleisanlage eintragen, dann Signalnamen prüfen
            For PruefIndex = 0 To 51
                ' Only the first occupied entry matters here. Every entry is written back into
                ' GlAnl_StartZiel, P80 and P80A run, and the jump to ab_hier skips the reset and
                ' renumbering below, so stored numbers keep their order. If no entry is occupied,
                ' the full rebuild runs.
                If PlanEx_Main.StaZi_Gleis_X(PruefIndex) <> 255 Then
                    For StaZiIndex = 0 To 51
                        If PlanEx_Main.StaZi_Gleis_X(StaZiIndex) <> 255 Then
                            LaufIndex1 = PlanEx_Main.StaZi_Gleis_X(StaZiIndex)
                            LaufIndex2 = PlanEx_Main.StaZi_Gleis_Y(StaZiIndex)
                            PlanEx_Main.GlAnl_StartZiel(LaufIndex1, LaufIndex2) = StaZiIndex
                        End If
                    Next StaZiIndex

                    'Aufruf der Prozedur zur Ermittlung der Elemente des Typs Signal mit zugehörigem Blocksignal
                    PlanEx_Main.P80_SignalDetailsErmitteln()
                    PlanEx_Main.P80A_SignalDetailBockSignal()
                    GoTo ab_hier
                End If
            Next PruefIndex
SchleifenEndeOhneStartZiele:
        End If

        'alle Elemente der Fahrstr-rel. Gleis- und Weichendaten in Gleisplänen auf 255 setzen
        'Element, das nicht unter StaZi_Gleis_X registriert sind, aber bei denen ein Wert > 0 steht
        For StaZiIndex = 0 To 51
            ' 255 marks an empty entry. The loops after ab_hier and the drawing code test X for
            ' it.
            PlanEx_Main.StaZi_Gleis_X(StaZiIndex) = 255
            PlanEx_Main.StaZi_Gleis_Y(StaZiIndex) = 255
            PlanEx_Main.StaZi_Gleis_P(StaZiIndex) = 255
            PlanEx_Main.StaZi_SchaSi_X(StaZiIndex) = 255
            PlanEx_Main.StaZi_SchaSi_Y(StaZiIndex) = 255

            'Löschung der Signalnamen einer vorigen Version
            PlanEx_Main.StaZi_Signal(StaZiIndex) = vbNullString

            'GBS-Kapitel - Grundstellung wieder herstellen
            PlanEx_Main.StaZi_GBS_Ausschluss(StaZiIndex) = False
        Next StaZiIndex

        'alle Start-Ziel-Gleisdaten löschen in der Gleisanlage
        For LaufIndex1 = 0 To 100
            For LaufIndex2 = 0 To 100
                PlanEx_Main.GlAnl_StartZiel(LaufIndex1, LaufIndex2) = 255
            Next LaufIndex2
        Next LaufIndex1

        ' Numbering restarts at 0 in a fixed order: west-edge tracks by row, then east-edge
        ' tracks, then signals row by row from left to right. With 3 west and 2 east ends, the
        ' first signal gets number 5.
        StaZiIndex = 0

        ''''End-Gleis-Ermittlung - linker Gleisrand - West
        'End-Gleise-Ermittlung West - Zuordnung der Start/Ziel--Richtung
        For LaufIndex = 0 To 100
            'linkes Endgleis? mit Abbruch, wenn StartZielIndex mehr als 51 Gleise
            If PlanEx_Main.GlAnl_EndGleiseWest(LaufIndex) <> 255 Then
                'X-Element
                AnlIndex1 = PlanEx_Main.GlAnl_EndGleiseWest(LaufIndex)
                PlanEx_Main.GlAnl_StartZiel(AnlIndex1, LaufIndex) = StaZiIndex
                'rel. Gleisdaten Gleisanlage eintragen
                PlanEx_Main.StaZi_Gleis_X(StaZiIndex) = AnlIndex1                'x-Position Symbolliste rel. Gleis
                PlanEx_Main.StaZi_Gleis_Y(StaZiIndex) = LaufIndex                'y-Position Symbolliste rel. Gleis
                PlanEx_Main.StaZi_GleisRicht(StaZiIndex) = "O"c                  'Richtung des Gleises
                'LaufIndex rel. Gleisnummern, zugehörig zu der Anlage (max. 51)
                StaZiIndex = CByte(StaZiIndex + 1)
                ' The limit is tested after the increment, so at most 52 entries (0 to 51) are
                ' made. Once the table is full, the later scans are skipped and the rest stay
                ' unnumbered.
                If StaZiIndex > 51 Then GoTo ab_hier
            End If
        Next LaufIndex

        ''''End-Gleis-Ermittlung - rechter Gleisrand - Ost
        'End-Gleise-Ermittlung Ost - Zuordnung der Start/Ziel--Richtung
        For LaufIndex = 0 To 100
            'rechtes Endgleis? mit Abbruch, wenn StartZielIndex mehr als 51 Gleise
            If PlanEx_Main.GlAnl_EndGleiseOst(LaufIndex) <> 255 Then
                'X-Element
                AnlIndex1 = PlanEx_Main.GlAnl_EndGleiseOst(LaufIndex)
                PlanEx_Main.GlAnl_StartZiel(AnlIndex1, LaufIndex) = StaZiIndex
                'rel. Gleisdaten Gleisanlage eintragen
                PlanEx_Main.StaZi_Gleis_X(StaZiIndex) = AnlIndex1                'x-Position Symbolliste rel. Gleis
                PlanEx_Main.StaZi_Gleis_Y(StaZiIndex) = LaufIndex                'y-Position Symbolliste rel. Gleis
                PlanEx_Main.StaZi_GleisRicht(StaZiIndex) = "W"c                  'Richtung des Gleises
                'LaufIndex rel. Gleisnummern, zugehörig zu der Anlage (max. 51)
                StaZiIndex = CByte(StaZiIndex + 1)
                If StaZiIndex > 51 Then GoTo ab_hier
            End If
        Next LaufIndex

        ''''Block - und Ausfahrsignale inkl. Sperrsignale ermitteln
        'Vorgehensweise: von links nach rechts und oben nach unten
        'und unter Berücksichtigung der Symbolausrichtung (links = Ausr. 0 oder 1)
        'Dabei werden nur die Symbole 3 = Blocksignal und 12 = Ausfahrsignal erfaßt und in den
        'Start/Ziel-Tabellen festgehalten
        For LaufIndex2 = 0 To 100
            ' The StartZiel = 255 test skips cells already numbered as edge tracks. A signal at
            ' the edge therefore keeps its edge-track number and direction.
            For LaufIndex1 = 0 To 100

                '''''''''''zunächst Block- und Ausfahr-Signale ermitteln
                If (PlanEx_Main.GlAnl_GleisSymbol(LaufIndex1, LaufIndex2) = 3 Or PlanEx_Main.GlAnl_GleisSymbol(LaufIndex1, LaufIndex2) = 12) _
                And PlanEx_Main.GlAnl_StartZiel(LaufIndex1, LaufIndex2) = 255 Then
                    'Eintragung in Tabelle - Endeigenschaft vorerst innerhalb einer Strecke nicht beachtet
                    PlanEx_Main.GlAnl_StartZiel(LaufIndex1, LaufIndex2) = StaZiIndex
                    'rel. Gleisdaten zur vorhanden Anlage eintragen
                    PlanEx_Main.StaZi_Gleis_X(StaZiIndex) = LaufIndex1              'x-Position Symbolliste rel. Gleis
                    PlanEx_Main.StaZi_Gleis_Y(StaZiIndex) = LaufIndex2              'y-Position Symbolliste rel. Gleis
                    'Ausrichtung? 0 oder 1 oder 2 oder 3
                    If PlanEx_Main.GlAnl_Ausrichtung(LaufIndex1, LaufIndex2) = 0 Or PlanEx_Main.GlAnl_Ausrichtung(LaufIndex1, LaufIndex2) = 1 Then
                        'Richtung West oder Ost feststellen
                        PlanEx_Main.StaZi_GleisRicht(StaZiIndex) = "O"c               'nach Ost orientiert
                    Else
                        PlanEx_Main.StaZi_GleisRicht(StaZiIndex) = "W"c               'nach West orientiert
                    End If

                    'LaufIndex rel. Gleisnummern, zugehörig zu der Anlage (max. 51)
                    StaZiIndex = CByte(StaZiIndex + 1)
                    If StaZiIndex > 51 Then GoTo ab_hier
                End If

            Next LaufIndex1
        Next LaufIndex2

        'Signalnamen eintragen, wenn leer - nach Ausfahr-, Block- oder Einfahrsignal
ab_hier:
        ' This loop stops at the first empty entry, so entries must run from 0 without a gap, as
        ' the rebuild fills them.
        For StaZiIndex = 0 To 51
            If PlanEx_Main.StaZi_Gleis_X(StaZiIndex) = 255 Then Exit For

            ' Only empty names are filled. After a rebuild every name was cleared above; on the
            ' kept-data path, stored names stay.
            If PlanEx_Main.StaZi_Signal(StaZiIndex) = vbNullString Then
                GleisSym = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.StaZi_Gleis_X(StaZiIndex), PlanEx_Main.StaZi_Gleis_Y(StaZiIndex))

                If GleisSym = 12 Then
                    PlanEx_Main.StaZi_Signal(StaZiIndex) = PlanEx_Main.SigName_A
                ElseIf GleisSym = 3 Then
                    PlanEx_Main.StaZi_Signal(StaZiIndex) = PlanEx_Main.SigName_KoA
                Else
                    ' Every symbol other than 3 and 12, such as the edge symbols 0 and 2, gets
                    ' SigName_E.
                    PlanEx_Main.StaZi_Signal(StaZiIndex) = PlanEx_Main.SigName_E
                End If
            End If
        Next StaZiIndex

        'Aufruf der Prozedur zur Ermittlung der Elemente des Typs Signal mit zugehörigem Blocksignal
        PlanEx_Main.P80_SignalDetailsErmitteln()
        PlanEx_Main.P80A_SignalDetailBockSignal()


        '''''''''''alle Pärchenzuordnungen Anlagenseite Links-Rechts eintragen
        'Vorgehensweise: Tabulatur zeilenweise durchlaufen und immer bei einem Links oder
        'Rechtssignal alle angrenzenden Gleis-Start-Ziele aufspüren
        'Gleismax wurde pro Zeile bzw. Spalte auf maximal 3 angesetzt
        Dim paar_links(2) As Byte
        Dim paar_rechts(2) As Byte
        Dim InAnzLi As Byte       'Indexwert links
        Dim InAnzRe As Byte       'Indexwert rechts

        ''Version 2.1.1.0b - erst Pärchenelement bei Rand Links rechts erkennen
        'genauso wird auch bei Prellböcken rechts verfahren, wo das Pärchen links noch eingetragen
        'wird, dieser aber rechts keine direke Verbindung hat
        'Pärchenerkennung wird links festgestellt, daß das Pärchen rechts festgehalten wird
        InAnzLi = 0
        InAnzRe = 0

        ' Rows run from Gly_Low to Gly_High inclusive. The Do loop runs its body at least once,
        ' even if Gly_High is below Gly_Low.
        LaufIndex2 = PlanEx_Main.Gly_Low
        Do                                                            'zeilenweise durchlaufen
            For LaufIndex1 = PlanEx_Main.Glx_Low To PlanEx_Main.Glx_High
                'erst wenn alle 3 im Array vorhanden sind oder Abbruch mit einem Feld frei
                If InAnzLi > 2 Or InAnzRe > 2 Then
                    'wenn alle 3*3 vorhanden von vorigen Pärchenelemten, umtragen in Pärchen-Array
                    P06A_Paerchen(paar_links, paar_rechts, InAnzLi, InAnzRe)
                End If

                'Nur Übernahme von Signalelementen Links und Rechts
                If PlanEx_Main.GlAnl_GleisSymbol(LaufIndex1, LaufIndex2) > 2 _
                And PlanEx_Main.GlAnl_GleisSymbol(LaufIndex1, LaufIndex2) < 12 Then
                    'alle angrenzende Start-Ziel-Obj. in die StartZiel-Pärchen-Tabelle übertragen
                    P06A_Paerchen(paar_links, paar_rechts, InAnzLi, InAnzRe)
                End If

                ' A numbered symbol 12 with orientation 2 or 3 goes to the left list, with
                ' orientation 0 or 1 to the right list. Cells without a number add nothing.
                If PlanEx_Main.GlAnl_GleisSymbol(LaufIndex1, LaufIndex2) = 12 Then
                    'Ausfahrsignal, links? 0 oder 1 oder 2 oder 3
                    If PlanEx_Main.GlAnl_Ausrichtung(LaufIndex1, LaufIndex2) = 2 _
                    Or PlanEx_Main.GlAnl_Ausrichtung(LaufIndex1, LaufIndex2) = 3 Then
                        'linkes Signal und existierendes Start/Ziel?
                        If PlanEx_Main.GlAnl_StartZiel(LaufIndex1, LaufIndex2) <> 255 Then
                            'Startziel in Pärchentabelle - links nach links
                            paar_links(InAnzLi) = PlanEx_Main.GlAnl_StartZiel(LaufIndex1, LaufIndex2)
                            InAnzLi = CByte(InAnzLi + 1)
                        End If
                    Else
                        'rechtes Signal, vorher vorhanden 2 von linken Signal? Quervergleich mit rechts möglich
                        'und existierendes Start/Ziel?
                        If PlanEx_Main.GlAnl_StartZiel(LaufIndex1, LaufIndex2) <> 255 Then
                            'Startziel in Pärchentabelle - links nach rechts
                            paar_rechts(InAnzRe) = PlanEx_Main.GlAnl_StartZiel(LaufIndex1, LaufIndex2)
                            InAnzRe = CByte(InAnzRe + 1)
                        End If
                    End If
                End If
            Next LaufIndex1
            'paar-Array Elemente abschließen
            If InAnzLi <> 0 Or InAnzRe <> 0 Then P06A_Paerchen(paar_links, paar_rechts, InAnzLi, InAnzRe)
            LaufIndex2 = CByte(LaufIndex2 + 1)
        Loop While LaufIndex2 < PlanEx_Main.Gly_High + 1

    End Sub

    ''' <summary>
    ''' Pairs the left and right entries crosswise and writes each pair both ways in StaZi_Gleis_P.
    ''' For example, left (7, 8, 9) with right (20, 21, 0) gives 9↔20, then 8↔21, and stops at the
    ''' empty third right slot. Two left entries pair as left 1↔right 0 and left 0↔right 1; one
    ''' pairs as left 0↔right 0.
    ''' </summary>
    Private Sub P06A_Paerchen(ByRef pl As Byte(), ByRef pr As Byte(), ByRef xpl As Byte, ByRef xpr As Byte)
        'in Pärchen-Tabelle die beiden Gleis-Start-ZielNr eintragen (1 bis 51)
        'Für die neue Codierung - Reduzierung auf ein Pärchen
        'Zuweisung: Pl links = Pr links und Pl mitte = Pr mitte und Pl unten = Pr unten
        'X auf Null setzen, da sonst bei wiederholter Behandlung zwei Einträge gleich geschrieben werden
        If pl(2) <> 0 Then
            If pr(0) <> 0 Then
                PlanEx_Main.StaZi_Gleis_P(pl(2)) = pr(0)                        'links - unten nach oben - 2>0
                PlanEx_Main.StaZi_Gleis_P(pr(0)) = pl(2)
            Else
                ' The first empty right slot ends pairing. Pairs written before it stay.
                GoTo and_nullen
            End If
            If pr(1) <> 0 Then
                PlanEx_Main.StaZi_Gleis_P(pl(1)) = pr(1)                        'mitte - mitte
                PlanEx_Main.StaZi_Gleis_P(pr(1)) = pl(1)
            Else
                GoTo and_nullen
            End If
            If pr(2) <> 0 Then
                PlanEx_Main.StaZi_Gleis_P(pl(0)) = pr(2)                        'oben - links nach unten - 0>2
                PlanEx_Main.StaZi_Gleis_P(pr(2)) = pl(0)
            Else
                GoTo and_nullen
            End If
        ElseIf pl(1) <> 0 Then
            If pr(0) <> 0 Then
                PlanEx_Main.StaZi_Gleis_P(pl(1)) = pr(0)                        'links - unten nach oben - 2>0
                PlanEx_Main.StaZi_Gleis_P(pr(0)) = pl(1)
            Else
                GoTo and_nullen
            End If
            If pr(1) <> 0 Then
                PlanEx_Main.StaZi_Gleis_P(pl(0)) = pr(1)                        'oben - links nach unten - 0>2
                PlanEx_Main.StaZi_Gleis_P(pr(1)) = pl(0)
            Else
                GoTo and_nullen
            End If
        ElseIf pl(0) <> 0 Then
            If pr(0) <> 0 Then
                PlanEx_Main.StaZi_Gleis_P(pl(0)) = pr(0)                        'links - unten nach oben - 2>0
                PlanEx_Main.StaZi_Gleis_P(pr(0)) = pl(0)
            Else
                GoTo and_nullen
            End If
        End If

and_nullen:
        ' Arrays are reference types and the counts are ByRef, so the caller's slots and counts
        ' start empty for the next group.
        pl(0) = 0                                   'für die nächste Durchlaufprüfung zurücksetzen
        pl(1) = 0
        pl(2) = 0
        pr(0) = 0
        pr(1) = 0
        pr(2) = 0
        xpl = 0
        xpr = 0

    End Sub

    ''' <summary>
    ''' Builds the numbered symbol for one start/target entry in the scratch bitmap GlSym_Temp of
    ''' the current zoom level. P04 then copies it onto the plan.
    ''' </summary>
    Private Sub P07_StartZielGleiseKennzeichnen(ByRef StartZielGleisNr As Byte, ByVal GleisSymbol As Byte, ByVal GleisAusrichtung As Byte)
        'Start-Ziel-Gleisnummer im Fahrweg der Bahnanlage eintragen
        Dim StaZiGlNr As String                         'für Formatierung der GleisNr
        Dim Lok_Grafik As Bitmap                        'Symbolgraphics des weichen Loc (Blocksymbol, Ausfahrsymbol, ...)
        Dim BoxLoti As Byte                             'Boxhöhe/breite
        Dim MyP8Graphics As Graphics
        Dim MyTempGraphics As Bitmap
        Dim Index1 As Byte
        Dim Index2 As Byte

        StaZiGlNr = StartZielGleisNr.ToString("00")         'entsprechende Gleis-Nr im Symbol einsetzen

        MyP8Graphics = System.Drawing.Graphics.FromImage(PlanEx_Main.GlSym_Temp(PlanEx_Main.ZoomStufe))
        MyP8Graphics.DrawImage(PlanEx_Main.BuGrund(PlanEx_Main.ZoomStufe, StartZielGleisNr), 0, 0)
        MyP8Graphics.Dispose()

        ' Symbols other than 3 and 12 keep only the numbered tile and are not recoloured.
        If GleisSymbol <> 3 And GleisSymbol <> 12 Then Exit Sub

        If GleisSymbol = 3 Then
            If GleisAusrichtung = 0 Or GleisAusrichtung = 1 Then
                ' ZoomStufe must be 0 to 3 here. Any other value leaves Lok_Grafik as Nothing, and
                ' GetPixel then throws.
                Select Case PlanEx_Main.ZoomStufe
                    Case 0
                        Lok_Grafik = PlanEx_Main.BockRicht12_WestOst
                        ' BoxLoti is the tile size minus one (12→11, 17→16, 35→34, 51→50), so the
                        ' loops below visit every pixel of the tile once.
                        BoxLoti = 11
                    Case 1
                        Lok_Grafik = PlanEx_Main.BockRicht17_WestOst
                        BoxLoti = 16
                    Case 2
                        Lok_Grafik = PlanEx_Main.BockRicht35_WestOst
                        BoxLoti = 34
                    Case 3
                        Lok_Grafik = PlanEx_Main.BockRicht51_WestOst
                        BoxLoti = 50
                End Select
            Else
                Select Case PlanEx_Main.ZoomStufe
                    Case 0
                        Lok_Grafik = PlanEx_Main.BockRicht12_OstWest
                        BoxLoti = 11
                    Case 1
                        Lok_Grafik = PlanEx_Main.BockRicht17_OstWest
                        BoxLoti = 16
                    Case 2
                        Lok_Grafik = PlanEx_Main.BockRicht35_OstWest
                        BoxLoti = 34
                    Case 3
                        Lok_Grafik = PlanEx_Main.BockRicht51_OstWest
                        BoxLoti = 50
                End Select
            End If
        Else
            If GleisAusrichtung = 0 Or GleisAusrichtung = 1 Then
                Select Case PlanEx_Main.ZoomStufe
                    Case 0
                        Lok_Grafik = PlanEx_Main.SigRicht12_WestOst
                        BoxLoti = 11
                    Case 1
                        Lok_Grafik = PlanEx_Main.SigRicht17_WestOst
                        BoxLoti = 16
                    Case 2
                        Lok_Grafik = PlanEx_Main.SigRicht35_WestOst
                        BoxLoti = 34
                    Case 3
                        Lok_Grafik = PlanEx_Main.SigRicht51_WestOst
                        BoxLoti = 50
                End Select
            Else
                Select Case PlanEx_Main.ZoomStufe
                    Case 0
                        Lok_Grafik = PlanEx_Main.SigRicht12_OstWest
                        BoxLoti = 11
                    Case 1
                        Lok_Grafik = PlanEx_Main.SigRicht17_OstWest
                        BoxLoti = 16
                    Case 2
                        Lok_Grafik = PlanEx_Main.SigRicht35_OstWest
                        BoxLoti = 34
                    Case 3
                        Lok_Grafik = PlanEx_Main.SigRicht51_OstWest
                        BoxLoti = 50
                End Select
            End If
        End If


        MyTempGraphics = PlanEx_Main.GlSym_Temp(PlanEx_Main.ZoomStufe)
        For Index1 = 0 To BoxLoti                                   'Spalten- Laufindex
            For Index2 = 0 To BoxLoti                               'Zeilen- Laufindex
                'Hintergrundfarbe weiß = außerhalb des signifikanten Blockbereichs
                'Umkodierung nur, wenn die Flankenfarbe Gelb schon vorhanden ist
                If Lok_Grafik.GetPixel(Index1, Index2).ToArgb <> Color.White.ToArgb _
                And MyTempGraphics.GetPixel(Index1, Index2).ToArgb = Color.Yellow.ToArgb Then
                    MyTempGraphics.SetPixel(Index1, Index2, Color.Lime)
                End If
            Next Index2
        Next Index1
        PlanEx_Main.GlSym_Temp(PlanEx_Main.ZoomStufe) = MyTempGraphics

    End Sub

End Class
