' Shared routines of the plan class that reset the track grid to its empty defaults, load
' fixed-column settings files, and number the tracks and switches on the grid. All of them work on
' shared tables indexed by grid column x and row y, and they scan only the area between
' Glx_Low/Glx_High and Gly_Low/Gly_High. Symbol 255 marks an empty cell, and 15 is left out of
' track counts. A cell with a symbol below 14 takes its track count from GlSym_AnzGlTyp, which P65
' rebuilds from the wall block file, so P65 has to run before P59 and P61 can produce meaningful
' counts. P61 uses P62 to grow its band tables as it splits the grid at platform columns.
Imports System.IO
Partial Public Class PlanEx_Main

#Region "17========================= Grundstellen setzen"
    ''' <summary>
    ''' Resets every cell of the 101×101 grid tables (indices 0 to 100) to the empty state: symbol
    ''' and start/goal marker 255, numbers and flags zero or False, and the text fields to their
    ''' fixed pattern strings. It then copies the Vor_ defaults into the current plan's geometry and
    ''' limits. Byte counters are enough here because 101, the value at which each loop ends, still
    ''' fits in a byte.
    ''' </summary>
    Public Shared Sub P57_GleisTabellenGrundstellen()

        Dim x As Byte
        Dim y As Byte

        For x = 0 To 100
            For y = 0 To 100

                GlAnl_GleisSymbol(x, y) = 255
                GlAnl_Ausrichtung(x, y) = 0
                GlAnl_Markiert(x, y) = 0
                GlAnl_FehlerNr(x, y) = 0
                GlAnl_StartZiel(x, y) = 255

                GlAnl_GleisNummer(x, y) = 0        '2.4.8.3
                GlAnl_GleisNummer(x, y) = 0        '2.4.8.3
                GlAnl_LfdWeicheId(x, y) = 0        '2.4.8.3
                GlAnl_Ziel(x, y) = False        '2.4.8.3
                GlAnl_Start(x, y) = 0   '2.4.8.3
                GlAnl_WendeGleis(x, y) = False        '2.4.8.3
                GlAnl_ZielKonflikt(x, y) = False        '2.4.8.3
                GlAnl_Knoten(x, y) = "------------"
                GlAnl_Laterne(x, y) = "AAAA----"
                GlAnl_DKWLat(x, y) = "A"c
                GlAnl_DKWLatNr(x, y) = 0
                GlAnl_GBS_FreiKo(x, y) = 0
                GlAnl_GBS_ResKon(x, y) = 0
            Next
        Next

        ' The west and east end-track lists use 255 as their empty marker, the same value that
        ' marks an empty grid symbol.
        For x = 0 To 100
            GlAnl_EndGleiseWest(x) = 255
            GlAnl_EndGleiseOst(x) = 255
        Next

        GlAnl_AnzGleiseAkt = 0
        GlAnl_LaengeAkt = 0
        GlAnl_BreiteAkt = 0
        GlAnl_AnzBahnst_XAchse = 0

        GlAnl_Name = "[Neu]"
        ' The style id is the default track id padded to four digits, so 7 becomes "0007". It is
        ' passed to P68 together with GlAnl_Stil and Vor_GleisId_X.
        GlAnl_StilId = Vor_GleisId.ToString("0000")
        P68_GleisStilBezErmitteln(GlAnl_StilId, GlAnl_Stil, Vor_GleisId_X)

        GlAnl_GlHoehe = Vor_GlHoehe
        GlAnl_Winkel = Vor_Winkel
        GlAnl_Abstand = Vor_Abstand
        GlAnl_Radius = Vor_Radius
        GlAnl_LaengeBahnst = Vor_LgBahnst
        ' The maximum length is the object length scaled by a percentage. For example,
        ' GlAnl_LaengeObj 500 with Vor_MaxLaenge 80 gives 500 * 0.8 = 400.
        GlAnl_LaengeMax = CDbl(GlAnl_LaengeObj) * (Vor_MaxLaenge / 100)
        GlAnl_LaengeWarnKz = False
        ' The warning threshold is four fifths of the maximum length, so a maximum of 400 gives a
        ' warning at 320.
        GlAnl_LaengeWarnung = (GlAnl_LaengeMax / 5) * 4
        ' The maximum width is the track spacing times the allowed number of tracks. For example,
        ' a spacing of 0.05 with Vor_MaxBreite 8 gives 0.4.
        GlAnl_BreiteMax = Vor_Abstand * Vor_MaxBreite
        GlAnl_BreiteWarnKz = False
        P24_BahnstBerechnen()

        KzEckpunkte = False

        KzVeraendert = False

        BauAuspraegung = 0

        ' The switch track arrays restart with 11 slots (0 to 10). WeiGleisNrDim records that
        ' upper bound so that code growing these arrays knows their current size.
        ReDim WeiGleisNr(10)
        ReDim WeiGleisGrust(10)
        WeiGleisNrDim = 10

    End Sub
#End Region

#Region "58========================= Validierungstabelle einlesen"
    ''' <summary>
    ''' Reads the validation file into three tables keyed by symbol and track count, skipping any
    ''' line that starts with "-". Each field is a single character read by 1-based Mid: characters
    ''' 1-2 hold the symbol and character 3 the track count. Characters 5-10 give six ValiTab
    ''' digits, 12-17 give six GlNrTab digits, and 19-26 give eight GlNrTab_SK digits.
    ''' </summary>
    Public Shared Sub P58_ValidierungsTabEinlesen()

        Dim Datei As String
        Dim Zaehler As Byte
        Dim ZeileGelesen As String
        Dim Anz_Gleise As Byte
        Dim Satz As IO.StreamReader
        Dim Symbol As Byte
        Dim ValCode(5) As Byte

        Datei = Pfad_PlanEx & "Einstellungen\Validierung2.txt"

        ' The file is opened before the Try, so an open failure is not covered by Finally. Once
        ' the file is open, Close runs even if CByte throws on a non-digit character.
        Satz = IO.File.OpenText(Datei)
        Try

        While Satz.Peek() > -1

            ZeileGelesen = Satz.ReadLine & Environment.NewLine
            If Mid(ZeileGelesen, 1, 1) <> "-" Then
                Symbol = CByte(Mid(ZeileGelesen, 1, 2))
                Anz_Gleise = CByte(Mid(ZeileGelesen, 3, 1))
                ' Each counter value reads from three column groups. Zaehler 0 reads characters 5,
                ' 12 and 19; Zaehler 5 reads 10, 17 and 24. Values 6 and 7 only read GlNrTab_SK,
                ' at characters 25 and 26.
                For Zaehler = 0 To 7
                    If Zaehler < 6 Then
                        ValiTab(Symbol, Anz_Gleise, Zaehler) = CByte(Mid(ZeileGelesen, Zaehler + 5, 1))
                        GlNrTab(Symbol, Anz_Gleise, Zaehler) = CByte(Mid(ZeileGelesen, Zaehler + 12, 1))
                    End If
                    GlNrTab_SK(Symbol, Anz_Gleise, Zaehler) = CByte(Mid(ZeileGelesen, Zaehler + 19, 1))
                Next
            End If
        End While

        Finally
            Satz.Close()
        End Try

    End Sub
#End Region

#Region "59========================= Anzahl Gleise aktualisieren"
    ''' <summary>
    ''' Recounts the tracks inside the current bounds from zero. Each occupied cell (neither 255 nor
    ''' 15) adds to the total. A symbol below 14 adds GlSym_AnzGlTyp for its symbol and orientation.
    ''' Any other symbol adds the number of leading non-zero entries in GlSym_BahnstGlTeile, which
    ''' is the same for every such cell. For example, entries 2, 1, 3, 0 add 3.
    ''' </summary>
    Public Shared Sub P59_AnzGleiseAktualisieren()

        Dim x As Byte
        Dim y As Byte
        Dim Symbol As Byte
        Dim Ausrichtung As Byte
        Dim k As Byte

        GlAnl_AnzGleiseAkt = 0

        For x = Glx_Low To Glx_High
            For y = Gly_Low To Gly_High

                Symbol = GlAnl_GleisSymbol(x, y)
                Ausrichtung = GlAnl_Ausrichtung(x, y)

                If Symbol <> 255 And Symbol <> 15 Then
                    If Symbol < 14 Then
                        GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt + GlSym_AnzGlTyp(Symbol, Ausrichtung)
                    Else
                        For k = 0 To 9
                            If GlSym_BahnstGlTeile(k) = 0 Then
                                Exit For
                            Else
                                GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt + 1
                            End If
                        Next
                    End If
                End If
            Next
        Next

    End Sub
#End Region

#Region "60========================= Dimension Wege für Dialogplanung anpassen"
    ''' <summary>
    ''' Grows the last dimension of the eight route arrays by 10 and keeps their contents. ReDim
    ''' Preserve may only change the last dimension, so the start (100) and goal (7) dimensions stay
    ''' fixed. It then initialises the indices from the old bound z up to the new bound. For
    ''' example, a bound of 20 becomes 30.
    ''' </summary>
    Public Shared Sub P60_DimDiAnpassenWege()

        Dim x As Byte
        Dim y As Byte
        Dim z As Byte
        Dim i As Byte

        z = DiPla_DimWeg
        DiPla_DimWeg = DiPla_DimWeg + 10

        ReDim Preserve DiPla_Weg_X(100, 7, DiPla_DimWeg)
        ReDim Preserve DiPla_Weg_Y(100, 7, DiPla_DimWeg)
        ReDim Preserve DiPla_Weg_N(100, 7, DiPla_DimWeg)
        ReDim Preserve DiPla_Weg_M(100, 7, DiPla_DimWeg)
        ReDim Preserve DiPla_Weg_S(100, 7, DiPla_DimWeg)
        ReDim Preserve DiPla_Weg_V(100, 7, DiPla_DimWeg)
        ReDim Preserve DiPla_Weg_W(100, 7, DiPla_DimWeg)
        ReDim Preserve DiPla_Weg_R(100, 7, DiPla_DimWeg)

        ' Start entries are read until the first 255, and each goal list until its first 255. Only
        ' routes for used start/goal pairs get the marker values; other rows keep the element
        ' type's default.
        For x = 0 To 100
            If DiPla_StartGleis(x) = 255 Then Exit For
            For y = 0 To 7
                If DiPla_ZielGleise(x, y) = 255 Then Exit For
                For i = z To DiPla_DimWeg
                    ' Coordinates of 255 and the character "X" mark route steps that have not been
                    ' filled.
                    DiPla_Weg_X(x, y, i) = 255
                    DiPla_Weg_Y(x, y, i) = 255
                    DiPla_Weg_N(x, y, i) = False
                    DiPla_Weg_M(x, y, i) = False
                    DiPla_Weg_S(x, y, i) = False
                    DiPla_Weg_V(x, y, i) = "X"c
                    DiPla_Weg_W(x, y, i) = "X"c
                    DiPla_Weg_R(x, y, i) = "X"c
                Next
            Next
        Next

    End Sub
#End Region

#Region "61======================== Gleisnummerierung"
    ''' <summary>
    ''' Numbers tracks in two passes. First the columns are split into bands: the first column found
    ''' to hold a platform (symbol 13) closes the current band at that column, and the next band
    ''' starts one column later. Each band's occupied row range is then found. Finally each band is
    ''' numbered row by row, giving every occupied cell a plant-wide number and a number local to
    ''' its band.
    ''' </summary>
    Public Shared Sub P61_EinzelGleisNumerierung()

        Dim x As Byte
        Dim y As Byte
        Dim GleisSym As Byte
        Dim Ausrichtung As Byte
        Dim Bl As Byte
        Dim k As Byte
        Dim TeilX_Low As Byte

        GlNrAnlage = 1

        '2.4.19.1======== Raster in Zeilen aufteilen ============================
        GleisTeil_Ind = 0
        ' The band index is set to 0 and then incremented, so bands are 1-based and index 0 is not
        ' used.
        Call P62_GleisTeilIndErhoehen()

        TeilX_Low = Glx_Low

        For x = Glx_Low To Glx_High
            For y = Gly_Low To Gly_High
                '2.4.94.5============= GleisSymbol= Bahnsteig ===============
                If GlAnl_GleisSymbol(x, y) = 13 Then
                    ' With Glx_Low 0, Glx_High 20 and platforms in columns 5 and 12, the bands
                    ' become 0-5, 6-12 and 13-20. The Exit For leaves only the row loop, so a
                    ' column with several platform cells closes just one band.
                    GleisTeilX_Low(GleisTeil_Ind) = TeilX_Low
                    GleisTeilX_High(GleisTeil_Ind) = x
                    TeilX_Low = x + 1

                    Call P62_GleisTeilIndErhoehen()

                    Exit For
                End If
            Next
        Next

        GleisTeilX_Low(GleisTeil_Ind) = TeilX_Low
        ' After the For loop, x is Glx_High + 1, so x - 1 closes the last band at Glx_High. If the
        ' last column holds a platform, this band has Low above High and its loops do nothing.
        GleisTeilX_High(GleisTeil_Ind) = x - 1

        ' AnzBl equals the number of bands, because band numbering starts at 1.
        AnzBl = GleisTeil_Ind

        For Bl = 1 To AnzBl
            GleisTeilY_Low(Bl) = 0
            GleisTeilY_High(Bl) = 0
        Next

        For Bl = 1 To AnzBl
            For y = Gly_Low To Gly_High
                For x = GleisTeilX_Low(Bl) To GleisTeilX_High(Bl)

                    If GlAnl_GleisSymbol(x, y) = 255 Then
                    Else
                        ' Rows are scanned in ascending order, so the first occupied row sets the
                        ' low bound while every later occupied row moves the high bound.
                        If GleisTeilY_Low(Bl) = 0 Then
                            GleisTeilY_Low(Bl) = y
                        End If
                        GleisTeilY_High(Bl) = y
                    End If
                Next
            Next
        Next

        '2.4.19.2 ====================== Zeilen bearbeiten =============================
        For Bl = 1 To AnzBl
            ' The block number restarts at 1 for each band, while GlNrAnlage keeps counting across
            ' all bands. For example, if band 1 holds cells with 2 and 1 tracks, they get plant
            ' numbers 1 and 3 and block numbers 1 and 3, and the next band's first cell gets plant
            ' number 4 and block number 1.
            GlNrBlock = 1
            For y = GleisTeilY_Low(Bl) To GleisTeilY_High(Bl)
                For x = GleisTeilX_Low(Bl) To GleisTeilX_High(Bl)
                    GleisSym = GlAnl_GleisSymbol(x, y)
                    Ausrichtung = GlAnl_Ausrichtung(x, y)

                    If GleisSym <> 255 And GleisSym <> 15 Then
                        '2.4.19.2.1  ===================== GleisSymbole ohne Bahnsteig =============
                        GlAnl_GleisNummer(x, y) = GlNrAnlage
                        GlAnl_GleisNrBlock(x, y) = GlNrBlock
                        If GleisSym < 14 Then
                            GlNrAnlage = GlNrAnlage + GlSym_AnzGlTyp(GleisSym, Ausrichtung)
                            GlNrBlock = GlNrBlock + CInt(GlSym_AnzGlTyp(GleisSym, Ausrichtung))

                        Else
                            For k = 0 To 9
                                If GlSym_BahnstGlTeile(k) = 0 Then
                                    Exit For
                                Else
                                    GlNrAnlage = GlNrAnlage + 1
                                    GlNrBlock = GlNrBlock + 1
                                End If
                            Next
                        End If
                    End If

                Next
            Next
        Next

    End Sub
