' Checks a track layout held in shared 101×101 grids of symbol codes and orientations, where 255
' marks an empty cell, and shows the violations it finds. P52_AnlagenValidierung first loads
' ValiTab through P58_ValidierungsTabEinlesen and then runs its checks in a fixed order. The
' end-track scans fill GlAnl_EndGleiseWest and GlAnl_EndGleiseOst, and the later connection, edge
' and transition checks read those arrays, so the scans must run first. Each violation writes an
' error code into GlAnl_FehlerNr at the cell, adds an entry to local report lists and raises
' KzSaveStop. When KzSaveStop is set, each reported cell is marked on the editor form and the list
' is shown in a modal Form7 dialog.
Partial Public Class PlanEx_Main

    ''' <summary>
    ''' Cleared at the start of each validation run and set by every recorded violation, so after
    ''' P52_AnlagenValidierung returns it is True exactly when at least one error was found.
    ''' </summary>
    Public Shared KzSaveStop As Boolean
    ''' <summary>
    ''' Indexed as (symbol, orientation, direction 0–5) and filled by P58_ValidierungsTabEinlesen.
    ''' The neighbour code below maps direction 0 to (i-1, y-1), 1 to (i-1, y), 2 to (i-1, y+1), 3
    ''' to (i+1, y-1), 4 to (i+1, y) and 5 to (i+1, y+1). The edge checks test for the value 1, and
    ''' the transition check compares values.
    ''' </summary>
    Public Shared ValiTab(,,) As Byte ' Validierungs-Tabelle

    '+++++++++++++++++++++++++++  Anlagen-Validierung   ++++++++++++++++++++++++++++++++++++++++++++++

    Public Shared GlAnl_EndGleiseOst() As Byte '101
    ''' <summary>
    ''' For each row y, this array and the West array hold the i position of the end-track cell
    ''' found by the eastern scan (from i = 100 downward) or the western scan (from i = 0 upward),
    ''' or 255 when no end track was found. Both arrays need at least 101 elements before
    ''' validation, because slots 0–100 are reset below.
    ''' </summary>
    Public Shared GlAnl_EndGleiseWest() As Byte '101

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++  
    Public Shared Sub P52_AnlagenValidierung(ByRef Form1 As Form1_EditMain)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       09.02.13    Programmteil erweitert um:   Kz-Save-Stopp
        '                                                Anlagen-Validierung Anpassungen an 5.0
        '       09.02.13    Programmteil erweitert um:   Schritte 7+8 Gleis-Übergang ist nicht kompatibel + Kopf-Symb.
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim IX_Fehler(0 To 100) As Byte
        ' The three IX lists form the error report: slot k holds the error code and the i and y of
        ' the k-th violation. Code 255 in IX_Fehler marks the first unused slot, where the display
        ' loop stops.
        Dim IX_Koo_X(0 To 100) As Byte
        Dim IX_Koo_Y(0 To 100) As Byte

        Dim Kopfsymbol As Byte
        Dim SymbolA As Byte
        Dim AusrichtungA As Byte
        ' These two arrays hold the symbol and orientation of the six neighbours of the cell under
        ' test. Index k is the direction passed as the third ValiTab index, and an empty neighbour
        ' is stored as symbol 16 with orientation 0.
        Dim NachbarS(0 To 5) As Byte
        Dim NachbarA(0 To 5) As Byte   ' 0 = NW, 1 = N, 2 = NO, 3 = SO, 4 = S, 5 = SW
        Dim Leerzeichen As String = "   "
        Dim x As Byte
        Dim y As Byte
        Dim i As Short

        Dim FehlerFenster As Form7
        Dim Titel As String

        Dim Fehler1 As Boolean
        Dim Fehler2 As Boolean
        Dim Fehler3 As Boolean

        Dim Bahnsteig As Byte
        Dim Signalsymbol As Byte

        ' Must run before any check, because the edge and transition tests below read ValiTab.
        P58_ValidierungsTabEinlesen()

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       ----------  Anlagen-Validierung  Dimensionierungs-Teil  ----------
        '       Gleisspezifisch: Mehrfach-Belegung & Y-Koordinaten-Folge
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For x = 0 To 100
            ' 255 is the end marker for the display loop, so slots that keep it are never shown.
            IX_Fehler(x) = 255
            IX_Koo_X(x) = 0
            IX_Koo_Y(x) = 0
        Next x

        ' From here on, x is the next free slot in the three IX lists. Every reported error writes
        ' all three lists at x and then moves it up by one, but never past the last slot 100.
        x = 0

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       ----------  Anlagen-Validierung  Kerne-Teil  ----------
        '       --  St-1 : Nicht angeschlossenes End-Gleis-Symbol-West
        '       --  St-2 : Nicht angeschlossenes End-Gleis-Symbol-Ost
        '       --  St-3 : Gleise auf einer Y-Position
        '       --  St-4 : Kollison bei Bahnhof-Trenn-Objekten  ( erledigt )
        '       --  St-5 : Ungültiger Zeichen-Typ                   ?
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        ' ----------  Vorbereitungen  ----------

        For i = 0 To 100

            ' 255 means no end track was found in that row, and the scans below overwrite only
            ' rows where one is found.
            GlAnl_EndGleiseWest(i) = 255
            GlAnl_EndGleiseOst(i) = 255

        Next i

        For i = 0 To 100
            For y = 0 To 100
                ' Clears every cell's error code so that only codes from this run remain; 0 means
                ' no error.
                GlAnl_FehlerNr(i, y) = 0
            Next y
        Next i

        ' Reset here so that a layout without errors leaves it False and the dialog is skipped.
        KzSaveStop = False          ' Kennzeichen Save-Stop:    T / F

        ' ----------  End-Gleis-Symbole Westen  ----------

        For y = 0 To 100
            ' Walks row y from i = 0. Empty cells, and symbol 2 or 3 cells that fail their tests,
            ' are passed over. Any other symbol ends the scan without recording a position. Symbol
            ' 0, or a symbol 2 or 3 that passes its test, records i.
            For i = 0 To 100

                ' Exit For inside this Select leaves the inner For i loop, so the next row starts.
                ' A Case that ends without Exit For lets the scan continue at i + 1.
                Select Case GlAnl_GleisSymbol(i, y)

                    Case Is = 255
                        '  nichts machen

                    Case Is = 0
                        '  Am westlichen Rand angefangen und am westlichen Rand beendet.
                        '  also sauber
                        GlAnl_EndGleiseWest(y) = CByte(i)
                        Exit For

                    ' Symbol 2 counts as an end track only if the diagonal cell toward i - 1 that
                    ' matches its orientation is empty, and the i and y guards keep that lookup
                    ' inside 0–100. Example: at (4, 10) with orientation 1 and (3, 9) empty,
                    ' GlAnl_EndGleiseWest(10) becomes 4.
                    Case Is = 2

                        If i > 0 And y > 0 Then
                            '  kein westl. Rand
                            If GlAnl_Ausrichtung(i, y) = 1 Or GlAnl_Ausrichtung(i, y) = 2 Then
                                ' es ist ein Symbol vom rechten Rand gestartet worden

                                If GlAnl_GleisSymbol(i - 1, y - 1) = 255 Then  ' siehe Tabelle dort blüht kein Busch (255)
                                    '  Bahnübergang, der am westlichen Rand gestartet ist.
                                    '  aber kein Gegenstück am Rand hat
                                    GlAnl_EndGleiseWest(y) = CByte(i)
                                    Exit For
                                End If

                            End If
                        End If

                        If i > 0 And y < 100 Then
                            '  kein westl. und nördl. Rand
                            If GlAnl_Ausrichtung(i, y) = 0 Or GlAnl_Ausrichtung(i, y) = 3 Then
                                ' es ist ein Symbol vom rechten Rand gestartet worden

                                If GlAnl_GleisSymbol(i - 1, y + 1) = 255 Then  ' siehe Tabelle dort blüht kein Busch (255)
                                    '  Bahnübergang, der am westlichen Rand gestartet ist.
                                    '  aber kein Gegenstück am Rand hat
                                    GlAnl_EndGleiseWest(y) = CByte(i)
                                    Exit For
                                End If
                            End If
                        End If

                    ' Symbol 3 qualifies on its orientation alone, with no neighbour lookup; with
                    ' orientations 0 and 1 it is passed over here and accepted by the eastern scan
                    ' instead.
                    Case Is = 3
                        If GlAnl_Ausrichtung(i, y) = 2 Or GlAnl_Ausrichtung(i, y) = 3 Then
                            '  Bahnübergang, der am westlichen Rand gestartet ist.
                            '  aber kein Gegenstück am Rand hat
                            GlAnl_EndGleiseWest(y) = CByte(i)
                            Exit For
                        End If
                    ' No position is recorded here, so the row keeps 255.
                    Case Else
                        '  alle anderen Symbole -- > nächstes Symbol in der selben Zeile
                        Exit For

                End Select

            Next i
        Next y

        ' ----------  End-Gleis-Symbole Osten  ----------

        For y = 0 To 100
            ' Mirror of the western scan: row y is walked from i = 100 downward, symbol 2 needs an
            ' empty diagonal cell at i + 1, and symbol 3 qualifies with orientation 0 or 1.
            For i = 100 To 0 Step -1

                Select Case GlAnl_GleisSymbol(i, y)

                    Case Is = 255
                        '  nichts machen

                    Case Is = 0
                        '  Am östlichen Rand begonnen und am östlichen Rand beendet.
                        GlAnl_EndGleiseOst(y) = CByte(i)
                        Exit For

                    Case Is = 2

                        ' The i < 100 test together with the y guard keeps the diagonal lookup at
                        ' (i + 1, y ± 1) inside the grid.
                        If i < 100 And y < 100 Then
                            '   kein östl. und nördl. Rand
                            If GlAnl_Ausrichtung(i, y) = 1 Or GlAnl_Ausrichtung(i, y) = 2 Then
                                ' es ist ein Symbol vom östlichen Rand gestartet worden

                                If GlAnl_GleisSymbol(i + 1, y + 1) = 255 Then  ' siehe Tabelle dort blüht kein Busch (255)
                                    '  Bahnübergang, der am östlichen Rand gestartet ist.
                                    '  aber kein Gegenstück am Rand hat
                                    GlAnl_EndGleiseOst(y) = CByte(i)
                                    Exit For
                                End If

                            End If
                        End If

                        If i < 100 And y > 0 Then
                            '  kein östl. + südl. Rand
                            If GlAnl_Ausrichtung(i, y) = 0 Or GlAnl_Ausrichtung(i, y) = 3 Then

                                'es ist ein Symbol vom östlichen Rand gestartet worden

                                If GlAnl_GleisSymbol(i + 1, y - 1) = 255 Then  ' siehe Tabelle dort blüht kein Busch (255)
                                    '  Bahnübergang, der am östlichen Rand gestartet ist.
                                    '  aber kein Gegenstück am östl. Rand hat
                                    GlAnl_EndGleiseOst(y) = CByte(i)
                                    Exit For
                                End If

                            End If
                        End If

                    Case Is = 3
                        If GlAnl_Ausrichtung(i, y) = 0 Or GlAnl_Ausrichtung(i, y) = 1 Then
                            '  Bahnübergang, der am östl. Rand gestartet ist.
                            '  aber kein Gegenstück am Rand hat
                            GlAnl_EndGleiseOst(y) = CByte(i)
                            Exit For
                        End If
                    Case Else
                        '  alle anderen Symbole -- > nächstes Symbol in der selben Zeile
                        Exit For

                End Select


            Next i
        Next y

        ' ----------  nicht angeschlossenes End-Gleis-West-Element  ----------

        For y = 0 To 100

            ' The < 100 test excludes both the 255 "not found" value and an end track at i = 100,
            ' whose neighbour at i + 1 would lie outside the grid.
            If GlAnl_EndGleiseWest(y) < 100 Then
                ' Symbol 0 or 3 is checked straight along at i + 1. Any other recorded end track
                ' is symbol 2 and is checked on the diagonal that matches its orientation.
                ' Example: GlAnl_EndGleiseWest(7) = 3, with symbol 0 at (3, 7) and (4, 7) empty,
                ' gives error 2 at X = 3, Y = 7.
                If GlAnl_GleisSymbol(GlAnl_EndGleiseWest(y), y) = 0 Or GlAnl_GleisSymbol(GlAnl_EndGleiseWest(y), y) = 3 Then
                    If GlAnl_GleisSymbol(GlAnl_EndGleiseWest(y) + 1, y) = 255 Then
                        '   dann ist das End-Gleis-Symbol nicht angeschlossen
                        GlAnl_FehlerNr(GlAnl_EndGleiseWest(y), y) = 2
                        IX_Fehler(x) = 2
                        IX_Koo_X(x) = GlAnl_EndGleiseWest(y)
                        IX_Koo_Y(x) = y
                        ' Once x reaches 100 it stays there, so further errors overwrite slot 100
                        ' and only the last of them is shown.
                        If x < 100 Then x = x + 1
                        KzSaveStop = True
                    End If
                Else
                    If GlAnl_Ausrichtung(GlAnl_EndGleiseWest(y), y) = 0 Or GlAnl_Ausrichtung(GlAnl_EndGleiseWest(y), y) = 3 Then
                        ' AndAlso keeps the y - 1 lookup from running when y = 0; such a cell is
                        ' not reported.
                        If y > 0 AndAlso GlAnl_GleisSymbol(GlAnl_EndGleiseWest(y) + 1, y - 1) = 255 Then
                            '   dann ist das End-Gleis-Symbol nicht angeschlossen
                            GlAnl_FehlerNr(GlAnl_EndGleiseWest(y), y) = 2
                            IX_Fehler(x) = 2
                            IX_Koo_X(x) = GlAnl_EndGleiseWest(y)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True
                        End If
                    Else
                        If y < 100 AndAlso GlAnl_GleisSymbol(GlAnl_EndGleiseWest(y) + 1, y + 1) = 255 Then
                            '   dann ist das End-Gleis-Symbol nicht angeschlossen
                            GlAnl_FehlerNr(GlAnl_EndGleiseWest(y), y) = 2
                            IX_Fehler(x) = 2
                            IX_Koo_X(x) = GlAnl_EndGleiseWest(y)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True
                        End If
                    End If
                End If
            End If

        Next y

        ' ----------  nicht angeschlossenes End-Gleis-Ost-Element  ----------

        For y = 0 To 100

            ' Both 255 ("not found") and 0 are excluded; 0 is excluded because the checks below
            ' read the neighbour at i - 1.
            If GlAnl_EndGleiseOst(y) <> 255 Then
                If GlAnl_EndGleiseOst(y) <> 0 Then
                    ' Symbol 0 or 3 is checked straight along at i - 1; a symbol 2 end track is
                    ' checked on the diagonal toward i - 1 that matches its orientation.
                    If GlAnl_GleisSymbol(GlAnl_EndGleiseOst(y), y) = 0 Or GlAnl_GleisSymbol(GlAnl_EndGleiseOst(y), y) = 3 Then
                        If GlAnl_GleisSymbol(GlAnl_EndGleiseOst(y) - 1, y) = 255 Then
                            '   dann ist das End-Gleis-Symbol nicht angeschlossen
                            GlAnl_FehlerNr(GlAnl_EndGleiseOst(y), y) = 3
                            IX_Fehler(x) = 3
                            IX_Koo_X(x) = GlAnl_EndGleiseOst(y)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True
                        End If
                    Else
                        ' Orientation 0 or 3 looks at (i - 1, y + 1), the others at (i - 1, y -
                        ' 1); AndAlso keeps y ± 1 inside the grid.
                        If GlAnl_Ausrichtung(GlAnl_EndGleiseOst(y), y) = 0 Or GlAnl_Ausrichtung(GlAnl_EndGleiseOst(y), y) = 3 Then
                            If y < 100 AndAlso GlAnl_GleisSymbol(GlAnl_EndGleiseOst(y) - 1, y + 1) = 255 Then
                                '   dann ist das End-Gleis-Symbol nicht angeschlossen
                                GlAnl_FehlerNr(GlAnl_EndGleiseOst(y), y) = 3
                                IX_Fehler(x) = 3
                                IX_Koo_X(x) = GlAnl_EndGleiseOst(y)
                                IX_Koo_Y(x) = y
                                If x < 100 Then x = x + 1
                                KzSaveStop = True
                            End If
                        Else
                            If y > 0 AndAlso GlAnl_GleisSymbol(GlAnl_EndGleiseOst(y) - 1, y - 1) = 255 Then
                                '   dann ist das End-Gleis-Symbol nicht angeschlossen
                                GlAnl_FehlerNr(GlAnl_EndGleiseOst(y), y) = 3
                                IX_Fehler(x) = 3
                                IX_Koo_X(x) = GlAnl_EndGleiseOst(y)
                                IX_Koo_Y(x) = y
                                If x < 100 Then x = x + 1
                                KzSaveStop = True
                            End If
                        End If
                    End If
                End If
            End If

        Next y

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       -----------  Gleis-Nummer in der selben Y-Koord. -------------------------------
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For i = 0 To 100

            ' The three flags record which symbol classes have appeared so far along this i:
            ' Fehler1 for above 13, Fehler2 for below 13 and Fehler3 for exactly 13. A cell gets
            ' code 1 when its class differs from one seen earlier, so only the later cells of a
            ' mixed line are flagged. Example: at i = 5, symbol 4 at y = 2 followed by symbol 14
            ' at y = 7 flags only (5, 7).
            Fehler1 = False
            Fehler2 = False
            Fehler3 = False

            For y = 0 To 100

                ' Empty cells are skipped, so 255 never counts toward the above-13 class.
                If GlAnl_GleisSymbol(i, y) <> 255 Then

                    ' Fehler1 = Westliches-End-Bahnst.,Inner-Bahnst.,Schrankenposten

                    If GlAnl_GleisSymbol(i, y) > 13 Then
                        Fehler1 = True
                        ' The cell's own flag is set before this test, so a cell is never reported
                        ' because of its own class.
                        If Fehler2 = True Or Fehler3 = True Then
                            GlAnl_FehlerNr(i, y) = 1
                            IX_Fehler(x) = 1
                            IX_Koo_X(x) = CByte(i)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True
                        End If
                    End If

                    If GlAnl_GleisSymbol(i, y) = 13 Then
                        Fehler3 = True
                        If Fehler1 = True Or Fehler2 = True Then
                            GlAnl_FehlerNr(i, y) = 1
                            IX_Fehler(x) = 1
                            IX_Koo_X(x) = CByte(i)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True
                        End If
                    End If

                    If GlAnl_GleisSymbol(i, y) < 13 Then
                        Fehler2 = True
                        If Fehler1 = True Or Fehler3 = True Then
                            GlAnl_FehlerNr(i, y) = 1
                            IX_Fehler(x) = 1
                            IX_Koo_X(x) = CByte(i)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True
                        End If
                    End If

                End If

            Next y

        Next i

        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '     ---------------  westlicher Rand hat N'Nachbarn  -----------------------------
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For i = 0 To 100
            ' Row y = 0 has no cells at y - 1. A table link in direction 0 or 3, which both point
            ' to y - 1, can therefore not be met and is reported as code 4.
            If GlAnl_GleisSymbol(i, 0) <> 255 Then
                If ValiTab(GlAnl_GleisSymbol(i, 0), GlAnl_Ausrichtung(i, 0), 0) = 1 Or ValiTab(GlAnl_GleisSymbol(i, 0), GlAnl_Ausrichtung(i, 0), 3) = 1 Then

                    GlAnl_FehlerNr(i, 0) = 4
                    IX_Fehler(x) = 4
                    IX_Koo_X(x) = CByte(i)
                    IX_Koo_Y(x) = 0
                    If x < 100 Then x = x + 1
                    KzSaveStop = True
                Else
                End If
            End If
        Next i

        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '     ---------------  östlicher Rand hat N'Nachbarn  -----------------------------
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For i = 0 To 100
            ' Mirror for y = 100: directions 2 and 5 point to y + 1, outside the grid, and are
            ' reported as code 5.
            If GlAnl_GleisSymbol(i, 100) <> 255 Then
                If ValiTab(GlAnl_GleisSymbol(i, 100), GlAnl_Ausrichtung(i, 100), 2) = 1 Or ValiTab(GlAnl_GleisSymbol(i, 100), GlAnl_Ausrichtung(i, 100), 5) = 1 Then

                    GlAnl_FehlerNr(i, 100) = 5
                    IX_Fehler(x) = 5
                    IX_Koo_X(x) = CByte(i)
                    IX_Koo_Y(x) = 100
                    If x < 100 Then x = x + 1
                    KzSaveStop = True
                Else
                End If
            End If
        Next i

        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '        ---------------  nördlicher Rand hat nicht erwartete Nachbarn  --------------
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For y = 0 To 100

            ' A cell at i = 0 gets code 6 when the table links it toward i - 1 (direction 0, 1 or
            ' 2). A row in which the western scan found an end track is skipped, wherever that end
            ' track lies.
            If GlAnl_GleisSymbol(0, y) <> 255 And GlAnl_EndGleiseWest(y) = 255 Then
                If ValiTab(GlAnl_GleisSymbol(0, y), GlAnl_Ausrichtung(0, y), 0) = 1 Or ValiTab(GlAnl_GleisSymbol(0, y), GlAnl_Ausrichtung(0, y), 1) = 1 Or ValiTab(GlAnl_GleisSymbol(0, y), GlAnl_Ausrichtung(0, y), 2) = 1 Then
                    GlAnl_FehlerNr(0, y) = 6
                    IX_Fehler(x) = 6
                    IX_Koo_X(x) = 0
                    IX_Koo_Y(x) = y
                    If x < 100 Then x = x + 1
                    KzSaveStop = True
                Else
                End If
            End If

        Next y

        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       --------------   südlicher Rand hat nicht erwartete Nachbarn  ----------------
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For y = 0 To 100

            ' Mirror for i = 100, with directions 3, 4 and 5 toward i + 1 reported as code 7; a
            ' row with an eastern end track is skipped.
            If GlAnl_GleisSymbol(100, y) <> 255 And GlAnl_EndGleiseOst(y) = 255 Then
                If ValiTab(GlAnl_GleisSymbol(100, y), GlAnl_Ausrichtung(100, y), 3) = 1 Or ValiTab(GlAnl_GleisSymbol(100, y), GlAnl_Ausrichtung(100, y), 4) = 1 Or ValiTab(GlAnl_GleisSymbol(100, y), GlAnl_Ausrichtung(100, y), 5) = 1 Then
                    GlAnl_FehlerNr(100, y) = 7
                    IX_Fehler(x) = 7
                    IX_Koo_X(x) = 100
                    IX_Koo_Y(x) = y
                    If x < 100 Then x = x + 1
                    KzSaveStop = True
                Else
                End If
            End If

        Next y


        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       --------------   Gleis-Übergang ist nicht kompatibel   ----------------------
        '   Aber ohne Ränder, oder letzte Spalte, und ohne End-Gleise und ohne Inner-Bahnsteige
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For i = 1 To 99

            ' Limiting i and y to 1–99 keeps all six neighbour lookups inside 0–100; the outer
            ' ring is covered by the edge checks above.
            For y = 1 To 99

                ' Empty cells, symbols 12 to 15 and the end-track cells of the row are skipped
                ' here, since those are judged by their own checks.
                If GlAnl_GleisSymbol(i, y) <> 255 And GlAnl_GleisSymbol(i, y) <> 12 And GlAnl_GleisSymbol(i, y) <> 13 And GlAnl_GleisSymbol(i, y) <> 14 And GlAnl_GleisSymbol(i, y) <> 15 And GlAnl_EndGleiseWest(y) <> CByte(i) And GlAnl_EndGleiseOst(y) <> CByte(i) Then

                    SymbolA = GlAnl_GleisSymbol(i, y)
                    AusrichtungA = GlAnl_Ausrichtung(i, y)

                    ' An empty neighbour is looked up as symbol 16 with orientation 0, so the
                    ' comparison below still reads a ValiTab entry for it.
                    If GlAnl_GleisSymbol(i - 1, y - 1) = 255 Then
                        NachbarS(0) = 16
                        NachbarA(0) = 0
                    Else
                        NachbarS(0) = GlAnl_GleisSymbol(i - 1, y - 1)
                        NachbarA(0) = GlAnl_Ausrichtung(i - 1, y - 1)
                    End If

                    If GlAnl_GleisSymbol(i - 1, y) = 255 Then
                        NachbarS(1) = 16
                        NachbarA(1) = 0
                    Else
                        NachbarS(1) = GlAnl_GleisSymbol(i - 1, y)
                        NachbarA(1) = GlAnl_Ausrichtung(i - 1, y)
                    End If

                    If GlAnl_GleisSymbol(i - 1, y + 1) = 255 Then
                        NachbarS(2) = 16
                        NachbarA(2) = 0
                    Else
                        NachbarS(2) = GlAnl_GleisSymbol(i - 1, y + 1)
                        NachbarA(2) = GlAnl_Ausrichtung(i - 1, y + 1)
                    End If

                    If GlAnl_GleisSymbol(i + 1, y - 1) = 255 Then
                        NachbarS(3) = 16
                        NachbarA(3) = 0
                    Else
                        NachbarS(3) = GlAnl_GleisSymbol(i + 1, y - 1)
                        NachbarA(3) = GlAnl_Ausrichtung(i + 1, y - 1)
                    End If

                    If GlAnl_GleisSymbol(i + 1, y) = 255 Then
                        NachbarS(4) = 16
                        NachbarA(4) = 0
                    Else
                        NachbarS(4) = GlAnl_GleisSymbol(i + 1, y)
                        NachbarA(4) = GlAnl_Ausrichtung(i + 1, y)
                    End If

                    If GlAnl_GleisSymbol(i + 1, y + 1) = 255 Then
                        NachbarS(5) = 16
                        NachbarA(5) = 0
                    Else
                        NachbarS(5) = GlAnl_GleisSymbol(i + 1, y + 1)
                        NachbarA(5) = GlAnl_Ausrichtung(i + 1, y + 1)
                    End If

                    ' Each direction of the cell must hold the same table value as the opposite
                    ' direction of the neighbour there (0 with 5, 1 with 4, 2 with 3), so a link
                    ' has to be declared from both sides. Example: if ValiTab(SymbolA,
                    ' AusrichtungA, 4) = 1 while the neighbour at (i + 1, y) has 0 in direction 1,
                    ' the cell gets code 8.
                    If ValiTab(SymbolA, AusrichtungA, 0) <> ValiTab(NachbarS(0), NachbarA(0), 5) Or ValiTab(SymbolA, AusrichtungA, 1) <> ValiTab(NachbarS(1), NachbarA(1), 4) Or ValiTab(SymbolA, AusrichtungA, 2) <> ValiTab(NachbarS(2), NachbarA(2), 3) Or ValiTab(SymbolA, AusrichtungA, 3) <> ValiTab(NachbarS(3), NachbarA(3), 2) Or ValiTab(SymbolA, AusrichtungA, 4) <> ValiTab(NachbarS(4), NachbarA(4), 1) Or ValiTab(SymbolA, AusrichtungA, 5) <> ValiTab(NachbarS(5), NachbarA(5), 0) Then
                        ' Fehlermeldung
                        GlAnl_FehlerNr(i, y) = 8
                        IX_Fehler(x) = 8
                        IX_Koo_X(x) = CByte(i)
                        IX_Koo_Y(x) = y
                        If x < 100 Then x = x + 1
                        KzSaveStop = True

                    Else
                    End If

                End If

            Next y

        Next i

        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       --------------  Kopfsymbol die ersten 2 Spalten muss Bahnsteig folgen ------
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For y = 0 To 100
            For i = 0 To 100
                ' A symbol 3 head needs symbol 0, 12 or 14 directly beside it: at i - 1 for
                ' orientations 0 and 1, otherwise at i + 1. At the grid border AndAlso skips the
                ' lookup, so such a head at i = 0 or i = 100 on that side always gets code 9.
                If GlAnl_GleisSymbol(i, y) = 3 Then
                    If GlAnl_Ausrichtung(i, y) = 0 Or GlAnl_Ausrichtung(i, y) = 1 Then           ' nördlich
                        If i > 0 AndAlso (GlAnl_GleisSymbol(i - 1, y) = 0 Or GlAnl_GleisSymbol(i - 1, y) = 12 Or GlAnl_GleisSymbol(i - 1, y) = 14) Then
                            ' alles OK
                        Else

                            GlAnl_FehlerNr(i, y) = 9
                            IX_Fehler(x) = 9
                            IX_Koo_X(x) = CByte(i)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True

                        End If
                    Else        ' sind also südlich
                        If i < 100 AndAlso (GlAnl_GleisSymbol(i + 1, y) = 0 Or GlAnl_GleisSymbol(i + 1, y) = 12 Or GlAnl_GleisSymbol(i + 1, y) = 14) Then
                            ' alles OK
                        Else

                            GlAnl_FehlerNr(i, y) = 9
                            IX_Fehler(x) = 9
                            IX_Koo_X(x) = CByte(i)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True

                        End If
                    End If
                End If
            Next i
        Next y

        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       -----------  Gleis-Folge-Symbole ungültig, wenn vorheriges ein Bahnsteig war   -------------------------------
        '       OBACHT  künstliche End-Gleise (Bedingung: GlAnl_GleisSymbol(i, 0) = 15 Or 12) können nicht auftreten;
        '       da abgewiesen wurde da Fehler-Nr. 4+5 = westlicher Nachbar und Fehler 6+7 = östlicher Nachbar. !!!
        '
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For y = 0 To 100
            For i = 1 To 100
                ' Code 10 is set when a cell with symbol 14–254 directly follows another such cell
                ' at i - 1 in the same row. i starts at 1 so that i - 1 stays in range; in a run
                ' of three such cells, the second and third are reported.
                If GlAnl_GleisSymbol(i, y) < 255 And GlAnl_GleisSymbol(i, y) > 13 Then
                    If GlAnl_GleisSymbol(i - 1, y) < 255 And GlAnl_GleisSymbol(i - 1, y) > 13 Then

                        GlAnl_FehlerNr(i, y) = 10
                        IX_Fehler(x) = 10
                        IX_Koo_X(x) = CByte(i)
                        IX_Koo_Y(x) = y
                        If x < 100 Then x = x + 1
                        KzSaveStop = True

                    End If
                End If
            Next i
        Next y


        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       ------------------  Bahnsteig darf nicht unmittelbar folgen   -----------------
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        For y = 0 To 100
            For i = 1 To 100
                ' Symbol 12 is checked against its neighbours one and two cells away on both
                ' sides. The first violation found jumps to if1, which leaves all loops, so at
                ' most one code 11 is reported per run.
                If GlAnl_GleisSymbol(i, y) = 12 Then

                    ' Cells at i < 2 or i > 98 are reported at once, because the lookups at i ± 2
                    ' below must stay within 0–100.
                    If i < 2 Or i > 98 Then
                        'es ist ein Nachbarsymbol im Grenzland, welches diese Funktion als Boolean unwirksam macht
                        GlAnl_FehlerNr(i, y) = 11
                        IX_Fehler(x) = 11
                        IX_Koo_X(x) = CByte(i)
                        IX_Koo_Y(x) = y
                        If x < 100 Then x = x + 1
                        KzSaveStop = True
                        GoTo if1
                    End If

                    ' A direct neighbour at i ± 1 that is empty or is itself symbol 12 is not
                    ' allowed.
                    If GlAnl_GleisSymbol(i - 1, y) = 255 Or GlAnl_GleisSymbol(i + 1, y) = 255 _
                        Or GlAnl_GleisSymbol(i - 1, y) = 12 Or GlAnl_GleisSymbol(i + 1, y) = 12 Then

                        'es ist ein Nachbarsymbol im Grenzland, welches diese Funktion als Boolean unwirksam macht
                        GlAnl_FehlerNr(i, y) = 11
                        IX_Fehler(x) = 11
                        IX_Koo_X(x) = CByte(i)
                        IX_Koo_Y(x) = y
                        If x < 100 Then x = x + 1
                        KzSaveStop = True
                        GoTo if1
                    End If

                    ' When the cell two steps toward i - 1 is empty, the direct neighbour must be
                    ' symbol 1 or 5. This case and the next write only the report lists, not
                    ' GlAnl_FehlerNr.
                    If GlAnl_GleisSymbol(i - 2, y) = 255 Then
                        If GlAnl_GleisSymbol(i - 1, y) <> 1 And GlAnl_GleisSymbol(i - 1, y) <> 5 Then ' Gleis-Symbole OSt und West-Gerade
                            IX_Fehler(x) = 11
                            IX_Koo_X(x) = CByte(i)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True
                            GoTo if1
                        End If
                    End If

                    ' The same rule toward i + 1.
                    If GlAnl_GleisSymbol(i + 2, y) = 255 Then
                        If GlAnl_GleisSymbol(i + 1, y) <> 1 And GlAnl_GleisSymbol(i + 1, y) <> 5 Then ' Gleis-Symbole OSt und West-Gerade
                            IX_Fehler(x) = 11
                            IX_Koo_X(x) = CByte(i)
                            IX_Koo_Y(x) = y
                            If x < 100 Then x = x + 1
                            KzSaveStop = True
                            GoTo if1
                        End If
                    End If

                End If
            Next i
        Next y
        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

