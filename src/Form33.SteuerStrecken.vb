' Builds the control grid for the symbolic switching diagram from the route plan. One long
' procedure walks the DiPla targets and writes one column group of condition cells per target into
' the parallel SteuStreck_* arrays, at the shared cursor StX/StY. It then adds bands for the
' priority, target, node and switch symbols. When GBS_Gewuenscht is set it also lays out start and
' target loops and one column per GBS switch route, and pairs the recorded exit and entry cells
' through P46_SprungTabelleVerwalten. Condition rows repeat one order: a P4xxx layout helper runs,
' the Bed cells at the cursor are filled, then P95_SteuStreckXErhoehen or P96_SteuStreckYErhoehen
' advances. AdrHoechsteX_InSteu and AdrHoechsteY_InSteu track the furthest cursor values and
' become the published grid size at the end.
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports System.Timers

Partial Public Class Form33
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Entry point of the layout pass. It reads the DiPla_*, GBS_WeiStra_*, Kno_* and Wei_* tables
  ''' and the shared counters, and writes the grid cells and many recorded coordinates into shared
  ''' fields. It returns early whenever KzFehler is found set after a column step or a numbering
  ''' call.
  ''' </summary>
  Private Sub P25_SteuerStreckeDefinieren()
    '================================================================
    'SteuerStrecke bezogen auf Gleisplan löschen     '
    P29_PrioKonfliktFeststellen()
    ' The published grid size starts at 1 by 1 and the cursor starts at the origin. The real size
    ' is assigned only at the very end, so any early Exit Sub leaves these starting values in
    ' place.
    SteuStr_X_High = 1
    SteuStr_Y_High = 1
    StX = 0
    StY = 0
    P95_SteuStreckXErhoehen(1, 0)
    '==================================================================
    'zu belegende Stellen auf dem Steuerbildschrim werden benötigt
    '==================================================================
    Dim AnzGBSBedSchritte As Byte         'Anzahl Schritte aller GBS-Bedingungen
    ' Most of these locals are Byte, so every row, column or count stored in them must stay within
    ' 0 to 255; a larger value raises an overflow at assignment.
    Dim AnzGBSBed As Byte                 'Anzahl Schritte der Bedingungen einer Weichenstraße
    Dim StraDimDiff As Byte
    Dim SteuXZiel As Byte
    Dim SchrittResSave As Byte
    Dim SchleifeDim As Byte
    Dim i As Short
    Dim j As Short
    Dim KZ_GBSZiel1 As Boolean
    Dim KZ_SignalErst As Boolean
    Dim KZ_GBSSignal As Boolean
    Dim KZ_GBS_End As Boolean
    Dim LetzteStartZeile As Byte
    Dim LetzteZielZeile As Byte
    Dim AnzHorizweiSchr As Byte
    Dim SteuXZuo As Byte
    Dim SteuYStart As Byte
    Dim k1 As Short
    Dim StartNr As Byte
    Dim WegNr As Short
    Dim z As Byte
    Dim ZielNr As Byte
    Dim YZweitwegschaltung As Byte
    Dim AltZielNr As Byte
    ' The check sits after the first column step, so an error raised there or by
    ' P29_PrioKonfliktFeststellen stops the pass before any rows are reserved.
    If KzFehler Then Exit Sub
    ' Ten rows are reserved for the input block, and AdrHoechsteY_InSteu starts at the same
    ' height, so the final grid is never reported shorter than that.
    P96_SteuStreckYErhoehen(10)
    AdrHoechsteY_InSteu = 10
    ' Without GBS only the plain input block is laid out. With GBS the input block is followed by
    ' a set of offsets from the current cursor that locate the entry and exit cells of the
    ' switch-route part.
    If GBS_Gewuenscht = False Then
      P4000A_SteuerkreisEingang_OhneGBS()
    Else
      P4000B_SteuerkreisEingang_MitGBS()
      'Vormerkung für freie Aktualisierung GZMS/GSRS und Startschleifenausgang/GZMS(Anfang)
      Aus_Auto_GSMS_X = 13
      Aus_Auto_GSMS_Y = 5
      Ein_Auto_GSMS_X = 5
      Ein_Auto_GSMS_Y = 9
      '**** Nur für Weichenstraßen ****************
      GBSSchaEinGleis_X = StX + 11
      GBSSchaEinGleis_Y = StY
      GBSWeicheEin_X = StX + 12
      GBSWeicheEin_Y = StY
      GBSSchaSynEinGleis_X = StX + 12
      GBSSchaSynEinGleis_Y = StY + 1
      GBSWeicheSynEin_X = StX + 12
      GBSWeicheSynEin_Y = StY + 3
      GBSSchaSynAusGleis_X = StX + 4
      GBSSchaSynAusGleis_Y = StY + 8
      GBSWeicheSynAus_X = StX + 2
      GBSWeicheSynAus_Y = StY + 8
      GBSSchaStaAusGleis_X = StX + 1
      GBSSchaStaAusGleis_Y = StY + 8
      '****************************************

      'in symbolisches Schaltbild soll Taste 11 gesetzt werden
      'dort werden alle Eintage in das symbolisches Schaltbild verwaltet
      SteuStreck_Typ(StX + 11, StY) = "G"
      SteuStreck_BedArt(StX + 11, StY) = "E"
      SteuStreck_BedValue1(StX + 11, StY) = 0
      SteuStreck_BedValue2(StX + 11, StY) = 0
      SteuStreck_BedRicht(StX + 11, StY) = "N"
      SteuStreck_BedGrust(StX + 11, StY) = "N"
      SteuStreck_OhneNaba(StX + 11, StY) = "N"
    End If
    'Freimeldeabschnitt Start definieren
    P95_SteuStreckXErhoehen(14, 0)
    If KzFehler Then Exit Sub
    ' These start, automatic and reset cells are fixed positions, independent of the cursor.
    StartSig_X = 1
    StartSig_Y = 7

    'Freimeldeabschnitt Automatisch definieren
    Ein_Auto_Auto_X = 1
    Ein_Auto_Auto_Y = 10
    'Tasten in Schaltbild Y
    Reset_X = 2
    Reset_Y = 2

    '===================================================================
    '1. Zuordnung   Für jedes Ziel eine Spalte im Symbolischen Schaltbild
    '===================================================================
    z = 0
    Do
      '1.1 Steuerstrecke bezogen auf Gleisplan  wird für die Analyse eingeschaltet     '
      '   -------------------------------------------------------------------
      AnzHorizweiSchr = 0
      AnzHoriZwiSchritte = 0
      ' The branch below depends on AnzZieleInDerDA as it stands after
      ' P61_ErmittelnAnzahlZiele(z). Zero means no alternative targets, so the second-way or
      ' single-way path follows; any other value builds the alternative-target group.
      P61_ErmittelnAnzahlZiele(z)
      '1.2 Test ob FS nach Festlegung StreckenZiele zur Konfliktanalyse kommt
      If AnzZieleInDerDA = 0 Then
        'Für Aktualisierung  Behelf , wenn Alternativziel identisch mit Bisherigem Ziel (Konfliktanalyse)
        KzGemKnotenKonflikt = False
        KzGemWeichenKonflikt = False
        KzGemPassZieKonflikt = False
      Else
        '===================================================================
        '2.   Zielanmeldung
        '     2.1 Alternativer Anteil
        '         - gemeinsamer Anteil
        '         - Anmeldung beim letzen Alternativweg ablegen(pro Alternativziel)
        '
        AnzHoriZwiSchritte = (AnzZieleInDerDA - 1) * 4 + 3  'Anzahl Schritte zwischen Anmeldung und Schalten
        '====================================================================
        '2.2  Gemeinsamer Anteil und Alternativer Anteil Anmeldung
        '     GemeinsamerANteil - für alle Fahrwege
        '                         Prioritäts-Bedingung
        '                         Zielkonflikt-Bedingung
        P26_GemeinsameZielKonflikteFeststellen(z)
        P4201_AltZiele_Anmeldung(AnzHoriZwiSchritte)
        ' Registration cell: kind A carries the target index z with BedGrust F. Condition rows use
        ' direction Y with ground state A, and the switch rows of kind G use N for both.
        SteuStreck_BedArt(StX, StY) = "A"
        SteuStreck_BedValue1(StX, StY) = z
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "N"
        SteuStreck_BedGrust(StX, StY) = "F"
        P96_SteuStreckYErhoehen(1)
        ' The priority row is added only when priority handling is on in PlanEx_Main and this
        ' target is not itself a priority target; priority targets get their Q rows in the
        ' separate priority column further on.
        If PlanEx_Main.KzPrio Then
          If DiPla_Prioritaet(z) = False Then
            P4203_AltZiele_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
            SteuStreck_BedArt(StX, StY) = "P"
            SteuStreck_BedValue1(StX, StY) = 0
            SteuStreck_BedValue2(StX, StY) = 0
            SteuStreck_BedRicht(StX, StY) = "N"
            SteuStreck_BedGrust(StX, StY) = "F"
            P96_SteuStreckYErhoehen(2)
          End If
        End If
        'Alternativziele und Zweitweg zusammen sind nicht möglich
        If DiPla_ZweitWeg(z) Then GoTo Fehlerbeh2
        'gemeinsame Knotenkonflikte
        If KzGemKnotenKonflikt Then
          For i = 0 To DiPla_DimGemKnoten
            If DiPla_GemKnotenKonflikte(z, i) Then
              P4203_AltZiele_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
              SteuStreck_BedArt(StX, StY) = "K"
              SteuStreck_BedValue1(StX, StY) = DiPla_GemKnotenKonflikte(z, i)
              SteuStreck_BedValue2(StX, StY) = 0
              SteuStreck_BedRicht(StX, StY) = "Y"
              SteuStreck_BedGrust(StX, StY) = "A"
              P96_SteuStreckYErhoehen(2)
            End If
          Next i
        End If
        'gemeinsame Weichenkonflikte
        If KzGemWeichenKonflikt Then
          For i = 0 To DiPla_DimGemWeichen
            If DiPla_GemWeichenKonflikte(z, i) Then
              P4203_AltZiele_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
              SteuStreck_BedArt(StX, StY) = "W"
              SteuStreck_BedValue1(StX, StY) = DiPla_GemWeichenKonflikte(z, i)
              SteuStreck_BedValue2(StX, StY) = 0
              SteuStreck_BedRicht(StX, StY) = "Y"
              SteuStreck_BedGrust(StX, StY) = "A"
              P96_SteuStreckYErhoehen(2)
            End If
          Next i
        End If
        'gemeinsame PasseerWeichekonflikte
        If KzGemPassZieKonflikt Then
          For i = 0 To DiPla_DimGemPassZie
            If DiPla_GemPassZieKonflikte(z, i) Then
              P4203_AltZiele_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
              SteuStreck_BedArt(StX, StY) = "V"
              SteuStreck_BedValue1(StX, StY) = DiPla_GemPassZieKonflikte(z, i)
              SteuStreck_BedValue2(StX, StY) = 0
              SteuStreck_BedRicht(StX, StY) = "Y"
              SteuStreck_BedGrust(StX, StY) = "A"
              P96_SteuStreckYErhoehen(2)
            End If
          Next i
        End If
        'Erstes Ziel
        SteuYStart = StY + 1
        ' The start piece is O when the first target has no conflicts of its own and M when
        ' conflict pieces follow. AnzKonflikteProZiel is indexed by alternative number (0 for the
        ' first target), not by z.
        If AnzKonflikteProZiel(0) = 0 Then
          P4204_AltZiele_ErstwegBedingung_Start_Und_UebergangZumZAltZiel(AnzHoriZwiSchritte, "O")
        Else
          P4204_AltZiele_ErstwegBedingung_Start_Und_UebergangZumZAltZiel(AnzHoriZwiSchritte, "M")
        End If
        ' The target cell stores DiPla_ZielGleise(z, 0). Its BedGrust is written one row lower, at
        ' StY + 1, whereas the conflict rows write it in their own row.
        SteuStreck_BedArt(StX, StY) = "Z"
        SteuStreck_BedValue1(StX, StY) = DiPla_ZielGleise(z, 0)
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "Y"
        SteuStreck_BedGrust(StX, StY + 1) = "A"
        P96_SteuStreckYErhoehen(2)
        ' j counts the conflict rows already written across all three kinds, so the last row,
        ' whatever its kind, gets the end piece. Example: with AnzKonflikteProZiel(0) = 3, one
        ' node and two switches give middle, middle, end.
        If AnzKonflikteProZiel(0) <> 0 Then
          j = 1
          For i = 0 To DiPla_DimKnoten
            If DiPla_KonfliktKnoten(z, 0, i) Then
              If j < AnzKonflikteProZiel(0) Then
                P4209_AltZiele_ErstZielBedingung_Mitte()
              Else
                P4210_AltZiele_ErstZielBedingung_Ende()
              End If
              SteuStreck_BedArt(StX, StY) = "K"
              SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktKnoten(z, 0, i)
              SteuStreck_BedValue2(StX, StY) = 0
              SteuStreck_BedRicht(StX, StY) = "Y"
              SteuStreck_BedGrust(StX, StY) = "A"
              P96_SteuStreckYErhoehen(2)
              j = j + 1
            End If
          Next i
          For i = 0 To DiPla_DimWeichen
            If DiPla_KonfliktWeichen(z, 0, i) Then
              If j < AnzKonflikteProZiel(0) Then
                P4209_AltZiele_ErstZielBedingung_Mitte()
              Else
                P4210_AltZiele_ErstZielBedingung_Ende()
              End If
              SteuStreck_BedArt(StX, StY) = "W"
              SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktWeichen(z, 0, i)
              SteuStreck_BedValue2(StX, StY) = 0
              SteuStreck_BedRicht(StX, StY) = "Y"
              SteuStreck_BedGrust(StX, StY) = "A"
              P96_SteuStreckYErhoehen(2)
              j = j + 1
            End If
          Next i
          For i = 0 To DiPla_DimPassZie
            If DiPla_KonfliktPassZie(z, 0, i) Then
              If j < AnzKonflikteProZiel(0) Then
                P4209_AltZiele_ErstZielBedingung_Mitte()
              Else
                P4210_AltZiele_ErstZielBedingung_Ende()
              End If
              SteuStreck_BedArt(StX, StY) = "V"
              SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktPassZie(z, 0, i)
              SteuStreck_BedValue2(StX, StY) = 0
              SteuStreck_BedRicht(StX, StY) = "Y"
              SteuStreck_BedGrust(StX, StY) = "A"
              P96_SteuStreckYErhoehen(2)
              j = j + 1
            End If
          Next i
        End If
        ' This G row stores z with BedValue2 = 0 for the first target; the alternative switch rows
        ' below put their alternative number in BedValue2 instead.
        P4211_AltZiele_ErstZiel_Schalt()
        SteuStreck_BedArt(StX, StY) = "G"
        SteuStreck_BedValue1(StX, StY) = z
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "N"
        SteuStreck_BedGrust(StX, StY) = "N"
        P96_SteuStreckYErhoehen(2)
        ' Three extra columns are claimed for this group when Weiterz moves to the next target.
        AnzHorizweiSchr = AnzHorizweiSchr + 3
        SteuXZuo = StX
        ' The row high-water mark is raised after each finished column so the final grid covers
        ' the tallest one.
        If StY > AdrHoechsteY_InSteu Then
          AdrHoechsteY_InSteu = StY
        End If
        'Alternativziele
        AltZielNr = 1
        Do
          j = 1
          If AltZielNr = 1 Then
            P95_SteuStreckXErhoehen(3, z)
          Else
            P95_SteuStreckXErhoehen(4, z)
          End If
          If KzFehler Then Exit Sub
          ' Every alternative column restarts at SteuYStart, so its rows sit level with the first
          ' target's conditions.
          StY = SteuYStart
          ' The last alternative gets the end piece and every earlier one gets the middle piece.
          If AnzZieleInDerDA = AltZielNr Then
            P4206_AltZiele_AlternativZiel_Ende()
          Else
            P4205_AltZiele_AlternativZiel_Mitte()
          End If
          ' The target cell sits at StX, but its conditions and switch go to StX + 1. Direction X
          ' with ground state F in the neighbour cell differs from the Y/A pattern used for the
          ' first target.
          SteuStreck_BedArt(StX, StY) = "Z"
          SteuStreck_BedValue1(StX, StY) = DiPla_ZielGleise(z, AltZielNr)
          SteuStreck_BedValue2(StX, StY) = AltZielNr
          SteuStreck_BedRicht(StX, StY) = "X"
          SteuStreck_BedGrust(StX + 1, StY) = "F"
          P96_SteuStreckYErhoehen(1)
          For i = 0 To DiPla_DimKnoten
            If DiPla_KonfliktKnoten(z, AltZielNr, i) Then
              ' In the last alternative every conflict uses P4207_AltZiele_AltZiel_Bedingung. In
              ' earlier alternatives, j compared with AnzKonflikteProZiel(AltZielNr) picks the
              ' middle or end piece, as for the first target.
              If AnzZieleInDerDA = AltZielNr Then
                P4207_AltZiele_AltZiel_Bedingung()
              Else
                If j < AnzKonflikteProZiel(AltZielNr) Then
                  P4213_AltZiele_Mittlere_BedMitte()
                Else
                  P4214_AltZiele_Mittlere_BedEnde()
                End If
              End If
              SteuStreck_BedArt(StX + 1, StY) = "K"
              SteuStreck_BedValue1(StX + 1, StY) = DiPla_KonfliktKnoten(z, AltZielNr, i)
              SteuStreck_BedValue2(StX + 1, StY) = 0
              SteuStreck_BedRicht(StX + 1, StY) = "Y"
              SteuStreck_BedGrust(StX + 1, StY) = "A"
              P96_SteuStreckYErhoehen(2)
              j = j + 1
            End If
          Next i
          For i = 0 To DiPla_DimWeichen
            If DiPla_KonfliktWeichen(z, AltZielNr, i) Then
              If AnzZieleInDerDA = AltZielNr Then
                P4207_AltZiele_AltZiel_Bedingung()
              Else
                If j < AnzKonflikteProZiel(AltZielNr) Then
                  P4213_AltZiele_Mittlere_BedMitte()
                Else
                  P4214_AltZiele_Mittlere_BedEnde()
                End If
              End If
              SteuStreck_BedArt(StX + 1, StY) = "W"
              SteuStreck_BedValue1(StX + 1, StY) = DiPla_KonfliktWeichen(z, AltZielNr, i)
              SteuStreck_BedValue2(StX + 1, StY) = 0
              SteuStreck_BedRicht(StX + 1, StY) = "Y"
              SteuStreck_BedGrust(StX + 1, StY) = "A"
              P96_SteuStreckYErhoehen(2)
              j = j + 1
            End If
          Next i
          For i = 0 To DiPla_DimPassZie
            If DiPla_KonfliktPassZie(z, AltZielNr, i) Then
              If AnzZieleInDerDA = AltZielNr Then
                P4207_AltZiele_AltZiel_Bedingung()
              Else
                If j < AnzKonflikteProZiel(AltZielNr) Then
                  P4213_AltZiele_Mittlere_BedMitte()
                Else
                  P4214_AltZiele_Mittlere_BedEnde()
                End If
              End If
              SteuStreck_BedArt(StX + 1, StY) = "V"
              SteuStreck_BedValue1(StX + 1, StY) = DiPla_KonfliktPassZie(z, AltZielNr, i)
              SteuStreck_BedValue2(StX + 1, StY) = 0
              SteuStreck_BedRicht(StX + 1, StY) = "Y"
              SteuStreck_BedGrust(StX + 1, StY) = "A"
              P96_SteuStreckYErhoehen(2)
              j = j + 1
            End If
          Next i
          ' BedValue2 holds the alternative number, so the G cells of one target differ only in
          ' that field.
          P4212_AltZiele_AbZweiteZiel_Schalt()
          SteuStreck_BedArt(StX + 1, StY) = "G"
          SteuStreck_BedValue1(StX + 1, StY) = z
          SteuStreck_BedValue2(StX + 1, StY) = AltZielNr
          SteuStreck_BedRicht(StX + 1, StY) = "N"
          SteuStreck_BedGrust(StX + 1, StY) = "N"
          P96_SteuStreckYErhoehen(2)
          If StY > AdrHoechsteY_InSteu Then
            AdrHoechsteY_InSteu = StY
          End If
          AltZielNr = AltZielNr + 1
        Loop Until AltZielNr > AnzZieleInDerDA
        ' The alternative group is complete; jumping to Weiterz skips both the second-way path and
        ' the single-way path.
        GoTo Weiterz
      End If
      '   -------------------------------------------------------------------
      '================================================================
      '2.4 Zweitweg anmelden
      If DiPla_ZweitWeg(z) Then

        ' KzZweitwegRelevant is read right after P28_ErmObZweitwegRelevant(z). When it is false
        ' the second way is dropped, an error is reported, and the target is then built below as a
        ' single-way column.
        P28_ErmObZweitwegRelevant(z)
        If KzZweitwegRelevant = False Then
          'Fehler    kein Zweitweg verfügbar
          DiPla_ZweitWeg(z) = False
          For i = 0 To DiPla_DimWeg
            If DiPla_Weg_X(z, 0, i) = 128 Then
              DiPla_Weg_X(z, 0, i + 1) = 255
              Exit For
            End If
          Next i
          ' The report carries H-F33-P2508 and the one-based target number. This code does not set
          ' KzFehler, and the single-way column below is still built.
          Call P98_FehlerBehandlungGrundstellen()
          Fehl_Art = "H"
          Fehl_Code = "H-F33-P2508"
          Fehl_Inserts(0) = CStr(z + 1)
          Fehl_Detail = True
          Call P99_FehlerBehandlung()
          Refresh()
        Else
          '=============================================================================
          P62_ErmittelnAnzahlZielkonflikte(z, 0)     'Für Ersten Zweitwegbedingung
          P63_ErmAnzahlHorizontZwiSchriBeiZweitweg()
          AnzHorizweiSchr = AnzHorizweiSchr + 3 + AnzHoriZwiSchritte
          'Zweitweg Anmeldung ermitteln
          '       Anmeldungen ablegen
          '       Prioritäts-Bedingung
          '       Bed aller Zielkonflikte mit anderen Zielen(Haltfall und JZiel)
          P4101_Zweitweg_Anmeldung(AnzHoriZwiSchritte)
          SteuStreck_BedArt(StX, StY) = "A"
          SteuStreck_BedValue1(StX, StY) = z
          SteuStreck_BedValue2(StX, StY) = 0
          SteuStreck_BedRicht(StX, StY) = "N"
          SteuStreck_BedGrust(StX, StY) = "F"
          P96_SteuStreckYErhoehen(1)
          ' The same priority rule applies as for alternatives: the row is added only when
          ' priority is on and z is not a priority target.
          If PlanEx_Main.KzPrio Then
            '2. weite Position Prioritätsbedingung
            If DiPla_Prioritaet(z) = False Then
              P4103_Zweitweg_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
              SteuStreck_BedArt(StX, StY) = "P"
              SteuStreck_BedValue1(StX, StY) = 0
              SteuStreck_BedValue2(StX, StY) = 0
              SteuStreck_BedRicht(StX, StY) = "N"
              SteuStreck_BedGrust(StX, StY) = "F"
              P96_SteuStreckYErhoehen(2)
            End If
          End If

          'weitere Zielkonflikte weitere GrundkonfliktFehlendeSignalgruppen
          P4103_Zweitweg_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
          SteuStreck_BedArt(StX, StY) = "Z"
          SteuStreck_BedValue1(StX, StY) = DiPla_ZielGleise(z, 0)
          SteuStreck_BedValue2(StX, StY) = 0
          SteuStreck_BedRicht(StX, StY) = "Y"
          SteuStreck_BedGrust(StX, StY + 1) = "A"
          P96_SteuStreckYErhoehen(2)

          ' Common conflicts of the first path are listed only when AnzBedGem is nonzero; they
          ' come from the same DiPla_Konflikt arrays that the single-way path uses.
          If AnzBedGem <> 0 Then
            'Knotenkonfliktanmeldung
            For i = 0 To DiPla_DimKnoten
              If DiPla_KonfliktKnoten(z, 0, i) Then
                P4103_Zweitweg_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
                SteuStreck_BedArt(StX, StY) = "K"
                SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktKnoten(z, 0, i)
                SteuStreck_BedValue2(StX, StY) = 0
                SteuStreck_BedRicht(StX, StY) = "Y"
                SteuStreck_BedGrust(StX, StY) = "A"
                P96_SteuStreckYErhoehen(2)
              End If
            Next i
            'Weichenkonfliktanmeldung
            For i = 0 To DiPla_DimWeichen
              If DiPla_KonfliktWeichen(z, 0, i) Then
                P4103_Zweitweg_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
                SteuStreck_BedArt(StX, StY) = "W"
                SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktWeichen(z, 0, i)
                SteuStreck_BedValue2(StX, StY) = 0
                SteuStreck_BedRicht(StX, StY) = "Y"
                SteuStreck_BedGrust(StX, StY) = "A"
                P96_SteuStreckYErhoehen(2)
              End If
            Next i
            'PasseerWeicheKonfliktanmeldung
            For i = 0 To DiPla_DimPassZie
              If DiPla_KonfliktPassZie(z, 0, i) Then
                P4103_Zweitweg_Gemeinsame_Bedingung(AnzHoriZwiSchritte)
                SteuStreck_BedArt(StX, StY) = "V"
                SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktPassZie(z, 0, i)
                SteuStreck_BedValue2(StX, StY) = 0
                SteuStreck_BedRicht(StX, StY) = "Y"
                SteuStreck_BedGrust(StX, StY) = "A"
                P96_SteuStreckYErhoehen(2)
              End If
            Next i
          End If
          'Bedingungen des Erstweges
          SteuYStart = StY
          j = 1
          ' With exactly one first-way condition, every row uses the start piece with O. Otherwise
          ' j picks the piece: row 1 gets the start with M, row AnzBedWeg1 gets the end piece, and
          ' the others get the middle piece. Example: AnzBedWeg1 = 3 gives start, middle, end.
          Select Case AnzBedWeg1
            Case 1
              For i = 0 To DiPla_DimKnoWeg1
                If DiPla_KonfliktKnoWeg1(z, 0, i) Then
                  P4105_Zweitweg_ErstwegBedingung_Start_Und_UebergangZumZweitweg("O")
                  SteuStreck_BedArt(StX, StY) = "K"
                  SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktKnoWeg1(z, 0, i)
                  SteuStreck_BedValue2(StX, StY) = 0
                  SteuStreck_BedRicht(StX, StY) = "Y"
                  SteuStreck_BedGrust(StX, StY) = "A"
                  P96_SteuStreckYErhoehen(2)
                End If
              Next i
              For i = 0 To DiPla_DimWeichWeg1
                If DiPla_KonfliktWeichWeg1(z, 0, i) Then
                  P4105_Zweitweg_ErstwegBedingung_Start_Und_UebergangZumZweitweg("O")
                  SteuStreck_BedArt(StX, StY) = "W"
                  SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktWeichWeg1(z, 0, i)
                  SteuStreck_BedValue2(StX, StY) = 0
                  SteuStreck_BedRicht(StX, StY) = "Y"
                  SteuStreck_BedGrust(StX, StY) = "A"
                  P96_SteuStreckYErhoehen(2)
                End If
              Next i
              For i = 0 To DiPla_DimPassZieWeg1
                If DiPla_KonfliktPassZieWeg1(z, 0, i) Then
                  P4105_Zweitweg_ErstwegBedingung_Start_Und_UebergangZumZweitweg("O")
                  SteuStreck_BedArt(StX, StY) = "V"
                  SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktPassZieWeg1(z, 0, i)
                  SteuStreck_BedValue2(StX, StY) = 0
                  SteuStreck_BedRicht(StX, StY) = "Y"
                  SteuStreck_BedGrust(StX, StY) = "A"
                  P96_SteuStreckYErhoehen(2)
                End If
              Next i
            Case Else
              For i = 0 To DiPla_DimKnoWeg1
                If DiPla_KonfliktKnoWeg1(z, 0, i) Then
                  Select Case j
                    Case 1
                      P4105_Zweitweg_ErstwegBedingung_Start_Und_UebergangZumZweitweg("M")
                    Case AnzBedWeg1
                      P4110_Zweitweg_ErstwegBedingung_Ende()
                    Case Else
                      P4109_Zweitweg_ErstwegBedingung_Mitte()
                  End Select
                  SteuStreck_BedArt(StX, StY) = "K"
                  SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktKnoWeg1(z, 0, i)
                  SteuStreck_BedValue2(StX, StY) = 0
                  SteuStreck_BedRicht(StX, StY) = "Y"
                  SteuStreck_BedGrust(StX, StY) = "A"
                  P96_SteuStreckYErhoehen(2)
                  j = j + 1
                End If
              Next i
              For i = 0 To DiPla_DimWeichWeg1
                If DiPla_KonfliktWeichWeg1(z, 0, i) Then
                  Select Case j
                    Case 1
                      P4105_Zweitweg_ErstwegBedingung_Start_Und_UebergangZumZweitweg("M")
                    Case AnzBedWeg1
                      P4110_Zweitweg_ErstwegBedingung_Ende()
                    Case Else
                      P4109_Zweitweg_ErstwegBedingung_Mitte()
                  End Select
                  SteuStreck_BedArt(StX, StY) = "W"
                  SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktWeichWeg1(z, 0, i)
                  SteuStreck_BedValue2(StX, StY) = 0
                  SteuStreck_BedRicht(StX, StY) = "Y"
                  SteuStreck_BedGrust(StX, StY) = "A"
                  P96_SteuStreckYErhoehen(2)
                  j = j + 1
                End If
              Next i
              For i = 0 To DiPla_DimPassZieWeg1
                If DiPla_KonfliktPassZieWeg1(z, 0, i) Then
                  Select Case j
                    Case 1
                      P4105_Zweitweg_ErstwegBedingung_Start_Und_UebergangZumZweitweg("M")
                    Case AnzBedWeg1
                      P4110_Zweitweg_ErstwegBedingung_Ende()
                    Case Else
                      P4109_Zweitweg_ErstwegBedingung_Mitte()
                  End Select
                  SteuStreck_BedArt(StX, StY) = "V"
                  SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktPassZieWeg1(z, 0, i)
                  SteuStreck_BedValue2(StX, StY) = 0
                  SteuStreck_BedRicht(StX, StY) = "Y"
                  SteuStreck_BedGrust(StX, StY) = "A"
                  P96_SteuStreckYErhoehen(2)
                  j = j + 1
                End If
              Next i
          End Select
          'Erstweg schalten
          P4111_Zweitweg_Erstweg_Schalt()
          SteuStreck_BedArt(StX, StY) = "G"
          SteuStreck_BedValue1(StX, StY) = z
          SteuStreck_BedValue2(StX, StY) = 0
          SteuStreck_BedRicht(StX, StY) = "N"
          SteuStreck_BedGrust(StX, StY) = "N"
          P96_SteuStreckYErhoehen(2)
          If StY > AdrHoechsteY_InSteu Then
            AdrHoechsteY_InSteu = StY
          End If

          ' Second-way rows start one row below SteuYStart and sit in columns StX + 3 and StX + 4,
          ' beside the first-way column.
          StY = SteuYStart + 1 'im Steuerbild den Level des Ersten Zweitweges
          ' With no second-way conditions, only a switch cell at StX + 3 is added and the group
          ' ends.
          If AnzBedWeg2 = 0 Then
            'nur 1. Weg im Steuerbild aufnehmen
            P4104_Zweitweg_SchaltOhneZweitwegBedingung()
            SteuStreck_BedArt(StX + 3, StY) = "G"
            SteuStreck_BedValue1(StX + 3, StY) = z
            SteuStreck_BedValue2(StX + 3, StY) = 0
            SteuStreck_BedRicht(StX + 3, StY) = "N"
            SteuStreck_BedGrust(StX + 3, StY) = "N"
            P96_SteuStreckYErhoehen(2)
            GoTo Weiterz
          Else
            'Erste und Mittelbedingung Zweitwegerstweg
            j = 1
            ' The first second-way condition goes to StX + 3, with direction X, ground state F and
            ' a one-row step. Each following condition goes to StX + 4, with Y, A and a two-row
            ' step. Because j runs across all three kinds, only the very first row of any kind
            ' takes the StX + 3 form.
            For i = 0 To DiPla_DimKnoWeg2
              If DiPla_KonfliktKnoWeg2(z, 0, i) Then
                Select Case j
                  Case 1
                    'Erste Zweitwegzielbedingung eintragen
                    P4106_Zweitweg_Erste_ZweitwegBedingung()
                    SteuStreck_BedRicht(StX + 3, StY) = "X"
                    SteuStreck_BedGrust(StX + 3, StY) = "F"
                    SteuStreck_BedArt(StX + 3, StY) = "K"
                    SteuStreck_BedValue1(StX + 3, StY) = DiPla_KonfliktKnoWeg2(z, 0, i)
                    SteuStreck_BedValue2(StX + 3, StY) = 0
                    P96_SteuStreckYErhoehen(1)
                  Case Else
                    P4107_Zweitweg_AbZweite_ZweitwegBedingung()
                    SteuStreck_BedRicht(StX + 4, StY) = "Y"
                    SteuStreck_BedGrust(StX + 4, StY) = "A"
                    SteuStreck_BedArt(StX + 4, StY) = "K"
                    SteuStreck_BedValue1(StX + 4, StY) = DiPla_KonfliktKnoWeg2(z, 0, i)
                    SteuStreck_BedValue2(StX + 4, StY) = 0
                    P96_SteuStreckYErhoehen(2)
                End Select
                j = j + 1
              End If
            Next i
            For i = 0 To DiPla_DimWeichWeg2
              If DiPla_KonfliktWeichWeg2(z, 0, i) Then
                Select Case j
                  Case 1
                    'Erste Zweitwegzielbedingung eintragen
                    P4106_Zweitweg_Erste_ZweitwegBedingung()
                    SteuStreck_BedRicht(StX + 3, StY) = "X"
                    SteuStreck_BedGrust(StX + 3, StY) = "F"
                    SteuStreck_BedArt(StX + 3, StY) = "W"
                    SteuStreck_BedValue1(StX + 3, StY) = DiPla_KonfliktWeichWeg2(z, 0, i)
                    SteuStreck_BedValue2(StX + 3, StY) = 0
                    P96_SteuStreckYErhoehen(1)
                  Case Else
                    P4107_Zweitweg_AbZweite_ZweitwegBedingung()
                    SteuStreck_BedRicht(StX + 4, StY) = "Y"
                    SteuStreck_BedGrust(StX + 4, StY) = "A"
                    SteuStreck_BedArt(StX + 4, StY) = "W"
                    SteuStreck_BedValue1(StX + 4, StY) = DiPla_KonfliktWeichWeg2(z, 0, i)
                    SteuStreck_BedValue2(StX + 4, StY) = 0
                    P96_SteuStreckYErhoehen(2)
                End Select
                j = j + 1
              End If
            Next i
            For i = 0 To DiPla_DimPassZieWeg2
              If DiPla_KonfliktPassZieWeg2(z, 0, i) Then
                Select Case j
                  Case 1
                    'Erste Zweitwegzielbedingung eintragen
                    P4106_Zweitweg_Erste_ZweitwegBedingung()
                    SteuStreck_BedRicht(StX + 3, StY) = "X"
                    SteuStreck_BedGrust(StX + 3, StY) = "F"
                    SteuStreck_BedArt(StX + 3, StY) = "V"
                    SteuStreck_BedValue1(StX + 3, StY) = DiPla_KonfliktPassZieWeg2(z, 0, i)
                    SteuStreck_BedValue2(StX + 3, StY) = 0
                    P96_SteuStreckYErhoehen(1)
                  Case Else
                    P4107_Zweitweg_AbZweite_ZweitwegBedingung()
                    SteuStreck_BedRicht(StX + 4, StY) = "Y"
                    SteuStreck_BedGrust(StX + 4, StY) = "A"
                    SteuStreck_BedArt(StX + 4, StY) = "V"
                    SteuStreck_BedValue1(StX + 4, StY) = DiPla_KonfliktPassZieWeg2(z, 0, i)
                    SteuStreck_BedValue2(StX + 4, StY) = 0
                    P96_SteuStreckYErhoehen(2)
                End Select
                j = j + 1
              End If
            Next i
            'Zweitweg zweitweg schalten
            P4108_Zweitweg_Zweitweg_Schalt()
            SteuStreck_BedArt(StX + 4, StY) = "G"
            SteuStreck_BedValue1(StX + 4, StY) = z
            SteuStreck_BedValue2(StX + 4, StY) = 9 'Kennzeichnung Zweitwegschaltung für Matrixtestausgabe
            SteuStreck_BedRicht(StX + 4, StY) = "N"
            SteuStreck_BedGrust(StX + 4, StY) = "N"
            P96_SteuStreckYErhoehen(2)
            ' The row reached after the second-way switch raises the high-water mark if it is the
            ' tallest so far.
            YZweitwegschaltung = StY
            If YZweitwegschaltung > AdrHoechsteY_InSteu Then
              AdrHoechsteY_InSteu = YZweitwegschaltung
            End If
            GoTo Weiterz
          End If
        End If
      End If
      'Kein Zweitweg vorhanden
      P4001_Anmeldung()
      SteuStreck_BedArt(StX, StY) = "A"
      SteuStreck_BedValue1(StX, StY) = z
      SteuStreck_BedValue2(StX, StY) = 0
      SteuStreck_BedRicht(StX, StY) = "N"
      SteuStreck_BedGrust(StX, StY) = "F"
      P96_SteuStreckYErhoehen(1)
      '2.3 PrioriätsBedingung, für jedes Ziel muss mindestens eine Signalgruppe gruen werden
      '                   --------------------------------------------------
      If PlanEx_Main.KzPrio Then
        If DiPla_Prioritaet(z) = False Then
          P4003_Bedingung()
          SteuStreck_BedArt(StX, StY) = "P"
          SteuStreck_BedValue1(StX, StY) = 0
          SteuStreck_BedValue2(StX, StY) = 0
          SteuStreck_BedRicht(StX, StY) = "N"
          SteuStreck_BedGrust(StX, StY) = "F"
          P96_SteuStreckYErhoehen(2)
        End If
      End If

      '2.4 weitere Zielkonflikte weitere GrundkonfliktFehlendeSignalgruppen

      'ZielhauptGrundkonfliktGBS
      P4003_Bedingung()
      SteuStreck_BedArt(StX, StY) = "Z"
      SteuStreck_BedValue1(StX, StY) = DiPla_ZielGleise(z, 0)
      SteuStreck_BedValue2(StX, StY) = 0
      SteuStreck_BedRicht(StX, StY) = "Y"
      SteuStreck_BedGrust(StX, StY + 1) = "A"
      P96_SteuStreckYErhoehen(2)
      ' When DiPla_ZielGleisPlus(z) is set, the second target entry DiPla_ZielGleise(z, 1) becomes
      ' an extra row of kind F. The alternative path uses the same index 1 as its first
      ' alternative.
      If DiPla_ZielGleisPlus(z) Then
        '2 Zielbedingungen vorhanden
        'Test Signal da es bereits geschaltet wurde, z.B. NH-Signal von vorheriger Fahrstrasse
        P4003_Bedingung()
        SteuStreck_BedArt(StX, StY) = "F"
        SteuStreck_BedValue1(StX, StY) = DiPla_ZielGleise(z, 1)
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "Y"
        SteuStreck_BedGrust(StX, StY) = "A"
        P96_SteuStreckYErhoehen(2)
      End If

      '=============================================================================
      'Knotenkonfliktanmeldungm
      For i = 0 To DiPla_DimKnoten
        If DiPla_KonfliktKnoten(z, 0, i) Then
          P4003_Bedingung()
          SteuStreck_BedArt(StX, StY) = "K"
          SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktKnoten(z, 0, i)
          SteuStreck_BedValue2(StX, StY) = 0
          SteuStreck_BedRicht(StX, StY) = "Y"
          SteuStreck_BedGrust(StX, StY) = "A"
          P96_SteuStreckYErhoehen(2)
        End If
      Next i
      'Weichenkonfliktanmeldung
      For i = 0 To DiPla_DimWeichen
        If DiPla_KonfliktWeichen(z, 0, i) Then
          P4003_Bedingung()
          SteuStreck_BedArt(StX, StY) = "W"
          SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktWeichen(z, 0, i)
          SteuStreck_BedValue2(StX, StY) = 0
          SteuStreck_BedRicht(StX, StY) = "Y"
          SteuStreck_BedGrust(StX, StY) = "A"
          P96_SteuStreckYErhoehen(2)
        End If
      Next i
      'PasseerWeicheKonfliktanmeldung
      For i = 0 To DiPla_DimPassZie
        If DiPla_KonfliktPassZie(z, 0, i) Then
          P4003_Bedingung()
          SteuStreck_BedArt(StX, StY) = "V"
          SteuStreck_BedValue1(StX, StY) = DiPla_KonfliktPassZie(z, 0, i)
          SteuStreck_BedValue2(StX, StY) = 0
          SteuStreck_BedRicht(StX, StY) = "Y"
          SteuStreck_BedGrust(StX, StY) = "A"
          P96_SteuStreckYErhoehen(2)
        End If
      Next i
      '2.5 Schalt
      P4004_Schalt()
      SteuStreck_BedArt(StX, StY) = "G"
      SteuStreck_BedValue1(StX, StY) = z
      SteuStreck_BedValue2(StX, StY) = 0
      SteuStreck_BedRicht(StX, StY) = "N"
      SteuStreck_BedGrust(StX, StY) = "N"
      P96_SteuStreckYErhoehen(2)
      If StY > AdrHoechsteY_InSteu Then
        AdrHoechsteY_InSteu = StY
      End If
      ' Single-way groups step 2 columns here and leave AnzHorizweiSchr at 0, so Weiterz adds no
      ' further width for them.
      P95_SteuStreckXErhoehen(2, z)
      If KzFehler Then Exit Sub
      'nächsten Ziel vorbereiten
