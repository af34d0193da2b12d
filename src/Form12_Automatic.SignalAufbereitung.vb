Imports System.IO
Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    ' Definitionen

#Region "Aufbereitung Abstellen"

    ' Privates Unterprogramm zur Aufbereitung der Funktion N, O (Abstellen von Zug- oder Rangierfahrstrassen)

    Private Sub P41_SignalUndKontaktAufbereiten(ByRef x As Short)
        Dim AdrInGleis As Single
        Dim AnfEnd As Byte
        Dim Aufbereitet As Boolean
        Dim EEPKontId_C As String        ' Kontakt-Id (Dezimal als String)
        Dim EEPKontId_S As String        ' Ziel-Nummer (vierstellig als String)
        Dim EEP_KontId As Short
        Dim ParNr As Byte                ' Parameter-Nummer (Index der Parameter 0 bis 28)
        Dim WirkungsDistanz As Single    ' Momentane Wirkungsdistanz bei Zugfahrstrassen
        '
        ' Ermitteln der Wirkungsdistanz falls erforderlich
        '
        P43_WirkungsDistanzErmitteln(x, WirkungsDistanz, Aufbereitet)
        '
        ' Aufbereiten des Kontaktes für eine Rangierfahrstraße, Zugfahrstraße oder Überwegfahrstraße
        '
        If Tak_Funktion(x) = "N" Then
            ' Rg-Fstr: Beidseitig verzögertes Gleissignal ist beim Abstellen nicht erforderlich
        Else                            ' Zug-Fstr: Verzögertes Gleissignal
            If Tak_Funktion(x) = "O" Then
                ' Function O always places the contact at 100, independent of the track address.
                EEPKontId_C = "100"      ' immer gleich 100
            Else
                If Tak_Richtung(x) = 0 Then             ' in der Richtung
                    ' Example: AdrInGleis 12.5 with WirkungsDistanz 600 gives 1850 in the
                    ' direction of travel.
                    EEPKontId_C = ((Tak_AdrInGleis(x) * 100) + WirkungsDistanz).ToString
                Else                    ' gegen die Richtung
                    ' Against the direction the distance is subtracted: the same values give 650.
                    EEPKontId_C = ((Tak_AdrInGleis(x) * 100) - WirkungsDistanz).ToString
                End If
            End If
            '
            ' Belegung der Kontaktparameter
            '
            If Tak_Typ(x) = "Y" Then    ' Gleissignal/Ventil ist gleich wie Weiche

                ' Typ Y moves the contact back by Weichen_Lng_Gerade_Lang * 100; e.g. a position
                ' of 1850 with a length of 3 puts the contact at 1550.
                EEPKontId_C = CStr(CDbl(EEPKontId_C) - (Weichen_Lng_Gerade_Lang * 100))

            End If
            ' The point/comma conversion runs only after the Typ Y arithmetic, so CDbl still reads
            ' the text exactly as ToString produced it in the current culture.
            P11_PunktKommaWandlung("KtoP", EEPKontId_C)

            KonParmValue(0) = EEPKontId_C
            '
            If Tak_Richtung(x) = 0 Then             ' Immer Haltzustand
                ' Direction 0 writes 1 and 0 into slots 2 and 3; the other direction swaps them to
                ' 0 and 1.
                KonParmValue(2) = "1"    ' Signal ist frei
                KonParmValue(3) = "0"    ' am Gleis angebaut
            Else                        ' Immer Haltzustand
                KonParmValue(2) = "0"    ' Signal ist frei
                KonParmValue(3) = "1"    ' am Gleis angebaut
            End If
            '
            If Tak_AnfangOderEnde(x) = "A" Then
                KonParmValue(6) = "0"    ' Aktion an einem Anfangskontakt ausführen
            Else
                KonParmValue(6) = "1"    ' Aktion an einem Endkontakt ausführen
            End If
            '
            If Tak_Route(x) = "" Then
                KonParmValue(7) = "0"
            Else
                ' The route number is read from EEP_RoutenNummer after P70_RoutenNummerErmitteln;
                ' an empty route writes 0 instead.
                Call P70_RoutenNummerErmitteln(Tak_Route(x), EEP_RoutenNummer)
                KonParmValue(7) = EEP_RoutenNummer
            End If
            '
            EEPKontId_C = Tak_Verzoegerung(x).ToString
            P11_PunktKommaWandlung("KtoP", EEPKontId_C)
            KonParmValue(10) = EEPKontId_C
            '
            Select Case Tak_Funktion(x)
                Case "F"
                    KonParmValue(19) = Tak_SigFahrt(x)
                Case "H"
                    KonParmValue(19) = Tak_SigHalt(x)
                Case Else
                    KonParmValue(19) = Tak_Funktion(x)
            End Select
            ' This is a string comparison against "0" and "9"; a failure reports A-F12-P4101 and
            ' sets KzFehler, but the contact is still written below.
            If KonParmValue(19) < "0" Or KonParmValue(19) > "9" Then
                Call P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "A"
                Fehl_Code = "A-F12-P4101"
                Fehl_Inserts(0) = x.ToString
                Fehl_Inserts(1) = KonParmValue(19)
                Fehl_Detail = True
                Call P99_FehlerBehandlung()
                KzFehler = True
            End If
            '
            KonParmValue(23) = ""    ' Optional bedingtes Ausführen
            If Tak_BedSchaltNr(x) = 0 Then
                ' The number 0 is stored as the string "0" through implicit conversion.
                KonParmValue(25) = 0    ' Keine Kontaktbedingung vorhanden
            Else
                ' EEPKontId_C is reused as scratch; the delay value was already stored in slot 10,
                ' so only KonParmValue(25) takes this result.
                Call P46_KontaktBedingungAufbereiten(x, EEPKontId_C)
                P11_PunktKommaWandlung("KtoP", EEPKontId_C)
                KonParmValue(25) = EEPKontId_C
            End If
            '
            EEPKontId_C = Tak_EEPKontaktZiel(x).ToString   ' Dieser Kontakt wird bei Aufruf ausgeführt
            P11_PunktKommaWandlung("KtoP", EEPKontId_C)
            KonParmValue(26) = EEPKontId_C
            ' 
            Plx_Kontakte(Plx_KontInd) = "*AnfKon*"       ' Start der Kontakt-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
            ' Exactly 29 name/value pairs are written; slots not set in this method (such as 1, 4,
            ' 5, 8 and 9) keep whatever an earlier call left in the shared class-level arrays.
            For ParNr = 0 To 28
                Plx_Kontakte(Plx_KontInd) = KonParmName(ParNr)
                Plx_Kontakte(Plx_KontInd + 1) = KonParmValue(ParNr)
                P54_Plx_KontIndErhoehen()
            Next
            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Kontakt-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
        End If
        '
        ' Belegung des Melde-Ereignisses und des Signals
        '
        If Tak_Funktion(x) = "F" Or Tak_Funktion(x) = "1" Or Tak_Funktion(x) = "2" Or Tak_Funktion(x) = "3" Or Tak_Funktion(x) = "4" Then
        Else
            '
            ' Belegung der Meldeparameter
            '
            EEPKontId_C = (Tak_AdrInGleis(x) * 100).ToString
            ' Reached only for functions other than F and 1 to 4; the Melde position is the bare
            ' track address * 100, without WirkungsDistanz.
            P11_PunktKommaWandlung("KtoP", EEPKontId_C)
            MelParmValue(0) = EEPKontId_C
            If Tak_Richtung(x) = 0 Then
                MelParmValue(1) = "1"
                MelParmValue(2) = "1"    ' Blockwirkung ist eingeschaltet
                MelParmValue(3) = "0"    ' Es gibt keinen wartenden Zug
            Else
                MelParmValue(1) = "0"
                MelParmValue(2) = "1"    ' Blockwirkung ist eingeschaltet
                MelParmValue(3) = "0"    ' Es gibt keinen wartenden Zug
            End If
            '
            MelParmValue(5) = Tak_Signal(x)
            '
            EEPKontId_C = EEP_KeyId_High.ToString
            EEPKontId_S = Tak_ZielNr(x).ToString("0000")
            ' The key is entered in the signal table under the four-digit target number (ZielNr 42
            ' becomes "0042") before the point/comma conversion touches it.
            Call P26_TabelleStreckenSignale(EEPKontId_S, CShort(EEPKontId_C))
            P11_PunktKommaWandlung("KtoP", EEPKontId_C)
            MelParmValue(6) = EEPKontId_C
            ' Each Melde event takes the next key; EEP_KeyId_High is a Short, so going past 32767
            ' raises an OverflowException.
            EEP_KeyId_High = EEP_KeyId_High + 1
            '
            ' Belegung der Signal-Parameter
            '
            SigParmValue(0) = Tak_SigHalt(x)

            If Tak_Typ(x) = "Y" Then    ' Gleissignal/Ventil ist gleich wie Weiche

                ' Here the Typ Y shift applies to the distance itself, not to a position; for
                ' function N (w = 1) it becomes 1 - Weichen_Lng_Gerade_Lang * 100.
                WirkungsDistanz = WirkungsDistanz - (Weichen_Lng_Gerade_Lang * 100)

            End If

            EEPKontId_C = WirkungsDistanz.ToString       ' Wirkungsdistanz
            P11_PunktKommaWandlung("KtoP", EEPKontId_C)
            SigParmValue(1) = EEPKontId_C
            '
            Plx_Kontakte(Plx_KontInd) = "*AnfMel*"       ' Start der Kontakt-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
            For ParNr = 0 To 6
                Plx_Kontakte(Plx_KontInd) = MelParmName(ParNr)
                Plx_Kontakte(Plx_KontInd + 1) = MelParmValue(ParNr)
                P54_Plx_KontIndErhoehen()
            Next
            ' Unlike the other start markers, *AnfZie* carries a value: the contact target of this
            ' entry.
            Plx_Kontakte(Plx_KontInd) = "*AnfZie*"
            EEPKontId_C = Tak_EEPKontaktZiel(x).ToString
            P11_PunktKommaWandlung("KtoP", EEPKontId_C)
            Plx_Kontakte(Plx_KontInd + 1) = EEPKontId_C
            P54_Plx_KontIndErhoehen()
            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Melde-Ereignis-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()

            Plx_Kontakte(Plx_KontInd) = "*AnfSig*"       ' Start der Signal-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
            For ParNr = 0 To 1
                Plx_Kontakte(Plx_KontInd) = SigParmName(ParNr)
                Plx_Kontakte(Plx_KontInd + 1) = SigParmValue(ParNr)
                P54_Plx_KontIndErhoehen()
            Next
            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Signal-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()

            ' The Melde and Signal blocks each end with their own *End*; this extra *End* closes
            ' the whole group, so a Melde group always ends with two consecutive *End* markers.
            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
        End If

    End Sub

