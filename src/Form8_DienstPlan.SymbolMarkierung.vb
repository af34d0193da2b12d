' Draws track symbols into PictureBox8's image for a grid of layout cells, and moves a
' start/destination entry from one cell to another. P08_SymbolMarkieren picks a coloured symbol
' bitmap by colour code and zoom and draws it at Pixx, Pixy. For cells of symbol type 3 or 12 it
' first recolours the symbol using a direction template. P09_SymbolNormalisieren redraws the plain
' symbol at the StaZi_VerlVon cell. P10_StartZielGleisVerlegen copies the area at Pixx, Pixy into
' GlSym_Temp, moves the GlAnl_StartZiel entry, calls P07 and copies the saved area back. All three
' depend on the shared ZoomStufe, Breite and Höhe values.
Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

    Private Sub P08_SymbolMarkieren(ByVal Farbe As Char, ByVal AdrBu As Byte)

        ' An AdrBu of 255 gets a beep and nothing is drawn; P10 writes the same value into a
        ' vacated GlAnl_StartZiel cell.
        If AdrBu = 255 Then
            Beep()
            Exit Sub
        End If

        Dim Farbenr As Short
        Dim GleisBild As Bitmap
        Dim BildZeichnen As Bitmap
        ' The colour code selects the bitmap source, indexed by zoom and AdrBu; any code other
        ' than G, L, R or W falls through to BuBlau.
        Select Case Farbe
            Case "G" 'Grund
                BildZeichnen = BuGrund(ZoomStufe, AdrBu)

            Case "L" 'Start
                BildZeichnen = BuStart(ZoomStufe, AdrBu)

            Case "R" 'Ziel
                BildZeichnen = BuZiel(ZoomStufe, AdrBu)

            Case "W" 'Ausschluss
                BildZeichnen = BuAusschl(ZoomStufe, AdrBu)

            Case Else 'Blau
                BildZeichnen = BuBlau(ZoomStufe, AdrBu)

        End Select

        ' The Then branch is empty, so only cells of symbol type 3 or 12 are recoloured; every
        ' other cell draws BildZeichnen as fetched.
        If Not (GlAnl_GleisSymbol(Posx, Posy) = 3) And Not (GlAnl_GleisSymbol(Posx, Posy) = 12) Then
        Else
            If GlAnl_GleisSymbol(Posx, Posy) = 3 Then
                ' An Ausrichtung of 0 or 1 selects the WestOst template; any other value selects
                ' OstWest.
                If GlAnl_Ausrichtung(Posx, Posy) = 0 Or GlAnl_Ausrichtung(Posx, Posy) = 1 Then
                    ' Farbenr is the last pixel index of the square template, one less than the
                    ' edge sizes 12, 17, 35 and 51; at zoom 1, for example, it is 16.
                    Select Case ZoomStufe
                        Case 0
                            GleisBild = BockRicht12_WestOst
                            Farbenr = 11
                        Case 1
                            GleisBild = BockRicht17_WestOst
                            Farbenr = 16
                        Case 2
                            GleisBild = BockRicht35_WestOst
                            Farbenr = 34
                        Case 3
                            GleisBild = BockRicht51_WestOst
                            Farbenr = 50
                    End Select
                Else
                    Select Case ZoomStufe
                        Case 0
                            GleisBild = BockRicht12_OstWest
                            Farbenr = 11
                        Case 1
                            GleisBild = BockRicht17_OstWest
                            Farbenr = 16
                        Case 2
                            GleisBild = BockRicht35_OstWest
                            Farbenr = 34
                        Case 3
                            GleisBild = BockRicht51_OstWest
                            Farbenr = 50
                    End Select
                End If
            Else
                If GlAnl_Ausrichtung(Posx, Posy) = 0 Or GlAnl_Ausrichtung(Posx, Posy) = 1 Then
                    Select Case ZoomStufe
                        Case 0
                            GleisBild = SigRicht12_WestOst
                            Farbenr = 11
                        Case 1
                            GleisBild = SigRicht17_WestOst
                            Farbenr = 16
                        Case 2
                            GleisBild = SigRicht35_WestOst
                            Farbenr = 34
                        Case 3
                            GleisBild = SigRicht51_WestOst
                            Farbenr = 50
                    End Select
                Else
                    Select Case ZoomStufe
                        Case 0
                            GleisBild = SigRicht12_OstWest
                            Farbenr = 11
                        Case 1
                            GleisBild = SigRicht17_OstWest
                            Farbenr = 16
                        Case 2
                            GleisBild = SigRicht35_OstWest
                            Farbenr = 34
                        Case 3
                            GleisBild = SigRicht51_OstWest
                            Farbenr = 50
                    End Select
                End If
            End If

            'bzw. StaZi
            For x As Byte = 0 To CByte(Farbenr)
                For y As Byte = 0 To CByte(Farbenr)
                    Dim GleisPix As Color = GleisBild.GetPixel(x, y)
                    If Not GleisPix.ToArgb = Color.White.ToArgb Then
                        Select Case Farbe
                            Case "R"
                                Dim SymbolPix As Color = BildZeichnen.GetPixel(x, y)
                                ' For the destination code R, the marked pixels become yellow, but
                                ' pixels already red in the symbol are kept.
                                If Not SymbolPix.ToArgb = Color.Red.ToArgb Then BildZeichnen.SetPixel(x, y, Color.Yellow)
                            Case Else
                                Dim SymbolPix As Color = BildZeichnen.GetPixel(x, y)
                                ' For every other code, the marked pixels become lime, again
                                ' leaving red pixels unchanged.
                                If Not SymbolPix.ToArgb = Color.Red.ToArgb Then BildZeichnen.SetPixel(x, y, Color.Lime)
                        End Select
                    End If
                Next
            Next
        End If
        'Source Destination (Bildbereich, geändert in Anlage einzufügen)
        Dim gr As Graphics = Graphics.FromImage(PictureBox8.Image)
        ' Copies only the top-left Breite by Höhe part of the bitmap to Pixx, Pixy in the
        ' displayed image.
        gr.DrawImage(BildZeichnen, Pixx, Pixy, New Rectangle(0, 0, Breite, Höhe), GraphicsUnit.Pixel)
        gr.Dispose()
        PictureBox8.Refresh()

    End Sub

    Private Sub P09_SymbolNormalisieren()

        Dim PosDx As Short
        Dim PosDy As Short

        ' Converts the StaZi_VerlVon cell to pixels using the cell size for the zoom; at zoom 2,
        ' cell x 4 gives PosDx 140. Any zoom above 2 uses 51.
        Select Case ZoomStufe
            Case 0
                PosDx = StaZi_VerlVon_X * 12
                PosDy = StaZi_VerlVon_Y * 12
            Case 1
                PosDx = StaZi_VerlVon_X * 17
                PosDy = StaZi_VerlVon_Y * 17
            Case 2
                PosDx = StaZi_VerlVon_X * 35
                PosDy = StaZi_VerlVon_Y * 35
            Case Else
                PosDx = StaZi_VerlVon_X * 51
                PosDy = StaZi_VerlVon_Y * 51
        End Select

        ' Takes the base symbol for this cell's type, using variant index 0.
        Dim GleisSymbol As Bitmap = GlSym_Bild(ZoomStufe, GlAnl_GleisSymbol(StaZi_VerlVon_X, StaZi_VerlVon_Y), 0)

        ' RotateFlip changes the bitmap in place, so a signal facing other than Symbol_Ausrichtung
        ' is mirrored for drawing here.
        If GlAnl_GleisSymbol(StaZi_VerlVon_X, StaZi_VerlVon_Y) = 3 Then 'Signal
            If Not GlAnl_Ausrichtung(StaZi_VerlVon_X, StaZi_VerlVon_Y) = Symbol_Ausrichtung Then
                GleisSymbol.RotateFlip(RotateFlipType.RotateNoneFlipX)
            End If
        End If

        Dim gr As Graphics = Graphics.FromImage(PictureBox8.Image)
        gr.DrawImage(GleisSymbol, PosDx, PosDy, New Rectangle(0, 0, Breite, Höhe), GraphicsUnit.Pixel)
        gr.Dispose()

        ' The second mirror turns the bitmap back to the orientation it had before this method
        ' ran.
        If GlAnl_GleisSymbol(StaZi_VerlVon_X, StaZi_VerlVon_Y) = 3 Then 'Signal
            If Not GlAnl_Ausrichtung(StaZi_VerlVon_X, StaZi_VerlVon_Y) = Symbol_Ausrichtung Then
                GleisSymbol.RotateFlip(RotateFlipType.RotateNoneFlipX)
            End If
        End If

        PictureBox8.Refresh()

    End Sub

    Private Sub P10_StartZielGleisVerlegen()

        '    Selektiertes Gleis verlegen auf ScaneImage (Hintergrundbild GlSym_Temp)

        Dim PosDx As Short
        Dim PosDy As Short

        Select Case ZoomStufe
            Case 0
                PosDx = StaZi_VerlVon_X * 12
                PosDy = StaZi_VerlVon_Y * 12
            Case 1
                PosDx = StaZi_VerlVon_X * 17
                PosDy = StaZi_VerlVon_Y * 17
            Case 2
                PosDx = StaZi_VerlVon_X * 35
                PosDy = StaZi_VerlVon_Y * 35
            Case Else
                PosDx = StaZi_VerlVon_X * 51
                PosDy = StaZi_VerlVon_Y * 51
        End Select
        'Kopie aktuellen Dienstbildausschnitt (PictureBox8.Image) an ehemaligen Quellort
        Dim gr1 As Graphics = Graphics.FromImage(GlSym_Temp(ZoomStufe))
        gr1.DrawImage(PictureBox8.Image, 0, 0, New Rectangle(Pixx, Pixy, Breite, Höhe), GraphicsUnit.Pixel)
        'Verschieben StaZi_Verl
        GlAnl_StartZiel(Posx, Posy) = GlAnl_StartZiel(StaZi_VerlVon_X, StaZi_VerlVon_Y)
        GlAnl_StartZiel(StaZi_VerlVon_X, StaZi_VerlVon_Y) = 255
        ' P07 receives the moved value with the target cell's symbol type and orientation, while
        ' gr1 is still open on GlSym_Temp.
        P07_StartZielGleiseKennzeichnen(GlAnl_StartZiel(Posx, Posy), GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))
        'Schattenbild -> Dienstbild
        gr1.Dispose()
        ' Draws the saved GlSym_Temp area back at Pixx, Pixy, restoring the region captured before
        ' the move.
        gr1 = Graphics.FromImage(PictureBox8.Image)
        gr1.DrawImage(GlSym_Temp(ZoomStufe), Pixx, Pixy, New Rectangle(0, 0, Breite, Höhe), GraphicsUnit.Pixel)
        gr1.Dispose()

        PictureBox8.Refresh()

    End Sub

End Class
