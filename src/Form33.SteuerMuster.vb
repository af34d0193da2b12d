Partial Public Class Form33
    Inherits System.Windows.Forms.Form

#Region "Code Generator predefinierte Muster"
  ''' <summary>
  ''' This draws the whole input block. Columns StX to StX+13 must exist, as must the row above StY
  ''' after the first P96 call, or IndexOutOfRangeException is thrown.
  ''' </summary>
  Private Sub P4000B_SteuerkreisEingang_MitGBS()       'alle Gruppen inklusive 4000 B ohne Anmeldung, ohne Prio und MIT GBS
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 0  'Ang_nach_unten_weil_Eingang
    P96_SteuStreckYErhoehen(-1)
    SteuStreck_Symbol(StX, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY) = 0 'nach_unten
    SteuStreck_Symbol(StX + 1, StY) = 0  'Uebergang
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    SteuStreck_Symbol(StX + 2, StY) = 8  'Uebergang
    SteuStreck_Ausrichtung(StX + 2, StY) = 1
    ' The GBS input and output sit one row above, over the two type-8 transitions at StX+2 and
    ' StX+3.
    SteuStreck_Symbol(StX + 2, StY - 1) = 2  'GBS-Eingang
    SteuStreck_Ausrichtung(StX + 2, StY - 1) = 0
    SteuStreck_Symbol(StX + 3, StY) = 8  'Uebergang
    SteuStreck_Ausrichtung(StX + 3, StY) = 0
    SteuStreck_Symbol(StX + 3, StY - 1) = 3  'GBS-Ausgang
    SteuStreck_Ausrichtung(StX + 3, StY - 1) = 1

    SteuStreck_Symbol(StX + 4, StY) = 0  'Uebergang
    SteuStreck_Ausrichtung(StX + 4, StY) = 1

    ' Seven more rows follow. The checks compare StY after each P96 call, so the cells for rows 2
    ' to 5 appear only if those calls bring StY through those values.
    For i As Byte = 0 To 6
      P96_SteuStreckYErhoehen(-1)
      SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
      SteuStreck_Ausrichtung(StX, StY) = 0  'Ang_nach_unten_weil_Eingang
      ' The empty Then part means the Else runs only when StY is exactly 2; the checks for 3, 4
      ' and 5 below work the same way.
      If Not StY = 2 Then
      Else
        ' This overwrites the Ang written at StX just above. It must stay after that write, or row
        ' 2 keeps the Ang.
        SteuStreck_Symbol(StX, StY) = 10  'PlusSymbol
        SteuStreck_Ausrichtung(StX, StY) = 0 'nach_unten
        SteuStreck_Symbol(StX + 1, StY) = 0  'Uebergang
        SteuStreck_Ausrichtung(StX + 1, StY) = 0
        SteuStreck_Symbol(StX + 2, StY) = 5  'Anfang Fuellung 1.Zeile
        SteuStreck_Ausrichtung(StX + 2, StY) = 1
        'Abschluss der ersten Zeile rechts
        SteuStreck_Symbol(StX + 12, StY) = 1  'Ang
        SteuStreck_Ausrichtung(StX + 12, StY) = 1
      End If
      If Not StY = 3 Then
      Else
        ' Rows 2 to 5 build the right-hand column at StX+12: Ang, Plus (10), Plus (9) carrying
        ' "A", then Ang.
        SteuStreck_Symbol(StX + 11, StY) = 2  'Anfangsmarke
        SteuStreck_Ausrichtung(StX + 11, StY) = 0
        SteuStreck_Symbol(StX + 12, StY) = 10  'PlusSymbol
        SteuStreck_Ausrichtung(StX + 12, StY) = 1 'nach oben
      End If
      If Not StY = 4 Then
      Else
        SteuStreck_Symbol(StX + 11, StY) = 4  'Zwischenmarke
        SteuStreck_Ausrichtung(StX + 11, StY) = 1
        SteuStreck_Symbol(StX + 12, StY) = 9  'PlusSymbol
        SteuStreck_Ausrichtung(StX + 12, StY) = 1 'nach oben
        ' Only this cell and StX+12 of the closing row get a character. All other BedGrust cells
        ' keep their previous value.
        SteuStreck_BedGrust(StX + 12, StY) = "A"c
      End If
      If Not StY = 5 Then
      Else
        SteuStreck_Symbol(StX + 12, StY) = 1  'Ang
        SteuStreck_Ausrichtung(StX + 12, StY) = 1
      End If
    Next
    ' This is the closing row after the seven loop rows. StX+3 to StX+11 are nine plain
    ' transitions, so the end marker lines up with the column at StX+12.
    P96_SteuStreckYErhoehen(-1)
    SteuStreck_Symbol(StX, StY) = 2  'Enmarke
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 0  'Uebergang
    SteuStreck_Ausrichtung(StX + 1, StY) = 0
    SteuStreck_Symbol(StX + 2, StY) = 7  'Anfangsmarke rueckwärts
    SteuStreck_Ausrichtung(StX + 2, StY) = 1

    SteuStreck_Symbol(StX + 3, StY) = 0  '1..12 alle weiteren sind Uebergangssymbole
    SteuStreck_Ausrichtung(StX + 3, StY) = 0
    SteuStreck_Symbol(StX + 4, StY) = 0
    SteuStreck_Ausrichtung(StX + 4, StY) = 0
    SteuStreck_Symbol(StX + 5, StY) = 0
    SteuStreck_Ausrichtung(StX + 5, StY) = 0
    SteuStreck_Symbol(StX + 6, StY) = 0
    SteuStreck_Ausrichtung(StX + 6, StY) = 0
    SteuStreck_Symbol(StX + 7, StY) = 0
    SteuStreck_Ausrichtung(StX + 7, StY) = 0
    SteuStreck_Symbol(StX + 8, StY) = 0
    SteuStreck_Ausrichtung(StX + 8, StY) = 0
    SteuStreck_Symbol(StX + 9, StY) = 0
    SteuStreck_Ausrichtung(StX + 9, StY) = 0
    SteuStreck_Symbol(StX + 10, StY) = 0
    SteuStreck_Ausrichtung(StX + 10, StY) = 0
    SteuStreck_Symbol(StX + 11, StY) = 0
    SteuStreck_Ausrichtung(StX + 11, StY) = 0
    SteuStreck_Symbol(StX + 12, StY) = 7  'Enmarke 
    SteuStreck_Ausrichtung(StX + 12, StY) = 0
    SteuStreck_BedGrust(StX + 12, StY) = "F"c
    SteuStreck_Symbol(StX + 13, StY) = 0  'Uebergang
    SteuStreck_Ausrichtung(StX + 13, StY) = 0

  End Sub

  ''' <summary>
  ''' This is a one-row, two-cell pattern. It does not move StX or StY, so the caller has to
  ''' position the next pattern.
  ''' </summary>
  Private Sub P4001_Anmeldung()               'alle Gruppen ohne Anmeldung, ohne Prio und OHNE GBS
    SteuStreck_Symbol(StX, StY) = 7  'Anfangsmarke rueckwärts
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 7  'Z_Marke_rückwärts
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
  End Sub

  Private Sub P4002_Prio()
    SteuStreck_Symbol(StX, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
  End Sub

  ''' <summary>
  ''' This pattern uses two rows: the Ang pair on StY and the Plus pair on StY+1. The row below must
  ''' therefore lie inside the grid.
  ''' </summary>
  Private Sub P4003_Bedingung()               'alle Gruppen ohne Anmeldung, ohne Prio 
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 1
  End Sub

  Private Sub P4004_Schalt()                  'Schalt, weil ein einziges Element
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    ' The two cells of the switching element are registered in the jump table, left cell first.
    P46_SprungTabelleVerwalten(StX, StY, StX + 1, StY)

  End Sub

#End Region


#Region "Comment Zweitweg CodeGenerator"


  ''' <summary>
  ''' z is the number of transition cells after the two start markers, filled from StX+2 to StX+1+z.
  ''' For example, z = 3 fills StX+2 to StX+4, and z = 0 skips the loop.
  ''' </summary>
  Private Sub P4101_Zweitweg_Anmeldung(ByVal z As Byte)               'alle Gruppen ohne Anmeldung, ohne Prio und OHNE GBS
    SteuStreck_Symbol(StX, StY) = 7  'Anfangsmarke rueckwärts
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 7  'Z_Marke_rückwärts
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    For q As Byte = 1 To z
      SteuStreck_Symbol(StX + (1 + q), StY) = 0  'Uebergang
      SteuStreck_Ausrichtung(StX + (1 + q), StY) = 0
    Next
    ' The end marker is placed by AnzHoriZwiSchritte, not z. It lands directly after the fillers
    ' only when both are equal, e.g. 3 and 3 give StX+5.
    SteuStreck_Symbol(StX + 2 + AnzHoriZwiSchritte, StY) = 7  'Fin_marke_rückwärts
    SteuStreck_Ausrichtung(StX + 2 + AnzHoriZwiSchritte, StY) = 1
  End Sub

  Private Sub P4102_Zweitweg_Prio(ByVal z As Byte)
    SteuStreck_Symbol(StX, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    ' This follows the column rule of P4101: with z = 3 the Ang lands at StX+5, the first cell
    ' after the fillers.
    SteuStreck_Symbol(StX + (2 + z), StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + (2 + z), StY) = 0 'nach rechts
  End Sub

  ''' <summary>
  ''' Three columns are written on rows StY and StY+1: StX, StX+1 and StX+2+z. The cells between
  ''' them are left untouched.
  ''' </summary>
  Private Sub P4103_Zweitweg_Gemeinsame_Bedingung(ByVal z As Byte)               'alle Gruppen ohne Anmeldung, ohne Prio 
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX + (2 + z), StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + (2 + z), StY) = 0 'nach links
    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 1
    SteuStreck_Symbol(StX + (2 + z), StY + 1) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + (2 + z), StY + 1) = 0 'nach rechts
  End Sub

  ''' <summary>
  ''' Only columns StX+3 to StX+5 are written; StX to StX+2 keep what earlier patterns put there.
  ''' </summary>
  Private Sub P4104_Zweitweg_SchaltOhneZweitwegBedingung()                  'Schalt, wenn Weiche danach is
    'Schalt rechts platzieren
    SteuStreck_Symbol(StX + 3, StY) = 0  'Übergang
    SteuStreck_Ausrichtung(StX + 3, StY) = 0
    SteuStreck_Symbol(StX + 4, StY) = 0  'Übergang
    SteuStreck_Ausrichtung(StX + 4, StY) = 0
    SteuStreck_Symbol(StX + 5, StY) = 5  ' HDWeiche mit AngSymbol links 
    SteuStreck_Ausrichtung(StX + 5, StY) = 1
  End Sub

  ''' <summary>
  ''' KzEinsprung only decides the lower StX+2 cell: "M" gives a backward start marker, any other
  ''' character a plain transition. The upper Ang at StX+5 shares its column with the Plus that
  ''' P4106 sets.
  ''' </summary>
  Private Sub P4105_Zweitweg_ErstwegBedingung_Start_Und_UebergangZumZweitweg(ByVal KzEinsprung As Char)               'Der erste Weg zur ersten Bedingung
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 5, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 5, StY) = 0 'nach rechts
    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    If KzEinsprung = "M" Then                                       ' Es gibt ein Mittelstück vom Weg
      SteuStreck_Symbol(StX + 2, StY + 1) = 7  'Anfangsmarke rueckwärts
      SteuStreck_Ausrichtung(StX + 2, StY + 1) = 1
    Else
      SteuStreck_Symbol(StX + 2, StY + 1) = 0  ' Es gibt KEIN Mittelstück vom Weg
      SteuStreck_Ausrichtung(StX + 2, StY + 1) = 0
    End If
  End Sub


  ''' <summary>
  ''' This fills StX+3 to StX+5 of one row and leaves StX to StX+2 for the first-route pattern.
  ''' </summary>
  Private Sub P4106_Zweitweg_Erste_ZweitwegBedingung()               'a ZweitwegBedingung 
    SteuStreck_Symbol(StX + 3, StY) = 0  'Übergang
    SteuStreck_Ausrichtung(StX + 3, StY) = 0
    SteuStreck_Symbol(StX + 4, StY) = 7  'Anfangsmarke rueckwärts
    SteuStreck_Ausrichtung(StX + 4, StY) = 0
    SteuStreck_Symbol(StX + 5, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 5, StY) = 1 'nach oben
  End Sub

  ''' <summary>
  ''' This is the two-row Ang/Plus shape of P4003, shifted to StX+4 and StX+5.
  ''' </summary>
  Private Sub P4107_Zweitweg_AbZweite_ZweitwegBedingung()                'ab b ZweitwegBedingung 
    SteuStreck_Symbol(StX + 4, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 4, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 5, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 5, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 4, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 4, StY + 1) = 0
    SteuStreck_Symbol(StX + 5, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 5, StY + 1) = 1
  End Sub

  Private Sub P4108_Zweitweg_Zweitweg_Schalt()                  'Schalt, weil Z_w_B als SM 
    SteuStreck_Symbol(StX + 4, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 4, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 5, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 5, StY) = 0 'nach links
    ' The jump table receives the shifted cells StX+4 and StX+5, matching where this pattern
    ' draws.
    P46_SprungTabelleVerwalten(StX + 4, StY, StX + 5, StY)
  End Sub

  ''' <summary>
  ''' P4109 and P4110 differ only in the lower StX+2 cell: Plus (9) for a middle piece, type 5 for
  ''' the end.
  ''' </summary>
  Private Sub P4109_Zweitweg_ErstwegBedingung_Mitte()               'Mit Mittelstück
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 2, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 0 'nach links


    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    SteuStreck_Symbol(StX + 2, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 2, StY + 1) = 1 'nach oben
  End Sub

  Private Sub P4110_Zweitweg_ErstwegBedingung_Ende()
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 2, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 0 'nach links


    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    SteuStreck_Symbol(StX + 2, StY + 1) = 5  'HD_W_links
    SteuStreck_Ausrichtung(StX + 2, StY + 1) = 1 'nach oben	  
  End Sub

  Private Sub P4111_Zweitweg_Erstweg_Schalt()                  'Schalt, weil Erst_Bed_Ende als SM 
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    P46_SprungTabelleVerwalten(StX, StY, StX + 1, StY)
  End Sub

