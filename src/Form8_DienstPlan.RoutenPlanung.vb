' Plans a route across the track grid for the current schedule entry. It walks column by column
' from the start track toward the target track, records each step in the per-entry DiPla_Weg_*
' arrays of PlanEx_Main, and backtracks to earlier branch points when a path dead-ends.
' P11_RoutenPlanung checks distance and direction, then loops: P87_FolgeWegAlternativen reports
' which north, middle and south continuations exist, and P11WegNord, P11WegMitte and P11WegSued
' claim one untried option at the current step. Walk state lives in form fields (xWeg, StrX, StrY,
' StrY_Alt, StrStepX/Y, Weg_Nord/Mitte/Süd, KzZielRicht_WO), so the three helpers only make sense
' inside that loop. P12_PixelEinstellung separately turns the grid position into pixel values for
' the zoom level.
Option Explicit On
Option Strict On

Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

#Region "Beschreibung"
    '**************************************
    '* RoutenPlanung V10
    '**************************************

#End Region

#Region "Variablen"
    '--------
    '--Form--   
    '-allgemein-

    '--------
    '-Lokale Variablen-  


#End Region

#Region "Prozeduren DiPla_RoutenPlanung"
    ''' <summary>
    ''' Plans the route for entry DiPla_Index and target slot DiPla_IndexZielGl. With KzWegZwei
    ''' True, xWeg is kept from the previous call instead of restarting at 0, and the branch
    ''' preference order is flipped. KzFehler comes back True from every error exit; success leaves
    ''' it False and sets KzWeicheSchaltErl. Control runs as a GoTo state machine: L_Schleife1
    ''' handles one column, Postensuche_ende advances, Weg_Postensuche backtracks, and StrassenEnde
    ''' finishes.
    ''' </summary>
    Private Sub P11_RoutenPlanung(ByRef KzWegZwei As Boolean, ByRef KzFehler As Boolean)
        'KzWegZwei --> Das Symbol soll von rechts nach links fahren

        Dim iy As Byte
        Dim StartGleisX As Short
        Dim StartGleisY As Short
        Dim PosAktuellX As Short
        Dim PosAktuellY As Short
        Dim Start_EndeX As Short
        Dim Start_EndeY As Short
        Dim GleisSymb As Byte

        Dim xWeg_Alt As Byte
        Dim KzOK As Boolean

        KzFehler = False
        ' The start coordinates come from the station table entry of the schedule's start track;
        ' the walk itself begins one step beyond this cell.
        StartGleisX = PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.DiPla_StartGleis(PlanEx_Main.DiPla_Index))
        StartGleisY = PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.DiPla_StartGleis(PlanEx_Main.DiPla_Index))

        ' Posx/Posy is the position that the horizontal and vertical distances are measured
        ' against, and it decides whether the walk runs east or west.
        PosAktuellX = PlanEx_Main.Posx
        PosAktuellY = PlanEx_Main.Posy

        ' Symbols 3 and 12 get their horizontal distance directly; any other symbol must appear in
        ' the west or east end-track lists, searched over indices 0 to 100.
        GleisSymb = PlanEx_Main.GlAnl_GleisSymbol(StartGleisX, StartGleisY)


        '--------------------------
        '-Ziel ist in Fahrtrichtung möglich?
        '--------------------------
        If GleisSymb = 3 Then
            ' For symbol 3, alignment 0 or 1 measures StartX minus PosX, and other alignments PosX
            ' minus StartX. A negative result means the position lies against the track's
            ' direction, and the "< 2" test below refuses it.
            If PlanEx_Main.GlAnl_Ausrichtung(StartGleisX, StartGleisY) = 0 Or PlanEx_Main.GlAnl_Ausrichtung(StartGleisX, StartGleisY) = 1 Then
                Start_EndeX = CShort(StartGleisX - PosAktuellX)
            Else
                Start_EndeX = CShort(PosAktuellX - StartGleisX)
            End If
        ElseIf GleisSymb = 12 Then
            ' For symbol 12 the distance is taken as an absolute value, so a position on either
            ' side is accepted.
            If StartGleisX < PosAktuellX Then
                Start_EndeX = CShort(PosAktuellX - StartGleisX)
            Else
                Start_EndeX = CShort(StartGleisX - PosAktuellX)
            End If
        Else
            ' A start track on a west end gets PosX minus StartX; the GoTo skips the east search
            ' so a later match there cannot overwrite this value.
            For iy = 0 To 100
                If StartGleisX = PlanEx_Main.GlAnl_EndGleiseWest(iy) Then
                    Start_EndeX = CShort(PosAktuellX - StartGleisX)
                    GoTo Entfernung_Ermittelt
                End If
            Next iy

            ' If the start X is in neither list, Start_EndeX keeps its default 0 and the request
            ' is refused as too close.
            For iy = 0 To 100
                If StartGleisX = PlanEx_Main.GlAnl_EndGleiseOst(iy) Then
                    Start_EndeX = CShort(StartGleisX - PosAktuellX)
                    Exit For
                End If
            Next iy

        End If