Weiterz:
      z = z + 1
      If z < DiPla_Index Then
        P95_SteuStreckXErhoehen(AnzHorizweiSchr, z)
        If KzFehler Then Exit Sub
        StY = 1
      Else
        Exit Do
      End If
    Loop
    ' The width of the last group is applied after the loop, because the in-loop step is skipped
    ' on the final pass.
    StY = 1
    P95_SteuStreckXErhoehen(AnzHorizweiSchr, z)
    If KzFehler Then Exit Sub
    '==========================================================================================
    'Prioritätsschaltung
    '=========================================================================================
    SteuStreck_Symbol(StX, StY) = 0
    SteuStreck_Ausrichtung(StX, StY) = 0
    Aus_Auto_Auto_X = StX
    Aus_Auto_Auto_Y = StY
    'Freimeldeabschnitt Automatik, er erhet wieder Einschaltsymbol
    AdrSchaltAuto_X = StX
    AdrSchaltAuto_Y = StY
    If PlanEx_Main.KzPrio Then
      'Prioritätsabfragen der Freimeldeabschnitte
      P95_SteuStreckXErhoehen(1, z)
      If KzFehler Then Exit Sub
      j = 1
      ' The loop reuses z, so afterwards z equals DiPla_Index and is what the following column
      ' steps receive. The first priority target gets the start piece with ground state A, and
      ' each later one gets the middle piece with F.
      For z = 0 To DiPla_Index - 1
        If DiPla_Prioritaet(z) Then
          If j = 1 Then
            P4301_Prio_Anfang()
            SteuStreck_BedGrust(StX, StY) = "A"
          Else
            P4302_Prio_Mitte()
            SteuStreck_BedGrust(StX, StY) = "F"
          End If
          SteuStreck_BedArt(StX, StY) = "Q"
          SteuStreck_BedValue1(StX, StY) = z
          SteuStreck_BedValue2(StX, StY) = 0
          SteuStreck_BedRicht(StX, StY) = "N"
          '2015-10-18 PrioWeiche wird in PriCalc eingestellt, es wird von DiPla-Nr. auf Steuerstrecke-Nr. umgerechnet
          P3206_PrioWeicheEinstellen(z)
          ' PrioWeiche_X and PrioWeiche_Y hold the grid cell of target z's Q row, indexed by DiPla
          ' target, and are filled after P3206_PrioWeicheEinstellen(z) has run.
          PrioWeiche_X(z) = StX
          PrioWeiche_Y(z) = StY
          j = j + 1
          P96_SteuStreckYErhoehen(1)
        End If
      Next
      ' The end piece follows the Q rows. The priority switch symbol sits two rows lower and also
      ' becomes the automatic output position.
      P4304_Prio_Ende()
      'Schaltsymbole
      PriSchaltGleis_X = StX
      PriSchaltGleis_Y = StY
      P96_SteuStreckYErhoehen(2)
      SteuStreck_Symbol(StX, StY) = 1   'Prio schaltsymbol
      SteuStreck_Ausrichtung(StX, StY) = 1
      Aus_Auto_Auto_X = StX
      Aus_Auto_Auto_Y = StY
      P95_SteuStreckXErhoehen(1, z)
      If KzFehler Then Exit Sub
    End If
    '----------------------------------------------------------------------------------------
    If StY > AdrHoechsteY_InSteu Then
      AdrHoechsteY_InSteu = StY
    End If
    If StX > AdrHoechsteX_InSteu Then
      AdrHoechsteX_InSteu = StX
    End If
    StY = AdrHoechsteY_InSteu
    P96_SteuStreckYErhoehen(2)
    StX = 1
    If PlanEx_Main.KzPrio Then
      P4401_LinkeBegrenzung()
      P4403_BasisTeile(1)
      SigSchaltPrio_X = StX + 1
      SigSchaltPrio_Y = StY
      ' The current SteuerGleisZielNr is read before P98_InterneZielNummernVergabe("S") runs.
      ' Every internal number below uses the same read-then-call order, so the two steps must stay
      ' together.
      SigSchaltPrio_Nr = SteuerGleisZielNr
      Call P98_InterneZielNummernVergabe("S")  'interne Steuerungs-Zielnummer vergeben
      If KzFehler Then Exit Sub
      'Schaltsymbole prüfen, wegen Test
      SteuStreck_BedArt(StX + 1, StY) = "S"
      SteuStreck_BedValue1(StX + 1, StY) = SigSchaltPrio_Nr
      SteuStreck_BedValue2(StX + 1, StY) = 0
      SteuStreck_BedRicht(StX + 1, StY) = "N"
      SteuStreck_BedGrust(StX + 1, StY) = "N"
      P95_SteuStreckXErhoehen(1, z)
      If KzFehler Then Exit Sub
      P4402_RechteBegrenzung(1)
      P95_SteuStreckXErhoehen(3, z)
      If KzFehler Then Exit Sub
    End If
    '------------------------------------------------------------------------------------
    '==============================================================================------
    'Zielrelevante Schaltsymbole
    'Rückmeldifunktionen(auch Weichen soweit möglich): Alle Zielrelaven Schaltsymbole werden
    '   verwaltet.
    P64_ErmittelnAnzZieleUndZuteilungZielNummer()
    If KzFehler Then Exit Sub
    ' SteuXZuo keeps the band's left column so the node band and the switch band start from the
    ' same column.
    SteuXZuo = StX
    SigSchaltZiele_X = StX + 1
    SigSchaltZiele_Y = StY
    'StuStopKontakt legen fest auf welche Zielbedingungen per weiche oder Gleisbildstellungen geschaltet wird
    StopSigKontakt_X = StX
    StopSigKontakt_Y = StY
    P4401_LinkeBegrenzung()
    ' ZielRef has 52 slots, from 0 to 51. Each nonzero slot gets one S cell holding its value, and
    ' StaZi_SchaSi_X and StaZi_SchaSi_Y record the cell at the same index.
    For i = 0 To 51
      If ZielRef(i) Then
        P4403_BasisTeile(1)
        P95_SteuStreckXErhoehen(1, z)
        If KzFehler Then Exit Sub
        SteuStreck_BedArt(StX, StY) = "S"
        SteuStreck_BedValue1(StX, StY) = ZielRef(i)
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "N"
        SteuStreck_BedGrust(StX, StY) = "N"
        '2018-04-09
        StaZi_SchaSi_X(i) = StX 'Signalschaltsymbole markieren
        StaZi_SchaSi_Y(i) = StY
      End If
    Next
    P4402_RechteBegrenzung(1)
    P96_SteuStreckYErhoehen(1)
    ' With Kno_Dim = 0 the whole node band is skipped and the KnoRef arrays are not redimensioned.
    If Kno_Dim = 0 Then GoTo WeiterWeichenWeichStra
    '2018-01-19 wegen der neuen Rückemsedefunektionan Symbolischen Schaltbild
    '2018-01-19 Es werden alle Knoten verwaltet!!!!!!!
    ReDim KnoRef_SchaZiNr(KnotenAnzGes)
    ReDim KnoRef_SchaZiGl_X(KnotenAnzGes)
    ReDim KnoRef_SchaZiGl_Y(KnotenAnzGes)
    ' A node gets a number when Kno_AnzProKnoten(k1) is above 0, or every node does when GBS is
    ' wanted without the GBS/DiPla analogy. All qualifying nodes are numbered before any cell is
    ' drawn.
    For k1 = 0 To Kno_Dim
      If Kno_AnzProKnoten(k1) > 0 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
        KnoRef_SchaZiNr(k1) = SteuerGleisZielNr
        Call P98_InterneZielNummernVergabe("S")
      End If
    Next
    'Symbole in Symbolischer Schaltbild überprüfen
    For k1 = 0 To Kno_Dim
      If Kno_AnzProKnoten(k1) > 0 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
        GoTo TestSchaBildKnot5
      End If
    Next
    GoTo VorFortsetzungKnoAnalyseDaoZwischenSprungBed