#End Region


#Region "Comment AlternativZiel CodeGenerator"

  Private Sub P4201_AltZiele_Anmeldung(ByVal z As Byte)
    SteuStreck_Symbol(StX, StY) = 7  'Anfangsmarke rueckwärts
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 7  'Z_Marke_rückwärts
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    For q As Byte = 1 To z
      SteuStreck_Symbol(StX + (1 + q), StY) = 0  'Uebergang
      SteuStreck_Ausrichtung(StX + (1 + q), StY) = 0
    Next
    SteuStreck_Symbol(StX + 2 + AnzHoriZwiSchritte, StY) = 7  'Fin_marke_rückwärts
    SteuStreck_Ausrichtung(StX + 2 + AnzHoriZwiSchritte, StY) = 1
  End Sub

  Private Sub P4202_AltZiele_Prio(ByVal z As Byte)
    SteuStreck_Symbol(StX, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
    SteuStreck_Symbol(StX + (2 + z), StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + (2 + z), StY) = 0 'nach rechts
  End Sub

  Private Sub P4203_AltZiele_Gemeinsame_Bedingung(ByVal z As Byte)                'alle Gruppen ohne Anmeldung, ohne Prio 
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX + (2 + z), StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + (2 + z), StY) = 0 'nach links
    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 1
    SteuStreck_Symbol(StX + (2 + z), StY + 1) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + (2 + z), StY + 1) = 0 'nach rechts
  End Sub

  ''' <summary>
  ''' This works like P4105, but the upper Ang sits at StX+2+z instead of the fixed StX+5. With z =
  ''' 3 both layouts match.
  ''' </summary>
  Private Sub P4204_AltZiele_ErstwegBedingung_Start_Und_UebergangZumZAltZiel(ByVal z As Byte, ByVal KzMittelstueck As Char)
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 2 + z, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2 + z, StY) = 0 'nach links
    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    If KzMittelstueck = "M" Then                                       ' Es gibt ein Mittelstück vom Weg
      SteuStreck_Symbol(StX + 2, StY + 1) = 7  'Anfangsmarke rueckwärts
      SteuStreck_Ausrichtung(StX + 2, StY + 1) = 1
    Else
      SteuStreck_Symbol(StX + 2, StY + 1) = 0  ' Es gibt KEIN Mittelstück vom Weg
      SteuStreck_Ausrichtung(StX + 2, StY + 1) = 0
    End If
  End Sub

  ''' <summary>
  ''' This draws a vertical run in column StX+2 from row 1 down to row StY-1, plus cells on row StY.
  ''' If StY is 1, the row-1 write replaces the type-6 cell just set.
  ''' </summary>
  Private Sub P4205_AltZiele_AlternativZiel_Mitte()               'a 
    SteuStreck_Symbol(StX, StY) = 0  'Übergang
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 7  'Anfangsmarke rueckwärts
    SteuStreck_Ausrichtung(StX + 1, StY) = 0
    SteuStreck_Symbol(StX + 2, StY) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 2, StY) = 0
    SteuStreck_Symbol(StX + 3, StY) = 7  'Anfangsmarke rueckwaerts
    SteuStreck_Ausrichtung(StX + 3, StY) = 1 'nach oben
    SteuStreck_Symbol(StX + 2, 1) = 7  'Anfangsmarke rueckwaerts
    SteuStreck_Ausrichtung(StX + 2, 1) = 1 'nach oben
    ' Example StY = 5: row 1 gets the marker and rows 2 to 4 get an Ang each. With StY = 0 the
    ' Byte loop limit is -1, which throws OverflowException under the default checked arithmetic.
    For j As Byte = 2 To StY - 1
      SteuStreck_Symbol(StX + 2, j) = 1  'AngSymbol
      SteuStreck_Ausrichtung(StX + 2, j) = 0 'nach links 
    Next
  End Sub

  ''' <summary>
  ''' This is P4205 without the vertical run; row StY ends in a Plus instead of a marker.
  ''' </summary>
  Private Sub P4206_AltZiele_AlternativZiel_Ende()               'a 
    SteuStreck_Symbol(StX, StY) = 0  'Übergang
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 7  'Anfangsmarke rueckwärts
    SteuStreck_Ausrichtung(StX + 1, StY) = 0
    SteuStreck_Symbol(StX + 2, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 1 'nach oben
  End Sub

  ''' <summary>
  ''' The Ang/Plus pairs start at StX+1, one column right of the P4003 layout.
  ''' </summary>
  Private Sub P4207_AltZiele_AltZiel_Bedingung()
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 2, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 1, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    SteuStreck_Symbol(StX + 2, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 2, StY + 1) = 1
  End Sub

  Private Sub P4208_AltZiele_AltZiel_Schalt()                'Schalt, weil Z_w_B als SM 
    SteuStreck_Symbol(StX + 4, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 4, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 5, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 5, StY) = 0 'nach links
    P46_SprungTabelleVerwalten(StX + 4, StY, StX + 5, StY)
  End Sub

  Private Sub P4209_AltZiele_ErstZielBedingung_Mitte()               'Mit Mittelstück
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 2, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 0 'nach links
    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    SteuStreck_Symbol(StX + 2, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 2, StY + 1) = 1 'nach oben	  
  End Sub

  Private Sub P4210_AltZiele_ErstZielBedingung_Ende()
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 2, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 0 'nach links
    SteuStreck_Symbol(StX, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY + 1) = 0
    SteuStreck_Symbol(StX + 1, StY + 1) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    SteuStreck_Symbol(StX + 2, StY + 1) = 5  ' HD_W_links
    SteuStreck_Ausrichtung(StX + 2, StY + 1) = 1 'nach oben	  
  End Sub

  Private Sub P4211_AltZiele_ErstZiel_Schalt()                  'Schalt, weil Erst_Bed_Ende als SM 
    SteuStreck_Symbol(StX, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 0 'nach links
    P46_SprungTabelleVerwalten(StX, StY, StX + 1, StY)
  End Sub

  ''' <summary>
  ''' This registers StX+1 and StX+2, the same cells P4207 uses for a condition.
  ''' </summary>
  Private Sub P4212_AltZiele_AbZweiteZiel_Schalt()                  'Schalt, weil 2. Bed als SM 
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 2, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 0 'nach links
    P46_SprungTabelleVerwalten(StX + 1, StY, StX + 2, StY)
  End Sub

  ''' <summary>
  ''' P4213 and P4214 are P4209 and P4210 shifted one column right. Only the lower StX+3 cell
  ''' differs between them.
  ''' </summary>
  Private Sub P4213_AltZiele_Mittlere_BedMitte()               'Mit Mittelstück
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 2, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 3, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 3, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 1, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    SteuStreck_Symbol(StX + 2, StY + 1) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 2, StY + 1) = 0
    SteuStreck_Symbol(StX + 3, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 3, StY + 1) = 1 'nach oben	  
  End Sub

  Private Sub P4214_AltZiele_Mittlere_BedEnde()               'Mit Mittelstück
    SteuStreck_Symbol(StX + 1, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 1, StY) = 1 'nach rechts
    SteuStreck_Symbol(StX + 2, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 2, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 3, StY) = 1  'AngSymbol
    SteuStreck_Ausrichtung(StX + 3, StY) = 0 'nach links
    SteuStreck_Symbol(StX + 1, StY + 1) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
    SteuStreck_Symbol(StX + 2, StY + 1) = 6  'Uebergang
    SteuStreck_Ausrichtung(StX + 2, StY + 1) = 0
    SteuStreck_Symbol(StX + 3, StY + 1) = 5  'HD_W_links
    SteuStreck_Ausrichtung(StX + 3, StY + 1) = 1 'nach oben	  
  End Sub

#End Region


#Region "Comment Prio CodeGenerator"

  ''' <summary>
  ''' Both Prio patterns are one row and two cells, and neither touches StY+1.
  ''' </summary>
  Private Sub P4301_Prio_Anfang()                'Prioritätsblock Anfang. Der Plus wird rechts platziert.
    SteuStreck_Symbol(StX, StY) = 7  'Anfangsmarke rueckwärts
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 3  'GBS_Start
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
  End Sub

  Private Sub P4302_Prio_Mitte()                   'Plus in der Mitte
    SteuStreck_Symbol(StX, StY) = 9  'PlusSymbol
    SteuStreck_Ausrichtung(StX, StY) = 0
    SteuStreck_Symbol(StX + 1, StY) = 10  'PlusSymbol Gruppenblockende
    SteuStreck_Ausrichtung(StX + 1, StY) = 1
  End Sub

#End Region

End Class
