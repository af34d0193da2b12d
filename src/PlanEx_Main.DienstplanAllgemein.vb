' Procedures that work on the shared timetable arrays (DiPla_) and the track-grid arrays (GlAnl_)
' of this partial class, with no state of their own. One procedure resets the conflict tables and
' their size counters, and another copies a whole timetable row, so the copy loops depend on the
' counters set by the reset and later table building. The remaining procedures read grid cells.
' They check whether a track lies beyond the cursor cell (Posx, Posy), decide which of three
' onward directions a route may take from a cell, adjust lantern codes of switches, and find
' symbol 3 cells next to symbol 13 cells.
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class PlanEx_Main


    '################################################################
    ' Paket 84: Allgemeine Prozeduren Dienstplan
    '################################################################

    Public Shared Sub P84_DienstplanZeileUbertragen(ByVal xq As Short, ByVal xz As Short)

        '  beinhaltet alle Parameterwerte des Dienstplans
        'Teil 1:    Bedarfsfahrten einfügen
        'Teil 2:    Dienstplan fortschreiben

        Dim y, z As Short
        ' Byte suffices for x because its loops run at most to 7 or to DiPla_DimFilter; y and z
        ' follow the larger Dim counters and are Short.
        Dim x As Byte

        ' Copies every parameter of row xq into row xz. Each loop's upper bound is the shared
        ' DiPla_Dim* counter, so only entries up to the current size are copied, and entries of xz
        ' outside those bounds keep their old values. Both indices must be valid first-dimension
        ' indices, which is 0 to 100 after P86. If xq equals xz, nothing changes.
        DiPla_StartGleis(xz) = DiPla_StartGleis(xq)
        ' The fixed range 0 to 7 is the second dimension shared by the target, route and conflict
        ' arrays, matching the upper bound 7 that P86 gives them.
        For x = 0 To 7
            DiPla_ZielGleise(xz, x) = DiPla_ZielGleise(xq, x)
        Next x
        DiPla_AnzAltZielGleise(xz) = DiPla_AnzAltZielGleise(xq)
        ' The eight route arrays are indexed by row, alternative 0 to 7 and step 0 to
        ' DiPla_DimWeg. They are copied in one loop, so each must be sized at least to
        ' DiPla_DimWeg in its third dimension.
        For x = 0 To 7
            For y = 0 To DiPla_DimWeg
                DiPla_Weg_X(xz, x, y) = DiPla_Weg_X(xq, x, y)
                DiPla_Weg_Y(xz, x, y) = DiPla_Weg_Y(xq, x, y)
                DiPla_Weg_N(xz, x, y) = DiPla_Weg_N(xq, x, y)
                DiPla_Weg_M(xz, x, y) = DiPla_Weg_M(xq, x, y)
                DiPla_Weg_S(xz, x, y) = DiPla_Weg_S(xq, x, y)
                DiPla_Weg_V(xz, x, y) = DiPla_Weg_V(xq, x, y)
                DiPla_Weg_W(xz, x, y) = DiPla_Weg_W(xq, x, y)
                DiPla_Weg_R(xz, x, y) = DiPla_Weg_R(xq, x, y)
            Next y
        Next x
        DiPla_ZielGleisPlus(xz) = DiPla_ZielGleisPlus(xq)
        DiPla_ZweitWeg(xz) = DiPla_ZweitWeg(xq)
        ' The filter list has its own length counter, DiPla_DimFilter, and no alternative index.
        For x = 0 To DiPla_DimFilter
            DiPla_Filter(xz, x) = DiPla_Filter(xq, x)
        Next x
        DiPla_RichtUmkehr(xz) = DiPla_RichtUmkehr(xq)
        DiPla_Verzoegerung(xz) = DiPla_Verzoegerung(xq)
        DiPla_WendeVerz(xz) = DiPla_WendeVerz(xq)
        DiPla_Prioritaet(xz) = DiPla_Prioritaet(xq)
        DiPla_StandFilter(xz) = DiPla_StandFilter(xq)
        DiPla_RoutenFilter(xz) = DiPla_RoutenFilter(xq)
        DiPla_SigStHalt(xz) = DiPla_SigStHalt(xq)
        DiPla_SigStFahrt(xz) = DiPla_SigStFahrt(xq)
        DiPla_Sigkmh(xz) = DiPla_Sigkmh(xq)
        DiPla_SigStFoZiHalt(xz) = DiPla_SigStFoZiHalt(xq)
        DiPla_SigStFoZiFahrt(xz) = DiPla_SigStFoZiFahrt(xq)
        DiPla_SigFokmh(xz) = DiPla_SigFokmh(xq)
        DiPla_KzSoundH(xz) = DiPla_KzSoundH(xq)
        DiPla_SoundNameH(xz) = DiPla_SoundNameH(xq)
        DiPla_KzSoundF(xz) = DiPla_KzSoundF(xq)
        DiPla_SoundNameF(xz) = DiPla_SoundNameF(xq)
        DiPla_StreGesch(xz) = DiPla_StreGesch(xq)

        ' Node conflicts have a common list per row (DiPla_DimGemKnoten) plus three lists for each
        ' alternative with separate sizes. The same pattern repeats below for switches and for the
        ' PassZie tables.
        DiPla_AnzGemAltKnotenKonflikte(xz) = DiPla_AnzGemAltKnotenKonflikte(xq)
        For z = 0 To DiPla_DimGemKnoten
            DiPla_GemKnotenKonflikte(xz, z) = DiPla_GemKnotenKonflikte(xq, z)
        Next z
        For x = 0 To 7
            For z = 0 To DiPla_DimKnoten
                DiPla_KonfliktKnoten(xz, x, z) = DiPla_KonfliktKnoten(xq, x, z)
            Next z
            For z = 0 To DiPla_DimKnoWeg1
                DiPla_KonfliktKnoWeg1(xz, x, z) = DiPla_KonfliktKnoWeg1(xq, x, z)
            Next z
            For z = 0 To DiPla_DimKnoWeg2
                DiPla_KonfliktKnoWeg2(xz, x, z) = DiPla_KonfliktKnoWeg2(xq, x, z)
            Next z
        Next x

        ' The five attribute arrays (Stat, Rich, Verz, Symb, Ausr) run parallel to the switch list
        ' by index z. They are copied in the same loop so that entry z keeps its attributes in the
        ' target row.
        DiPla_AnzGemAltWeiKonflikte(xz) = DiPla_AnzGemAltWeiKonflikte(xq)
        For z = 0 To DiPla_DimGemWeichen
            DiPla_GemWeichenKonflikte(xz, z) = DiPla_GemWeichenKonflikte(xq, z)
            DiPla_GemWeiKonStat(xz, z) = DiPla_GemWeiKonStat(xq, z)
            DiPla_GemWeiKonRich(xz, z) = DiPla_GemWeiKonRich(xq, z)
            DiPla_GemWeiKonVerz(xz, z) = DiPla_GemWeiKonVerz(xq, z)
            DiPla_GemWeiKonSymb(xz, z) = DiPla_GemWeiKonSymb(xq, z)
            DiPla_GemWeiKonAusr(xz, z) = DiPla_GemWeiKonAusr(xq, z)
        Next z
        For x = 0 To 7
            For z = 0 To DiPla_DimWeichen
                ' The same five-attribute alignment holds for each alternative's switch list, and
                ' below for its Weg1 and Weg2 lists.
                DiPla_KonfliktWeichen(xz, x, z) = DiPla_KonfliktWeichen(xq, x, z)
                DiPla_KonfliktWeiStat(xz, x, z) = DiPla_KonfliktWeiStat(xq, x, z)
                DiPla_KonfliktWeiRich(xz, x, z) = DiPla_KonfliktWeiRich(xq, x, z)
                DiPla_KonfliktWeiVerz(xz, x, z) = DiPla_KonfliktWeiVerz(xq, x, z)
                DiPla_KonfliktWeiSymb(xz, x, z) = DiPla_KonfliktWeiSymb(xq, x, z)
                DiPla_KonfliktWeiAusr(xz, x, z) = DiPla_KonfliktWeiAusr(xq, x, z)
            Next z
            For z = 0 To DiPla_DimWeichWeg1
                DiPla_KonfliktWeichWeg1(xz, x, z) = DiPla_KonfliktWeichWeg1(xq, x, z)
                DiPla_KonfliktWeiStatWeg1(xz, x, z) = DiPla_KonfliktWeiStatWeg1(xq, x, z)
                DiPla_KonfliktWeiRichWeg1(xz, x, z) = DiPla_KonfliktWeiRichWeg1(xq, x, z)
                DiPla_KonfliktWeiVerzWeg1(xz, x, z) = DiPla_KonfliktWeiVerzWeg1(xq, x, z)
                DiPla_KonfliktWeiSymbWeg1(xz, x, z) = DiPla_KonfliktWeiSymbWeg1(xq, x, z)
                DiPla_KonfliktWeiAusrWeg1(xz, x, z) = DiPla_KonfliktWeiAusrWeg1(xq, x, z)
            Next z
            For z = 0 To DiPla_DimWeichWeg2
                DiPla_KonfliktWeichWeg2(xz, x, z) = DiPla_KonfliktWeichWeg2(xq, x, z)
                DiPla_KonfliktWeiStatWeg2(xz, x, z) = DiPla_KonfliktWeiStatWeg2(xq, x, z)
                DiPla_KonfliktWeiRichWeg2(xz, x, z) = DiPla_KonfliktWeiRichWeg2(xq, x, z)
                DiPla_KonfliktWeiVerzWeg2(xz, x, z) = DiPla_KonfliktWeiVerzWeg2(xq, x, z)
                DiPla_KonfliktWeiSymbWeg2(xz, x, z) = DiPla_KonfliktWeiSymbWeg2(xq, x, z)
                DiPla_KonfliktWeiAusrWeg2(xz, x, z) = DiPla_KonfliktWeiAusrWeg2(xq, x, z)
            Next z
        Next x

        ' PassZie conflicts have the same common, per-alternative, Weg1 and Weg2 layout as node
        ' conflicts, without attribute arrays.
        DiPla_AnzGemAltPassZieKonflikte(xz) = DiPla_AnzGemAltPassZieKonflikte(xq)
        For z = 0 To DiPla_DimGemPassZie
            DiPla_GemPassZieKonflikte(xz, z) = DiPla_GemPassZieKonflikte(xq, z)
        Next z
        For x = 0 To 7
            For z = 0 To DiPla_DimPassZie
                DiPla_KonfliktPassZie(xz, x, z) = DiPla_KonfliktPassZie(xq, x, z)
            Next z
            For z = 0 To DiPla_DimPassZieWeg1
                DiPla_KonfliktPassZieWeg1(xz, x, z) = DiPla_KonfliktPassZieWeg1(xq, x, z)
            Next z
            For z = 0 To DiPla_DimPassZieWeg2
                DiPla_KonfliktPassZieWeg2(xz, x, z) = DiPla_KonfliktPassZieWeg2(xq, x, z)
            Next z
        Next x

    End Sub

    ''' <summary>
    ''' Sets KzKonflikt to False only when a scan from a neighbour of (Posx, Posy) reaches a cell
    ''' whose symbol is not 255. In every other case it stays True: a border cell, no empty starting
    ''' neighbour, or a scan that finds no track.
    ''' </summary>
    Public Shared Sub P85_EinfuegungPruefen(ByRef KzKonflikt As Boolean)

        '  stellt fest, ob auf dem Anschlussgleis eingefügt werden kann

        Dim z As Short

        KzKonflikt = True

        ' Border cells return at once, since the checks below read neighbours at offsets of plus
        ' and minus one.
        If Posx = 1 Or Posx = 100 Or Posy = 1 Or Posy = 100 Then
            Exit Sub
        End If

        ' For symbol 2 the scan runs along a diagonal neighbour's row. For orientation 0 or 3 it
        ' uses (x+1, y-1) and scans right, else (x-1, y+1) and scans left. For other orientations
        ' it uses (x+1, y+1) and scans right, else (x-1, y-1) and scans left. Example: orientation
        ' 0 at (10,20) with (11,19) equal to 255 scans row 19 from x=11 to 99.
        If GlAnl_GleisSymbol(Posx, Posy) = 2 Then

            'Nord-Süd-Anschluss; erst das Parallelgleis bearbeiten
            If GlAnl_Ausrichtung(Posx, Posy) = 0 Or GlAnl_Ausrichtung(Posx, Posy) = 3 Then
                If GlAnl_GleisSymbol(Posx + 1, Posy - 1) = 255 Then
                    ' The first cell tested is the empty neighbour itself, so in practice the
                    ' first hit comes from x+2 onward.
                    For z = Posx + 1 To 99
                        If GlAnl_GleisSymbol(z, Posy - 1) <> 255 Then KzKonflikt = False : Exit Sub
                    Next z
                ElseIf GlAnl_GleisSymbol(Posx - 1, Posy + 1) = 255 Then
                    For z = Posx - 1 To 1 Step -1
                        If GlAnl_GleisSymbol(z, Posy + 1) <> 255 Then KzKonflikt = False : Exit Sub
                    Next z
                End If
            Else
                ' Other orientations mirror the rows: the right-hand scan uses row y+1 and the
                ' left-hand scan uses row y-1.
                If GlAnl_GleisSymbol(Posx + 1, Posy + 1) = 255 Then
                    For z = Posx + 1 To 99
                        If GlAnl_GleisSymbol(z, Posy + 1) <> 255 Then KzKonflikt = False : Exit Sub
                    Next z
                ElseIf GlAnl_GleisSymbol(Posx - 1, Posy - 1) = 255 Then
                    For z = Posx - 1 To 1 Step -1
                        If GlAnl_GleisSymbol(z, Posy - 1) <> 255 Then KzKonflikt = False : Exit Sub
                    Next z
                End If
            End If

        Else

            ' With both horizontal neighbours empty there is no anchoring side, so the procedure
            ' returns with the result True.
            If GlAnl_GleisSymbol(Posx + 1, Posy) = 255 And GlAnl_GleisSymbol(Posx - 1, Posy) = 255 Then
                Exit Sub
            End If
            ' The right scan runs to column 100 and the left scan down to column 0, unlike the
            ' diagonal case (99 and 1). If neither neighbour is 255, neither scan runs and the
            ' result stays True.
            If GlAnl_GleisSymbol(Posx + 1, Posy) = 255 Then
                For z = Posx + 1 To 100
                    If GlAnl_GleisSymbol(z, Posy) <> 255 Then KzKonflikt = False : Exit Sub
                Next z
            End If
            ' This scan is reached only when the right scan found no track or did not run.
            If GlAnl_GleisSymbol(Posx - 1, Posy) = 255 Then
                For z = Posx - 1 To 0 Step -1
                    If GlAnl_GleisSymbol(z, Posy) <> 255 Then KzKonflikt = False : Exit Sub
                Next z
            End If

        End If


    End Sub

    ''' <summary>
    ''' ReDim without Preserve drops all previous content and gives default values. A third
    ''' dimension of 0 leaves one entry per row and alternative, and the first dimension covers rows
    ''' 0 to 100.
    ''' </summary>
    Public Shared Sub P86_KonfliktTabellenGrundstellen()

        ' Initialisiert die Konfliktarray- bzw. deren Parameterwerte für neue Gleisanlagen / Fahrpläne
        ' Wird aufgerufen:      - bei Programmstart
        '                       - bei Anlage, Laden, Import einer neuen Anlage

        ReDim DiPla_KonfliktKnoten(100, 7, 0)
        ReDim DiPla_GemKnotenKonflikte(100, 0)
        ReDim DiPla_KonfliktKnoWeg1(100, 7, 0)
        ReDim DiPla_KonfliktKnoWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeichen(100, 7, 0)
        ReDim DiPla_KonfliktWeiStat(100, 7, 0)
        ReDim DiPla_KonfliktWeiRich(100, 7, 0)
        ReDim DiPla_KonfliktWeiVerz(100, 7, 0)
        ReDim DiPla_KonfliktWeiSymb(100, 7, 0)
        ReDim DiPla_KonfliktWeiAusr(100, 7, 0)
        ReDim DiPla_GemWeichenKonflikte(100, 0)
        ReDim DiPla_GemWeiKonStat(100, 0)
        ReDim DiPla_GemWeiKonRich(100, 0)
        ReDim DiPla_GemWeiKonVerz(100, 0)
        ReDim DiPla_GemWeiKonSymb(100, 0)
        ReDim DiPla_GemWeiKonAusr(100, 0)
        ReDim DiPla_KonfliktWeichWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeiStatWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeiRichWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeiVerzWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeiSymbWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeiAusrWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeichWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeiStatWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeiRichWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeiVerzWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeiSymbWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeiAusrWeg2(100, 7, 0)
        ReDim DiPla_KonfliktPassZie(100, 7, 0)
        ReDim DiPla_GemPassZieKonflikte(100, 0)
        ReDim DiPla_KonfliktPassZieWeg1(100, 7, 0)
        ReDim DiPla_KonfliktPassZieWeg2(100, 7, 0)

        ' Setting the size counters to 0 matches the ReDim bounds above, so a following P84 copy
        ' touches only index 0 of each list. The Ind counters restart at 0 as well.
        DiPla_DimKnoten = 0
        DiPla_DimKnoWeg1 = 0
        DiPla_DimKnoWeg2 = 0
        DiPla_DimGemKnoten = 0
        DiPla_IndKnoten = 0
        DiPla_IndKnoWeg1 = 0
        DiPla_IndKnoWeg2 = 0
        DiPla_IndWeichen = 0
        DiPla_IndWeichWeg1 = 0
        DiPla_IndWeichWeg2 = 0
        DiPla_DimWeichen = 0
        DiPla_DimWeichWeg1 = 0
        DiPla_DimWeichWeg2 = 0
        DiPla_DimGemWeichen = 0
        DiPla_IndPassZie = 0
        DiPla_IndPassZieWeg1 = 0
        DiPla_IndPassZieWeg2 = 0
        DiPla_DimPassZie = 0
        DiPla_DimPassZieWeg1 = 0
        DiPla_DimPassZieWeg2 = 0
        DiPla_DimGemPassZie = 0

        ' The per-switch and per-node count arrays shrink to a single zero element, and their
        ' index and size counters restart.
        ReDim Wei_AnzProWeiche(0)
        Wei_AnzProWeiche(0) = 0
        Wei_Ind = 0
        Wei_Dim = 0

        ReDim Kno_AnzProKnoten(0)
        Kno_AnzProKnoten(0) = 0
        Kno_Ind = 0
        Kno_Dim = 0

    End Sub

    ''' <summary>
    ''' Returns three flags telling whether the route may continue north, straight (middle) or south
    ''' from cell (StrX, StrY). StrY_Alt is the row of the previous cell, so a change of row means a
    ''' diagonal arrival. KzZielRicht_WO "O" selects the mirrored rule set; any other value selects
    ''' the first set.
    ''' </summary>
    Public Shared Sub P87_FolgeWegAlternativen(ByRef Weg_Nord As Boolean, ByRef Weg_Mitte As Boolean, ByRef Weg_Süd As Boolean, ByVal StrX As Short, ByVal StrY As Short, ByVal StrY_Alt As Short, ByVal StrStepX As Short, ByVal StrStepY As Short, ByVal KzZielRicht_WO As Char)

        ' stellt fest, ob von der aktuellen Position aus ein weiterer Streckenabschnitt angefahren werden kann

        Weg_Nord = False
        Weg_Mitte = False
        Weg_Süd = False

        ' This exit check is skipped only for symbol 12 with orientation 0 or 1 when heading "W",
        ' or another orientation when heading "O". Otherwise column 0 ends the route. So does a
        ' start or target marker, unless DiPla_ZielGleisPlus is set for row DiPla_Index and the
        ' marker equals that row's first target track. The flags were cleared above, so these
        ' exits report no way on.
        If Not (GlAnl_GleisSymbol(StrX, StrY) = 12 AndAlso (((GlAnl_Ausrichtung(StrX, StrY) = 0 Or GlAnl_Ausrichtung(StrX, StrY) = 1) AndAlso KzZielRicht_WO = "W") OrElse (Not (GlAnl_Ausrichtung(StrX, StrY) = 0 Or GlAnl_Ausrichtung(StrX, StrY) = 1) AndAlso KzZielRicht_WO = "O"))) Then
            If StrX = 0 Then
                Exit Sub
            End If
            If (GlAnl_StartZiel(StrX, StrY) <> 255) And ((Not DiPla_ZielGleisPlus(DiPla_Index)) Or (DiPla_ZielGleise(DiPla_Index, 0) <> GlAnl_StartZiel(StrX, StrY))) Then
                Exit Sub
            End If
        End If

        If (KzZielRicht_WO <> "O") Then

            ' For a crossing, an unchanged row or StrY_Alt 0 (no previous row) means straight
            ' through. A diagonal arrival continues south for orientation 0 or 3, and north
            ' otherwise.
            If GlAnl_GleisSymbol(StrX, StrY) = 8 Then
                'Kreuzung
                If (StrY = StrY_Alt) Or (StrY_Alt = 0) Then
                    Weg_Mitte = True
                ElseIf GlAnl_Ausrichtung(StrX, StrY) = 0 Or GlAnl_Ausrichtung(StrX, StrY) = 3 Then
                    Weg_Süd = True
                Else
                    Weg_Nord = True
                End If
            ElseIf GlAnl_GleisSymbol(StrX, StrY) = 9 Then
                'Abzweigung
                If (StrY = StrY_Alt) Or (StrY_Alt = 0) And StrStepY = 0 Then
                    ' VB's And binds tighter than Or, so the test reads StrY = StrY_Alt Or
                    ' (StrY_Alt = 0 And StrStepY = 0). A straight arrival always allows middle,
                    ' plus south for orientation 0 or north for orientation 1.
                    Weg_Mitte = True
                    If GlAnl_Ausrichtung(StrX, StrY) = 0 Then
                        Weg_Süd = True
                    End If
                    If GlAnl_Ausrichtung(StrX, StrY) = 1 Then
                        Weg_Nord = True
                    End If
                Else
                    ' For a diagonal arrival at a branch, orientation 0 or 3 allows south, and the
                    ' others allow north. Orientations 2 and 3 also allow middle.
                    If GlAnl_Ausrichtung(StrX, StrY) = 0 Or GlAnl_Ausrichtung(StrX, StrY) = 3 Then
                        Weg_Süd = True
                    Else
                        Weg_Nord = True
                    End If

                    If GlAnl_Ausrichtung(StrX, StrY) = 2 Or GlAnl_Ausrichtung(StrX, StrY) = 3 Then
                        Weg_Mitte = True
                    End If
                End If
            ElseIf GlAnl_GleisSymbol(StrX, StrY) = 11 Then
                'Bahnhofsgleis
                If (StrY > StrY_Alt) Then
                    ' Example: StrY 5 after StrY_Alt 4 gives south. An equal or smaller row gives
                    ' north.
                    Weg_Süd = True
                Else
                    Weg_Nord = True
                End If

            ElseIf GlAnl_GleisSymbol(StrX, StrY) = 255 Then
                ' Das ist kein Gleis
                Weg_Nord = False
                ' All three flags are cleared again for an empty cell (symbol 255).
                Weg_Mitte = False
                Weg_Süd = False

            Else

                ' All other symbols use ValiTab(symbol, orientation, column), where a value of 1
                ' allows the direction. Columns 0, 1 and 2 hold north, middle and south for this
                ' rule set, and columns 3 to 5 hold the same for the "O" set.
                If ValiTab(GlAnl_GleisSymbol(StrX, StrY), GlAnl_Ausrichtung(StrX, StrY), 0) = 1 Then
                    Weg_Nord = True
                Else
                    Weg_Nord = False
                End If

                If ValiTab(GlAnl_GleisSymbol(StrX, StrY), GlAnl_Ausrichtung(StrX, StrY), 1) = 1 Then
                    Weg_Mitte = True
                Else
                    Weg_Mitte = False
                End If

                If ValiTab(GlAnl_GleisSymbol(StrX, StrY), GlAnl_Ausrichtung(StrX, StrY), 2) = 1 Then
                    Weg_Süd = True
                Else
                    Weg_Süd = False
                End If
            End If

        Else
            ' Sonderfall in Gegenrichtung (kein Routing, Verhalten wie "alt")

            If GlAnl_GleisSymbol(StrX, StrY) = 8 Then
                'Kreuzung
                If StrY = StrY_Alt Then
                    ' Heading "O", a diagonal crossing arrival gives the opposite flags
                    ' (orientation 0 or 3 gives north). Only an unchanged row, not StrY_Alt 0,
                    ' counts as straight.
                    Weg_Mitte = True
                ElseIf GlAnl_Ausrichtung(StrX, StrY) = 0 Or GlAnl_Ausrichtung(StrX, StrY) = 3 Then
                    Weg_Nord = True
                Else
                    Weg_Süd = True
                End If

            ElseIf GlAnl_GleisSymbol(StrX, StrY) = 9 Then
                'Abzweigung
                If (StrY = StrY_Alt) Or (StrY_Alt = 0) And StrStepY = 0 Then
                    ' The precedence is the same as above, but the extra branch direction moves:
                    ' orientation 2 adds south and orientation 3 adds north.
                    Weg_Mitte = True

                    If GlAnl_Ausrichtung(StrX, StrY) = 2 Then
                        Weg_Süd = True
                    End If
                    If GlAnl_Ausrichtung(StrX, StrY) = 3 Then
                        Weg_Nord = True
                    End If
                Else
                    ' Orientations 0 and 1 add middle here, unlike 2 and 3 in the other direction.
                    If GlAnl_Ausrichtung(StrX, StrY) = 0 Or GlAnl_Ausrichtung(StrX, StrY) = 3 Then
                        Weg_Nord = True
                    Else
                        Weg_Süd = True
                    End If

                    If GlAnl_Ausrichtung(StrX, StrY) = 0 Or GlAnl_Ausrichtung(StrX, StrY) = 1 Then
                        Weg_Mitte = True
                    End If
                End If

            ElseIf GlAnl_GleisSymbol(StrX, StrY) = 11 Then
                'Bahnhofsgleis
                If (StrY > StrY_Alt) Then
                    ' Station tracks follow the same row comparison in both directions.
                    Weg_Süd = True
                Else
                    Weg_Nord = True
                End If

            ElseIf GlAnl_GleisSymbol(StrX, StrY) = 255 Then
                ' Das ist kein Gleis
                Weg_Nord = False
                Weg_Mitte = False
                Weg_Süd = False

            Else

                ' ValiTab columns 3, 4 and 5 give north, middle and south for direction "O".
                If ValiTab(GlAnl_GleisSymbol(StrX, StrY), GlAnl_Ausrichtung(StrX, StrY), 3) = 1 Then
                    Weg_Nord = True
                Else
                    Weg_Nord = False
                End If

                If ValiTab(GlAnl_GleisSymbol(StrX, StrY), GlAnl_Ausrichtung(StrX, StrY), 4) = 1 Then
                    Weg_Mitte = True
                Else
                    Weg_Mitte = False
                End If

                If ValiTab(GlAnl_GleisSymbol(StrX, StrY), GlAnl_Ausrichtung(StrX, StrY), 5) = 1 Then
                    Weg_Süd = True
                Else
                    Weg_Süd = False
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Updates the lantern code stored for grid cell (x, y) of a switch with symbol s and
    ''' orientation r. The parameter l is used only for symbol 12.
    ''' </summary>
    Public Shared Sub P88_WeichenLaternenAnpassen(ByVal s As Byte, ByVal r As Byte, ByVal l As Byte, ByVal x As Byte, ByVal y As Byte)

        'Bereitet die Laternendarstellungen von Weichen vor

        Dim LaternenCode As String

        ' The cell's code is read into a local variable, handed to P74 with mode "V", and then
        ' written back into the grid.
        LaternenCode = GlAnl_Laterne(x, y)
        ' The P74 path applies when lanterns are hidden, or for symbol 10 while BS1_DKW_Laterne is
        ' set. It takes priority over the symbol 12 rule below.
        If KzLaternenVerstecken Or (s = 10 And BS1_DKW_Laterne) Then
            Call PLX261.PlanEx_Main.P74_LaternenDarstellungen(s, r, "V"c, LaternenCode)
            GlAnl_Laterne(x, y) = LaternenCode

        ElseIf s = 12 Then
            If l = 1 Then
                ' For symbol 12, only l = 1 sets this fixed code. Any other l leaves the stored
                ' code as it is.
                GlAnl_Laterne(x, y) = "VAAA1---"
            Else
                'nicht ändern
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scans the used grid area column by column for a symbol 3 cell whose horizontal neighbour has
    ''' symbol 13. On the first match it sets KzF and returns, with the ByRef x and y holding that
    ''' cell's position.
    ''' </summary>
    Public Shared Sub P89_InkompatibilitätKopfgleisZuTrenngleisFeststellen(ByRef KzF As Boolean, ByRef x As Byte, ByRef y As Byte)

        ' Testet, ob ein Kopfgleis nicht mit einem Trenngleis verbunden werden darf

        Dim s, j, u As Byte

        KzF = False
        ' The ByRef x and y are the loop variables themselves. When no match is found, KzF stays
        ' False and they keep the values the loops end with, so callers should read them only when
        ' KzF is True.
        For x = Glx_Low To Glx_High
            For y = Gly_Low To Gly_High
                s = GlAnl_GleisSymbol(x, y)
                j = GlAnl_Ausrichtung(x, y)
                If s = 3 Then
                    ' Orientation 0 or 1 checks the left neighbour, and any other orientation
                    ' checks the right one.
                    If j = 0 Or j = 1 Then
                        u = GlAnl_GleisSymbol(x - 1, y)
                    Else
                        u = GlAnl_GleisSymbol(x + 1, y)
                    End If
                    If u = 13 Then
                        KzF = True
                        Exit Sub
                    End If
                End If
            Next y
        Next x

    End Sub



End Class
