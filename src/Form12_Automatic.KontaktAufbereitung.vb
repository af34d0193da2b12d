Option Strict Off
Option Explicit On
Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    '---------- VARIABLEN -----------

    'Formvariablen, die auch Prozedur-übergreifend benötigt werden
    'allgemeine Inits:
    'für XML-Datei allgemein:
    'Parametrierung der PLX-Kontakt-Parameter (Feldnamen und Feldwerte parallel, gleicher Index)
    'für PLX-Kontakte-Parameter allgemein:

    Private Sub P45A_GBS_SymboleAufstellen(ByRef x As Short)

        Dim j As Byte
        Dim k As Short
        Dim s, StrArg As String
        Dim MelParmInd As Byte 'Melder-Kontakt-Parameter-Index
        Const UKZaehl As Single = 100

        '----- Parametrierung der Melder-Kontakte (Namen und Werte): -----

        StrArg = (PlanEx_Main.GBS_PosInGleis(x) * UKZaehl).ToString
        Call P11_PunktKommaWandlung("KtoP", StrArg)

        '1. MelParmValue(0): Position im Gleis (x-Wert in EEP-Längeneinheit)
        MelParmValue(0) = StrArg

        '2. MelParmValue(1)
        MelParmValue(1) = "1"

        '3. MelParmValue(2)
        MelParmValue(2) = "1"

        '4. MelParmValue(3)
        MelParmValue(3) = "0"

        '5. MelParmValue(5): Name
        MelParmValue(5) = Trim(PlanEx_Main.GBS_Name(x))

        '6. MelParmValue(6): Key-Id-Nummer
        MelParmValue(6) = PlanEx_Main.GBS_KeyIdNr(x)

        '----- Parametrierung der Signal-Parameter (Namen und Werte): -----

        '1. SigParmValue(0)
        SigParmValue(0) = "0"

        '2. SigParmValue(1)
        StrArg = UKZaehl.ToString
        Call P11_PunktKommaWandlung("KtoP", StrArg)
        SigParmValue(1) = StrArg

        '----- Kontaktliste (Plx_Kontakte) komplettieren: -----

        'Parameterblock Melder-Kontakt (Anfang):
        Plx_Kontakte(Plx_KontInd) = "*AnfMel*" 'Parameter-Block und Kontakt-Typ
        ' The target and signal blocks written below sit inside this Melder block. Its closing
        ' "*End*" comes last, so closing order must mirror opening order.
        Plx_Kontakte(Plx_KontInd + 1) = ""

        'Platzhalter erhöhen:
        P54_Plx_KontIndErhoehen()

        'Parameter Melder-Kontakt:
        For MelParmInd = 0 To 6

            'Kontaktliste (Plx_Kontakte) aus Parameter-Namen und Parameter-Werten (EEP-Sprache) aufstellen:
            Plx_Kontakte(Plx_KontInd) = MelParmName(MelParmInd)
            ' Entry 4 is not set in this sub, so it carries whatever value it held before.
            Plx_Kontakte(Plx_KontInd + 1) = MelParmValue(MelParmInd)

            Call P54_Plx_KontIndErhoehen()

        Next MelParmInd

        'Parameterblock Kontakt-Ziel (Anfang):
        Plx_Kontakte(Plx_KontInd) = "*AnfZie*"
        ' The target number goes in the value slot of the block header itself; the block has no
        ' parameters before its "*End*".
        Plx_Kontakte(Plx_KontInd + 1) = PlanEx_Main.GBS_KoZiNr(x)
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()

        '----- Signal-Block -----

        'Parameterblock Signal (Anfang):
        Plx_Kontakte(Plx_KontInd) = "*AnfSig*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()

        'Parameter Signal:
        For j = 0 To 1

            'Kontaktliste (Plx_Kontakte) aus Parameter-Namen und Parameter-Werten (EEP-Sprache) aufstellen:
            Plx_Kontakte(Plx_KontInd) = SigParmName(j)
            Plx_Kontakte(Plx_KontInd + 1) = SigParmValue(j)
            'Platzhalter erhöhen:
            Call P54_Plx_KontIndErhoehen()

        Next j

        'Parameterblock Signal (Ende):
        Plx_Kontakte(Plx_KontInd) = ("*End*")
        Plx_Kontakte(Plx_KontInd + 1) = ""
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()

        'Parameterblock Melder-Kontakt (Ende):
        Plx_Kontakte(Plx_KontInd) = ("*End*")
        ' Closes the "*AnfMel*" block; the two earlier "*End*" lines close the target and signal
        ' blocks.
        Plx_Kontakte(Plx_KontInd + 1) = ""
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()

    End Sub

    Private Sub P45B_GBS_SymboleSchalten(ByRef x As Short)
        '----- Symbol-Schaltfunktion -----

        Dim p As Byte
        Dim z, StrArg As String
        Dim j As Short

        'KonParmValue(0): X-Position des Schalt-Kontakts in EEP-Entfernungseinheit
        StrArg = (PlanEx_Main.Tak_AdrInGleis(x) * 100).ToString
        Call P11_PunktKommaWandlung("KtoP", StrArg)
        KonParmValue(0) = StrArg

        'Fahrtrichtung:
        Select Case PlanEx_Main.Tak_Richtung(x)

            ' Direction 0 sets only the first flag, 1 only the second and 2 both. Any other value
            ' leaves entries 2 and 3 as the previous contact set them, since KonParmValue is kept
            ' across calls.
            Case 0
                KonParmValue(2) = "1"
                KonParmValue(3) = "0"

            Case 1
                KonParmValue(2) = "0"
                KonParmValue(3) = "1"

            Case 2
                'beide Fahrtrichtungen
                KonParmValue(2) = "1"
                KonParmValue(3) = "1"

        End Select

        If PlanEx_Main.Tak_AnfangOderEnde(x) = "A" Then
            'Anfangskontakt
            KonParmValue(6) = "0"
        Else
            'Endkontakt
            KonParmValue(6) = "1"
        End If
        KonParmValue(7) = "0" 'bei Anfangs- und Endkontakt gleich


        'KonParmValue(10): Verzögerungs-Zeit
        StrArg = PlanEx_Main.Tak_Verzoegerung(x).ToString
        Call P11_PunktKommaWandlung("KtoP", StrArg)
        KonParmValue(10) = StrArg

        'Funktion eintragen:
        KonParmValue(19) = PlanEx_Main.Tak_Funktion(x)
        KonParmValue(23) = ""

        ' This is a text comparison: an empty function is rejected, and longer texts are judged
        ' mostly by their first character. After the error is reported, the value is still written
        ' into the contact.
        If KonParmValue(19) < "0" Or KonParmValue(19) > "9" Then
            Call PlanEx_Main.P98_FehlerBehandlungGrundstellen()
            PlanEx_Main.Fehl_Art = "A"c
            PlanEx_Main.Fehl_Code = "A-F12-P4204"
            PlanEx_Main.Fehl_Inserts(0) = x.ToString 'Taktabellen-Index
            PlanEx_Main.Fehl_Inserts(1) = KonParmValue(19) 'Taktabellen-Funktion
            PlanEx_Main.Fehl_Detail = True
            Call PlanEx_Main.P99_FehlerBehandlung()
            PlanEx_Main.KzFehler = True
        End If

        'KonParmValue(25): Kontaktbedingungs-Code:
        If PlanEx_Main.Tak_BedSchaltNr(x) = 0 Then
            'keine Bedingung
            KonParmValue(25) = 0
        Else
            Call P46_KontaktBedingungAufbereiten(x, StrArg)
            Call P11_PunktKommaWandlung("KtoP", StrArg)
            KonParmValue(25) = StrArg
        End If

        'KonParmValue(26): Kontaktziel aus Ziel-Nummer
        Dim KonZiel As Short
        ' KonZiel starts at 0 on each call and P50 leaves it unchanged when the number is not found,
        ' so a missing target becomes "0" with no error.
        Call P50_KontaktZielAusSybNr((PlanEx_Main.Tak_ZielNr(x)), KonZiel)
        StrArg = KonZiel.ToString
        Call P11_PunktKommaWandlung("KtoP", StrArg)
        KonParmValue(26) = StrArg

        '----- Kontaktliste (Plx_Kontakte) komplettieren: -----

        'Parameterblock Kontakt (Anfang):
        Plx_Kontakte(Plx_KontInd) = "*AnfKon*"
        Plx_Kontakte(Plx_KontInd + 1) = ""

        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()

        'Parameter Kontakt:
        For p = 0 To 28

            'Kontaktliste (Plx_Kontakte) aus Parameter-Namen und Parameter-Werten (EEP-Sprache) aufstellen:
            Plx_Kontakte(Plx_KontInd) = KonParmName(p)
            Plx_Kontakte(Plx_KontInd + 1) = KonParmValue(p)

            'Platzhalter erhöhen:
            Call P54_Plx_KontIndErhoehen()

        Next p

        'Parameterblock Kontakt (Ende):
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""

        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()

    End Sub

    Private Sub P46_KontaktBedingungAufbereiten(ByVal x As Short, ByRef s As String)

        Dim i, je As Short
        Dim Hb, hp As Double
        Dim Sz As String

        ' The padding lets the string tables and the range test below match, e.g. 42 becomes
        ' "0042".
        Sz = PlanEx_Main.Tak_BedSchaltNr(x).ToString("0000") 'als 4-stelliger string (inkl. führender Nullen)
        ' Rows of type "O" are looked up only in the street signal table and never get the switch
        ' offset.
        If PlanEx_Main.Tak_Typ(x) = "O" Then

            'Strassensignal-Nummer in Tabelle suchen
            For i = 0 To StreSig_Dim

                If StreSigNr(i) = Sz Then

                    Hb = StreSigId(i)
                    GoTo Weiter

                End If

            Next i

        Else

            'Signal-Nummer in Tabelle suchen
            For i = 0 To SchaSig_Dim

                If SchaSigNr(i) = Sz Then

                    Hb = SchaSigId(i)
                    ' This is a text comparison; it orders like the numbers because Sz is padded
                    ' to four digits.
                    If Sz > "5000" And Sz < "9000" Then GoTo Zus_Weichen
                    GoTo Weiter

                End If

            Next i

        End If

        'nicht gefunden: Fehler
        Call PlanEx_Main.P98_FehlerBehandlungGrundstellen()
        PlanEx_Main.Fehl_Art = "A"c
        PlanEx_Main.Fehl_Code = "A-F12-P4601"
        PlanEx_Main.Fehl_Inserts(0) = x.ToString 'Taktabellen-Index
        PlanEx_Main.Fehl_Inserts(1) = Sz 'Nummer (Bedingung)
        PlanEx_Main.Fehl_Detail = True
        Call PlanEx_Main.P99_FehlerBehandlung()
        PlanEx_Main.KzFehler = True
        s = 0
        Exit Sub