#End Region

#Region "Aufbereitung Kopfsignal"

    ' Privates Unterprogramm zur Aufbereitung der Kontakte für Kopfsignale im Zielabschnitt

    Private Sub P42_KopfSignalAufbereiten(ByRef x As Short)
        Dim AdrInGleis As Single
        Dim AnfEnd As Byte
        Dim Aufbereitet As Boolean
        Dim Dateiname As String
        Dim EEPKontId_C As String        ' Kontakt-Id (Dezimal als String)
        Dim ParNr As Byte                ' Parameter-Nummer (Index der Parameter 0 bis 28)
        Dim RouteNr As Byte
        Dim SignalNr As Byte             ' Signal-Nummer (Kopfsignal Fahrt/Halt)
        Dim StreamLesen As StreamReader
        Dim WirkungsDistanz As Single    ' Momentane Wirkungsdistanz bei Zugfahrstrassen
        '
        ' Signalname aufbereiten
        '
        Do
            ' The loop ends once the .ini file exists; each miss reports H-F12-P4201 and
            ' retries with SigNameV_KoA, unless that name itself was already missing.
            Dateiname = Pfad_EEP & "Signale\Signale\" & Tak_Signal(x) & ".ini"
            If File.Exists(Dateiname) = True Then Exit Do
            Call P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "H"
            Fehl_Code = "H-F12-P4201"
            Fehl_Inserts(0) = Tak_Signal(x)         ' Signal-Name
            Fehl_Inserts(1) = SigNameV_KoA          ' Ersatz Signal-Name
            Fehl_Detail = True
            Call P99_FehlerBehandlung()
            If Tak_Signal(x) = SigNameV_KoA Then
                KzFehler = True
                Exit Sub
            End If
            Tak_Signal(x) = SigNameV_KoA
        Loop
        '
        ' Einlesen der Signal-Datei
        '
        StreamLesen = File.OpenText(Dateiname)
        AnfEnd = 1
        SignalNr = 2
        ' The whole file is scanned: any line starting with "[Func]" selects signal number 1,
        ' otherwise the default 2 stays.
        Do While (StreamLesen.Peek > -1)            ' Bis Ende der Datei gelesen ist
            Dim LeseDaten As String = StreamLesen.ReadLine()
            If Mid(LeseDaten, 1, 6) = "[Func]" Then
                AnfEnd = 2
                SignalNr = 1
            End If
        Loop
        StreamLesen.Close()
        '
        ' Ermitteln der Wirkungsdistanz falls erforderlich
        '
        P43_WirkungsDistanzErmitteln(x, WirkungsDistanz, Aufbereitet)
        '
        ' Aufbereiten des Kontaktes für eine Rangierfahrstraße, Zugfahrstraße oder Überwegfahrstraße
        '
        If Tak_Funktion(x) = "K" Then       ' Rg-Fstr: Kopfsignal ist beim Rangieren nicht erforderlich
        Else
            '
            ' Belegung der Kontaktparameter
            '
            KonParmValue(0) = "100"
            '
            KonParmValue(2) = "0"    ' Signal ist frei
            KonParmValue(3) = "1"    ' als Gleisabschnitt eingebaut          ( 1 = auf freiem Gleis installiert
            '
            KonParmValue(6) = "1"    ' Aktion an einem Endkontakt ausführen
            KonParmValue(7) = "0"    ' Keiner Route zugeordnet
            KonParmValue(10) = "0"    ' Verzögerung in zehntel-Sekunde
            '
            KonParmValue(19) = SignalNr           ' Anzeigefunktion, Auswahl Kopfsignal Fahrt/Halt
            KonParmValue(23) = ""    ' Optional bedingtes Ausführen
            If KonParmValue(19) < "0" Or KonParmValue(19) > "9" Then
                Call P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "A"
                Fehl_Code = "A-F12-P4202"
                Fehl_Inserts(0) = x.ToString
                Fehl_Inserts(1) = KonParmValue(19)
                Fehl_Detail = True
                Call P99_FehlerBehandlung()
                KzFehler = True
            End If
            '
            If Tak_BedSchaltNr(x) = 0 Then
                KonParmValue(25) = 0    ' Keine Kontaktbedingung vorhanden
            Else
                Call P46_KontaktBedingungAufbereiten(x, EEPKontId_C)
                P11_PunktKommaWandlung("KtoP", EEPKontId_C)
                KonParmValue(25) = EEPKontId_C
            End If
            '
            EEPKontId_C = Tak_EEPKontaktZiel(x).ToString   ' Dieser Kontakt wird bei Aufruf ausgeführt
            P11_PunktKommaWandlung("KtoP", EEPKontId_C)
            KonParmValue(26) = EEPKontId_C
            ' 
            Plx_Kontakte(Plx_KontInd) = "*AnfKon*"       ' Start der Kontakt-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
            For ParNr = 0 To 28
                Plx_Kontakte(Plx_KontInd) = KonParmName(ParNr)
                Plx_Kontakte(Plx_KontInd + 1) = KonParmValue(ParNr)
                P54_Plx_KontIndErhoehen()
            Next
            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Kontakt-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
            '
            ' Belegung der Kontaktparameter für die Umkehr des Signals
            '
            UmkParmValue(0) = "200"
            '
            UmkParmValue(2) = "1"    ' Signal ist besetzt
            UmkParmValue(3) = "0"    ' als Gleisabschnitt eingebaut          ( 1 = auf freiem Gleis installiert
            '
            UmkParmValue(6) = "0"    ' Aktion an einem Anfangskontakt ausführen
            '
            UmkParmValue(8) = "5"    ' Wirkende Route (0 = keine)
            UmkParmValue(9) = "0"    ' Verzögerung in zehntel-Sekunde
            '
            UmkParmValue(23) = ""    ' Optional bedingtes Ausführen
            UmkParmValue(25) = 0    ' Keine Kontaktbedingung vorhanden
            '
            Plx_Kontakte(Plx_KontInd) = "*AnfKon*"       ' Start der Kontakt-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
            For ParNr = 0 To 26
                Plx_Kontakte(Plx_KontInd) = UmkParmName(ParNr)
                Plx_Kontakte(Plx_KontInd + 1) = UmkParmValue(ParNr)
                P54_Plx_KontIndErhoehen()
            Next
            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Kontakt-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
        End If
        '
        ' Belegung der Kontaktparameter für das Melde-Ereignis
        '
        MelParmValue(0) = "300"
        MelParmValue(1) = "1"    ' Zielmesser ist frei
        MelParmValue(2) = "1"    ' Blockwirkung ist eingeschaltet
        MelParmValue(3) = "0"    ' Es gibt keinen wartenden Zug
        '
        MelParmValue(5) = Tak_Signal(x)
        '
        EEPKontId_C = EEP_KeyId_High.ToString
        P11_PunktKommaWandlung("KtoP", EEPKontId_C)
        MelParmValue(6) = EEPKontId_C
        EEP_KeyId_High = EEP_KeyId_High + 1
        '
        ' Belegung der Signal-Parameter
        '
        SigParmValue(0) = SignalNr                    ' Signal-Nummer

        If Tak_Typ(x) = "Y" Then    ' Gleissignal/Ventil ist gleich wie Weiche

            WirkungsDistanz = WirkungsDistanz - (Weichen_Lng_Gerade_Lang * 100)

        End If

        EEPKontId_C = WirkungsDistanz.ToString       ' Wirkungsdistanz
        P11_PunktKommaWandlung("KtoP", EEPKontId_C)
        SigParmValue(1) = EEPKontId_C
        '
        Plx_Kontakte(Plx_KontInd) = "*AnfMel*"       ' Start der Kontakt-Eigenschaften
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        For ParNr = 0 To 6
            Plx_Kontakte(Plx_KontInd) = MelParmName(ParNr)
            Plx_Kontakte(Plx_KontInd + 1) = MelParmValue(ParNr)
            P54_Plx_KontIndErhoehen()
        Next
        Plx_Kontakte(Plx_KontInd) = "*AnfZie*"
        EEPKontId_C = Tak_EEPKontaktZiel(x).ToString
        P11_PunktKommaWandlung("KtoP", EEPKontId_C)
        Plx_Kontakte(Plx_KontInd + 1) = EEPKontId_C
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Melde-Ereignis-Eigenschaften
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()

        Plx_Kontakte(Plx_KontInd) = "*AnfSig*"       ' Start der Signal-Eigenschaften
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        For ParNr = 0 To 1
            Plx_Kontakte(Plx_KontInd) = SigParmName(ParNr)
            Plx_Kontakte(Plx_KontInd + 1) = SigParmValue(ParNr)
            P54_Plx_KontIndErhoehen()
        Next
        Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Signal-Eigenschaften
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()

        Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Eigenschaften
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()

    End Sub

    ' Privates Unterprogramm zur Ermittlung der Wirkungsdistanz 
    ' Die Startdistanz für die Wirkungs-Distanz hängt von der Funktion der Zwischenstelle ab

    Private Sub P43_WirkungsDistanzErmitteln(ByRef x As Short, ByRef w As Single, ByRef KzStart As Boolean)
        Dim ParNr As Byte


        ' Functions not listed leave w unchanged, so the caller keeps its own value (0 for a fresh
        ' local).
        Select Case Tak_Funktion(x)
            Case "H"                    ' Selbstblock (Eingleisig gegenläufiger Blockbetrieb) 
                w = GlAnl_LaengeObj - 600
            Case "K", "U"
                w = GlAnl_LaengeObj - 800
            Case "W"
                ParNr = 0
                ' The last nonzero entry among the first ten wins; e.g. 12, 15, 0 gives w = 1500 -
                ' 200 = 1300. If the first entry is 0, w stays unchanged.
                Do While GlSym_BahnstGlTeile(ParNr) <> 0
                    w = (GlSym_BahnstGlTeile(ParNr) * 100) - 200
                    ParNr = ParNr + 1
                    If ParNr = 10 Then Exit Do
                Loop
            Case "O"
                ' Only the first entry counts here; e.g. 12 gives w = 1000.
                w = (GlSym_BahnstGlTeile(0) * 100) - 200
            Case "N"
                w = 1
        End Select

    End Sub

