' Generates the contact records for control sections. P70_KontakteGenerieren first builds the
' basic-position matrix WeichenGrundSt_SKM from the switch tracks. It then walks every cell of the
' SteuStreck grid, dispatches by section type and condition type, and afterwards runs the signal,
' priority, speed, sound, GBS and output steps in a fixed order. Each contact is staged in the
' shared Kon_* fields and committed by P71_KontaktEinfuegen, so every field a contact needs must
' be set before that call. The P68 helpers grow the GBS step arrays and test start/target track
' pairs against the exclusion and timetable lists.
Partial Public Class Form33
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"


#End Region

#Region "Globale Stellhebel oder Bahnsteigschalter: Kontakt Zusatzadresse eintragen"

    ''' <summary>
    ''' Advances the shared index and, once it passes the current upper bound, grows all eight
    ''' parallel GBS_WeiStep arrays by five slots together while keeping their contents, so each
    ''' array can be indexed with GBS_WeiStep_Ind; e.g. index 10 with bound 10 becomes 11 and the
    ''' bound becomes 15.
    ''' </summary>
    Private Sub P68B_GBS_WeiStep_IndErhoehen()

        GBS_WeiStep_Ind = GBS_WeiStep_Ind + 1
        If GBS_WeiStep_Ind > GBS_WeiStep_Dim Then
            GBS_WeiStep_Dim = GBS_WeiStep_Dim + 5
            ReDim Preserve GBS_WeiStep_X(GBS_WeiStep_Dim)
            ReDim Preserve GBS_WeiStep_Y(GBS_WeiStep_Dim)
            ReDim Preserve GBS_WeiStep_N(GBS_WeiStep_Dim)
            ReDim Preserve GBS_WeiStep_M(GBS_WeiStep_Dim)
            ReDim Preserve GBS_WeiStep_S(GBS_WeiStep_Dim)
            ReDim Preserve GBS_WeiStep_V(GBS_WeiStep_Dim)
            ReDim Preserve GBS_WeiStep_W(GBS_WeiStep_Dim)
            ReDim Preserve GBS_WeiStep_R(GBS_WeiStep_Dim)
        End If
    End Sub
#End Region

#Region "Weichenstr‰ssen: Ausschl¸sse pr¸fen"

    ''' <summary>
    ''' Sets KzAusschluss to True only if the exact pair start s / target z appears as one entry of
    ''' the AllgWeiAus lists; an empty list or no match leaves it False. The ByRef flag is reset
    ''' first so a value left over from the caller never survives.
    ''' </summary>
    Private Sub P68C_WeichenstrassenAusschlussPruefen(ByVal s As Byte, ByVal z As Byte, ByRef KzAusschluss As Boolean)
        Dim j As Byte
        KzAusschluss = False
        ''       Abfrage on ¸berhaupt schon eitr‰ge in der TilTab stehen
        If AllgWeiAus_Ind = 0 Then Exit Sub
        ''       suchen nach einem Start und zielt¸pl welcher nicht zul‰ssig ist
        For j = 0 To AllgWeiAus_Ind - 1
            If AllgWeiAusStart(j) = s And AllgWeiAusZiel(j) = z Then
                KzAusschluss = True
                Exit Sub
            End If
        Next j
    End Sub

#End Region

#Region "Weichenstr‰ssen: Dienstpl‰ne - Analogie pr¸fen"

    ''' <summary>
    ''' Works the other way round from P68C: the flag only stays False if some timetable entry with
    ''' start track s lists z in any of its eight target slots. Otherwise, including when there are
    ''' no timetable entries, the sub falls through and sets it True.
    ''' </summary>
    Private Sub P68D_WeichenstrassenDienstplanAnalogie(ByVal s As Byte, ByVal z As Byte, ByRef KzAusschluss As Boolean)
        Dim j, k As Byte
        KzAusschluss = False
        ''   suchen nach einem Start und zielt¸pl welcher in eitnr Dienstplan strae vorkommt
        '       unabh‰ngig ob start und ziel zusammengeh‰ren
        '       wenn dies der fall ist dann soll keine strae angelegt werden
        For j = 0 To DiPla_Index - 1

            If DiPla_StartGleis(j) = s Then
                For k = 0 To 7
                    If DiPla_ZielGleise(j, k) = z Then
                        ' A match returns with the flag still False, so a route for this pair is
                        ' allowed.
                        Exit Sub
                    End If
                Next k
            End If

        Next j
        KzAusschluss = True
    End Sub