TestSchaBildKnot5:   'In alte Analyse einsteigen
    ' Each qualifying node gets one S cell in a band starting at SteuXZuo, and KnoRef_SchaZiGl_X
    ' and KnoRef_SchaZiGl_Y record its position.
    StX = SteuXZuo
    P4401_LinkeBegrenzung()
    For k1 = 0 To Kno_Dim
      If Kno_AnzProKnoten(k1) > 0 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
        '------------------------------------------
        P4403_BasisTeile(1)
        P95_SteuStreckXErhoehen(1, z)
        If KzFehler Then Exit Sub
        KnoRef_SchaZiGl_X(k1) = StX
        KnoRef_SchaZiGl_Y(k1) = StY
        If KzFehler Then GoTo Fehlerbeh2
        SteuStreck_BedArt(StX, StY) = "S"
        SteuStreck_BedValue1(StX, StY) = KnoRef_SchaZiNr(k1)
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "N"
        SteuStreck_BedGrust(StX, StY) = "N"
      End If
    Next
    P4402_RechteBegrenzung(1)
    P96_SteuStreckYErhoehen(1)
VorFortsetzungKnoAnalyseDaoZwischenSprungBed:
WeiterWeichenWeichStra:
    ' The switch band is built like the node band, but a switch needs Wei_AnzProWeiche(k1) above 1
    ' rather than above 0. The ReDim clears the arrays again, which the zero test in the GBS part
    ' depends on.
    If Wei_Dim = 0 Then GoTo WeiterGBSWeiStra
    ReDim WeiRef_SchaZiNr(Wei_Dim)
    ReDim WeiRef_SchaZiGl_X(Wei_Dim)
    ReDim WeiRef_SchaZiGl_Y(Wei_Dim)
    'Testweise alle Verwaltungseinträge vorbereitet und Schaltsymbole setzen
    For k1 = 0 To Wei_Dim
      If Wei_AnzProWeiche(k1) > 1 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
        WeiRef_SchaZiNr(k1) = SteuerGleisZielNr
        Call P98_InterneZielNummernVergabe("S")  'interne Steuerungs-Zielnummer vergeben
      End If
    Next
    'Symbole in Symbolischer Schaltbild überprüfen
    For k1 = 0 To Wei_Dim
      If Wei_AnzProWeiche(k1) > 1 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
        GoTo TestSchaBildWeic5
      End If
    Next
    GoTo WeiterGBSWeiStra
