Option Strict Off
Option Explicit On
Partial Public Class PlanEx_Main


    '*******************************************************************************
    ' Subroutine
    '   Part67_WegeTabelleGrundstellen
    '
    '   Auslösung	:   Aus 'PlanEx_Druck_Zugliste', 'PlanEx_Druck_Tabelle', 'Modul_Programmablauf' 
    '               :   aufgerufen
    '
    '   Parameter	:   d = Lfd. Nr. des Fahrweges, der untersucht werden soll
    '               :     [byte, i/o]
    '
    '   Aufgabe		:   Werte in der Weg-Tabelle für die Grundstelldaten löschen.
    '
    '   Datenbasis  :
    '               :
    '
    '   Beschreibung:
    '               :
    '   Ergebnis	:   - Alle Grundstellinformationen des Fahrweges zurückgesetzt
    '
    '   Änderungen  :
    '
    '*******************************************************************************
    Public Shared Sub P67_WegeTabelleGrundstellen(ByRef d As Byte)


        'Parameterprüfung

        'Deklaration der Variablen
        Dim m As Byte, L As Byte

        'Anweisungsteil

        For m = 0 To 7
            ' Every slot of route d is reset, for all eight m and for each L up to and including
            ' DiPla_DimWeg, whether it was used or not. This leaves no value from an earlier use
            ' of this route index. d is passed ByRef but only read.
            For L = 0 To DiPla_DimWeg
                '
                ' Löschen der Einträge
                '
                DiPla_Weg_X(d, m, L) = 255
                DiPla_Weg_Y(d, m, L) = 255
                DiPla_Weg_N(d, m, L) = False
                DiPla_Weg_M(d, m, L) = False
                DiPla_Weg_S(d, m, L) = False
                DiPla_Weg_V(d, m, L) = "X"
                DiPla_Weg_W(d, m, L) = "X"
                DiPla_Weg_R(d, m, L) = "X"
            Next L

        Next m

    End Sub 'P67_WegeTabelleGrundstellen

    '*******************************************************************************
    ' Subroutine
    '   Part68_GleisStilBezErmitteln
    '
    '   Auslösung	:   Aus 'PlanEx_GleisAnlage_Aktualis' bei der P20_GleisTabelleErgaenzen 
    '               :   Aufstellung der Gleisliste aufgerufen
    '   Parameter	:   s = Gleisstiltyp-Id-Nr
    '               :   b = Gleisstiltyp lt. Gleistiltyp-Id-Nr
    '               :   i = Satzzeiger zur Gleisstiltabelle
    '
    '               :
    '
    '   Aufgabe		:   Bereitstellen des Gleisstiltyps anhand der Gleisstiltyp-Id-Nr
    '
    '   Datenbasis  ;   Gleisstiltabellen
    '               :
    '
    '   Beschreibung:
    '               :
    '
    '   Ergebnis	:   - Gleisstiltyp und Satzzeiger
    '
    '   Änderungen  :  
    '
    '*******************************************************************************
    Public Shared Sub P68_GleisStilBezErmitteln(ByRef s As String, ByRef b As String, ByRef i As Short)

        'Deklaration der Variablen
        Dim n As Short, x As String, d As Short

        ' This is a linear search over entries 0 to GleisStileAnz inclusive, so if ids repeat, the
        ' first match wins.
        n = 0

        While n <= GleisStileAnz

            d = CShort(GleisStileId(n))
            ' Ids are compared as four-digit zero-padded text, so s must be padded too. Id 7 gives
            ' "0007", and s = "7" never matches.
            x = d.ToString("0000")
            If x = s Then
                b = GleisStile(n)
                i = n
                Exit Sub
            End If

            n = n + 1

        End While

        ' When nothing matches, entry 0 is returned with i = 0. The caller cannot tell this apart
        ' from a real match on the first entry.
        b = GleisStile(0)
        i = 0

    End Sub 'P68_GleisStilBezErmitteln

    '*******************************************************************************
    ' Subroutine
    '   Part69_KontaktTabelleDimensionieren
    '
    '
    '   Auslösung	:   Beim Ansteuern diverser Tabellenroutinen aufgerufen
    '   Parameter	:    - keine -
    '
    '   Aufgabe		:   Dimensionierung der Kontakt-Tabelle
    '
    '   Datenbasis  :
    '
    '   Beschreibung:
    '
    '
    '   Ergebnis	:   * Erweiterte Kontakt-Tabelle
    '
    '   Änderungen  :
    '
    '*******************************************************************************
    Public Shared Sub P69_KontaktTabelleDimensionieren()

        ' Each call adds ten slots. Tak_Dimension is the upper bound, so 20 becomes 30 and every
        ' array then holds 31 entries, 0 to 30. CShort throws an OverflowException past 32767.
        Tak_Dimension = CShort(Tak_Dimension + 10)

        ' Array Erweitern

        ReDim Preserve Tak_ZielTyp(Tak_Dimension)
        ' All contact arrays are parallel and indexed by the same contact number. Every one must
        ' be grown here, including any new one, or its index runs out before the others. ReDim
        ' Preserve keeps the existing entries.
        ReDim Preserve Tak_Typ(Tak_Dimension)
        ReDim Preserve Tak_ZielNr(Tak_Dimension)
        ReDim Preserve Tak_ZielAdresse(Tak_Dimension)
        ReDim Preserve Tak_EEPKontaktZiel(Tak_Dimension)
        ReDim Preserve Tak_EEPKeyId(Tak_Dimension)
        ReDim Preserve Tak_KontaktAdresseTyp(Tak_Dimension)
        ReDim Preserve Tak_KontaktAdresse(Tak_Dimension)
        ReDim Preserve Tak_AdrInGleis(Tak_Dimension)
        ReDim Preserve Tak_Richtung(Tak_Dimension)
        ReDim Preserve Tak_Funktion(Tak_Dimension)
        ReDim Preserve Tak_AnfangOderEnde(Tak_Dimension)
        ReDim Preserve Tak_Verzoegerung(Tak_Dimension)
        ReDim Preserve Tak_Umkehr(Tak_Dimension)

        ReDim Preserve Tak_Filter(Tak_Dimension)
        ReDim Preserve Tak_Route(Tak_Dimension)
        ReDim Preserve Tak_Signal(Tak_Dimension)
        ReDim Preserve Tak_SigHalt(Tak_Dimension)
        ReDim Preserve Tak_SigFahrt(Tak_Dimension)

        ReDim Preserve Tak_BedSchaltNr(Tak_Dimension)
        ReDim Preserve Tak_BedValue(Tak_Dimension)

    End Sub 'P69_KontaktTabelleDimensionieren

    '*******************************************************************************
    ' Subroutine
    '   Part71_DienstplanWiderspruechePruefen
    '
    '   Auslösung	:   Aus 'Part26_DienstplanInTab()' aufgerufen
    '   Parameter:
    '       KzFunktion (Char) : 
    '       KzFehl (Boolean) :
    '
    '   Aufgabe		:   Prüfung einzelner Fahrwege auf Einhaltung vorgegebener Schaltzustände
    '
    '   Datenbasis  :
    '
    '   Beschreibung:
    '
    '   Ergebnis	:   * Widersprüche - ja oder nein
    '
    '   Änderungen  :
    '
    '*******************************************************************************
    Public Shared Sub P71_DienstplanWiderspruechePruefen(ByRef KzFunktion As Char, ByRef KzFehl As Boolean)

        'Parameterprüfung

        'Deklarationen

        Dim c As Byte, d As Byte, i As Byte, IstDimension As Char, L As Byte, Soll As String, QuelleFiZei As Char, Quelle As String, QFZ As Char, SFZ As Char, FR As Byte, ZR As Byte, FG As Boolean, y As String, x As String, j As Byte

        'Anweisungsteil

        '
        ' Rücksetzen des Fehlerkennzeichens
        '

        KzFehl = False

        ' Mode "G" skips the check of route DiPla_Index against itself and empties the conflict
        ' list. In other modes P73 appends to whatever the list already holds. The checks between
        ' routes below run in every mode. In mode "E" the first conflict found ends the check with
        ' an error message. In any other mode each conflict is recorded through P73 and the check
        ' goes on.
        If KzFunktion = "G" Then
            '
            ' Erfolgt der Aufruf aus 'Part36_GrundstellDisplay', wird die
            ' Überprüfung lediglich rudimentär ausgeführt, da diese bereits
            ' mit 'Kz_Funktion = "E"' ausgeführt wurde. Ziel ist es, die
            ' Überprüfung möglicher Randbedingung zu vereinfachen, und zum
            ' Zweiten im Rahmen der gemeinsamen Ausbringung in der Tabelle.
            '
            DiWid_Index = 0

        Else
            '
            ' Bearbeitung Schaltabschnitte
            '
            For c = 0 To DiPla_DimFilter

                ' A filter list ends at the first entry that is eight blanks or empty, and later
                ' entries are ignored.
                If (DiPla_Filter(DiPla_Index, c) = "        " Or DiPla_Filter(DiPla_Index, c) = vbNullString) Then
                    '
                    ' Abbruch der Prüfung
                    '
                    Exit For

                Else
                    '
                    ' Uebernahme des Quell-Strings
                    '
                    Quelle = RTrim(DiPla_Filter(DiPla_Index, c))

                    ' Both filters here belong to the same route, so they always share one filter
                    ' kind.
                    If DiPla_RoutenFilter(DiPla_Index) = True Then
                        '
                        ' Der Fahrweg wird mittels einer Route aktiviert,
                        ' so dass der Schaltzustand des jeweiligen
                        ' Schaltabschnitts in der Zugtabelle abgespeichert ist.
                        ' 
                        QFZ = "R"
                        SFZ = "R"

                    Else
                        '
                        ' Der Fahrweg wird aktiviert, indem er die
                        ' erste Freimeldeabschnitt befährt, so dass der
                        ' Schaltzustand nur einer derFahrstrassen entnommen
                        ' werden kann.
                        ' 
                        QFZ = "F"
                        SFZ = "F"

                    End If

                    ' Starting at c + 1 compares each pair of filters once and never a filter with
                    ' itself.
                    For d = c + 1 To DiPla_DimFilter

                        If (DiPla_Filter(DiPla_Index, d) = "        " Or DiPla_Filter(DiPla_Index, d) = vbNullString) Then
                            '
                            ' Abbruch der internen Prüfung
                            '
                            Exit For

                        Else
                            '
                            ' Uebernahme des Vergleichs-Strings
                            '
                            Soll = RTrim(DiPla_Filter(DiPla_Index, d))

                            ' A conflict within the current route is reported as an error in every
                            ' mode, not only in "E".
                            Call P72_WiderspruchFeststellen(Quelle, Soll, QFZ, SFZ, FG)

                            If FG = True Then
                                ' i is set for the error text, which shows the route as i + 1.
                                i = DiPla_Index
                                GoTo FG_Widerspruch

                            End If

                        End If

                    Next d

                End If

            Next c

        End If
        '
        ' Gleisfreimeldefilterung
        '
        If DiPla_Index = 0 Then Exit Sub

        ' Each earlier route is checked against its own filters. Below, it is also checked against
        ' every later route, including the current one at DiPla_Index.
        For i = 0 To DiPla_Index - 1
            '
            ' Freimeldezeiger sichern
            '
            QuelleFiZei = DiPla_Weg_R(i, 0, 0)

            For c = 0 To DiPla_DimFilter

                If (DiPla_Filter(i, c) = "        " Or DiPla_Filter(i, c) = vbNullString) Then
                    '
                    ' Abbruch der Prüfung
                    '
                    Exit For

                Else
                    '
                    ' Ueberahme des Quell-Kriteriums
                    '
                    Quelle = RTrim(DiPla_Filter(i, c))

                    If DiPla_RoutenFilter(i) = True Then
                        '
                        ' Der Fahrweg wird mittels einer Route aktiviert,
                        ' so dass der Schaltzustand des jeweiligen
                        ' Schaltabschnitts in der Zugtabelle abgespeichert ist.
                        ' 
                        QFZ = "R"
                        SFZ = "R"

                    Else
                        '
                        ' Der Fahrweg wird aktiviert, indem er die
                        ' erste Freimeldeabschnitt befährt, so dass der
                        ' Schaltzustand nur einer der Fahrstrassen entnommen
                        ' werden kann.
                        ' 
                        QFZ = "F"
                        SFZ = "F"

                    End If
                    '
                    ' Abarbeitung der anschliessenden Fahrwege
                    '
                    For d = c + 1 To DiPla_DimFilter

                        If (DiPla_Filter(i, d) = "        " Or DiPla_Filter(i, d) = vbNullString) Then
                            '
                            ' Abbruch der internen Prüfung
                            '
                            Exit For

                        Else
                            '
                            ' Ueberahme des Vergleichs-Kriteriums
                            '
                            Soll = RTrim(DiPla_Filter(i, d))

                            Call P72_WiderspruchFeststellen(Quelle, Soll, QFZ, SFZ, FG)

                            If FG = True Then
                                If KzFunktion = "E" Then
                                    L = i
                                    GoTo FG_WiderspruchGleisausw
                                Else
                                    KzFehl = True
                                    ' Both sides are route i, because the conflict lies within one
                                    ' route.
                                    Call P73_WiderspruecheVerwalten(i, Quelle, QFZ, i, Soll, SFZ)
                                End If
                            End If

                        End If

                    Next d

                End If

            Next c

            ' L starts after i, so each pair of routes is compared once.
            For L = i + 1 To DiPla_Index
                '
                ' Freimeldezeiger sichern
                '
                IstDimension = DiPla_Weg_R(L, 0, 0)
                '
                ' Prüfung, ob sich die Gleise unterscheiden
                '
                If DiPla_StartGleis(i) <> DiPla_StartGleis(L) Or QuelleFiZei <> IstDimension Then
                    ' The pair is skipped because the start track or DiPla_Weg_R(x, 0, 0) differ.
                    ' Only routes that match in both are compared.
                    GoTo FG_NaechsteQuelle

                End If

                For d = 0 To DiPla_DimFilter

                    If (DiPla_Filter(i, d) = "        " Or DiPla_Filter(i, d) = vbNullString) Then
                        '
                        ' Abbruch der Internen Prüfung
                        '
                        If d = 0 Then

                            ' A route i with no filter at all counts as a conflict with route L,
                            ' since it applies to all trains.
                            If KzFunktion = "E" Then
                                GoTo FG_WiderspruchFreimeldAbsch
                            Else
                                KzFehl = True
                                Quelle = ""
                                Soll = RTrim(DiPla_Filter(L, 0))
                                If DiPla_RoutenFilter(L) = True Then SFZ = "R" Else SFZ = "F"
                                Call P73_WiderspruecheVerwalten(i, Quelle, QFZ, L, Soll, SFZ)
                            End If
                            Exit For

                        Else
                            '
                            Exit For

                        End If

                    End If
                    '
                    ' Ueberahme des Quell-Kriteriums
                    '
                    Quelle = RTrim(DiPla_Filter(i, d))

                    ' Unlike the check within one route, i and L may use different filter kinds.
                    ' P72 counts any pair of different kinds as a conflict.
                    If DiPla_RoutenFilter(i) = True Then
                        QFZ = "R"
                    Else
                        QFZ = "F"
                    End If

                    For FR = 0 To DiPla_DimFilter

                        If (DiPla_Filter(L, FR) = "        " Or DiPla_Filter(L, FR) = vbNullString) Then
                            '
                            ' Abbruch der internen Prüfung
                            '
                            Exit For
                        Else
                            '
                            ' Ueberahme des Vergleichs-Kriteriums
                            '
                            Soll = RTrim(DiPla_Filter(L, FR))

                            If DiPla_RoutenFilter(L) = True Then
                                SFZ = "R"

                            Else
                                SFZ = "F"

                            End If

                            Call P72_WiderspruchFeststellen(Quelle, Soll, QFZ, SFZ, FG)

                            If FG = True Then
                                If KzFunktion = "E" Then
                                    GoTo FG_WiderspruchGleisausw

                                Else
                                    KzFehl = True
                                    Call P73_WiderspruecheVerwalten(i, Quelle, QFZ, L, Soll, SFZ)

                                End If

                            End If

                        End If

                    Next FR

                Next d

