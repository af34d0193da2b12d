Option Explicit On

Partial Public Class Form33
    Inherits System.Windows.Forms.Form

    'Kontaktverwaltung
    'Gleise 

    '------------------
    '-------------------

    Private Sub P7040_ResourcenFreigeben()

        Dim z As Short
        Dim x1 As Short
        Dim y1 As Short
        'Ziele nach Kontakten abarbeiten
        '===============================

        Dim x3 As Short
        Dim Ausrichtung As Byte         'Ausrichtung des Gleises, mit dem Kontakt 
        Dim Symbol As Byte              'Symbol des Gleises, mit dem Kontakt 
        Dim KzBereichsende As Char
        Dim Zu_X As Short
        Dim Ge As Char
        Dim GleisLaenge As Single
        Dim VonRi As Byte
        Dim VonXX As Byte
        Dim VonYY As Byte
        'Alle quittierten Startgleise freigeben  !!!!!!!

        For z = 0 To 51          'alle Startgleise durchlaufen
            ' 255 marks a start entry without a linked entry. A confirmed start target also marks
            ' the entry indexed by StaZi_Gleis_P(z) as confirmed. This pass must run before the
            ' grid scan below so that the linked entry gets its release contact there.
            If StaZi_Gleis_P(z) <> 255 Then           'in diesem Gleisanschluss befindet sich ein Zielsignal
                If GlAnl_Ziel(StaZi_Gleis_X(z), StaZi_Gleis_Y(z)) = True Then 'Nur quittierten starten 
                    GlAnl_Ziel(StaZi_Gleis_X(StaZi_Gleis_P(z)), StaZi_Gleis_Y(StaZi_Gleis_P(z))) = True
                End If
            End If
        Next

        For x1 = Glx_Low To Glx_High
            For y1 = Gly_Low To Gly_High

                'gibt es im Anlagenplan unquittete Ziele ?
                'alle Ziele, für die (block-)weise Anzeigestellung benötigt wird, werden freigegeben, dazu wird der 
                'Kontakt gewandelt 

                If (GlAnl_Ziel(x1, y1) Or ((Not (GlAnl_GBS_DiPlaAnalogie)) And GBS_Gewuenscht)) And Not (GlAnl_StartZiel(x1, y1) = 255) Then
                    'Quittieres Ziel gefunden -> ihm eine Buchse zuordnen
                    'nur zuordnen wenn auch irgendwo ein Startgleis diesen Gleisanschluß/Ziel hat
                    If Not StaZi_SchaSi_X(GlAnl_StartZiel(x1, y1)) = 255 Then
                        ' A cell gets a contact when its target is confirmed, or in every case
                        ' under GBS without DiPla analogy. It also needs a start entry (not 255),
                        ' and that entry must have a switching signal.
                        Kon_ZielTyp = "M"
                        Kon_Typ = "S"
                        ZielNr = GlAnl_StartZiel(x1, y1)
                        SchaltSigNr = ZielRef(ZielNr)
                        SchaltSigGleis = SteuStreck_WSGleisNr(StaZi_SchaSi_X(ZielNr), StaZi_SchaSi_Y(ZielNr))
                        Kon_ZielNr = SchaltSigNr
                        Kon_ZielAdresse = SchaltSigGleis
                        Symbol = GlAnl_GleisSymbol(x1, y1)
                        GleisAusr = GlAnl_Ausrichtung(x1, y1)

                        ' At the edge columns 0 and 100 the neighbour's orientation is not read
                        ' but taken as 0.
                        If x1 = 100 Then
                            GleisAusrPlus = 0
                        Else
                            GleisAusrPlus = GlAnl_Ausrichtung(x1 + 1, y1)
                        End If
                        If x1 = 0 Then
                            GleisAusrMinus = 0
                        Else
                            GleisAusrMinus = GlAnl_Ausrichtung(x1 - 1, y1)
                        End If

                        GleisNr = GlAnl_GleisNummer(x1, y1)
                        'Übergabe der Daten an P78_KontaktDaten
                        Call P76_AdrGleisZiele(x1, y1, Symbol, GleisAusr, Richtung, Ge, Zu_X)
                        Kon_KontaktAdresseTyp = "G"
                        ' The offset from P76 selects the track within the element, e.g. GleisNr
                        ' 40 with Zu_X 2 gives 42.
                        Kon_KontaktAdresse = GleisNr + Zu_X
                        ' "A" puts the contact on segment 1. Otherwise it is counted from the end,
                        ' one before the capacity set by P85_GleisendenFestlegen, e.g. GleisKap 8
                        ' gives 7.
                        If Ge = "A" Then                            'Anfang
                            Kon_AdrInGleis = 1
                        Else                'Vom Ende des Gleises aus zählen.                          
                            If Zu_X > 1 And Symbol = 3 Then           'gekrümmtes Gleis
                                Call P85_GleisendenFestlegen(Symbol, "X")
                            Else                                        'Normales Gleis
                                Call P85_GleisendenFestlegen(Symbol, "B")
                            End If
                            Kon_AdrInGleis = GleisKap - 1
                        End If
                        GleisLaenge = Kon_AdrInGleis
                        Kon_Richtung = Richtung
                        Kon_Funktion = "F"
                        Kon_Umkehr = False
                        Kon_Verzoegerung = SignalFreigVerz
                        Kon_AnfangOderEnde = "E"
                        Kon_Filter = ""
                        Kon_Route = ""
                        Kon_BedSchaltNr = 0
                        Kon_BedValue = 0
                        Kon_Signal = ""
                        Kon_SigHalt = 2
                        Kon_SigFahrt = 1
                        Call P71_KontaktEinfuegen()
                        'hier wird eine Ergänzung durchgeführt weil in der Anzeigestellung das Symbol des Gleises
                        'nicht erkannt wird. Deshalb muß hier ergänzt werden. 06.07
                        If Symbol = 12 And GlAnl_WendeGleis(x1, y1) = True Then
                            ' Reversing tracks of symbol 12 get a second release contact. It sits
                            ' at segment 1 of the track itself, without the P76 offset, and has
                            ' direction 1. And does not short-circuit, so GlAnl_WendeGleis is read
                            ' for every such cell.
                            Kon_KontaktAdresseTyp = "G"
                            Kon_KontaktAdresse = GleisNr
                            Kon_AdrInGleis = 1
                            Kon_Richtung = 1
                            Kon_Funktion = "F"
                            Kon_Umkehr = False
                            Kon_Verzoegerung = SignalFreigVerz
                            Kon_AnfangOderEnde = "E"
                            Kon_Filter = ""
                            Kon_Route = ""
                            Kon_BedSchaltNr = 0
                            Kon_BedValue = 0
                            Kon_Signal = ""
                            Kon_SigHalt = 2
                            Kon_SigFahrt = 1
                            Call P71_KontaktEinfuegen()
                        End If

                    End If
                End If
            Next
        Next
        'Weichen und Knotenresourcen freigeben
        '=====================================
        'genauso wie vor, mittels P77_Weichenreferenz(180220) stehen die zusätzlichen Daten jetzt zur Verfügung
        'hier nur auf die Kreuzungsweichen achten, dass Zweiwegkreuzungen immer als 2 Weichen A,B erkannt werden
        'bei rechten Kreuzungen die Weiche nur beim Ausgang 2 weiterfahren
        Call P77_WeichenReferenzErstellen()
        ' A Wei_Dim of 0 counts as no turnouts. It also skips the node release, because the node
        ' loop sits in this Else branch.
        If Wei_Dim = 0 Then
        Else
            'Versuch, nur die  freizugebenden Weichen freizugeben

            For x3 = 0 To Wei_Dim
                'Block oder Autobetrieb gewünscht dann muss jede Anlagenweiche freigegeben sein
                'Auch bei Voranmeldung möglich, zumindest für Zielsignal

                If Wei_AnzProWeiche(x3) > 1 Or ((Not GlAnl_GBS_DiPlaAnalogie) And GBS_Gewuenscht) Then
                    'Kreuzungsweichen werden nur einmal freigegeben
                    'Position der Weiche
                    Me.Symbol = Wei_Symbol(x3)
                    ' Symbol above is written through Me because a local of the same name shadows
                    ' the form field in this method. Ausrichtung here is the local, not the field.
                    Ausrichtung = Wei_Ausrichtung(x3)
                    Dim RichtungsAusrichtung As String
                    RichtungsAusrichtung = Wei_FahrSchema(x3)
                    WeicheNr = x3
                    Call P7041_WeichenFreigeben(x3, Me.Symbol, Ausrichtung, RichtungsAusrichtung, WeicheNr)
                    Wei_KzFrei(x3) = True
                End If
            Next

            Dim Quo As String
            Quo = "   "
            ' A Kno_Dim of 0 counts as no nodes.
            If Kno_Dim = 0 Then
                GoTo L_water
            Else
                For x3 = 0 To Kno_Dim

                    If Kno_AnzProKnoten(x3) > 1 Or ((Not GlAnl_GBS_DiPlaAnalogie) And GBS_Gewuenscht) Then
                        KnotenNr = x3
                        Call P7042_KnotenFreigeben(x3, KnotenNr)
                    End If
                    ' Unlike turnouts, every node is marked released, including nodes that got no
                    ' contact.
                    Kno_KzFrei(x3) = True       'Knoten mit Tableauanschluss dürfen hier nicht freigegeben werden für Ziele die von diesem 
                    'Knoten im Stapel sind, muss kein Kontakt in diesem Knoten ausgegeben werden
                Next
            End If
