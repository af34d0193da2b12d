' Works out contact addresses, travel directions and switch parameters for a track layout held in
' grid arrays (the GlAnl_ arrays) and in fixed-width string tables (WeichenTab, SchaScheDKW). The
' layout grid, the lookup tables and shared form fields such as GleisRicht, GleisKap, GleisAusr
' and Richtung carry the data. Results go back through ByRef parameters and are also left in those
' form fields, so callers read both. P74 caches each start track's address and direction in the
' StaZi_ arrays; later calls for the same track and Funkt reuse the stored value. The table
' lookups P78 and P80 report a missing key through P98/P99 and set KzFehler, leaving their outputs
' unchanged.
Partial Public Class Form33
    Inherits System.Windows.Forms.Form

#Region " Deklarationen "

    ' globale Variablen

#End Region

    ''' <summary>
    ''' Finds the contact address within the start track (AdrInGleis) and its direction (Richtung)
    ''' for the track DiPla_StartGleis(d). Lage "E" selects the second branch, and Funkt "A" selects
    ''' the Anmeld arrays instead of the Abmeld arrays. An address is either near the start (1 or 3)
    ''' or counted back from the track end (GleisKap minus 1 or 4). Example: Lage "A", symbol 0, x
    ''' is the west end of row y so GleisRicht is "O", GleisAusr 2, and GleisKap is 8 after P85;
    ''' this gives AdrInGleis 7 and Richtung 1.
    ''' </summary>
    Private Sub P74_KontaktAdrStartGleis(ByVal Funkt As Char, ByVal Lage As Char, ByVal d As Byte, ByVal x As Byte, ByVal y As Byte, ByVal GleisSymbol As Byte, ByVal GleisAusr As Byte, ByVal StartGleisNr As Short, ByRef AdrInGleis As Single, ByRef Richtung As Byte)
        Dim waf As Boolean
        Dim Ausrichtung As Byte
        Dim a As Short = StartGleisNr
        Dim GlA As Byte
        Dim GlSym As Byte

        If Lage <> "E" Then

            ' Symbol 12 leaves early with address 1. Its direction comes from P88's check, and
            ' only the Anmeld address cache is written, whatever Funkt is.
            If GleisSymbol = 12 Then
                P88_PruefungAufWendeFolge(d, waf)
                If waf = True Then
                    Richtung = 1
                Else
                    Richtung = 0
                End If
                AdrInGleis = 1
                StaZi_KontaktAdrAnmeld(DiPla_StartGleis(d)) = 1
                If GleisAusr = 0 Or GleisAusr = 1 Then
                    GleisRicht = "O"
                Else
                    GleisRicht = "W"
                End If
                Exit Sub

            End If

            If Funkt = "A" Then
                ' A stored value of 0 means "not yet determined", so a real address is never 0 and
                ' a cached one skips the layout analysis.
                If StaZi_KontaktAdrAnmeld(DiPla_StartGleis(d)) <> 0 Then
                    AdrInGleis = StaZi_KontaktAdrAnmeld(DiPla_StartGleis(d))
                    Richtung = StaZi_KontRichtAnmeld(DiPla_StartGleis(d))
                    GoTo Pos_Festgestellt
                End If
            Else
                If StaZi_KontaktAdrAbmeld(DiPla_StartGleis(d)) <> 0 Then
                    AdrInGleis = StaZi_KontaktAdrAbmeld(DiPla_StartGleis(d))
                    Richtung = StaZi_KontRichtAbmeld(DiPla_StartGleis(d))
                    GoTo Pos_Festgestellt
                End If
            End If

            ' A track whose x equals the west end recorded for its row gets direction "O"; every
            ' other position gets "W".
            If GlAnl_EndGleiseWest(y) = x Then
                GleisRicht = "O"
            Else
                GleisRicht = "W"
            End If

            Select Case GleisSymbol
                Case 0, 2
                    If GleisRicht = "O" Then
                        If GleisAusr = 0 Or GleisAusr = 1 Then
                            AdrInGleis = 1
                            Richtung = 0
                        Else
                            ' GleisKap is read right after P85_GleisendenFestlegen is called with
                            ' end code "A", so this call order must stay.
                            P85_GleisendenFestlegen(GleisSymbol, "A")
                            AdrInGleis = GleisKap - 1
                            Richtung = 1
                        End If

                    Else
                        If GleisAusr = 0 Or GleisAusr = 1 Then
                            P85_GleisendenFestlegen(GleisSymbol, "A")
                            AdrInGleis = GleisKap - 1
                            Richtung = 1
                        Else
                            AdrInGleis = 1
                            Richtung = 0
                        End If

                    End If

                ' Symbols other than 0, 2 and 3 match no case here and keep the AdrInGleis and
                ' Richtung values passed in; the values stored next are those.
                Case 3
                    AdrInGleis = 1
                    Richtung = 0

            End Select