Weiter:
        ' The code is the element Id plus a condition offset: values 0 and 1 add 65536 and any
        ' other value adds 131072. For example, Id 12 with value 2 gives 131084.
        If PlanEx_Main.Tak_BedValue(x) = 0 Or PlanEx_Main.Tak_BedValue(x) = 1 Then
            Hb = Hb + 65536
        Else
            Hb = Hb + 131072
        End If
        GoTo Ausgabe

' Only reached for signal numbers strictly between "5000" and "9000". The offset scales with the
' value, so Id 12 with value 3 gives 12 + 196608 = 196620.
Zus_Weichen: 'Zuschlag bei Weichen: Bedingungswert * 65536
        hp = PlanEx_Main.Tak_BedValue(x) * 65536
        Hb = Hb + hp

Ausgabe:
        s = Hb.ToString

    End Sub

    Private Sub P47_KontaktAdresseAusKeyId(ByVal KeyId As Long, ByRef KontAdr As Long)

        Dim Kont_Index As Short

        For Kont_Index = 0 To SchaSig_Dim

            If SchaSigId(Kont_Index) = KeyId Then
                ' When no entry matches, KontAdr keeps the value the caller passed in.
                KontAdr = SchaSigKonZi(Kont_Index)
                Exit Sub
            End If

        Next Kont_Index

        Kont_Index = 0

    End Sub

    Private Sub P48_KontakteStreckenGeschwindigkeit(ByVal x As Short) 'x = Tak_Index

        Dim i, j As Byte
        Dim Zgst As String
        Dim Hbh, Zi1 As Short
        Dim ch, St As String
        Dim KontPos As Single
        Const UKZaehl As Single = 100

        '----- FilterBedingung, wenn vorhanden, merken und formatieren -----
        If (PlanEx_Main.Tak_Filter(x) = "" Or PlanEx_Main.Tak_Filter(x) = Nothing) And (PlanEx_Main.Tak_Route(x) = "" Or PlanEx_Main.Tak_Route(x) = Nothing) Then

            'Filterbedingung = leer, Fahrstrassenbedingung = leer: --> somit nicht bedingt

        Else
            'erste Variante: Filterbedingung im Filter-Feld
            If PlanEx_Main.Tak_Filter(x) = "" Or PlanEx_Main.Tak_Filter(x) = Nothing Then

            Else

                If Len(RTrim(PlanEx_Main.Tak_Filter(x))) > 2 Then

                    ' A filter such as "AB$xyz" has its operator at the third character. Hbh is
                    ' the trimmed length minus 3, here 3, the length of the part kept after the
                    ' operator.
                    If Mid(PlanEx_Main.Tak_Filter(x), 3, 1) = "$" Then
                        'Operator steht an 3. Stelle
                        Hbh = Len(RTrim(PlanEx_Main.Tak_Filter(x))) - 3 'Länge hinter dem Operator
                        If Mid(PlanEx_Main.Tak_Filter(x), 2, 1) = "S" Then
                            GoTo Siehe_Sperl
                        Else
                            Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Filter(x), Hbh)
                            ' The table row itself is overwritten, so a second run for the same x
                            ' sees the shortened filter. P80 receives the full text before this.
                            PlanEx_Main.Tak_Filter(x) = Mid(PlanEx_Main.Tak_Filter(x), 4, Hbh) 'alles hinter dem Operator-Kz
                        End If
                    End If

                End If
                ' When the filter field is set, control always leaves here, so the route field has
                ' its prefix removed only when the filter field is empty.
                GoTo Weiter

