' Builds the table of possible connections between start/target tracks and stores, for each one,
' the cells of a path through the track grid. The table lives in the shared GBS_WeiStra arrays and
' the path cells in the shared GBS_WeiStep arrays. P68_GBS_MoeglicheVerbindungenErmitteln first
' pairs each non-excluded start/target track with other such tracks whose symbol, direction and X
' position fit, appending each pair through P68A_MoeglicheVerbindung. It then walks from each
' pair's start toward its target, backtracking depth-first and using P68WegNord, P68WegMitte and
' P68WegSued to pick untried branches at forks. Pairs with no path found are kept but marked with
' a start of 255. P67E_GBS_StatusPruefen reads this finished table to tell whether the track at a
' given cell starts or ends any kept pair, so it depends on the search having run first.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms
Imports PLX261.PlanEx_Main


Partial Public Class Form33
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"

    ' Wegsuche

#End Region

#Region "Private Sub P67E_GBS_StatusPruefen(ByVal x As Byte, ByVal y As Byte,ByRef KzGBSStart As Boolean,ByRef KzGBSZiel As Boolean)"
    '****************************************************************************************
    '*
    Private Sub P67E_GBS_StatusPruefen(ByVal x As Byte, ByVal y As Byte,
                                       ByRef KzGBSStart As Boolean, ByRef KzGBSZiel As Boolean)
        '*
        '**********************************************************************************
        '* Prüfen, ob Gleis für Abstellzwecke reserviert ist oder reserviert werden soll
        '**********************************************************************************
        Dim StaZi, GBS_WeiStraGef As Short

        ' Both flags start False, so a cell that matches no start/target track, or whose track is
        ' used by no kept pair, reports neither.
        KzGBSStart = False
        KzGBSZiel = False

        ' Gleis in StaZi gefunden
        For StaZi = 0 To 51
            ' StaZi_Gleis_X holds at most 52 tracks, and an X of 255 marks the end of the used
            ' entries, so the search stops there.
            If (StaZi_Gleis_X(StaZi) = 255) Then Exit For
            If (StaZi_Gleis_X(StaZi) = x And StaZi_Gleis_Y(StaZi) = y) Then
                ' The index of the matching track is the value that GBS_WeiStra_Start and
                ' GBS_WeiStra_Ziel hold, so it is carried into the pair scan below.
                GBS_WeiStraGef = StaZi
                GoTo P67E_10
            End If
        Next StaZi
        ' No track sits at (x, y), so both flags stay False.
        Exit Sub

P67E_10:
        ' Gesuchte Weichenstrasse
        For StaZi = 0 To GBS_WeiStra_Ind - 1


            ' Routes with Start = 255 were dropped by the route search and are ignored. The loop
            ' covers the stored routes below GBS_WeiStra_Ind.
            If (GBS_WeiStra_Start(StaZi) <> 255) Then
                ' A track can start one pair and end another, so both tests run for every kept
                ' pair and neither ends the loop early.
                If (GBS_WeiStra_Start(StaZi) = GBS_WeiStraGef) Then
                    KzGBSStart = True
                End If
                If (GBS_WeiStra_Ziel(StaZi) = GBS_WeiStraGef) Then
                    KzGBSZiel = True
                End If
            End If
        Next StaZi

    End Sub

#End Region