#End Region

#Region "62======================== GleisteilInd erhöhen und Dimension evtl. anpassen"
    ''' <summary>
    ''' Moves to the next band. When the index passes the current upper bound, the four band arrays
    ''' grow by one element with their contents kept. This guarantees that index GleisTeil_Ind is
    ''' valid for the caller's writes that follow.
    ''' </summary>
    Public Shared Sub P62_GleisTeilIndErhoehen()

        GleisTeil_Ind = GleisTeil_Ind + 1
        If GleisTeil_Ind > GleisTeil_Dim Then
            GleisTeil_Dim = GleisTeil_Dim + 1
            ReDim Preserve GleisTeilX_Low(GleisTeil_Dim)
            ReDim Preserve GleisTeilX_High(GleisTeil_Dim)
            ReDim Preserve GleisTeilY_Low(GleisTeil_Dim)
            ReDim Preserve GleisTeilY_High(GleisTeil_Dim)
        End If
    End Sub
#End Region

#Region "64========================= Weichennummerierung"
    ''' <summary>
    ''' Assigns running switch numbers, scanning row by row with y outer and x inner. Each switch
    ''' symbol reserves a block of numbers: 4-8 and 11 take one, 9 takes two, 10 takes four, and 12
    ''' takes one only in orientation 0 or 2. Every other cell is set to 0. For example, symbols 9,
    ''' 10 and 4 in scan order get 1, 3 and 7, and the next switch gets 8.
    ''' </summary>
    Public Shared Sub P64_WeichenNumerierung()

        Dim x As Byte
        Dim y As Byte
        Dim GleisSym As Byte
        Dim Ausrichtung As Byte

        WeichenNr = 1

        For y = Gly_Low To Gly_High
            For x = Glx_Low To Glx_High

                GleisSym = GlAnl_GleisSymbol(x, y)
                Ausrichtung = GlAnl_Ausrichtung(x, y)


                Select Case GleisSym
                    Case 4, 5, 6, 7, 8, 11
                        GlAnl_LfdWeicheId(x, y) = WeichenNr
                        WeichenNr = WeichenNr + 1
                    Case 9
                        GlAnl_LfdWeicheId(x, y) = WeichenNr
                        WeichenNr = WeichenNr + 2
                    Case 10
                        GlAnl_LfdWeicheId(x, y) = WeichenNr
                        WeichenNr = WeichenNr + 4
                        ' With the lantern option on, symbol 10 also takes a lantern number that
                        ' continues from the current DKWLatNr, which this routine does not reset.
                        ' Past 9999 the counter is set to 9902 and a warning is raised.
                        If BS1_DKW_Laterne = True Then
                            GlAnl_DKWLatNr(x, y) = DKWLatNr
                            DKWLatNr = DKWLatNr + 1
                            If DKWLatNr > 9999 Then
                                DKWLatNr = 9902
                                ' P98 runs before the error type, code and detail flag are set,
                                ' and P99 runs after them, so the warning is handled with exactly
                                ' these values.
                                Call P98_FehlerBehandlungGrundstellen()
                                Fehl_Art = "W"c
                                Fehl_Code = "W-C01-P6401"
                                Fehl_Detail = True
                                Call P99_FehlerBehandlung()
                            End If
                        End If
                    Case 12
                        If Ausrichtung = 0 Or _
                            Ausrichtung = 2 Then
                            GlAnl_LfdWeicheId(x, y) = WeichenNr
                            WeichenNr = WeichenNr + 1
                        Else
                            GlAnl_LfdWeicheId(x, y) = 0
                        End If
                    Case Else
                        GlAnl_LfdWeicheId(x, y) = 0
                End Select
            Next
        Next

    End Sub
#End Region


#Region "65========================= Parameterdefinitionen für Blöcke lesen"
    ' 2.4.2.16.3  Paramterdefinitionen für Blöcke   ================
    ' Folgende Einstellungen können in Dateien abgelegt werden:
    '      Dateiname                     Inhalt
    ' Blockparm_WI.txt           Definitionen für Innenboden 12 Winkel und 5 Höhenlagen(04, (08, 12) 
    ' Blockparm_WA.txt           Definitionen für 12 Winkel 4 Varianten der Kurvigkeit
    Public Shared Sub P65_BlockParameterLesen(ByRef Para_Winkel As Single, _
                                              ByRef Para_Abstand As Single, _
                                              ByRef Para_Radius As Single, _
                                              ByRef KzMeldung As Byte)

        ' P95 first derives the geometry values and may set KzSymbolFehler, which ends the routine
        ' early. Otherwise it reads the WI file into the address and length tables and fills the
        ' height differences. It then reads the WALL file into the per-position block attributes
        ' and finally rebuilds GlSym_AnzGlTyp from what was read.
        Dim Datei As String
        Dim Zaehler As Byte
        Dim ZeileGelesen As String
        Dim Satz As IO.StreamReader
        Dim Para_Hoehe As Byte
        Dim Para_Winkel_Deg As Single
        Dim Para_Parameter As String
        Dim Para_Wert As Single
        Dim Wert_Wall As Byte
        Dim Block As Byte
        Dim Lfd_GleisNr As Byte
        Dim j As Byte
        Dim k As Byte

        '2.4.7.2.4 Die Parameterdatei "Blockparm_Int_Wall.txt" wird aktuell für alle Höhen bearbeitet
        Call P95_GleisParameterBerechnen(Para_Winkel, Para_Abstand, Para_Radius, _
                                         KzMeldung, Para_Hoehe, Para_Winkel_Deg)

        If KzSymbolFehler = True Then   '2.4.13.8.3
            Exit Sub
        End If


        '3.4.x.x.1   ======== Parameterdatei Blockparm_Int lesen ================
        Datei = Pfad_PlanEx & "Einstellungen\Blockparm_WI.txt"

        Satz = File.OpenText(Datei)
        Try

        While Satz.Peek() > -1
            ZeileGelesen = Satz.ReadLine
            If Mid(ZeileGelesen, 1, 1) <> "-" Then
                Block = CByte(Mid(ZeileGelesen, 1, 2))
                Lfd_GleisNr = CByte(Mid(ZeileGelesen, 4, 1))
                ' WI layout: characters 1-2 hold the block, 4 the track, and 6 a 1-based position,
                ' turned here into an index (1 becomes 0). Characters 8-16 and 18-26 are
                ' nine-character parameter texts that P96 resolves to a value.
                Zaehler = CByte(Mid(ZeileGelesen, 6, 1)) - 1
                Para_Parameter = Mid(ZeileGelesen, 8, 9)
                Call P96_ParamterVariablenEinsetzen(Para_Parameter, Para_Wert) '2.4.10.4
                ' Values are scaled by 100, the same factor used for the height differences below,
                ' which are marked cm. For example, 0.45 is stored as 45.
                GBlock_Adresse(Block, Lfd_GleisNr, Zaehler) = Para_Wert * 100
                Para_Parameter = Mid(ZeileGelesen, 18, 9)
                Call P96_ParamterVariablenEinsetzen(Para_Parameter, Para_Wert)
                GBlock_Laenge(Block, Lfd_GleisNr, Zaehler) = Para_Wert * 100

            End If
        End While

        ' This assignment sits inside the Try after the read loop, so it is skipped if any line
        ' fails to parse.
        ParmWinkel = CByte(GlAnl_Winkel)

        Finally
            Satz.Close()
        End Try

        '2.4.10.4.4  ==========Höhenunterschiede ===================
        BlockTab_HoehenDiff(0) = 0 'cm
        ' The height index picks a level: 0 is flat, 1 and 3 are minus and plus Hoehe_Diff, and 2
        ' and 4 are minus and plus half the track spacing, all times 100. A spacing of 0.05 gives
        ' -2.5 and 2.5.
        BlockTab_HoehenDiff(1) = Hoehe_Diff * 100 * -1 'cm
        BlockTab_HoehenDiff(2) = GlAnl_Abstand * 100 / 2 * -1 'cm
        BlockTab_HoehenDiff(3) = Hoehe_Diff * 100 'cm
        BlockTab_HoehenDiff(4) = GlAnl_Abstand * 100 / 2 'cm

        '3.4.x.x.2   ======== Parameterdatei Blockparm_Wall lesen ================
        Datei = Pfad_PlanEx & "Einstellungen\Blockparm_WALL.txt"

        Satz = File.OpenText(Datei)
        Try

        While Satz.Peek() > -1

            ZeileGelesen = Satz.ReadLine
            If Mid(ZeileGelesen, 1, 1) <> "-" Then
                Block = CByte(Mid(ZeileGelesen, 1, 2))
                Lfd_GleisNr = CByte(Mid(ZeileGelesen, 5, 1))
                ' An "=" in character 6 makes this track copy all 15 attributes for positions 0-7
                ' from the track named in character 7. Because the copy happens while reading,
                ' that track's lines must come earlier in the file.
                If Mid(ZeileGelesen, 6, 1) = "=" Then
                    Wert_Wall = CByte(Mid(ZeileGelesen, 7, 1))
                    For Zaehler = 0 To 7

                        GBlock_LfdGlNr(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_LfdGlNr(Block, Wert_Wall, Zaehler)

                        GBlock_GleisTyp(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_GleisTyp(Block, Wert_Wall, Zaehler)

                        GBlock_KzHoehe(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_KzHoehe(Block, Wert_Wall, Zaehler)

                        GBlock_KzWinkel(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_KzWinkel(Block, Wert_Wall, Zaehler)

                        GBlock_Kruemmung(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Kruemmung(Block, Wert_Wall, Zaehler)

                        GBlock_Ext_Anf(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Ext_Anf(Block, Wert_Wall, Zaehler)

                        GBlock_Ext_End(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Ext_End(Block, Wert_Wall, Zaehler)

                        GBlock_Int_Anf(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Int_Anf(Block, Wert_Wall, Zaehler)

                        GBlock_Int_End(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Int_End(Block, Wert_Wall, Zaehler)

                        GBlock_Int_Abz(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Int_Abz(Block, Wert_Wall, Zaehler)

                        GBlock_Int_Koa(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Int_Koa(Block, Wert_Wall, Zaehler)

                        GBlock_Fol_Anf(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Fol_Anf(Block, Wert_Wall, Zaehler)

                        GBlock_Fol_End(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Fol_End(Block, Wert_Wall, Zaehler)

                        GBlock_Fol_Abz(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Fol_Abz(Block, Wert_Wall, Zaehler)

                        GBlock_Fol_Koa(Block, Lfd_GleisNr, Zaehler) = _
                        GBlock_Fol_Koa(Block, Wert_Wall, Zaehler)
                    Next
                Else
                    ' Otherwise each line fills one position. Character 10 gives the 1-based
                    ' position and is also stored as GBlock_LfdGlNr, so every filled position is
                    ' non-zero. The other attributes are single digits at fixed columns from 15 to
                    ' 70.
                    Zaehler = CByte(Mid(ZeileGelesen, 10, 1)) - 1
                    GBlock_LfdGlNr(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 10, 1))
                    GBlock_GleisTyp(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 15, 1))
                    GBlock_KzHoehe(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 19, 1))
                    GBlock_KzWinkel(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 23, 1))
                    GBlock_Kruemmung(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 27, 1))

                    GBlock_Ext_Anf(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 32, 1))
                    GBlock_Ext_End(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 36, 1))
                    GBlock_Int_Anf(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 41, 1))
                    GBlock_Int_End(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 45, 1))
                    GBlock_Int_Abz(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 49, 1))
                    GBlock_Int_Koa(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 53, 1))
                    GBlock_Fol_Anf(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 58, 1))
                    GBlock_Fol_End(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 62, 1))
                    GBlock_Fol_Abz(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 66, 1))
                    GBlock_Fol_Koa(Block, Lfd_GleisNr, Zaehler) = CByte(Mid(ZeileGelesen, 70, 1))

                End If
            End If
        End While

        Finally
            Satz.Close()
        End Try

        '2.4.22
        '                        Gleissymbol             GleisSym                AnzGlTyp
        '                        Anzahl (Gleise)         OhneBahnst              Bahnsteig
        '                            0    1    2         3   6   9 10  11         12  13  14
        'Bahnsteig    13     =                                                     1   0   0
        'Sperrsignal EinFah  =                                                     0   0   1 
        'Flankenschutz       2 2                         1   0   0               0   0   0
        'EinfahWeiche    4   ≥ 2 (Trapez laut Merkmal)    1   1  (1) 2  (2)        0   0   0
        '                5   ≥ 3 (Trapez laut Merkmal)    1   1   1  (1) 2  (2)     0   1   0
        '                6       3                       1   1   1  (2) 3  (4)     0   0   0
        '                7                                                         0   0   1 
        '                8    1  2                      1   0   0   1   0         0   0   0
        '                9       3(6)                    2   1   2                 0   0   1 
        '                11      3                       1   1   1                0   1   0
        '                10      4(12)                   3   1   2                 0   0   1 
        'BahnhofsWeiche 12      2   (Winkel laut Merkmal)  1   0   0               1   0   0

        For j = 0 To 13
            For k = 0 To 3
                ' The counts are cleared first so that a repeated call does not add onto the
                ' previous totals.
                GlSym_AnzGlTyp(j, k) = 0
            Next
        Next

        ' The track count for each symbol and orientation is the number of its eight positions
        ' with a non-zero GBlock_LfdGlNr, with the block index used as the symbol. Only
        ' orientations 0-3 are counted. For example, three filled positions give a count of 3.
        For j = 0 To 13
            For k = 0 To 3
                For Zaehler = 0 To 7
                    If GBlock_LfdGlNr(j, k, Zaehler) = 0 Then
                    Else
                        GlSym_AnzGlTyp(j, k) = GlSym_AnzGlTyp(j, k) + 1
                    End If
                Next
            Next
        Next

    End Sub
#End Region

End Class