#End Region

#Region "Steuerstrecken Laden und Kontakte generieren"

    Private Sub P70_KontakteGenerieren()
        Dim i As Short

        '' Grundstellung-Matrix belegen, aus der Grundstellung der Weichengleise
        For i = 0 To WeiGleisNrDim
            ' The first pass finds the highest switch track number; the bound can only grow, since
            ' it starts from its current value.
            If WeiGleisNr(i) <> 0 Then
                If WeiGleisNr(i) > WeiGruSt_SKM_Dim Then
                    WeiGruSt_SKM_Dim = WeiGleisNr(i)
                End If
            End If
        Next i
        ' ReDim without Preserve empties the matrix, so markings from earlier runs are dropped
        ' before it is refilled.
        ReDim WeichenGrundSt_SKM(WeiGruSt_SKM_Dim)

        For i = 0 To WeiGleisNrDim
            If WeiGleisNr(i) <> 0 Then
                ' Because the matrix was just emptied, an entry is "F" here only if an earlier
                ' switch track with the same number set it; that "F" then wins over later basic
                ' positions for the same track.
                If WeichenGrundSt_SKM(WeiGleisNr(i)) <> "F" Then
                    WeichenGrundSt_SKM(WeiGleisNr(i)) = WeiGleisGrust(i)
                End If
            End If
        Next i

        'weichenstrassen k¸nnen auch ¸ber plangleise laufen
        WeichenGrundSt_SKM(SteuStreck_WSGleisNr(1, 2)) = "X"

        '' Aktuelle Start-Liste erzeugen, um Start/Ziel-Kontakte anzulegen
        Tak_Index = 0
        ' StX and StY are shared fields, not locals; each grid cell is dispatched by its section
        ' type, and cells of any other type produce nothing.
        For StX = 0 To SteuStr_X_High
            For StY = 0 To SteuStr_Y_High
                Select Case SteuStreck_Typ(StX, StY)
                    Case "A" : P7010_AllgemeineSteuerstrecken(StX, StY)
                    Case "G" : P7080_GBSSteuerstrecken(StX, StY)
                    Case "W" : P7085_GBSSteuerstreckenTeil2(StX, StY)
                    Case Else
                End Select
            Next StY
        Next StX
        ' The follow-up steps run only after every section has produced its contacts. Priority
        ' handling runs only when KzPrio is set and GBS resource release only when GBS_Gewuenscht
        ' is set, and output comes last.
        P7020_StreckenSignaleStellen()
        If KzPrio = True Then P7030_PrioAktivierungDeaktivierung()
        P7040_ResourcenFreigeben()
        P7050_StartSignalUndSchaltauto()
        P7060_StreckenGeschwindigkeiten()
        P7065_SignalFolgeGeschwindigkeiten()
        P7070_SoundKontakte()
        If GBS_Gewuenscht = True Then P7092_GBS_ResourcenFreigeben()
        P7099_KontakteAusgeben()
    End Sub

#End Region


