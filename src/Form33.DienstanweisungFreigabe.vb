' Builds the switching contacts for one service-instruction record DA, starting from the start
' coordinates x and y. It first writes switch-off contacts for the target signals and for
' conflicting turnouts and nodes, then walks the stored route chain to write turnout and
' double-slip contacts. After that it writes contacts for the start track, a follow-on target, the
' registration route and a reset, and finally illuminates the track diagram. All data comes from
' shared tables (DiPla_, StaZi_, GlAnl_, WeiRef_, KnoRef_). Results go out through shared fields
' (SchaltSigNr, SchaltSigGleis, Kon_*) that each block fills before it calls P71_KontaktEinfuegen
' or a P7010G_KonBauenUndEinfuegen helper. B2 = 9 means one constant selector with target index 0
' and selects the second-route tables; any other B2 is the target index itself and selects the
' first-route tables.
Partial Public Class Form33
    Inherits System.Windows.Forms.Form

    'Unterprogramm für gemeinsames Freischalten mit einem Zug mit Stromabnehmer vorne und hinten
    Private Sub P7010G_DienstanweisungFreiSchalten(ByVal x As Byte, ByVal y As Byte, ByVal DA As Short, ByVal B2 As Short)

        Dim i As Short
        Dim StartGleis As Short
        Dim WeichenRichtung As Char
        Dim DKWLatNr As Short
        Dim DKWLateral As Char
        Dim WegEingang As Char
        Dim CTCZielausrichtung As Byte
        Dim CTCZielsymbol As Byte
        Dim StartSymbol As Byte
        Dim StartAusrichtung As Byte
        Dim RichtungsWechselGleis As Byte
        Dim RWGx As Byte
        Dim RWGy As Byte
        Dim kp As Short
        Dim RichtungsWechselZielGleis As Byte
        Dim Se_WendeOK As Boolean
        Dim ErstZielNr As Short
        Dim WeichenzaehlIndex As Short
        Dim x2 As Short
        Dim x3 As Short
        Dim x4 As Byte
        Dim Symbol2 As Byte
        Dim WeichenRichtung2 As Char
        Dim x5 As Byte
        Dim j As Short
        Dim x6 As Byte

        ' KOGleisNr is the control track number of the start coordinates; it is computed again
        ' from the same x and y before several of the type-X calls below.
        KOGleisNr = SteuStreck_WSGleisNr(x, y)

        '------------------Stellung der Weichen prüfen-------------------
        '--------------Ausschaltkontakte für Weichen freigeben----------
        '------------------Vorbereitungen--------------------------------

        'Normale Besetztkontakte auf Zielgleis und im Zielweg überprüfen
        'gemeinsam benutzte Weichen und zugeh. Knoten prüfen


        If B2 = 9 Then                                 'Wenn Wegweiser konstant für alle Ziele
            ' With the constant selector every table lookup below uses target index 0, and KzWeg2
            ' records that this case applies.
            ZielIndex = 0
            KzWeg2 = True
        Else                                           'Wenn mehr als ein Wegweiser
            ' Otherwise B2 itself is the target index; for example, B2 = 2 reads
            ' DiPla_ZielGleise(DA, 2) and the per-target conflict tables at [DA, 2, i].
            ZielIndex = B2
            KzWeg2 = False
        End If
        'Daten für das jeweilige Ziel aus diesem Weichenauffächerungsdatensatz auswählen
        ZielNr = DiPla_ZielGleise(DA, ZielIndex)
        ' ErstZielNr keeps the original target, because ZielNr may be replaced by the partner
        ' target below while the type-H contact still needs the original track number.
        ErstZielNr = ZielNr
        ' Each P7010G_KonBauenUndEinfuegen_TypX call in this method is preceded by setting
        ' SchaltSigNr and SchaltSigGleis to the signal it should switch off.
        SchaltSigNr = ZielRef(ZielNr)
        SchaltSigGleis = SteuStreck_WSGleisNr(StaZi_SchaSi_X(ZielNr), StaZi_SchaSi_Y(ZielNr))

        KOGleisNr = SteuStreck_WSGleisNr(x, y)                      'Koordinaten für Kontakterstellung ist letztendlich Start

        P7010G_KonBauenUndEinfuegen_TypX(False, 0)                  'Schalteranschluss vorbereiten und eintragen

        'Gleisbesetztkontakt am Zielgleis vorbereiten
        ZielGleis = DiPla_ZielGleise(DA, ZielIndex)                             'ZielGleis aus Weichenauffächerungliste
        ' Symbol 12 marks a head track; only a head-track target gets the partner handling below.
        Symbol = GlAnl_GleisSymbol(StaZi_Gleis_X(ZielGleis), StaZi_Gleis_Y(ZielGleis))

        ' A partner value of 255 means the target has no partner track, so the reversal handling
        ' is skipped.
        If Symbol = 12 And StaZi_Gleis_P(ZielNr) <> 255 Then

            ' On direction reversal the partner target's signal is switched off as well; from here
            ' on ZielNr refers to the partner.
            If DiPla_RichtUmkehr(DA) Then
                'Partnergleisnummer suchen
                'mit Hilfe des Ziels das Zielgleis suchen
                Partner_ZielNr = StaZi_Gleis_P(ZielNr)
                ZielNr = Partner_ZielNr
                SchaltSigNr = ZielRef(ZielNr)
                SchaltSigGleis = SteuStreck_WSGleisNr(StaZi_SchaSi_X(ZielNr), StaZi_SchaSi_Y(ZielNr))

                KOGleisNr = SteuStreck_WSGleisNr(x, y)                      'Koordinaten für Kontakterstellung ist letztendlich Start

                P7010G_KonBauenUndEinfuegen_TypX(False, 0)                  'Schalteranschluss vorbereiten und eintragen
            End If

            If DiPla_RichtUmkehr(DA) Then
                ' The hand-built type-H contact uses one above the original target's track number
                ' as its address; for example, track number 57 gives 58. It switches the partner
                ' signal chosen just above.
                GleisNr = GlAnl_GleisNummer(StaZi_Gleis_X(ErstZielNr), StaZi_Gleis_Y(ErstZielNr)) + 1

                Kon_ZielTyp = "M"
                Kon_Typ = "X"
                Kon_ZielNr = SchaltSigNr
                Kon_ZielAdresse = SchaltSigGleis
                Kon_KontaktAdresseTyp = "G"
                Kon_KontaktAdresse = GleisNr
                Kon_AdrInGleis = 1
                Kon_Richtung = 0
                Kon_Funktion = "H"
                Kon_Umkehr = False
                Kon_Verzoegerung = 0
                Kon_AnfangOderEnde = "A"
                Kon_Filter = ""
                Kon_Route = ""
                ' Kon_BedSchaltNr and Kon_BedValue are assigned only here in this method; the
                ' later contacts are written without this method touching them again.
                Kon_BedSchaltNr = 0
                Kon_BedValue = 0
                Kon_Signal = ""
                Kon_SigHalt = 2
                Kon_SigFahrt = 1
                P71_KontaktEinfuegen()
            End If

        End If

        'Gleisbesetztkontakt am Zielgleis+ vorbereiten
        If DiPla_ZielGleisPlus(DA) = False Then GoTo NZ1

        ' The follow-on target is always read from target slot 1, independent of ZielIndex, and
        ' its signal gets its own switch-off contact.
        ZielNr = DiPla_ZielGleise(DA, 1)
        SchaltSigNr = ZielRef(ZielNr)
        SchaltSigGleis = SteuStreck_WSGleisNr(StaZi_SchaSi_X(ZielNr), StaZi_SchaSi_Y(ZielNr))

        KOGleisNr = SteuStreck_WSGleisNr(x, y)                          'Koordinaten für Kontakterstellung

        P7010G_KonBauenUndEinfuegen_TypX(False, 0)                      'Schalteranschluss vorbereiten und eintragen