TestSchaBildWeic5:   'In alte Analyse einsteigen
    StX = SteuXZuo
    P4401_LinkeBegrenzung()
    For k1 = 0 To Wei_Dim
      If Wei_AnzProWeiche(k1) > 1 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
        P4403_BasisTeile(1)
        P95_SteuStreckXErhoehen(1, z)
        If KzFehler Then Exit Sub
        WeiRef_SchaZiGl_X(k1) = StX
        WeiRef_SchaZiGl_Y(k1) = StY
        If KzFehler Then Exit Sub
        SteuStreck_BedArt(StX, StY) = "S"
        SteuStreck_BedValue1(StX, StY) = WeiRef_SchaZiNr(k1)
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "N"
        SteuStreck_BedGrust(StX, StY) = "N"
      End If
    Next
    P4402_RechteBegrenzung(1)
    P96_SteuStreckYErhoehen(1)
WeiterGBSWeiStra:
    '2017-11-21
    If StY > AdrHoechsteY_InSteu Then
      AdrHoechsteY_InSteu = StY
    End If
    If StX > AdrHoechsteX_InSteu Then
      AdrHoechsteX_InSteu = StX
    End If

    '2017-11-21
    If GBS_Gewuenscht = False Then GoTo WeiterMessageBox
    ' These tables cover start and target numbers 0 to 51, so any GBS start or target number used
    ' as an index must lie in that range. A start of 255 marks a way without a start and is
    ' filtered out before it is used as an index.
    Dim HilfBoo1(51) As Boolean
    Dim HilfBoo2(51) As Boolean
    Dim KZ_GBSWeiStraEintrag(51, 51) As Boolean
    Dim YGBS_WeiStra_KnoZiMax(51) As Byte
    Dim GBSKnoWZiNr(51) As Byte
    'Startschaltschleife Eingänge
    StX = 0
    P95_SteuStreckXErhoehen(1, 0)
    P96_SteuStreckYErhoehen(6)
    SteuStreck_Symbol(StX + 1, StY) = 1
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    Ein_GSMS_Auto_X = StX + 1
    Ein_GSMS_Auto_Y = StY
    SteuStreck_Symbol(StX, StY + 1) = 0
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    Ein_GSMS_GSRE_X = StX
    Ein_GSMS_GSRE_Y = StY + 1
    SteuStreck_Symbol(StX + 1, StY + 1) = 10
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 1
    SteuStreck_Symbol(StX, StY + 2) = 0
    SteuStreck_Ausrichtung(StX, StY + 2) = 0
    Ein_GSMS_GSER_X = StX
    Ein_GSMS_GSER_Y = StY + 2
    SteuStreck_Symbol(StX + 1, StY + 2) = 10
    SteuStreck_Ausrichtung(StX + 1, StY + 2) = 1
    SteuStreck_Symbol(StX, StY + 3) = 0
    SteuStreck_Ausrichtung(StX, StY + 3) = 0
    Ein_GSRS_GAMS_X = StX
    Ein_GSRS_GAMS_Y = StY + 3
    SteuStreck_Symbol(StX + 1, StY + 3) = 10
    SteuStreck_Ausrichtung(StX + 1, StY + 3) = 1
    Aus_GSMS_GZMS_X = StX + 3
    Aus_GSMS_GZMS_Y = StY + 4
    GBSSchaAusGleis_X = StX + 1
    GBSSchaAusGleis_Y = StY + 4
    P96_SteuStreckYErhoehen(4)
    For StartNr = 0 To 51
      HilfBoo1(StartNr) = False
    Next
    '______________________________________
    'Ermitteln der verschiedenen Startgleise bzw. Startschaltschleifen
    For StartNr = 0 To 51
      For WegNr = 0 To GBS_WeiStra_Ind - 1
        If GBS_WeiStra_Start(WegNr) = StartNr Then
          HilfBoo1(StartNr) = True
          LetzteStartZeile = StartNr
          GoTo WeitBoo9
        End If
      Next