#Region "Private Sub P68_GBS_MoeglicheVerbindungenErmitteln"
    ''' <summary>
    ''' Rebuilds the pair table from index 0 and appends path steps from the current
    ''' GBS_WeiStep_Ind, which this method does not reset; KzFehler is set only by the two size
    ''' checks at the end.
    ''' </summary>
    Private Sub P68_GBS_MoeglicheVerbindungenErmitteln()

        KzFehler = False

        GBS_WeiStra_Ind = 0

        Dim i, GBS_Ind, Ind, LaufK As Short
        Dim w, z As Byte
        Dim VonX, VonY, NachX, NachY As Short
        Dim LaufX, LaufY As Short
        Dim LaufI, LaufJ As Short
        Dim alterY As Short

        Dim zsym, ssym As Byte
        Dim zai As Byte
        Dim NachRicht, lrichtung, richtung, ZielRicht As Char
        Dim Kreuzung, vergl As Boolean
        Dim Weg_Nord, Weg_Mitte, Weg_Süd As Boolean

        Dim KzOpti As Boolean

        ' Start- und Zielgleis durchlaufen
        For w = 0 To 51

            ' Start- oder Zielgleis gefunden?
            If (StaZi_Gleis_X(w) = 255) Then Exit For

            ' Symbol und Richtung jenes Gleis bestimmen
            zsym = GlAnl_GleisSymbol(StaZi_Gleis_X(w), StaZi_Gleis_Y(w))
            ' lrichtung starts as the stored track direction and is flipped below for symbol 3;
            ' the result is the direction P68A stores for the pair and decides whether the partner
            ' must lie east or west.
            lrichtung = StaZi_GleisRicht(w)

            ' Start- oder Zielgleis von Analog- bzw. Selectrix-Abstellung ausgeschlossen?
            If (StaZi_GBS_Ausschluss(w) = True) Then GoTo P68_10

            ' Ausrichtung im P-Gleis?
            If (GlAnl_Ziel(StaZi_Gleis_X(w), StaZi_Gleis_Y(w)) And (zsym = 0 Or zsym = 2)) Then
                ' A track with symbol 0 or 2 that carries a GlAnl_Ziel flag is not used as the
                ' start of any pair.
                GoTo P68_10
            End If

            ' Richtung umcodieren
            If zsym = 3 Then
                ' The flip turns "O" into "W"; any other value, "W" included, becomes "O".
                If lrichtung = "O" Then lrichtung = "W" Else lrichtung = "O"
            End If

            If zsym = 0 Or zsym = 2 Then
                If (GlAnl_Ziel(StaZi_Gleis_X(w), StaZi_Gleis_Y(w))) Then
                    lrichtung = "X"
                    GoTo P68_10
                End If
            End If

            ' Gibt es eine mögliche Verbindung zu einem weiteren Start-Ziel-Gleis?
            For z = 0 To 51

                ' Gefunden?
                If (StaZi_Gleis_X(z) = 255) Then Exit For

                ' Start- oder Zielgleis von Analog- bzw. Selectrix-Abstellung ausgeschlossen?
                If (StaZi_GBS_Ausschluss(z) = True) Then GoTo P68_20

                ' Weichenstrasse kreuzt nach Alternativziel
                Call P68C_WeichenstrassenAusschlussPruefen(w, z, Kreuzung)
                ' Only pairs for which P68C_WeichenstrassenAusschlussPruefen leaves Kreuzung False
                ' go further, and the w <> z test keeps a track from being paired with itself.
                If (Kreuzung = False) Then

                    ' Startzielgleis und Alternativgleis sind verschieden?
                    If (w <> z) Then

                        ' Symbol und Richtung im Alternativgleis bestimmen
                        ssym = GlAnl_GleisSymbol(StaZi_Gleis_X(z), StaZi_Gleis_Y(z))

                        ' This mirrors the start rule: a partner with symbol 0 or 2 that has a
                        ' nonzero GlAnl_Start value is not taken as a target.
                        If (GlAnl_Start(StaZi_Gleis_X(z), StaZi_Gleis_Y(z)) <> 0) And (ssym = 0 Or ssym = 2) Then
                            GoTo P68_20
                        Else
                            ' NachRicht matters only when the partner has symbol 3 or 12, where it
                            ' must equal lrichtung.
                            NachRicht = StaZi_GleisRicht(z)
                        End If

                        ' Richtung umcodieren
                        If (ssym = 0 Or ssym = 2) Then
                            ' For symbol 0 or 2 the partner direction is flipped: "O" becomes "W",
                            ' and every other value becomes "O".
                            If NachRicht = "O" Then
                                NachRicht = "W"
                            Else
                                NachRicht = "O"
                            End If
                        End If

                        zai = zsym
                        ' The three cases below apply the same test, so a change to the pairing
                        ' rule has to be made in each of them. A partner with symbol 3 or 12 needs
                        ' the same direction. Any other partner must have GlAnl_Start 0. Then a
                        ' west-facing start needs the partner at smaller X and an east-facing
                        ' start needs it at larger X. For example, start "W" at X 10 pairs with a
                        ' partner at X 4 but not one at X 12; equal X never pairs.
                        Select Case zai

                            ' Startgleis ist ein Abzweigring. Wenn ein DKW erreichbat ist, dann kann nur dessen
                            ' Richtung als mögliche Verbindung genutzt werden
                            Case 3
                                Select Case ssym
                                    Case 3, 12
                                        vergl = True
                                    Case Else
                                        vergl = False
                                End Select
                                If (vergl = True) Then
                                    If (lrichtung <> NachRicht) Then GoTo P68_20
                                    If (lrichtung = "W") Then
                                        If (StaZi_Gleis_X(w) > StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    Else
                                        If (StaZi_Gleis_X(w) < StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    End If
                                Else
                                    ' A partner without symbol 3 or 12 that is itself flagged in
                                    ' GlAnl_Start is rejected here, whatever its direction.
                                    If (GlAnl_Start(StaZi_Gleis_X(z), StaZi_Gleis_Y(z)) <> 0) Then GoTo P68_20
                                    If (lrichtung = "W") Then
                                        If (StaZi_Gleis_X(w) > StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    Else
                                        If (StaZi_Gleis_X(w) < StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    End If
                                End If

                                ' Startgleis ist ein linkseinfahrener DKW. Wenn ein Abzweigring erreichbar ist, dann kann nur dessen
                                ' Richtung als mögliche Verbindung genutzt werden
                            Case 12
                                Select Case ssym
                                    Case 3, 12
                                        vergl = True
                                    Case Else
                                        vergl = False
                                End Select
                                If (vergl = True) Then
                                    If (lrichtung <> NachRicht) Then GoTo P68_20
                                    If (lrichtung = "W") Then
                                        If (StaZi_Gleis_X(w) > StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    Else
                                        If (StaZi_Gleis_X(w) < StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    End If
                                Else
                                    If (GlAnl_Start(StaZi_Gleis_X(z), StaZi_Gleis_Y(z)) <> 0) Then GoTo P68_20
                                    If (lrichtung = "W") Then
                                        If (StaZi_Gleis_X(w) > StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    Else
                                        If (StaZi_Gleis_X(w) < StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    End If
                                End If

                                ' Abstell- und Bereitstellgleise dürfen dann als Start und Ziel umcodiert
                                ' werden, wenn Ausrichtungen übereinstimmen
                            Case Else
                                Select Case ssym
                                    Case 3, 12
                                        vergl = True
                                    Case Else
                                        vergl = False
                                End Select
                                If (vergl = True) Then
                                    If (lrichtung <> NachRicht) Then
                                        GoTo P68_20
                                    Else
                                        If (lrichtung = "W") Then
                                            If (StaZi_Gleis_X(w) > StaZi_Gleis_X(z)) Then
                                                Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                            End If
                                        Else
                                            If (StaZi_Gleis_X(w) < StaZi_Gleis_X(z)) Then
                                                Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                            End If
                                        End If
                                    End If
                                Else
                                    If (GlAnl_Start(StaZi_Gleis_X(z), StaZi_Gleis_Y(z)) <> 0) Then GoTo P68_20
                                    If (lrichtung = "W") Then
                                        If (StaZi_Gleis_X(w) > StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    Else
                                        If (StaZi_Gleis_X(w) < StaZi_Gleis_X(z)) Then
                                            Call P68A_MoeglicheVerbindung(w, z, lrichtung)
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                End If

P68_20:
                ' Nächstes Gleis
            Next z

P68_10:
            ' Nächstes Startgleis
        Next w

        ' GBS_Ind walks every pair recorded above. The walk adds no pairs, so GBS_WeiStra_Ind is a
        ' fixed bound for this loop.
        GBS_Ind = 0
        LaufX = 0
        LaufY = 0

        ' Alle ermittelten Weichenstrassen durchlaufen
        Do Until GBS_Ind = GBS_WeiStra_Ind

            ' Merken erster Step im Feld GBS_WeiStep
            GBS_WeiStra_ErstStep(GBS_Ind) = GBS_WeiStep_Ind

            ' Start- und Zielkoordinaten der Strasse ermitteln
            VonX = StaZi_Gleis_X(GBS_WeiStra_Start(GBS_Ind))
            VonY = StaZi_Gleis_Y(GBS_WeiStra_Start(GBS_Ind))
            NachX = StaZi_Gleis_X(GBS_WeiStra_Ziel(GBS_Ind))
            NachY = StaZi_Gleis_Y(GBS_WeiStra_Ziel(GBS_Ind))

            ' symbol in Richtung des Ziels?
            If (GlAnl_GleisSymbol(VonX, VonY) = 3) Then
                ' For a symbol-3 start the walk direction comes from its GlAnl_Ausrichtung (0 or 1
                ' means west), not from the stored pair direction. LaufI is the X step per cell:
                ' -1 for west, +1 for east.
                If (GlAnl_Ausrichtung(VonX, VonY) = 0 Or GlAnl_Ausrichtung(VonX, VonY) = 1) Then
                    richtung = "W"
                    LaufI = -1
                    i = VonX - NachX
                    LaufJ = 0
                Else
                    richtung = "O"
                    LaufI = 1
                    i = NachX - VonX
                    LaufJ = 0
                End If
            Else
                ' Other starts use the stored pair direction. LaufJ is a Y offset applied only to
                ' the first cell. It is 0 unless the start has symbol 2. Then Ausrichtung 0 or 3
                ' gives -1 when heading east and +1 when heading west, and the other orientations
                ' give the opposite.
                Select Case GBS_WeiStra_Richt(GBS_Ind)
                    Case "O"
                        richtung = "O"
                        LaufI = 1
                        i = VonX - NachX
                        If GlAnl_GleisSymbol(VonX, VonY) <> 2 Then
                            LaufJ = 0
                        Else
                            If GlAnl_Ausrichtung(VonX, VonY) = 0 Or GlAnl_Ausrichtung(VonX, VonY) = 3 Then
                                LaufJ = -1
                            Else
                                LaufJ = 1
                            End If
                        End If
                    Case Else
                        richtung = "W"
                        LaufI = -1
                        i = NachX - VonX
                        If GlAnl_GleisSymbol(VonX, VonY) <> 2 Then
                            LaufJ = 0
                        Else
                            If GlAnl_Ausrichtung(VonX, VonY) = 0 Or GlAnl_Ausrichtung(VonX, VonY) = 3 Then
                                LaufJ = 1
                            Else
                                LaufJ = -1
                            End If
                        End If
                End Select
            End If
            If (VonY = NachY) Then
                ZielRicht = "X"
            ElseIf (VonY < NachY) Then
                ZielRicht = "S"
            Else
                ZielRicht = "N"
            End If

            ' alterY gives P87_FolgeWegAlternativen the previous cell's Y. For the first cell it
            ' takes whatever LaufY held before, which is 0 for the first pair.
            alterY = LaufY
            LaufX = StaZi_Gleis_X(GBS_WeiStra_Start(GBS_Ind))
            LaufY = StaZi_Gleis_Y(GBS_WeiStra_Start(GBS_Ind))

            ' The first cell examined is one step away from the start track. The start cell itself
            ' is not stored as a step, and X moves away from it on every advance.
            LaufX = LaufX + LaufI
            LaufY = LaufY + LaufJ

            ' Solange bis Gleis 
            Do Until GlAnl_StartZiel(LaufX, LaufY) = GBS_WeiStra_Ziel(GBS_Ind)

                ' The walk ends when GlAnl_StartZiel at the current cell equals the target's track
                ' index. Each visited cell is stored at GBS_WeiStep_Ind with its coordinates, V =
                ' "P" for symbols 4 to 11 and "X" otherwise, and the walk direction in R. A fork
                ' later overwrites V with "A".
                GBS_WeiStep_X(GBS_WeiStep_Ind) = CByte(LaufX)
                GBS_WeiStep_Y(GBS_WeiStep_Ind) = CByte(LaufY)
                If GlAnl_GleisSymbol(LaufX, LaufY) > 3 And GlAnl_GleisSymbol(LaufX, LaufY) < 12 Then
                    GBS_WeiStep_V(GBS_WeiStep_Ind) = "P"
                Else
                    GBS_WeiStep_V(GBS_WeiStep_Ind) = "X"
                End If
                GBS_WeiStep_R(GBS_WeiStep_Ind) = richtung

                ' The three Weg flags as they stand after this call decide how the walk goes on;
                ' all three False is a dead end and starts backtracking.
                Call P87_FolgeWegAlternativen(Weg_Nord, Weg_Mitte, Weg_Süd,
                                              LaufX, LaufY, alterY, LaufI, LaufJ, richtung)

                alterY = LaufY

                If Weg_Nord = False And Weg_Mitte = False And Weg_Süd = False Then
                    GoTo P68_30
                End If

                ' Geradeausfahrt kann direkt weiterfahren werden
                If Weg_Nord = False And Weg_Süd = False Then
                    ' With only the middle way open, Y stays the same and only X advances below.
                    GBS_WeiStep_W(GBS_WeiStep_Ind) = "M"

                    ' weiter nach Süden
                ElseIf Weg_Nord = False And Weg_Mitte = False Then
                    ' South adds 1 to Y and north subtracts 1, matching P68WegSued and P68WegNord.
                    LaufY += 1
                    GBS_WeiStep_W(GBS_WeiStep_Ind) = "S"

                    ' weiter nach Norden
                ElseIf Weg_Süd = False And Weg_Mitte = False Then
                    LaufY -= 1
                    GBS_WeiStep_W(GBS_WeiStep_Ind) = "N"

                    ' Mehrere Gleismöglichkeiten -> dann wird später geprüft, ob Optimum feststellbar ist.
                    '  Dazu werden die Wegrichtungen mit "A" codiert
                Else
                    ' With two or more ways open the step is marked "A" so backtracking can return
                    ' here. The helpers try the open ways in a fixed order and take the first not
                    ' yet tried at this step, setting KzOpti and moving LaufY for north or south.
                    GBS_WeiStep_V(GBS_WeiStep_Ind) = "A"

                    If richtung = "O" Then

                        ' Bei Fahrrichtung Ost ist südliche Fahrt vorzuziehen
                        If NachY > LaufY Then
                            ' Heading east with the target further south (larger Y), the order is
                            ' south, middle, north; otherwise it is middle, south, north.
                            Call P68WegSued(Weg_Süd, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                            Call P68WegMitte(Weg_Mitte, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                            Call P68WegNord(Weg_Nord, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                        Else
                            Call P68WegMitte(Weg_Mitte, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                            Call P68WegSued(Weg_Süd, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                            Call P68WegNord(Weg_Nord, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                        End If

                    Else ' (richtung = "W")

                        ' Bei Fahrtrichtung West ist nördliche Fahrt bevorzugt zu wählen
                        If NachY < LaufY Then
                            ' Heading west with the target further north, the order is north,
                            ' middle, south; otherwise it is middle, north, south. For example, at
                            ' Y 5 heading west to a target at Y 3, north is tried first and LaufY
                            ' becomes 4.
                            Call P68WegNord(Weg_Nord, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                            Call P68WegMitte(Weg_Mitte, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                            Call P68WegSued(Weg_Süd, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                        Else
                            Call P68WegMitte(Weg_Mitte, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                            Call P68WegNord(Weg_Nord, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                            Call P68WegSued(Weg_Süd, LaufX, LaufY, KzOpti)
                            If KzOpti = True Then GoTo P68_25
                        End If

                    End If

                    ' Every open way at this fork has already been tried, so the fork itself is
                    ' abandoned.
                    GoTo P68_30
                End If

P68_25:
                ' X advances only here, after any Y change, so a north or south choice moves
                ' diagonally. For example, heading west from (7,5) and choosing north leads to
                ' (6,4).
                LaufX = LaufX + LaufI
                ' An X beyond 100 is treated as a dead end.
                If LaufX > 100 Then GoTo P68_30

                ' The step table is capped at 10000 entries. On reaching it, error H-F33-P6806 is
                ' raised with the letter codes of start and target, and the walk jumps straight to
                ' the next pair without writing an end marker for this one.
                If GBS_WeiStep_Ind = 10000 Then
                    Call P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "H"
                    Fehl_Code = "H-F33-P6806"
                    Call P94_BuchstabenKennungErmitteln(GBS_WeiStra_Start(GBS_Ind), cBuchst)
                    Fehl_Inserts(0) = cBuchst
                    Call P94_BuchstabenKennungErmitteln(GBS_WeiStra_Ziel(GBS_Ind), cBuchst)
                    Fehl_Inserts(1) = cBuchst
                    Fehl_Detail = True
                    Call P99_FehlerBehandlung()
                    GoTo P68_40
                Else
                    ' P68B_GBS_WeiStep_IndErhoehen moves to the next step slot, and Continue Do
                    ' checks the new cell against the target.
                    Call P68B_GBS_WeiStep_IndErhoehen()
                    Continue Do
                End If

' Backtracking steps down through stored cells to the nearest fork marked "A". Reaching index 0,
' or the 128 end marker of the previous pair, means no fork is left. The pair is then dropped by
' setting its start to 255, and the next pair reuses its step slots.
P68_30:
                ' Rückwärtszählen bis zuletzt abgearbeitete Kreuzung? Oder Abbruch?
                If (GBS_WeiStep_X(GBS_WeiStep_Ind) = 128 Or GBS_WeiStep_Ind = 0) Then

                    ' Löschen bereits durchgeführte Arbeitsschritte
                    For LaufK = 0 To GBS_WeiStep_Dim
                        ' Clears the tried-way flags of every stored step up to the first X of
                        ' 255, earlier pairs included, so the next pair starts with no way marked
                        ' as tried.
                        If (GBS_WeiStep_X(LaufK) = 255) Then Exit For
                        GBS_WeiStep_N(LaufK) = False
                        GBS_WeiStep_M(LaufK) = False
                        GBS_WeiStep_S(LaufK) = False
                    Next LaufK

                    ' At index 0 the index stays; otherwise it moves one past the 128 marker, so
                    ' the next pair starts right after the previous pair's steps.
                    If GBS_WeiStep_Ind <> 0 Then
                        GBS_WeiStep_Ind = GBS_WeiStep_Ind + 1
                    End If

                    GBS_WeiStra_Start(GBS_Ind) = 255
                    GoTo P68_40
                Else

                    ' Ind keeps the slot just above the step now examined, which is where the flag
                    ' reset below begins once a fork is found.
                    Ind = GBS_WeiStep_Ind
                    GBS_WeiStep_Ind -= 1

                    ' Solange abwärts zählen, bis kein Alternatiweg mehr existiert
                    If (GBS_WeiStep_V(GBS_WeiStep_Ind) <> "A") Then GoTo P68_30

                    ' At a fork the walk resumes from the fork's own cell with its way choice
                    ' cleared. Its N, M and S flags are kept, so the next pass through the helpers
                    ' skips the ways already tried there.
                    LaufX = GBS_WeiStep_X(GBS_WeiStep_Ind)
                    LaufY = GBS_WeiStep_Y(GBS_WeiStep_Ind)

                    GBS_WeiStep_W(GBS_WeiStep_Ind) = "X"

                    ' Alle Arbeitsschritte zurücksetzen für Gleis in GBS_WeiStep
                    For LaufK = Ind To GBS_WeiStep_Dim
                        ' Steps above the fork lose their tried flags, since they will be written
                        ' again along the next way out of the fork.
                        If (GBS_WeiStep_X(LaufK) = 255) Then Exit For
                        GBS_WeiStep_N(LaufK) = False
                        GBS_WeiStep_M(LaufK) = False
                        GBS_WeiStep_S(LaufK) = False
                    Next LaufK

                    If GBS_WeiStep_Ind <> 0 Then
                        ' alterY is set back to the Y of the cell stored just before the fork; at
                        ' index 0 the fork's own Y is used.
                        alterY = GBS_WeiStep_Y(GBS_WeiStep_Ind - 1)
                    Else
                        alterY = LaufY
                    End If

                End If
            Loop

            ' Target reached: a step with X 128 closes this pair's list, which began at
            ' GBS_WeiStra_ErstStep. Backtracking for the next pair treats this marker as its lower
            ' bound.
            GBS_WeiStep_X(GBS_WeiStep_Ind) = 128       ' Ende
            GBS_WeiStep_V(GBS_WeiStep_Ind) = "X"
            GBS_WeiStep_W(GBS_WeiStep_Ind) = "X"
            GBS_WeiStep_R(GBS_WeiStep_Ind) = "X"
            Call P68B_GBS_WeiStep_IndErhoehen()

P68_40:
            ' alle Weichenstrassen mit Start und Ziel durchlaufen
            GBS_Ind += 1
        Loop

        ' After the last pair, X 255 marks the end of all steps. The index is not advanced past
        ' this entry.
        GBS_WeiStep_X(GBS_WeiStep_Ind) = 255       ' Ende
        GBS_WeiStep_V(GBS_WeiStep_Ind) = "X"
        GBS_WeiStep_W(GBS_WeiStep_Ind) = "X"
        GBS_WeiStep_R(GBS_WeiStep_Ind) = "X"

        'Füllen GBS_AnzWeiStra
        GBS_AnzWeiStra = 0
        ' GBS_AnzWeiStra counts only pairs that kept a path; dropped pairs stay in the table with
        ' start 255.
        For GBS_Ind = 0 To GBS_WeiStra_Ind - 1
            If (GBS_WeiStra_Start(GBS_Ind) <> 255) Then
                GBS_AnzWeiStra = GBS_AnzWeiStra + 1
            End If
        Next GBS_Ind

        ' Prüfen ob mehr als 255 mögliche Verbindungen vorhanden sind
        If GBS_WeiStra_Ind > 255 Then
            ' More than 255 recorded pairs, dropped ones included, raises E-F33-P6808 with the
            ' count of kept pairs as its insert.
            Call P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F33-P6808"
            Fehl_Inserts(0) = GBS_AnzWeiStra.ToString
            Fehl_Detail = True
            Call P99_FehlerBehandlung()
            KzFehler = True

            ' Prüfen ob mehr als 127 mögliche Verbindungen zwischen allen Start-
            ' und Zielgleisen vorhanden sind
        ElseIf (GBS_AnzWeiStra - 1) * 2 + 2 > 255 Then
            ' This test allows at most 127 kept pairs. With 127, (127 - 1) * 2 + 2 = 254 passes;
            ' with 128 it gives 256 and raises E-F33-P6807. Both errors set KzFehler.
            Call P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F33-P6807"
            Fehl_Inserts(0) = GBS_AnzWeiStra.ToString
            Fehl_Detail = True
            Call P99_FehlerBehandlung()
            KzFehler = True
        End If

    End Sub

#End Region

#Region "Private Sub P68WegNord(ByVal Weg_Nord As Boolean,ByRef StrX As Short,ByRef StrY As Short,ByRef KzOK As Boolean)"
    '****************************************************************************************
    '*
    Private Sub P68WegNord(ByVal Weg_Nord As Boolean, ByRef StrX As Short, ByRef StrY As Short,
                           ByRef KzOK As Boolean)
        '*
        '**********************************************************************************
        '* bei Norden:
        '*   Wenn GBS_WeiStep(n).n = false 
        '*   dann Norden aufnehmen und GBS_WeiStep(n).n = true sowie GBS_WeiStep(n).w = N  
        '*   und in StrY entsprechend korrigieren; KzOK = True
        '**********************************************************************************
        '*

        KzOK = False

        ' Takes the north way only if it is open and its N flag at the current step
        ' GBS_WeiStep_Ind is still False. The flag then stays set until backtracking clears it, so
        ' a return to this fork cannot pick north again.
        If (Weg_Nord = True) Then
            If (GBS_WeiStep_N(GBS_WeiStep_Ind) = False) Then
                GBS_WeiStep_N(GBS_WeiStep_Ind) = True
                GBS_WeiStep_W(GBS_WeiStep_Ind) = "N"

                ' North lowers Y by one, for example from 5 to 4; the caller then advances X.
                StrY -= 1

                KzOK = True
            End If
        End If

    End Sub

#End Region

#Region "Private Sub P68WegMitte(ByVal Weg_Mitte As Boolean,ByRef StrX As Short,ByRef StrY As Short,ByRef KzOK As Boolean)"
    '****************************************************************************************
    '*
    Private Sub P68WegMitte(ByVal Weg_Mitte As Boolean, ByRef StrX As Short, ByRef StrY As Short,
                            ByRef KzOK As Boolean)
        '*
        '**********************************************************************************
        '* bei Mitte:
        '*   Wenn GBS_WeiStep(n).m = false 
        '*   dann Mitte aufnehmen und GBS_WeiStep(n).m = true sowie GBS_WeiStep(n).w = M
        '*   und in StrY entsprechend korrigieren; KzOK = True
        '**********************************************************************************
        '*
        KzOK = False

        ' Same scheme as the north helper, using the M flag of the current step; the caller
        ' advances X alone.
        If (Weg_Mitte = True) Then
            If (GBS_WeiStep_M(GBS_WeiStep_Ind) = False) Then
                GBS_WeiStep_M(GBS_WeiStep_Ind) = True
                GBS_WeiStep_W(GBS_WeiStep_Ind) = "M"

                ' StrY bleibt unverändert, da Geradeausfahrt

                KzOK = True
            End If
        End If

    End Sub

#End Region

#Region "Private Sub P68WegSued(ByVal Weg_Süd As Boolean,ByRef StrX As Short,ByRef StrY As Short,ByRef KzOK As Boolean)"
    '****************************************************************************************
    '*
    Private Sub P68WegSued(ByVal Weg_Süd As Boolean, ByRef StrX As Short, ByRef StrY As Short,
                           ByRef KzOK As Boolean)
        '*
        '**********************************************************************************
        '* bei Süden:
        '*   Wenn GBS_WeiStep(n).s = false 
        '*   dann Süden aufnehmen und GBS_WeiStep(n).s = true sowie GBS_WeiStep(n).w = S
        '*   und in StrY entsprechend korrigieren; KzOK = True
        '**********************************************************************************
        '*

        KzOK = False

        ' Same scheme as the north helper, using the S flag of the current step.
        If (Weg_Süd = True) Then
            If (GBS_WeiStep_S(GBS_WeiStep_Ind) = False) Then
                GBS_WeiStep_S(GBS_WeiStep_Ind) = True
                GBS_WeiStep_W(GBS_WeiStep_Ind) = "S"

                ' South raises Y by one, for example from 5 to 6.
                StrY += 1

                KzOK = True
            End If
        End If

    End Sub

#End Region

#Region "Private Sub P68A_MoeglicheVerbindung(ByVal vs As Byte,ByVal vz As Byte,ByVal rs As Char)"
    '****************************************************************************************
    '*
    Private Sub P68A_MoeglicheVerbindung(ByVal vs As Byte, ByVal vz As Byte, ByVal rs As Char)
        '*
        '**********************************************************************************
        '* Listet mögliche Verbindungen zwischen zwei Start-Ziel-Gleisen auf unter Berück-
        '* sichtigung der Dienstplan-Analogieregelung.
        '* Für die derart ermittelten Alternativverbindungen wird eine Weichenstrasse an-
        '* gelegt und inkl. Zielgleisrichtung in der Strassentabelle abgespeichert.
        '**********************************************************************************
        '* EINGABEPARAMETER
        '* vs: Von StaZi-Gleis, für welches die alternative Verbindung angelegt werden soll
        '* vz: Zu StaZi-Gleis, für welches die alternative Verbindung angelegt werden soll
        '* rs: Richtung des von-Gleises
        '*
        '* VERWENDETE FELDER
        '* GBS_WeiStra_Ziel
        '* GBS_WeiStra_Start
        '* GBS_WeiStra_Richt
        '* GBS_WeiStra_Ind
        '* GBS_WeiStra_AnmWeich_X
        '* GBS_WeiStra_AnmWeich_Y
        '**********************************************************************************
        '*

        Dim Kz As Boolean

        ' Kz stays False unless the check in P68D_WeichenstrassenDienstplanAnalogie sets it, and a
        ' True Kz rejects the pair.
        Kz = False

        ' That check runs only when GlAnl_GBS_DiPlaAnalogie is set; otherwise every pair passed in
        ' is stored.
        If (GlAnl_GBS_DiPlaAnalogie = True) Then
            ' Mögliche Verbindung zwischen von und zu StaZi-Gleis aufgrund der Dienstplananalogieregelung möglich?
            Call P68D_WeichenstrassenDienstplanAnalogie(vs, vz, Kz)
        End If
        If (Kz = True) Then Exit Sub

        ' Mögliche Verbindung besteht --> abspeichern in den GBS_Strassentabellen
        GBS_WeiStra_Start(GBS_WeiStra_Ind) = vs
        ' The pair goes in at GBS_WeiStra_Ind. ErstStep and the AnmWeich coordinates start at 0,
        ' and ErstStep is filled in later during the path walk in
        ' P68_GBS_MoeglicheVerbindungenErmitteln.
        GBS_WeiStra_Ziel(GBS_WeiStra_Ind) = vz
        GBS_WeiStra_Richt(GBS_WeiStra_Ind) = rs
        GBS_WeiStra_ErstStep(GBS_WeiStra_Ind) = 0
        GBS_WeiStra_AnmWeich_X(GBS_WeiStra_Ind) = 0
        GBS_WeiStra_AnmWeich_Y(GBS_WeiStra_Ind) = 0

        GBS_WeiStra_Ind += 1

        ' Nach erfüllter Verbindungsermittlung --> Dimension der Felder aller GBS_WeiStra ggf. anpassen
        If (GBS_WeiStra_Ind > GBS_WeiStra_Dim) Then
            ' The arrays hold indices 0 to GBS_WeiStra_Dim, so once the next free index passes
            ' that bound, all six grow by five slots while ReDim Preserve keeps the stored
            ' entries. For example, with Dim 9 the tenth pair leaves Ind at 10, and Dim becomes
            ' 14.
            GBS_WeiStra_Dim += 5
            ReDim Preserve GBS_WeiStra_Start(GBS_WeiStra_Dim)
            ReDim Preserve GBS_WeiStra_Ziel(GBS_WeiStra_Dim)
            ReDim Preserve GBS_WeiStra_Richt(GBS_WeiStra_Dim)
            ReDim Preserve GBS_WeiStra_ErstStep(GBS_WeiStra_Dim)
            ReDim Preserve GBS_WeiStra_AnmWeich_X(GBS_WeiStra_Dim)
            ReDim Preserve GBS_WeiStra_AnmWeich_Y(GBS_WeiStra_Dim)
        End If

    End Sub

#End Region

End Class