Siehe_Sperl:
                ' With "S" as second character, the rest is looked up with a "#" prefix as the
                ' start of a ZugTab entry. If no entry starts with it, the sub exits and no
                ' contact is written for this row.
                ch = "#" + Mid(PlanEx_Main.Tak_Filter(x), 4, Hbh)

                'in Zugtabelle suchen
                For Zi1 = 0 To (PlanEx_Main.ZugInd - 1)
                    ' This is a prefix match, so "#12" also matches an entry "#123x".
                    If Len(ch) <= Len(RTrim(PlanEx_Main.ZugTab(Zi1))) Then
                        If ch = Mid(PlanEx_Main.ZugTab(Zi1), 1, Len(ch)) Then
                            'gefunden:
                            Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Filter(x), Hbh)
                            PlanEx_Main.Tak_Filter(x) = Mid(PlanEx_Main.Tak_Filter(x), 4, Hbh) 'alles hinter dem Operator-Kz
                            GoTo Weiter
                        End If
                    End If
                Next Zi1

                'nicht gefunden: kein Kontakt
                Exit Sub

            End If
            'zweite Variante: Filterbedingung im Route-Feld (wenn Filter-Feld leer)
            If Len(RTrim(PlanEx_Main.Tak_Route(x))) > 2 Then

                If Mid(PlanEx_Main.Tak_Route(x), 3, 1) = "$" Then
                    Hbh = Len(RTrim(PlanEx_Main.Tak_Route(x))) - 3 'Länge hinter dem Operator
                    Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Route(x), Hbh)
                    PlanEx_Main.Tak_Route(x) = Mid(PlanEx_Main.Tak_Route(x), 4, Hbh) 'alles hinter dem Operator-Kz
                End If
            End If

        End If

