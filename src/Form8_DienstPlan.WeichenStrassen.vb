' Draws and removes the highlighted switch routes of the duty plan on the track diagram in
' PictureBox8, checks a route for a second path that only repeats the first, and sets up the
' detail list columns. P14 walks the stored route cells of each target track and works out the
' entry direction from the change in y between steps. P15 then picks a route symbol and an extra
' flip, and P14 paints the result through the shared scratch bitmap GlSym_Temp. P16 walks the same
' coordinate arrays and paints the plain track symbols back. In every path array, 128 marks a
' branch point and is skipped, and 255 ends the path; the target-track list also ends at 255.
Option Explicit On

Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging

Partial Public Class Form8_DienstPlan

    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------
    '   Routine zum Markieren der Weichenstraßen aller Zielgleise
    '------------------------------------------------------------------------------------
    Private Sub P14_WeichenStrasseMarkieren(ByRef Von As Byte,
                                            ByRef Bis As Byte,
                                            ByRef WegEingang As Char,
                                            ByRef WegAusgang As Char)

        Dim AusrichGl As Byte       'Ausrichtung des Gleisabschnitts
        Dim GlSymbol As Byte        'Symbol des Gleisabschnitts
        Dim x As Short              'x-Koordinate des zu markierenden Weichensymboles
        Dim y As Short              'y-Koordinate des zu markierenden Weichensymboles
        Dim FahrtWegSymDreh As Char 'ggf. zusätzliche Translation des Fahrweg-Symbols
        Dim FahrStrassenSymbol As Byte  'Symbol der Fahrweg


        Dim GrafObj0 As Graphics

        Dim IndexGl As Byte     'Hilfsindex für Ziel-Gleisnr.

        ' The loop below advances the shared DiPla_IndexZielGl itself, so it is saved here and
        ' restored afterwards; the caller sees it unchanged.
        IndexGl = PlanEx_Main.DiPla_IndexZielGl                 'aktuellen Zielgleisindex retten

        ' Runs from the current target track up to the eighth slot, stopping early at the 255 that
        ' ends the list; target tracks before the current index are not drawn.
        Do While DiPla_IndexZielGl <> 8                         'Schleife über alle Zielgleise

            If DiPla_ZielGleise(DiPla_Index, DiPla_IndexZielGl) = 255 Then Exit Do

            ' Only steps Von to Bis are drawn; a 128 step has no cell of its own and is skipped,
            ' while 255 ends this target track's path.
            For xWeg = Von To Bis
                If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = 128 Then Continue For
                If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = 255 Then Exit For

                GlSymbol = GlAnl_GleisSymbol(DiPla_Weg_X(DiPla_Index, DiPla_IndexZielGl, xWeg), DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg))
                AusrichGl = GlAnl_Ausrichtung(DiPla_Weg_X(DiPla_Index, DiPla_IndexZielGl, xWeg), DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg))
                ' WegEingang and WegAusgang are ByRef, so the caller's variables end up holding
                ' the values of the last step drawn.
                WegAusgang = PlanEx_Main.DiPla_Weg_W(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg)
                ' The entry direction is derived from y: it is M when y is unchanged, N when y
                ' grows and S when y shrinks against the previous step; for example, previous y 3
                ' and current y 4 give N.
                WegEingang = "M"
                If xWeg > 0 Then
                    If DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg) > DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg - 1) Then WegEingang = "N"
                    If DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg) < DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg - 1) Then WegEingang = "S"
                Else
                    ' The first step has no previous step, so the y of the route's start track is
                    ' the reference.
                    If DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg) > StaZi_Gleis_Y(DiPla_StartGleis(DiPla_Index)) Then WegEingang = "N"
                    If DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg) < StaZi_Gleis_Y(DiPla_StartGleis(DiPla_Index)) Then WegEingang = "S"
                End If
                ' This is kept in a shared field because P15 reads it for symbol 11, so it must be
                ' set before that call.
                KzZielRicht_WO = DiPla_Weg_R(DiPla_Index, DiPla_IndexZielGl, xWeg)

                Call P15_FahrStrassenSymbolAuswahl(GlSymbol, AusrichGl, WegEingang, WegAusgang, FahrtWegSymDreh, FahrStrassenSymbol)

                ' The route symbol is painted into the scratch bitmap for the current zoom, so the
                ' turning and flipping below act on the copy and not on the template in
                ' GlSym_WeiStra.
                GrafObj0 = System.Drawing.Graphics.FromImage(GlSym_Temp(PlanEx_Main.ZoomStufe))

                GrafObj0.DrawImage(GlSym_WeiStra(PlanEx_Main.ZoomStufe, FahrStrassenSymbol), 0, 0)      'neues Image erzeugen
                GrafObj0.Dispose()

                ' Only symbols below 14 are turned and painted onto the picture; for higher ones
                ' the scratch bitmap is filled, but nothing is shown.
                If GlSymbol < 14 Then
                    Call PlanEx_Main.P03_SymbolDrehen(GlSymbol, 0, AusrichGl, PlanEx_Main.ZoomStufe)    'Drehung/Spiegelung der Symbole (Basis: Doppelweiche)
                    ' The extra flip from P15 comes after the orientation step: H mirrors left to
                    ' right, V (Rotate180FlipX) mirrors top to bottom, and Z turns the image half
                    ' round.
                    If FahrtWegSymDreh = "H" Then GlSym_Temp(PlanEx_Main.ZoomStufe).RotateFlip(RotateFlipType.RotateNoneFlipX)
                    If FahrtWegSymDreh = "V" Then GlSym_Temp(PlanEx_Main.ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipX)
                    If FahrtWegSymDreh = "Z" Then GlSym_Temp(PlanEx_Main.ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)

                    ' Grid position times GrPlanQua gives the pixel position; with GrPlanQua 20,
                    ' column 5 is drawn at x 100.
                    x = CShort(DiPla_Weg_X(DiPla_Index, DiPla_IndexZielGl, xWeg) * PlanEx_Main.GrPlanQua)             'errechnung x
                    y = CShort(DiPla_Weg_Y(DiPla_Index, DiPla_IndexZielGl, xWeg) * PlanEx_Main.GrPlanQua)             'errechnung y

                    ' Drawing changes the PictureBox bitmap directly, but the screen only shows it
                    ' after the Refresh at the end.
                    GrafObj0 = System.Drawing.Graphics.FromImage(PictureBox8.Image)                  'Image der PictureBox

                    GrafObj0.DrawImage(GlSym_Temp(PlanEx_Main.ZoomStufe), x, y)        'Einfügen des temporären Images in das GrafObj0-Image
                    GrafObj0.Dispose()
                End If
            Next xWeg

            PlanEx_Main.DiPla_IndexZielGl = CByte(PlanEx_Main.DiPla_IndexZielGl + 1)
        Loop
        PlanEx_Main.DiPla_IndexZielGl = IndexGl               'ursprünglichen Zielgleisindex wieder herstellen

        PictureBox8.Refresh()   'Darstellung refreshen
    End Sub


    '-----------------------------------------------------------------------------------------------------------

    'Finden des richtigen Fahrwegsymboles bei Beginn der Stellung

    '-----------------------------------------------------------------------------------------------------------
    Private Sub P15_FahrStrassenSymbolAuswahl(ByRef GleisSymbol As Byte,
                                              ByRef Ausrichtung As Byte,
                                              ByRef WegEingang As Char,
                                              ByRef WegAusgang As Char,
                                              ByRef FahrtWegSymDreh As Char,
                                              ByRef FahrStrassenSymbol As Byte)

        ' X means no extra flip; every branch that does not set the flag leaves it at X.
        FahrtWegSymDreh = "X"

        ' The result is an index into GlSym_WeiStra, chosen from the plan symbol and the entry and
        ' exit directions.
        Select Case GleisSymbol
            Case 0 To 3
                FahrStrassenSymbol = GleisSymbol
            Case 4
                ' When the entry and exit directions are equal, the route runs straight through.
                If WegEingang = WegAusgang Then
                    FahrStrassenSymbol = 4  '1F; gerade
                Else
                    FahrStrassenSymbol = 5  '1Q;Kreuzung
                End If
            Case 5
                ' Symbol 5 becomes 7 as soon as either side is M, and 6 only for pure N/S
                ' combinations.
                If WegAusgang = "M" Or WegEingang = "M" Then
                    FahrStrassenSymbol = 7   'Block 1d
                Else
                    FahrStrassenSymbol = 6  '1h-1v;Weiche(1H-1V)
                End If
            Case 6
                If WegEingang = WegAusgang Then
                    FahrStrassenSymbol = 8  '1F; gerade
                Else
                    FahrStrassenSymbol = 9  '1h-1v;Weiche(1H-1V)
                    ' For orientation 0 or 2, V is chosen when S is on either side; for 1 or 3, it
                    ' is chosen when N is. For example, symbol 6 with orientation 0, entry N and
                    ' exit S gives symbol 9 with V.
                    If Ausrichtung = 0 Or Ausrichtung = 2 Then
                        If WegEingang = "S" Or WegAusgang = "S" Then FahrtWegSymDreh = "V"
                    Else
                        If WegEingang = "N" Or WegAusgang = "N" Then FahrtWegSymDreh = "V"
                    End If
                End If
            Case 7
                ' Symbol 7 always gives 10, whether or not the two directions match, and uses the
                ' same V rule as symbol 6.
                FahrStrassenSymbol = 10 '1h-1v; Weiche (1H-1V)
                If Ausrichtung = 0 Or Ausrichtung = 2 Then
                    If WegEingang = "S" Or WegAusgang = "S" Then FahrtWegSymDreh = "V"
                Else
                    If WegEingang = "N" Or WegAusgang = "N" Then FahrtWegSymDreh = "V"
                End If
            Case 8
                ' Only the exit direction decides here: M gives 11, anything else gives 12.
                If WegAusgang = "M" Then
                    FahrStrassenSymbol = 11 '1q ; gerade
                Else
                    FahrStrassenSymbol = 12 '1Q ;Kreuzung
                End If
            Case 9
                If WegEingang = WegAusgang Then
                    FahrStrassenSymbol = 13 'Weiche 1H-1V-Verbindung gerade
                Else
                    ' A route from N to S or from S to N crosses over; any other change of
                    ' direction involves M.
                    If (WegEingang = "N" And WegAusgang = "S") Or (WegEingang = "S" And WegAusgang = "N") Then
                        FahrStrassenSymbol = 14  'Weiche 1H-1V-Verbindung Kreuzung
                    Else
                        FahrStrassenSymbol = 15  'Weiche 1H-1V-Verbindung Kurve ?
                    End If
                End If
            Case 10
                If WegEingang = WegAusgang Then
                    FahrStrassenSymbol = 16 'Weiche 1H-1V-Verbindung gerade
                Else
                    If (WegEingang = "N" And WegAusgang = "S") Or (WegEingang = "S" And WegAusgang = "N") Then
                        FahrStrassenSymbol = 17  'Weiche 1H-1V-Verbindung Kreuzung
                    Else
                        FahrStrassenSymbol = 18  'Weiche 1H-1V-Verbindung Kurve ?
                        If Ausrichtung = 0 Or Ausrichtung = 2 Then
                            ' Z is set only when the middle side is paired with N for orientations
                            ' 0/2, or with S for orientations 1/3.
                            If (WegEingang = "M" And WegAusgang = "N") Or (WegEingang = "N" And WegAusgang = "M") Then FahrtWegSymDreh = "Z"
                        End If
                        If Ausrichtung = 1 Or Ausrichtung = 3 Then
                            If (WegEingang = "M" And WegAusgang = "S") Or (WegEingang = "S" And WegAusgang = "M") Then FahrtWegSymDreh = "Z"
                        End If
                    End If
                End If
            Case 11  'Drehscheiben-Gleisoberseite
                FahrStrassenSymbol = 19
                ' This depends on KzZielRicht_WO, set by P14 just before the call. With O,
                ' orientations 0 and 3 flip on entry N and orientations 1 and 2 on entry S; any
                ' other value swaps N and S.
                If KzZielRicht_WO = "O" Then
                    If Ausrichtung = 0 Or Ausrichtung = 3 Then
                        If WegEingang = "N" Then FahrtWegSymDreh = "H"
                    End If
                    If Ausrichtung = 1 Or Ausrichtung = 2 Then
                        If WegEingang = "S" Then FahrtWegSymDreh = "H"
                    End If
                Else
                    If Ausrichtung = 0 Or Ausrichtung = 3 Then
                        If WegEingang = "S" Then FahrtWegSymDreh = "H"
                    End If
                    If Ausrichtung = 1 Or Ausrichtung = 2 Then
                        If WegEingang = "N" Then FahrtWegSymDreh = "H"
                    End If
                End If

            Case 12 'Drehscheibe-Gleisunterseite
                FahrStrassenSymbol = 21
            Case 13 'Radsatzmeßanlage
                FahrStrassenSymbol = 22
            ' Values above 13 all give 23, which P14 never paints onto the picture because it only
            ' draws symbols below 14.
            Case Else
                FahrStrassenSymbol = 23
        End Select

    End Sub

    '----------------------------------------------------------------------------------------
    '   Löschen der markierten Weichenstraße, d.h. zurück in den Grundzustand setzen
    '----------------------------------------------------------------------------------------
    Private Sub P16_WeichenStrMarkEntfernen()

        Dim xAnfGl As Byte          'x-Koordinate des Anfangsgleises
        Dim Symb_Anfgl As Byte      'Symbol des Anfangsgleises
        Dim AusrGl As Byte          'Ausrichtung des Anfangsgleises
        Dim Symb_Endgl As Byte      'Symbol des Endgleises
        Dim ysym As Byte


        Dim x As Short
        Dim y As Short
        Dim GrafObj1 As Graphics

        ' Nothing is removed only when both hold: no target track has been advanced past 0 and
        ' IndexStrMark is 255.
        If DiPla_IndexZielGl < 1 And IndexStrMark = 255 Then Exit Sub

        ' Unlike P14, this always starts at target track 0 and covers the full path length
        ' DiPla_DimWeg, so the whole route is cleared whatever Von/Bis range was drawn.
        For xAnfGl = 0 To 7      'Schleife über alle in Frage kommenden Anfangsgleise
            If DiPla_ZielGleise(DiPla_Index, xAnfGl) = 255 Then Exit For 'Ende der Anfangsgleise erreicht 

            For xWeg = 0 To PlanEx_Main.DiPla_DimWeg - 1
                If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, xAnfGl, xWeg) = 128 Then Continue For   'nächsten Weg prüfen
                If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, xAnfGl, xWeg) = 255 Then Exit For     'Keine Wegkoordinaten > Ende der Fahrstraße erreicht 

                Symb_Anfgl = GlAnl_GleisSymbol(DiPla_Weg_X(DiPla_Index, xAnfGl, xWeg), DiPla_Weg_Y(DiPla_Index, xAnfGl, xWeg))
                AusrGl = GlAnl_Ausrichtung(DiPla_Weg_X(DiPla_Index, xAnfGl, xWeg), DiPla_Weg_Y(DiPla_Index, xAnfGl, xWeg))
                ' 255 here means the cell is neither a start nor a target track.
                Symb_Endgl = PlanEx_Main.GlAnl_StartZiel(PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, xAnfGl, xWeg), PlanEx_Main.DiPla_Weg_Y(PlanEx_Main.DiPla_Index, xAnfGl, xWeg))

                ' Turntable lower side: the base picture depends on the orientation, 16 for
                ' orientations 1 and 3 and 12 otherwise, and the cell is restored even if it is a
                ' start or target track.
                If Symb_Anfgl = 12 Then     'Konstrukt zum Abfangen der Drehscheibe
                    If AusrGl = 1 Or AusrGl = 3 Then ysym = 16 Else ysym = 12

                    GrafObj1 = System.Drawing.Graphics.FromImage(GlSym_Temp(PlanEx_Main.ZoomStufe))

                    GrafObj1.DrawImage(GlSym_Bild(PlanEx_Main.ZoomStufe, ysym, 0), 0, 0)        'neues Image erzeugen
                    GrafObj1.Dispose()

                    Call PlanEx_Main.P03_SymbolDrehen(ysym, Symbol_Ausrichtung, AusrGl, PlanEx_Main.ZoomStufe)

                    x = CShort(PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, xAnfGl, xWeg) * PlanEx_Main.GrPlanQua)       'errechnung x
                    y = CShort(PlanEx_Main.DiPla_Weg_Y(PlanEx_Main.DiPla_Index, xAnfGl, xWeg) * PlanEx_Main.GrPlanQua)       'errechnung y

                    ' A turntable cell that is also a start or target track gets its start/target
                    ' marking again through P07 before the scratch bitmap is copied to the
                    ' picture.
                    If Symb_Endgl <> 255 Then Call P07_StartZielGleiseKennzeichnen(Symb_Endgl, Symb_Anfgl, AusrGl)

                    GrafObj1 = System.Drawing.Graphics.FromImage(PictureBox8.Image)             'Image der PictureBox

                    GrafObj1.DrawImage(GlSym_Temp(PlanEx_Main.ZoomStufe), x, y)        'Einfügen des temporären Images in das GrafObj1.Image
                    GrafObj1.Dispose()
                Else    'Symbol ist keine Drehscheibe
                    ' Other cells are restored only if they hold a track symbol and are not start
                    ' or target tracks; those cells are left as they are.
                    If Symb_Anfgl <> 255 And Symb_Endgl = 255 Then  'Anfang aber kein Endgleis   

                        If Symb_Anfgl = 12 Then                     'Konstrukt zum Abfangen der Drehscheibe
                            If AusrGl = 1 Or AusrGl = 3 Then ysym = 16 Else ysym = 12
                        Else
                            ysym = Symb_Anfgl
                        End If

                        GrafObj1 = System.Drawing.Graphics.FromImage(GlSym_Temp(PlanEx_Main.ZoomStufe))

                        GrafObj1.DrawImage(GlSym_Bild(PlanEx_Main.ZoomStufe, ysym, 0), 0, 0)   'neues Image erzeugen
                        GrafObj1.Dispose()

                        ' As in P14, only symbols below 14 are turned and painted.
                        If Symb_Anfgl < 14 Then
                            Call PlanEx_Main.P03_SymbolDrehen(ysym, Symbol_Ausrichtung, AusrGl, PlanEx_Main.ZoomStufe)       'Drehung/Spiegelung der Symbole (Basis: Doppelweiche)

                            x = CShort(DiPla_Weg_X(DiPla_Index, xAnfGl, xWeg) * PlanEx_Main.GrPlanQua)             'errechnung x
                            y = CShort(DiPla_Weg_Y(DiPla_Index, xAnfGl, xWeg) * PlanEx_Main.GrPlanQua)             'errechnung y

                            GrafObj1 = System.Drawing.Graphics.FromImage(PictureBox8.Image)                  'Image der PictureBox

                            GrafObj1.DrawImage(GlSym_Temp(PlanEx_Main.ZoomStufe), x, y)        'Einfügen des temporären Images in das GrafObj1.Image
                            GrafObj1.Dispose()
                        End If

                    End If
                End If
            Next xWeg
        Next xAnfGl

        KzWeicheSchaltErl = False           'kein Schaltbefehl gesetzt

        PictureBox8.Refresh()           'Darstellung refreshen
    End Sub


    ''' <summary>
    ''' The second path is stored after the first branch marker 128. KnotenWeg is the marker's index
    ''' plus one, which is the distance between a step of the first path and the same step of the
    ''' second.
    ''' </summary>
    Private Sub P17_ZweitwegPruefen()

        'prüfen ob nach einem Knoten überhaupt ein Zweitweg existiert

        Dim KnotenWeg As Byte

        ' For example, a marker at step 4 gives KnotenWeg 5, so step 0 is compared with step 5 and
        ' step 3 with step 8.
        For xWeg = 0 To PlanEx_Main.DiPla_DimWeg - 1
            If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = 128 Then 'Wegpunkt ist ein Verzweigungspunkt
                KnotenWeg = CByte(xWeg + 1)
                Exit For
            End If
        Next xWeg

        For xWeg = 0 To PlanEx_Main.DiPla_DimWeg - 1
            If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) = 128 Then Exit For
            ' One differing cell is enough to prove a real second path, and the routine returns.
            If PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) <> PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg + KnotenWeg) _
            Or PlanEx_Main.DiPla_Weg_Y(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg) <> PlanEx_Main.DiPla_Weg_Y(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, xWeg + KnotenWeg) Then Exit Sub
        Next xWeg

        ' If all steps before the marker match, the second path repeats the first, and error
        ' E-F08-P1700 is reported.
        Call PlanEx_Main.P98_FehlerBehandlungGrundstellen()                                          'Vorarbeiten für Fehlerroutine
        PlanEx_Main.Fehl_Art = "E" : PlanEx_Main.Fehl_Code = "E-F08-P1700" : Call PlanEx_Main.P99_FehlerBehandlung() 'Fehlerbehandlung
        ' The marker becomes the 255 end mark, so only the first path remains, and the route is
        ' flagged as having no second path.
        PlanEx_Main.DiPla_Weg_X(PlanEx_Main.DiPla_Index, PlanEx_Main.DiPla_IndexZielGl, KnotenWeg - 1) = 255
        PlanEx_Main.DiPla_ZweitWeg(DiPla_Index) = False

    End Sub

    Private Sub P18_DetailAnzeigeVorbereiten()

        Dim Dist1, Dist2 As Short
        ' Three quarters of DiffBreite goes to the train column and the rest to the signal column;
        ' routes with index above 5 start the train column from 124 instead of 140.
        If PlanEx_Main.DiPla_Index > 5 Then
            Dist1 = CShort(124 + PlanEx_Main.DiffBreite / 4 * 3)
        Else
            Dist1 = CShort(140 + PlanEx_Main.DiffBreite / 4 * 3)
        End If

        ' For example, DiffBreite 100 gives Dist1 140 + 75 = 215 for index 5 or lower, and Dist2
        ' 125 + 25 = 150.
        Dist2 = CShort(125 + (PlanEx_Main.DiffBreite - PlanEx_Main.DiffBreite / 4 * 3))

        With ListView1
            ' Clear removes the columns as well as the items, so repeated calls do not add the
            ' eight columns twice.
            .Clear()

            .Columns.Add("Lfd.Nr.", 50, HorizontalAlignment.Center)
            .Columns.Add("Von Gleis", 55, HorizontalAlignment.Center)
            .Columns.Add("Ziel-Gleis(e)", 100, HorizontalAlignment.Center)
            .Columns.Add("Züge (Auswahl über S=Filter, I=Filter, R=Route)", Dist1, HorizontalAlignment.Center)
            .Columns.Add("Umk.", 50, HorizontalAlignment.Center)
            .Columns.Add("Verz.", 50, HorizontalAlignment.Center)
            .Columns.Add("Prio.", 50, HorizontalAlignment.Center)
            .Columns.Add("Signal", Dist2, HorizontalAlignment.Left)
        End With
    End Sub

End Class