L_water:
        End If
    End Sub

    ''' <summary>
    ''' Walks exits 1 to 6. An exit gets contacts only where character Gxy of FahrSchema is "J". If
    ''' FahrSchema has fewer than six characters, Mid returns an empty string, so the missing exits
    ''' get no contacts.
    ''' </summary>
    Private Sub P7041_WeichenFreigeben(ByVal x As Short, ByVal Symbol As Byte, ByVal Ausrichtung As Byte, ByVal FahrSchema As String, ByVal WeicheNr As Short)
        'kommt aus P7040_Res......
        'Die Weiche mit ihren Daten komplett freigeben. Das heißt weiterrolen in alle Ausgänge und dabei nur die 
        'Ausgänge freigeben, welche laut Fahrschema auch erlaubt sind
        'Zielwechsel für alle ist die Regel und werden hier mit freigegeben
        Dim Gxy As Byte
        Dim Ge As Char
        Dim GleisLaengenTyp As Char
        Dim AnzGleise As Byte
        Gxy = 1
        Do
            'Fragen, ob Ausgang befahrbar ist
            If Mid(FahrSchema, Gxy, 1) = "J" Then           'Ausgang befahrbar
                'Zielsignale bei Ausfahrt befahrbar dies kommt aus dem Fahrschema der Weiche
                Kon_ZielTyp = "M"
                Kon_Typ = "S"
                SchaltSigNr = WeiRef_SchaZiNr(WeicheNr)
                SchaltSigGleis = SteuStreck_WSGleisNr(WeiRef_SchaZiGl_X(WeicheNr), WeiRef_SchaZiGl_Y(WeicheNr))
                Kon_ZielNr = SchaltSigNr
                Kon_ZielAdresse = SchaltSigGleis
                Call P75_FreigabeKontaktPosition(Symbol, Ausrichtung, Gxy, AnzGleise, Ge, GleisLaengenTyp)
                ' The turnout's track number plus the exit offset from P75, e.g. 50 plus 1 gives
                ' 51.
                GleisNr = GlAnl_GleisNummer(Wei_PosX(x), Wei_PosY(x)) + AnzGleise
                Kon_KontaktAdresseTyp = "G"
                Kon_KontaktAdresse = GleisNr
                If Ge = "A" Then                            'Anfang
                    Kon_AdrInGleis = 1
                Else
                    Call P85_GleisendenFestlegen(Symbol, GleisLaengenTyp)
                    Kon_AdrInGleis = GleisKap - 1
                End If
                Kon_Richtung = Richtung
                Kon_Funktion = "F"
                Kon_Umkehr = False
                Kon_Verzoegerung = SignalFreigVerz
                Kon_AnfangOderEnde = "E"
                Kon_Filter = ""
                Kon_Route = ""
                Kon_BedSchaltNr = 0
                Kon_BedValue = 0
                Kon_Signal = ""
                Kon_SigHalt = 2
                Kon_SigFahrt = 1
                Call P71_KontaktEinfuegen()
                'jetzt direkt ein Bloksignal freigeben, 
                If GBS_Gewuenscht = True Then
                    ' Only the target, type, function and delay change for this block-signal
                    ' contact. Contact address, position, direction, filter, route and the halt
                    ' and proceed values are reused from the exit contact inserted just above, so
                    ' this contact must stay directly after that one.
                    Kon_ZielTyp = "M"            'Geblockt Fahren mit Zielsignalen, bei Tab = Anzg led
                    Kon_Typ = "B"
                    SchaltSigNr = GBS_SigNr(GlAnl_GBS_Symbol(Wei_PosX(x), Wei_PosY(x)))
                    SchaltSigGleis = GBS_GleisNr(GlAnl_GBS_Symbol(Wei_PosX(x), Wei_PosY(x)))
                    Kon_ZielNr = SchaltSigNr
                    Kon_ZielAdresse = SchaltSigGleis
                    Kon_Funktion = "1"
                    Kon_Verzoegerung = 0
                    Kon_AnfangOderEnde = "E"
                    Call P71_KontaktEinfuegen()

                End If
            End If
            ' The loop stops once Gxy reaches 7, so exits 1 to 6 are visited.
            Gxy = Gxy + 1
        Loop Until Gxy = 7
    End Sub

    ''' <summary>
    ''' Releases a node per quadrant A to D. A quadrant whose supply-track X position is 0 is
    ''' skipped, so X 0 means the quadrant has no supply track. Target number and address are set
    ''' once and shared by all four quadrants.
    ''' </summary>
    Private Sub P7042_KnotenFreigeben(ByVal x As Short, ByVal KnotenNr As Short)
        'kommt aus P7040_Res.....
        'Freigabe je Quadrant

        Dim KzAnfEnde As Char
        Dim GleisLaengenTyp As Char     'Wird für die Festlegung ab welchem Punkt des Gleises gezählt wird eingesetzt
        Dim Gxy As Byte
        Dim Quo As String
        ' Quo is a three-character key: symbol in two digits, orientation in one, e.g. symbol 3
        ' and orientation 2 give "032". The Mid statement writes only the given number of
        ' characters, so the key holds symbols 0 to 99 and orientations 0 to 9.
        Quo = "   "
        'Festlegen der Position des 1. Kontaktes
        SchaltSigNr = KnoRef_SchaZiNr(KnotenNr)                 'Schaltsignal ist das Blocksignal in der Anlage, Safetysignal
        SchaltSigGleis = SteuStreck_WSGleisNr(KnoRef_SchaZiGl_X(KnotenNr), KnoRef_SchaZiGl_Y(KnotenNr))
        Kon_ZielNr = SchaltSigNr
        Kon_ZielAdresse = SchaltSigGleis


        'Quadrant A
        'Prüfen, ob Stromliefergleis o.k. 
        If Not Kno_LoeQA_PosX(x) = 0 Then
            'Gleis o.k., also freigabekontakte vergeben
            Symbol = GlAnl_GleisSymbol(Kno_LoeQA_PosX(x), Kno_LoeQA_PosY(x))
            ' No locals shadow these here, so this sets the form fields Symbol and Ausrichtung.
            ' P7043 reads Symbol, GleisNr and Richtung from the form, so all three must be set
            ' before each P7043 call.
            Ausrichtung = GlAnl_Ausrichtung(Kno_LoeQA_PosX(x), Kno_LoeQA_PosY(x))
            Mid(Quo, 1, 2) = Symbol.ToString("00")
            Mid(Quo, 3, 1) = Ausrichtung.ToString("0")
            Call P84_KonPosKnotenErmitteln("A", Quo, Gxy, KzAnfEnde, Richtung, GleisLaengenTyp)
            GleisNr = GlAnl_GleisNummer(Kno_LoeQA_PosX(x), Kno_LoeQA_PosY(x)) + Gxy
            Call P7043_KnotenKontakteAusgeben(KzAnfEnde, GleisLaengenTyp)
        End If
        'Quadrant B
        'Prüfen, ob Stromliefergleis o.k. 
        If Not Kno_LoeQB_PosX(x) = 0 Then
            'Gleis o.k., also freigabekontakte vergeben
            Symbol = GlAnl_GleisSymbol(Kno_LoeQB_PosX(x), Kno_LoeQB_PosY(x))
            Ausrichtung = GlAnl_Ausrichtung(Kno_LoeQB_PosX(x), Kno_LoeQB_PosY(x))
            Mid(Quo, 1, 2) = Symbol.ToString("00")
            Mid(Quo, 3, 1) = Ausrichtung.ToString("0")
            Call P84_KonPosKnotenErmitteln("B", Quo, Gxy, KzAnfEnde, Richtung, GleisLaengenTyp)
            GleisNr = GlAnl_GleisNummer(Kno_LoeQB_PosX(x), Kno_LoeQB_PosY(x)) + Gxy
            Call P7043_KnotenKontakteAusgeben(KzAnfEnde, GleisLaengenTyp)
        End If
        'Quadrant C
        'Prüfen, ob Stromliefergleis o.k. 
        If Not Kno_LoeQC_PosX(x) = 0 Then
            'Gleis o.k., also freigabekontakte vergeben
            Symbol = GlAnl_GleisSymbol(Kno_LoeQC_PosX(x), Kno_LoeQC_PosY(x))
            Ausrichtung = GlAnl_Ausrichtung(Kno_LoeQC_PosX(x), Kno_LoeQC_PosY(x))
            Mid(Quo, 1, 2) = Symbol.ToString("00")
            Mid(Quo, 3, 1) = Ausrichtung.ToString("0")
            Call P84_KonPosKnotenErmitteln("C", Quo, Gxy, KzAnfEnde, Richtung, GleisLaengenTyp)
            GleisNr = GlAnl_GleisNummer(Kno_LoeQC_PosX(x), Kno_LoeQC_PosY(x)) + Gxy
            Call P7043_KnotenKontakteAusgeben(KzAnfEnde, GleisLaengenTyp)
        End If
        'Quadrant D
        'Prüfen, ob Stromliefergleis o.k. 
        If Not Kno_LoeQD_PosX(x) = 0 Then
            'Gleis o.k., also freigabekontakte vergeben
            Symbol = GlAnl_GleisSymbol(Kno_LoeQD_PosX(x), Kno_LoeQD_PosY(x))
            Ausrichtung = GlAnl_Ausrichtung(Kno_LoeQD_PosX(x), Kno_LoeQD_PosY(x))
            Mid(Quo, 1, 2) = Symbol.ToString("00")
            Mid(Quo, 3, 1) = Ausrichtung.ToString("0")
            Call P84_KonPosKnotenErmitteln("D", Quo, Gxy, KzAnfEnde, Richtung, GleisLaengenTyp)
            GleisNr = GlAnl_GleisNummer(Kno_LoeQD_PosX(x), Kno_LoeQD_PosY(x)) + Gxy
            Call P7043_KnotenKontakteAusgeben(KzAnfEnde, GleisLaengenTyp)
        End If

    End Sub

    ''' <summary>
    ''' Reads GleisNr, Symbol and Richtung from the form as P7042 left them for the current
    ''' quadrant. Node contacts use function "1", whereas track and turnout releases use "F".
    ''' </summary>
    Private Sub P7043_KnotenKontakteAusgeben(ByVal KzAnfEnde As Char, ByVal GleisLaengenTyp As Char)
        'kommt aus P7042_KnotenFreigeben

        Kon_KontaktAdresseTyp = "G"
        Kon_KontaktAdresse = GleisNr
        If KzAnfEnde = "A" Then                            'Anfang
            Kon_AdrInGleis = 1
        Else
            Call P85_GleisendenFestlegen(Symbol, GleisLaengenTyp)
            Kon_AdrInGleis = GleisKap - 1
        End If


        Kon_Richtung = Richtung
        Kon_Funktion = "1"
        Kon_Umkehr = False
        Kon_Verzoegerung = SignalFreigVerz
        Kon_AnfangOderEnde = "E"
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        Kon_Signal = ""
        Kon_SigHalt = 2
        Kon_SigFahrt = 1
        Call P71_KontaktEinfuegen()

    End Sub

    ''' <summary>
    ''' Writes two contacts, both targeting the autostart signal's track and both placed at the
    ''' track start. The autostart contact (target 9901, function X, reversal on) sits on that
    ''' signal's own track. The reset contact (target 9900, function H) sits on the track at
    ''' Reset_X, Reset_Y.
    ''' </summary>
    Private Sub P7050_StartSignalUndSchaltauto()
        'kommt aus P704_BuchsenFreigeben
        'Die Kontakte der Autofahrt freigeben
        'In der Position X39,Y12 befindet sich Knoten 999 in diesem befinden sich:  Startsi. 9901 ,schaltauto 9902, Restzugkontakt X976

        'Daten des Signals Autostart kommen aus der globalen Startsignal Datei
        'Initialen und Reinitialen kommt eigentlich nur von hier.
        'Signal 9900 ist in Knoten 999 drin 

        Kon_ZielTyp = "M"
        Kon_Typ = "X"
        'Reset ms mit Signal kombiniert weil nur Autostart Kontakt geben 998 obsolete
        SigGleisNr = SteuStreck_WSGleisNr(StartSig_X, StartSig_Y)
        Kon_ZielNr = 9901
        Kon_ZielAdresse = SigGleisNr
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = Kon_ZielAdresse
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "X"
        Kon_Umkehr = True
        Kon_Verzoegerung = 0
        Kon_AnfangOderEnde = "A"            'Startbuchse immer an den Anfang des Gleises legen   Reset und Startbuchse in gleichem Gleis
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        Kon_SigHalt = 2
        Kon_SigFahrt = 1
        Call P71_KontaktEinfuegen()
        'hier jetzt den Resetkontakt für reinitial erzeugen, den Autostart kommen

        '---------------------------------------------------------------------------------
        SigGleisNr = SteuStreck_WSGleisNr(StartSig_X, StartSig_Y)
        Kon_ZielNr = 9900
        Kon_ZielAdresse = SigGleisNr
        KOGleisNr = SteuStreck_WSGleisNr(Reset_X, Reset_Y)
        Kon_KontaktAdresseTyp = "M"
        Kon_KontaktAdresse = KOGleisNr
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "H"
        Kon_AnfangOderEnde = "A"            'siehe oben 
        Kon_Verzoegerung = 0
        Kon_Umkehr = False
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        Kon_SigHalt = 2
        Kon_SigFahrt = 1
        Call P71_KontaktEinfuegen()
    End Sub
    Private Sub P7060_StreckenGeschwindigkeiten()
        'kommt aus P705_    vereinfacht, keine Bewegungen von Erlaubt/Gesperrt etc mehr!
        'Alle Kontakte für freizugebende Startziele ausgeben außer das Freimeldekontakte 
        Dim z1 As Byte
        Dim PosX As Byte
        Dim PosY As Byte
        Dim z2 As Byte
        Dim KzEndgleis As Char

        ' Each DiPla entry with a nonzero route speed gets speed contacts, but only on targets
        ' that are end tracks. "N" results are dropped here.
        For z1 = 0 To DiPla_Index - 1
            'Ziel freigeben, falls das gerade ein Freimeldeziel ist, nicht ausgeben
            If Not DiPla_StreGesch(z1) = 0 Then
                'Freigabekontakte ausgeben             'Für alle Ziele eines Startziels
                ' Ziele nach Plus werden durch DiPla laufenden Index nach Plus aktiviert
                If DiPla_ZielGleisPlus(z1) = True Then
                    ' When ZielGleisPlus is set, only column 1 of DiPla_ZielGleise is used.
                    ' Otherwise columns 0 to 7 are read until the first 255.
                    PosX = StaZi_Gleis_X(DiPla_ZielGleise(z1, 1))
                    PosY = StaZi_Gleis_Y(DiPla_ZielGleise(z1, 1))
                    Call P7061_FeststellenObEndgleis(PosX, KzEndgleis)
                    If Not KzEndgleis = "N" Then
                        Call P7062_KontaktFuerGeschwindigkeitAusgaben("G", z1, PosX, PosY, KzEndgleis)
                    End If
                End If
                'Ziele nach Plus werden durch DiPla laufenden Index nach Plus aktiviert
                'Startziele nach Vornerichtung mit 1, Plus immer 0
                '2 Spalte nach unten
                If DiPla_ZielGleisPlus(z1) = False Then
                    z2 = 0
                    Do
                        If DiPla_ZielGleise(z1, z2) = 255 Then
                            Exit Do
                        Else
                            PosX = StaZi_Gleis_X(DiPla_ZielGleise(z1, z2))
                            PosY = StaZi_Gleis_Y(DiPla_ZielGleise(z1, z2))

                            Call P7061_FeststellenObEndgleis(PosX, KzEndgleis)
                            If Not KzEndgleis = "N" Then
                                Call P7062_KontaktFuerGeschwindigkeitAusgaben("G", z1, PosX, PosY, KzEndgleis)
                            End If
                        End If
                        z2 = z2 + 1
                    Loop Until z2 = 8
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' The east list is searched first, so a position listed in both lists reports "O". Entries 0
    ''' to 100 of each list are checked, and no match returns "N".
    ''' </summary>
    Private Sub P7061_FeststellenObEndgleis(ByVal PosX As Byte, ByRef KzEndgleis As Char)
        'Ermitteln, ob eine gegebene Gleisposition ein Endgleis im Anlagenplan ist 
        'Gefundener Endgleistyp wird in KzEndgleise und KzEndgleise_x geliefert

        Dim QZahl As Byte
        KzEndgleis = "N"
        For QZahl = 0 To 100                'Alle Anlagen Endgleise östlich des Drehkreuzes
            If GlAnl_EndGleiseOst(QZahl) = PosX Then                'Eingabe Position in Diplafeld ist ein Endgleis
                'Endgleis gefunden
                KzEndgleis = "O"        'O = Ost, W = West
                Exit For
            End If
        Next
        'Wenn im Osten kein Endgleis gefunden wird, wird die Suche bei alen im Westen
        'fortgesetzt
        If KzEndgleis = "N" Then
            For QZahl = 0 To 100                'Alle Anlagen Endgleise westlich des Drehkreuzes
                If GlAnl_EndGleiseWest(QZahl) = PosX Then                'Eingabe Position in Diplafeld ist ein Endgleis
                    'Endgleis gefunden
                    KzEndgleis = "W"        'O = Ost, W = West
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub P7062_KontaktFuerGeschwindigkeitAusgaben(ByVal Fu As Char, ByVal d As Byte, ByVal PosX As Byte, _
                                                                   ByVal PosY As Byte, ByVal KzEndgleis As Char)
        'Riegelfunktion in Endgleise, je nach Endgleistyp
        'Bedienschaltnummer und Geschwindigkeit, sowie GleisLaenge für die Kontaktadresse festlegen
        'Kontakte für die Zugbewegung ausgeben

        Dim GleisLaengenTyp As Char
        Dim MZielNr As Short
        Dim Geschwindigkeit As Short
        Dim d1 As Short

        Dim WGleisNr As Short           'Gleisnummer des Gleises aus dem Kontakt anfassen

        'Hier passiert jetzt gefrickel wegen der geänderten Anzeigenstellung am 11.02.08
        'Sie ermittelt zuerst wie schnell der Zug wird , dann wo das Stellpult steht, dann ginge das in Riegelbestimmung
        'weiter. Die Stellung der Riegelkontakte ist jedoch konstant am Gleisende! Damit entfällt die folgede Unterscheidung ab der
        'Riegel gestellt wird  in P78 und P79 der Rest schadet aber nicht.30.05.08
        'Spät aber doch So ist es falsch und führt auf Dauer zu größerem Kontakt-Durcheinander 
        '
        WGleisNr = GlAnl_GleisNummer(PosX, PosY)        'Nummer des Gleises
        GleisSymbol = GlAnl_GleisSymbol(PosX, PosY)
        GleisAusr = GlAnl_Ausrichtung(PosX, PosY)

        'Für Start und Fahrstraßen werden ein paar Daten zurückgenommen für die Festlegung der Fahr-
        'geschwindigkeit und Riegelfunktion,- nummer beim Zug am jeweiligen Gleisende
        'Im Start auf beiden Gleishälften

        'Bedienschaltnummer, Geschwindigkeit und Fahrtrichtung des Zuges am Ende bestimmen

        If Fu = "S" Then
            'Start (Geschwindigkeit beim Startgleis bestimmen
            'Was ist mit den restlichen Kontakten ?????????
            Geschwindigkeit = DiPla_Sigkmh(d)
            ' A start on symbol 12 skips the end-track positioning and the direction inversion.
            ' Its position is the last segment and its direction is 0. For orientation 0 or 2 the
            ' track number moves on by two, e.g. 40 becomes 42, and that shifted number is used as
            ' both contact and target address.
            If GleisSymbol = 12 Then
                If GleisAusr = 0 Or GleisAusr = 2 Then
                    GleisLaengenTyp = "S"
                    'Gleisnummer für 2. Kontakt, In Gleis freigabe kontakt um ein Gleis schieben.
                    WGleisNr = WGleisNr + 2
                Else
                    GleisLaengenTyp = " "
                End If
                Call P85_GleisendenFestlegen(GleisSymbol, GleisLaengenTyp)
                Kon_AdrInGleis = GleisKap - 1   'letztes Segment des Gleisesda dreht keine Lok
                Richtung = 0
                GoTo L_WeiterMac
            Else
                GleisLaengenTyp = " "
            End If
        Else
            Geschwindigkeit = DiPla_StreGesch(d)
            GleisLaengenTyp = " "
        End If

        Call P85_GleisendenFestlegen(GleisSymbol, GleisLaengenTyp)
        ' KzEndgleis "N" reaches this only for a start on symbol 12, which has jumped past it. For
        ' "W" and "O" the position is either 3 from the start or 3 before the capacity, e.g.
        ' GleisKap 10 gives 7.
        Select Case KzEndgleis
            'EndIm Endgleis dreht die Lok
            Case "W"
                If (GleisAusr = 0 Or GleisAusr = 1) Then
                    Kon_AdrInGleis = GleisKap - 3
                    Richtung = 1
                Else
                    Kon_AdrInGleis = 3
                    Richtung = 0
                End If
            Case "O"
                If (GleisAusr = 0 Or GleisAusr = 1) Then
                    Kon_AdrInGleis = 3
                    Richtung = 0
                Else
                    Kon_AdrInGleis = GleisKap - 3
                    Richtung = 1
                End If
        End Select

        ' For a start the direction is inverted after the end-track choice. For example, a west
        ' end track with orientation 0 first yields 1 and then 0.
        If Fu = "S" Then
            If Richtung = 1 Then
                Richtung = 0
            Else
                Richtung = 1
            End If
        End If


        'Die erzeugten Kontakte werden ab dem Fahrstraßenanfang, nach hinten, an der eigenen Nummer und in den Endgleisen geschaltet
        'Verpacken der Geschw in Kontakte