Weiter:
        '----- Kontakt-Parameterliste mit Daten füllen -----

        'UmkParmValue(0): X-Position in EEP-Entfernungseinheit
        KontPos = PlanEx_Main.Tak_AdrInGleis(x) * UKZaehl
        St = KontPos.ToString
        Call P11_PunktKommaWandlung("KtoP", St)

        UmkParmValue(0) = St

        'Fahrtrichtung:
        If PlanEx_Main.Tak_Richtung(x) = 0 Then
            UmkParmValue(2) = "1"
            UmkParmValue(3) = "0"
        Else
            UmkParmValue(2) = "0"
            UmkParmValue(3) = "1"
        End If

        'ANFANGS- bzw. ENDKONTAKT:
        If PlanEx_Main.Tak_AnfangOderEnde(x) = "A" Then
            'Anfangskontakt
            UmkParmValue(6) = "0" 'Anfang
        Else
            'Endkontakt
            UmkParmValue(6) = "1" 'Ende
        End If

        'UmkParmValue(7): Routen-Nummer
        If PlanEx_Main.Tak_Route(x) = "" Then

            'keine Routennummer angegeben
            UmkParmValue(7) = "0"
        Else

            ' Tak_Route is read here after any "$" prefix was removed above.
            Call P70_RoutenNummerErmitteln(PlanEx_Main.Tak_Route(x), EEP_RoutenNummer)
            UmkParmValue(7) = EEP_RoutenNummer
        End If

        'Zugschlüssel:
        If RTrim(PlanEx_Main.Tak_Filter(x)) <> "" Then

            UmkParmValue(23) = "#" + RTrim(PlanEx_Main.Tak_Filter(x))

        Else
            UmkParmValue(23) = ""
        End If

        ' Entries not set in this sub, among them 25, keep what the previous P48 or P49 call left,
        ' since the arrays are form fields.
        UmkParmValue(8) = "3"

        'UmkParmValue(9): Bedingungs-Schaltnummer
        UmkParmValue(9) = PlanEx_Main.Tak_BedSchaltNr(x).ToString

        '---- Kontaktliste (Plx_Kontakte) für den Kontakt aufstellen ----
        'Parameterblock Kontakt (Anfang):
        Plx_Kontakte(Plx_KontInd) = "*AnfKon*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()
        'Parameter Kontakt:
        For j = 0 To 26
            'Kontaktliste (Plx_Kontakte) aus Parameter-Namen und Parameter-Werten (EEP-Sprache) aufstellen:
            Plx_Kontakte(Plx_KontInd) = UmkParmName(j)
            Plx_Kontakte(Plx_KontInd + 1) = UmkParmValue(j)
            'Platzhalter erhöhen:
            Call P54_Plx_KontIndErhoehen()
        Next j
        'Parameterblock Kontakt (Ende):
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()

    End Sub

    Private Sub P49_KontakteSounds(ByVal x As Short) 'x = Tak_Index

        Dim i, j As Byte
        Dim s, Zgst As String
        Dim Hbh, Zi1 As Short
        Dim ch, St As String
        Dim KontPos As Single
        Const UKZaehl As Single = 100
        Dim SoundNr As String

        '----- FilterBedingung, wenn vorhanden, merken und formatieren -----
        If (PlanEx_Main.Tak_Filter(x) = "" Or PlanEx_Main.Tak_Filter(x) = Nothing) And (PlanEx_Main.Tak_Route(x) = "" Or PlanEx_Main.Tak_Route(x) = Nothing) Then

            'Filterbedingung = leer, Fahrstrassenbedingung = leer: --> somit nicht bedingt

        Else
            'erste Variante: Filterbedingung im Filter-Feld
            If PlanEx_Main.Tak_Filter(x) = "" Or PlanEx_Main.Tak_Filter(x) = Nothing Then

            Else

                If Len(RTrim(PlanEx_Main.Tak_Filter(x))) > 2 Then

                    If Mid(PlanEx_Main.Tak_Filter(x), 3, 1) = "$" Then
                        'Operator steht an 3. Stelle
                        Hbh = Len(RTrim(PlanEx_Main.Tak_Filter(x))) - 3 'Länge hinter dem Operator
                        If Mid(PlanEx_Main.Tak_Filter(x), 2, 1) = "S" Then
                            GoTo Siehe_Sperl
                        Else
                            Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Filter(x), Hbh)
                            PlanEx_Main.Tak_Filter(x) = Mid(PlanEx_Main.Tak_Filter(x), 4, Hbh) 'alles hinter dem Operator-Kz
                        End If
                    End If

                End If
                GoTo Weiter