Entfernung_Ermittelt:


        '--------------------------
        '-Start- u. Zielgleis zu dicht beieinander?
        '--------------------------
        If Start_EndeX < 2 Then
            ' Fewer than two columns apart, including 0 or negative distances: the target slot is
            ' set to 255 and control falls out of this If straight into Planen_Ende, which reports
            ' E-F08-P11F0.
            PlanEx_Main.DiPla_ZielGleise(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl) = 255

        Else
            ' The vertical distance is absolute. Each column step moves StrY by at most one row,
            ' so the row offset has to fit into the horizontal distance.
            If PosAktuellY < StartGleisY Then
                Start_EndeY = CShort(StartGleisY - PosAktuellY)
            Else
                Start_EndeY = CShort(PosAktuellY - StartGleisY)
            End If
            ' Symbol 2 allows as many rows as columns, other symbols one fewer. With Start_EndeX =
            ' 5 and Start_EndeY = 5, symbol 2 passes, while any other symbol fails because 5 > 4.
            ' A failure sets the target slot to 255 and reports E-F08-P11F0.
            If PlanEx_Main.GlAnl_GleisSymbol(StartGleisX, StartGleisY) = 2 Then
                'Gleis ist BÜ
                If Start_EndeY > Start_EndeX Then
                    PlanEx_Main.DiPla_ZielGleise(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl) = 255
                    GoTo Planen_Ende
                End If
            Else
                If Start_EndeY > Start_EndeX - 1 Then
                    PlanEx_Main.DiPla_ZielGleise(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl) = 255
                    GoTo Planen_Ende
                End If
            End If


            ' A target east of the start runs with StrStepX = 1 and direction "O"; otherwise
            ' StrStepX = -1 and direction "W". KzZielRicht_WO is a form field that keeps its
            ' value, so a call whose direction contradicts one already set ends in
            ' FehlerAusgang_3.
            If StartGleisX < PosAktuellX Then
                If KzZielRicht_WO = "W" Then
                    GoTo FehlerAusgang_3
                End If
                KzZielRicht_WO = "O"c
                StrStepX = 1

                ' Only a symbol 2 start leaves diagonally. Alignment 0 or 3 gives StrStepY -1
                ' heading east and +1 heading west; other alignments give the reverse. Every other
                ' symbol starts level.
                If PlanEx_Main.GlAnl_GleisSymbol(StartGleisX, StartGleisY) = 2 Then
                    If PlanEx_Main.GlAnl_Ausrichtung(StartGleisX, StartGleisY) = 0 Or PlanEx_Main.GlAnl_Ausrichtung(StartGleisX, StartGleisY) = 3 Then
                        StrStepY = -1
                    Else
                        StrStepY = 1
                    End If
                Else
                    StrStepY = 0
                End If
            Else
                If KzZielRicht_WO = "O" Then
                    GoTo FehlerAusgang_3
                End If
                KzZielRicht_WO = "W"c
                StrStepX = -1

                If PlanEx_Main.GlAnl_GleisSymbol(StartGleisX, StartGleisY) = 2 Then
                    If PlanEx_Main.GlAnl_Ausrichtung(StartGleisX, StartGleisY) = 0 Or PlanEx_Main.GlAnl_Ausrichtung(StartGleisX, StartGleisY) = 3 Then
                        StrStepY = 1
                    Else
                        StrStepY = -1
                    End If
                Else
                    StrStepY = 0
                End If
            End If

            ' "S" is chosen when the start row is smaller than PosY, since south means a larger Y,
            ' as in P11WegSued; "X" means both are on the same row.
            If StartGleisY = PosAktuellY Then
                KzZielRicht_NS = "X"c
            ElseIf StartGleisY < PosAktuellY Then
                KzZielRicht_NS = "S"c
            Else
                KzZielRicht_NS = "N"c
            End If

            ' On a first attempt the route is rebuilt from step 0. With KzWegZwei the field keeps
            ' the step reached before, unless WegVorschrift replaces it below.
            If KzWegZwei = False Then
                xWeg = 0
            End If

            ' With WegVorschrift the walk resumes at step xWeg_Aufsatz from the cell already
            ' stored there, so the steps before it stay unchanged.
            If WegVorschrift = True Then
                xWeg = xWeg_Aufsatz
                StrX = PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg)
                StrY = PlanEx_Main.DiPla_Weg_Y(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg)
                StrY_Alt = StrY
            Else
                ' StrY_Alt takes the StrY left behind by earlier code before StrY is moved to the
                ' start cell plus one step.
                StrY_Alt = StrY ' Initialisierung
                StrX = PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.DiPla_StartGleis(PlanEx_Main.DiPla_Index))
                StrY = PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.DiPla_StartGleis(PlanEx_Main.DiPla_Index))
                StrX += StrStepX
                StrY += StrStepY
            End If