NZ1:


        ' Shared turnout conflicts: a zero entry is an empty slot, only status "R" counts, and the
        ' upper bound DiPla_AnzGemAltWeiKonflikte(DA) is inclusive.
        For i = 0 To DiPla_AnzGemAltWeiKonflikte(DA)
            If DiPla_GemWeichenKonflikte(DA, i) <> 0 Then

                If DiPla_GemWeiKonStat(DA, i) = "R" Then
                    ' VB evaluates And before Or, so a contact is built when the turnout is
                    ' counted more than once, or when the diagram is wanted without the DiPla
                    ' analogy. A turnout with count 1 therefore still qualifies when
                    ' GBS_Gewuenscht is True and GlAnl_GBS_DiPlaAnalogie is False; every conflict
                    ' loop below uses the same test.
                    If Wei_AnzProWeiche(DiPla_GemWeichenKonflikte(DA, i)) > 1 Or GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True Then
                        WeicheNr = DiPla_GemWeichenKonflikte(DA, i)
                        ' A turnout's switch-off signal comes from WeiRef_SchaZiNr, and its
                        ' control track from the WeiRef coordinates.
                        SchaltSigNr = WeiRef_SchaZiNr(WeicheNr)
                        SchaltSigGleis = SteuStreck_WSGleisNr(WeiRef_SchaZiGl_X(WeicheNr), WeiRef_SchaZiGl_Y(WeicheNr))
                        P7010G_KonBauenUndEinfuegen_TypX(False, 0)                                  'Schalteranschluss vorbereiten und eintragen

                    End If
                End If

            End If
        Next

        For i = 0 To DiPla_DimWeichen
            ' These are the conflict turnouts of the selected target only, filtered like the
            ' shared list.
            If DiPla_KonfliktWeichen(DA, ZielIndex, i) <> 0 Then

                If DiPla_KonfliktWeiStat(DA, ZielIndex, i) = "R" Then
                    If Wei_AnzProWeiche(DiPla_KonfliktWeichen(DA, ZielIndex, i)) > 1 Or GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True Then
                        WeicheNr = DiPla_KonfliktWeichen(DA, ZielIndex, i)
                        SchaltSigNr = WeiRef_SchaZiNr(WeicheNr)
                        SchaltSigGleis = SteuStreck_WSGleisNr(WeiRef_SchaZiGl_X(WeicheNr), WeiRef_SchaZiGl_Y(WeicheNr))
                        P7010G_KonBauenUndEinfuegen_TypX(False, 0)                                  'Schalteranschluss vorbereiten und eintragen

                    End If
                End If

            End If
        Next

        ' Without a second route both branches below are skipped; with one, exactly one of the
        ' Weg1 or Weg2 tables is processed.
        If DiPla_ZweitWeg(DA) = False Then GoTo nx2

        ' The constant selector uses the Weg2 tables and any other selector the Weg1 tables, both
        ' at ZielIndex.
        If B2 = 9 Then GoTo nx1               'Wenn Wegweiser konstant ist

        For i = 0 To DiPla_DimWeichWeg1
            ' Weg1 conflict entries of the selected target, with the same zero, status and count
            ' filters.
            If DiPla_KonfliktWeichWeg1(DA, ZielIndex, i) <> 0 Then

                If DiPla_KonfliktWeiStatWeg1(DA, ZielIndex, i) = "R" Then
                    If Wei_AnzProWeiche(DiPla_KonfliktWeichWeg1(DA, ZielIndex, i)) > 1 Or GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True Then
                        WeicheNr = DiPla_KonfliktWeichWeg1(DA, ZielIndex, i)
                        SchaltSigNr = WeiRef_SchaZiNr(WeicheNr)
                        SchaltSigGleis = SteuStreck_WSGleisNr(WeiRef_SchaZiGl_X(WeicheNr), WeiRef_SchaZiGl_Y(WeicheNr))
                        P7010G_KonBauenUndEinfuegen_TypX(False, 0)                                  'Schalteranschluss vorbereiten und eintragen

                    End If
                End If

            End If
        Next
        ' This jump skips the Weg2 table, so only one of the two route tables is used.
        GoTo nx2

nx1:    'Für das Ziel auf dem zweiten Weg
        For i = 0 To DiPla_DimWeichWeg2
            ' Weg2 conflict entries at ZielIndex, which is 0 in this branch.
            If DiPla_KonfliktWeichWeg2(DA, ZielIndex, i) <> 0 Then

                If DiPla_KonfliktWeiStatWeg2(DA, ZielIndex, i) = "R" Then
                    If Wei_AnzProWeiche(DiPla_KonfliktWeichWeg2(DA, ZielIndex, i)) > 1 Or GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True Then
                        WeicheNr = DiPla_KonfliktWeichWeg2(DA, ZielIndex, i)
                        SchaltSigNr = WeiRef_SchaZiNr(WeicheNr)
                        SchaltSigGleis = SteuStreck_WSGleisNr(WeiRef_SchaZiGl_X(WeicheNr), WeiRef_SchaZiGl_Y(WeicheNr))
                        P7010G_KonBauenUndEinfuegen_TypX(False, 0)                                  'Schalteranschluss vorbereiten und eintragen

                    End If
                End If

            End If
        Next