FG_NaechsteQuelle:
            Next L

        Next i
        '
        ' Umkehrkontaktfilterung
        '
        For i = 0 To DiPla_Index - 1

            ' Only routes with DiPla_RichtUmkehr set take part in the reversal check.
            If DiPla_RichtUmkehr(i) = False Then GoTo FG_Naechsti

            For c = 0 To 7

                ' The target list holds up to eight tracks, and 255 ends it early.
                If DiPla_ZielGleise(i, c) = 255 Then Exit For

                j = DiPla_ZielGleise(i, c)
                '
                ' Pruefung, ob sich (nicht) um ein Gleisvorfeld handelt
                '
                If GlAnl_GleisSymbol(StaZi_Gleis_X(j), StaZi_Gleis_Y(j)) <> 12 Then GoTo FG_NaechstesZiel

                ' Only targets whose track symbol is 12 get here. Each route L that starts on such
                ' a target is compared with route i.
                For L = 0 To DiPla_Index - 1
                    '
                    ' Pruefung, ob Gleis gefunden
                    '
                    If DiPla_StartGleis(L) <> j Then GoTo FG_NaechsteUmkehr

                    ' If either route has a blank first filter, the pair is a conflict without
                    ' comparing filters. In this block only eight blanks end a filter list; an
                    ' empty entry is compared like any other.
                    If DiPla_Filter(i, 0) = "        " Or DiPla_Filter(L, 0) = "        " Then
                        Quelle = RTrim(DiPla_Filter(i, 0)) : Soll = RTrim(DiPla_Filter(L, 0))
                        If DiPla_RoutenFilter(i) = True Then QFZ = "R" Else QFZ = "F"
                        If DiPla_RoutenFilter(L) = True Then SFZ = "R" Else SFZ = "F"
                        GoTo FG_WideUmkehr
                    End If

                    For d = 0 To DiPla_DimFilter

                        ' Reaching the end of route i's filters without a conflict moves on to the
                        ' next route L.
                        If (DiPla_Filter(i, d) = "        ") Then
                            '
                            ' Abbruch der internen Prüfung
                            '
                            GoTo FG_NaechsteUmkehr

                        Else
                            '
                            ' Uebernahme des Quell-Strings
                            '
                            Quelle = RTrim(DiPla_Filter(i, d))

                            If DiPla_RoutenFilter(i) = True Then QFZ = "R" Else QFZ = "F"

                        End If

                        For FR = 0 To DiPla_DimFilter

                            If DiPla_Filter(L, FR) = "        " Then Exit For
                            '
                            ' Uebernahme des Vergleichs-Strings
                            '
                            Soll = RTrim(DiPla_Filter(L, FR))

                            If DiPla_RoutenFilter(L) = True Then
                                SFZ = "R"
                            Else
                                SFZ = "F"
                            End If

                            Call P72_WiderspruchFeststellen(Quelle, Soll, QFZ, SFZ, FG)

                            If FG = True Then
                                GoTo FG_WideUmkehr
                            End If

                        Next FR

                    Next d

                    ' No conflict was found for this pair. The report below is reached only by
                    ' GoTo.
                    GoTo FG_NaechsteUmkehr