' Each pass handles cell (StrX, StrY) at step xWeg; backtracking also re-enters here with the
' restored branch cell.
L_Schleife1:
            ' The target is reached when the cell's start/target id equals the id stored in the
            ' target slot.
            If PlanEx_Main.GlAnl_StartZiel(StrX, StrY) = PlanEx_Main.DiPla_ZielGleise(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl) Then
                'Ziel erreicht ---> End-Sub
                GoTo StrassenEnde
            Else
                'Ziel nicht erreicht --> Prüfen wie es weiter geht
                'Wird eine Alternativen - Fahrstrasse gesucht
                If PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) <> "V" Then
                    ' Any step not marked "V" is recorded again. Its coordinates go in as bytes,
                    ' and V becomes "P" for symbols 4 to 11 and "X" otherwise. This also
                    ' overwrites an "A" left by backtracking until the alternatives are evaluated
                    ' again below.
                    PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = CByte(StrX)
                    PlanEx_Main.DiPla_Weg_Y(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = CByte(StrY)
                    If PlanEx_Main.GlAnl_GleisSymbol(StrX, StrY) > 3 And PlanEx_Main.GlAnl_GleisSymbol(StrX, StrY) < 12 Then
                        PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "P"c
                    Else
                        PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "X"c
                    End If
                Else
                    'Fehler --> Weg ist schon belegt --> Dennoch als unmöglich kennzeichnen
                    For iy = CByte(xWeg + 1) To CByte(PlanEx_Main.DiPla_DimWeg - 1)
                        ' Reaching a "V" step resets every later step to "X" and clears its tried
                        ' flags, so anything planned beyond it is discarded.
                        PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = "X"c
                        PlanEx_Main.DiPla_Weg_N(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
                        PlanEx_Main.DiPla_Weg_M(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
                        PlanEx_Main.DiPla_Weg_S(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
                    Next
                End If


                PlanEx_Main.DiPla_Weg_R(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = KzZielRicht_WO 'ZielRichtung merken (kz_W, KZ_O)

                ' A "V" step replays its stored branch W instead of asking for alternatives; "M"
                ' or any other value leaves StrY unchanged.
                If PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "V" Then ' Entspricht auf welchem Gleis bereits ein Posten versucht zu gehen
                    'Nach unten/oben oder gerade --> Gleis nach unten verschoben (oder nach oben)
                    'Das Gleis ist zu merken, Damit, wenn kein Weiter kommen mehr geht, auf das Sackgleis in der
                    'richtigen Richtung gegangen wird.
                    StrY_Alt = StrY
                    Select Case PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg)

                        Case "N"c
                            StrY -= CShort(1)

                        Case "S"c
                            StrY += CShort(1)

                    End Select
                Else
                    '------------------------
                    '-nächsten Schritt vorschlagen-
                    '------------------------
                    Call PlanEx_Main.P87_FolgeWegAlternativen(Weg_Nord, Weg_Mitte, Weg_Süd, _
                                                  StrX, StrY, StrY_Alt, StrStepX, StrStepY, KzZielRicht_WO)

                    ' P87_FolgeWegAlternativen has filled Weg_Nord, Weg_Mitte and Weg_Süd for the
                    ' next column; StrY_Alt now holds this step's row, taken before any shift made
                    ' below.
                    StrY_Alt = StrY

                    ' A single option is taken without setting its tried flag, and V stays "P" or
                    ' "X", so backtracking passes over this step. With two or three options, V
                    ' becomes "A", marking a branch point that Weg_Postensuche can return to.
                    If Weg_Nord = False And Weg_Mitte = False And Weg_Süd = False Then
                        'Kein Weiter gesehen:

                        GoTo Weg_Postensuche
                    ElseIf Weg_Nord = False And Weg_Süd = False Then 'Gleise parallel
                        PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "M"c
                    ElseIf Weg_Nord = False And Weg_Mitte = False Then
                        StrY += CShort(1)
                        PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "S"c
                    ElseIf Weg_Süd = False And Weg_Mitte = False Then
                        StrY -= CShort(1)
                        PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "N"c
                    Else
                        'Mehrere Wege möglich, Wahl über:Methode --> Fahrstrasse
                        PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "A"c

                        ' The KzFahrStr_L, _R and _M flags are checked in that order. The first
                        ' option in each sequence is only a preference: every P11Weg* helper
                        ' refuses an option that is absent or already tried at this step, and the
                        ' next one is attempted. Example: KzFahrStr_L heading "O" without
                        ' KzWegZwei tries north, then middle, then south.
                        If KzFahrStr_L = True Then
                            If KzZielRicht_WO = "O" Then 'Gilt für Fahrtrichtung Linksfahrend
                                If KzWegZwei = True Then
                                    GoTo P11WegSüd
                                Else
                                    GoTo P11WegNord
                                End If
                            Else 'Gilt für Fahrtrichtung Rechtsfahrend
                                If KzWegZwei = True Then
                                    GoTo P11WegNord
                                Else
                                    GoTo P11WegSüd
                                End If
                            End If
                        ElseIf KzFahrStr_R = True Then
                            If KzZielRicht_WO = "O" Then 'Gilt für Fahrtrichtung Linksfahrend
                                If KzWegZwei = True Then
                                    GoTo P11WegNord
                                Else
                                    GoTo P11WegSüd
                                End If
                            Else 'Gilt für Fahrtrichtung Rechtsfahrend
                                If KzWegZwei = True Then
                                    GoTo P11WegSüd
                                Else
                                    GoTo P11WegNord
                                End If
                            End If
                        ElseIf KzFahrStr_M = True Then

                            ' For KzFahrStr_M heading east, KzWegZwei tries north, south, then
                            ' middle. Otherwise south comes first when PosY is greater than StrY,
                            ' and middle comes first in all other cases.
                            If KzZielRicht_WO = "O" Then 'Gilt für Fahrtrichtung Linksfahrend
                                If KzWegZwei = True Then 'Symbol soll links-rechts Fahren
                                    GoTo Mitte_Nord
                                End If
                                If PosAktuellY > StrY Then
                                    P11WegSued(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                    P11WegMitte(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                    P11WegNord(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                Else
                                    P11WegMitte(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                    P11WegSued(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                    P11WegNord(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                End If
                                GoTo Weg_Postensuche
                            Else
                                If KzWegZwei = True Then 'Symbol soll links-rechts Fahren
                                    GoTo Mitte_Süd
                                End If
                                ' Heading west without KzWegZwei, north comes first when PosY is
                                ' less than StrY; otherwise the order is middle, north, south.
                                If PosAktuellY < StrY Then
                                    P11WegNord(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                    P11WegMitte(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                    P11WegSued(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                Else
                                    P11WegMitte(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                    P11WegNord(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                    P11WegSued(KzOK)
                                    If KzOK = True Then GoTo Postensuche_ende
                                End If
                                GoTo Weg_Postensuche
                            End If


                        Else
                            'Fahrstrasse egal

                            If KzZielRicht_WO = "O" And KzWegZwei = False Or KzZielRicht_WO = "W" And KzWegZwei = True Then GoTo P11WegSüd

                        End If

' This label is reached by GoTo for KzFahrStr_L/R. With no Fahrstrasse flag set, "O" without
' KzWegZwei or "W" with it jumps to P11WegSüd, and every other case falls through to here. If all
' three options fail, the step is exhausted and Weg_Postensuche backtracks.
P11WegNord:
                        P11WegNord(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende
                        P11WegMitte(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende
                        P11WegSued(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende

                        GoTo Weg_Postensuche

P11WegSüd:
                        P11WegSued(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende
                        P11WegMitte(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende
                        P11WegNord(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende

                        GoTo Weg_Postensuche

' Mitte_Süd and Mitte_Nord try the straight option last.
Mitte_Süd:

                        P11WegSued(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende
                        P11WegNord(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende
                        P11WegMitte(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende

                        GoTo Weg_Postensuche

Mitte_Nord:


                        P11WegNord(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende
                        P11WegSued(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende
                        P11WegMitte(KzOK)
                        If KzOK = True Then GoTo Postensuche_ende

                        GoTo Weg_Postensuche
                    End If
                End If

            End If

' An option was claimed, so the walk advances one column; StrX above 100 counts as a dead end and
' starts backtracking.
Postensuche_ende:
            StrX += StrStepX

            If StrX > 100 Then GoTo Weg_Postensuche

            'Fahrwegabschnitt inkrementieren wenn DiPla_Weg frei
            If xWeg = 254 Then
                ' The step counter is a Byte, so 254 is the last usable step. Going past it raises
                ' A-F08-P1106 and sets KzGeneralStop instead of overflowing.
                Call PlanEx_Main.P98_FehlerBehandlungGrundstellen()
                PlanEx_Main.Fehl_Art = "A"c
                PlanEx_Main.Fehl_Code = "A-F08-P1106"
                PlanEx_Main.Fehl_Detail = True
                Call PlanEx_Main.P99_FehlerBehandlung()
                PlanEx_Main.KzGeneralStop = True
                KzFehler = True
                Exit Sub
            Else
                xWeg += CByte(1)
            End If

            ' Once xWeg exceeds DimWeg - 2, P60_DimDiAnpassenWege is called before the next write
            ' to step xWeg, and to xWeg + 1 at the end.
            If xWeg > PlanEx_Main.DiPla_DimWeg - 2 Then
                Call PlanEx_Main.P60_DimDiAnpassenWege()
            End If
            GoTo L_Schleife1

' Backtracking steps back until a branch point marked "A" is found, then retries that cell with
' its remaining options.
Weg_Postensuche:
            '----------------------------------------------------
            '-keinen Weg mehr gefunden, irgendwie nicht weiter geht--> Zurücklaufen-
            '----------------------------------------------------

            If xWeg = 0 Then
                ' Back at step 0 with no branch left: the tried flags are cleared up to the 255
                ' terminator, and the route is reported as impossible.
                For iy = 0 To CByte(PlanEx_Main.DiPla_DimWeg - 1)
                    If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = 255 Then Exit For
                    PlanEx_Main.DiPla_Weg_N(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
                    PlanEx_Main.DiPla_Weg_M(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
                    PlanEx_Main.DiPla_Weg_S(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
                Next
                GoTo FehlerAusgang_1 'Keinen Weiterweg gefunden --> Unmöglich
            End If

            'Bisheriger Weg und auch das vorhandene Gleis sind schon versucht --> zurücknehmen und anderes Gleis versuchen

            xWeg_Alt = xWeg 'Merken für den Fall das man früher anfangen muss nach Aufsätzen zu suchen
            ' xWeg_Alt keeps the failed step, so the flags are cleared from there onward while the
            ' branch step's own tried flags stay set.
            xWeg -= CByte(1)
            ' A "V" step cannot be undone, so backtracking into one ends in FehlerAusgang_2.
            If PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "V" Then GoTo FehlerAusgang_2 'geht nicht weiter --> Kein Weg mehr offen


            ' A non-branch step has no alternatives left, so the label is re-entered to go one
            ' step further back.
            If PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) <> "A" Then
                'Aktuellen StrCode zurücksetzen
                '-Damit auch das Folgegleis nicht zu besetzten mehr gilt
                GoTo Weg_Postensuche
            End If

            ' This restores the branch cell. The loop then reads the alternatives at this cell
            ' again, and the helpers skip any option whose N/M/S flag is still set. Example: if
            ' north was tried at step 7, the retry takes middle or south; if neither remains,
            ' backtracking continues to step 6.
            StrX = PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg)
            StrY = PlanEx_Main.DiPla_Weg_Y(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg)

            'Weg zurücknehmen, und andere Möglichkeit prüfen
            PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "X"c

            ' Later steps get fresh tried flags, so a different branch here can explore them
            ' again; the loop stops at the first X entry equal to 255.
            For iy = xWeg_Alt To CByte(PlanEx_Main.DiPla_DimWeg - 1)
                If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = 255 Then Exit For
                PlanEx_Main.DiPla_Weg_N(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
                PlanEx_Main.DiPla_Weg_M(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
                PlanEx_Main.DiPla_Weg_S(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, iy) = False
            Next


            ' StrY_Alt becomes the row of the step before the branch, matching what it held when
            ' this cell was first reached.
            If Not xWeg = 0 Then
                StrY_Alt = PlanEx_Main.DiPla_Weg_Y(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, CByte(xWeg - 1))
            Else
                StrY_Alt = StrY
            End If

            GoTo L_Schleife1

StrassenEnde:

            ' The target cell itself is not recorded. Step xWeg gets X = 128 as the end mark, and
            ' step xWeg + 1 gets X = 255, the terminator that the clearing loops stop at. xWeg is
            ' at most 254 here, so xWeg + 1 still fits a byte.
            PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = 128
            PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "X"c
            PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "X"c
            PlanEx_Main.DiPla_Weg_R(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "X"c

            PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, CShort(xWeg + 1)) = 255
            PlanEx_Main.DiPla_Weg_V(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg + 1) = "X"c
            PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg + 1) = "X"c
            PlanEx_Main.DiPla_Weg_R(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg + 1) = "X"c

            ' P14_WeichenStrasseMarkieren receives the full step range 0 to DimWeg - 1.
            Call P14_WeichenStrasseMarkieren(0, CByte(PlanEx_Main.DiPla_DimWeg - 1), Nothing, Nothing)
            KzWeicheSchaltErl = True
            Exit Sub
        End If

' Reached after either distance check has set the target slot to 255; this is the only exit of
' kind "E", and it leaves Fehl_Detail unset.
Planen_Ende:
        '-------------------------------------------
        '-Symbol steht bereits unmittelbar vor dem Ziel-
        '-------------------------------------------
        Call PlanEx_Main.P98_FehlerBehandlungGrundstellen()
        PlanEx_Main.Fehl_Art = "E"c
        PlanEx_Main.Fehl_Code = "E-F08-P11F0"
        Call PlanEx_Main.P99_FehlerBehandlung()
        KzFehler = True
        Exit Sub

' Every error exit first resets with P98_FehlerBehandlungGrundstellen, then sets the kind and code
' before P99_FehlerBehandlung, and returns KzFehler True. This one handles a direction conflict.
FehlerAusgang_3:
        '----------------------------------------
        '-Falls Symbol links- oder rechts fahrend und Wiedererwarten nun gedreht steht-
        '----------------------------------------

        Call PlanEx_Main.P98_FehlerBehandlungGrundstellen()
        PlanEx_Main.Fehl_Art = "A"c
        PlanEx_Main.Fehl_Code = "A-F08-P11F2"
        PlanEx_Main.Fehl_Detail = True
        Call PlanEx_Main.P99_FehlerBehandlung()
        KzFehler = True
        Exit Sub

' Backtracking reached step 0 without finding a branch point.
FehlerAusgang_1:
        '--------------------------------
        '-kein Weg  zum Zielgleis existiert-
        '--------------------------------
        Call PlanEx_Main.P98_FehlerBehandlungGrundstellen()
        PlanEx_Main.Fehl_Art = "A"c
        PlanEx_Main.Fehl_Code = "A-F08-P11F3"
        PlanEx_Main.Fehl_Detail = True
        Call PlanEx_Main.P99_FehlerBehandlung()
        KzFehler = True
        Exit Sub

' Backtracking ran into a "V" step.
FehlerAusgang_2:
        '---------------------------
        '-Kein Weg mehr gefunden, irgendwie nicht weiter geht-
        '---------------------------

        Call PlanEx_Main.P98_FehlerBehandlungGrundstellen()
        PlanEx_Main.Fehl_Art = "A"c
        PlanEx_Main.Fehl_Code = "A-F08-P11F4"
        PlanEx_Main.Fehl_Detail = True
        Call PlanEx_Main.P99_FehlerBehandlung()
        KzFehler = True
        Exit Sub

    End Sub

    ''' <summary>
    ''' Claims north at step xWeg if P87_FolgeWegAlternativen reported it and its N flag is still
    ''' False. It then sets the flag, writes W = "N" and moves StrY one row up (minus 1). KzOK False
    ''' tells the caller to try the next option. It reads and writes the same form fields as
    ''' P11_RoutenPlanung, so it only works inside that loop.
    ''' </summary>
    Private Sub P11WegNord(ByRef KzOK As Boolean)
        'Weg schon InSicht genommen --> Abbruch
        KzOK = False
        If Weg_Nord = True Then
            If PlanEx_Main.DiPla_Weg_N(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = False Then
                PlanEx_Main.DiPla_Weg_N(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = True
                PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "N"c
                StrY -= CShort(1)
                KzOK = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as P11WegNord for the straight option, using the M flag and W = "M"; StrY is left
    ''' unchanged.
    ''' </summary>
    Private Sub P11WegMitte(ByRef KzOK As Boolean)
        KzOK = False
        If Weg_Mitte = True Then
            If PlanEx_Main.DiPla_Weg_M(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = False Then
                PlanEx_Main.DiPla_Weg_M(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = True
                PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "M"c
                KzOK = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as P11WegNord for south, using the S flag and W = "S"; StrY moves one row down (plus
    ''' 1).
    ''' </summary>
    Private Sub P11WegSued(ByRef KzOK As Boolean)
        KzOK = False
        If Weg_Süd = True Then
            If PlanEx_Main.DiPla_Weg_S(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = False Then
                PlanEx_Main.DiPla_Weg_S(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = True
                PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = "S"c
                StrY += CShort(1)
                KzOK = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sets the square cell size Breite/Höhe for ZoomStufe and the pixel origin Pixx/Pixy as
    ''' Posx/Posy times that size.
    ''' </summary>
    Private Sub P12_PixelEinstellung()
        'Ermittelt die verschiedenen Parameter aus dem aktuellen ZoomStufe

        Select Case PlanEx_Main.ZoomStufe
            ' Example: Posx 10 and Posy 4 at zoom 0 give Pixx 120 and Pixy 48.
            Case 0
                Breite = 12
                Höhe = 12
                Pixx = CShort(PlanEx_Main.Posx * 12)
                Pixy = CShort(PlanEx_Main.Posy * 12)

            Case 1
                Breite = 17
                Höhe = 17
                Pixx = CShort(PlanEx_Main.Posx * 17)
                Pixy = CShort(PlanEx_Main.Posy * 17)

            Case 2
                Breite = 35
                Höhe = 35
                Pixx = CShort(PlanEx_Main.Posx * 35)
                Pixy = CShort(PlanEx_Main.Posy * 35)

            Case Else
                '= 3
                Breite = 51
                ' Any ZoomStufe other than 0, 1 or 2 uses the 51-pixel cell. CShort throws
                ' OverflowException if a product exceeds 32767, for example Posx above 642 at this
                ' size.
                Höhe = 51
                Pixx = CShort(PlanEx_Main.Posx * 51)
                Pixy = CShort(PlanEx_Main.Posy * 51)

        End Select

    End Sub


#End Region


End Class
