' Builds and then prunes, for every GBS route and for every timetable entry and target track, the
' lists of switches with their required status ("R" or "N"), direction, delay, track symbol and
' orientation. First the GBS route steps are copied into the GBS_WeiStra_* arrays. Then each
' timetable path is copied, split into a Weg1 and a Weg2 list at a 128 marker, and the Weg1
' entries are merged into DiPla_KonfliktWeichen while each switch's uses are counted in
' Wei_AnzProWeiche. Last, entries that no GBS route uses and that have a low count (or status "P")
' are cleared, and after that GBS entries that no timetable list uses are cleared. The phases
' share PlanEx_Main state and the write indexes advanced by the P32xx helpers, so they must run in
' this order: pruning depends on the counts from the merge and on the GBS lists from the first
' phase.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Form33
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The four phases run in one pass over shared PlanEx_Main arrays. The GBS pruning at the end
    ''' is only reached when DiPla_DimWeichen is nonzero, because it sits inside that block.
    ''' </summary>
    Private Sub P23_WeichenVerwalten()
        'Beschreibung: Sucht zu jeder Weiche unabhängig von der Durchfahrtrichtung die verschiedenen Stellungen
        '              heraus inklusive der jeweils, theoretisch, einnehmbaren Stellungen und überträgt diese
        '              in "Konfliktweichen". Bei dieser Prozedur werden die Weichen aber noch nicht als Konfliktweichen, 
        '              sondern als "einstellende Weichen" betrachtet. Anschliessend wird vom Wegendsignal bis zum
        '              Startsignal rückwärts getestet:
        '              - ob eine Weiche vom Startsignal, vom Wegendsignal oder von einem einfahrtbereiten Signal bis 
        '                das Räumen des Streckenabschnittes vor dem Wegende abgeschlossen ist, noch auf diese 
        '                Stellung umstellt oder verschliesst. Sofern nicht, wird sie nur als "verschliessende Weiche"
        '                registriert.
        '              - ob eine Weiche beim Einfahren auf die gewünschte Zugstrasse umstellt.
        '              Ist dies der Fall, erhält die "einstellende Weiche"  die Bedeutung als Konfliktweiche.
        '              Für den gesamten Dienstplan wird festgestellt: 
        '              - welche Zielgleise besetzt werden,
        '              - individuell für das Einfahrsignal "gn" und das Wegendsignal "zs3" sowie für "zs8" bei 
        '                der Zugfahrt, welche Konfliktweichen und deren Stellung und Richtung mindestens vorhanden 
        '                sein müssen, um diese Signale auf Fahrt zu überprüfen. Stehen die Weichen nicht auf 
        '                der geforderten Stellung, erfolgt ggf. das Umstellen oder Verschliessen während der 
        '                Blockaufrufprüfungen.
        Dim WeichenBenutzt As Boolean
        ' These are Byte counters, so they hold 0 to 255; under Option Strict Off the values read
        ' from the arrays are narrowed to Byte when assigned.
        Dim AktGBS_WeiStra, AktPlaTab, AktWeg, AktZiel, AktSig, AktPrüf As Byte
        ' Position in the flat GBS step arrays. It is still 0 at the first exit test of the route
        ' loop, so that test first looks at step 1.
        Dim AktWeiPos As Short
        Dim AktSigBed, AktSigStat As Byte
        ' AuszufWeiStat and AuszufWeiVerz are copied from the step's R and W fields; PrüfWei is
        ' set to "R" or "N" and stored as the entry's required status.
        Dim AuszufWeiStat, AuszufWeiVerz, PrüfWei As Char
        Dim AktSigId, AktWeiId As Byte
        ' AktWei is the running switch number from GlAnl_LfdWeicheId. WW holds a switch number
        ' during pruning, where 0 marks an empty slot.
        Dim AktWei, WW As Short
        ' KBed is 1 or 2 and picks the Weg1 or the Weg2 list; KZiel is the target slot that the
        ' entries are written into.
        Dim I, K, KZiel, KWeg, KBed As Byte
        '--------------------------------------------------------------------
        '--- Prüfen, ob Weichen in GBS-Trasse einzustellen sind
        '    ==============================================================
        If PlanEx_Main.GBS_Gewuenscht Then
            ' Routes are numbered from 0; the loop ends on either exit test, not on a fixed count.
            AktGBS_WeiStra = 0
            Do
                ' Stops after the last route index, or when the X field of the step after the
                ' current position is 255, which ends the step table. After the first route, the
                ' current position is the previous route's 128 end marker.
                If AktGBS_WeiStra > PlanEx_Main.GBS_WeiStra_Dim Or PlanEx_Main.GBS_WeiStep_X(AktWeiPos + 1) = 255 Then
                    Exit Do
                End If
                ' A start value of 255 marks an unused route slot, which is skipped without
                ' touching its entries.
                If PlanEx_Main.GBS_WeiStra_Start(AktGBS_WeiStra) <> 255 Then
                    ' Each route's steps begin at its own first step. The per-route write index is
                    ' reset so that entries start at column 0 of that route's row.
                    AktWeiPos = PlanEx_Main.GBS_WeiStra_ErstStep(AktGBS_WeiStra)
                    GBS_WeiStra_Weichen_Ind = 0
                    ' An X value of 128 marks the end of a route's steps.
                    Do While PlanEx_Main.GBS_WeiStep_X(AktWeiPos) <> 128
                        ' Steps with V = "X" are skipped but still advance AktWeiPos, so they take
                        ' up no slot in the route's lists.
                        If CStr(PlanEx_Main.GBS_WeiStep_V(AktWeiPos)) <> "X" Then    'Vorsignal
                            ' X and Y index the two-dimensional GlAnl layout arrays, which supply
                            ' the symbol, the orientation and the running switch number for the
                            ' cell.
                            AktSigId = PlanEx_Main.GBS_WeiStep_X(AktWeiPos)
                            AktWeiId = PlanEx_Main.GBS_WeiStep_Y(AktWeiPos)
                            AktSigBed = PlanEx_Main.GlAnl_GleisSymbol(AktSigId, AktWeiId)
                            AktSigStat = PlanEx_Main.GlAnl_Ausrichtung(AktSigId, AktWeiId)
                            AuszufWeiStat = PlanEx_Main.GBS_WeiStep_R(AktWeiPos)
                            AuszufWeiVerz = PlanEx_Main.GBS_WeiStep_W(AktWeiPos)
                            AktWei = PlanEx_Main.GlAnl_LfdWeicheId(AktSigId, AktWeiId)
                            ' Steps marked "A" or "V" require status "R" and force Wei_Status to
                            ' "A".
                            If CStr(PlanEx_Main.GBS_WeiStep_V(AktWeiPos)) = "A" Or CStr(PlanEx_Main.GBS_WeiStep_V(AktWeiPos)) = "V" Then      'Aufhalten
                                PrüfWei = "R"
                                ' The counter updates further down read PlanEx_Main.Wei_Ind right
                                ' after this helper is called, so this is where the index for this
                                ' switch number is set.
                                P3210_Index_Wei_IndEinstellen(AktWei)
                                PlanEx_Main.Wei_Status(AktWei) = "A"
                            Else
                                ' Level-crossing symbols are treated like an "A"/"V" step.
                                If AktSigBed = 8 Or AktSigBed = 9 Or AktSigBed = 11 Then   'Bahnübergang
                                    PrüfWei = "R"
                                    P3210_Index_Wei_IndEinstellen(AktWei)
                                    PlanEx_Main.Wei_Status(AktWei) = "A"
                                Else
                                    ' Every other step requires "N". Wei_Status becomes "P" only
                                    ' if no earlier step has already set "A". For example, a
                                    ' switch first met on an "A" step keeps "A" when a later route
                                    ' passes it normally.
                                    PrüfWei = "N"
                                    P3210_Index_Wei_IndEinstellen(AktWei)
                                    If CStr(PlanEx_Main.Wei_Status(AktWei)) <> "A" Then    'Andere Fahrstrasse
                                        PlanEx_Main.Wei_Status(AktWei) = "P"               'Bei Regelsignal verschlossen
                                    End If
                                End If
                            End If
                            ' The six GBS_WeiStra_* arrays are parallel; each entry uses the same
                            ' route row and the same column index.
                            GBS_WeiStra_Weichen(AktGBS_WeiStra, GBS_WeiStra_Weichen_Ind) = AktWei
                            GBS_WeiStra_WeiStat(AktGBS_WeiStra, GBS_WeiStra_Weichen_Ind) = PrüfWei
                            GBS_WeiStra_WeiRich(AktGBS_WeiStra, GBS_WeiStra_Weichen_Ind) = AuszufWeiStat
                            GBS_WeiStra_WeiVerz(AktGBS_WeiStra, GBS_WeiStra_Weichen_Ind) = AuszufWeiVerz
                            GBS_WeiStra_WeiSymb(AktGBS_WeiStra, GBS_WeiStra_Weichen_Ind) = AktSigBed
                            GBS_WeiStra_WeiAusr(AktGBS_WeiStra, GBS_WeiStra_Weichen_Ind) = AktSigStat
                            ' Advances GBS_WeiStra_Weichen_Ind for the next entry of this route.
                            P3221_GBSWeiStraWeichenInd_Einstellen()
                            ' Counts the switch's uses across GBS routes. The final GBS pruning
                            ' clears entries with a count below 2 that no timetable list uses.
                            P3223_GBS_Weichen_AnzVerwendEinstellen(AktWei)
                        End If
                        AktWeiPos = AktWeiPos + 1
                    Loop
                End If
                ' Moves on to the next route row. Its steps are located through
                ' GBS_WeiStra_ErstStep, not through AktWeiPos.
                AktGBS_WeiStra = AktGBS_WeiStra + 1
            Loop     '### neu ### 16.09.2010
        End If
        '---------------------------------------------------------------------------------------------------------------
        '--- Prüfen, ob andere Weichen als Weichen der Zugfahrstrasse, verfahren werden af dem Wege vom Wegendsignal 
        '    zum Startsignal
        '=============================================================
        For AktPlaTab = 0 To PlanEx_Main.DiPla_Index - 1
            ' The three write indexes restart for each timetable entry.
            PlanEx_Main.DiPla_IndWeichen = 0
            PlanEx_Main.DiPla_IndWeichWeg1 = 0
            PlanEx_Main.DiPla_IndWeichWeg2 = 0
            ' A timetable entry has at most 8 target tracks, at slots 0 to 7.
            For AktZiel = 0 To 7
                ' Without ZielGleisPlus the indexes restart for each target, so each target gets
                ' its own lists. With it they keep counting and every target writes into slot 0.
                ' For example, two targets with 3 switches each fill 6 entries of slot 0.
                If Not PlanEx_Main.DiPla_ZielGleisPlus(AktPlaTab) Then   '### neu ### 31.3.2008
                    PlanEx_Main.DiPla_IndWeichen = 0
                    PlanEx_Main.DiPla_IndWeichWeg1 = 0
                    PlanEx_Main.DiPla_IndWeichWeg2 = 0
                End If
                ' Every target starts in Weg1; a 128 marker in the path switches the rest of that
                ' target's steps to Weg2.
                KBed = 1                                                                   '8.12.06
                ' A target value of 255 ends the target list.
                If PlanEx_Main.DiPla_ZielGleise(AktPlaTab, AktZiel) = 255 Then
                    Exit For
                End If
                For AktSig = 0 To PlanEx_Main.DiPla_DimWeg - 1          '- Weg ist die Richtung "links" der Weichen
                    ' An X value of 255 ends the path of this target.
                    If PlanEx_Main.DiPla_Weg_X(AktPlaTab, AktZiel, AktSig) = 255 Then
                        Exit For
                    End If
                    ' The marker step is not skipped for this reason alone; only V = "X" skips a
                    ' step.
                    If PlanEx_Main.DiPla_Weg_X(AktPlaTab, AktZiel, AktSig) = 128 Then      '8.12.06
                        KBed = 2                                                    '8.12.06
                    End If
                    If CStr(PlanEx_Main.DiPla_Weg_V(AktPlaTab, AktZiel, AktSig)) <> "X" Then
                        AktSigId = PlanEx_Main.DiPla_Weg_X(AktPlaTab, AktZiel, AktSig)
                        AktWeiId = PlanEx_Main.DiPla_Weg_Y(AktPlaTab, AktZiel, AktSig)
                        AktSigBed = PlanEx_Main.GlAnl_GleisSymbol(AktSigId, AktWeiId)
                        AktSigStat = PlanEx_Main.GlAnl_Ausrichtung(AktSigId, AktWeiId)
                        AuszufWeiStat = PlanEx_Main.DiPla_Weg_R(AktPlaTab, AktZiel, AktSig)
                        AuszufWeiVerz = PlanEx_Main.DiPla_Weg_W(AktPlaTab, AktZiel, AktSig)
                        AktWei = PlanEx_Main.GlAnl_LfdWeicheId(AktSigId, AktWeiId)
                        ' The status rules here match the ones for GBS routes: "A"/"V" and level
                        ' crossings give "R" and status "A", everything else gives "N" and status
                        ' "P" unless the switch is already "A".
                        If CStr(PlanEx_Main.DiPla_Weg_V(AktPlaTab, AktZiel, AktSig)) = "A" Or CStr(PlanEx_Main.DiPla_Weg_V(AktPlaTab, AktZiel, AktSig)) = "V" Then      'Aufhalten
                            PrüfWei = "R"
                            P3210_Index_Wei_IndEinstellen(AktWei)
                            PlanEx_Main.Wei_Status(AktWei) = "A"
                        Else
                            If AktSigBed = 8 Or AktSigBed = 9 Or AktSigBed = 11 Then   'Bahnübergang
                                PrüfWei = "R"
                                P3210_Index_Wei_IndEinstellen(AktWei)
                                PlanEx_Main.Wei_Status(AktWei) = "A"
                            Else
                                PrüfWei = "N"
                                P3210_Index_Wei_IndEinstellen(AktWei)
                                If CStr(PlanEx_Main.Wei_Status(AktWei)) <> "A" Then
                                    PlanEx_Main.Wei_Status(AktWei) = "P"
                                End If
                            End If
                        End If
                        If Not PlanEx_Main.DiPla_ZielGleisPlus(AktPlaTab) Then      '### neu ### 31.3.2008 '### neu 5.12.2008 ###
                            KZiel = AktZiel
                        Else
                            KZiel = 0
                        End If                                          '### neu 5.12.2008 ###
                        ' The entry's six fields are written at the current index of the selected
                        ' list, and the matching helper then advances that list's index.
                        If KBed = 1 Then
                            PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg1) = AktWei
                            PlanEx_Main.DiPla_KonfliktWeiStatWeg1(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg1) = PrüfWei
                            PlanEx_Main.DiPla_KonfliktWeiRichWeg1(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg1) = AuszufWeiStat
                            PlanEx_Main.DiPla_KonfliktWeiVerzWeg1(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg1) = AuszufWeiVerz
                            PlanEx_Main.DiPla_KonfliktWeiSymbWeg1(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg1) = AktSigBed
                            PlanEx_Main.DiPla_KonfliktWeiAusrWeg1(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg1) = AktSigStat
                            P3208_DiPla_NaechstenIndWeichWeg1Einstellen()
                        Else
                            PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg2) = AktWei
                            PlanEx_Main.DiPla_KonfliktWeiStatWeg2(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg2) = PrüfWei
                            PlanEx_Main.DiPla_KonfliktWeiRichWeg2(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg2) = AuszufWeiStat
                            PlanEx_Main.DiPla_KonfliktWeiVerzWeg2(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg2) = AuszufWeiVerz
                            PlanEx_Main.DiPla_KonfliktWeiSymbWeg2(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg2) = AktSigBed
                            PlanEx_Main.DiPla_KonfliktWeiAusrWeg2(AktPlaTab, KZiel, PlanEx_Main.DiPla_IndWeichWeg2) = AktSigStat
                            P3209_DiPla_NaechstenIndWeichWeg2Einstellen()
                        End If
                    End If
                Next AktSig
            Next AktZiel
        Next AktPlaTab
        '*************************************************************************************************
        '   Verschieben der Weichen aus dem DiPla_StellWeg1/2(AktPlatab,AktZiel,AktSig) mit "A" oder "V"
        '   in die DiPla_Weichen(AktPlatab,AktZiel,AktSig)
        '   Schliessen der Konfliktweichen ab dem Einfahrsignal und ab dem Wegendsignal
        '*************************************************************************************************
        AktPlaTab = 0
        ' Merges the Weg lists into DiPla_KonfliktWeichen and counts each switch's uses, so the
        ' pruning below has counts to test.
        Do
            AktZiel = 0
            Do
                ' The merged list restarts at index 0 for each target slot.
                PlanEx_Main.DiPla_IndWeichen = 0
                ' Without a second path, every nonzero Weg1 entry is moved into the merged list
                ' and its Weg1 slot is cleared. Weg1 ends up empty, and Weg2 is left as it is.
                If Not PlanEx_Main.DiPla_ZweitWeg(AktPlaTab) Then
                    For K = 0 To PlanEx_Main.DiPla_DimWeichWeg1     '- Weg ist die Richtung "links" der Weichen
                        If PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K) <> 0 Then
                            PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K)
                            PlanEx_Main.DiPla_KonfliktWeiStat(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiStatWeg1(AktPlaTab, AktZiel, K)
                            PlanEx_Main.DiPla_KonfliktWeiRich(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiRichWeg1(AktPlaTab, AktZiel, K)
                            PlanEx_Main.DiPla_KonfliktWeiVerz(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiVerzWeg1(AktPlaTab, AktZiel, K)
                            PlanEx_Main.DiPla_KonfliktWeiSymb(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiSymbWeg1(AktPlaTab, AktZiel, K)
                            PlanEx_Main.DiPla_KonfliktWeiAusr(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiAusrWeg1(AktPlaTab, AktZiel, K)
                            P3207_DiPla_NaechstenIndWeichenEinstellen()
                            PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K) = 0
                        End If
                    Next K
                Else
                    ' With a second path, only switches found in both Weg1 and Weg2 are moved,
                    ' taking the Weg1 fields; both slots are then cleared. For example, Weg1 {5,
                    ' 7} and Weg2 {7, 9} give merged {7}, leaving Weg1 {5} and Weg2 {9}.
                    K = 0
                    Do      '- Weg ist die Richtung "links" der Weichen
                        If PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K) <> 0 Then
                            I = 0
                            Do     '### neu ###  26.11.2006
                                ' The search stops at the first match in Weg2; the loop bounds
                                ' include DiPla_DimWeichWeg2 itself.
                                If PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, I) = PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K) Then
                                    PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K)
                                    PlanEx_Main.DiPla_KonfliktWeiStat(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiStatWeg1(AktPlaTab, AktZiel, K)
                                    PlanEx_Main.DiPla_KonfliktWeiRich(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiRichWeg1(AktPlaTab, AktZiel, K)
                                    PlanEx_Main.DiPla_KonfliktWeiVerz(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiVerzWeg1(AktPlaTab, AktZiel, K)
                                    PlanEx_Main.DiPla_KonfliktWeiSymb(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiSymbWeg1(AktPlaTab, AktZiel, K)
                                    PlanEx_Main.DiPla_KonfliktWeiAusr(AktPlaTab, AktZiel, PlanEx_Main.DiPla_IndWeichen) = PlanEx_Main.DiPla_KonfliktWeiAusrWeg1(AktPlaTab, AktZiel, K)
                                    P3207_DiPla_NaechstenIndWeichenEinstellen()
                                    '########################################################################################################
                                    PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K) = 0
                                    PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, I) = 0
                                    Exit Do
                                End If
                                I = I + 1
                            Loop While I <= PlanEx_Main.DiPla_DimWeichWeg2      '### neu ###
                        End If
                        K = K + 1
                    Loop While K <= PlanEx_Main.DiPla_DimWeichWeg1
                End If
                ' Each switch in the merged list adds one to its Wei_AnzProWeiche count, indexed
                ' through Wei_Ind.
                For K = 0 To PlanEx_Main.DiPla_DimWeichen
                    If PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, K) <> 0 Then
                        P3210_Index_Wei_IndEinstellen(PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, K))
                        PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.Wei_Ind) = PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.Wei_Ind) + 1                       '15.4.2008
                    End If
                Next K
                ' With a second path, switches left in Weg1 or Weg2 are counted as well. Without
                ' one, Weg1 is empty by now and Weg2 entries are not counted.
                If PlanEx_Main.DiPla_ZweitWeg(AktPlaTab) Then
                    For K = 0 To PlanEx_Main.DiPla_DimWeichWeg1     '- Weg ist die Richtung "links" der Weichen
                        If PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K) <> 0 Then
                            P3210_Index_Wei_IndEinstellen(PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K))
                            PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.Wei_Ind) = PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.Wei_Ind) + 1
                        End If
                    Next K
                    For K = 0 To PlanEx_Main.DiPla_DimWeichWeg2     '- Weg ist die Richtung "rechts" der Weichen
                        If PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, K) <> 0 Then
                            P3210_Index_Wei_IndEinstellen(PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, K))
                            PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.Wei_Ind) = PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.Wei_Ind) + 1
                        End If
                    Next K
                End If
                AktZiel = AktZiel + 1
            Loop Until AktZiel > 7 OrElse PlanEx_Main.DiPla_ZielGleise(AktPlaTab, AktZiel) = 255
            AktPlaTab = AktPlaTab + 1
        Loop While AktPlaTab < PlanEx_Main.DiPla_Index
        '###############################################################################################
        '--- Weiche löschen, wenn das Zielgleis zum Abstellgleis gehört, benutzt wird (von einem anderen 
        '    Zielgleis, von einer anderen Fahrstrasse) oder in keinem Zielgleis benutzt wird, 
        '    ausgestellt ist aber nicht benutzt wird als Konfliktweiche.
        '################################## ### neu ### 22.2.2007
        '--- Weichen löschen, wenn die Konfliktweiche doppelt vorkommt, sofern nicht bei beiden Zielgleisen
        '    die Anzahl der Weichen verglichen werden. In der Prozedur P3207_DiPla_NaechstenIndWeichenEinstellen() wird bei 
        '    der letzten Weiche geprüft, wie oft eine Weiche vorhanden ist und ggf. die andere Weiche gelöscht.
        If PlanEx_Main.DiPla_DimWeichen <> 0 Then
            ' Clears entries in all three lists per target. A switch stays if any GBS route uses
            ' it. Otherwise it is cleared when the entry uses ZielGleisPlus, has only one target,
            ' or the switch's count is below 2, provided that the count, after a possible reset
            ' for status "P", is below 2.
            For AktPlaTab = 0 To PlanEx_Main.DiPla_Index - 1
                For AktZiel = 0 To 7
                    If PlanEx_Main.DiPla_ZielGleise(AktPlaTab, AktZiel) = 255 Then
                        Exit For
                    End If
                    For K = 0 To PlanEx_Main.DiPla_DimWeichen
                        WW = PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, K)
                        If WW <> 0 Then
                            ' A GBS route that uses the switch keeps it in every list, whatever
                            ' its count.
                            Call P23A_PruefenObWeicheInGBSbenutzt(CShort(WW), WeichenBenutzt)
                            If Not WeichenBenutzt Then
                                If PlanEx_Main.DiPla_ZielGleisPlus(AktPlaTab) Or PlanEx_Main.DiPla_ZielGleise(AktPlaTab, 1) = 255 Or PlanEx_Main.Wei_AnzProWeiche(WW) < 2 Then
                                    ' Status "P" sets the count to 0, which forces removal here.
                                    ' It also makes every later occurrence of the same switch pass
                                    ' the count test, so all of them go too.
                                    If CStr(PlanEx_Main.Wei_Status(PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, K))) = "P" Then  '24.03.2008
                                        PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, K)) = 0
                                    End If
                                    ' Clearing decrements the count but never below 0. For
                                    ' example, a switch with count 1 and status "N" is cleared and
                                    ' its count drops to 0.
                                    If PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, K)) < 2 Then
                                        WW = PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, K)
                                        PlanEx_Main.DiPla_KonfliktWeichen(AktPlaTab, AktZiel, K) = 0
                                        If PlanEx_Main.Wei_AnzProWeiche(WW) > 0 Then
                                            PlanEx_Main.Wei_AnzProWeiche(WW) = PlanEx_Main.Wei_AnzProWeiche(WW) - 1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next K
                    '####################################################################
                    For K = 0 To PlanEx_Main.DiPla_DimWeichWeg1     '- Weg ist die Richtung "links" der Weichen
                        ' Unlike the merged list, empty slots are not skipped here. P23A reports
                        ' switch 0 as unused, and the tests then read Wei_AnzProWeiche(0).
                        WW = PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K)
                        Call P23A_PruefenObWeicheInGBSbenutzt(CShort(WW), WeichenBenutzt)
                        If Not WeichenBenutzt Then
                            If PlanEx_Main.DiPla_ZielGleisPlus(AktPlaTab) Or PlanEx_Main.DiPla_ZielGleise(AktPlaTab, 1) = 255 Or PlanEx_Main.Wei_AnzProWeiche(WW) < 2 Then
                                If CStr(PlanEx_Main.Wei_Status(PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K))) = "P" Then  '24.03.2008
                                    PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K)) = 0
                                End If
                                If PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K)) < 2 Then
                                    WW = PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K)
                                    PlanEx_Main.DiPla_KonfliktWeichWeg1(AktPlaTab, AktZiel, K) = 0
                                    If PlanEx_Main.Wei_AnzProWeiche(WW) > 0 Then
                                        PlanEx_Main.Wei_AnzProWeiche(WW) = PlanEx_Main.Wei_AnzProWeiche(WW) - 1
                                    End If
                                End If
                            End If
                        End If
                    Next K
                    '####################################################################
                    For K = 0 To PlanEx_Main.DiPla_DimWeichWeg2     '- Weg ist die Richtung "rechts" der Weichen
                        ' Same pruning rules as for Weg1, applied to the "right" path list.
                        WW = PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, K)
                        Call P23A_PruefenObWeicheInGBSbenutzt(CShort(WW), WeichenBenutzt)
                        If Not WeichenBenutzt Then
                            If PlanEx_Main.DiPla_ZielGleisPlus(AktPlaTab) Or PlanEx_Main.DiPla_ZielGleise(AktPlaTab, 1) = 255 Or PlanEx_Main.Wei_AnzProWeiche(WW) < 2 Then
                                If CStr(PlanEx_Main.Wei_Status(PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, K))) = "P" Then  '24.03.2008
                                    PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, K)) = 0
                                End If
                                If PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, K)) < 2 Then
                                    WW = PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, K)
                                    PlanEx_Main.DiPla_KonfliktWeichWeg2(AktPlaTab, AktZiel, K) = 0
                                    If PlanEx_Main.Wei_AnzProWeiche(WW) > 0 Then
                                        PlanEx_Main.Wei_AnzProWeiche(WW) = PlanEx_Main.Wei_AnzProWeiche(WW) - 1
                                    End If
                                End If
                            End If
                        End If
                    Next K
                Next AktZiel
            Next AktPlaTab
            '###############
            '--- Bei GBS-Trasse überflüssige Weiche aus GBS_WeiStra_Weichen() löschen
            '   =================================================================
            If Not PlanEx_Main.GBS_Gewuenscht Then
                ' Without GBS routes there is nothing more to prune, so the procedure ends here.
                Exit Sub
            End If
            ' Runs after the timetable pruning, so P23B checks against the reduced lists. A GBS
            ' entry is cleared when its GBS use count is below 2 and no timetable list still holds
            ' the switch.
            For AktGBS_WeiStra = 0 To GBS_AnzWeiStra
                For K = 0 To GBS_WeiStra_Weichen_Dim
                    If GBS_WeiStra_Weichen(AktGBS_WeiStra, K) <> 0 Then
                        AktWei = GBS_WeiStra_Weichen(AktGBS_WeiStra, K)
                        If GBS_Weichen_AnzVerwend(AktWei) < 2 Then                         '### neu ### 12.10.2010
                            P23B_PruefenObWeicheInDienstplanBenutzt(AktWei, WeichenBenutzt)       '### neu ### 12.10.2010
                            If Not WeichenBenutzt Then                                              '### neu ### 12.10.2010
                                GBS_WeiStra_Weichen(AktGBS_WeiStra, K) = 0                     '### neu ### 12.10.2010
                            End If                                                                  '### neu ### 12.10.2010
                        End If                                                                      '### neu ### 12.10.2010
                    End If
                Next K
            Next AktGBS_WeiStra      '### neu ### 16.09.2010
        End If
    End Sub
    ''' <summary>
    ''' Reports whether switch w appears anywhere in GBS_WeiStra_Weichen, scanning every route row
    ''' and column up to and including the Dim bounds.
    ''' </summary>
    Private Sub P23A_PruefenObWeicheInGBSbenutzt(ByVal w As Short, ByRef KzWeicheBenutzt As Boolean)
        'Beschreibung: - Prüfen, ob eine Weiche oder eine Weiche eines Signals in einer zugehörigen GBS-Trasse 
        '                verwendet wird, dann gilt die Weiche als benutzt.
        '              - Rückmeldung benutzt = True (Weiche verwendet, grün angehakt)
        '                              nicht benutzt = False (Weiche nicht verwendet, rot angehakt)
        Dim GSt As Short
        Dim GWe As Byte
        ' Set before the scan, so switch 0 or no match returns False.
        KzWeicheBenutzt = False
        If w <> 0 Then
            For GSt = 0 To GBS_AnzWeiStra '- GBS-Trassen-Stufe
                For GWe = 0 To GBS_WeiStra_Weichen_Dim
                    ' Returns at the first match; further occurrences do not matter.
                    If GBS_WeiStra_Weichen(GSt, GWe) = w Then
                        KzWeicheBenutzt = True
                        Exit Sub
                    End If
                Next GWe
            Next GSt
        End If
    End Sub
    ''' <summary>
    ''' Reports whether switch w is still held in the merged, Weg1 or Weg2 list of any timetable
    ''' entry and target, and returns at the first match.
    ''' </summary>
    Private Sub P23B_PruefenObWeicheInDienstplanBenutzt(w As Short, ByRef KzWeicheBenutzt As Boolean)
        'Beschreibung: - Prüfen, ob eine Weiche in einer Zugfahrt im Dienstplan auch als Konfliktweiche verwendet 
        '                wird, dann gilt die Weiche als benutzt.
        Dim S1, S2, K As Byte
        KzWeicheBenutzt = False                                                                                                                ' 14.2.2007
        For S1 = 0 To PlanEx_Main.DiPla_Index - 1
            For S2 = 0 To 7
                ' Targets after the first 255 are not scanned for this entry.
                If PlanEx_Main.DiPla_ZielGleise(S1, S2) = 255 Then
                    Exit For
                End If
                '#############################################################################################################################
                '---Weichen-----------------------------------------------------------------------------------------------------------------------
                For K = 0 To PlanEx_Main.DiPla_DimWeichen
                    If PlanEx_Main.DiPla_KonfliktWeichen(S1, S2, K) = w Then
                        KzWeicheBenutzt = True
                        Exit Sub
                    End If
                Next K
                '#############################################################################################################################
                '---Weichen Weg 1-----------------------------------------------------------------------------------------------------------------
                For K = 0 To PlanEx_Main.DiPla_DimWeichWeg1     '- Weg ist die Richtung "links" der Weichen
                    If PlanEx_Main.DiPla_KonfliktWeichWeg1(S1, S2, K) = w Then
                        KzWeicheBenutzt = True
                        Exit Sub
                    End If
                Next K
                '#############################################################################################################################
                '-------------------------------------
                For K = 0 To PlanEx_Main.DiPla_DimWeichWeg2     '- Weg ist die Richtung "rechts" der Weichen
                    If PlanEx_Main.DiPla_KonfliktWeichWeg2(S1, S2, K) = w Then
                        KzWeicheBenutzt = True
                        Exit Sub
                    End If
                Next K
                '#############################################################################################################################
            Next S2
        Next S1
    End Sub
End Class