' Every path that doesn't exit early ends here and writes the result back to the cache chosen by
' Funkt.
Pos_Festgestellt:
            If Funkt = "A" Then
                StaZi_KontaktAdrAnmeld(DiPla_StartGleis(d)) = AdrInGleis
                StaZi_KontRichtAnmeld(DiPla_StartGleis(d)) = Richtung

            Else
                StaZi_KontaktAdrAbmeld(DiPla_StartGleis(d)) = AdrInGleis
                StaZi_KontRichtAbmeld(DiPla_StartGleis(d)) = Richtung

            End If

        Else
            If GleisSymbol = 12 Then
                Richtung = 0
                ' GleisAusr 0 or 2 selects end code "S", and 1 or 3 selects "N". The address is
                ' always one before GleisKap and is cached only in the Abmeld array.
                If GleisAusr = 0 Or GleisAusr = 2 Then
                    P85_GleisendenFestlegen(GleisSymbol, "S")
                Else
                    P85_GleisendenFestlegen(GleisSymbol, "N")
                End If
                AdrInGleis = GleisKap - 1
                StaZi_KontaktAdrAbmeld(DiPla_StartGleis(d)) = GleisKap - 1
                If GleisAusr = 0 Or GleisAusr = 1 Then
                    GleisRicht = "O"
                Else
                    GleisRicht = "W"
                End If
                Exit Sub
            End If

            If Funkt = "A" Then
                If StaZi_KontaktAdrAnmeld(DiPla_StartGleis(d)) <> 0 Then
                    AdrInGleis = StaZi_KontaktAdrAnmeld(DiPla_StartGleis(d))
                    Richtung = StaZi_KontRichtAnmeld(DiPla_StartGleis(d))
                    GoTo Pos_Festgestellt2
                End If
            Else
                If StaZi_KontaktAdrAbmeld(DiPla_StartGleis(d)) <> 0 Then
                    AdrInGleis = StaZi_KontaktAdrAbmeld(DiPla_StartGleis(d))
                    Richtung = StaZi_KontRichtAbmeld(DiPla_StartGleis(d))
                    GoTo Pos_Festgestellt2
                End If
            End If
            ' Only Funkt "C" reads the symbol and Ausrichtung of the cell (x, y). Otherwise
            ' Ausrichtung keeps its default 0, which decides the symbol 3 and 14 branches below.
            If Funkt = "C" Then
                GlA = GlAnl_GleisSymbol(x, y)
                Ausrichtung = GlAnl_Ausrichtung(x, y)
                GlSym = GlA
                If Ausrichtung = 0 Or Ausrichtung = 1 Then
                    If GleisAusr = 0 Or GleisAusr = 1 Then
                        GleisRicht = "O"
                    Else
                        GleisRicht = "W"
                    End If
                Else
                    If GleisAusr = 0 Or GleisAusr = 1 Then
                        GleisRicht = "O"
                    Else
                        GleisRicht = "W"
                    End If
                End If
            Else
                If GlAnl_EndGleiseWest(y) = x Then
                    GleisRicht = "O"
                Else
                    GleisRicht = "W"
                End If
                GlSym = GleisSymbol
            End If

            ' GlSym is the cell's own symbol for Funkt "C" and the passed GleisSymbol otherwise.
            ' The directions here are the reverse of the non-"E" branch: for "O" with GleisAusr 2
            ' or 3 the result is address 1 and Richtung 1.
            Select Case GlSym
                Case 0, 2
                    If GleisRicht = "O" Then
                        If GleisAusr = 2 Or GleisAusr = 3 Then
                            AdrInGleis = 1
                            Richtung = 1
                        Else
                            P85_GleisendenFestlegen(GleisSymbol, "A")
                            AdrInGleis = GleisKap - 1
                            Richtung = 0
                        End If

                    Else
                        If GleisAusr = 2 Or GleisAusr = 3 Then
                            P85_GleisendenFestlegen(GleisSymbol, "A")
                            AdrInGleis = GleisKap - 1
                            Richtung = 0
                        Else
                            AdrInGleis = 1
                            Richtung = 1
                        End If
                    End If

                Case 3
                    ' A symbol 3 cell whose passed symbol is 14 uses end code "X" and an address
                    ' four before the end, or address 1 when Ausrichtung is 0 or 1.
                    If GleisSymbol = 14 Then
                        If Ausrichtung = 0 Or Ausrichtung = 1 Then
                            AdrInGleis = 1
                            Richtung = 1
                        Else
                            P85_GleisendenFestlegen(GleisSymbol, "X")
                            AdrInGleis = GleisKap - 4
                            Richtung = 0
                        End If
                    Else
                        If GleisRicht = "W" Then
                            If Ausrichtung = 0 Or Ausrichtung = 1 Then
                                AdrInGleis = 3
                                Richtung = 0
                            Else
                                P85_GleisendenFestlegen(GleisSymbol, "A")
                                AdrInGleis = GleisKap - 4
                                Richtung = 1
                            End If

                        Else
                            If Ausrichtung = 0 Or Ausrichtung = 1 Then
                                P85_GleisendenFestlegen(GleisSymbol, "A")
                                AdrInGleis = GleisKap - 4
                                Richtung = 1
                            Else
                                AdrInGleis = 3
                                Richtung = 0
                            End If
                        End If
                    End If
                Case 14
                    ' The address is the first entry of GlSym_BahnstGlTeile, converted to Single.
                    AdrInGleis = Convert.ToSingle(GlSym_BahnstGlTeile(0))
                    Richtung = 0
            End Select