#End Region

#Region "Aufbereitung Schalter, Signale, Steuerstrecken"

    ' Privates Unterprogramm zur Aufbreitung der Schalter, Signale,
    ' Steuerstrecken, Zugeinstellung, Zielspeicher, Umstellungen, Wiederholung
    ' Name Unbekannt-Signal ist immer gleich, deshalb nicht vom parent übernehmen

    Private Sub P44_SchalterSignaleSteuerstrecken(ByRef x As Short)
        Dim ParNr As Byte
        Dim StringWert As String
        Dim WirkungsDistanz As Short

        ' K sets a distance only for Zielbremsung (ZielTyp M gives 800), otherwise it stays 0; X
        ' picks the distance by ZielNr; only the remaining functions write a contact block.
        Select Case Tak_Funktion(x)
            Case "K"
                If Tak_ZielTyp(x) = "M" Then           ' Zielbremsung
                    WirkungsDistanz = 800
                End If
            Case "X"
                Select Case Tak_ZielNr(x)
                    Case 9900   ' TKRL1h/03 - nach den Signalen
                        WirkungsDistanz = 1000
                    Case 9901   ' Öffnungssignal
                        WirkungsDistanz = 3000 
                    Case Else
                        WirkungsDistanz = 100
                End Select
            Case Else
                WirkungsDistanz = 100
                '
                ' Belegung der Kontaktparameter (gilt für alle Gleis-Ventile, Schalter und Lichtsignale)
                '
                StringWert = "100"
                P11_PunktKommaWandlung("KtoP", StringWert)
                KonParmValue(0) = StringWert
                '
                KonParmValue(2) = "1"    ' Signal ist textfrei
                KonParmValue(3) = "0"    ' am Gleis angebaut, sichtbar
                '
                KonParmValue(6) = "0"    ' Aktion an einem Anfangskontakt ausführen
                KonParmValue(7) = "0"    ' Keiner Route zugeordnet
                KonParmValue(10) = "0"    ' Verzögerung in zehntel-Sekunde
                '
                If Tak_Funktion(x) = "F" Then    ' Anzeigefunktion, Auswahl Kopfsignal Fahrt/Halt
                    KonParmValue(19) = "1"
                Else
                    KonParmValue(19) = "2"
                End If
                ' In this branch the value is always "1" or "2", so the check cannot fail.
                If KonParmValue(19) < "0" Or KonParmValue(19) > "9" Then
                    Call P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "A"
                    Fehl_Code = "A-F12-P4401"
                    Fehl_Inserts(0) = x.ToString
                    Fehl_Inserts(1) = KonParmValue(19)
                    Fehl_Detail = True
                    Call P99_FehlerBehandlung()
                    KzFehler = True
                End If
                '
                KonParmValue(23) = ""    ' Optional bedingtes Ausführen
                If Tak_BedSchaltNr(x) = 0 Then
                    KonParmValue(25) = 0    ' Keine Kontaktbedingung vorhanden
                Else
                    Call P46_KontaktBedingungAufbereiten(x, StringWert)
                    P11_PunktKommaWandlung("KtoP", StringWert)
                    KonParmValue(25) = StringWert
                End If
                '
                StringWert = Tak_EEPKontaktZiel(x).ToString   ' Dieser Kontakt wird bei Aufruf ausgeführt
                P11_PunktKommaWandlung("KtoP", StringWert)
                KonParmValue(26) = StringWert
                ' 
                Plx_Kontakte(Plx_KontInd) = "*AnfKon*"       ' Start der Kontakt-Eigenschaften
                Plx_Kontakte(Plx_KontInd + 1) = ""
                P54_Plx_KontIndErhoehen()
                For ParNr = 0 To 28
                    Plx_Kontakte(Plx_KontInd) = KonParmName(ParNr)
                    Plx_Kontakte(Plx_KontInd + 1) = KonParmValue(ParNr)
                    P54_Plx_KontIndErhoehen()
                Next
                Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Kontakt-Eigenschaften
                Plx_Kontakte(Plx_KontInd + 1) = ""
                P54_Plx_KontIndErhoehen()
        End Select
        ' Belegung der Kontaktparameter (gilt für alle Fahrsignale, Steuerstrecken)
        '
        If Tak_Funktion(x) <> "F" And Tak_Funktion(x) <> "H" Then       ' Rg-Fstr: Signal nicht einbauen

            ' Belegung der Meldeparameter

            MelParmValue(0) = "050"
            MelParmValue(1) = "1"    ' Zielmesser ist frei
            MelParmValue(2) = "1"    ' Blockwirkung ist eingeschaltet
            MelParmValue(3) = "0"    ' Es gibt keinen wartenden Zug
            '
            MelParmValue(5) = SigName_Unsi
            '
            StringWert = Tak_EEPKeyId(x).ToString
            P11_PunktKommaWandlung("KtoP", StringWert)
            MelParmValue(6) = StringWert
            '
            ' Belegung der Signalparameter
            '
            If Tak_Umkehr(x) = True Then    ' Umkehr des Signals
                ' Slot 0 holds 2 when the signal is reversed, 1 otherwise.
                SigParmValue(0) = "2"
            Else
                SigParmValue(0) = "1"
            End If
            '
            StringWert = WirkungsDistanz.ToString           ' Wirkungsdistanz
            P11_PunktKommaWandlung("KtoP", StringWert)
            SigParmValue(1) = StringWert
            '
            Plx_Kontakte(Plx_KontInd) = "*AnfMel*"       ' Start der Kontakt-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
            For ParNr = 0 To 6
                Plx_Kontakte(Plx_KontInd) = MelParmName(ParNr)
                Plx_Kontakte(Plx_KontInd + 1) = MelParmValue(ParNr)
                P54_Plx_KontIndErhoehen()
            Next
            Plx_Kontakte(Plx_KontInd) = "*AnfZie*"
            StringWert = Tak_EEPKontaktZiel(x).ToString
            P11_PunktKommaWandlung("KtoP", StringWert)
            Plx_Kontakte(Plx_KontInd + 1) = StringWert
            P54_Plx_KontIndErhoehen()
            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Melde-Ereignis-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()

            Plx_Kontakte(Plx_KontInd) = "*AnfSig*"       ' Start der Signal-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()
            For ParNr = 0 To 1
                Plx_Kontakte(Plx_KontInd) = SigParmName(ParNr)
                Plx_Kontakte(Plx_KontInd + 1) = SigParmValue(ParNr)
                P54_Plx_KontIndErhoehen()
            Next
            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Signal-Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()

            Plx_Kontakte(Plx_KontInd) = "*End*"          ' Ende der Eigenschaften
            Plx_Kontakte(Plx_KontInd + 1) = ""
            P54_Plx_KontIndErhoehen()

        End If

    End Sub

#End Region

End Class