FG_WideUmkehr:
                    If KzFunktion = "E" Then
                        GoTo FG_WiderspruchGleisausw
                    Else
                        KzFehl = True
                        Call P73_WiderspruecheVerwalten(i, Quelle, QFZ, L, Soll, SFZ)
                    End If

FG_NaechsteUmkehr:
                Next L

FG_NaechstesZiel:
            Next c

FG_Naechsti:
        Next i

        ' This is the normal end. The three message blocks below are entered only by GoTo, and
        ' each ends the routine with KzFehl set.
        Exit Sub
        '
        ' Schalterzustandshinweis
        '
FG_Widerspruch:
        Call P98_FehlerBehandlungGrundstellen()

        Fehl_Art = "E"
        Fehl_Code = "E-C01-P71f1"
        Fehl_Detail = True
        ' Route numbers in messages are 1-based.
        Fehl_Inserts(0) = (i + 1).ToString
        Fehl_Inserts(1) = Quelle
        Fehl_Inserts(2) = Soll
        Fehl_Inserts(3) = QFZ
        Fehl_Inserts(4) = SFZ

        Call P99_FehlerBehandlung()

        KzFehl = True
        Exit Sub
        '
        ' Widerspruch im Schaltzustand eines Fahrweges im Zuge der Gleisauswahl
        '