#Region "Kontakte generieren f¸r verschiedene Bedingungsarten"

    Private Sub P7010_AllgemeineSteuerstrecken(ByVal x As Byte, ByVal y As Byte)

        ' The condition type and both values are copied into shared fields before dispatching.
        ' Unknown condition letters create no contacts, while F, V and Z all go to the same target
        ' handler.
        BedArt = SteuStreck_BedArt(x, y)
        BedValue1 = SteuStreck_BedValue1(x, y)
        BedValue2 = SteuStreck_BedValue2(x, y)

        Select Case BedArt
            Case "A" : P7010A_AnmeldungUndAbmeldung(x, y, BedValue1, BedValue2)
            Case "K" : P7010K_BedingungKnoten(x, y, BedValue1, BedValue2)
            Case "P" : P7010P_BedingungPrioritaet(x, y, BedValue1, BedValue2)
            Case "Q" : P7010Q_PrioWeichenGrundstellung(x, y, BedValue1, BedValue2)
            Case "S" : P7010S_SchalterSignale(x, y, BedValue1, BedValue2)
            Case "W" : P7010W_BedingungWeichen(x, y, BedValue1, BedValue2)
            Case "F", "V", "Z" : P7010Z_BedingungZiele(x, y, BedValue1, BedValue2)
            Case "G" : P7010G_DienstanweisungFreiSchalten(x, y, BedValue1, BedValue2)
        End Select
    End Sub

    '       Anmeldung und Abmeldung
    Private Sub P7010A_AnmeldungUndAbmeldung(ByVal x As Byte, ByVal y As Byte, ByVal DA As Short, ByVal B2 As Short)

        ' DA indexes the timetable entries (DiPla_*). The sub emits registration contacts, an
        ' optional GBS signal contact, deregistration contacts and, for priority entries, a
        ' further pair that throws the priority switch to its opposite position and later back.
        Dim sg As Byte
        Dim sz As Byte
        Dim sup As Byte
        Dim vgx As Byte
        Dim vgy As Char
        Dim u As Byte
        Dim k As Byte
        Dim ar As Byte
        Dim g As Short
        Dim vg As Short
        Dim svs As Byte

        ' The switch's track and number become the target of every contact below until the
        ' priority part replaces them.
        WSGleisNr = SteuStreck_WSGleisNr(x, y)
        WSWeicheNr = SteuStreck_WSWeicheNr(x, y)

        'daten f¸r kontaktadressen und startadresse merken
        AnmeldGleisNr = WSGleisNr
        AnmeldWeicheNr = WSWeicheNr

        ' The start track comes from the timetable entry; its grid position supplies symbol,
        ' alignment and track number.
        StartZielGleis = DiPla_StartGleis(DA)
        sg = StaZi_Gleis_X(StartZielGleis)
        sz = StaZi_Gleis_Y(StartZielGleis)
        GleisSymbol = GlAnl_GleisSymbol(sg, sz)
        GleisAusr = GlAnl_Ausrichtung(sg, sz)
        StartGleisNr = GlAnl_GleisNummer(sg, sz)

        '   vorg‰nger bestimmen
        If GleisSymbol = 3 Then         '   Weiche
            ' For symbol 3 the preceding track is the left neighbour when alignment is 0 or 1,
            ' otherwise the right one. A neighbour of symbol 14 spans GlSym_AnzGlTyp(14, 0) track
            ' numbers, so with start 40 on the left and a count of 3, vg is 37 instead of 39.
            If GleisAusr = 0 Or GleisAusr = 1 Then
                sup = GlAnl_GleisSymbol(sg - 1, sz)
                If sup = 14 Then
                    vg = StartGleisNr - GlSym_AnzGlTyp(14, 0)
                    vgx = sg - GlSym_AnzGlTyp(14, 0)
                Else
                    vg = StartGleisNr - 1
                    vgx = sg - 1
                End If
                svs = GlAnl_Ausrichtung(sg - 1, sz)
            Else
                sup = GlAnl_GleisSymbol(sg + 1, sz)
                If sup = 14 Then
                    vg = StartGleisNr + GlSym_AnzGlTyp(14, 0)
                    vgx = sg + GlSym_AnzGlTyp(14, 0)
                Else
                    vg = StartGleisNr + 1
                    vgx = sg + 1
                End If
                svs = GlAnl_Ausrichtung(sg + 1, sz)
            End If
        Else
            ' Other symbols have no predecessor; vg and svs are only read in the symbol 3 branches
            ' below.
            vg = 0
            svs = 0
        End If

        '       Filter-/Routenstellen pr¸fen
        P93_FilterTabAufbereiten(DA, u)

        '       KontaktADRESSEN berechnen und Kontakt generieren
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr

        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        ' One contact is made per FilterTab entry up to the first "*END*". An "*END*" at position
        ' 0 still yields a single contact with empty filter and route, while a later one stops the
        ' loop before creating anything; e.g. two entries followed by "*END*" give two contacts.
        For g = 0 To FilterTabDim

            '               Abbruch bei End-Pr¸fung
            If FilterTab(g) = "*END*" And g <> 0 Then Exit For

            '               Start
            P74_KontaktAdrStartGleis("A", "S", DA, sg, sz, GleisSymbol, GleisAusr, StartGleisNr, AdrInGleis, Richtung)
            ' The registration direction is kept in ar for the priority contact further down.
            ar = Richtung
            ' An error from the address calculation abandons the whole sub, so no later contacts
            ' for this entry are generated.
            If KzFehler = True Then Exit Sub


            Kon_KontaktAdresseTyp = "G"
            ' For symbol 12 in alignment 0 or 2 the contact sits two track numbers further on,
            ' e.g. start track 20 gives address 22.
            If GleisSymbol = 12 And (GleisAusr = 0 Or GleisAusr = 2) Then
                Kon_KontaktAdresse = StartGleisNr + 2
            Else
                Kon_KontaktAdresse = StartGleisNr
            End If
            Kon_AdrInGleis = AdrInGleis
            Kon_Richtung = Richtung
            Kon_Funktion = "A"
            Kon_AnfangOderEnde = "A"
            Kon_Verzoegerung = DiPla_Verzoegerung(DA)
            Kon_Umkehr = DiPla_RichtUmkehr(DA)
            ' The entry becomes a route or a filter depending on the timetable entry; the other
            ' field is cleared so nothing from the previous contact carries over.
            If DiPla_RoutenFilter(DA) = True Then
                If FilterTab(g) = "*END*" Then
                    Kon_Route = ""
                Else
                    Kon_Route = FilterTab(g)
                End If
                Kon_Filter = ""
            Else
                If FilterTab(g) = "*END*" Then
                    Kon_Filter = ""
                Else
                    Kon_Filter = FilterTab(g)
                End If
                Kon_Route = ""
            End If
            ' After each insert the switch's own track is marked "F" in the basic-position matrix,
            ' so WSGleisNr must lie within that matrix's bound.
            P71_KontaktEinfuegen()

            'gleismarker aufheben
            WeichenGrundSt_SKM(Kon_ZielAdresse) = "F"

            '               Abbruch bei kein Filter/Route vorhanden
            If FilterTab(g) = "*END*" Then Exit For
        Next g


        '   Bei Globaler Stellhebel wird hier das Kontaktpaar f¸r St Signal eingerichtet.
        If GBS_Gewuenscht = False Or GleisSymbol = 3 Or GleisSymbol = 12 Then
        Else
            ' Only in GBS setups whose start track is not symbol 3 or 12: a type B contact for the
            ' start signal is placed on the start track with function 3 and made conditional on
            ' GBS_SigNr(1) with value 3.
            SigLfdNr = GBS_SigNr(GlAnl_GBS_Symbol(StaZi_Gleis_X(StartZielGleis), StaZi_Gleis_Y(StartZielGleis)))            '111128
            Kon_ZielTyp = "M"
            Kon_Typ = "B"
            Kon_ZielNr = SigLfdNr
            Kon_ZielAdresse = GBS_GleisNr(StaZi_GBS_Start(StartZielGleis))
            Kon_KontaktAdresseTyp = "G"
            Kon_KontaktAdresse = StartGleisNr
            Kon_Funktion = "3"
            Kon_Umkehr = False
            Kon_Verzoegerung = 0
            Kon_AnfangOderEnde = "A"
            Kon_Filter = ""
            Kon_Route = ""
            Kon_BedSchaltNr = GBS_SigNr(1)
            Kon_BedValue = 3
            P71_KontaktEinfuegen()
        End If

        '       KontaktADRESSEN berechnen und Kontakt generieren
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr

        ' Condition fields are reset here and stay 0 for all remaining contacts, including the
        ' priority ones.
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        For g = 0 To FilterTabDim

            '               Abbruch bei End-Pr¸fung
            If FilterTab(g) = "*END*" And g <> 0 Then Exit For

            '               Start
            '       abmeldung erfolgt auf gleis vorgl¸ste
            If GleisSymbol = 3 Then
                ' For a symbol 3 start, deregistration is computed on the preceding track, using
                ' the neighbour's symbol, alignment and number found above.
                P74_KontaktAdrStartGleis("C", "E", DA, sg, sz, sup, svs, vg, AdrInGleis, Richtung)
            Else
                P74_KontaktAdrStartGleis("B", "E", DA, sg, sz, GleisSymbol, GleisAusr, StartGleisNr, AdrInGleis, Richtung)
            End If

            'abtasten vorgleis marker f¸r aufl˛sung Ende oder Segment
            k = Richtung

            ' k keeps the direction of the last deregistration contact for the priority release
            ' contacts at the end.
            If KzFehler = True Then Exit Sub
            Select Case GleisSymbol
                Case 3 : Kon_KontaktAdresse = vg
                Case 12
                    If GleisAusr = 0 Or GleisAusr = 2 Then
                        Kon_KontaktAdresse = StartGleisNr + 2
                    Else
                        Kon_KontaktAdresse = StartGleisNr
                    End If
                Case Else : Kon_KontaktAdresse = StartGleisNr
            End Select
            'abtasten startmarker(Blockmarker) f¸rr deaktivierung beim aufl˛sen
            If Richtung = 0 Then
                ' The end contact is shifted two positions depending on direction, e.g. position 5
                ' gives 3 for direction 0 and 7 otherwise. Kon_KontaktAdresseTyp is not set in
                ' this loop and keeps "G" from above.
                Kon_AdrInGleis = AdrInGleis - 2
            Else
                Kon_AdrInGleis = AdrInGleis + 2
            End If
            Kon_Richtung = Richtung
            Kon_Funktion = "F"
            Kon_AnfangOderEnde = "E"
            Kon_Verzoegerung = 0
            Kon_Umkehr = False
            If DiPla_RoutenFilter(DA) = True Then
                If FilterTab(g) = "*END*" Then
                    Kon_Route = ""
                Else
                    Kon_Route = FilterTab(g)
                End If
                Kon_Filter = ""
            Else
                If FilterTab(g) = "*END*" Then
                    Kon_Filter = ""
                Else
                    Kon_Filter = FilterTab(g)
                End If
                Kon_Route = ""
            End If
            P71_KontaktEinfuegen()

            '               Abbruch bei kein Filter/Route vorhanden
            If FilterTab(g) = "*END*" Then Exit For
        Next g

        '       Prioritaets-freigabe-Kontakte
        If DiPla_Prioritaet(DA) = False Then Exit Sub

        'werte holen
        WSGleisNr = SteuStreck_WSGleisNr(PrioWeiche_X(DA), PrioWeiche_Y(DA))
        WSWeicheNr = SteuStreck_WSWeicheNr(PrioWeiche_X(DA), PrioWeiche_Y(DA))
        ' The priority switch is found through PrioWeiche_X/Y of the entry, and vgy becomes the
        ' opposite of its basic position, with A and F swapping. Any other basic position leaves
        ' vgy at its default Char.
        Select Case SteuStreck_BedGrust(PrioWeiche_X(DA), PrioWeiche_Y(DA))
            Case "A" : vgy = "F"
            Case "F" : vgy = "A"
        End Select

        '               Kontakt-Ziel setzen f¸r Prio-weichengstr : Weiche (Anmeldung)
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr

        ' These registration contacts set the priority switch to the opposite position. Unlike the
        ' first loop, the address is always StartGleisNr and the direction is ar rather than this
        ' call's Richtung.
        For g = 0 To FilterTabDim

            '               Abbruch bei End-Pr¸fung
            If FilterTab(g) = "*END*" And g <> 0 Then Exit For

            '               start fester grundst.weiche / anmelde gleis
            P74_KontaktAdrStartGleis("A", "S", DA, sg, sz, GleisSymbol, GleisAusr, StartGleisNr, AdrInGleis, Richtung)
            If KzFehler = True Then Exit Sub

            Kon_KontaktAdresseTyp = "G"
            Kon_KontaktAdresse = StartGleisNr
            Kon_AdrInGleis = AdrInGleis
            Kon_Richtung = ar
            Kon_Funktion = vgy         'gegenteilgest.weiche
            Kon_AnfangOderEnde = "A"
            Kon_Verzoegerung = DiPla_Verzoegerung(DA)
            Kon_Umkehr = DiPla_RichtUmkehr(DA)

            If DiPla_RoutenFilter(DA) = True Then
                If FilterTab(g) = "*END*" Then
                    Kon_Route = ""
                Else
                    Kon_Route = FilterTab(g)
                End If
                Kon_Filter = ""
            Else
                If FilterTab(g) = "*END*" Then
                    Kon_Filter = ""
                Else
                    Kon_Filter = FilterTab(g)
                End If
                Kon_Route = ""
            End If
            P71_KontaktEinfuegen()

            '               Abbruch bei kein Filter/Route vorhanden
            If FilterTab(g) = "*END*" Then Exit For
        Next g

        '               KontaktADRESSEN berechnen und Kontakt generieren
        For g = 0 To FilterTabDim

            '               Abbruch bei End-Pr¸fung
            If FilterTab(g) = "*END*" And g <> 0 Then Exit For

            '               Start
            '       abmeldung erfolgt auf gleis vorgl¸ste
            If GleisSymbol = 3 Then
                P74_KontaktAdrStartGleis("C", "E", DA, sg, sz, sup, svs, vg, AdrInGleis, Richtung)
            Else
                P74_KontaktAdrStartGleis("B", "E", DA, sg, sz, GleisSymbol, GleisAusr, StartGleisNr, AdrInGleis, Richtung)
            End If
            If KzFehler = True Then Exit Sub

            Select Case GleisSymbol
                Case 3 : Kon_KontaktAdresse = vg
                Case 12
                    If GleisAusr = 0 Or GleisAusr = 2 Then
                        Kon_KontaktAdresse = StartGleisNr + 2
                    Else
                        Kon_KontaktAdresse = StartGleisNr
                    End If
                Case Else : Kon_KontaktAdresse = StartGleisNr
            End Select
            If Richtung = 0 Then
                ' Release contacts return the priority switch to its basic position, offset by
                ' fractions: position 5 becomes 6.8 for direction 0 and 4.2 otherwise. The
                ' direction is k from the deregistration loop, and the target fields still hold
                ' the priority switch.
                Kon_AdrInGleis = AdrInGleis + 1.8
            Else
                Kon_AdrInGleis = AdrInGleis - 0.8
            End If
            Kon_Richtung = k
            Kon_Funktion = SteuStreck_BedGrust(PrioWeiche_X(DA), PrioWeiche_Y(DA))
            Kon_AnfangOderEnde = "E"
            Kon_Verzoegerung = 0
            Kon_Umkehr = False
            If DiPla_RoutenFilter(DA) = True Then
                If FilterTab(g) = "*END*" Then
                    Kon_Route = ""
                Else
                    Kon_Route = FilterTab(g)
                End If
                Kon_Filter = ""
            Else
                If FilterTab(g) = "*END*" Then
                    Kon_Filter = ""
                Else
                    Kon_Filter = FilterTab(g)
                End If
                Kon_Route = ""
            End If
            P71_KontaktEinfuegen()


            '               Abbruch bei kein Filter/Route vorhanden
            If FilterTab(g) = "*END*" Then Exit For
        Next g

    End Sub

#End Region

End Class