WeitBoo9:
    Next
    'Startschleifenelemente eintragen
    For StartNr = 0 To 51
      If HilfBoo1(StartNr) Then
        If StartNr = LetzteStartZeile Then
          P4502_StartSchleifenElement_Ende()
        Else
          P4501_StartSchleifenElement()
        End If
        SteuStreck_Typ(StX + 1, StY) = "G"
        SteuStreck_BedArt(StX + 1, StY) = "S"
        SteuStreck_BedValue1(StX + 1, StY) = StartNr
        SteuStreck_BedValue2(StX + 1, StY) = 0
        SteuStreck_BedRicht(StX + 1, StY) = "Y"
        SteuStreck_BedGrust(StX + 1, StY + 1) = "F"
        P96_SteuStreckYErhoehen(2)
      End If
    Next
    ' The loop output block follows the last start element; its exit and entry coordinates are
    ' offsets from that cursor and feed the jump table at the end.
    P4503_StartSchleifenElement_Ausgang()
    Aus_GSMS_Auto_X = StX + 3
    Aus_GSMS_Auto_Y = StY
    Aus_GSMS_GSRE_X = StX
    Aus_GSMS_GSRE_Y = StY + 2
    Ein_GSRZ_GZRZ_X = StX + 2
    Ein_GSRZ_GZRZ_Y = StY + 3
    Ein_GSRA_GARA_X = StX + 2
    Ein_GSRA_GARA_Y = StY + 4
    Aus_GSMS_GSER_X = StX + 1
    Aus_GSMS_GSER_Y = StY + 5
    GBSWeicheAus_X = StX + 1
    GBSWeicheAus_Y = StY
    GBSSchaResStaGleis_X = StX + 1
    GBSSchaResStaGleis_Y = StY + 1
    GBSWeicheResSta_X = StX + 1
    GBSWeicheResSta_Y = StY + 2
    ' Six rows and six columns are skipped so that the target loops begin to the right of the
    ' start loops.
    P96_SteuStreckYErhoehen(6)
    P95_SteuStreckXErhoehen(6, 0)
    If KzFehler Then Exit Sub
    If StY > AdrHoechsteY_InSteu Then
      AdrHoechsteY_InSteu = StY
    End If
    If StX > AdrHoechsteX_InSteu Then
      AdrHoechsteX_InSteu = StX
    End If
    '----------------------------------------------------------------
    'Zielschleifen auf oberer Position, Gleicher Zeilenabstand wie bei Start
    StY = Ein_GSMS_Auto_Y
    SteuStreck_Symbol(StX, StY) = 1    'SchaltsymbolIn Steuerstrecken Anzeige aufnehmen
    SteuStreck_Ausrichtung(StX, StY) = 1
    Ein_GZMS_GSMS_X = StX
    Ein_GZMS_GSMS_Y = StY
    P96_SteuStreckYErhoehen(1)
    SteuStreck_Symbol(StX, StY) = 10    'SchaltsymbolIn Steuerstrecken Anzeige aufnehmen
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 0    'Freimeldesymbol oder nichts
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    Ein_GZMS_GZRE_X = StX + 1
    Ein_GZMS_GZRE_Y = StY
    P96_SteuStreckYErhoehen(1)
    SteuStreck_Symbol(StX, StY) = 10    'SchaltsymbolIn Steuerstrecken Anzeige aufnehmen
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 0    'Freimeldesymbol oder nichts
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    Ein_GZFE_GZFE_X = StX + 1
    Ein_GZFE_GZFE_Y = StY
    P96_SteuStreckYErhoehen(1)
    ' GBSSchaStaEinZiSch marks the row where the target-loop rows begin, below the three entry
    ' rows just written.
    GBSSchaStaEinZiSch_X = StX
    GBSSchaStaEinZiSch_Y = StY
    For ZielNr = 0 To 51
      HilfBoo2(ZielNr) = False
      For StartNr = 0 To 51
        KZ_GBSWeiStraEintrag(ZielNr, StartNr) = False
      Next
    Next
    'Zielzeilen ermitteln
    For ZielNr = 0 To 51
      For WegNr = 0 To GBS_WeiStra_Ind - 1
        If GBS_WeiStra_Ziel(WegNr) = ZielNr And Not GBS_WeiStra_Start(WegNr) = 255 Then
          HilfBoo2(ZielNr) = True
          'Endzeile
          LetzteZielZeile = ZielNr
          Exit For
        End If
      Next
    Next
    'Start und Zielranfolge
    For ZielNr = 0 To 51
      If HilfBoo2(ZielNr) Then
        For WegNr = 0 To GBS_WeiStra_Ind - 1
          If GBS_WeiStra_Ziel(WegNr) = ZielNr And Not GBS_WeiStra_Start(WegNr) = 255 Then
            KZ_GBSWeiStraEintrag(ZielNr, GBS_WeiStra_Start(WegNr)) = True
            YGBS_WeiStra_KnoZiMax(ZielNr) = GBS_WeiStra_Start(WegNr)
          End If
        Next
      End If
    Next
    'Anzahl Starts pro Zielzeile und größte Anzahl
    For ZielNr = 0 To 51
      i = 0
      For StartNr = 0 To 51
        If KZ_GBSWeiStraEintrag(ZielNr, StartNr) Then i = i + 1
      Next
      GBSKnoWZiNr(ZielNr) = i    'Anzahl Knoten in Reihe
      If i > SchleifeDim Then
        SchleifeDim = i
      End If
    Next
    'Zielschleifen eintragen
    SteuXZiel = StX
    KZ_GBSSignal = True
    KZ_GBS_End = False
    For ZielNr = 0 To 51
      If HilfBoo2(ZielNr) Then
        If ZielNr = LetzteZielZeile Then KZ_GBS_End = True
        StX = SteuXZiel
        KZ_GBSZiel1 = True
        P4504_ZielSchleifenStart(SchleifeDim, KZ_GBSSignal)      'siehe Steuerstrecke
        SteuStreck_Typ(StX, StY) = "G"
        SteuStreck_BedArt(StX, StY) = "Z"
        SteuStreck_BedValue1(StX, StY) = ZielNr
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "Y"
        SteuStreck_BedGrust(StX, StY + 1) = "F"
        P95_SteuStreckXErhoehen(1, 0)
        ' Each row's F cell sits at the right edge, SteuXZiel + 1 + SchleifeDim, two rows down, so
        ' rows with fewer starts still end in the same column. Example: SteuXZiel = 20 and
        ' SchleifeDim = 3 give column 24.
        i = SteuXZiel + 1 + SchleifeDim
        SteuStreck_Typ(i, StY + 2) = "G"
        SteuStreck_BedArt(i, StY + 2) = "F"
        SteuStreck_BedValue1(i, StY + 2) = ZielNr
        SteuStreck_BedValue2(i, StY + 2) = 0
        SteuStreck_BedRicht(i, StY + 2) = "N"
        SteuStreck_BedGrust(i, StY + 2) = "N"
        For StartNr = 0 To 51
          If KZ_GBSWeiStraEintrag(ZielNr, StartNr) Then
            ' StraDimDiff is the gap left by a row with fewer starts than the widest row. Example:
            ' SchleifeDim = 3 and two starts give 3 - (2 - 1) = 2, while the widest row gives 1.
            StraDimDiff = SchleifeDim - (GBSKnoWZiNr(ZielNr) - 1)
            ' The first start of a row chooses between the one-start piece and the first-of-many
            ' piece. Later starts choose between the last piece and the middle piece, where last
            ' means the start equal to YGBS_WeiStra_KnoZiMax.
            If KZ_GBSZiel1 Then
              KZ_GBSZiel1 = False
              'erster Start im Ziel
              If StartNr = YGBS_WeiStra_KnoZiMax(ZielNr) Then
                'Erst und auch letzter Kno
                P4505_ErsteUndLetzteStartImZiel(StraDimDiff, KZ_GBSSignal, KZ_GBS_End)
              Else
                P4506_ErsteStartImZiel()
              End If
            Else
              If StartNr = YGBS_WeiStra_KnoZiMax(ZielNr) Then
                'letzer Start im Ziel
                P4507_LetzteStartImZiel(StraDimDiff, SteuXZiel, KZ_GBSSignal, KZ_GBS_End)
              Else
                'mittlere Start im Ziel
                P4508_StartImZiel()
              End If
            End If
            ' Each start takes one column: a W cell holding the start number one row down, and an
            ' A cell holding start and target two rows down.
            SteuStreck_Typ(StX, StY + 1) = "G"
            SteuStreck_BedArt(StX, StY + 1) = "W"
            SteuStreck_BedValue1(StX, StY + 1) = StartNr
            SteuStreck_BedValue2(StX, StY + 1) = 0
            SteuStreck_BedRicht(StX, StY + 1) = "N"
            SteuStreck_BedGrust(StX, StY + 1) = "F"
            'Bedingung
            SteuStreck_Typ(StX, StY + 2) = "G"
            SteuStreck_BedArt(StX, StY + 2) = "A"
            SteuStreck_BedValue1(StX, StY + 2) = StartNr
            SteuStreck_BedValue2(StX, StY + 2) = ZielNr
            SteuStreck_BedRicht(StX, StY + 2) = "N"
            SteuStreck_BedGrust(StX, StY + 2) = "F"
            ' On the last target row these exit coordinates are rewritten for every start, so the
            ' values from its last start remain; of these, only Aus_GZFE_GZFE_X depends on the
            ' start's column.
            If KZ_GBS_End Then
              'Ende des Zielbaustein Gleise und Signal schalten
              'links
              Aus_GZMS_GZRE_X = SteuXZiel
              Aus_GZMS_GZRE_Y = StY + 4
              Aus_GZFE_GZFE_X = StX + StraDimDiff
              Aus_GZFE_GZFE_Y = StY + 4
              Aus_GZRZ_GSRZ_X = SteuXZiel - 1
              Aus_GZRZ_GSRZ_Y = StY + 3
              'rechts                                                                '
              GBSSchaResZieGleis_X = SteuXZiel
              GBSSchaResZieGleis_Y = StY + 2
              GBSWeicheResZie_X = SteuXZiel
              GBSWeicheResZie_Y = StY + 3
            End If
            ' The same happens on the first row, so the GAMS exit ends one column past the last
            ' start plus the row's gap.
            If KZ_GBSSignal Then
              'Hinausstellen GZMS-->GAMS
              Aus_GZMS_GAMS_X = StX + StraDimDiff + 1
              Aus_GZMS_GAMS_Y = StY + 1
            End If
            P95_SteuStreckXErhoehen(1, 0)
          End If
        Next
        ' Each target row is four rows tall. KZ_GBSSignal is cleared so that only the first row
        ' records the GAMS exit.
        P96_SteuStreckYErhoehen(4)
        KZ_GBSSignal = False
      End If
    Next
    If StY > AdrHoechsteY_InSteu Then
      AdrHoechsteY_InSteu = StY
    End If
    If StX > AdrHoechsteX_InSteu Then
      AdrHoechsteX_InSteu = StX
    End If
    ' The gap of the last start drawn is stepped over before the GAMS block, which starts back at
    ' the loop entry row.
    P95_SteuStreckXErhoehen(StraDimDiff, 0)
    StY = Ein_GSMS_Auto_Y
    ' The GAMS entry sits at the loop entry row, followed by a spacer symbol 7 and a feedback
    ' cell, with the GARE entry one row below. Three columns are then stepped for the way columns.
    SteuStreck_Symbol(StX, StY) = 0    'Start symbolisches Schaltbild GAMS
    SteuStreck_Ausrichtung(StX, StY) = 0
    Ein_GAMS_GZMS_X = StX
    Ein_GAMS_GZMS_Y = StY
    'ARE abstandshalter vor Rückmeldesymbol
    SteuStreck_Symbol(StX + 1, StY) = 7    'Abstand
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    'Rückmeldesymboel
    SteuStreck_Symbol(StX + 2, StY) = 0
    SteuStreck_Ausrichtung(StX + 2, StY) = 0
    'ARE nach Weichenrückmeldesymbol GSRS wegen der Weichenrückmeldung
    'als zweitkriterium
    SteuStreck_Symbol(StX + 1, StY + 1) = 1
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    Ein_GAMS_GARE_X = StX + 1
    Ein_GAMS_GARE_Y = StY + 1
    P95_SteuStreckXErhoehen(3, 0)
    'Anzahl Schritte speichern für Endfunktion Resetten
    SchrittResSave = StY

    ' Each condition row takes two steps, so this is the height of a way that has every possible
    ' condition. Example: dims 2, 3 and 1 give (2 + 3 + 1) * 2 = 12.
    AnzGBSBedSchritte = ((GBS_WeiStra_Knoten_Dim + GBS_WeiStra_Weichen_Dim) + GBS_WeiStra_PassZie_Dim) * 2
    P96_SteuStreckYErhoehen(AnzGBSBedSchritte)
    '______________________________________________________________+++
    'Steuerungszielnummern für Konfliktprüfung Schaltung ab bzw. Fahrstrasse an )dynamische Dimensionierung erhöht
    StY = SchrittResSave
    KZ_SignalErst = True
    ' The reference arrays are only grown, with Preserve, so numbers already given survive.
    ' Numbers are assigned only where a slot is still 0, so nodes numbered in the earlier band
    ' keep theirs. Only k1 below Kno_Dim - 1 is examined.
    If GBS_WeiStra_Knoten_Dim > Kno_Dim Then
      ReDim Preserve KnoRef_SchaZiNr(KnotenAnzGes)
      ReDim Preserve KnoRef_SchaZiGl_X(KnotenAnzGes)
      ReDim Preserve KnoRef_SchaZiGl_Y(KnotenAnzGes)
    End If
    If Not GBS_WeiStra_Knoten_Dim = 0 Then
      For k1 = 0 To GBS_WeiStra_Knoten_Dim
        If k1 < Kno_Dim - 1 Then
          '2018-01-08
          If Kno_AnzProKnoten(k1) > 1 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
            If KnoRef_SchaZiNr(k1) = 0 Then
              KnoRef_SchaZiNr(k1) = SteuerGleisZielNr
              Call P98_InterneZielNummernVergabe("S")  'interne Steuerungs-Zielnummer vergeben
            End If
          End If
        End If
      Next
    End If
    ' Switches follow the same rule: grow with Preserve, examine only k1 below Wei_Dim - 1, and
    ' number a slot only while it is still 0.
    If GBS_WeiStra_Dim > Wei_Dim Then
      ReDim Preserve WeiRef_SchaZiNr(GBS_WeiStra_Dim)
      ReDim Preserve WeiRef_SchaZiGl_X(GBS_WeiStra_Dim)
      ReDim Preserve WeiRef_SchaZiGl_Y(GBS_WeiStra_Dim)
    End If
    If Not GBS_WeiStra_Dim = 0 Then
      For k1 = 0 To GBS_WeiStra_Dim
        If k1 < Wei_Dim - 1 Then
          '2018-01-08
          If Wei_AnzProWeiche(k1) > 1 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
            If WeiRef_SchaZiNr(k1) = 0 Then
              WeiRef_SchaZiNr(k1) = SteuerGleisZielNr
              Call P98_InterneZielNummernVergabe("S")  'interne Steuerungs-Zielnummer vergeben
            End If
          End If
        End If
      Next
    End If
    'Weichenstraßen eintragen
    For WegNr = 0 To GBS_WeiStra_Ind - 1
      If Not GBS_WeiStra_Start(WegNr) = 255 Then
        StY = SchrittResSave
        AnzGBSBed = 0
        P4001_Anmeldung()
        SteuStreck_Typ(StX, StY) = "W"
        SteuStreck_BedArt(StX, StY) = "A"
        SteuStreck_BedValue1(StX, StY) = WegNr
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "N"
        SteuStreck_BedGrust(StX, StY) = "F"
        ' The registration cell of each way is kept in GBS_WeiStra_AnmWeich_X and
        ' GBS_WeiStra_AnmWeich_Y.
        GBS_WeiStra_AnmWeich_X(WegNr) = StX
        GBS_WeiStra_AnmWeich_Y(WegNr) = StY
        P96_SteuStreckYErhoehen(1)
        ' Node and switch conditions are filtered like the symbol bands (more than one use, or GBS
        ' without the analogy), and zero entries in the way tables are skipped. The pass conflicts
        ' below skip zeros but have no use-count filter.
        For i = 0 To GBS_WeiStra_Knoten_Dim
          If Not GBS_WeiStra_Knoten(WegNr, i) = 0 Then
            If Kno_AnzProKnoten(GBS_WeiStra_Knoten(WegNr, i)) > 1 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
              P4003_Bedingung()   'kopiert geändert und für GBS
              SteuStreck_Typ(StX, StY) = "W"
              SteuStreck_BedArt(StX, StY) = "K"
              SteuStreck_BedValue1(StX, StY) = GBS_WeiStra_Knoten(WegNr, i)
              SteuStreck_BedValue2(StX, StY) = 0
              'Bedingung
              SteuStreck_BedRicht(StX, StY) = "Y"
              SteuStreck_BedGrust(StX, StY) = "A"
              P96_SteuStreckYErhoehen(2)
              AnzGBSBed = AnzGBSBed + 2
            End If
          End If
        Next i
        For i = 0 To GBS_WeiStra_Weichen_Dim
          If Not GBS_WeiStra_Weichen(WegNr, i) = 0 Then
            If Wei_AnzProWeiche(GBS_WeiStra_Weichen(WegNr, i)) > 1 Or (GlAnl_GBS_DiPlaAnalogie = False And PlanEx_Main.GBS_Gewuenscht) Then
              P4003_Bedingung()   'kopiert geändert und für GBS
              SteuStreck_Typ(StX, StY) = "W"
              SteuStreck_BedArt(StX, StY) = "W"
              SteuStreck_BedValue1(StX, StY) = GBS_WeiStra_Weichen(WegNr, i)
              SteuStreck_BedValue2(StX, StY) = 0
              SteuStreck_BedRicht(StX, StY) = "Y"
              SteuStreck_BedGrust(StX, StY) = "A"
              P96_SteuStreckYErhoehen(2)
              AnzGBSBed = AnzGBSBed + 2
            End If
          End If
        Next i
        'PassZielkonflikte eintragen
        For i = 0 To GBS_WeiStra_PassZie_Dim
          If Not GBS_WeiStra_PassZie(WegNr, i) = 0 Then
            P4003_Bedingung()   'kopiert geändert und für GBS
            SteuStreck_Typ(StX, StY) = "W"
            SteuStreck_BedArt(StX, StY) = "P"
            SteuStreck_BedValue1(StX, StY) = GBS_WeiStra_PassZie(WegNr, i)
            SteuStreck_BedValue2(StX, StY) = 0
            SteuStreck_BedRicht(StX, StY) = "Y"
            SteuStreck_BedGrust(StX, StY) = "A"
            P96_SteuStreckYErhoehen(2)
            AnzGBSBed = AnzGBSBed + 2
          End If
        Next i
        ' The target row stores the way's target number with its ground state one row lower, and
        ' it is followed by the switch row holding WegNr.
        P4509_GBSZiel()
        SteuStreck_Typ(StX, StY) = "W"
        SteuStreck_BedArt(StX, StY) = "Z"
        SteuStreck_BedValue1(StX, StY) = GBS_WeiStra_Ziel(WegNr)
        SteuStreck_BedValue2(StX, StY) = 0
        'Bedingung
        SteuStreck_BedRicht(StX, StY) = "Y"
        SteuStreck_BedGrust(StX, StY + 1) = "A"
        P96_SteuStreckYErhoehen(2)
        P4512_GBS_Schalt()
        SteuStreck_Typ(StX, StY) = "W"
        SteuStreck_BedArt(StX, StY) = "G"
        SteuStreck_BedValue1(StX, StY) = WegNr
        SteuStreck_BedValue2(StX, StY) = 0
        SteuStreck_BedRicht(StX, StY) = "N"
        SteuStreck_BedGrust(StX, StY) = "N"
        P96_SteuStreckYErhoehen(2)
        ' The wait piece fills X and R cells one row below the cursor, in two neighbouring
        ' columns, before four rows are stepped.
        P4510_WaitAufSignal()
        SteuStreck_Typ(StX, StY + 1) = "W"
        SteuStreck_BedArt(StX, StY + 1) = "X"
        SteuStreck_BedValue1(StX, StY + 1) = WegNr
        SteuStreck_BedValue2(StX, StY + 1) = 0
        SteuStreck_BedRicht(StX, StY + 1) = "N"
        SteuStreck_BedGrust(StX, StY + 1) = "N"
        SteuStreck_Typ(StX + 1, StY + 1) = "W"
        SteuStreck_BedArt(StX + 1, StY + 1) = "R"
        SteuStreck_BedValue1(StX + 1, StY + 1) = WegNr
        SteuStreck_BedValue2(StX + 1, StY + 1) = 0
        SteuStreck_BedRicht(StX + 1, StY + 1) = "N"
        SteuStreck_BedGrust(StX + 1, StY + 1) = "N"
        P96_SteuStreckYErhoehen(4)
        'Signal eintragen
        StraDimDiff = AnzGBSBedSchritte - AnzGBSBed
        P4511_Signal(KZ_SignalErst, StraDimDiff)
        ' The signal S cell is written one row above the cursor that P4511_Signal leaves.
        SteuStreck_Typ(StX, StY - 1) = "W"
        SteuStreck_BedArt(StX, StY - 1) = "S"
        SteuStreck_BedValue1(StX, StY - 1) = WegNr
        SteuStreck_BedValue2(StX, StY - 1) = 0
        SteuStreck_BedRicht(StX, StY - 1) = "N"
        SteuStreck_BedGrust(StX, StY - 1) = "N"
        ' The high-water mark includes the padding and the three rows below it, so the padded
        ' height counts toward the grid size.
        If StY + StraDimDiff + 3 > AdrHoechsteY_InSteu Then
          AdrHoechsteY_InSteu = StY + StraDimDiff + 3
        End If
        P95_SteuStreckXErhoehen(2, WegNr)
        If KzFehler Then Exit Sub
        If StX > AdrHoechsteX_InSteu Then
          AdrHoechsteX_InSteu = StX
        End If
      End If
    Next
    'Wenn geschaltet dann auf grün schaltsempfang
    '-----------------------------------------------------------------
    SteuStreck_Symbol(StX, StY + StraDimDiff + 3) = 0
    SteuStreck_Ausrichtung(StX, StY + StraDimDiff + 3) = 0
    Aus_GAMS_GSRS_X = StX
    Aus_GAMS_GSRS_Y = StY + StraDimDiff + 3
    StY = SchrittResSave
    If KzFehler Then Exit Sub
    'Weiteres Ständer bzw Hebel Symbole vor Rückmeldeweichensignaleinbauen
    SteuStreck_Symbol(StX, StY) = 0
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 7
    SteuStreck_Ausrichtung(StX + 1, StY) = 0
    SteuStreck_Symbol(StX + 2, StY) = 0
    SteuStreck_Ausrichtung(StX + 2, StY) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 1
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 1
    Aus_GAMS_GARE_X = StX + 2
    Aus_GAMS_GARE_Y = StY
    Aus_GARA_GSRA_X = StX + 1
    Aus_GARA_GSRA_Y = StY + 1
    GBSSchaResArbGleis_X = StX
    GBSSchaResArbGleis_Y = StY
    GBSWeicheResArb_X = StX + 1
    GBSWeicheResArb_Y = StY
    'ENDE Weichensymbolen
    P95_SteuStreckXErhoehen(2, WegNr)
    If KzFehler Then Exit Sub
    'Für alle aufgeführen Symbole Ein und Ausgangsliste erstellen
    Call P46_SprungTabelleVerwalten(Aus_Auto_GSMS_X, Aus_Auto_GSMS_Y, Ein_GSMS_Auto_X, Ein_GSMS_Auto_Y)
    Call P46_SprungTabelleVerwalten(Aus_GSMS_Auto_X, Aus_GSMS_Auto_Y, Ein_Auto_GSMS_X, Ein_Auto_GSMS_Y)
    '-----------------------------------------------------------------
    'konstante Sprunglisteneinträge
    'Istgleis 4.0
    Call P46_SprungTabelleVerwalten(Aus_GSMS_GSRE_X, Aus_GSMS_GSRE_Y, Ein_GSMS_GSRE_X, Ein_GSMS_GSRE_Y)
    'Signal 3.0
    Call P46_SprungTabelleVerwalten(Aus_GSMS_GZMS_X, Aus_GSMS_GZMS_Y, Ein_GZMS_GSMS_X, Ein_GZMS_GSMS_Y)
    'Signal 3.0 SA1
    Call P46_SprungTabelleVerwalten(Aus_GSMS_GSER_X, Aus_GSMS_GSER_Y, Ein_GSMS_GSER_X, Ein_GSMS_GSER_Y)
    'signal 3.6
    Call P46_SprungTabelleVerwalten(Aus_GZRZ_GSRZ_X, Aus_GZRZ_GSRZ_Y, Ein_GSRZ_GZRZ_X, Ein_GSRZ_GZRZ_Y)
    'Signal 5.6
    Call P46_SprungTabelleVerwalten(Aus_GARA_GSRA_X, Aus_GARA_GSRA_Y, Ein_GSRA_GARA_X, Ein_GSRA_GARA_Y)
    'signal 7.4
    Call P46_SprungTabelleVerwalten(Aus_GAMS_GSRS_X, Aus_GAMS_GSRS_Y, Ein_GSRS_GAMS_X, Ein_GSRS_GAMS_Y)
    'signal6.0
    Call P46_SprungTabelleVerwalten(Aus_GZMS_GZRE_X, Aus_GZMS_GZRE_Y, Ein_GZMS_GZRE_X, Ein_GZMS_GZRE_Y)
    'signal6.3 bzw. 6.4
    Call P46_SprungTabelleVerwalten(Aus_GZFE_GZFE_X, Aus_GZFE_GZFE_Y, Ein_GZFE_GZFE_X, Ein_GZFE_GZFE_Y)
    'Signal 1.2
    Call P46_SprungTabelleVerwalten(Aus_GZMS_GAMS_X, Aus_GZMS_GAMS_Y, Ein_GAMS_GZMS_X, Ein_GAMS_GZMS_Y)
    'Signal 2.3
    Call P46_SprungTabelleVerwalten(Aus_GAMS_GARE_X, Aus_GAMS_GARE_Y, Ein_GAMS_GARE_X, Ein_GAMS_GARE_Y)

    If StY > AdrHoechsteY_InSteu Then
      AdrHoechsteY_InSteu = StY
    End If
    If StX > AdrHoechsteX_InSteu Then
      AdrHoechsteX_InSteu = StX
    End If

    'Ende Weichenstrecke
    '-------------------------------------------------------------------------------------
    GoTo WeiterMessageBox
' Reached only by GoTo, from the alternatives-plus-second-way check and from the node band. The
' error is reported with the one-based target number, and KzFehler is set after the report.
Fehlerbeh2:
    P98_FehlerBehandlungGrundstellen()
    Fehl_Art = "A"
    Fehl_Code = "A-F33-P2520"
    Fehl_Inserts(0) = CStr(z + 1)
    Fehl_Detail = True
    Call P99_FehlerBehandlung()
    Refresh()
    KzFehler = True
WeiterMessageBox:

    ' The high-water marks become the published and current grid size. This runs after a normal
    ' end, after the non-GBS skip and after Fehlerbeh2, but never after an Exit Sub.
    SteuStr_X_High = AdrHoechsteX_InSteu
    SteuStr_Y_High = AdrHoechsteY_InSteu
    AnzSX_Aktuell = AdrHoechsteX_InSteu
    AnzSY_Aktuell = AdrHoechsteY_InSteu
  End Sub
End Class