FG_WiderspruchGleisausw:

        ' Filter kind "F" is shown as "S/I" in this message, while P73 uses "S / I".
        If QFZ = "F" Then
            y = "S/I"
        Else
            y = QFZ
        End If

        If SFZ = "F" Then
            x = "S/I"
        Else
            x = SFZ
        End If

        Call P98_FehlerBehandlungGrundstellen()

        Fehl_Art = "E"
        Fehl_Code = "E-C01-P71f2"
        Fehl_Detail = True
        Fehl_Inserts(0) = (i + 1).ToString
        Fehl_Inserts(1) = y
        Fehl_Inserts(2) = Quelle
        Fehl_Inserts(3) = (L + 1).ToString
        Fehl_Inserts(4) = x
        Fehl_Inserts(5) = Soll

        Call P99_FehlerBehandlung()

        KzFehl = True
        Exit Sub
        '
        ' Widerspruchsmeldung bei fehlender erster Freimeldeabschnittsschaltung eines Fahrweges
        '
FG_WiderspruchFreimeldAbsch:

        Call P98_FehlerBehandlungGrundstellen()

        Fehl_Art = "E"
        Fehl_Code = "E-C01-P71f3"
        Fehl_Detail = True

        Fehl_Inserts(0) = (i + 1).ToString
        Fehl_Inserts(1) = (L + 1).ToString

        Call P99_FehlerBehandlung()

        KzFehl = True

    End Sub 'P71_DienstplanWiderspruechePruefen

    '*******************************************************************************
    ' Subroutine
    '   Part72_WiderspruchFeststellen
    '
    '   Auslösung	:   Aus 'Part71_DienstplanWiderspruechePruefen()' aufgerufen
    '   Parameter	:   Feld1 (in), das Kriterium der zu untersuchenden Fahrstrasse
    '               :   Feld2 (in), das Kriterium der Fahrstrasse, gegen die die Überprüfung erfolgt
    '               :   FiQ, FiZ (in), Filterart der beiden Kriterien
    '
    '   Aufgabe		:   Überprüfung, ob ein Widerspruch zwischen
    '               :   zwei Fahrwegen besteht
    '
    '   Datenbasis  :
    '
    '   Beschreibung:
    '
    '   Ergebnis	:   KzWiderspruch, Boolescher Wert
    '
    '   Änderungen  :
    '
    '******************************************************************************* 
    Public Shared Sub P72_WiderspruchFeststellen(ByVal Feld1 As String, ByVal Feld2 As String, ByVal FiQ As Char, ByVal FiZ As Char, ByRef KzWiderspruch As Boolean)

        ' Reports a conflict when the two filters could both select the same train. Different
        ' kinds always count as a conflict. Kind "R" conflicts only on an exact match. Kind "F"
        ' compares with "*" as a wildcard. Both strings are ByVal, so the edits below do not reach
        ' the caller.
        KzWiderspruch = False

        Dim QLen As Byte, IstLen As Byte, MinLen As Byte, i As Short, j As Short

        If FiQ = FiZ Then

            ' CByte throws an OverflowException for a filter longer than 255 characters.
            QLen = CByte(Len(Feld1))
            IstLen = CByte(Len(Feld2))

            If FiQ <> "F" Then
                '
                ' Exakter Vergleich der Kriterien
                '
                If Feld1 <> Feld2 Then Exit Sub

            Else
                '
                ' Löschen der abschließenden "*"
                '
                For i = QLen To 1 Step -1

                    ' Only trailing "*" are blanked, and the loop stops at the first other
                    ' character. An all-"*" filter becomes empty.
                    If Mid(Feld1, i, 1) <> "*" Then GoTo FG_endewhi1

                    Mid(Feld1, i, 1) = " "

                Next i

