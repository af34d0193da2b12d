Option Strict Off
Option Explicit On
Partial Public Class Form33
    Inherits System.Windows.Forms.Form

    'zur Übergabe gemeinsamer Knoten- und Weichenkonflikte

    'zur Übergabe gemeinsamer Ziel- und Paßkonflikte


    ''' <summary>
    ''' The same pattern runs three times, for nodes, switches and Paßziel entries. Each pass
    ''' counts, picks the values found at every target track, removes them from each target, then
    ''' compacts the remaining entries.
    ''' </summary>
    Private Sub P26_GemeinsameZielKonflikteFeststellen(ByRef d As Byte) '(Unterprogramm 2.51)
        '----------------------------------------------------------------------------
        'Dieses Unterprogramm ermittelt für geteiltrichtungsbetriebene Knoten und Weichen
        'bei Routen mit mehr als einer Zielgleismöglichkeit, ob und ggf. welche Knoten bzw. Weichen-
        'konflikte gemeinsam bestehen. Außerdem werden ggf. gemeinsame Paßzieleinträge, welche von
        'der fahrplanmäßigen Fahrstraße genutzt werden, entfernt. Dabei wird der Index für die Knoten-
        'bzw. Weichenkonrtollpositionen um 1 erhöht. Mittels den jeweilig erhöhten Indizes werden die
        'örtlichen Indizes (i und j) bestimmt, nach welchen die Knoten - bzw. Weichen Kontrollposi-
        'tionen geprüft werden.
        '
        'Parameterübergabe: d - Index im DiPla-Feld der Strecke
        '
        'Auferufen durch:             P17_Anl_Takt_Vorber () (Unterprogramm 2.1)
        '                             P18_ALT_Fahrplan () (Unterprogramm 2.4)
        '
        'Aufgerufene Unterprogramme : P3219_AnzKnoVerwIndEinstellen()
        '                             P3205_GemKnotenIndErhoehen ()
        '                             P3217_AnzWeiVerwEinstellen()
        '                             P3215_GemWeichenIndErhoehen ()
        '                             P3216_GemPassZieIndErhoehen ()
        '
        'Lokale Variable:
        'a                          - Schleifenzähler zur Prüfung aller Paßzieleinträge mit
        '                             gleichem Wert in einer Bedingung
        'b                          - örtlicher Index 1
        'c                          - örtlicher Index 2
        'e                          - zur Vergroesserung des Zielindexbereichs (= i / j)
        'f                          - örtlicher Index 3
        'g                          - Kennzeichen für das Bedingungsfeldende des BedingungsIndex
        'h                          - Kennzeichen für das Bedingungsfeldende des zweiten
        '                             Bedingungsindex
        'i                          - Kennzeichen für das Bedingungsfeld der Knotenkonflikte
        'j                          - Kennzeichen für das Bedingungsfeld der Weichenkonflikte
        'k                          - örtlicher Index 4
        'l                          - Kennzeichen für das Bedingungsfeldende der
        '                             gemeinsamen Knotenkonfliktkontrollposition
        'm                          - Kennzeichen für das Bedingungsfeldende der Knoten-
        '                             konfliktkontrollposition
        'n                          - Kennzeichen für das Bedingungsfeldende der Paßzieleinträge
        'o                          - Kennzeichen für das Bedingungsfeldende der gemeinsamen
        '                             Weichenkonfliktkontrollposition
        '----------------------------------------------------------------------------
        Dim Hilfsinteger As Short
        Dim PassZieZaehler(51) As Byte
        Dim a As Byte
        Dim b As Short
        Dim c As Byte
        Dim e As Short
        Dim f As Byte
        Dim g As Short
        Dim h As Byte
        Dim i As Short
        Dim j As Byte
        Dim k As Short
        Dim l As Byte
        Dim m As Byte
        Dim n As Byte
        Dim o As Short
        Dim p As Short
        Dim q As Byte
        Dim r As Byte
        Dim s As Byte
        Dim t As Short
        Dim u As Short
        Dim v As Byte
        Dim w As Byte
        '
        'Vorbereitung
        AnzWeiVerw = New Byte(0) {}
        AnzWeiVerwDim = 0
        '
        For b = 0 To AnzKnoVerw_Dim
            AnzKnoVerw(b) = 0
        Next b

        For f = 0 To 7
            AnzKonflikteProZiel(f) = 0
        Next f

        For f = 0 To 7
            ' 255 ends the target track list, and at most 8 targets (0 to 7) are read.
            If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
            For c = 0 To PlanEx_Main.DiPla_DimKnoten
                If PlanEx_Main.DiPla_KonfliktKnoten(d, f, c) <> 0 Then
                    P3219_AnzKnoVerwIndEinstellen(PlanEx_Main.DiPla_KonfliktKnoten(d, f, c))
                    ' The node number itself is the index into AnzKnoVerw, so the count is kept
                    ' per node and not per slot.
                    AnzKnoVerw(PlanEx_Main.DiPla_KonfliktKnoten(d, f, c)) += 1
                End If
            Next c
        Next f
        '
        'Überprüfung, ob gemeinsame Knotenkonfliktkontrollpositionen bestehen
        e = 0
        KzGemKnotenKonflikt = False
        For b = 0 To AnzKnoVerw_Dim
            ' f still holds the number of target tracks from the loop above: the index of the
            ' first 255, or 8 when all slots are used. A node whose count equals f is listed at
            ' every target track. For example, with targets 4, 9, 255, f is 2 and only nodes
            ' counted twice are common. This relies on a node number occurring at most once per
            ' target track.
            If AnzKnoVerw(b) = f Then
                KzGemKnotenKonflikt = True
                PlanEx_Main.DiPla_GemKnotenKonflikte(d, e) = b
                ' AnzGemKnotenKonflikt is not reset in this routine, so it keeps adding up across
                ' calls.
                AnzGemKnotenKonflikt += 1
                P3205_GemKnotenIndErhoehen(e)
            Else
                ' Counts that do not match are zeroed, so afterwards only common nodes keep a
                ' nonzero count.
                AnzKnoVerw(b) = 0
            End If
        Next b
        '
        For b = 0 To e - 1 'begründet durch Erhöhung von e in P3205-GemKnotenIndErhoehen() ist e - 1 = AnzGemKnotenKonflikte
            For f = 0 To 7
                If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
                For c = 0 To PlanEx_Main.DiPla_DimKnoten
                    If PlanEx_Main.DiPla_KonfliktKnoten(d, f, c) <> 0 Then
                        If PlanEx_Main.DiPla_KonfliktKnoten(d, f, c) = _
                        PlanEx_Main.DiPla_GemKnotenKonflikte(d, b) Then
                            PlanEx_Main.DiPla_KonfliktKnoten(d, f, c) = 0
                            '(es wird nicht geprüft, ob überhaupt Einträge vorhanden sind,
                            'woraus eine Null-Konfliktkontrollposition resultiert, da an einer
                            'bestimmten Zielgleismöglichkeit nur ein gemeinsamer Konflikt
                            'vorhanden ist)
                        End If
                    End If
                Next c
            Next f
        Next b
        'Ergebung der KonfliktKnotenInd-Felder
        For f = 0 To 7
            If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
            ' b is the next free slot and c the slot being read. Nonzero entries move forward in
            ' their original order, and the vacated slot is zeroed so no entry appears twice. For
            ' example, 0, 7, 0, 9 becomes 7, 9, 0, 0 and the target's count rises by 2.
            b = 0
            For c = 0 To PlanEx_Main.DiPla_DimKnoten
                If PlanEx_Main.DiPla_KonfliktKnoten(d, f, c) <> 0 Then
                    If c <> b Then
                        PlanEx_Main.DiPla_KonfliktKnoten(d, f, b) = PlanEx_Main.DiPla_KonfliktKnoten(d, f, c)
                        PlanEx_Main.DiPla_KonfliktKnoten(d, f, c) = 0
                    End If
                    b += 1
                    ' AnzKonflikteProZiel(f) is cleared once at the start of the routine. It then
                    ' adds up the nodes, switches and Paßziel entries that remain per target track
                    ' after the common ones are removed.
                    AnzKonflikteProZiel(f) += 1
                End If
            Next c
        Next f

        '
        'Überprüfung, ob gemeinsame Weichenkonfliktkontrollpositionen bestehen
        For f = 0 To 7
            If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
            For c = 0 To PlanEx_Main.DiPla_DimWeichen
                If PlanEx_Main.DiPla_KonfliktWeichen(d, f, c) <> 0 Then
                    P3217_AnzWeiVerwEinstellen(PlanEx_Main.DiPla_KonfliktWeichen(d, f, c))
                    AnzWeiVerw(PlanEx_Main.DiPla_KonfliktWeichen(d, f, c)) += 1
                End If
            Next c
        Next f

        '
        e = 0
        KzGemWeichenKonflikt = False
        For b = 0 To AnzWeiVerwDim
            ' P3217 is called for each index before AnzWeiVerw(b) is read, the same way as in the
            ' counting loop.
            P3217_AnzWeiVerwEinstellen(b)
            ' As with the nodes, f is the number of target tracks left over from the counting loop
            ' above, so a count equal to f means the switch is listed at every target track.
            If AnzWeiVerw(b) = f Then
                KzGemWeichenKonflikt = True
                PlanEx_Main.DiPla_GemWeichenKonflikte(d, e) = b
                ' DiPla_AnzGemAltWeiKonflikte(d) is only incremented here and never reset in this
                ' routine.
                PlanEx_Main.DiPla_AnzGemAltWeiKonflikte(d) = PlanEx_Main.DiPla_AnzGemAltWeiKonflikte(d) + 1
                P3215_GemWeichenIndErhoehen(e)
            Else
                AnzWeiVerw(b) = 0
            End If
        Next b
        '
        For b = 0 To e - 1
            For f = 0 To 7
                If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
                For c = 0 To PlanEx_Main.DiPla_DimWeichen
                    If PlanEx_Main.DiPla_KonfliktWeichen(d, f, c) <> 0 Then
                        If PlanEx_Main.DiPla_KonfliktWeichen(d, f, c) = _
                        PlanEx_Main.DiPla_GemWeichenKonflikte(d, b) Then
                            ' When several target tracks list the same common switch, each match
                            ' overwrites these five attributes, so the values from the last target
                            ' track in the list remain.
                            PlanEx_Main.DiPla_GemWeiKonStat(d, b) = _
                            PlanEx_Main.DiPla_KonfliktWeiStat(d, f, c)
                            PlanEx_Main.DiPla_GemWeiKonRich(d, b) = _
                            PlanEx_Main.DiPla_KonfliktWeiRich(d, f, c)
                            PlanEx_Main.DiPla_GemWeiKonVerz(d, b) = _
                            PlanEx_Main.DiPla_KonfliktWeiVerz(d, f, c)
                            PlanEx_Main.DiPla_GemWeiKonSymb(d, b) = _
                            PlanEx_Main.DiPla_KonfliktWeiSymb(d, f, c)
                            PlanEx_Main.DiPla_GemWeiKonAusr(d, b) = _
                            PlanEx_Main.DiPla_KonfliktWeiAusr(d, f, c)
                            PlanEx_Main.DiPla_KonfliktWeichen(d, f, c) = 0
                        End If
                    End If
                Next c
            Next f
        Next b
        'Ergebung der Konflikt-Weichen-Ind-Felder
        For f = 0 To 7
            If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
            ' The six switch arrays are moved together so each slot's attributes stay with its
            ' switch. Only the switch number is zeroed at the old slot. A zero switch number is
            ' what marks a slot as empty, and the leftover attributes there are not read in this
            ' routine.
            b = 0
            For c = 0 To PlanEx_Main.DiPla_DimWeichen
                If PlanEx_Main.DiPla_KonfliktWeichen(d, f, c) <> 0 Then
                    If c <> b Then
                        PlanEx_Main.DiPla_KonfliktWeichen(d, f, b) = _
                        PlanEx_Main.DiPla_KonfliktWeichen(d, f, c)
                        PlanEx_Main.DiPla_KonfliktWeiStat(d, f, b) = _
                        PlanEx_Main.DiPla_KonfliktWeiStat(d, f, c)
                        PlanEx_Main.DiPla_KonfliktWeiRich(d, f, b) = _
                        PlanEx_Main.DiPla_KonfliktWeiRich(d, f, c)
                        PlanEx_Main.DiPla_KonfliktWeiVerz(d, f, b) = _
                        PlanEx_Main.DiPla_KonfliktWeiVerz(d, f, c)
                        PlanEx_Main.DiPla_KonfliktWeiSymb(d, f, b) = _
                        PlanEx_Main.DiPla_KonfliktWeiSymb(d, f, c)
                        PlanEx_Main.DiPla_KonfliktWeiAusr(d, f, b) = _
                        PlanEx_Main.DiPla_KonfliktWeiAusr(d, f, c)
                        PlanEx_Main.DiPla_KonfliktWeichen(d, f, c) = 0
                    End If
                    b += 1
                    AnzKonflikteProZiel(f) += 1
                End If
            Next c
        Next f
        '
        'Überprüfung, ob gemeinsame Paßziel-Einträge bestehen
        For f = 0 To 7
            If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
            For c = 0 To PlanEx_Main.DiPla_DimPassZie
                If PlanEx_Main.DiPla_KonfliktPassZie(d, f, c) <> 0 Then _
                PassZieZaehler(PlanEx_Main.DiPla_KonfliktPassZie(d, f, c)) += 1
            Next c
        Next f
        e = 0
        KzGemPassZieKonflikt = False
        For b = 0 To UBound(PassZieZaehler)
            ' f again is the number of target tracks from the counting loop above. Every value
            ' counted in PassZieZaehler, 0 to its upper bound 51, is tested.
            If PassZieZaehler(b) = f Then
                KzGemPassZieKonflikt = True
                PlanEx_Main.DiPla_GemPassZieKonflikte(d, e) = b
                ' AnzGemPassZieKonflikt is likewise not reset here and adds up across calls.
                AnzGemPassZieKonflikt += 1
                P3216_GemPassZieIndErhoehen(e)
            Else
                PassZieZaehler(b) = 0
            End If
        Next b
        '
        For b = 0 To e - 1
            For f = 0 To 7
                If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
                For c = 0 To PlanEx_Main.DiPla_DimPassZie
                    If PlanEx_Main.DiPla_KonfliktPassZie(d, f, c) <> 0 Then
                        If PlanEx_Main.DiPla_KonfliktPassZie(d, f, c) = _
                        PlanEx_Main.DiPla_GemPassZieKonflikte(d, b) Then _
                        PlanEx_Main.DiPla_KonfliktPassZie(d, f, c) = 0
                    End If
                Next c
            Next f
        Next b
        'Ergebung der KonfliktPaßZie_Ind-Felder
        For f = 0 To 7
            If PlanEx_Main.DiPla_ZielGleise(d, f) = 255 Then Exit For
            b = 0
            For c = 0 To PlanEx_Main.DiPla_DimPassZie
                If PlanEx_Main.DiPla_KonfliktPassZie(d, f, c) <> 0 Then
                    If c <> b Then
                        PlanEx_Main.DiPla_KonfliktPassZie(d, f, b) = _
                        PlanEx_Main.DiPla_KonfliktPassZie(d, f, c)
                        PlanEx_Main.DiPla_KonfliktPassZie(d, f, c) = 0
                    End If
                    b += 1
                    AnzKonflikteProZiel(f) += 1
                End If
            Next c
        Next f
        'Ende P26
    End Sub

    Private Sub P27_PrioVorkommenErmitteln() '(Unterprogramm 2.52)
        '----------------------------------------------------------------------
        'Dieses Unterprogramm ermittelt, ob vorrangig zu bedienende Fahrstraßenaufträge vorhanden sind
        '
        'Aufgerufen durch:            P18_ALT_Fahrplan () (Unterprogramm 2.4)
        '
        'Aufgerufene Unterprogramme : keine
        '
        'Lokale Variable:
        'd                          - Schleifenzähler zur Prüfung der einzelnen Aufträge
        '----------------------------------------------------------------------
        Dim d As Byte
        ' This routine only ever sets KzPrio, so a False value has to be in place before the call.
        For d = 0 To PlanEx_Main.DiPla_Index - 1
            If PlanEx_Main.DiPla_Prioritaet(d) = True Then
                PlanEx_Main.KzPrio = True
                Exit For
            End If
        Next d
        'Ende P27
    End Sub

    Private Sub P28_ErmObZweitwegRelevant(ByRef d As Byte) '(Unterprogramm 2.53)
        '----------------------------------------------------------------------
        'Dieses Unterprogramm stellt fest, ob der Zweitweg, gesetzt durch Konflikte aus dem Erstweg,
        'Einfluß auf die beabsichtigte unmittelbare Fahrstraßenfreigabe hat
        '
        'Parameterübergabe: d - Kennzeichen für den Auftrag, welcher gerade durch P18_ALT_Fahrplan()
        '                             bearbeitet wird
        '
        'Aufgerufen durch:           P18_ALT_Fahrplan () (Unterprogramm 2.4)
        '
        'Aufgerufene Unterprogramme : keine
        '
        'Lokale Variable:
        'KzKnoWeg1        - Kennzeichen für Knotenkonflike des Zweitweges
        'KzWeiWeg1        - Kennzeichen für Weichenkonflike des Zweitweges
        'KzPassZieWeg1    - Kennzeichen für Paßzieleinträge des Zweitweges
        'e                - Kennzeichen für Bedingungsfeldende des BedingungsIndex
        '----------------------------------------------------------------------
        Dim KzKnoWeg1 As Boolean
        Dim KzWeiWeg1 As Boolean
        Dim KzPassZieWeg1 As Boolean
        Dim e As Short
        Dim f As Short
        Dim g As Short
        Dim h As Short
        '
        KzKnoWeg1 = False
        KzWeiWeg1 = False
        KzPassZieWeg1 = False
        ' The flag starts as True and becomes False only when all three second-way tables are
        ' empty.
        KzZweitwegRelevant = True
        '
        For e = 0 To PlanEx_Main.DiPla_DimKnoWeg1
            ' Only target slot 0 of the second-way tables is checked, so entries at other target
            ' slots do not affect the result.
            If PlanEx_Main.DiPla_KonfliktKnoWeg1(d, 0, e) <> 0 Then KzKnoWeg1 = True
        Next e
        For e = 0 To PlanEx_Main.DiPla_DimWeichWeg1
            If PlanEx_Main.DiPla_KonfliktWeichWeg1(d, 0, e) <> 0 Then KzWeiWeg1 = True
        Next e
        For e = 0 To PlanEx_Main.DiPla_DimPassZieWeg1
            If PlanEx_Main.DiPla_KonfliktPassZieWeg1(d, 0, e) <> 0 Then KzPassZieWeg1 = True
        Next e
        'Setzen des Kennzeichens, ob Zweitwegkonflikte Einfluß auf die beabsichtigte unmit-
        'telbare Fahrstraßenfreigabe haben
        If KzKnoWeg1 = False And KzWeiWeg1 = False And KzPassZieWeg1 = False Then
            KzZweitwegRelevant = False
        Else
        End If
        'Ende P28
    End Sub

    Private Sub P29_PrioKonfliktFeststellen() '(Unterprogramm 2.54)
        '----------------------------------------------------------------------
        'Dieses Unterprogramm ermittelt, ob Konflike bei vorrangig zu bedienenden Fahrstraßenaufträgen
        'zu Fahrplantakt_Startbegiff bestehen; ist dies der Fall, so werden die Konflikte eliminiert, d.h.
        'die vorrangig bedienten Fahrstraßenaufträge müssen beendet sein
        '
        'Parameterübergabe: keine
        '
        'Aufgerufen durch:           P18_ALT_Fahrplan () (Unterprogramm 2.4)
        '
        'Aufgerufene Unterprogramme : P98_FehlerBehandlungGrundstellen ()
        '                             P99_FehlerBehandlung ()
        '
        'Lokale Variable:
        'KzPrioStartGleisKonflikt - Temporäres Feld zur Feststellung, ob ein StartGleis gerade
        '                           aktiv an der Fahrplanbearbeitung teilnimmt
        'a                        - Dient zum Abarbeiten der einzelnen Fahrstraßenaufträge
        'b                        - Dient zum Abarbeiten der einzelnen Startgleise
        'c                        - Dient zum Abarbeiten der einzelnen Zielgleise
        'd                        - Kennzeichen für das Startgleis
        'e                        - Kennzeichen für das Zielgleis
        'f                        - Kennzeichen für die Anzahl der vorrangig zu bedienenden
        '                           Fahrstraßen
        'g                        - Kennzeichen für die Anzahl der Startgleise
        '----------------------------------------------------------------------
        Dim KzPrioStartGleisKonflikt(51) As Boolean
        Dim a As Byte
        Dim b As Byte
        Dim c As Byte
        Dim d As Byte
        Dim e As Byte
        Dim f As Byte
        Dim g As Byte
        Dim h As Integer
        '
        For a = 0 To 51
            KzPrioStartGleisKonflikt(a) = False
        Next a
        For a = 0 To PlanEx_Main.DiPla_Index - 1
            If PlanEx_Main.DiPla_Prioritaet(a) = True Then
                For c = 0 To 7
                    If PlanEx_Main.DiPla_ZielGleise(a, c) = 255 Then Exit For
                    e = PlanEx_Main.DiPla_ZielGleise(a, c)
                    d = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.StaZi_Gleis_X(e), PlanEx_Main.StaZi_Gleis_Y(e))
                    ' The symbol of the target track's grid cell decides. 12 is one of the symbols
                    ' P31 treats as a straight start track. Marks are indexed by track number, so
                    ' target and start track numbers must lie between 0 and 51.
                    If d = 12 Then
                        KzPrioStartGleisKonflikt(e) = True
                    End If
                Next c
            End If
        Next a
        '
        For a = 0 To PlanEx_Main.DiPla_Index - 1
            If PlanEx_Main.DiPla_Prioritaet(a) = False Then
                If KzPrioStartGleisKonflikt(PlanEx_Main.DiPla_StartGleis(a)) = True Then
                    PlanEx_Main.DiPla_Prioritaet(a) = True
                    '
                    PlanEx_Main.P98_FehlerBehandlungGrundstellen()
                    PlanEx_Main.Fehl_Art = "H"c
                    PlanEx_Main.Fehl_Code = "H-F33-P2901"
                    ' The order number is shown counting from 1, so a = 0 appears as "1".
                    PlanEx_Main.Fehl_Inserts(0) = (a + 1).ToString
                    PlanEx_Main.Fehl_Detail = True
                    PlanEx_Main.P99_FehlerBehandlung()
                    Me.Refresh()
                    '
                End If
            End If
        Next a
        'Ende P29
    End Sub

    ''' <summary>
    ''' Symbol, Ausrichtung and Funktion are parameters that hide the form fields of the same names.
    ''' The result goes to the caller's argument, not to the field Funktion.
    ''' </summary>
    Private Sub P30_WeichenFunktionErmitteln(ByVal Symbol As Byte, ByVal Ausrichtung As Byte, _
    ByVal WegRichtung As Char, ByVal WegEingang As Char, ByVal WegAusgang As Char, _
    ByRef Funktion As Char) '(Unterprogramm 7.1)
        '----------------------------------------------------------------------
        'Dieses Unterprogramm bestimmt die Funktion einer Weiche mit Hilfe
        'der zugeführten Parameter als Suchbegriff in der WeichenlogikTabelle
        '
        'Parameterübergabe: Symbol      - Weichensymbol
        '                   Ausrichtung - Weichenausrichtung
        '                   WegRichtung  - Wegrichtung
        '                   WegEingang  - Weichenwegeingang
        '                   WegAusgang  - Weichenwegausgang
        '
        'Aufgerufen durch:           P04_Analyse_Fehlerart_und_Code () (Unterprogramm 1.3)
        '                             P05_Analyse_SG_Plan () (Unterprogramm 1.4)
        '                             P06_Initialisierung2 () (Unterprogramm 1.5)
        '                             P10_Plan_Teil2 () (Unterprogramm 1.8)
        '                             P12_Testen () (Unterprogramm 2.2)
        '                             P16_Gesamt_Weichenstellen () (Unterprogramm 2.65)
        '                             P17_Anl_Takt_Vorber () (Unterprogramm 2.1)
        '                             P18_ALT_Fahrplan () (Unterprogramm 2.4)
        '                             P31_Weich_E_Lesen () (Unterprogramm 4.2)
        '                             P33_Dunkel_Tasten () (Unterprogramm 4.4)
        '                             P36_Gegen_Totmann () (Unterprogramm 4.8)
        '                             P37_ZID_zuege () (Unterprogramm 4.9)
        '                             P38_ZID_mitte () (Unterprogramm 4.10)
        '                             P76_Soll_Ist_Vergleich () (Unterprogramm 6.4)
        '                             P102_TaEinhaltung_ErstKonf () (Unterprogramm 8.12)
        '                             P103_FAstrAnmTaZuschlagBest () (Unterprogramm 8.13)
        '
        'Aufgerufene Unterprogramme : P98_FehlerBehandlungGrundstellen ()
        '                             P99_FehlerBehandlung ()
        '
        'Lokale Variable:
        'WeichenSuch$             - Suchbegriff für den zuzuordnenden Bezeichner der Weiche
        'a                        - Dient zum weiterzählen
        'KzFehler                 - Kennzeichen dafür, das eine Fehlersituation festgestellt wurde
        '----------------------------------------------------------------------
        Dim WeichenSuch As String
        Dim a As Byte
        '
        'Vorbereitung
        WeichenSuch = "      "
        Mid(WeichenSuch, 1, 2) = Symbol.ToString("00")
        Mid(WeichenSuch, 3, 1) = CStr(Ausrichtung)
        Mid(WeichenSuch, 4, 1) = CStr(WegRichtung)
        Mid(WeichenSuch, 5, 1) = CStr(WegEingang)
        Mid(WeichenSuch, 6, 1) = CStr(WegAusgang)
        'Suchen der Bezeichner
        For a = 0 To WeichenTab_Ind - 1
            ' Only the first six characters of a row are compared, the function is its ninth
            ' character, and the first matching row wins. In a single-line If both statements
            ' after Then are conditional, so Exit Sub runs only on a match.
            If WeichenSuch = Mid(WeichenTab(a), 1, 6) Then _
            Funktion = CChar(Mid(WeichenTab(a), 9, 1)) : Exit Sub
        Next a
        '
        'Fehlerbehandlung wenn keine Funktion zugeordnet werden konnte
        PlanEx_Main.P98_FehlerBehandlungGrundstellen()
        PlanEx_Main.Fehl_Art = "A"c
        PlanEx_Main.Fehl_Code = "A-F10-P7801"
        PlanEx_Main.Fehl_Inserts(0) = WeichenSuch
        PlanEx_Main.Fehl_Detail = True
        PlanEx_Main.P99_FehlerBehandlung()
        Me.Refresh()
        '
        KzFehler = True
        '
        'Ende P30
    End Sub

    Private Sub P31_WegEingangErmitteln(ByRef w As Short, ByRef StartGleisSym As Byte, _
    ByRef StartGleisAus As Byte, ByRef WegR As Char, ByRef WegW As Char, _
    ByRef WegEingang As Char)
        '----------------------------------------------------------------------
        'Dieses Unterprogramm bestimmt den Weichenwegeingang in Abhängigkeit von der Position
        'der betrachteten Weiche innerhalb des definierten Fahrweges
        '
        'Parameterübergabe: w           - Kennzeichen für das zu bearbeitende AuswahlGleis innerhalb
        '                                der AuswahlGleisTabelle
        '
        'Aufgerufen durch:           P16_Gesamt_Weichenstellen () (Unterprogramm 2.65)
        '                             P17_Anl_Takt_Vorber () (Unterprogramm 2.1)
        '                             P18_ALT_Fahrplan () (Unterprogramm 2.4)
        '
        'Aufgerufene Unterprogramme : keine
        '
        'Lokale Variable: keine
        '----------------------------------------------------------------------
        'Ermittlung des WegEingangs
        If w = 0 Then
            ' Symbols or orientations not listed here leave WegEingang unchanged, holding whatever
            ' the caller passed in.
            Select Case StartGleisSym
                '---gerades Gleis (StartGleis)
                Case 0, 3, 12, 13, 14
                    WegEingang = "M"c
                    '---Weiche (StartGleis)---ggf unterscheiden nach der Richtung der Weiche
                Case 2
                    Select Case StartGleisAus
                        '---Linkszweigweiche
                        Case 0, 3
                            If WegR = "O" Then
                                WegEingang = "S"c
                            Else
                                WegEingang = "N"c
                            End If
                            '---Rechtszweigweiche
                        Case 1, 2
                            If WegR = "O" Then
                                WegEingang = "N"c
                            Else
                                WegEingang = "S"c
                            End If
                    End Select
            End Select
            'WegEingang für Weichen
        Else
            ' Only N and S are swapped. Any other value, for example "M", passes through
            ' unchanged.
            WegEingang = WegW
            '1. Ursache für "S" und "N" Umschaltung: Die Weichenfunktion unterscheidet sich im
            'abzweigenden Strang; die Raumweichen-Funktion unterscheidet sich im durchgehenden Gleis
            '2. Bedingung N-->S, S-->N
            Select Case WegEingang
                Case "N"c
                    WegEingang = "S"c
                Case "S"c
                    WegEingang = "N"c
            End Select
        End If
        'Ende P31
    End Sub

    Private Sub P3201_DiPla_NaechstenIndKnotenEinstellen()
        '----------------------------------------------------------------------
        'Dieses Unterprogramm erhöht den Index für die KnotenKontrollpositionen in der KonfliktTabelle
        '
        'Parameterübergabe: keine
        '
        'Aufgerufen durch:           P13_DiPlaAufbau () (Unterprogramm 2.3)
        '
        'Aufgerufene Unterprogramme : keine
        '----------------------------------------------------------------------
        '
        'Einstellen des Knotensuchindex für die DiPla_KonfliktKnoten()-Tabelle
        PlanEx_Main.DiPla_IndKnoten += 1
        ' The index rises by one per call and the bound by 5, so there is at most one resize per
        ' call. For example, bound 9 and index 10 give bound 14, with slots 10 to 14 zero. ReDim
        ' Preserve may change only the last dimension, so 100 and 7 have to match the existing
        ' bounds.
        If PlanEx_Main.DiPla_IndKnoten > PlanEx_Main.DiPla_DimKnoten Then
            PlanEx_Main.DiPla_DimKnoten += 5
            ReDim Preserve PlanEx_Main.DiPla_KonfliktKnoten(100, 7, PlanEx_Main.DiPla_DimKnoten)
        End If

    End Sub

    Private Sub P3202_DiPla_NaechstenIndKnoWeg1Einstellen()
        '----------------------------------------------------------------------
        'Dieses Unterprogramm erhöht den Index für die Knoten-Konfliktkontrollpositionen des
        'Zweitweges in der Zweitwegkonflikttabelle
        '
        'Parameterübergabe: keine
        '
        'Aufgerufen durch:           P13_DiPlaAufbau () (Unterprogramm 2.3)
        '
        'Aufgerufene Unterprogramme : keine
        '----------------------------------------------------------------------
        '
        'Einstellen des KnoWeg1-Suchindex für die Zweitwegkonflikttabelle
        PlanEx_Main.DiPla_IndKnoWeg1 += 1
        ' The same growth rule applies as for DiPla_KonfliktKnoten, and the first two bounds have
        ' to stay unchanged.
        If PlanEx_Main.DiPla_IndKnoWeg1 > PlanEx_Main.DiPla_DimKnoWeg1 Then
            PlanEx_Main.DiPla_DimKnoWeg1 += 5
            ReDim Preserve PlanEx_Main.DiPla_KonfliktKnoWeg1(100, 7, PlanEx_Main.DiPla_DimKnoWeg1)
        End If

    End Sub

    Private Sub P3203_DiPla_NaechstenIndKnoWeg2Einstellen()
        '----------------------------------------------------------------------
        'Dieses Unterprogramm erhöht den Index für die Knoten-Konfliktkontrollpositionen des
        'Ausweichweges in der Konflikttabelle
        '
        'Parameterübergabe: keine
        '
        'Aufgerufen durch:           P13_DiPlaAufbau () (Unterprogramm 2.3)
        '
        'Aufgerufene Unterprogramme : keine
        '----------------------------------------------------------------------
        '
        'Einstellen des KnoWeg2-Suchindex für die DiPla_KonfliktKnoWeg2-Tabelle
        PlanEx_Main.DiPla_IndKnoWeg2 += 1
        If PlanEx_Main.DiPla_IndKnoWeg2 > PlanEx_Main.DiPla_DimKnoWeg2 Then
            PlanEx_Main.DiPla_DimKnoWeg2 += 5 'Erhöhung in 5er Schritten
            ' As above, only the last dimension may change under ReDim Preserve.
            ReDim Preserve PlanEx_Main.DiPla_KonfliktKnoWeg2(100, 7, PlanEx_Main.DiPla_DimKnoWeg2)
        End If


    End Sub

    Private Sub P3204_Index_Kno_IndEinstellen(ByVal i As Short)
        '----------------------------------------------------------------------
        'Dieses Unterprogramm dient dazu, die Dimensionen der der jeweiligen Knoten zugeordneten Datenfelder
        '(Kno_AnzProKnoten,Kno_LoeQA_PosX,Kno_LoeQA_PosY, Kno_LoeQB_PosX, Kno_LoeQB_PosY, Kno_LoeQC_PosX,
        'Kno_LoeQC_PosY, Kno_LoeQD_PosX, Kno_LoeQD_PosY, Kno_KzFrei) zu verwalten.
        'Die Dimensionierungen dienen als Knotenkennzeichen (0 - Dim - 1)
        'und werden entsprechend ggf. erhöht
        '
        '
        '
        'Parameterübergaben:
        'i         - Kennzeichen für den Know-Index
        '
        '
        'Aufruf durch:              P19_DiPlaAu () (Unterprogramm 2.32)
        '
        'Aufgerufene Unterprogramme: keine
        '----------------------------------------------------------------------


        If i > PlanEx_Main.Kno_Dim Then
            '
            'Erhöhung der Dimension
            PlanEx_Main.Kno_Dim = i

            ' The bound grows to exactly i with no headroom, so each larger index causes another
            ' resize. For example, Kno_Dim 20 and i 23 give 23. All ten arrays are resized
            ' together and must keep the same bound, and a smaller i never shrinks them.
            ReDim Preserve PlanEx_Main.Kno_AnzProKnoten(PlanEx_Main.Kno_Dim)

            ReDim Preserve PlanEx_Main.Kno_LoeQA_PosX(PlanEx_Main.Kno_Dim)
            ReDim Preserve PlanEx_Main.Kno_LoeQA_PosY(PlanEx_Main.Kno_Dim)

            ReDim Preserve PlanEx_Main.Kno_LoeQB_PosX(PlanEx_Main.Kno_Dim)
            ReDim Preserve PlanEx_Main.Kno_LoeQB_PosY(PlanEx_Main.Kno_Dim)

            ReDim Preserve PlanEx_Main.Kno_LoeQC_PosX(PlanEx_Main.Kno_Dim)
            ReDim Preserve PlanEx_Main.Kno_LoeQC_PosY(PlanEx_Main.Kno_Dim)

            ReDim Preserve PlanEx_Main.Kno_LoeQD_PosX(PlanEx_Main.Kno_Dim)
            ReDim Preserve PlanEx_Main.Kno_LoeQD_PosY(PlanEx_Main.Kno_Dim)

            ReDim Preserve PlanEx_Main.Kno_KzFrei(PlanEx_Main.Kno_Dim)

        End If

        ' Kno_Ind is set even when no resize was needed.
        PlanEx_Main.Kno_Ind = i
        'Ende P3204
    End Sub
End Class
