' Builds contact records for sound playback and for GBS control sections. It does this by filling
' the form's shared Kon_ fields and calling P71_KontaktEinfuegen once per record.
' P7070_SoundKontakte walks the DiPla entries and inserts one contact per filter or route entry
' for each requested sound device. P7080_GBSSteuerstrecken is called per grid cell and hands the
' cell to one routine chosen by its SteuStreck_BedArt letter. Because the Kon_ fields keep their
' values between inserts, every insert is preceded by its own block of assignments. P7080S stores
' a contact track in StaZi_GBS_SchaGleisStart that P7080W later reads, so a start cell must be
' handled before the W cell naming the same start track.
Option Strict Off
Option Explicit On
Partial Public Class Form33
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loops over DiPla entries 0 to DiPla_Index - 1 and finds each entry's start track on the
    ''' grid. Entries whose cell fails the end-track and symbol checks are skipped. For the rest,
    ''' one set of contacts is inserted for the H device and one for the F device, as each is
    ''' flagged. Each set has one contact per FilterTab entry up to "*END*".
    ''' </summary>
    Private Sub P7070_SoundKontakte()
        '-----------------------------------------------------------------------------------
        'Unterprogramm "P7070_SoundKontakte"
        '-----------------------------------------------------------------------------------
        Dim EndGleisLinks As String
        Dim Filter As Short
        ' Status1 and Status2 are the condition values for the H and F contacts; they are always
        ' opposite, one being 1 and the other 2.
        Dim y, xZiel, Status1, Status2 As Byte
        Dim Zaehl As Short

        For Zaehl = 0 To DiPla_Index - 1
            StartZielGleis = DiPla_StartGleis(Zaehl)
            xZiel = StaZi_Gleis_X(StartZielGleis)
            y = StaZi_Gleis_Y(StartZielGleis)
            GleisSymbol = GlAnl_GleisSymbol(xZiel, y)
            GleisAusr = GlAnl_Ausrichtung(xZiel, y)
            StartGleisNr = GlAnl_GleisNummer(xZiel, y)
            ' Example: if StaZi_SigKzFunc is set or DiPla_SigStHalt is 1, the H contacts get
            ' condition value 1 and the F contacts get 2. Otherwise they get 2 and 1. Both sets
            ' test the same condition switch number, StartZielGleis + 1.
            If StaZi_SigKzFunc(StartZielGleis) Or DiPla_SigStHalt(Zaehl) = 1 Then
                Status1 = 1
                Status2 = 2
            Else
                Status1 = 2
                Status2 = 1
            End If

            'Kontakt "Soundfahrstrasse vom Start zum Ziel" einrichten
            P7061_FeststellenObEndgleis(xZiel, EndGleisLinks)
            ' Entries for which P7061_FeststellenObEndgleis returns "N" in EndGleisLinks get no
            ' sound contacts at all. The same holds when the start cell's symbol is 3 or 12.
            If EndGleisLinks <> "N" And GlAnl_GleisSymbol(xZiel, y) <> 3 And GlAnl_GleisSymbol(xZiel, y) <> 12 Then
                ' Prepares FilterTab for this entry. Both device loops below read the same table,
                ' and each stops at its "*END*" marker.
                P93_FilterTabAufbereiten(Zaehl, Filter)
                '-----------------------------------------------------------------------------
                'Kontakte für Hauptgerät, falls gewünscht
                '-----------------------------------------------------------------------------
                If DiPla_KzSoundH(Zaehl) = True Then
                    Dim v As Short
                    ' Example: with FilterTab holding "A", "B", "*END*", two contacts are
                    ' inserted, carrying "A" and "B", and the check above ends the loop at v = 2.
                    ' If FilterTab(0) is "*END*", the v <> 0 guard lets one contact through with
                    ' an empty filter and route, and the check after the insert ends the loop.
                    ' Without any "*END*", one contact is inserted for each slot from 0 to
                    ' FilterTabDim.
                    For v = 0 To FilterTabDim
                        If FilterTab(v) = "*END*" And v <> 0 Then Exit For
                        ' Called again for every filter entry with the same symbol. GleisKap and
                        ' KzFehler are read only after this call.
                        P85_GleisendenFestlegen(GleisSymbol, "A")
                        ' If the start track's x equals the western end track recorded for row y,
                        ' the direction is "O"; otherwise it is "W".
                        If GlAnl_EndGleiseWest(y) = xZiel Then
                            GleisRicht = "O"
                        Else
                            GleisRicht = "W"
                        End If

                        ' The H contact sits 12 units from one end of the track. Example with
                        ' GleisKap 40 and direction "O": GleisAusr 0 or 1 gives AdrInGleis 28 and
                        ' Richtung 0, and any other GleisAusr gives 12 and Richtung 1. Direction
                        ' "W" swaps these two outcomes.
                        If GleisRicht = "O" Then
                            If GleisAusr = 0 Or GleisAusr = 1 Then
                                AdrInGleis = GleisKap - 12
                                Richtung = 0
                            Else
                                AdrInGleis = 12
                                Richtung = 1
                            End If
                        Else
                            If GleisAusr = 0 Or GleisAusr = 1 Then
                                AdrInGleis = 12
                                Richtung = 1
                            Else
                                AdrInGleis = GleisKap - 12
                                Richtung = 0
                            End If
                        End If
                        ' Leaves the whole routine, not just this loop. Once KzFehler is True, no
                        ' further contacts are built for this or any later DiPla entry.
                        If KzFehler = True Then Exit Sub
                        Kon_KontaktAdresseTyp = "G"
                        Kon_KontaktAdresse = StartGleisNr
                        Kon_ZielTyp = "G"
                        Kon_Typ = "O"
                        ' Every sound contact of both devices uses the fixed target number 9900
                        ' and targets the start track itself.
                        Kon_ZielNr = 9900
                        Kon_ZielAdresse = StartGleisNr
                        Kon_AdrInGleis = AdrInGleis
                        Kon_Richtung = Richtung
                        Kon_Funktion = "F"
                        Kon_AnfangOderEnde = "A"
                        Kon_Verzoegerung = 0
                        Kon_Umkehr = False

                        'Filter / Route aufbereiten

                        If DiPla_RoutenFilter(Zaehl) = True Then
                            If FilterTab(v) = "*END*" Then
                                Kon_Route = ""
                            Else
                                Kon_Route = FilterTab(v)
                            End If
                            Kon_Filter = ""
                        Else
                            If FilterTab(v) = "*END*" Then
                                Kon_Filter = ""
                            Else
                                Kon_Filter = FilterTab(v)
                            End If
                            Kon_Route = ""
                        End If

                        ' Trim drops leading and trailing blanks from the stored H sound name.
                        Kon_Signal = Trim(DiPla_SoundNameH(Zaehl))
                        ' The condition switch number is the StartZielGleis index plus one, with
                        ' Status1 as the required value.
                        Kon_BedSchaltNr = StartZielGleis + 1
                        Kon_BedValue = Status1

                        P71_KontaktEinfuegen()
                        ' Ends the loop right after the insert made for an "*END*" entry, which
                        ' can only be reached at position 0.
                        If FilterTab(v) = "*END*" Then Exit For
                    Next v
                End If
                '-----------------------------------------------------------------------------
                'Kontakte für Fahrtmeldegerät, falls gewünscht
                '-----------------------------------------------------------------------------
                If DiPla_KzSoundF(Zaehl) = True Then
                    Dim w As Short
                    ' Same filter loop as the H device. The differences are that the contact lies
                    ' 3 units from the track end, and that it uses DiPla_SoundNameF and Status2.
                    For w = 0 To FilterTabDim
                        If FilterTab(w) = "*END*" And w <> 0 Then Exit For
                        P85_GleisendenFestlegen(GleisSymbol, "A")
                        If GlAnl_EndGleiseWest(y) = xZiel Then
                            GleisRicht = "O"
                        Else
                            GleisRicht = "W"
                        End If

                        ' Example with GleisKap 40 and direction "O": GleisAusr 0 or 1 gives
                        ' AdrInGleis 37 and Richtung 0, and any other value gives 3 and Richtung
                        ' 1. Direction "W" swaps them.
                        If GleisRicht = "O" Then
                            If GleisAusr = 0 Or GleisAusr = 1 Then
                                AdrInGleis = GleisKap - 3
                                Richtung = 0
                            Else
                                AdrInGleis = 3
                                Richtung = 1
                            End If
                        Else
                            If GleisAusr = 0 Or GleisAusr = 1 Then
                                AdrInGleis = 3
                                Richtung = 1
                            Else
                                AdrInGleis = GleisKap - 3
                                Richtung = 0
                            End If
                        End If
                        ' As in the H loop, a set KzFehler ends the entire routine, including the
                        ' remaining DiPla entries.
                        If KzFehler = True Then Exit Sub
                        Kon_KontaktAdresseTyp = "G"
                        Kon_KontaktAdresse = StartGleisNr
                        Kon_ZielTyp = "G"
                        Kon_Typ = "O"
                        Kon_ZielNr = 9900
                        Kon_ZielAdresse = StartGleisNr
                        Kon_AdrInGleis = AdrInGleis
                        Kon_Richtung = Richtung
                        Kon_Funktion = "F"
                        Kon_AnfangOderEnde = "A"
                        Kon_Verzoegerung = 0
                        Kon_Umkehr = False

                        'Filter / Route aufbereiten

                        If DiPla_RoutenFilter(Zaehl) = True Then
                            If FilterTab(w) = "*END*" Then
                                Kon_Route = ""
                            Else
                                Kon_Route = FilterTab(w)
                            End If
                            Kon_Filter = ""
                        Else
                            If FilterTab(w) = "*END*" Then
                                Kon_Filter = ""
                            Else
                                Kon_Filter = FilterTab(w)
                            End If
                            Kon_Route = ""
                        End If

                        ' Apart from the sound name, condition value and position, this record
                        ' matches the H record for the same filter entry.
                        Kon_Signal = Trim(DiPla_SoundNameF(Zaehl))
                        Kon_BedSchaltNr = StartZielGleis + 1
                        Kon_BedValue = Status2

                        P71_KontaktEinfuegen()
                        If FilterTab(w) = "*END*" Then Exit For
                    Next w
                End If
            End If
        Next Zaehl
    End Sub

    ''' <summary>
    ''' Reads the cell's condition type and two values into the shared BedArt, BedValue1 and
    ''' BedValue2. It then calls the routine for that letter. Letters other than E, S, Z, W, A and F
    ''' insert nothing. BedValue2 is passed only for "A", and "E" ignores x and y.
    ''' </summary>
    Private Sub P7080_GBSSteuerstrecken(ByVal x As Byte, ByVal y As Byte)
        '----------------------------------------------------------------------------------------
        'Unterprogramm "P7080_GBSSteuerstrecken"
        'Steuerstrecken-Bausteine
        'gefunden durch äussere Schleife "Haupt"
        'Übergabe-Parameter:
        'x ..... X-Wert d. Gleise i. Art_Array
        'y ..... Y-Wert d. Gleise i. Art_Array
        '----------------------------------------------------------------------------------------
        BedArt = SteuStreck_BedArt(x, y)
        BedValue1 = SteuStreck_BedValue1(x, y)
        BedValue2 = SteuStreck_BedValue2(x, y)
        Select Case BedArt
            Case "E"
                '-------------------------------------------------------------------------------
                'Eingang-GBS
                'Parameter in BedValue1, BedValue2
                P7080E_EingangGBS()
            Case "S"
                '-------------------------------------------------------------------------------
                'Start-Gleis, Zielfreigabe bit 12 Stellen
                'Parameter in BedValue1, BedValue2
                P7080S_StartGleis(x, y, BedValue1)
            Case "Z"
                '-------------------------------------------------------------------------------
                'Ziel-Gleis bit 12 Stellen
                'Parameter in BedValue1, BedValue2
                P7080Z_ZielGleis(x, y, BedValue1)
            Case "W"
                '-------------------------------------------------------------------------------
                'Start-Gleis, Schalten der Weiche im Zielbereich bit 23 Stellen
                'Parameter in BedValue1, BedValue2
                P7080W_StartImZielEinstellungen(x, y, BedValue1)
            Case "A"
                '-------------------------------------------------------------------------------
                'Anmeldeweichen in spezieller GBS-Strasse schalten bit 2 Stellen
                'Parameter in BedValue1, BedValue2
                P7080A_AnmeldeWeicheSchalten(x, y, BedValue1, BedValue2)
            Case "F"
                '-------------------------------------------------------------------------------
                'FehlerhafteZielauswahl bit 23 Stellen
                'Parameter in BedValue1, BedValue2
                P7080F_FehlerhafteZielauswahl(x, y, BedValue1)
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the GBS route with this start and target and switches its Anmeldeweiche from the
    ''' contact track at (x, y). The stored entries below GBS_WeiStra_Ind are checked, and if
    ''' several match, the last one wins.
    ''' </summary>
    Private Sub P7080A_AnmeldeWeicheSchalten(ByVal x As Byte, ByVal y As Byte, ByVal StartGleis As Short, ByVal ZielGleis As Short)
        '----------------------------------------------------------------------------------------
        'Unterprogramm "P7080A_AnmeldeWeicheSchallten"
        'Steuerstrecken-Bausteine
        'gefunden durch äussere Schleife "Haupt"
        'Deklaration der Übergabeparameter:
        'x .......
        'y .......
        'StartGleis, ZielGleis
        '----------------------------------------------------------------------------------------
        Dim z As Short
        ' The contact track comes from this cell. The switch and its track come from the
        ' Anmeldeweiche cell recorded in the matching GBS_WeiStra entry. If no entry matches,
        ' WSGleisNr and WSWeicheNr are not assigned here and keep the values they held before the
        ' call.
        KOGleisNr = SteuStreck_WSGleisNr(x, y)
        For z = 0 To GBS_WeiStra_Ind - 1
            If GBS_WeiStra_Start(z) = StartGleis And GBS_WeiStra_Ziel(z) = ZielGleis Then
                WSGleisNr = SteuStreck_WSGleisNr(GBS_WeiStra_AnmWeich_X(z), GBS_WeiStra_AnmWeich_Y(z))
                WSWeicheNr = SteuStreck_WSWeicheNr(GBS_WeiStra_AnmWeich_X(z), GBS_WeiStra_AnmWeich_Y(z))
                WSBedGrust = SteuStreck_BedGrust(GBS_WeiStra_AnmWeich_X(z), GBS_WeiStra_AnmWeich_Y(z))
            End If
        Next
        ' Inserts one unconditional switch record with function "A" from position 1 of the contact
        ' track; BedSchaltNr and BedValue are 0.
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "A"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0

        P71_KontaktEinfuegen()
    End Sub

    ''' <summary>
    ''' Builds a fixed sequence of switch contacts from cell coordinates held in the GBS..._X and _Y
    ''' form fields, each inserted through P7080E01_Ausgabe. It then adds reset records and six
    ''' status contacts. Before each P7080E01_Ausgabe call, this routine sets only the target,
    ''' contact track, function, delay and condition.
    ''' </summary>
    Private Sub P7080E_EingangGBS()
        WSBedGrust = SteuStreck_BedGrust(GBSWeicheEin_X, GBSWeicheEin_Y)
        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheEin_X, GBSWeicheEin_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheEin_X, GBSWeicheEin_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaEinGleis_X, GBSSchaEinGleis_Y)
        Kon_Funktion = "A"
        Kon_Verzoegerung = 0
        ' This first contact fires only when condition GBS_SigNr(1) has value 3. The two
        ' GBSWeicheAus contacts further down use the same condition number with values 2 and 3.
        Kon_BedSchaltNr = GBS_SigNr(1)
        Kon_BedValue = 3
        P7080E01_Ausgabe()

        ' The synchronisation switch gets an undelayed "A" contact and then an "F" contact from
        ' the same track, delayed by GBS_SynchronZeit. The SynAus pair below repeats this pattern.
        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheSynEin_X, GBSWeicheSynEin_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheSynEin_X, GBSWeicheSynEin_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaSynEinGleis_X, GBSSchaSynEinGleis_Y)
        Kon_Funktion = "A"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P7080E01_Ausgabe()

        'Synchronisation anfordern

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheSynEin_X, GBSWeicheSynEin_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheSynEin_X, GBSWeicheSynEin_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaSynEinGleis_X, GBSSchaSynEinGleis_Y)
        Kon_Funktion = "F"
        Kon_Verzoegerung = GBS_SynchronZeit
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P7080E01_Ausgabe()

        'Synchronisation wegnehemn

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheSynAus_X, GBSWeicheSynAus_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheSynAus_X, GBSWeicheSynAus_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaSynAusGleis_X, GBSSchaSynAusGleis_Y)
        Kon_Funktion = "A"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P7080E01_Ausgabe()

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheSynAus_X, GBSWeicheSynAus_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheSynAus_X, GBSWeicheSynAus_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaSynAusGleis_X, GBSSchaSynAusGleis_Y)
        Kon_Funktion = "F"
        Kon_Verzoegerung = GBS_SynchronZeit
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P7080E01_Ausgabe()

        'Anlaufschalter  einschalten

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheEin_X, GBSWeicheEin_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheEin_X, GBSWeicheEin_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaSynAusGleis_X, GBSSchaSynAusGleis_Y)
        Kon_Funktion = "F"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P7080E01_Ausgabe()

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheAus_X, GBSWeicheAus_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheAus_X, GBSWeicheAus_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaAusGleis_X, GBSSchaAusGleis_Y)
        Kon_Funktion = "A"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = GBS_SigNr(1)
        Kon_BedValue = 2
        P7080E01_Ausgabe()

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheAus_X, GBSWeicheAus_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheAus_X, GBSWeicheAus_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaAusGleis_X, GBSSchaAusGleis_Y)
        Kon_Funktion = "F"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = GBS_SigNr(1)
        Kon_BedValue = 3
        P7080E01_Ausgabe()

        ' Each of the three Res switches gets an "A" and an "F" contact under condition
        ' GBS_SigNr(2). ResSta uses "A" at value 1 and "F" at value 2, while ResZie and ResArb use
        ' the reverse order: "F" at 1 and "A" at 2.
        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheResSta_X, GBSWeicheResSta_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheResSta_X, GBSWeicheResSta_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaResStaGleis_X, GBSSchaResStaGleis_Y)
        Kon_Funktion = "A"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = GBS_SigNr(2)
        Kon_BedValue = 1
        P7080E01_Ausgabe()

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheResSta_X, GBSWeicheResSta_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheResSta_X, GBSWeicheResSta_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaResStaGleis_X, GBSSchaResStaGleis_Y)
        Kon_Funktion = "F"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = GBS_SigNr(2)
        Kon_BedValue = 2
        P7080E01_Ausgabe()

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheResZie_X, GBSWeicheResZie_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheResZie_X, GBSWeicheResZie_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaResZieGleis_X, GBSSchaResZieGleis_Y)
        Kon_Funktion = "F"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = GBS_SigNr(2)
        Kon_BedValue = 1
        P7080E01_Ausgabe()

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheResZie_X, GBSWeicheResZie_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheResZie_X, GBSWeicheResZie_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaResZieGleis_X, GBSSchaResZieGleis_Y)
        Kon_Funktion = "A"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = GBS_SigNr(2)
        Kon_BedValue = 2
        P7080E01_Ausgabe()

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheResArb_X, GBSWeicheResArb_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheResArb_X, GBSWeicheResArb_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaResArbGleis_X, GBSSchaResArbGleis_Y)
        Kon_Funktion = "F"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = GBS_SigNr(2)
        Kon_BedValue = 1
        P7080E01_Ausgabe()

        Kon_ZielNr = SteuStreck_WSWeicheNr(GBSWeicheResArb_X, GBSWeicheResArb_Y)
        Kon_ZielAdresse = SteuStreck_WSGleisNr(GBSWeicheResArb_X, GBSWeicheResArb_Y)
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(GBSSchaResArbGleis_X, GBSSchaResArbGleis_Y)
        Kon_Funktion = "A"
        Kon_Verzoegerung = 0
        Kon_BedSchaltNr = GBS_SigNr(2)
        Kon_BedValue = 2
        P7080E01_Ausgabe()

        ' P7080E02_Reset reads KOGleisNr as its contact track. KOGleisNr is set the same way
        ' before each P7081_Status call below, each time to a different track.
        KOGleisNr = SteuStreck_WSGleisNr(Aus_GSMS_GSER_X, Aus_GSMS_GSER_Y)
        P7080E02_Reset()

        KOGleisNr = SteuStreck_WSGleisNr(GBSSchaStaAusGleis_X, GBSSchaStaAusGleis_Y)
        ' The status characters "1" to "6" are each used once, each with its own contact track.
        ' The last one uses the Aus_GZMS_GAMS track that P7080W also triggers from.
        P7081_Status("1"c, 0, 0)

        KOGleisNr = SteuStreck_WSGleisNr(GBSSchaSynEinGleis_X, GBSSchaSynEinGleis_Y)
        P7081_Status("6"c, 0, 0)

        KOGleisNr = SteuStreck_WSGleisNr(GBSSchaSynAusGleis_X, GBSSchaSynAusGleis_Y)
        P7081_Status("3"c, 0, 0)

        KOGleisNr = SteuStreck_WSGleisNr(GBSSchaAusGleis_X, GBSSchaAusGleis_Y)
        P7081_Status("4"c, 0, 0)

        KOGleisNr = SteuStreck_WSGleisNr(GBSSchaStaEinZiSch_X, GBSSchaStaEinZiSch_Y)
        P7081_Status("5"c, 0, 0)

        KOGleisNr = SteuStreck_WSGleisNr(Aus_GZMS_GAMS_X, Aus_GZMS_GAMS_Y)
        P7081_Status("2"c, 0, 0)
    End Sub

    ''' <summary>
    ''' Sets the Kon_ fields that all P7080E contacts share: a switch record ("M"/"W") at position
    ''' 1, Richtung 0, "A" as start-or-end, no reversal, and empty filter and route. It then inserts
    ''' the record.
    ''' </summary>
    Private Sub P7080E01_Ausgabe()
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_KontaktAdresseTyp = "M"
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_AnfangOderEnde = "A"
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        P71_KontaktEinfuegen()
    End Sub

    ''' <summary>
    ''' Visits GBS entries from index 1 up to GBS_Index - 1; index 0 is never visited, and a
    ''' GBS_Index of 1 or less inserts nothing. Each entry whose type is neither "Sym" nor "Ein"
    ''' gets a "B" record with function "1" for its signal number and track. All these records are
    ''' triggered from the caller's KOGleisNr.
    ''' </summary>
    Private Sub P7080E02_Reset()
        Dim x As Short
        For x = 1 To GBS_Index - 1
            If GBS_Typ(x) <> "Sym" And GBS_Typ(x) <> "Ein" Then
                SigLfdNr = GBS_SigNr(x)
                Kon_ZielTyp = "M"
                Kon_Typ = "B"
                Kon_ZielNr = SigLfdNr
                Kon_ZielAdresse = GBS_GleisNr(x)
                Kon_KontaktAdresseTyp = "M"
                Kon_KontaktAdresse = KOGleisNr
                Kon_AdrInGleis = 1
                Kon_Richtung = 0
                Kon_Funktion = "1"
                Kon_Umkehr = False
                Kon_Verzoegerung = 0
                Kon_AnfangOderEnde = "A"
                Kon_Filter = ""
                Kon_Route = ""
                Kon_BedSchaltNr = 0
                Kon_BedValue = 0
                P71_KontaktEinfuegen()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Inserts two records from this cell's own contact track. The first is an unconditional switch
    ''' record with function "F" for the switch that StaZi keeps for this target track. The second
    ''' is a "B" record with function "3" on the target's GBS signal.
    ''' </summary>
    Private Sub P7080F_FehlerhafteZielauswahl(ByVal x As Byte, ByVal y As Byte, ByVal ZielGleis As Short)
        '----------------------------------------------------------------------------------------
        'Unterprogramm "P7080F_FehlerhafteZielauswahl"
        'Übergabe-Parameter:
        'x .......
        'y .......
        'Ziel-Gleis
        '----------------------------------------------------------------------------------------
        WSGleisNr = StaZi_GBS_ZielAuswWeiGl(ZielGleis)
        WSWeicheNr = StaZi_GBS_ZielAuswWeiNr(ZielGleis)
        WSBedGrust = SteuStreck_BedGrust(x, y)
        KOGleisNr = SteuStreck_WSGleisNr(x, y)
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()

        'Signalzeile aufbauen
        SigLfdNr = GBS_SigNr(StaZi_GBS_Ziel(ZielGleis))
        Kon_ZielTyp = "M"
        Kon_Typ = "B"
        Kon_ZielNr = SigLfdNr
        Kon_ZielAdresse = GBS_GleisNr(StaZi_GBS_Ziel(ZielGleis))
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "3"
        Kon_Umkehr = False
        Kon_Verzoegerung = 0
        Kon_AnfangOderEnde = "A"
        Kon_Filter = ""
        Kon_Route = ""
        ' The "B" record is conditioned on the same signal number it targets, with value 2.
        Kon_BedSchaltNr = GBS_SigNr(StaZi_GBS_Ziel(ZielGleis))
        Kon_BedValue = "2"
        P71_KontaktEinfuegen()
    End Sub

    ''' <summary>
    ''' Takes the switch from the cell below, (x, y + 1), and the release contact track from the
    ''' cell diagonally below right, (x + 1, y + 1). Example with x = 4 and y = 7: the switch data
    ''' come from (4, 8), the first contact from the track of (4, 7), and the release contact from
    ''' (5, 8).
    ''' </summary>
    Private Sub P7080S_StartGleis(ByVal x As Byte, ByVal y As Byte, ByVal StartGleis As Short)
        '----------------------------------------------------------------------------------------
        'Unterprogramm "P7080S_StartGleis"
        'Steuerstrecken-Bausteine
        'gefunden durch äussere Schleife "Haupt"
        'Deklaration der Übergabeparameter:
        'x .......
        'y .......
        'Start-Gleis
        '----------------------------------------------------------------------------------------
        WSGleisNr = SteuStreck_WSGleisNr(x, y + 1)
        WSWeicheNr = SteuStreck_WSWeicheNr(x, y + 1)
        WSBedGrust = SteuStreck_BedGrust(x, y)
        KOGleisNr = SteuStreck_WSGleisNr(x, y)
        ' Saves the release track per start track. P7080W reads it back as its contact track, so
        ' this must run before a W cell naming the same start track.
        StaZi_GBS_SchaGleisStart(StartGleis) = SteuStreck_WSGleisNr(x + 1, y + 1)
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "A"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        ' This "A" contact fires only when the start's GBS signal has condition value 2. The
        ' release contact below is unconditional and uses function "F" on the same switch.
        Kon_BedSchaltNr = GBS_SigNr(StaZi_GBS_Start(StartGleis))
        Kon_BedValue = 2
        P71_KontaktEinfuegen()
        'Freigabeschaltpunkt in Zielgleis
        KOGleisNr = SteuStreck_WSGleisNr(x + 1, y + 1)
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()
    End Sub

    ''' <summary>
    ''' Switches the switch of this cell itself. The "A" contact is triggered from the track that
    ''' P7080S stored for StartGleis, and the "F" contact from the Aus_GZMS_GAMS track.
    ''' </summary>
    Private Sub P7080W_StartImZielEinstellungen(ByVal x As Byte, ByVal y As Byte, ByVal StartGleis As Short)
        '----------------------------------------------------------------------------------------
        'Unterprogramm "P7080W_StartImZielEinstellungen"
        'Steuerstrecken-Bausteine
        'gefunden durch äussere Schleife "Haupt"
        'Deklaration der Übergabeparameter:
        'x .......
        'y .......
        'StartGleis
        '----------------------------------------------------------------------------------------
        WSGleisNr = SteuStreck_WSGleisNr(x, y)
        WSWeicheNr = SteuStreck_WSWeicheNr(x, y)
        WSBedGrust = SteuStreck_BedGrust(x, y)
        KOGleisNr = StaZi_GBS_SchaGleisStart(StartGleis)
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "A"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()

        'Schaltpunkte "alle Ausfahrsignale auf Rot" schalten
        'in die "Sperrung der Weiche in der Einfahrt aufheben (nach FahrStellung Ausfahrt)" einbauen
        KOGleisNr = SteuStreck_WSGleisNr(Aus_GZMS_GAMS_X, Aus_GZMS_GAMS_Y)
        Kon_ZielTyp = "M"
        Kon_Typ = "W"
        Kon_ZielNr = WSWeicheNr
        Kon_ZielAdresse = WSGleisNr
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"
        Kon_AnfangOderEnde = "A"
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()
    End Sub

End Class