FG_endewhi1:
                QLen = CByte(Len(RTrim(Feld1)))

                For j = IstLen To 1 Step -1

                    If Mid(Feld2, j, 1) <> "*" Then GoTo FG_endewhi2

                    Mid(Feld2, j, 1) = " "

                Next j

FG_endewhi2:
                IstLen = CByte(Len(RTrim(Feld2)))

                ' Only the common length is compared, so a shorter filter that matches the start
                ' of a longer one counts as a conflict. "AB*" and "ABC" conflict; "AB" and "AC" do
                ' not.
                If IstLen < QLen Then
                    MinLen = IstLen
                Else
                    MinLen = QLen
                End If

                For i = 1 To MinLen

                    ' A "*" inside either filter matches any character, so "A*C" conflicts with
                    ' "ABC". A filter that is empty after stripping conflicts with every filter of
                    ' the same kind.
                    If Mid(Feld1, i, 1) <> "*" And Mid(Feld2, i, 1) <> "*" Then

                        If Mid(Feld1, i, 1) <> Mid(Feld2, i, 1) Then

                            Exit Sub
                        End If
                    End If

                Next i

            End If

        End If

        ' Reached when the kinds differ, or when no compared position differs.
        KzWiderspruch = True

    End Sub 'P72_WiderspruchFeststellen

    '*********************************************************************************************************
    '   Part73_WiderspruecheVerwalten
    '
    '   Auslösung	:   Aus 'Part71_DienstplanWiderspruechePruefen()' aufgerufen
    '   Parameter	:   
    '               :
    '
    '   Aufgabe		:   Bereitstellen der Informationen, die in dem 'Widerspruchsfenster' angezeigt werden
    '
    '   Datenbasis  :
    '
    '   Beschreibung:   Bildung und Ablage der Ausgabestrings
    '
    '   Ergebnis	:   - :
    '
    '   Änderungen  :
    '
    '*********************************************************************************************************
    Public Shared Sub P73_WiderspruecheVerwalten(ByRef qd As Byte, ByRef qf As String, ByRef FiQ As Char, ByRef zd As Byte, ByRef zf As String, ByRef FiZ As Char)
        ' Appends one conflict to the DiWid lists shown in the conflict window. DiWid_Index is the
        ' next free slot.
        Dim QFQ As String, ZFZ As String

        If FiQ = "F" Then
            QFQ = "S / I"
        Else
            QFQ = CStr(FiQ)
        End If

        If FiZ = "F" Then
            ZFZ = "S / I"
        Else
            ZFZ = CStr(FiZ)
        End If

        ' The four DiWid arrays grow together by ten when DiWid_Index reaches DiWid_Dimen. With
        ' DiWid_Dimen = 10 and DiWid_Index = 10, the bound becomes 20 and slot 10 is written. The
        ' arrays must stay parallel.
        If DiWid_Index > DiWid_Dimen - 1 Then

            DiWid_Dimen = CShort(DiWid_Dimen + 10)

            ReDim Preserve DiWid_DiPlaZeiQ(DiWid_Dimen)
            ReDim Preserve DiWid_DiPlaFilQ(DiWid_Dimen)
            ReDim Preserve DiWid_DiPlaZeiZ(DiWid_Dimen)
            ReDim Preserve DiWid_DiPlaFilZ(DiWid_Dimen)

        End If

        ' Route numbers are stored 1-based. CByte throws an OverflowException for route 255.
        DiWid_DiPlaZeiQ(DiWid_Index) = CByte(qd + 1)

        ' An empty filter is shown as "Alle Züge".
        If qf = "" Then
            DiWid_DiPlaFilQ(DiWid_Index) = "Alle Züge"
        Else
            DiWid_DiPlaFilQ(DiWid_Index) = QFQ & " = " & qf
        End If

        DiWid_DiPlaZeiZ(DiWid_Index) = CByte(zd + 1)

        If zf = "" Then
            DiWid_DiPlaFilZ(DiWid_Index) = "Alle Züge"
        Else
            DiWid_DiPlaFilZ(DiWid_Index) = ZFZ & " = " & zf
        End If

        DiWid_Index = CShort(DiWid_Index + 1)

    End Sub 'P73_WiderspruecheVerwalten

    '*******************************************************************************
    ' Subroutine
    '   Part74_LaternenDarstellungen
    '
    '   Auslösung	:   In verschiedenen Prozeduren
    '   Parameter	:   
    '
    '
    '   Aufgabe		:   Ansteuerung der Laternen-Icons
    '
    '   Datenbasis  :
    '
    '   Beschreibung:   Ansteuerung der Laternen-Icons
    '
    '   Ergebnis	:   Laternen-Icon
    '
    '   Änderungen  :
    '
    '*******************************************************************************
    Public Shared Sub P74_LaternenDarstellungen(ByVal s As Byte, ByVal a As Byte, ByVal LatKz As Char, ByRef LatParm As String)

        ' Parameterprüfungen
        'Deklaration der Variablen

        'Anweisungsteil

        Select Case s

            ' s selects the lantern layout: 4 to 7 gives one lantern, 9 two and 10 four. Any other
            ' value leaves LatParm unchanged. Positions 1 to 4 take the lantern character and
            ' positions 5 to 8 the order digits. The Mid statement never lengthens a string, so
            ' LatParm must already hold enough characters: eight for s = 10.
            Case 4, 5, 6, 7
                '
                ' Eine Laterne
                '
                If LatKz <> "-" Then
                    ' "-" keeps the characters already in LatParm.
                    Mid(LatParm, 1, 1) = LatKz
                End If

                Mid(LatParm, 5, 1) = "1"

            Case 9
                '
                ' Zwei Laternen
                '
                If LatKz <> "-" Then Mid(LatParm, 1, 1) = LatKz : Mid(LatParm, 2, 1) = LatKz

                ' For two lanterns, a = 0 or 2 gives "24" in positions 5 and 6, and any other a
                ' gives "13".
                Select Case a

                    Case 0, 2
                        Mid(LatParm, 5, 1) = "2"
                        Mid(LatParm, 6, 1) = "4"

                    Case Else
                        Mid(LatParm, 5, 1) = "1"
                        Mid(LatParm, 6, 1) = "3"

                End Select

            Case 10
                '
                ' Vier Laternen
                '
                If LatKz <> "-" Then Mid(LatParm, 1, 1) = LatKz : Mid(LatParm, 2, 1) = LatKz : Mid(LatParm, 3, 1) = LatKz : Mid(LatParm, 4, 1) = LatKz

                ' For four lanterns, a = 0 or 3 gives "1423" in positions 5 to 8, and any other a
                ' gives "2314".
                Select Case a

                    Case 0, 3
                        Mid(LatParm, 5, 1) = "1"
                        Mid(LatParm, 6, 1) = "4"
                        Mid(LatParm, 7, 1) = "2"
                        Mid(LatParm, 8, 1) = "3"

                    Case Else
                        Mid(LatParm, 5, 1) = "2"
                        Mid(LatParm, 6, 1) = "3"
                        Mid(LatParm, 7, 1) = "1"
                        Mid(LatParm, 8, 1) = "4"

                End Select

        End Select

    End Sub 'P74_LaternenDarstellungen

End Class
