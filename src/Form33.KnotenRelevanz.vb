' Works out which node numbers along planned switch routes matter and files them into shared
' conflict tables, then reconciles and prunes them. P20 runs a fixed chain of steps (P27, then P68
' only when GBS is wanted, then P21 to P25) and stops after P68, P22 or P25 once KzFehler is set.
' P22 walks two sources of path steps, the GBS switch streets and the DiPla route plans. For each
' step it builds a six-character key, finds it in Kno_Sarea, gets the switch function from P30 and
' relevance from P22A, and asks P22B for a number per node field. Later passes merge first- and
' second-path nodes, count uses in Kno_AnzProKnoten and clear nodes used fewer than twice. P11
' separately compares the target and actual direction of a follow-up end point and returns 1 or 2.
Partial Public Class Form33
    Inherits System.Windows.Forms.Form




    '******************************************************************************
    '* Korrekturmerkmal für den Folgeendpunkt (Richtungslagen Streckenweiche)     *
    '* ermitteln.                                                                 *
    '******************************************************************************
    Private Sub P11_KorrFolgeEnd(ByRef s As Byte, ByRef r As Byte, ByRef l As Byte, ByRef ans_s As Byte, ByRef ans_r As Byte, ByRef ap As Byte, ByRef KorrFolgeEnd As Byte)

        ' Both directions end up as "O" or "W"; only these two letters are compared below.
        Dim Ri_Soll, Ri_Ist As Char, GleisNr As Byte

        ' The default result is 1, meaning no correction. Only a mismatch of the two directions
        ' sets 2, and the ans_s > 14 branch returns the 1 unchanged.
        KorrFolgeEnd = 1

        ' When ans_s is above 14 the branch is empty, so neither direction is computed and
        ' KorrFolgeEnd stays 1.
        If ans_s > 14 Then

            'Folgeendpunkt = Anschlusspunkt (nur Relevanz für bestehende Strecke)

        Else

            'Solldrehschalterstellung bzw. Ist-Richtung der Weiche ermitteln
            If s > 13 Then
                ' A row index s above 13 counts as "O" without reading GBlock_KzWinkel.
                Ri_Soll = "O"
            Else
                ' Angle codes 0, 2 and 3 mean "O" and any other code means "W"; for example, code
                ' 1 gives "W".
                If GBlock_KzWinkel(s, r, l) = 0 Or GBlock_KzWinkel(s, r, l) = 2 Or GBlock_KzWinkel(s, r, l) = 3 Then
                    Ri_Soll = "O"
                Else
                    Ri_Soll = "W"
                End If
            End If

            'Ist-Richtung (geradeaus oder abzweig) des Folgeendpunktes ermitteln
            If ans_s > 13 Then
                Ri_Ist = "O"
            Else
                ' The own side indexes GBlock_KzWinkel with l directly, but the follow-up side
                ' first maps its connection point ap to a track number through GlNrTab and uses
                ' that as the third index.
                GleisNr = GlNrTab(ans_s, ans_r, ap)
                ' The same code mapping as the target side applies: codes 0, 2 and 3 give "O", all
                ' others "W".
                If GBlock_KzWinkel(ans_s, ans_r, GleisNr) = 0 Or GBlock_KzWinkel(ans_s, ans_r, GleisNr) = 2 Or GBlock_KzWinkel(ans_s, ans_r, GleisNr) = 3 Then
                    Ri_Ist = "O"
                Else
                    Ri_Ist = "W"
                End If
            End If


            '*** Richtungslagen miteinander vergleichen ***
            Select Case Ri_Soll
                Case "O"

                    ' Example: target "O" and actual "W" gives 2, while "O" and "O" leaves 1.
                    If Ri_Ist = "W" Then
                        KorrFolgeEnd = 2
                    End If

                Case "W"

                    ' The mirror case: target "W" against actual "O" also gives 2.
                    If Ri_Ist = "O" Then
                        KorrFolgeEnd = 2
                    End If

            End Select

        End If


    End Sub

    '******************************************************************************
    '* Ermittelt Nummereierungsknoten für die einzelnen Zielgleise                *
    '*                                                                            *
    '******************************************************************************

    Private Sub P20_SteuerStrecken()

        'Ermittelt die Priorität(en) welchr(e) mit dem Gleis kollidiert(en)
        P27_PrioVorkommenErmitteln()

        'Wenn GBS aufgerufre worden ist..........
        If PlanEx_Main.GBS_Gewuenscht = True Then
            ' Possible GBS connections are worked out before any node checks, but only when GBS is
            ' wanted. An error here ends the chain before P21 runs.
            P68_GBS_MoeglicheVerbindungenErmitteln()
            If KzFehler = True Then Exit Sub
        End If


        'Liegt Knoten im Gleisfeld ?
        P21_KnotenImGleisfeldFeststellen()

        'Ist Knoten für Teilsystem relevant??
        P22_KnotenRelevanzFeststellen()
        ' If P22 could not find a step key it has set KzFehler, so switches, passive targets and
        ' control sections are not processed.
        If KzFehler = True Then Exit Sub

        'Weichen verwalten
        P23_WeichenVerwalten()

        'Passiv-Ziele verwalten
        P24_PassivZieleVerwalten()

        'Steuerstrecken definieren
        P25_SteuerStreckeDefinieren()
        If KzFehler = True Then Exit Sub


    End Sub


    '******************************************************************************
    '* Knoten relevant für Durchrutschstrecken ?                                  *
    '******************************************************************************
    Private Sub P22_KnotenRelevanzFeststellen()
        Dim Funktion As Char
        Dim KzTeilweg As Char
        ' This holds the position of the matched key in Kno_Sarea, which is passed on to P22B.
        Dim IndexKno_Ind As Byte
        Dim Zaehler_1 As Byte
        Dim Zaehler_2 As Byte
        Dim Zaehler_ZG As Byte
        Dim Zaehler_Kno As Byte
        Dim Zaehler_Weg As Short
        Dim IndexWegZiele As Byte
        Dim Zaehler_3 As Byte
        Dim KzRelevant As Boolean
        Dim KzBenutzt As Boolean
        Dim Soll_Knoten As Short
        Dim Folgende As Short

        Dim ap As Byte
        Dim WegNr As Byte
        Dim Nri_s As Byte
        Dim Nri_r As Byte
        Dim Nri_IndBlo As Byte
        Dim Nri_Start_s As Byte
        Dim Nri_Start_a As Byte
        ' The buffer must already be six characters long, because the Mid$ statement replaces
        ' characters in place and never lengthens the string.
        Dim Nri_Sarea As String = "      "
        Dim Nri_Knoten As String
        Dim Nri_ans_r As Short
        Dim Nri_Prev As Short
        Dim Nri_WegEin As Char
        Dim Nri_WegEinPhys As Char
        ' This is the second index into the conflict arrays: 0 when targets share one row,
        ' otherwise the target index.
        Dim KonfliktZaehler As Byte


        'GBS: Relevante Steuerstrecken feststellen....
        '---------------------------------------------
        If PlanEx_Main.GBS_Gewuenscht = True Then

            ' The GBS usage counters and their dimension marker are reset before the street walk,
            ' which fills them through P3222.
            ReDim GBS_Knoten_AnzVerwend(0)
            GBS_Knoten_AnzVerwend_Dim = 0
            Zaehler_1 = 0
            ' The outer loop runs over GBS switch streets, indexed by Zaehler_1.
            Do

                ' On the first pass Folgende is still 0, so the test reads GBS_WeiStep_X(1). Later
                ' it looks one past the step where the previous street stopped; a 255 there ends
                ' all streets.
                If Zaehler_1 > PlanEx_Main.GBS_WeiStra_Dim Or GBS_WeiStep_X(Folgende + 1) = 255 Then Exit Do

                ' All streets share one set of step arrays, and each street starts at its own
                ' GBS_WeiStra_ErstStep index.
                Folgende = PlanEx_Main.GBS_WeiStra_ErstStep(Zaehler_1)

                ' The write position into this street's row of GBS_WeiStra_Knoten starts at 0
                ' again.
                GBS_WeiStra_Knoten_Ind = 0
                Do

                    ' A step X of 128 ends the current street. A start value of 255 skips the
                    ' street entirely.
                    If GBS_WeiStep_X(Folgende) = 128 Or GBS_WeiStra_Start(Zaehler_1) = 255 Then Exit Do

                    ' The step's X and Y coordinates index the layout tables for symbol, alignment
                    ' and the twelve-character node string.
                    Nri_s = GBS_WeiStep_X(Folgende)
                    Nri_r = GBS_WeiStep_Y(Folgende)
                    Nri_IndBlo = GlAnl_GleisSymbol(Nri_s, Nri_r)
                    ap = GlAnl_Ausrichtung(Nri_s, Nri_r)
                    Nri_Knoten = GlAnl_Knoten(Nri_s, Nri_r)
                    ' The node string is four 3-character fields, one per Zaehler_3 0 to 3. Twelve
                    ' dashes means no field is set, so the step is skipped.
                    If Nri_Knoten <> "------------" Then

                        '*** der 'Previous'-Weg eingang wird ermettelt (bleibt gleich) ***
                        '*****************************************************************
                        '******************************************************************
                        'WegEingang für Nebenstrecken = M
                        If Folgende <> PlanEx_Main.GBS_WeiStra_ErstStep(Zaehler_1) Then
                            ' Any later step takes the W value of the step before it as its
                            ' physical entry.
                            Nri_WegEinPhys = GBS_WeiStep_W(Folgende - 1)
                        Else
                            ' The first step of a street has no predecessor, so its physical entry
                            ' is "M".
                            Nri_WegEinPhys = "M"
                        End If

                        'KorrSolArea bestimmen, für die WegEin-Bestimmung
                        Nri_Start_s = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.GBS_WeiStra_Start(Zaehler_1)), PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.GBS_WeiStra_Start(Zaehler_1)))
                        ' The symbol and alignment of the street's start track, found through the
                        ' StaZi coordinates, are inputs for P31.
                        Nri_Start_a = PlanEx_Main.GlAnl_Ausrichtung(PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.GBS_WeiStra_Start(Zaehler_1)), PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.GBS_WeiStra_Start(Zaehler_1)))
                        If Folgende <> PlanEx_Main.GBS_WeiStra_ErstStep(Zaehler_1) Then
                            ' After the first step P31 gets the current step index as Nri_Prev,
                            ' and Nri_ans_r points at the previous step.
                            Nri_ans_r = Folgende - 1
                            Nri_Prev = Folgende
                        Else
                            ' The first step passes 0 as Nri_Prev, and Nri_ans_r points at the
                            ' step itself.
                            Nri_ans_r = Folgende
                            Nri_Prev = 0
                        End If
                        Nri_WegEinPhys = GBS_WeiStep_W(Nri_ans_r)
                        ' P31 derives the logical entry Nri_WegEin from the previous index, the
                        ' start track data, the step's R and the physical entry.
                        Call P31_WegEingangErmitteln(Nri_Prev, Nri_Start_s, Nri_Start_a, GBS_WeiStep_R(Folgende), Nri_WegEinPhys, Nri_WegEin)


                        'Prevous/Start-Index auf Knotenarray ebstimmen zur Kontrolle
                        Mid$(Nri_Sarea, 1, 2) = Nri_IndBlo.ToString("00")
                        ' Key layout: characters 1 and 2 are the block symbol as two digits, 3 is
                        ' the alignment, 4 the step's R, 5 the logical entry and 6 the step's W.
                        ' For example, symbol 9 with alignment 2 starts the key with "092".
                        Mid$(Nri_Sarea, 3, 1) = ap.ToString("0")
                        Mid$(Nri_Sarea, 4, 1) = GBS_WeiStep_R(Folgende)
                        Mid$(Nri_Sarea, 5, 1) = Nri_WegEin
                        Mid$(Nri_Sarea, 6, 1) = GBS_WeiStep_W(Folgende)

                        ' This is a linear search of Kno_Sarea slots 0 to 200. Without a match the
                        ' For loop leaves IndexKno_Ind at 201.
                        For IndexKno_Ind = 0 To 200
                            If Kno_Sarea(IndexKno_Ind) = Nri_Sarea Then Exit For
                        Next IndexKno_Ind
                        ' A value of 201 means the key is unknown. Error A-F33-P2203 is raised
                        ' with the key as insert, both error flags are set, and the whole
                        ' procedure ends.
                        If IndexKno_Ind > 200 Then
                            P98_FehlerBehandlungGrundstellen()
                            Fehl_Art = "A"c
                            Fehl_Code = "A-F33-P2203"
                            Fehl_Inserts(0) = Nri_Sarea
                            Fehl_Detail = True
                            P99_FehlerBehandlung()
                            Me.Refresh()
                            KzFehler = True
                            PlanEx_Main.KzFehler = True
                            Exit Sub
                        End If


                        '*** Knoten auf relevanz prüfen ***
                        '**********************************
                        'M : Weichenfunktion feststellen
                        '*******************************
                        Call P30_WeichenFunktionErmitteln(Nri_IndBlo, ap, GBS_WeiStep_R(Folgende), Nri_WegEin, GBS_WeiStep_W(Folgende), Funktion)
                        ' P30 may raise an error, in which case the remaining steps are abandoned.
                        If KzFehler = True Then Exit Sub

                        'M : Knoten für Teilsystem relevant ? (zuerst eine Knoten als 'Soll-Knoten' feststellen)
                        '***************************************************************************************
                        Call P22A_KnotenRelevanzFeststellen(Funktion, Nri_IndBlo, ap, Nri_Knoten, Nri_WegEin, KzRelevant)


                        'M : Wenn Knoten für Teilsystem relevant ist ...
                        '***********************************************
                        If KzRelevant = True Then
                            ' The four three-character node fields are checked in order, and
                            ' fields holding "---" are skipped.
                            For Zaehler_3 = 0 To 3

                                ' The number is reset so that a field for which P22B yields
                                ' nothing stores nothing.
                                Soll_Knoten = 0

                                If Mid$(Nri_Knoten, 1 + (Zaehler_3 * 3), 3) <> "---" Then

                                    ' P22B returns the node number for this field and sets
                                    ' KzTeilweg, which P22C uses afterwards.
                                    Call P22B_KnotenNummerFeststellen(Zaehler_3, Funktion, Nri_Knoten, KzTeilweg, IndexKno_Ind, Soll_Knoten)

                                    ' Zero means this field gives no node number, so nothing is
                                    ' stored or counted.
                                    If Soll_Knoten <> 0 Then

                                        'Der soll_Knoten in die Nummerieungsliste übertragen
                                        GBS_WeiStra_Knoten(Zaehler_1, GBS_WeiStra_Knoten_Ind) = Soll_Knoten
                                        ' After storing, P3220 advances GBS_WeiStra_Knoten_Ind, so
                                        ' each number gets its own slot in this street's row.
                                        Call P3220_GBSWeiStraKnotenInd_Einstellen()


                                        'M : Knotenausgänge und deren Wege verwalten
                                        '*******************************************
                                        Call P22C_KnotenAusgaengeVerwalten(Soll_Knoten, Nri_s, Nri_r, KzTeilweg)


                                        'DMerken von N.....
                                        Call P3222_GBS_Knoten_AnzVerwendEinstellen(Soll_Knoten)

                                    End If

                                End If

                            Next Zaehler_3

                        End If

                    End If

                    ' Steps are walked one by one. When the 128 terminator stops the loop,
                    ' Folgende still points at it, which the outer check relies on.
                    Folgende = Folgende + 1

                Loop

                ' The loop then moves on to the next switch street.
                Zaehler_1 = Zaehler_1 + 1

            Loop

        End If


        'Relevante Steuerstrecken feststellen....
        '----------------------------------------
        IndexWegZiele = 0
        ' The outer loop runs over route plans 0 to DiPla_Index-1, and does nothing when
        ' DiPla_Index is 0.
        Do

            If IndexWegZiele > PlanEx_Main.DiPla_Index - 1 Then Exit Do

            ' The three output positions start at 0 for each plan.
            PlanEx_Main.DiPla_IndKnoten = 0
            PlanEx_Main.DiPla_IndKnoWeg1 = 0
            PlanEx_Main.DiPla_IndKnoWeg2 = 0

            Zaehler_ZG = 0
            Do

                ' A plan has at most eight target tracks, and a 255 ends the list early.
                If Zaehler_ZG > 7 OrElse DiPla_ZielGleise(IndexWegZiele, Zaehler_ZG) = 255 Then Exit Do


                'Knoten auf Relevanz überprüfen: eine Steuerstrecke ist noch notwendig
                WegNr = 1

                ' Each target starts on path 1 at step 0. WegNr changes to 2 at the first 128
                ' marker.
                Zaehler_Weg = 0
                ' With ZielGleisPlus set, the positions are not reset per target, so all targets
                ' of the plan keep appending to the same row-0 lists.
                If DiPla_ZielGleisPlus(IndexWegZiele) = False Then '1. und 2. weg zusammen ausgeben
                    PlanEx_Main.DiPla_IndKnoten = 0
                    PlanEx_Main.DiPla_IndKnoWeg1 = 0
                    PlanEx_Main.DiPla_IndKnoWeg2 = 0
                End If


                Do
                    ' The walk stops at DiPla_DimWeg or at a step X of 255.
                    If Zaehler_Weg > PlanEx_Main.DiPla_DimWeg Or DiPla_Weg_X(IndexWegZiele, Zaehler_ZG, Zaehler_Weg) = 255 Then Exit Do

                    ' A 128 separates the first path from the second. The marker step itself
                    ' yields no node.
                    If DiPla_Weg_X(IndexWegZiele, Zaehler_ZG, Zaehler_Weg) = 128 Then
                        WegNr = 2
                    Else

                        'Knotendaten ermitteln..Nri_....
                        Nri_s = DiPla_Weg_X(IndexWegZiele, Zaehler_ZG, Zaehler_Weg)
                        ' Node data is read from the layout tables exactly as in the GBS pass.
                        Nri_r = DiPla_Weg_Y(IndexWegZiele, Zaehler_ZG, Zaehler_Weg)
                        Nri_IndBlo = GlAnl_GleisSymbol(Nri_s, Nri_r)
                        ap = GlAnl_Ausrichtung(Nri_s, Nri_r)
                        Nri_Knoten = GlAnl_Knoten(Nri_s, Nri_r)
                        If Nri_Knoten <> "------------" Then


                            '*** der 'Previous'-Weg eingang wird ermettelt (bleibt gleich) ***
                            '*****************************************************************
                            '******************************************************************
                            'WegEingang für Nebenstrecken = M
                            If Zaehler_Weg <> 0 Then
                                ' When the previous step's W is "X", the step's own W is used as
                                ' the physical entry instead of the previous one.
                                If DiPla_Weg_W(IndexWegZiele, Zaehler_ZG, Zaehler_Weg - 1) = "X" Then
                                    Nri_WegEinPhys = DiPla_Weg_W(IndexWegZiele, Zaehler_ZG, Zaehler_Weg)
                                Else
                                    Nri_WegEinPhys = DiPla_Weg_W(IndexWegZiele, Zaehler_ZG, Zaehler_Weg - 1)
                                End If
                            Else
                                ' Step 0 has no predecessor, so its entry is "M".
                                Nri_WegEinPhys = "M"
                            End If

                            'KorrSolArea bestimmen, für die WegEin-Bestimmung
                            Nri_Start_s = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.DiPla_StartGleis(IndexWegZiele)), PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.DiPla_StartGleis(IndexWegZiele)))
                            ' The plan's start track supplies the symbol and alignment that P31
                            ' needs.
                            Nri_Start_a = PlanEx_Main.GlAnl_Ausrichtung(PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.DiPla_StartGleis(IndexWegZiele)), PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.DiPla_StartGleis(IndexWegZiele)))
                            ' Nri_ans_r follows the same "X" rule: after an "X" it points at this
                            ' step, otherwise at the previous one.
                            If Zaehler_Weg <> 0 Then
                                If DiPla_Weg_W(IndexWegZiele, Zaehler_ZG, Zaehler_Weg - 1) = "X" Then
                                    Nri_ans_r = Zaehler_Weg
                                Else
                                    Nri_ans_r = Zaehler_Weg - 1
                                End If
                            Else
                                Nri_ans_r = Zaehler_Weg
                            End If
                            Nri_WegEinPhys = DiPla_Weg_W(IndexWegZiele, Zaehler_ZG, Nri_ans_r)
                            If WegNr = 2 Then
                                ' On path 2 the 128 marker came earlier, so Zaehler_Weg is at
                                ' least 1 and index Zaehler_Weg-1 exists. After an "X"
                                ' predecessor, P31 gets 0 as the previous index, like a first
                                ' step.
                                If DiPla_Weg_W(IndexWegZiele, Zaehler_ZG, Zaehler_Weg - 1) = "X" Then
                                    Call P31_WegEingangErmitteln(0, Nri_Start_s, Nri_Start_a, DiPla_Weg_R(IndexWegZiele, Zaehler_ZG, Zaehler_Weg), Nri_WegEinPhys, Nri_WegEin)
                                Else
                                    Call P31_WegEingangErmitteln(Zaehler_Weg, Nri_Start_s, Nri_Start_a, DiPla_Weg_R(IndexWegZiele, Zaehler_ZG, Zaehler_Weg), Nri_WegEinPhys, Nri_WegEin)
                                End If
                            Else
                                ' On path 1 P31 always receives the step index itself.
                                Call P31_WegEingangErmitteln(Zaehler_Weg, Nri_Start_s, Nri_Start_a, DiPla_Weg_R(IndexWegZiele, Zaehler_ZG, Zaehler_Weg), Nri_WegEinPhys, Nri_WegEin)

                            End If
                            'Prevous/Start-Index auf Knotenarray ebstimmen zur Kontrolle

                            Mid$(Nri_Sarea, 1, 2) = Nri_IndBlo.ToString("00")
                            ' The key uses the same six-character layout as in the GBS pass.
                            Mid$(Nri_Sarea, 3, 1) = ap.ToString("0")
                            Mid$(Nri_Sarea, 4, 1) = DiPla_Weg_R(IndexWegZiele, Zaehler_ZG, Zaehler_Weg)
                            Mid$(Nri_Sarea, 5, 1) = Nri_WegEin
                            Mid$(Nri_Sarea, 6, 1) = DiPla_Weg_W(IndexWegZiele, Zaehler_ZG, Zaehler_Weg)

                            ' The search is the same linear one, with 201 meaning no match.
                            For IndexKno_Ind = 0 To 200
                                If Kno_Sarea(IndexKno_Ind) = Nri_Sarea Then Exit For
                            Next IndexKno_Ind

                            ' An unknown key raises the same error code as the GBS pass and stops
                            ' the procedure.
                            If IndexKno_Ind > 200 Then
                                P98_FehlerBehandlungGrundstellen()
                                Fehl_Art = "A"c
                                Fehl_Code = "A-F33-P2203"
                                Fehl_Inserts(0) = Nri_Sarea
                                Fehl_Detail = True
                                P99_FehlerBehandlung()
                                Me.Refresh()
                                KzFehler = True
                                PlanEx_Main.KzFehler = True
                                Exit Sub
                            End If


                            '*** Knoten auf relevanz prüfen ***
                            '**********************************
                            'M : Weichenfunktion feststellen
                            '*******************************
                            Call P30_WeichenFunktionErmitteln(Nri_IndBlo, ap, DiPla_Weg_R(IndexWegZiele, Zaehler_ZG, Zaehler_Weg), Nri_WegEin, DiPla_Weg_W(IndexWegZiele, Zaehler_ZG, Zaehler_Weg), Funktion)
                            ' An error from P30 ends the procedure here as well.
                            If KzFehler = True Then Exit Sub

                            'M : Knoten für Teilsystem relevant ? (zuerst eine Knoten als 'Soll-Knoten' feststellen)
                            '***************************************************************************************
                            Call P22A_KnotenRelevanzFeststellen(Funktion, Nri_IndBlo, ap, Nri_Knoten, Nri_WegEin, KzRelevant)


                            'M : Wenn Knoten für Teilsystem relevant ist ...
                            '***********************************************
                            If KzRelevant = True Then
                                ' Each of the four node fields is handled as in the GBS pass.
                                For Zaehler_3 = 0 To 3

                                    Soll_Knoten = 0

                                    If Mid$(Nri_Knoten, 1 + (Zaehler_3 * 3), 3) <> "---" Then

                                        Call P22B_KnotenNummerFeststellen(Zaehler_3, Funktion, Nri_Knoten, KzTeilweg, IndexKno_Ind, Soll_Knoten)

                                        If Soll_Knoten <> 0 Then


                                            '!!! verhindert, das schon übernommene Knoten noch einmal nummeriert werden !!!
                                            'Dadurch wird die Zahl oder das Wahrheitsgehalt des kollidierenden
                                            'Knoten ermittelt. Ist nur eine gemeinsame Nummerierung in einer Strecke
                                            'vorhanden, wird kein Grenzzeichen ausgegeben
                                            '-----------------------------------------------------------------------
                                            If DiPla_ZielGleisPlus(IndexWegZiele) = True Then
                                                ' With ZielGleisPlus all targets write to conflict
                                                ' row 0; otherwise each target uses its own row. For
                                                ' example, target 3 without plus writes to row 3.
                                                KonfliktZaehler = 0
                                            Else
                                                KonfliktZaehler = Zaehler_ZG
                                            End If

                                            ' Path 1 nodes go to DiPla_KonfliktKnoWeg1 and path 2
                                            ' nodes to DiPla_KonfliktKnoWeg2. Each store is
                                            ' followed by advancing that list's position.
                                            If WegNr = 1 Then
                                                DiPla_KonfliktKnoWeg1(IndexWegZiele, KonfliktZaehler, PlanEx_Main.DiPla_IndKnoWeg1) = Soll_Knoten
                                                Call P3202_DiPla_NaechstenIndKnoWeg1Einstellen()
                                            Else
                                                DiPla_KonfliktKnoWeg2(IndexWegZiele, KonfliktZaehler, PlanEx_Main.DiPla_IndKnoWeg2) = Soll_Knoten
                                                Call P3203_DiPla_NaechstenIndKnoWeg2Einstellen()
                                            End If

                                            'M : Knotenausgänge und deren Wege verwalten
                                            '*******************************************
                                            Call P22C_KnotenAusgaengeVerwalten(Soll_Knoten, Nri_s, Nri_r, KzTeilweg)

                                        End If

                                    End If
                                Next Zaehler_3
                            End If

                        End If
                    End If

                    ' The walk continues with the next step of this target.
                    Zaehler_Weg = Zaehler_Weg + 1

                Loop

                Zaehler_ZG = Zaehler_ZG + 1

            Loop

            ' The walk continues with the next route plan.
            IndexWegZiele = IndexWegZiele + 1

        Loop

        '*** Wenn ein Knoten, der in mehreren Strecken kollidiert, nur in einer kollidiert, !!!
        '***-> Kollision entfernen bzw. auf Null setzen                                    !!!
        '*************************************************************************************
        IndexWegZiele = 0
        ' This loop is tested at the bottom, so plan 0 and target 0 are always processed once,
        ' even when DiPla_Index is 0.
        Do

            Zaehler_ZG = 0
            Do

                ' Merged nodes are written from position 0 for each target.
                PlanEx_Main.DiPla_IndKnoten = 0
                'Wenn prim "Zweitweg" besteht ist der Knochen bereits im Teilsys. berücksichtigt
                'und braucht nur einmal übertragen zu werden
                If DiPla_ZweitWeg(IndexWegZiele) = False Then

                    'Jeden Knoten (hier kollidierter Knoten in prim Weg) überprüfen, ob in sec Weg schon enthalten
                    For Zaehler_Kno = 0 To PlanEx_Main.DiPla_DimKnoWeg1

                        ' Without a second path, every nonzero path-1 node moves into
                        ' DiPla_KonfliktKnoten and is cleared from Weg1.
                        If DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno) <> 0 Then

                            'Neues Knotenarray....ohne bereits in Teilsys. berücksichtigte Knoten
                            DiPla_KonfliktKnoten(IndexWegZiele, Zaehler_ZG, PlanEx_Main.DiPla_IndKnoten) = DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno)
                            DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno) = 0
                            Call P3201_DiPla_NaechstenIndKnotenEinstellen()

                        End If

                    Next Zaehler_Kno

                Else

                    'Knotenfeld prim Weg entleeren....
                    Zaehler_Kno = 0
                    ' With a second path, only nodes found in both lists move, and both entries
                    ' are cleared. Example: Weg1 {12, 15} and Weg2 {15, 20} give KonfliktKnoten
                    ' {15}, leaving 12 in Weg1 and 20 in Weg2.
                    Do

                        If DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno) <> 0 Then

                            Zaehler_3 = 0
                            Do

                                If DiPla_KonfliktKnoWeg2(IndexWegZiele, Zaehler_ZG, Zaehler_3) = DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno) Then

                                    DiPla_KonfliktKnoten(IndexWegZiele, Zaehler_ZG, PlanEx_Main.DiPla_IndKnoten) = DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno)
                                    Call P3201_DiPla_NaechstenIndKnotenEinstellen()
                                    DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno) = 0
                                    DiPla_KonfliktKnoWeg2(IndexWegZiele, Zaehler_ZG, Zaehler_3) = 0
                                    ' Stopping at the first match means one path-1 node clears at
                                    ' most one path-2 entry.
                                    Exit Do

                                End If

                                Zaehler_3 = Zaehler_3 + 1

                            Loop While Zaehler_3 <= PlanEx_Main.DiPla_DimKnoWeg2

                        End If

                        Zaehler_Kno = Zaehler_Kno + 1

                    Loop While Zaehler_Kno <= PlanEx_Main.DiPla_DimKnoWeg1

                End If

                ' Each merged node is counted once, at the Kno_Ind that P3204 sets from the node
                ' number.
                For Zaehler_Kno = 0 To PlanEx_Main.DiPla_DimKnoten

                    If DiPla_KonfliktKnoten(IndexWegZiele, Zaehler_ZG, Zaehler_Kno) <> 0 Then

                        Call P3204_Index_Kno_IndEinstellen(DiPla_KonfliktKnoten(IndexWegZiele, Zaehler_ZG, Zaehler_Kno))
                        Kno_AnzProKnoten(Kno_Ind) = Kno_AnzProKnoten(Kno_Ind) + 1

                    End If

                Next Zaehler_Kno

                ' With a second path, nodes left in only one path are counted too. A shared node
                ' therefore adds 1 once, and each path-only node adds 1.
                If DiPla_ZweitWeg(IndexWegZiele) = True Then

                    For Zaehler_Kno = 0 To PlanEx_Main.DiPla_DimKnoWeg1

                        If DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno) <> 0 Then

                            'Die kollidierende, jedoch schon berücksichtigte Knoten in der Knoten-Tabelle zählen
                            '!!! verhindert, das schon übernommene Knoten noch einmal nummeriert werden !!!
                            '------------------------------------------------------------------------------
                            Call P3204_Index_Kno_IndEinstellen(DiPla_KonfliktKnoWeg1(IndexWegZiele, Zaehler_ZG, Zaehler_Kno))
                            Kno_AnzProKnoten(Kno_Ind) = Kno_AnzProKnoten(Kno_Ind) + 1

                        End If

                    Next Zaehler_Kno

                    For Zaehler_Kno = 0 To PlanEx_Main.DiPla_DimKnoWeg2

                        If DiPla_KonfliktKnoWeg2(IndexWegZiele, Zaehler_ZG, Zaehler_Kno) <> 0 Then

                            'Die kollidierende, jedoch schon berücksichtigte Knoten in der Knoten-Tabelle zählen
                            '!!! verhindert, das schon übernommene Knoten noch einmal nummeriert werden !!!
                            '------------------------------------------------------------------------------
                            Call P3204_Index_Kno_IndEinstellen(DiPla_KonfliktKnoWeg2(IndexWegZiele, Zaehler_ZG, Zaehler_Kno))
                            Kno_AnzProKnoten(Kno_Ind) = Kno_AnzProKnoten(Kno_Ind) + 1

                        End If

                    Next Zaehler_Kno

                End If

                ' The loop moves on to the next target; the bottom test stops after eight targets
                ' or at a 255.
                Zaehler_ZG += 1

            Loop Until Zaehler_ZG > 7 OrElse DiPla_ZielGleise(IndexWegZiele, Zaehler_ZG) = 255

            IndexWegZiele = IndexWegZiele + 1

        Loop While IndexWegZiele < PlanEx_Main.DiPla_Index

        '*** führenden Knoten ermitteln, wenn der gesamte Betriebsknoten ohne Mitbebutzung ist ***
        '******************************************************************************************
        If PlanEx_Main.DiPla_DimKnoten <> 0 Then

            ' Only plans with a single target (index 1 is 255) or with ZielGleisPlus are pruned,
            ' and only row 0 is looked at.
            For IndexWegZiele = 0 To PlanEx_Main.DiPla_Index - 1

                If DiPla_ZielGleise(IndexWegZiele, 1) = 255 Or DiPla_ZielGleisPlus(IndexWegZiele) = True Then

                    For Zaehler_Kno = 0 To PlanEx_Main.DiPla_DimKnoten

                        ' A node is cleared only when P22D reports it unused in GBS and its count
                        ' is below 2.
                        Call P22D_PruefenObKnotenInGBSbenutzt(DiPla_KonfliktKnoten(IndexWegZiele, 0, Zaehler_Kno), KzBenutzt)
                        If KzBenutzt = False Then

                            'Nicht relevante und GBS-Benutzte Knoten freilegen, um neu zu verwalten....
                            '---------------------------------------------------------------------------
                            If Kno_AnzProKnoten(DiPla_KonfliktKnoten(IndexWegZiele, 0, Zaehler_Kno)) < 2 Then
                                ' Such a node is left at 0, so later steps treat the slot as
                                ' empty.
                                DiPla_KonfliktKnoten(IndexWegZiele, 0, Zaehler_Kno) = 0
                            End If

                        End If
                    Next Zaehler_Kno
                    For Zaehler_Kno = 0 To PlanEx_Main.DiPla_DimKnoWeg1

                        ' Path-1 leftovers are pruned with the same rule.
                        Call P22D_PruefenObKnotenInGBSbenutzt(DiPla_KonfliktKnoWeg1(IndexWegZiele, 0, Zaehler_Kno), KzBenutzt)
                        If KzBenutzt = False Then

                            'Nicht relevante und GBS-Benutzte Knoten freilegen, um neu zu verwalten....
                            '---------------------------------------------------------------------------
                            If Kno_AnzProKnoten(DiPla_KonfliktKnoWeg1(IndexWegZiele, 0, Zaehler_Kno)) < 2 Then
                                ' Clearing to 0 marks the slot as empty.
                                DiPla_KonfliktKnoWeg1(IndexWegZiele, 0, Zaehler_Kno) = 0
                            End If
                        End If
                    Next Zaehler_Kno

                    For Zaehler_Kno = 0 To PlanEx_Main.DiPla_DimKnoWeg2
                        ' Path-2 leftovers are pruned with the same rule.
                        Call P22D_PruefenObKnotenInGBSbenutzt(DiPla_KonfliktKnoWeg2(IndexWegZiele, 0, Zaehler_Kno), KzBenutzt)

                        If KzBenutzt = False Then

                            'Nicht relevante und GBS-Benutzte Knoten freilegen, um neu zu verwalten....
                            '---------------------------------------------------------------------------
                            If Kno_AnzProKnoten(DiPla_KonfliktKnoWeg2(IndexWegZiele, 0, Zaehler_Kno)) < 2 Then
                                ' Clearing to 0 marks the slot as empty.
                                DiPla_KonfliktKnoWeg2(IndexWegZiele, 0, Zaehler_Kno) = 0
                            End If

                        End If

                    Next Zaehler_Kno

                End If

            Next IndexWegZiele

        End If

        ' GBS street nodes with a usage count below 2 are cleared unless P22E finds them in a
        ' route plan.
        If PlanEx_Main.GBS_Gewuenscht = True Then

            ' Both bounds are inclusive, so street GBS_AnzWeiStra and slot GBS_WeiStra_Knoten_Dim
            ' are checked too.
            For Zaehler_1 = 0 To GBS_AnzWeiStra

                For Zaehler_2 = 0 To GBS_WeiStra_Knoten_Dim

                    If GBS_WeiStra_Knoten(Zaehler_1, Zaehler_2) <> 0 Then

                        Soll_Knoten = GBS_WeiStra_Knoten(Zaehler_1, Zaehler_2)
                        ' These counts were built up by P3222 during the street walk.
                        If GBS_Knoten_AnzVerwend(Soll_Knoten) < 2 Then
                            Call P22E_PruefenObKnotenInDienstplanBenutzt(Soll_Knoten, KzBenutzt)
                            If KzBenutzt = False Then GBS_WeiStra_Knoten(Zaehler_1, Zaehler_2) = 0
                        End If

                    End If

                Next Zaehler_2

            Next Zaehler_1

        End If

    End Sub

    '******************************************************************************
    '* Prüfen ob Knoten für die Steuerstrecke relevant ist.                       *
    '******************************************************************************
    Private Sub P22A_KnotenRelevanzFeststellen(ByVal Funktion As Char, ByVal s As Byte, ByVal a As Byte, ByVal Symbol_Knoten As String, ByVal WegEingang As Char, ByRef KzRelevant As Boolean)

        Dim Zaehler_1 As Byte

        ' The default is False, so every early Exit Sub below returns "not relevant".
        KzRelevant = False

        ' Only function "X" can make a node irrelevant; any other function reaches the end and
        ' returns True.
        If Funktion = "X" Then

            'Knoten ist Doppelkreuzungsweiche und somit farblich nicht anzusteuern
            If s = 4 Or s = 5 Or s = 6 Or s = 7 Or s = 10 Then

                ' With function "X", symbols 4, 5, 6, 7 and 10 are never relevant.
                Exit Sub

            ElseIf s = 9 Then

                'Eine 3-Wege-Weiche
                '-------------------
                For Zaehler_1 = 0 To 3

                    ' For symbol 9, every set field must match its required entry and alignment:
                    ' field 0 needs N and 2, field 1 N and 0, field 2 S and 3, field 3 S and 1.
                    ' Since no two fields share a requirement, two set fields always mean not
                    ' relevant.
                    If Mid$(Symbol_Knoten, 1 + (Zaehler_1 * 3), 3) <> "---" Then

                        Select Case Zaehler_1

                            Case 0

                                If WegEingang <> "N" Or a <> 2 Then
                                    Exit Sub
                                End If

                            Case 1

                                If WegEingang <> "N" Or a <> 0 Then
                                    Exit Sub
                                End If

                            Case 2

                                If WegEingang <> "S" Or a <> 3 Then
                                    Exit Sub
                                End If

                            Case Else

                                If WegEingang <> "S" Or a <> 1 Then
                                    Exit Sub
                                End If

                        End Select

                    End If

                Next Zaehler_1

            End If

        End If

        ' Reached only when no rule rejected the node, which includes function "X" with any other
        ' symbol.
        KzRelevant = True

    End Sub

End Class