if1:
        ' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '       ###############  Anzeige-Teil    #############################
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        If KzSaveStop = True Then

            ' The Mid$ statements below overwrite this template at positions 4–6 with the code,
            ' 10–12 with X, 16–18 with Y, and from 20 on with the text, keeping the separators.
            ' Example: code 8 at X = 12, Y = 7 gives "Nr.008;X=012;Y=007;Gleis-Übergang ist nicht
            ' kompatibel!".
            Titel = "Nr.nnn;X=nnn;Y=nnn;                                                  "

            FehlerFenster = New Form7

            For x = 0 To 100

                ' The loop stops at the 255 end marker; with all 101 slots used it runs through
                ' slot 100.
                If IX_Fehler(x) = 255 Then
                    Exit For
                End If

                ' i and y are reused here only to hold the coordinates of the entry.
                i = IX_Koo_X(x)
                y = IX_Koo_Y(x)

                ' Marks the reported cell on the editor with mark value 3, and PictureBox8 is
                ' repainted after each entry.
                P08_QuadMarkAendern(Form1, CByte(i), y, 3)
                Form1.PictureBox8.Refresh()

                ' ----------  Fehler-Titel  -----------------------------------

                Mid$(Titel, 4, 3) = IX_Fehler(x).ToString("000")
                ' ToString("000") pads to three digits, so 7 becomes 007. The Mid$ statement
                ' replaces characters without changing the length of Titel.
                Mid$(Titel, 10, 3) = IX_Koo_X(x).ToString("000")
                Mid$(Titel, 16, 3) = IX_Koo_Y(x).ToString("000")

                ' Each message is padded with trailing spaces so that it fully overwrites the text
                ' left in Titel by the previous entry. Codes outside 1–11 get the generic text.
                Select Case IX_Fehler(x)

                    Case Is = 1
                        Mid$(Titel, 20, 50) = "Bahnst,Trenn-Obj,Gleise auf einer Y-Achse!         "
                    Case Is = 2
                        Mid$(Titel, 20, 50) = "Nicht angeschlossenes, westliches End-Gleis-Symb!  "
                    Case Is = 3
                        Mid$(Titel, 20, 50) = "Nicht angeschlossenes, östliches End-Gleis-Symb!   "
                    Case Is = 4
                        Mid$(Titel, 20, 50) = "Diogonaler Gleis-Verlauf über den nördlichen Rand! "
                    Case Is = 5
                        Mid$(Titel, 20, 50) = "Diogonaler Gleis-Verlauf über den südlichen Rand!  "
                    Case Is = 6
                        Mid$(Titel, 20, 50) = "Gleis-Verlauf über den westlichen Rand hinaus!     "
                    Case Is = 7
                        Mid$(Titel, 20, 50) = "Gleis-Verlauf über den östlichen Rand hinaus!      "
                    Case Is = 8
                        Mid$(Titel, 20, 50) = "Gleis-Übergang ist nicht kompatibel!               "
                    Case Is = 9
                        Mid$(Titel, 20, 50) = "Kopf-Symbol muss eine Gerade,oder Bahnsteig folgen!"
                    Case Is = 10
                        Mid$(Titel, 20, 50) = "Bahnst.darf nicht unmittelbar einem Bahnst. folgen!"
                    Case Is = 11
                        Mid$(Titel, 20, 50) = "Sig.-Symbol ohne, oder mit unzuläss.Nachbar-Symb.! "
                    Case Else
                        Mid$(Titel, 20, 50) = "Unbekannter Fehler                                 "
                End Select

                ' Mid$ assigns Titel a new string on each change, so entries already added to the
                ' list keep their own text.
                FehlerFenster.ListBox1.Items.Add(Titel)
            Next x

            ' ----------  Name , Startadresse und Blattschnitt   -------------------------

            FehlerFenster.TextBox1.Text = "H-C01-P5201"
            ' ShowDialog blocks until the user closes the error window. A form shown modally is
            ' not disposed on close, so Dispose releases it here.
            FehlerFenster.ShowDialog()
            FehlerFenster.Dispose()

        End If

    End Sub

End Class