Siehe_Sperl:
                ch = "#" + Mid(PlanEx_Main.Tak_Filter(x), 4, Hbh)

                'in Zugtabelle suchen
                For Zi1 = 0 To (PlanEx_Main.ZugInd - 1)
                    If Len(ch) <= Len(RTrim(PlanEx_Main.ZugTab(Zi1))) Then
                        If ch = Mid(PlanEx_Main.ZugTab(Zi1), 1, Len(ch)) Then
                            'gefunden:
                            Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Filter(x), Hbh)
                            PlanEx_Main.Tak_Filter(x) = Mid(PlanEx_Main.Tak_Filter(x), 4, Hbh) 'alles hinter dem Operator-Kz
                            GoTo Weiter
                        End If
                    End If
                Next Zi1

                'nicht gefunden: kein Kontakt
                Exit Sub

            End If
            'zweite Variante: Filterbedingung im Route-Feld (wenn Filter-Feld leer)
            If Len(RTrim(PlanEx_Main.Tak_Route(x))) > 2 Then

                If Mid(PlanEx_Main.Tak_Route(x), 3, 1) = "$" Then
                    Hbh = Len(RTrim(PlanEx_Main.Tak_Route(x))) - 3 'Länge hinter dem Operator
                    Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Route(x), Hbh)
                    PlanEx_Main.Tak_Route(x) = Mid(PlanEx_Main.Tak_Route(x), 4, Hbh) 'alles hinter dem Operator-Kz
                End If
            End If

        End If

