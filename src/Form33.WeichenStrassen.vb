' Builds the contact entries for the control sections of a GBS route. Each entry is staged in the
' shared Kon_* fields and committed with P71_KontaktEinfuegen, so any Kon_ field a step does not
' assign keeps the value from the previous entry. P7085_GBSSteuerstreckenTeil2 reads the condition
' kind stored at grid cell (x, y) and dispatches to a handler. The handlers take contact and
' switch numbers from the SteuStreck_ tables at that row or a neighbouring one (y+1, y-1, y-2).
' P7085G walks route xw's step list and ends by recording its yellow illumination. P7085R replays
' the Reset_ and Leucht_ lists kept per route index.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing


Partial Public Class Form33
#Disable Warning IDE1006 ' Benennungsstile
    Inherits System.Windows.Forms.Form
#Enable Warning IDE1006 ' Benennungsstile

    'Steuerstrecken einer GBS-Zielstrasse

    Private Sub P7080Z_ZielGleis(ByVal x As Byte, ByVal y As Byte, ByVal ZielGleis As Short)
        ' Switch track and number come from the row below (y+1), and the contact track from the
        ' cell itself. The switch pair is also stored per target track in
        ' StaZi_GBS_ZielAuswWeiNr/Gl.
        WSGleisNr = SteuStreck_WSGleisNr(x, y + 1)
        WSWeicheNr = SteuStreck_WSWeicheNr(x, y + 1)
        WSBedGrust = SteuStreck_BedGrust(x, y)
        KOGleisNr = SteuStreck_WSGleisNr(x, y)
        PlanEx_Main.StaZi_GBS_ZielAuswWeiNr(ZielGleis) = WSWeicheNr
        PlanEx_Main.StaZi_GBS_ZielAuswWeiGl(ZielGleis) = WSGleisNr

        ' First entry: function "A" on that switch, fired by contact KOGleisNr. It is conditioned
        ' on the signal of the target's GBS symbol having value 2.
        Kon_ZielTyp = "M"c
        Kon_Typ = "W"c
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "A"c
        Kon_AnfangOderEnde = "A"c
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_Ziel(ZielGleis))
        Kon_BedValue = 2
        P71_KontaktEinfuegen()

        ' The second entry does not use this KOGleisNr. Its contact is the switch track plus 2 at
        ' half position (40 gives 42), with function "F" and no condition.
        KOGleisNr = SteuStreck_WSGleisNr(Aus_GZMS_GAMS_X, Aus_GZMS_GAMS_Y)
        Kon_ZielTyp = "M"c
        Kon_Typ = "W"c
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = CShort(WSGleisNr + 2)
        Kon_AdrInGleis = 0.5
        Kon_Richtung = 0
        Kon_Funktion = "F"c
        Kon_AnfangOderEnde = "A"c
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()
    End Sub

    ''' <summary>
    ''' Writes a "B" entry on the signal of GBS symbol 3 with function AnzCode. It is fired by the
    ''' current KOGleisNr, so callers must set KOGleisNr first.
    ''' </summary>
    Private Sub P7081_Status(ByVal AnzCode As Char, ByVal BedSchalt As Short, ByVal BedValue As Byte)
        SigLfdNr = PlanEx_Main.GBS_SigNr(3)
        Kon_ZielTyp = "M"c
        Kon_Typ = "B"c
        Kon_ZielNr = SigLfdNr
        Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(3)
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = AnzCode
        Kon_Umkehr = False
        Kon_Verzoegerung = 0
        Kon_AnfangOderEnde = "A"c
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = BedSchalt
        Kon_BedValue = BedValue
        P71_KontaktEinfuegen()
    End Sub

    ''' <summary>
    ''' Only BedValue1 reaches the handlers. A BedArt other than G, K, W, R, S, X, Z or P adds
    ''' nothing, and Z and P share one handler.
    ''' </summary>
    Private Sub P7085_GBSSteuerstreckenTeil2(ByVal x As Byte, ByVal y As Byte)
        BedArt = SteuStreck_BedArt(x, y)
        BedValue1 = SteuStreck_BedValue1(x, y)
        BedValue2 = SteuStreck_BedValue2(x, y)
        Select Case BedArt
            Case "G"c
                P7085G_WeichenStrasseSchalten(x, y, BedValue1)
            Case "K"c
                P7085K_BedingungKnoten(x, y, BedValue1)
            Case "W"c
                P7085W_BedingungWeiche(x, y, BedValue1)
            Case "R"c
                P7085R_ResetAusSignalWarteschleife(x, y, BedValue1)
            Case "S"c
                P7085S_SignalFreigabe(x, y, BedValue1)
            Case "X"c
                P7085X_WartenAufSignalFreigabe(x, y, BedValue1)
            Case "Z"c, "P"c
                P7085Z_BedingungZiel(x, y, BedValue1)
        End Select
    End Sub

    ''' <summary>
    ''' Runs three phases for route xw. First it lights the start and target signals with "1" and
    ''' the status "7". Next it adds switching-signal entries for the target, the reverser, the
    ''' nodes and the "R" switches. Then it adds one entry per route step, and finally the
    ''' illumination and the yellow "2" entry. Reset_Ind(xw) is zeroed first so that P7085R later
    ''' sees only this run's reset entries.
    ''' </summary>
    Private Sub P7085G_WeichenStrasseSchalten(ByVal x As Byte, ByVal y As Byte, ByVal xw As Short)
        Dim StaZi_Start As Byte, StaZi_Ziel As Byte
        Dim Symbol_Start As Byte, Ausr_Start As Byte
        Dim St As Byte, WchStat As Char
        Dim DKW_LatNr As Short, DKW_Lat As Char, WchStat_Vor As Char
        Dim x3 As Byte
        Dim xe As Byte, ye As Byte
        Dim xg As Short, xi As Short, StepNr As Short, WeiId As Short
        Dim xj As Short, xz As String, xm As String

        '=========
        '   LW  I.Schritt: Vorbereitung: Gemeinsames Rot&Asp-Ausleuchten
        '=========
        Reset_Ind(xw) = 0
        KOGleisNr = SteuStreck_WSGleisNr(x, y)
        StaZi_Start = PlanEx_Main.GBS_WeiStra_Start(xw)
        StaZi_Ziel = PlanEx_Main.GBS_WeiStra_Ziel(xw)
        ' Start and target get identical "1" entries on contact KOGleisNr; only the signal and its
        ' GBS track differ.
        SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_Start(StaZi_Start))
        Kon_ZielTyp = "M"c
        Kon_Typ = "B"c
        Kon_ZielNr = SigLfdNr
        Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(StaZi_Start))
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "1"c
        Kon_Umkehr = False
        Kon_Verzoegerung = 0
        Kon_AnfangOderEnde = "A"c
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()
        SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_Ziel(StaZi_Ziel))
        Kon_ZielTyp = "M"c
        Kon_Typ = "B"c
        Kon_ZielNr = SigLfdNr
        Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Ziel(StaZi_Ziel))
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "1"c
        Kon_Umkehr = False
        Kon_Verzoegerung = 0
        Kon_AnfangOderEnde = "A"c
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()

        ' Symbol 3's status signal gets code "7" unconditionally, fired by the KOGleisNr set
        ' above.
        P7081_Status("7"c, 0, 0)

        xi = 9001
        KOGleisNr = SteuStreck_WSGleisNr(x, y)
        ZielNr = PlanEx_Main.GBS_WeiStra_Ziel(xw)
        ' xj keeps the original target because ZielNr may be replaced by the reverser partner
        ' below.
        xj = ZielNr
        SchaltSigNr = PlanEx_Main.ZielRef(ZielNr)
        SchaltSigGleis = SteuStreck_WSGleisNr(PlanEx_Main.StaZi_SchaSi_X(ZielNr), PlanEx_Main.StaZi_SchaSi_Y(ZielNr))
        ' Adds the switching-signal entry for the route's own target before any reverser or node
        ' entries.
        P7010G_KonBauenUndEinfuegen_TypX(True, xw)
        StaZi_Ziel = PlanEx_Main.GBS_WeiStra_Ziel(xw)
        Symbol = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.StaZi_Gleis_X(StaZi_Ziel), PlanEx_Main.StaZi_Gleis_Y(StaZi_Ziel))
        Ausrichtung = PlanEx_Main.GlAnl_Ausrichtung(PlanEx_Main.StaZi_Gleis_X(StaZi_Ziel), PlanEx_Main.StaZi_Gleis_Y(StaZi_Ziel))

        'Reverser
        If PlanEx_Main.StaZi_Gleis_P(ZielNr) <> 255 Then
            ' Reverser handling applies only when all of these hold: the target has a partner (not
            ' 255), its symbol is 12 with orientation 0 or 2, and the grid marks its cell as a
            ' turn-around track.
            If Symbol = 12 Then
                If Ausrichtung = 0 Or Ausrichtung = 2 Then
                    xe = PlanEx_Main.StaZi_Gleis_X(ZielNr)
                    ye = PlanEx_Main.StaZi_Gleis_Y(ZielNr)
                    If PlanEx_Main.GlAnl_WendeGleis(xe, ye) Then
                        'ZielNr=Gleis mit Wende
                        Partner_ZielNr = PlanEx_Main.StaZi_Gleis_P(ZielNr)
                        ' From here the partner's switching signal is the target of both "H"
                        ' entries.
                        ZielNr = Partner_ZielNr
                        SchaltSigNr = PlanEx_Main.ZielRef(ZielNr)
                        SchaltSigGleis = SteuStreck_WSGleisNr(PlanEx_Main.StaZi_SchaSi_X(ZielNr), PlanEx_Main.StaZi_SchaSi_Y(ZielNr))
                        KOGleisNr = SteuStreck_WSGleisNr(x, y)
                        ' The first "H" entry fires on the route's contact track. It is
                        ' conditioned on the direction-reversal signal having value 2, and
                        ' P7010G_Reset(xw) follows it.
                        Kon_ZielTyp = "M"c
                        Kon_Typ = "X"c
                        Kon_ZielNr = SchaltSigNr
                        Kon_ZielAdresse = SchaltSigGleis
                        Kon_KontaktAdresseTyp = "G"c
                        Kon_KontaktAdresse = KOGleisNr
                        Kon_AdrInGleis = 1
                        Kon_Richtung = 0
                        Kon_Funktion = "H"c
                        Kon_Umkehr = False
                        Kon_Verzoegerung = 0
                        Kon_AnfangOderEnde = "A"c
                        Kon_Filter = ""
                        Kon_Route = ""
                        Kon_BedSchaltNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_RiUm(StaZi_Ziel))
                        Kon_BedValue = 2
                        Kon_Signal = ""
                        P71_KontaktEinfuegen()
                        'Reset
                        P7010G_Reset(xw)
                        'Gleisnummer
                        GleisNr = PlanEx_Main.GlAnl_GleisNummer(PlanEx_Main.StaZi_Gleis_X(xj), PlanEx_Main.StaZi_Gleis_Y(xj))
                        ' The second "H" entry fires on the track after the original target (track
                        ' 17 gives contact 18), with the same condition and reset.
                        GleisNr = CShort(GleisNr + 1)
                        Kon_ZielTyp = "M"c
                        Kon_Typ = "X"c
                        Kon_ZielNr = SchaltSigNr
                        Kon_ZielAdresse = SchaltSigGleis
                        Kon_KontaktAdresseTyp = "G"c
                        Kon_KontaktAdresse = GleisNr
                        Kon_AdrInGleis = 1
                        Kon_Richtung = 0
                        Kon_Funktion = "H"c
                        Kon_Umkehr = False
                        Kon_Verzoegerung = 0
                        Kon_AnfangOderEnde = "A"c
                        Kon_Filter = ""
                        Kon_Route = ""
                        Kon_BedSchaltNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_RiUm(xj))
                        Kon_BedValue = 2
                        Kon_Signal = ""
                        P71_KontaktEinfuegen()
                        P7010G_Reset(xw)
                    End If
                End If
            End If
        End If

        ' Scans every node slot 0..GBS_WeiStra_Knoten_Dim and skips zeros. And binds tighter than
        ' Or, so a node qualifies if it has more than one entry, or if GBS is wanted without DiPla
        ' analogy.
        For St = 0 To CByte(GBS_WeiStra_Knoten_Dim)
            If GBS_WeiStra_Knoten(xw, St) <> 0 Then
                If PlanEx_Main.Kno_AnzProKnoten(GBS_WeiStra_Knoten(xw, St)) > 1 Or Not PlanEx_Main.GlAnl_GBS_DiPlaAnalogie And PlanEx_Main.GBS_Gewuenscht Then
                    KnotenNr = GBS_WeiStra_Knoten(xw, St)
                    SchaltSigNr = PlanEx_Main.KnoRef_SchaZiNr(KnotenNr)
                    SchaltSigGleis = SteuStreck_WSGleisNr(PlanEx_Main.KnoRef_SchaZiGl_X(KnotenNr), PlanEx_Main.KnoRef_SchaZiGl_Y(KnotenNr))
                    P7010G_KonBauenUndEinfuegen_TypX(True, xw)
                End If
            End If
        Next St
        ' Same test for switches, but only switches the route needs in state "R" get a
        ' switching-signal entry.
        For St = 0 To CByte(GBS_WeiStra_Weichen_Dim)
            If (GBS_WeiStra_Weichen(xw, St) <> 0) Then
                If (PlanEx_Main.Wei_AnzProWeiche(GBS_WeiStra_Weichen(xw, St)) > 1 Or (Not PlanEx_Main.GlAnl_GBS_DiPlaAnalogie And PlanEx_Main.GBS_Gewuenscht)) Then
                    If GBS_WeiStra_WeiStat(xw, St) = "R"c Then
                        WeicheNr = GBS_WeiStra_Weichen(xw, St)
                        SchaltSigNr = PlanEx_Main.WeiRef_SchaZiNr(WeicheNr)
                        SchaltSigGleis = SteuStreck_WSGleisNr(PlanEx_Main.WeiRef_SchaZiGl_X(WeicheNr), PlanEx_Main.WeiRef_SchaZiGl_Y(WeicheNr))
                        P7010G_KonBauenUndEinfuegen_TypX(True, xw)
                    End If
                End If
            End If
        Next St

        ' xz is handed to P7087_GBSAusleuchten_Aktiv below.
        xz = "      "
        xm = "   "

        ' Visits at most 256 steps from the route's first step. A step with X = 128 or 255 ends
        ' the list and jumps straight to the illumination, skipping the KzFehler check.
        For xg = PlanEx_Main.GBS_WeiStra_ErstStep(xw) To PlanEx_Main.GBS_WeiStra_ErstStep(xw) + 255
            If PlanEx_Main.GBS_WeiStep_X(xg) = 128 Or PlanEx_Main.GBS_WeiStep_X(xg) = 255 Then GoTo Ausleuchten

            Symbol = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg))
            Ausrichtung = PlanEx_Main.GlAnl_Ausrichtung(PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg))
            DKW_LatNr = PlanEx_Main.GlAnl_DKWLatNr(PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg))

            DKW_Lat = PlanEx_Main.GlAnl_DKWLat(PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg))
            ' A lantern value "A" is handled like the regular "R".
            If DKW_Lat = "A" Then DKW_Lat = "R"
            ' Start symbol and orientation are also passed to P7087 later. If the first step is
            ' already an end marker, they and the switch states keep their default values there.
            Symbol_Start = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.GBS_WeiStra_Start(xw)), PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.GBS_WeiStra_Start(xw)))
            Ausr_Start = PlanEx_Main.GlAnl_Ausrichtung(PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.GBS_WeiStra_Start(xw)), PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.GBS_WeiStra_Start(xw)))
            ' Later steps pass the previous step's switch state and their own index. The first
            ' step passes "M" and 0 so P79 treats it as the route entry.
            If xg <> CType(PlanEx_Main.GBS_WeiStra_ErstStep(xw), Int32) Then
                WchStat_Vor = PlanEx_Main.GBS_WeiStep_W(xg - 1)
                StepNr = xg
            Else
                WchStat_Vor = "M"c
                StepNr = 0
            End If
            P79_WegEingangErmitteln(StepNr, Symbol_Start, Ausr_Start, PlanEx_Main.GBS_WeiStep_R(xg), WchStat_Vor, WchStat)

            ' Steps marked "A" or "V" get an active switch entry from P78 in mode "A". Symbols 9
            ' and 10 register in P72 under the grid's running switch id; all others use the switch
            ' number.
            If PlanEx_Main.GBS_WeiStep_V(xg) = "A" Or PlanEx_Main.GBS_WeiStep_V(xg) = "V" Then
                Kon_ZielTyp = "G"c
                Kon_Typ = "W"c
                P78_WchGleisNrErmitteln("A"c,
                                        PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg),
                                        Symbol, Ausrichtung,
                                        PlanEx_Main.GBS_WeiStep_R(xg), WchStat,
                                        PlanEx_Main.GBS_WeiStep_W(xg),
                                        WeicheNr, GleisNr,
                                        Funktion)
                Kon_ZielNr = WeicheNr
                Kon_ZielAdresse = GleisNr
                P7010G_KonBauenUndEinfuegen_TypW(Funktion)
                If Symbol = 9 Or Symbol = 10 Then
                    WeiId = PlanEx_Main.GlAnl_LfdWeicheId(PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg))
                Else
                    WeiId = WeicheNr
                End If
                P72_WeichenFahrSchemaVerwalten(0, WeiId, Symbol, Ausrichtung, PlanEx_Main.GBS_WeiStep_R(xg), PlanEx_Main.GBS_WeiStep_W(xg))
            End If

            'Reguläre Lateninitialisierung ist 'R'
            If Symbol = 10 And PlanEx_Main.BS1_DKW_Laterne Then
                ' Double-slip lanterns are entries of type "S" on the lantern number. Orientations
                ' 0 and 3 address "L" at track +6 and "R" at +7, and orientations 1 and 2 swap
                ' these. For example, track 100 with orientation 2 and lantern L gives 107.
                P80_SchaltParameterDKW(Ausrichtung, DKW_Lat, PlanEx_Main.GBS_WeiStep_R(xg), WchStat, PlanEx_Main.GBS_WeiStep_W(xg), Funktion)
                Kon_ZielTyp = "G"c
                Kon_Typ = "S"c
                GleisNr = PlanEx_Main.GlAnl_GleisNummer(PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg))
                Kon_ZielNr = DKW_LatNr
                Select Case Ausrichtung
                    Case 0, 3
                        If DKW_Lat = "L" Then
                            Kon_ZielAdresse = CShort(GleisNr + 6)
                        Else
                            Kon_ZielAdresse = CShort(GleisNr + 7)
                        End If
                    Case 1, 2
                        If DKW_Lat = "L" Then
                            Kon_ZielAdresse = CShort(GleisNr + 7)
                        Else
                            Kon_ZielAdresse = CShort(GleisNr + 6)
                        End If
                End Select
                Kon_KontaktAdresseTyp = "M"c
                Kon_KontaktAdresse = KOGleisNr
                Kon_AdrInGleis = 1
                Kon_Richtung = 0
                Kon_Funktion = Funktion
                Kon_AnfangOderEnde = "A"c
                Kon_Verzoegerung = 0
                Kon_Umkehr = False
                Kon_Filter = ""
                Kon_Route = ""
                Kon_Signal = ""
                Kon_SigHalt = 2
                Kon_SigFahrt = 1
                P71_KontaktEinfuegen()

            End If

            ' Passive handling covers symbols 8, 9 and 11, or every symbol when
            ' KzPassWeichenSchalten is set. Inside, only steps marked "P" or symbols 9 and 10
            ' continue.
            If PlanEx_Main.KzPassWeichenSchalten Or Symbol = 8 Or Symbol = 9 Or Symbol = 11 Then  'Symbol=8/9(Weichen), 11(Kreuzungsweiche)
                If PlanEx_Main.GBS_WeiStep_V(xg) = "P"c Or Symbol = 9 Or Symbol = 10 Then
                    '---------- Gruen
                    Kon_ZielTyp = "G"c
                    Kon_Typ = "W"c
                    P78_WchGleisNrErmitteln("P"c,
                                            PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg),
                                            Symbol, Ausrichtung,
                                            PlanEx_Main.GBS_WeiStep_R(xg), WchStat,
                                            PlanEx_Main.GBS_WeiStep_W(xg),
                                            WeicheNr, GleisNr,
                                            Funktion)

                    If Symbol = 9 Or Symbol = 10 Then
                        WeiId = PlanEx_Main.GlAnl_LfdWeicheId(PlanEx_Main.GBS_WeiStep_X(xg), PlanEx_Main.GBS_WeiStep_Y(xg))
                    Else
                        WeiId = WeicheNr
                    End If
                    ' Symbols 1, 2, 8 and 11 get only the P72 registration, not a contact entry;
                    ' for example, a symbol 8 step marked "P" writes no entry.
                    If Symbol <> 1 And Symbol <> 2 And Symbol <> 8 And Symbol <> 11 Then
                        Kon_ZielNr = WeicheNr
                        Kon_ZielAdresse = GleisNr
                        P7010G_KonBauenUndEinfuegen_TypW(Funktion)
                    End If
                    P72_WeichenFahrSchemaVerwalten(0, WeiId, Symbol, Ausrichtung, PlanEx_Main.GBS_WeiStep_R(xg), PlanEx_Main.GBS_WeiStep_W(xg))
                End If
            End If


        Next xg

        ' Reached only when no end marker occurred within 256 steps.
        If KzFehler Then Exit Sub
Ausleuchten:
        '===========================
        '  LW  III.Schritt: Belegen und Freimelden mit Blinklicht
        '===========================
        P7087_GBSAusleuchten_Aktiv(xw, StaZi_Start, StaZi_Ziel, Symbol_Start, Ausr_Start,
                                   WchStat_Vor, WchStat, xz, "G"c)
        If KzFehler Then Exit Sub

        ' After the loop, xg-1 is the last real step (an end marker at index 14 leaves xg = 14 and
        ' uses step 13). The signal cell is one column left of it for direction "W" (20 gives 19),
        ' otherwise one column right. Column 0 with "W" overflows CByte.
        If PlanEx_Main.GBS_WeiStep_R(xg - 1) = "W"c Then
            x3 = CByte(PlanEx_Main.GBS_WeiStep_X(xg - 1) - 1)
        Else
            x3 = CByte(PlanEx_Main.GBS_WeiStep_X(xg - 1) + 1)
        End If

        ' The GBS symbol on that neighbouring cell selects the signal that gets "2". The target
        ' address is taken from the start's GBS track, and P7087A stores both for route xw.
        SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(x3, PlanEx_Main.GBS_WeiStep_Y(xg - 1)))
        Kon_ZielTyp = "M"c
        Kon_Typ = "B"c
        Kon_ZielNr = SigLfdNr
        Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(StaZi_Start))
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "2"c
        Kon_Umkehr = False
        Kon_Verzoegerung = 0
        Kon_AnfangOderEnde = "A"c
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()
        P7087A_GelbAusleuchtungSpeichern(xw, SigLfdNr, Kon_ZielAdresse)
    End Sub

    ''' <summary>
    ''' CByte fails for xw outside 0..255. The switch comes from the row below and the contact from
    ''' the cell itself. The "F" entry is conditioned on the node's switching target number, then
    ''' P7086 resets the condition.
    ''' </summary>
    Private Sub P7085K_BedingungKnoten(ByVal x As Byte, ByVal y As Byte, ByVal xw As Short)
        Dim xk As Byte = CByte(xw)

        KOGleisNr = SteuStreck_WSGleisNr(x, y)
        WSGleisNr = SteuStreck_WSGleisNr(x, y + 1)
        WSWeicheNr = SteuStreck_WSWeicheNr(x, y + 1)
        WSBedGrust = SteuStreck_BedGrust(x, y + 1)
        Kon_ZielTyp = "M"c
        Kon_Typ = "W"c
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"c
        Kon_AnfangOderEnde = "A"c
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = PlanEx_Main.KnoRef_SchaZiNr(xk)
        Kon_BedValue = 0
        P71_KontaktEinfuegen()

        P7086_BedingungZuruecksetzen()
    End Sub

    Private Sub P7085R_ResetAusSignalWarteschleife(ByVal x As Byte, ByVal y As Byte, ByVal xw As Short)
        Dim x13 As Short, xf As Short

        ' The switch is taken from the row above (y-1). The first "F" entry fires on this cell's
        ' contact, conditioned on GBS symbol 2's signal having value 2.
        KOGleisNr = SteuStreck_WSGleisNr(x, y)
        WSGleisNr = SteuStreck_WSGleisNr(x, y - 1)
        WSWeicheNr = SteuStreck_WSWeicheNr(x, y - 1)
        WSBedGrust = SteuStreck_BedGrust(x, y - 1)
        Kon_ZielTyp = "M"c
        Kon_Typ = "W"c
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"c
        Kon_AnfangOderEnde = "A"c
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = PlanEx_Main.GBS_SigNr(2)
        Kon_BedValue = 2
        P71_KontaktEinfuegen()

        ' The second entry on the same switch uses contact row y-2, function "A" and no condition.
        ' This contact also serves every later entry of this method.
        KOGleisNr = SteuStreck_WSGleisNr(x, y - 2)
        Kon_KontaktAdresse = KOGleisNr
        Kon_Funktion = "A"c
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()

        ' A count of 0 gives the range 0 To -1, so nothing is added. Each stored reset target gets
        ' "F" with halt 2 and run 1, keeping type "W" and contact y-2 from above.
        For x13 = 0 To CShort(Reset_Ind(xw) - 1)
            Kon_ZielNr = CShort(Reset_ZielNr(xw, x13))
            Kon_ZielAdresse = CShort(Reset_ZielAdresse(xw, x13))
            Kon_Funktion = "F"c
            Kon_SigHalt = 2
            Kon_SigFahrt = 1
            P71_KontaktEinfuegen()
        Next x13

        ' GBS symbol 2's signal gets "1" with halt and run swapped to 1 and 2; the target type
        ' stays "M" from earlier.
        SigLfdNr = PlanEx_Main.GBS_SigNr(2)
        Kon_Typ = "B"c
        Kon_ZielNr = SigLfdNr
        Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(2)
        Kon_KontaktAdresseTyp = "M"c
        Kon_Funktion = "1"c
        Kon_SigHalt = 1
        Kon_SigFahrt = 2
        P71_KontaktEinfuegen()

        ' Each stored illumination signal gets "1" and inherits type "B" and halt 1 / run 2 from
        ' the previous entry.
        For xf = 0 To CShort(Leucht_Ind(xw) - 1)
            Kon_ZielNr = Leucht_SigLfdNr(xw, xf)
            Kon_ZielAdresse = Leucht_ZielAdresse(xw, xf)
            Kon_Funktion = "1"c
            P71_KontaktEinfuegen()
        Next xf

        ' Finally, the route's registration switch gets an unconditional "F", fired by the contact
        ' at row y-2.
        WSGleisNr = SteuStreck_WSGleisNr(PlanEx_Main.GBS_WeiStra_AnmWeich_X(xw), PlanEx_Main.GBS_WeiStra_AnmWeich_Y(xw))
        WSWeicheNr = SteuStreck_WSWeicheNr(PlanEx_Main.GBS_WeiStra_AnmWeich_X(xw), PlanEx_Main.GBS_WeiStra_AnmWeich_Y(xw))
        Kon_ZielTyp = "M"c
        Kon_Typ = "W"c
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"c
        Kon_AnfangOderEnde = "A"c
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()
    End Sub
End Class