nx2:

        ' Node conflict lists carry no status column, so every nonzero node that passes the count
        ' and diagram test gets a contact built from the KnoRef tables.
        For i = 0 To DiPla_DimGemKnoten
            If DiPla_GemKnotenKonflikte(DA, i) <> 0 Then

                If Kno_AnzProKnoten(DiPla_GemKnotenKonflikte(DA, i)) > 1 Or GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True Then
                    KnotenNr = DiPla_GemKnotenKonflikte(DA, i)
                    SchaltSigNr = KnoRef_SchaZiNr(KnotenNr)
                    SchaltSigGleis = SteuStreck_WSGleisNr(KnoRef_SchaZiGl_X(KnotenNr), KnoRef_SchaZiGl_Y(KnotenNr))
                    P7010G_KonBauenUndEinfuegen_TypX(False, 0)  'Schalteranschluss vorbereiten und eintragen

                End If
            End If
        Next

        ' Conflict nodes of the selected target at ZielIndex.
        For i = 0 To DiPla_DimKnoten
            If DiPla_KonfliktKnoten(DA, ZielIndex, i) <> 0 Then

                If Kno_AnzProKnoten(DiPla_KonfliktKnoten(DA, ZielIndex, i)) > 1 Or GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True Then
                    KnotenNr = DiPla_KonfliktKnoten(DA, ZielIndex, i)
                    SchaltSigNr = KnoRef_SchaZiNr(KnotenNr)
                    SchaltSigGleis = SteuStreck_WSGleisNr(KnoRef_SchaZiGl_X(KnotenNr), KnoRef_SchaZiGl_Y(KnotenNr))
                    P7010G_KonBauenUndEinfuegen_TypX(False, 0)
                End If
            End If
        Next

        ' The second-route node tables follow the same B2 choice as the turnout tables: Weg1 when
        ' B2 is not 9, Weg2 when it is.
        If DiPla_ZweitWeg(DA) = False Then GoTo nx3        'Wenn zweiter Weg nicht vorhanden

        If B2 <> 9 Then     'Wenn für verschiedene Ziele verschiedene Wegweiser vorhanden sind
            For i = 0 To DiPla_DimKnoWeg1
                If DiPla_KonfliktKnoWeg1(DA, ZielIndex, i) <> 0 Then

                    If Kno_AnzProKnoten(DiPla_KonfliktKnoWeg1(DA, ZielIndex, i)) > 1 Or GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True Then
                        KnotenNr = DiPla_KonfliktKnoWeg1(DA, ZielIndex, i)
                        SchaltSigNr = KnoRef_SchaZiNr(KnotenNr)
                        SchaltSigGleis = SteuStreck_WSGleisNr(KnoRef_SchaZiGl_X(KnotenNr), KnoRef_SchaZiGl_Y(KnotenNr))
                        P7010G_KonBauenUndEinfuegen_TypX(False, 0)
                    End If
                End If
            Next
            ' nx4 and nx3 mark the same point, so this only skips the Weg2 node loop.
            GoTo nx4
        End If


        For i = 0 To DiPla_DimKnoWeg2
            If DiPla_KonfliktKnoWeg2(DA, ZielIndex, i) <> 0 Then

                If Kno_AnzProKnoten(DiPla_KonfliktKnoWeg2(DA, ZielIndex, i)) > 1 Or GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True Then
                    KnotenNr = DiPla_KonfliktKnoWeg2(DA, ZielIndex, i)
                    SchaltSigNr = KnoRef_SchaZiNr(KnotenNr)
                    SchaltSigGleis = SteuStreck_WSGleisNr(KnoRef_SchaZiGl_X(KnotenNr), KnoRef_SchaZiGl_Y(KnotenNr))
                    P7010G_KonBauenUndEinfuegen_TypX(False, 0)
                End If
            End If
        Next

        '--------------------------Ausschaltungskontakte stellen-------------------------------------
        '------------Weichen auf dem Zugweg ausschalten---------------------------------------------
        'Jede Fahrstrasse enthält zwei Phasen: Fahrstr.bildung und Verschluss in der 1.Phase wird
        'nur auf  unabhängig besetzte Weichen und Knoten geprüft, in der 2.Phase auf alle Weichen
        'auf dem zugehörigen Fahrweg (Ausschaltkontakt für alle Knoten des Fahrweges).

nx4:

nx3:    'Weicheneinträge in Fahrweg
        ' This walk serves varying selectors only; with the constant selector only the second
        ' route behind the separator is walked, after nx7.
        If B2 = 9 Then GoTo nx7         'Wenn Wegweiser konstant für beide Wege

        ' x5 is the route row: the first pass walks the row of the selected target, and a second
        ' pass walks row 1 when a follow-on target exists.
        x5 = ZielIndex

        Do

            'Unterprogramm für die Verwaltung der Wahlweichenstraße

            For j = 0 To DiPla_DimWeg

                ' In DiPla_Weg_X, 128 separates route segments and 255 ends the chain. Without a
                ' follow-on target the walk stops at the separator; with one, the separator entry
                ' is skipped and the walk goes on.
                If DiPla_Weg_X(DA, x5, j) = 128 And DiPla_ZielGleisPlus(DA) = False Then GoTo nx6
                If DiPla_Weg_X(DA, x5, j) = 255 Then GoTo nx6

                If DiPla_Weg_X(DA, x5, j) <> 128 Then

                    Symbol = GlAnl_GleisSymbol(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    Ausrichtung = GlAnl_Ausrichtung(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    DKWLatNr = GlAnl_DKWLatNr(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    DKWLateral = GlAnl_DKWLat(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    If DKWLateral = "A" Then DKWLateral = "R"          'Problem mit gedrehten Weichensymbolen


                    'Richtung der neuen Weichenstrasse festlegen

                    StartSymbol = GlAnl_GleisSymbol(StaZi_Gleis_X(DiPla_StartGleis(DA)), StaZi_Gleis_Y(DiPla_StartGleis(DA)))
                    ' The start track's symbol and orientation are read for each element, because
                    ' P79 combines them with the element's R value and the previous element's W
                    ' value.
                    StartAusrichtung = GlAnl_Ausrichtung(StaZi_Gleis_X(DiPla_StartGleis(DA)), StaZi_Gleis_Y(DiPla_StartGleis(DA)))
                    ' The direction into an element is the W value of the preceding chain element,
                    ' and the first element gets "M".
                    If j <> 0 Then
                        WeichenRichtung = DiPla_Weg_W(DA, x5, j - 1)
                    Else
                        WeichenRichtung = "M"
                    End If
                    ' In the follow-on row P79 receives position 1 instead of j, so no element of
                    ' that row is passed as position 0.
                    If DiPla_ZielGleisPlus(DA) = True And x5 <> 0 Then
                        Call P79_WegEingangErmitteln(1, StartSymbol, StartAusrichtung, DiPla_Weg_R(DA, x5, j), WeichenRichtung, WegEingang)
                    Else
                        Call P79_WegEingangErmitteln(j, StartSymbol, StartAusrichtung, DiPla_Weg_R(DA, x5, j), WeichenRichtung, WegEingang)
                    End If


                    ' V = "A" or "V" marks elements that get an active type-W switch-off contact;
                    ' P78 returns WeicheNr, GleisNr and Funktion for it.
                    If DiPla_Weg_V(DA, x5, j) = "A" Or DiPla_Weg_V(DA, x5, j) = "V" Then
                        Kon_ZielTyp = "G"
                        Kon_Typ = "W"

                        'Unterprogramm Weichengleisnummer ermitteln und einfügen

                        Call P78_WchGleisNrErmitteln("A", DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j), Symbol, Ausrichtung, DiPla_Weg_R(DA, x5, j), WegEingang, DiPla_Weg_W(DA, x5, j), WeicheNr, GleisNr, Funktion)
                        Kon_ZielNr = WeicheNr
                        Kon_ZielAdresse = GleisNr
                        ' The type-W helper receives Funktion from P78 after Kon_ZielNr and
                        ' Kon_ZielAdresse have been set.
                        P7010G_KonBauenUndEinfuegen_TypW(Funktion)
                        ' Symbols 9 and 10 are counted by their running turnout id from the layout
                        ' grid and all other symbols by WeicheNr; P72 receives this index.
                        If Symbol = 9 Or Symbol = 10 Then
                            WeichenzaehlIndex = GlAnl_LfdWeicheId(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                        Else
                            WeichenzaehlIndex = WeicheNr
                        End If

                        ' P72 receives the counted index together with the element's symbol,
                        ' orientation, R and W values.
                        Call P72_WeichenFahrSchemaVerwalten(DA, WeichenzaehlIndex, Symbol, Ausrichtung, DiPla_Weg_R(DA, x5, j), DiPla_Weg_W(DA, x5, j))
                    End If

                    ' A double slip (symbol 10) gets an extra lateral type-S contact only when
                    ' BS1_DKW_Laterne is set; P80 supplies its Funktion.
                    If Symbol = 10 And BS1_DKW_Laterne = True Then

                        'Schaltparameter für DKW bestimmen
                        Call P80_SchaltParameterDKW(Ausrichtung, DKWLateral, DiPla_Weg_R(DA, x5, j), WegEingang, DiPla_Weg_W(DA, x5, j), Funktion)

                        Kon_ZielTyp = "G"
                        Kon_Typ = "S"

                        GleisNr = GlAnl_GleisNummer(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                        Kon_ZielNr = DKWLatNr

                        ' Lateral offsets: orientation 0 or 3 gives +6 for L and +7 for R, and
                        ' orientation 1 or 2 the reverse. For example, GleisNr 120 with
                        ' orientation 1 and lateral "L" gives 127. Any other orientation matches
                        ' no case and leaves Kon_ZielAdresse unchanged.
                        Select Case Ausrichtung                         'ZielAdresse findet als DKW-Lateralkontakt statt
                            Case 0, 3                                                                   'Die ZielAdresse wird
                                If DKWLateral = "L" Then                                                'in Abhängigkeit von
                                    Kon_ZielAdresse = GleisNr + 6                                       'Ausrichtung des DKW und
                                Else                                                                    'Lage des Lateralkontaktes
                                    Kon_ZielAdresse = GleisNr + 7                                       'gesetzt
                                End If
                            Case 1, 2
                                If DKWLateral = "L" Then
                                    Kon_ZielAdresse = GleisNr + 7
                                Else
                                    Kon_ZielAdresse = GleisNr + 6
                                End If
                        End Select
                        Kon_KontaktAdresseTyp = "M"
                        ' The lateral contact is placed on the start's control track number.
                        Kon_KontaktAdresse = KOGleisNr
                        Kon_AdrInGleis = 1
                        Kon_Richtung = 0
                        Kon_Funktion = Funktion
                        Kon_AnfangOderEnde = "A"
                        Kon_Verzoegerung = 0
                        Kon_Umkehr = False
                        Kon_Filter = ""
                        Kon_Route = ""
                        Kon_Signal = ""
                        Kon_SigHalt = 2
                        Kon_SigFahrt = 1
                        P71_KontaktEinfuegen()

                    End If

                    ' Passive elements are handled when KzPassWeichenSchalten is set or the symbol
                    ' is 8, 9 or 11, so a double slip enters only with KzPassWeichenSchalten.
                    ' Inside, V = "P" or symbol 9 or 10 qualifies.
                    If KzPassWeichenSchalten = True Or Symbol = 8 Or Symbol = 9 Or Symbol = 11 Then

                        If DiPla_Weg_V(DA, x5, j) = "P" Or Symbol = 9 Or Symbol = 10 Then

                            Kon_ZielTyp = "G"
                            Kon_Typ = "W"

                            'Unterprogramm Weichengleisnummer ermitteln

                            Call P78_WchGleisNrErmitteln("P", DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j), Symbol, Ausrichtung, DiPla_Weg_R(DA, x5, j), WegEingang, DiPla_Weg_W(DA, x5, j), WeicheNr, GleisNr, Funktion)      'WeicheNr und GleisNr werden hier neu festgelegt und den Kon-Variablen zugewiesen
                            If Symbol = 9 Or Symbol = 10 Then
                                WeichenzaehlIndex = GlAnl_LfdWeicheId(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                            Else
                                WeichenzaehlIndex = WeicheNr
                            End If
                            ' Symbols 1, 2, 8 and 11 still pass through P78 and P72 but get no
                            ' type-W contact; for example, symbol 8 with V = "P" only updates the
                            ' scheme.
                            If Symbol <> 1 And Symbol <> 2 And Symbol <> 8 And Symbol <> 11 Then

                                Kon_ZielNr = WeicheNr
                                Kon_ZielAdresse = GleisNr
                                P7010G_KonBauenUndEinfuegen_TypW(Funktion)
                            End If
                            'Unterprogramm für die Verwaltung der Wahlweichenstraße
                            Call P72_WeichenFahrSchemaVerwalten(DA, WeichenzaehlIndex, Symbol, Ausrichtung, DiPla_Weg_R(DA, x5, j), DiPla_Weg_W(DA, x5, j))
                        End If

                    End If

                End If

            Next
nx6:
            ' Without a follow-on target there is a single pass; with one, row 1 is walked next
            ' unless x5 already was 1, so row 1 is never walked twice.
            If DiPla_ZielGleisPlus(DA) = False Then Exit Do

            If x5 = 1 Then Exit Do

            x5 = 1

        Loop

        ' A set KzFehler ends the method here, before any second-route, start, registration or
        ' reset contact is written.
        If KzFehler = True Then Exit Sub

nx7:
        '------------Weichen auf dem zweiten Zugweg für Ziele ausschalten

        If DiPla_ZweitWeg(DA) = False Then GoTo nx11    'Kein zweiter Weg vorhanden

        ' With the constant selector the second route is stored in row 0 behind the 128 separator.
        If B2 = 9 Then     'Nur für Zweitweg ausführen

            x5 = 0
            ' After the scan, x4 points at the separator. The scan starts at position 1 and needs
            ' a 128 in row 0: with elements at 0 to 3 and 128 at 4, x4 becomes 4 and the walk
            ' starts at 5.
            x4 = 0               'x5 Weg, j Kettenglied
            Do
                x4 = x4 + 1
            Loop Until DiPla_Weg_X(DA, x5, x4) = 128

            For j = x4 + 1 To DiPla_DimWeg

                ' DiPla_ZweitWeg(DA) is True inside this block, so a further 128 or a 255 ends the
                ' second route.
                If DiPla_Weg_X(DA, x5, j) = 128 And DiPla_ZweitWeg(DA) = True Then GoTo nx10
                If DiPla_Weg_X(DA, x5, j) = 255 Then GoTo nx10

                Symbol = GlAnl_GleisSymbol(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                Ausrichtung = GlAnl_Ausrichtung(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                DKWLatNr = GlAnl_DKWLatNr(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                DKWLateral = GlAnl_DKWLat(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                If DKWLateral = "A" Then DKWLateral = "R"          'Problem mit gedrehten Weichensymbolen

                'Anfangssymbol auf dem Start

                StartSymbol = GlAnl_GleisSymbol(StaZi_Gleis_X(DiPla_StartGleis(DA)), StaZi_Gleis_Y(DiPla_StartGleis(DA)))
                StartAusrichtung = GlAnl_Ausrichtung(StaZi_Gleis_X(DiPla_StartGleis(DA)), StaZi_Gleis_Y(DiPla_StartGleis(DA)))

                If j <> 0 Then
                    WeichenRichtung = DiPla_Weg_W(DA, x5, j - 1)
                Else
                    WeichenRichtung = "M"
                End If
                ' The first element after the separator is passed to P79 as position 0, with
                ' WeichenRichtung read from the separator slot; later elements pass their own j.
                If j = x4 + 1 Then                                              'Wenn als vorhergehende weiche die Zielweiche der ersten
                    'Variante vorkommt
                    Call P79_WegEingangErmitteln(0, StartSymbol, StartAusrichtung, DiPla_Weg_R(DA, x5, j), WeichenRichtung, WegEingang)

                Else                                                            'Wenn als vorhergehende weiche die letzte Weiche der Vorlaufstrasse vorkommt

                    WeichenRichtung = DiPla_Weg_W(DA, x5, j - 1)
                    Call P79_WegEingangErmitteln(j, StartSymbol, StartAusrichtung, DiPla_Weg_R(DA, x5, j), WeichenRichtung, WegEingang)

                End If


                'Ausschaltkontakte für Weichen auf dem zweiten Zugweg erstellen
                If DiPla_Weg_V(DA, x5, j) = "A" Or DiPla_Weg_V(DA, x5, j) = "V" Then
                    ' This follows the same active-contact rule as the first walk: V = "A" or "V"
                    ' gives a type-W contact and a P72 update.
                    Kon_ZielTyp = "G"
                    Kon_Typ = "W"  'Gleiskontakt

                    'Unterprogramm Weichengleisnummer ermitteln

                    Call P78_WchGleisNrErmitteln("A", DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j), Symbol, Ausrichtung, DiPla_Weg_R(DA, x5, j), WegEingang, DiPla_Weg_W(DA, x5, j), WeicheNr, GleisNr, Funktion)
                    Kon_ZielNr = WeicheNr
                    Kon_ZielAdresse = GleisNr
                    P7010G_KonBauenUndEinfuegen_TypW(Funktion)
                    If Symbol = 9 Or Symbol = 10 Then
                        WeichenzaehlIndex = GlAnl_LfdWeicheId(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    Else
                        WeichenzaehlIndex = WeicheNr
                    End If
                    Call P72_WeichenFahrSchemaVerwalten(DA, WeichenzaehlIndex, Symbol, Ausrichtung, DiPla_Weg_R(DA, x5, j), DiPla_Weg_W(DA, x5, j))
                End If

                ' The double-slip lateral contact follows the same rule as in the first walk.
                If Symbol = 10 And BS1_DKW_Laterne = True Then

                    'Schaltparameter für DKW bestimmen
                    Call P80_SchaltParameterDKW(Ausrichtung, DKWLateral, DiPla_Weg_R(DA, x5, j), WegEingang, DiPla_Weg_W(DA, x5, j), Funktion)

                    Kon_ZielTyp = "G"
                    Kon_Typ = "S"

                    GleisNr = GlAnl_GleisNummer(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    Kon_ZielNr = DKWLatNr

                    ' The offsets are the same as above; for example, GleisNr 80 with orientation
                    ' 0 and lateral "R" gives 87.
                    Select Case Ausrichtung                         'ZielAdresse findet als DKW-Lateralkontakt statt
                        Case 0, 3                                                                   'Die ZielAdresse wird
                            If DKWLateral = "L" Then                                                'in Abhängigkeit von
                                Kon_ZielAdresse = GleisNr + 6                                       'Ausrichtung des DKW und
                            Else                                                                    'Lage des Lateralkontaktes
                                Kon_ZielAdresse = GleisNr + 7                                       'gesetzt
                            End If
                        Case 1, 2
                            If DKWLateral = "L" Then
                                Kon_ZielAdresse = GleisNr + 7
                            Else
                                Kon_ZielAdresse = GleisNr + 6
                            End If
                    End Select
                    Kon_KontaktAdresseTyp = "M"
                    Kon_KontaktAdresse = KOGleisNr
                    Kon_AdrInGleis = 1
                    Kon_Richtung = 0
                    Kon_Funktion = Funktion
                    Kon_AnfangOderEnde = "A"
                    Kon_Verzoegerung = 0
                    Kon_Umkehr = False
                    Kon_Filter = ""
                    Kon_Route = ""
                    Kon_Signal = ""
                    Kon_SigHalt = 2
                    Kon_SigFahrt = 1
                    P71_KontaktEinfuegen()

                End If


                ' Passive handling mirrors the first walk, including the omitted type-W contact
                ' for symbols 1, 2, 8 and 11.
                If KzPassWeichenSchalten = True Or Symbol = 8 Or Symbol = 9 Or Symbol = 11 Then
                    If DiPla_Weg_V(DA, x5, j) = "P" Or Symbol = 9 Or Symbol = 10 Then

                        Kon_ZielTyp = "G"
                        Kon_Typ = "W"
                        'Unterprogramm Weichengleisnummer ermitteln
                        Call P78_WchGleisNrErmitteln("P", DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j), Symbol, Ausrichtung, DiPla_Weg_R(DA, x5, j), WegEingang, DiPla_Weg_W(DA, x5, j), WeicheNr, GleisNr, Funktion)      'WeicheNr und GleisNr werden hier neu festgelegt und den Kon-Variablen zugewiesen
                        If Symbol = 9 Or Symbol = 10 Then
                            WeichenzaehlIndex = GlAnl_LfdWeicheId(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                        Else
                            WeichenzaehlIndex = WeicheNr
                        End If
                        If Symbol <> 1 And Symbol <> 2 And Symbol <> 8 And Symbol <> 11 Then
                            Kon_ZielNr = WeicheNr
                            Kon_ZielAdresse = GleisNr
                            P7010G_KonBauenUndEinfuegen_TypW(Funktion)
                        End If
                        'Unterprogramm für die Verwaltung der Wahlweichenstraße
                        Call P72_WeichenFahrSchemaVerwalten(DA, WeichenzaehlIndex, Symbol, Ausrichtung, DiPla_Weg_R(DA, x5, j), DiPla_Weg_W(DA, x5, j))
                    End If
                End If
            Next
nx10:

            ' A set KzFehler stops the method before the head-track, start, registration and reset
            ' contacts are written.
            If KzFehler = True Then Exit Sub

        End If

nx11:

        'Ausschaltkontakte für Weichen relevante Knoten erstellen


        If B2 = 9 Then      'Wenn Wegweiser ist konstant (5-8)
            ' x6 selects the target whose head track may need a switch-off: slot 0 for the
            ' constant selector, slot B2 otherwise.
            x6 = 0
        Else
            x6 = B2         'Nur die Knoten der jeweiligen Weichenauffächerungsdatengruppe x9 ausschalten
        End If
        ZielGleis = DiPla_ZielGleise(DA, x6)
        Symbol = GlAnl_GleisSymbol(StaZi_Gleis_X(ZielGleis), StaZi_Gleis_Y(ZielGleis))
        CTCZielausrichtung = GlAnl_Ausrichtung(StaZi_Gleis_X(ZielGleis), StaZi_Gleis_Y(ZielGleis))

        ' Only a head-track target (symbol 12) gets this type-W contact.
        If Symbol <> 12 Then GoTo nx9

        ' Orientations 1 and 3 skip it as well, so for example a head track with orientation 0 or
        ' 2 reaches the contact.
        If CTCZielausrichtung = 1 Or CTCZielausrichtung = 3 Then GoTo nx9       'Zielpunkt im ST1 nicht als Kopfgleis ausführen

        ' A reversing instruction uses function "A" and any other instruction uses "F".
        If DiPla_RichtUmkehr(DA) = True Then
            Funktion = "A"
        Else
            Funktion = "F"
        End If

        ' The head track is addressed like a turnout, by its running turnout id and its track
        ' number.
        WeicheNr = GlAnl_LfdWeicheId(StaZi_Gleis_X(ZielGleis), StaZi_Gleis_Y(ZielGleis))
        GleisNr = GlAnl_GleisNummer(StaZi_Gleis_X(ZielGleis), StaZi_Gleis_Y(ZielGleis))

        'Kontakteinträge ausführen
        Kon_ZielTyp = "G"
        Kon_Typ = "W"
        Kon_ZielNr = WeicheNr
        Kon_ZielAdresse = GleisNr
        P7010G_KonBauenUndEinfuegen_TypW(Funktion)

nx9:    'Start ausschalten auf dem Startgleis für das Ziel


        ' WSGleisNr is the contact address of every remaining contact except the reset contact.
        WSGleisNr = SteuStreck_WSGleisNr(x, y)     'Steuerstreckengleisnummer darf nur 4 Stellen aufweisen
        'Gleisbesetztkontakt für Startgleis des Zuges
        Kon_ZielTyp = "G"
        Kon_Typ = "S"
        ' x2 and x3 are the layout coordinates of the start track, and its symbol decides where
        ' the occupancy contact lies.
        x2 = StaZi_Gleis_X(DiPla_StartGleis(DA))
        x3 = StaZi_Gleis_Y(DiPla_StartGleis(DA))

        StartSymbol = GlAnl_GleisSymbol(x2, x3)
        StartAusrichtung = GlAnl_Ausrichtung(x2, x3)

        Select Case StartSymbol
            ' For a buffer stop the address moves one element toward the neighbour, or by
            ' GlSym_AnzGlTyp(14, 0) when the neighbour is symbol 14. For example, track number 40
            ' with orientation 0 and a left neighbour that is not 14 gives 39; orientation 2 gives
            ' 41.
            Case Is = 3                                         '3=Prellbock  Kontakt zweite Stelle in Abhängigkeit von Lage
                Kon_ZielNr = DiPla_StartGleis(DA) + 1
                Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3)
                If StartAusrichtung = 0 Or StartAusrichtung = 1 Then
                    If GlAnl_GleisSymbol(x2 - 1, x3) = 14 Then
                        Kon_ZielAdresse = Kon_ZielAdresse - GlSym_AnzGlTyp(14, 0)
                    Else
                        Kon_ZielAdresse = Kon_ZielAdresse - 1
                    End If
                    StartAusrichtung = GlAnl_Ausrichtung(x2 - 1, x3)
                Else
                    If GlAnl_GleisSymbol(x2 + 1, x3) = 14 Then
                        Kon_ZielAdresse = Kon_ZielAdresse + GlSym_AnzGlTyp(14, 0)
                    Else
                        Kon_ZielAdresse = Kon_ZielAdresse + 1
                    End If
                    StartAusrichtung = GlAnl_Ausrichtung(x2 + 1, x3)
                End If
            Case Is = 12                                        '12 = Kopfgleis; Kontakt liegt auf dem zweiten Element
                Kon_ZielNr = DiPla_StartGleis(DA) + 1
                ' For a head track, orientation 0 or 2 gives track number + 2 (40 becomes 42), and
                ' other orientations use the track number itself.
                If StartAusrichtung = 0 Or StartAusrichtung = 2 Then     'Bahnsteig oben oder unten
                    Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3) + 2
                Else
                    Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3)
                End If
            Case Else                                           'Sonstiges Symbol: Kontakt mit Adresse 1
                ' In every case the contact target is the start track index + 1.
                Kon_ZielNr = DiPla_StartGleis(DA) + 1
                Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3)
        End Select
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = WSGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_Signal = ""
        ' The halt and proceed values for the start signal come from the instruction record.
        Kon_SigHalt = DiPla_SigStHalt(DA)
        Kon_SigFahrt = DiPla_SigStFahrt(DA)

        P71_KontaktEinfuegen()
        'Alternative für die Wendeschleifen
        If StartSymbol = 3 Then
            If StaZi_StopSignalNr(DiPla_StartGleis(DA)) = 0 Then
                ' Kon_ZielTyp and Kon_Typ are not reassigned here, so this contact keeps "G" and
                ' "S" from the start contact.
                Kon_ZielNr = KopfgleisZielNr
                StaZi_StopSignalNr(DiPla_StartGleis(DA)) = KopfgleisZielNr
                KopfgleisZielNr = KopfgleisZielNr + 1
            Else
                Kon_ZielNr = StaZi_StopSignalNr(DiPla_StartGleis(DA))
            End If
            Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3)
            Kon_KontaktAdresseTyp = "M"
            Kon_KontaktAdresse = WSGleisNr
            Kon_AdrInGleis = 1
            Kon_Richtung = 0
            Kon_Funktion = "F"
            Kon_AnfangOderEnde = "A"
            Kon_Verzoegerung = WendeVerzAuswahl
            Kon_Umkehr = False
            Kon_Filter = ""
            Kon_Route = ""
            Kon_Signal = ""
            ' SigFuncBock swaps the halt and proceed values from 2/1 to 1/2.
            If SigFuncBock = True Then
                Kon_SigHalt = 1
                Kon_SigFahrt = 2
            Else
                Kon_SigHalt = 2
                Kon_SigFahrt = 1
            End If

            P71_KontaktEinfuegen()

        End If

        'Unterprogramm: Wende-Sperrweichen am Selbstfahrt-Startgleis schalten in Abhängigkeit von Folgezüge

        If DA <> 0 Then

            ' Only when DA is not 0 and the start is a head track: if P88 confirms a reversal
            ' follow-up, a delayed contact targets the partner track, using that track's
            ' GlAnl_StartZiel + 1 and track number + 1.
            If StartSymbol = 12 Then

                Call P88_PruefungAufWendeFolge(DA, Se_WendeOK)

                If Se_WendeOK = True Then

                    RichtungsWechselGleis = StaZi_Gleis_P(DiPla_StartGleis(DA))
                    RWGx = StaZi_Gleis_X(RichtungsWechselGleis)
                    RWGy = StaZi_Gleis_Y(RichtungsWechselGleis)

                    ' The partner contact is written only when the start cell has a nonzero
                    ' GlAnl_Start entry.
                    If GlAnl_Start(x2, x3) <> 0 Then
                        Kon_ZielNr = GlAnl_StartZiel(RWGx, RWGy) + 1
                        Kon_ZielAdresse = GlAnl_GleisNummer(RWGx, RWGy) + 1
                        Kon_KontaktAdresseTyp = "M"
                        Kon_KontaktAdresse = WSGleisNr
                        Kon_AdrInGleis = 1
                        Kon_Richtung = 0
                        Kon_Funktion = "F"
                        Kon_AnfangOderEnde = "A"
                        Kon_Verzoegerung = WendeVerzAuswahl
                        Kon_Umkehr = False
                        Kon_Filter = ""
                        Kon_Route = ""
                        Kon_Signal = ""
                        Kon_SigHalt = 2
                        Kon_SigFahrt = 1
                        P71_KontaktEinfuegen()
                    End If
                End If
            End If
        End If

        'Gleisbesetztkontakt am Zielgleis vorbereiten
        If DiPla_ZielGleisPlus(DA) = False Then GoTo nx12

        ' With a follow-on target, target slot 0 gets an occupancy contact built like the start
        ' contact. Its target is GlAnl_StartZiel + 1 and its signal values come from the SigStFoZi
        ' fields.
        x2 = StaZi_Gleis_X(DiPla_ZielGleise(DA, 0))
        x3 = StaZi_Gleis_Y(DiPla_ZielGleise(DA, 0))

        StartSymbol = GlAnl_GleisSymbol(x2, x3)
        StartAusrichtung = GlAnl_Ausrichtung(x2, x3)
        Select Case StartSymbol
            Case Is = 3
                Kon_ZielNr = GlAnl_StartZiel(x2, x3) + 1
                Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3)
                ' A buffer stop here always shifts by exactly one, without the symbol-14 check
                ' used for the start track.
                If StartAusrichtung = 0 Or StartAusrichtung = 1 Then
                    Kon_ZielAdresse = Kon_ZielAdresse - 1
                    StartAusrichtung = GlAnl_Ausrichtung(x - 1, y)
                Else
                    Kon_ZielAdresse = Kon_ZielAdresse + 1
                    StartAusrichtung = GlAnl_Ausrichtung(x + 1, y)
                End If
            Case Is = 12
                Kon_ZielNr = GlAnl_StartZiel(x2, x3) + 1
                If StartAusrichtung = 0 Or StartAusrichtung = 2 Then
                    Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3) + 2
                Else
                    Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3)
                End If
            Case Else                                                   'Einfacher Gleiskontakt
                Kon_ZielNr = GlAnl_StartZiel(x2, x3) + 1
                Kon_ZielAdresse = GlAnl_GleisNummer(x2, x3)
        End Select
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = WSGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_Signal = ""
        Kon_SigHalt = DiPla_SigStFoZiHalt(DA)
        Kon_SigFahrt = DiPla_SigStFoZiFahrt(DA)
        P71_KontaktEinfuegen()

nx12:
        'Anmeldeweichenstasse ausschalten

        Kon_ZielTyp = "M"
        ' The registration route is switched off with target type "M", type "W", AnmeldWeicheNr
        ' and AnmeldGleisNr.
        Kon_Typ = "W"
        Kon_ZielNr = AnmeldWeicheNr
        Kon_ZielAdresse = AnmeldGleisNr
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = WSGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        P71_KontaktEinfuegen()
        'Resetkontakt einfügen

        Kon_KontaktAdresse = SteuStreck_WSGleisNr(Reset_X, Reset_Y)     'Steuerstreckengleisnummer darf nur 4 Stellen aufweisen
        ' The reset contact reuses every Kon_ field of the registration contact with only the
        ' contact address changed, so the two contacts differ only in that address.
        P71_KontaktEinfuegen()

        'Unterprogramm für das Ausleuchten eines Gleisbildes

        If GBS_Gewuenscht = False Then Exit Sub

        ' The illumination mirrors the contact walk: a varying selector walks the selected row and
        ' possibly row 1, and the constant selector walks only its second route behind the
        ' separator.
        If B2 = 9 Then GoTo nx14               'Wenn Wegweiser konstant für beide Wege


        ' x5 restarts at ZielIndex, and its final value is handed to P7089 at the end.
        x5 = ZielIndex

        Do

            'Unterprogramm für die Verwaltung der Wahlweichenstraße

            For j = 0 To DiPla_DimWeg

                If DiPla_Weg_X(DA, x5, j) = 128 And DiPla_ZielGleisPlus(DA) = False Then GoTo nx15
                If DiPla_Weg_X(DA, x5, j) = 255 Then GoTo nx15

                If DiPla_Weg_X(DA, x5, j) <> 128 Then

                    Symbol = GlAnl_GleisSymbol(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    Ausrichtung = GlAnl_Ausrichtung(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    ' kp is the element's diagram symbol, which P7088 receives together with the
                    ' entry data from P79.
                    kp = GlAnl_GBS_Symbol(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))

                    StartSymbol = GlAnl_GleisSymbol(StaZi_Gleis_X(DiPla_StartGleis(DA)), StaZi_Gleis_Y(DiPla_StartGleis(DA)))
                    StartAusrichtung = GlAnl_Ausrichtung(StaZi_Gleis_X(DiPla_StartGleis(DA)), StaZi_Gleis_Y(DiPla_StartGleis(DA)))

                    If j <> 0 Then
                        WeichenRichtung = DiPla_Weg_W(DA, x5, j - 1)
                    Else
                        WeichenRichtung = "M"
                    End If

                    ' The entry rule is the same as in the contact walk: position 1 in the
                    ' follow-on row, j otherwise.
                    If DiPla_ZielGleisPlus(DA) = True And x5 <> 0 Then
                        Call P79_WegEingangErmitteln(1, StartSymbol, StartAusrichtung, DiPla_Weg_R(DA, x5, j), WeichenRichtung, WegEingang)
                    Else
                        Call P79_WegEingangErmitteln(j, StartSymbol, StartAusrichtung, DiPla_Weg_R(DA, x5, j), WeichenRichtung, WegEingang)
                    End If

                    Call P7088_GBSAusleuchten_Passiv(DA, x5, j, StartSymbol, StartAusrichtung, kp, WeichenRichtung, WegEingang, KOGleisNr)
                End If

            Next

nx15:
            If DiPla_ZielGleisPlus(DA) = False Then Exit Do

            If x5 = 1 Then Exit Do

            x5 = 1

        Loop

        ' A set KzFehler skips the remaining illumination, including the start and target
        ' illumination.
        If KzFehler = True Then Exit Sub

nx14:

        'Zweiten Zugweg ausleuchten (wenn vorhandenen und nicht konstant)

        If DiPla_ZweitWeg(DA) = False Then GoTo nx17

        If B2 = 9 Then                                 'Wenn Zweitweg gleich konstant
            'Symbol-Koordinaten = DiPla_Weg_X
            'Ausrichtungs- Koordinaten - DiPla_Weg_Y
            'GB-Symbol-Koordinaten - DiPla_Weg_X
            'GB-Ausrichtungs Koordinaten - DiPla_Weg_Y

            x5 = 0
            ' This is the same separator scan as for the contacts, so row 0 must contain a 128.
            x4 = 0               'x5 Weg, j Kettenglied
            Do
                x4 = x4 + 1
            Loop Until DiPla_Weg_X(DA, x5, x4) = 128

            For j = x4 + 1 To DiPla_DimWeg

                If DiPla_Weg_X(DA, x5, j) = 128 And DiPla_ZweitWeg(DA) = True Then GoTo nx16
                If DiPla_Weg_X(DA, x5, j) = 255 Then GoTo nx16

                If DiPla_Weg_X(DA, x5, j) <> 128 Then

                    Symbol = GlAnl_GleisSymbol(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    Ausrichtung = GlAnl_Ausrichtung(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))
                    kp = GlAnl_GBS_Symbol(DiPla_Weg_X(DA, x5, j), DiPla_Weg_Y(DA, x5, j))

                    StartSymbol = GlAnl_GleisSymbol(StaZi_Gleis_X(DiPla_StartGleis(DA)), StaZi_Gleis_Y(DiPla_StartGleis(DA)))
                    StartAusrichtung = GlAnl_Ausrichtung(StaZi_Gleis_X(DiPla_StartGleis(DA)), StaZi_Gleis_Y(DiPla_StartGleis(DA)))

                    If j <> 0 Then
                        WeichenRichtung = DiPla_Weg_W(DA, x5, j - 1)
                    Else
                        WeichenRichtung = "M"
                    End If

                    ' x5 is 0 in this branch, so P79 always receives the chain position j.
                    If DiPla_ZielGleisPlus(DA) = True And x5 <> 0 Then
                        Call P79_WegEingangErmitteln(1, StartSymbol, StartAusrichtung, DiPla_Weg_R(DA, x5, j), WeichenRichtung, WegEingang)
                    Else
                        Call P79_WegEingangErmitteln(j, StartSymbol, StartAusrichtung, DiPla_Weg_R(DA, x5, j), WeichenRichtung, WegEingang)
                    End If


                    Call P7088_GBSAusleuchten_Passiv(DA, x5, j, StartSymbol, StartAusrichtung, kp, WeichenRichtung, WegEingang, KOGleisNr)
                End If

            Next

        End If
nx16:

' P7089 receives x5 as ZielIndex or 1 after the first walk, and 0 after the second-route walk. It
' also receives 0 when neither walk ran, because x5 starts at 0 on each call.
nx17:
        'Unterprogramm: Start und Ziel ausleuchten

        P7089_GBSAusleuchten_StartZiel(DA, x5, KOGleisNr)

    End Sub

End Class