Weiter:
        '----- Kontakt-Parameterliste mit Daten füllen -----

        'UmkParmValue(0): X-Position in EEP-Entfernungseinheit
        KontPos = PlanEx_Main.Tak_AdrInGleis(x) * UKZaehl
        St = KontPos.ToString
        Call P11_PunktKommaWandlung("KtoP", St)

        UmkParmValue(0) = St

        'Fahrtrichtung:
        If PlanEx_Main.Tak_Richtung(x) = 0 Then
            UmkParmValue(2) = "1"
            UmkParmValue(3) = "0"
        Else
            UmkParmValue(2) = "0"
            UmkParmValue(3) = "1"
        End If

        'ANFANGS- bzw. ENDKONTAKT:
        If PlanEx_Main.Tak_AnfangOderEnde(x) = "A" Then
            'Anfangskontakt
            UmkParmValue(6) = "0" 'Anfang
        Else
            'Endkontakt
            UmkParmValue(6) = "1" 'Ende
        End If

        'UmkParmValue(7): Routen-Nummer
        If PlanEx_Main.Tak_Route(x) = "" Then

            'keine Routennummer angegeben
            UmkParmValue(7) = "0"
        Else

            Call P70_RoutenNummerErmitteln(PlanEx_Main.Tak_Route(x), EEP_RoutenNummer)
            UmkParmValue(7) = EEP_RoutenNummer
        End If

        'Zugschlüssel:
        If RTrim(PlanEx_Main.Tak_Filter(x)) <> "" Then

            UmkParmValue(23) = "#" + RTrim(PlanEx_Main.Tak_Filter(x))

        Else
            UmkParmValue(23) = ""
        End If

        'UmkParmValue(8): Sound
        UmkParmValue(8) = "256"

        Call P52_SoundNrErmitteln(PlanEx_Main.Tak_Signal(x), SoundNr)
        UmkParmValue(9) = SoundNr

        'UmkParmValue(25): Kontaktbedingungs-Code
        If PlanEx_Main.Tak_BedSchaltNr(x) = 0 Then
            'keine Bedingung
            UmkParmValue(25) = 0
        Else
            Call P46_KontaktBedingungAufbereiten(x, St)
            Call P11_PunktKommaWandlung("KtoP", St)
            UmkParmValue(25) = St
        End If

        'Parameterblock Kontakt (Anfang):
        Plx_Kontakte(Plx_KontInd) = "*AnfKon*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()
        'Parameter Kontakt:
        For j = 0 To 26
            'Kontaktliste (Plx_Kontakte) aus Parameter-Namen und Parameter-Werten (EEP-Sprache) aufstellen:
            Plx_Kontakte(Plx_KontInd) = UmkParmName(j)
            Plx_Kontakte(Plx_KontInd + 1) = UmkParmValue(j)
            'Platzhalter erhöhen:
            Call P54_Plx_KontIndErhoehen()
        Next j
        'Parameterblock Kontakt (Ende):
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        'Platzhalter erhöhen:
        Call P54_Plx_KontIndErhoehen()

    End Sub

    Private Sub P50_KontaktZielAusSybNr(ByVal SybNr As Short, ByRef KonZiel As Short)

        'SybNr als 4-stellige Nummer (mit führenden Nullen) in der Signaltabelle suchen
        Dim i As Short
        Dim j As Integer
        Dim Sz As String

        Sz = SybNr.ToString("0000")
        'mit führenden Nullen suchen
        For i = 0 To SchaSig_Dim
            If SchaSigNr(i) = Sz Then
                ' When no entry matches, KonZiel keeps the value the caller passed in.
                KonZiel = SchaSigKonZi(i)
                Exit Sub
            End If
        Next i
        i = 0

    End Sub

    Private Sub P51_WeichenGrundstSKMVeraendern()
        'Weichenstellung in der XML-Liste je nach Grundstellung des Gleises setzen

        Dim j, i, Ud, Ud2 As Short

        ' Tracks numbered above AnzStrassen_SKM leave the XML list untouched.
        If Plx_GleisNr > PlanEx_Main.AnzStrassen_SKM Then
            Exit Sub
        End If
        ' Only the first "weichenstellung" entry is changed: "A" gives "2", any other setting
        ' gives "1".
        If PlanEx_Main.WeichenGrundSt_SKM(Plx_GleisNr) = "A" Then
            For j = 0 To Xml_Index - 1
                If Xml_Name(j) = "weichenstellung" Then
                    Xml_Value(j) = "2"
                    Exit Sub
                End If
            Next
        Else
            For j = 0 To Xml_Index - 1
                If Xml_Name(j) = "weichenstellung" Then
                    Xml_Value(j) = "1"
                    Exit Sub
                End If
            Next
        End If

    End Sub

    Private Sub P52_SoundNrErmitteln(ByVal s As String, ByRef SoundNr As String)

        '---- Sound-Nummer zum Sound-Namen ermitteln ----
        Dim j As Short

        ' The bound is inclusive, so EEP_SoundName needs EEP_SoundAnz + 1 entries. The position
        ' found is the sound number, and the first matching name wins.
        For j = 0 To EEP_SoundAnz
            If s = EEP_SoundName(j) Then
                'Sound gefunden; ermittelte Sound-Nr. wird ausgegeben:
                SoundNr = j.ToString
                Exit Sub
            End If
        Next j
        ' An unknown sound name is not reported; the contact plays sound 1.
        SoundNr = "1" 'Wert im Fehlerfall

    End Sub

    Private Sub P53_GleisStilEinsetzen()

        'Stil-Nummer je nach Vorgabe-Stil in die XML-Liste einsetzen

        Dim Gleis_Stil, Weich_Stil, WSt_Stil, StilNr As String

        ' "##0" prints at least one digit with no padding, e.g. 7 gives "7". CShort throws for
        ' values outside the Short range.
        StilNr = PlanEx_Main.GBS_GleisID.ToString("##0")
        Weich_Stil = CShort(PlanEx_Main.GlAnl_StilId).ToString("##0")
        WSt_Stil = CShort(PlanEx_Main.SteuStrId).ToString("##0")
        Gleis_Stil = CShort(PlanEx_Main.WendeStrId).ToString("##0")
        Dim Ui As Short
        Dim Wert As String


        For Ui = 0 To Xml_Index - 1
            If Xml_Name(Ui) = "stil" Then
                Wert = EEP_Stil 'aus Vorgabe

                ' Only the first "stil" entry is examined. If two ids are equal, the earlier
                ' branch wins, and an EEP_Stil matching none leaves the value as it was.
                If Wert = PlanEx_Main.TempGleisId Then
                    Xml_Value(Ui) = Weich_Stil
                ElseIf Wert = PlanEx_Main.TempStrGlId Then
                    Xml_Value(Ui) = WSt_Stil
                ElseIf Wert = PlanEx_Main.TempWendeStrId Then
                    Xml_Value(Ui) = Gleis_Stil
                ElseIf Wert = "320" Then
                    Xml_Value(Ui) = StilNr
                End If
                Exit For
            End If
        Next

    End Sub

    Private Sub P54_Plx_KontIndErhoehen()

        ' Each entry takes two slots, the name at Plx_KontInd and the value at Plx_KontInd + 1, so
        ' both must still fit after the step. The array grows once the index passes Plx_KontDim -
        ' 3. With Plx_KontDim 29, an index of 26 moves to 28 and uses slots 28 and 29, while an
        ' index of 28 grows the array to 59 and moves to 30.
        If Plx_KontInd > (Plx_KontDim - 3) Then
            Plx_KontDim = Plx_KontDim + 30
            ReDim Preserve Plx_Kontakte(Plx_KontDim)
        End If
        Plx_KontInd = Plx_KontInd + 2

    End Sub

End Class