L_WeiterMac:
        Kon_ZielTyp = "G"
        Kon_Typ = "G"
        Kon_ZielNr = 9900
        Kon_ZielAdresse = WGleisNr
        'Filteradresse
        'Hier wird jetzt nicht mehr auf das Löschen eingegriffen
        Kon_KontaktAdresseTyp = "G"
        'Damit der * Kontakt nötig
        Call P93_FilterTabAufbereiten(d, MZielNr)
        For d1 = 0 To FilterTabDim
            ' A later *END* leaves the loop before anything is written, so the *END* branches
            ' below are reached only at index 0. In that case exactly one contact with empty route
            ' and filter is written, and the check after the insert ends the loop.
            If FilterTab(d1) = "*END*" And Not (d1 = 0) Then

                Exit For
            Else
                Kon_KontaktAdresse = WGleisNr
                Kon_Richtung = Richtung
                Kon_Funktion = "F"
                Kon_AnfangOderEnde = "A"
                Kon_Verzoegerung = 0
                Kon_Umkehr = False
                'Hier Verzweigung nur für das Ziel in Block   3.3   letztes Segement frei falls in *END* ein Ziel ist.
                Select Case (DiPla_RoutenFilter(d))
                    Case True                                                               'Fahrstraße
                        'erst am 27.10.2010 korrigiert, damit *END* weggschrieben wird !
                        If FilterTab(d1) = "*END*" Then                                           'Freigabekontakt für letztes Gleis
                            Kon_Route = ""
                        Else
                            Kon_Route = FilterTab(d1)
                        End If
                        Kon_Filter = ""
                    Case False                                                              'Start
                        If FilterTab(d1) = "*END*" Then
                            Kon_Filter = ""
                        Else
                            Kon_Filter = FilterTab(d1)
                        End If
                        Kon_Route = ""
                End Select
                ' The same speed is written as the operating switch number on every contact for
                ' this target.
                Kon_BedSchaltNr = Geschwindigkeit
                Call P71_KontaktEinfuegen()
                If FilterTab(d1) = "*END*" Then
                    Exit For
                End If
            End If
        Next

    End Sub

    Private Sub P7065_SignalFolgeGeschwindigkeiten()
        'kommt aus P706_
        'Solange es nicht in das Design für mehrere Züge integriert ist
        'wird bei Vornepassage des Signals in Feld x (x von 0- LAnlSig_Index-1) 
        'in Diplastart nachgeschaut, ob in der Diplastartzeile eine positive
        'Signalgeschwindigkeit eingetragen ist.Wenn ja werden dann die Geschwindigkeitskontakte
        'der Zugbewegung abgelegt
        'In Diplastart von 0- Diplaindex abarbeiten
        'Geht in P70 als call Subroutine runter

        Dim x As Byte
        Dim PosX As Byte
        Dim PosY As Byte
        Dim KzEndgleis As Char

        For x = 0 To DiPla_Index - 1
            If Not DiPla_Sigkmh(x) = 0 Then
                'Signalfolgegeschwindigkeit ist vorgesehen
                'Bestimmen, ob das Startgleis ein Endgleis ist und dann je nach Endgleistyp und
                'Anfang/Ende unterschiedliche Kontakte und Bedienschaltnummer eintragen
                'Startgleis in Diplafeld steht in X-Position in Diplastart(x) (x = LAnlSig_PosenFeld(x, y))

                PosX = StaZi_Gleis_X(DiPla_StartGleis(x))
                PosY = StaZi_Gleis_Y(DiPla_StartGleis(x))
                Call P7061_FeststellenObEndgleis(PosX, KzEndgleis)
                ' As in P7060, an "N" result is dropped, except for a start on symbol 12, which
                ' P7062 places itself.
                If Not KzEndgleis = "N" Or GlAnl_GleisSymbol(PosX, PosY) = 12 Then
                    Call P7062_KontaktFuerGeschwindigkeitAusgaben("S", x, PosX, PosY, KzEndgleis)
                End If

            End If
        Next

    End Sub

End Class