Pos_Festgestellt2:

            If Funkt = "A" Then
                StaZi_KontaktAdrAnmeld(DiPla_StartGleis(d)) = AdrInGleis
                StaZi_KontRichtAnmeld(DiPla_StartGleis(d)) = Richtung
            Else
                StaZi_KontaktAdrAbmeld(DiPla_StartGleis(d)) = AdrInGleis
                StaZi_KontRichtAbmeld(DiPla_StartGleis(d)) = Richtung
            End If


        End If

    End Sub

    ''' <summary>
    ''' Looks up a WeichenTab row by a three-character key, then reads group y of five-character
    ''' groups starting at column 13. The outputs g, pos and GLT and the form field Richtung come
    ''' from the first four characters of that group. If no row matches, all of them keep their
    ''' previous values.
    ''' </summary>
    Private Sub P75_FreigabeKontaktPosition(ByVal s As Byte, ByVal a As Byte, ByVal y As Byte, ByRef g As Byte, ByRef pos As Char, ByRef GLT As Char)
        ' hier Freigabe- Kontaktdaten ermitteln
        Dim ks As String
        Dim w As String
        Dim i As Byte
        Dim z As Byte = WeichenTab_Dim - 1

        ' Suchargument aufbauen
        ks = "   "
        ' The key is s as two digits followed by one character of a. For example, s 5 and a 2 give
        ' "052".
        Mid(ks, 1, 2) = s.ToString("00")
        Mid(ks, 3, 1) = a.ToString

        'Tabelle durchsuchen
        For i = 0 To z Step +1
            If ks = Mid(WeichenTab(i), 1, 3) Then
                w = Mid(WeichenTab(i), 13, 29)
                ' For y 2 the group starts at offset 6 of w, so at column 18 of the row. The
                ' character is converted implicitly to Byte, so it is expected to be a digit.
                g = Mid(w, 1 + (y - 1) * 5, 1)
                pos = Mid(w, 2 + (y - 1) * 5, 1)
                Richtung = Mid(w, 3 + (y - 1) * 5, 1)
                GLT = Mid(w, 4 + (y - 1) * 5, 1)
                Exit For
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Sets the direction, the begin/end marker KzAnfEnde and the offset to a neighbouring track
    ''' for one layout cell. Symbol 12 is always "E" with Richtung 0, and gets offset 2 for
    ''' Ausrichtung 0 or 2. Symbols without a case below keep the Richtung and KzAnfEnde passed in.
    ''' </summary>
    Private Sub P76_AdrGleisZiele(ByRef x As Byte, ByRef y As Byte, ByRef Symbol As Byte, ByRef Ausrichtung As Byte, ByRef Richtung As Byte, ByRef KzAnfEnde As Char, ByRef KopfgleisVersatz As Short)
        ' Adressenlisten Gleisen zuordnen
        Dim s As String
        KopfgleisVersatz = 0

        If Symbol = 12 Then
            Richtung = 0
            If Ausrichtung = 0 Or Ausrichtung = 2 Then
                KopfgleisVersatz = 2
            End If
            KzAnfEnde = "E"
        Else
            If Symbol = 3 Then
                ' For symbol 3 the side comes from the form field GleisAusr, not from the
                ' Ausrichtung parameter, and 0 or 1 gives "W". This is opposite to the mapping
                ' used for symbols 0 and 2.
                If GleisAusr = 0 Or GleisAusr = 1 Then
                    GleisRicht = "W"
                Else
                    GleisRicht = "O"
                End If
            Else
                If GlAnl_EndGleiseWest(y) = x Then
                    GleisRicht = "O"
                Else
                    GleisRicht = "W"
                End If
            End If
            s = GleisRicht
            If s = "O" Then
                Select Case Symbol
                    Case 0, 2
                        Select Case GleisAusr
                            Case 0, 1
                                Richtung = 1
                                KzAnfEnde = "A"
                            Case 2, 3
                                Richtung = 0
                                KzAnfEnde = "E"
                        End Select
                    Case 3
                        ' If the east neighbour is symbol 14, the offset is that symbol's part
                        ' count from GlSym_AnzGlTyp; otherwise it is one cell. The direction here
                        ' comes from GleisAusrPlus.
                        If GlAnl_GleisSymbol(x + 1, y) = 14 Then
                            KopfgleisVersatz = GlSym_AnzGlTyp(14, 0)
                        Else
                            KopfgleisVersatz = 1
                        End If
                        Select Case GleisAusrPlus
                            Case 0, 1
                                Richtung = 0
                                KzAnfEnde = "E"
                            Case 2, 3
                                Richtung = 1
                                KzAnfEnde = "A"
                        End Select
                End Select


            ElseIf s = "W" Then
                Select Case Symbol
                    Case 0, 2
                        Select Case GleisAusr
                            Case 0, 1
                                Richtung = 0
                                KzAnfEnde = "E"
                            Case 2, 3
                                Richtung = 1
                                KzAnfEnde = "A"
                        End Select

                    Case 3
                        ' This mirrors the "O" case: the west neighbour is checked, the offset is
                        ' negative, and the direction comes from GleisAusrMinus.
                        If GlAnl_GleisSymbol(x - 1, y) = 14 Then
                            KopfgleisVersatz = GlSym_AnzGlTyp(14, 0) * (-1)
                        Else
                            KopfgleisVersatz = -1
                        End If
                        Select Case GleisAusrMinus
                            Case 0, 1
                                Richtung = 1
                                KzAnfEnde = "A"
                            Case 2, 3
                                Richtung = 0
                                KzAnfEnde = "E"
                        End Select
                End Select
            End If

        End If


    End Sub

    ''' <summary>
    ''' Walks the whole grid, and every cell with a non-zero running switch id registers its two
    ''' grid indices as that switch's position. A cell is marked as a target conflict when its
    ''' switch has more than one entry in Wei_AnzProWeiche, or when GBS is wanted without DiPla
    ''' analogy.
    ''' </summary>
    Private Sub P77_WeichenReferenzErstellen()
        '  Die bestehenden Laufnummern der Weichen den Positionen zuordnen
        Dim WeichenId As Short

        For y As Byte = Glx_Low To Glx_High
            For x As Byte = Gly_Low To Gly_High
                ' --------------------------------------------------
                ' Feststellung der Weichennummer
                ' --------------------------------------------------
                If GlAnl_LfdWeicheId(y, x) <> 0 Then
                    WeichenId = GlAnl_LfdWeicheId(y, x)
                    ' The index routine runs before the position arrays are written, using the
                    ' same id.
                    P3210_Index_Wei_IndEinstellen(WeichenId)
                    ' The first grid index is stored as X and the second as Y, matching the
                    ' GlAnl_LfdWeicheId(y, x) access above.
                    Wei_PosX(GlAnl_LfdWeicheId(y, x)) = y
                    Wei_PosY(GlAnl_LfdWeicheId(y, x)) = x
                    If (Wei_AnzProWeiche(GlAnl_LfdWeicheId(y, x)) > 1 Or (GlAnl_GBS_DiPlaAnalogie = False And GBS_Gewuenscht = True)) Then
                        GlAnl_ZielKonflikt(y, x) = True
                    End If
                End If
            Next x
        Next y

    End Sub

    ''' <summary>
    ''' Builds a six-character key from the symbol, orientation and route letters, then takes the
    ''' first matching WeichenTab row. Columns 7, 8 and 9 (Funkt "A") or 10, 11 and 12 (otherwise)
    ''' give a switch offset, a track offset and a function letter. The offsets are added to the
    ''' running switch id and track number of cell (x, y). For example, base id 4 and offset digit 1
    ''' give WeicheNr 5.
    ''' </summary>
    Private Sub P78_WchGleisNrErmitteln(ByVal Funkt As Char, ByRef x As Byte, ByRef y As Byte, ByRef Symbol As Byte, ByRef Ausrichtung As Byte, ByRef WegRichtung As Char, ByRef WegEingang As Char, ByRef WegAusgang As Char, ByRef WeicheNr As Short, ByRef GleisNr As Short, ByRef Funktion As Char)
        ' die Schaltparameter einer Weiche werden aus der Weichentabelle abgearbeitet

        Dim w As Byte
        ' Only the first WeichenTab_Ind rows are searched, whereas P75 uses WeichenTab_Dim.
        Dim wdim As Byte = WeichenTab_Ind - 1
        Dim WelBas As Short = GlAnl_LfdWeicheId(x, y)
        Dim StartGlNr As Short = GlAnl_GleisNummer(x, y)
        Dim ks As String

        ' Bildung des Suchargumentes
        ks = "      "
        Mid(ks, 1, 2) = Symbol.ToString("00")
        Mid(ks, 3, 1) = Ausrichtung
        Mid(ks, 4, 1) = WegRichtung
        Mid(ks, 5, 1) = WegEingang
        Mid(ks, 6, 1) = WegAusgang

        ' Suche in Tabelle
        For w = 0 To wdim
            If ks = Mid(WeichenTab(w), 1, 6) Then
                If Funkt = "A" Then
                    WeicheNr = WelBas + CByte(Mid(WeichenTab(w), 7, 1))
                    GleisNr = StartGlNr + CByte(Mid(WeichenTab(w), 8, 1))
                    Funktion = Mid(WeichenTab(w), 9, 1)

                Else
                    WeicheNr = WelBas + CByte(Mid(WeichenTab(w), 10, 1))
                    GleisNr = StartGlNr + CByte(Mid(WeichenTab(w), 11, 1))
                    Funktion = Mid(WeichenTab(w), 12, 1)
                End If
                Exit Sub
            End If
        Next w

        ' Stoerungsmeldung bei nicht erkannten Grundstellungen
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "A"
        Fehl_Code = "A-F10-P7801"
        Fehl_Inserts(0) = ks
        Fehl_Detail = True
        P99_FehlerBehandlung()

        Me.Refresh()
        KzFehler = True

    End Sub

    ''' <summary>
    ''' Gives the entry letter of the route into a switch. For the start switch (w 0) it comes from
    ''' the start track's symbol and orientation; for following switches it comes from the previous
    ''' switch's exit. Start symbols without a case keep the WegEingang passed in.
    ''' </summary>
    Private Sub P79_WegEingangErmitteln(ByRef w As Short, ByRef StartGleisSym As Byte, ByRef StartGleisAus As Byte, ByRef WegR As Char, ByRef WegW As Char, ByRef WegEingang As Char)
        Dim g As Char

        ' Hier eingehenden Weg ermitteln

        ' Start und Folgeweichen
        If w = 0 Then
            ' Bei Startweichen muss das Startgleis ausgewertet werden
            Select Case StartGleisSym
                Case 0, 3, 12, 13, 14
                    WegEingang = "M"
                Case 2
                    ' For symbol 2, orientations 0 and 3 give "S" going "O" and "N" otherwise;
                    ' orientations 1 and 2 swap this.
                    Select Case StartGleisAus
                        Case 0, 3
                            If WegR = "O" Then
                                WegEingang = "S"
                            Else
                                WegEingang = "N"
                            End If
                        Case 1, 2
                            If WegR = "O" Then
                                WegEingang = "N"
                            Else
                                WegEingang = "S"
                            End If
                    End Select
            End Select

        Else
            ' Folgeweiche
            g = WegW
            WegEingang = g
            ' Leaving a switch at "N" means entering the next one at "S", and the reverse. Any
            ' other letter, such as "M", passes through unchanged.
            Select Case g
                Case "N"
                    WegEingang = "S"
                Case "S"
                    WegEingang = "N"
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Looks up the function letter of a double slip switch from its orientation and its left,
    ''' right, entry and exit letters. Exactly rows 0 to 63 of SchaScheDKW are scanned, each row's
    ''' first five characters are compared, and column 7 is returned.
    ''' </summary>
    Private Sub P80_SchaltParameterDKW(ByVal ausr As Byte, ByVal l As Char, ByVal r As Char, ByVal e As Char, ByVal a As Char, ByRef fu As Char)
        ' Every one of the five placeholder characters is overwritten below, so only its length of
        ' 5 matters.
        Dim z As String = "alrea"
        Dim f As Byte = 0

        Mid(z, 1, 1) = ausr
        Mid(z, 2, 1) = l
        Mid(z, 3, 1) = r
        Mid(z, 4, 1) = e
        Mid(z, 5, 1) = a

        For f = 0 To 63
            If Mid(SchaScheDKW(f), 1, 5) = z Then
                fu = Mid(SchaScheDKW(f), 7, 1)
                Exit Sub
            End If
        Next f

        ' Stoerungsmeldung bei nicht erkannten Grundstellungen
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "A"
        Fehl_Code = "A-F33-P8001"
        Fehl_Inserts(0) = z
        Fehl_Detail = True
        P99_FehlerBehandlung()

        Me.Refresh()
        KzFehler = True
        ' Besides this form's flag, the error is also flagged on PlanEx_Main, and fu keeps its
        ' previous value.
        PlanEx_Main.KzFehler = True

    End Sub

End Class
