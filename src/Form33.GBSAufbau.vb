' Builds a block file of track pieces that frame a control panel, and fills a parallel symbol list
' for that panel. P65_GBSGeruestErstellen sizes the frame from the grid bounds, assigns signature
' numbers, picks the row length and the tracks per row, writes the header, and then has
' P66_GleisParameter emit one track per cell plus one closing track. P66 puts each track's
' geometry and links into form-level fields before handing the stream to P08_GleisSchreiben.
' P67_GBS_SymboleAufbereiten reads the row counts and lengths that P65 stored. It adds fixed
' control symbols, then one entry per used grid cell, where P67A–P67D add signal, start, target
' and reverse entries.
Imports System.IO
Partial Public Class Form33
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' xl..xh and yl..yh are the grid columns and rows that become frame cells; yh is later reused
    ''' for the panel row count.
    ''' </summary>
    Private Sub P65_GBSGeruestErstellen(ByVal xl As Byte, ByVal xh As Byte, ByVal yl As Byte, ByVal yh As Byte)
        ' - - - - - - -  GBS-Rechtecke erstellen für Anschluss - Sektionen im Block-Editor  - - - - - - -
        Dim GBS_Name As String
        Dim max As Byte   ' Anzahl zu berücksichtigende Symbole
        Dim z2 As Byte    ' Zählvariablen
        Dim z3 As Byte
        Dim temp As Short
        Dim IdNr_inGBSListe2 As Short
        Dim Adr_Breite_imSymbol As Single
        Dim Adr_Hoehe As Integer
        Dim LfdIdNr_Blocksegment As Integer
        Dim Till_Rad As Byte
        Dim Nachlauf As Byte

        ' The block file goes into a folder named after the layout, with an extra PlanEx_Anlagen
        ' level when KzPlanExOrdner is set; the folder is created if it is missing.
        If PlanEx_Main.KzPlanExOrdner Then
            GBS_Name = Pfad_EEP & "Blocks\Track_objects_waterway\PlanEx_Anlagen\" & _
                       PlanEx_Main.GlAnl_Name
        Else
            GBS_Name = Pfad_EEP & "Blocks\Track_objects_waterway\" & PlanEx_Main.GlAnl_Name
        End If

        If Directory.Exists(GBS_Name) = True Then
            ' Pfad bleibt unverändert
        Else
            Directory.CreateDirectory(GBS_Name)
        End If

        ' FileMode.Create truncates any earlier file of the same name. The Finally block closes
        ' the stream even when a later step throws.
        Dim BlockFileStream As New FileStream(GBS_Name & "\" & PlanEx_Main.GlAnl_Name & "_GBS.bl9", FileMode.Create)
        Dim BlockBinary As Object = New BinaryWriter(BlockFileStream)
        Try

        ' max is the number of grid rows, e.g. yl=2, yh=5 gives 4.
        max = CByte(yh - yl) + 1
        PlanEx_Main.GBS_AnzZeilen = max

        ' The frame height is stored as a negative value: 4 rows gives -(400+400)-300 = -1100.
        Rahmen_Hoehe = 400 + max * 100
        Rahmen_Hoehe = Rahmen_Hoehe * -1
        Rahmen_Hoehe = Rahmen_Hoehe - 300

        GBS_AnzGesSymb = 0
        ' The double loop only counts cells, so GBS_AnzGesSymb ends as columns times rows.
        For z2 = xl To xh
            For z3 = yl To yh
                GBS_AnzGesSymb = GBS_AnzGesSymb + 1
            Next
        Next

        ' - - - - - - - - - - - - - - - - - - - - - - - - - - - -
        For IdNr_inGBSListe2 = 1 To (GBS_AnzGesSymb - 1)
            ' When the index reaches one below the current upper bound, the signature array grows
            ' by 100 slots, keeping earlier entries, so the write below stays in range.
            If (IdNr_inGBSListe2 = (Dim_LfdSigNrGBS - 1)) Then
                Dim_LfdSigNrGBS = Dim_LfdSigNrGBS + 100
                ReDim Preserve LfdSigNrGBS(Dim_LfdSigNrGBS)
            End If
            ' Consecutive tracks get signatures 60 apart, starting from the running Signr, which
            ' stays advanced for later callers.
            LfdSigNrGBS(IdNr_inGBSListe2) = Signr
            Signr = Signr + 60
        Next IdNr_inGBSListe2
        ' - - - - - - - - - - - - - - - - - - - - - - - - - - - -

        Rahmen_Breite = 400
        ' Each column adds 200 to a base of 400, and 1000 more is added after the loop: columns
        ' 1..10 give 400+2000+1000 = 3400.
        For z2 = xl To xh
            Rahmen_Breite = Rahmen_Breite + 200
        Next
        Rahmen_Breite = Rahmen_Breite + 400
        Rahmen_Breite = Rahmen_Breite + 600

        ' These counts come from the layout bounds Glx/Gly, not from xl..yh. GBS_AnzZeilen is two
        ' more than the layout rows, which matches the starts that P67 computes for layout rows
        ' 1..GBS_AnzZeilen-2.
        GBS_AnzZeilen = Gly_High - Gly_Low + 3  ' Eine Zeile mehr für Abstandsraum
        ' GBS_LngZeilen is always even. For example, layout columns 1..40 give (39+4)*2 = 86.
        GBS_LngZeilen = (Glx_High - Glx_Low + 4) * 2  ' Zwei bzw. einen Raum mehr für Abstandsraum

        ' Wenn Platz dann 3 bis 7 Gleise pro Zeile vorsehen, um die Anzahl
        ' an Zeilen überschaubar zu halten
        Select Case GBS_LngZeilen
            ' Up to 100 the row length is kept and 3 tracks are used. Above 300 the length is
            ' capped at 100 and more tracks per row take the remainder.
            Case Is < 101
                GBS_AnzGleiseProGBSZeile = 3
            Case Is < 201
                ' Since GBS_LngZeilen is even, the halving is exact; an odd half is rounded up to
                ' stay even: 150 gives 75, then 76.
                temp = CShort(GBS_LngZeilen / 2)
                If temp Mod 2 = 0 Then
                    GBS_LngZeilen = CShort(temp)
                Else
                    GBS_LngZeilen = CShort(temp + 1)
                End If
                GBS_AnzGleiseProGBSZeile = 4
            Case Is < 301
                GBS_LngZeilen = 100
                GBS_AnzGleiseProGBSZeile = 5
            Case Is < 401
                GBS_LngZeilen = 100
                GBS_AnzGleiseProGBSZeile = 6
            Case Else
                GBS_LngZeilen = 100
                GBS_AnzGleiseProGBSZeile = 7
        End Select

        BlockBinary.Write(Datei_Kennung_SK)
        BlockBinary.Write(Rahmen_Breite)
        BlockBinary.Write(Rahmen_Hoehe)
        BlockBinary.Write(Anzahl_Immos)
        ' The track count in the header is rows times tracks per row from the loop below, plus one
        ' for the closing track written after it.
        BlockBinary.Write(CShort(GBS_AnzZeilen * GBS_AnzGleiseProGBSZeile) + 1)

        Gleisstil_ID = 320  ' 32 Pixel breit und 400 hoch

        ' Each panel row is 100 units below the previous one. With Rahmen_Hoehe -1100, row 1 sits
        ' at 1100-100-100 = 900 and row 2 at 800.
        For z3 = 1 To GBS_AnzZeilen
            Adr_Breite_imSymbol = 200.0!

            Adr_Hoehe = Rahmen_Hoehe * -1 - 100 - z3 * 100

            For z2 = 1 To GBS_AnzGleiseProGBSZeile

                ' Only the last track of a row gets Till_Rad 3. P66 uses it to choose a different
                ' track type and to link that track only backwards.
                If z2 = 1 Then
                    Till_Rad = 0  ' 0 Grad
                    Nachlauf = 0  ' keiner
                ElseIf z2 = GBS_AnzGleiseProGBSZeile Then
                    Till_Rad = 3  ' 180 Grad
                    Nachlauf = 0  ' keiner
                Else
                    Till_Rad = 0  ' 0 Grad
                    Nachlauf = 0  ' keiner
                End If

                P66_GleisParameter(BlockFileStream, Adr_Breite_imSymbol, Adr_Hoehe, LfdIdNr_Blocksegment, _
                            Till_Rad, Nachlauf, z2, z3, xl, xh, yl, yh)

                ' X advances by the length that P66 gives the track just written: 600 after the
                ' first, and GBS_LngZeilen*100 after each middle one. Track X positions for 3 per
                ' row and length 86 are 200, 800, 9400.
                If z2 = 1 Then
                    Adr_Breite_imSymbol = Adr_Breite_imSymbol + 600  ' Raum für Schalter-Gruppe links
                ElseIf z2 = GBS_AnzGleiseProGBSZeile Then
                    ' das war das letzte Gleis
                Else
                    Adr_Breite_imSymbol = Adr_Breite_imSymbol + (GBS_LngZeilen * 100)
                End If
            Next
        Next

        ' - - - - - - - - - - - - - - Bloecke an den Linien entlang - - - - - - - - - - - - - - - - -

        z2 = 1  ' 3-feldrige Zeile
        ' The closing track is placed as track 1 of a row one step below the last panel row.
        ' Nachlauf 9 tells P66 to size it from the layout version string.
        yh = GBS_AnzZeilen
        z3 = yh  ' letzte Zeile
        Till_Rad = 3
        Nachlauf = 9
        ' Adr_Hoehe still holds the last row's height from the loop, so this places the closing
        ' track 100 lower.
        Adr_Hoehe = Adr_Hoehe - 100
        ' LfdIdNr_Blocksegment is passed ByRef and keeps counting, so the closing track gets the
        ' next ID after all panel tracks.
        P66_GleisParameter(BlockFileStream, 200, Adr_Hoehe, LfdIdNr_Blocksegment, _
                                Till_Rad, Nachlauf, z2, z3, 1, GBS_AnzGleiseProGBSZeile, 1, yh)

        ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
        TextBox1.Text = ""
        TextBox2.Text = ""

        ' Flush runs only on success; Close in Finally runs on every path.
        BlockFileStream.Flush()
        Finally
            BlockFileStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' All parameters are ByRef, so changes to Nachlauf and LfdIdNr reach the caller. The track
    ''' data goes out through form-level fields, not through the stream argument.
    ''' </summary>
    Private Sub P66_GleisParameter(ByRef BlockBinary As FileStream, _
        ByRef Adr_Breite_imSymbol As Single, ByRef Adr_Hoehe As Integer, ByRef LfdIdNr As Integer, _
        ByRef Till_Rad As Byte, ByRef Nachlauf As Byte, ByRef Ausgang As Byte, ByRef Zeile As Byte, _
        ByRef xl As Byte, ByRef xh As Byte, ByRef yl As Byte, ByRef yh As Byte)
        ' - - - - - - -  GBS-Rechtecke erstellen für Anschluss - Sektionen im Block-Editor  - - - - - - -

        Dim Signal_Abstand As Single
        Dim Anlagen_Version_Nr As String
        Dim GBS_FeldGroesse As Long
        Dim GBS_FeldGroesse_x As Short
        Dim GBS_ist_MultiBlock As Boolean   ' Kennzeichen für eigene GBS-Geometrie
        Dim Blocklaenge_x As Single

        ' Nachlauf 9 only marks the closing track; it is turned into 1 here, so the direction
        ' lookup below uses entry 1.
        If Nachlauf = 9 Then
            Nachlauf = 1
            GBS_ist_MultiBlock = True
            ' Two-digit fields are cut from fixed character positions of Anlage_Version. The first
            ' becomes the base block length; the other three are combined as a*10 + b*10 + c.
            Signal_Abstand = Convert.ToSingle(Mid(Anlage_Version, 31, 2))
            Blocklaenge_x = Signal_Abstand
            Signal_Abstand = Convert.ToSingle(Mid(Anlage_Version, 42, 2)) * 10
            Signal_Abstand += Convert.ToSingle(Mid(Anlage_Version, 45, 2)) * 10
            Signal_Abstand += Convert.ToSingle(Mid(Anlage_Version, 48, 2))

            ' The combined value is written as three digits after "400," and parsed with the
            ' current culture. For example, 123 gives the text "400,123", which is then added to
            ' the base length.
            Anlagen_Version_Nr = "400,   "
            Mid(Anlagen_Version_Nr, 5, 3) = Signal_Abstand.ToString("000")
            Signal_Abstand = Convert.ToSingle(Anlagen_Version_Nr)
            Blocklaenge_x = Blocklaenge_x + Signal_Abstand
            ' GBS_FeldGroesse_x is only set here. For ordinary tracks it stays 0, so the ID check
            ' against it further down never matches, because IDs start at 1.
            GBS_FeldGroesse_x = CShort(Blocklaenge_x) ' Länge des Blocks in 100ern
        Else
            GBS_ist_MultiBlock = False
        End If

        ' Grund-Geometrie und Parameter für das Gleisstück festlegen

        GUID1_4 = GBlock_GUID1_4(GBlock_GleisTyp(Till_Rad, 0, 0))
        GUID5_8 = GBlock_GUID5_8(GBlock_GleisTyp(Till_Rad, 0, 0))
        GUID9_12 = GBlock_GUID9_12(GBlock_GleisTyp(Till_Rad, 0, 0))
        GUID13_16 = GBlock_GUID13_16(GBlock_GleisTyp(Till_Rad, 0, 0))

        Kruemmung = 0.0F
        Torsion = 0.0F
        Fuehrungsv = 0.0F

        ' The lengths mirror the X steps in P65: the first track is 600, the last track of a row
        ' is 200, and middle tracks are GBS_LngZeilen*100. Case 1 is tested first, so a one-track
        ' row would get 600.
        Select Case Ausgang
            Case 1
                Laenge = 600.0F
            Case Is = GBS_AnzGleiseProGBSZeile
                Laenge = 200.0F
            Case Else
                Laenge = CSng(GBS_LngZeilen * 100)
        End Select

        AnfClsId = GBlock_GUID1_4(SBlock_GleisTyp(Till_Rad, 0, 0))

        Pos_X = Adr_Breite_imSymbol
        Pos_Y = Adr_Hoehe
        ' The closing track's Z is its block length times 100. Ordinary tracks take RefNr_GBS/10,
        ' which then drops by one, so each later track sits 0.1 lower.
        If GBS_ist_MultiBlock Then
            Pos_Z = Blocklaenge_x * 100.0!
        Else
            Pos_Z = CSng(RefNr_GBS / 10)  ' Strecke 1 m = 10 Einheiten
            RefNr_GBS = RefNr_GBS - 1
        End If

        ' The direction and normal vectors come from one angle table row chosen through Nachlauf;
        ' the binormal is fixed upward.
        Dir_X = BlockTab_AbzwWinkel_SK(BBlock_KzWinkel(Nachlauf), 0)
        Dir_Y = BlockTab_AbzwWinkel_SK(BBlock_KzWinkel(Nachlauf), 1)
        Dir_Z = 0.0!
        Nor_X = BlockTab_AbzwWinkel_SK(BBlock_KzWinkel(Nachlauf), 2)
        Nor_Y = BlockTab_AbzwWinkel_SK(BBlock_KzWinkel(Nachlauf), 3)
        Nor_Z = 0.0!
        Bin_X = 0.0!
        Bin_Y = 0.0!
        Bin_Z = 1.0!

        ' The shared counter is advanced before use, so IDs are 1-based and also index the
        ' signature list that P65 filled.
        LfdIdNr = LfdIdNr + 1
        Gleis_ID = LfdIdNr

        Signatur = LfdSigNrGBS(LfdIdNr)
        ErstFolge3 = 0  ' 0 bei GBS
        ErstFolge4 = 0  ' 0 bei GBS

        ' The links depend on the track's role. The closing track links its start to track 2. The
        ' last track of a row links its start to the previous track. Other tracks link to the next
        ' track, and also to the previous one unless they open the row.
        Select Case Till_Rad
            Case 3
                ' A match only happens for the closing track when its ID equals the computed block
                ' length; it then gets no links at all.
                If Gleis_ID = GBS_FeldGroesse_x Then
                    VerbAnf_ID = 0
                    VerbAnf_Sig = 0
                    VerbEnd_ID = 0
                    VerbEnd_Sig = 0
                    ErstFolge1 = 0
                    ErstFolge2 = 0
                Else
                    Select Case Nachlauf
                        Case 1  '  90 Grad
                            VerbAnf_ID = 2
                            VerbAnf_Sig = LfdSigNrGBS(2)
                            ErstFolge1 = 1
                            VerbEnd_ID = 0
                            VerbEnd_Sig = 0
                            ErstFolge2 = 1  ' Gilt nur für ErstFolge3/4 = 0 bei GBS / SBS / Text
                        Case 0  '   0 Grad
                            VerbAnf_ID = LfdIdNr - 1
                            VerbAnf_Sig = LfdSigNrGBS(VerbAnf_ID)
                            ErstFolge1 = 2
                            VerbEnd_ID = 0
                            VerbEnd_Sig = 0
                            ErstFolge2 = 0  ' Gilt nur für ErstFolge3/4 = 0 bei GBS / SBS / Text
                    End Select
                End If
            ' Ausgang 2 is the first middle track of a row; it always links both ways.
            Case Else
                Select Case Ausgang
                    Case Is = 2
                        VerbAnf_ID = LfdIdNr - 1
                        VerbAnf_Sig = LfdSigNrGBS(VerbAnf_ID)
                        VerbEnd_ID = LfdIdNr + 1
                        VerbEnd_Sig = LfdSigNrGBS(VerbEnd_ID)
                        ErstFolge1 = 1
                        ErstFolge2 = 1  ' Gilt nur für ErstFolge3/4 = 0 bei GBS / SBS / Text
                    Case Else
                        ' The first track of a row has no predecessor, so only its end link is set
                        ' here.
                        If Ausgang <> 1 Then
                            VerbAnf_ID = LfdIdNr - 1
                            VerbAnf_Sig = LfdSigNrGBS(VerbAnf_ID)
                        End If
                        VerbEnd_ID = LfdIdNr + 1
                        VerbEnd_Sig = LfdSigNrGBS(VerbEnd_ID)
                        ErstFolge1 = 2
                        ErstFolge2 = 1  ' Gilt nur für ErstFolge3/4 = 0 bei GBS / SBS / Text
                End Select
        End Select

        ' P08_GleisSchreiben receives only the stream, so every field above must be set before
        ' this call.
        P08_GleisSchreiben(BlockBinary)
    End Sub

    ''' <summary>
    ''' The index fields set below (EinAus, Status, Reset, Logo) are panel track numbers. Track n is
    ''' in panel row (n-1)\k+1, where k is the number of tracks per row.
    ''' </summary>
    Private Sub P67_GBS_SymboleAufbereiten()
        ' - - - - - - - - - - - - - - - - - - -
        ' - GBS aufbauen.
        ' - Siehe Tabelle im Excel -TTS1120-
        ' - - - - - - - - - - - - - - - - - - -
        Dim GBS_ZeilenStart(GBS_AnzZeilen - 1) As Short
        Dim i As Short
        Dim PosInGleis As Single
        Dim zeile As Byte
        Dim startGBS As Short
        Dim z As Byte
        Dim X As Short, Y As Short
        Dim KzStart_ist_GBS As Boolean
        Dim KzZiel_ist_GBS As Boolean

        ' LOGO sonst leer
        If GBS_AnzZeilen > 3 Then
            ' With more than three rows the logo goes on track 1; otherwise it goes on the last
            ' track of row 1.
            GBS_Gleis_Logo = 1
        Else
            GBS_Gleis_Logo = GBS_AnzGleiseProGBSZeile
        End If

        ' Lage der Status-Zeilen in Abhängigkeit GBS-Höhe
        Select Case GBS_AnzZeilen
            ' The three control entries go on the first tracks of consecutive rows, starting lower
            ' on taller panels. With k=3 and fewer than 4 rows, they are on tracks 1, 4 and 7.
            Case Is < 4
                GBS_Gleis_EinAus = 1
                GBS_Gleis_Status = GBS_AnzGleiseProGBSZeile + 1
                GBS_Gleis_Reset = GBS_AnzGleiseProGBSZeile * 2 + 1
            Case Is < 5
                GBS_Gleis_EinAus = GBS_AnzGleiseProGBSZeile + 1
                GBS_Gleis_Status = GBS_AnzGleiseProGBSZeile * 2 + 1
                GBS_Gleis_Reset = GBS_AnzGleiseProGBSZeile * 3 + 1
            Case Else
                GBS_Gleis_EinAus = GBS_AnzGleiseProGBSZeile * 2 + 1
                GBS_Gleis_Status = GBS_AnzGleiseProGBSZeile * 3 + 1
                GBS_Gleis_Reset = GBS_AnzGleiseProGBSZeile * 4 + 1
        End Select
        ' Position für Gleis des LOGOS, Start-Gleise berechnen
        For i = 1 To GBS_AnzZeilen - 2
            ' Layout row i starts on the second track of panel row i+1. With k=3, row 1 starts at
            ' 5 and row 2 at 8. Slot 0 and the last slot stay unused.
            GBS_ZeilenStart(i) = 2 + CShort(i * GBS_AnzGleiseProGBSZeile)
        Next

        'GBS füllen
        ' Steuer-Gleis 1
        GBS_Index = 0  ' GBS_Index vor der ersten Zuteilung auf 0 setzen
        ' Each entry is written at GBS_Index after a call to P97_Naechster_GBS_Index. Setting 0
        ' first makes the numbering start fresh.
        Call P97_Naechster_GBS_Index()
        GBS_GleisNr(GBS_Index) = GBS_Gleis_EinAus  ' Zeile für die Status-Register
        GBS_PosInGleis(GBS_Index) = 2
        GBS_Name(GBS_Index) = GBSSym_Name(19, 0)
        GBS_Typ(GBS_Index) = GBSSym_Typ(19, 0)

        ' Steuer-Gleis 2
        Call P97_Naechster_GBS_Index()
        GBS_GleisNr(GBS_Index) = GBS_Gleis_Reset  ' Zeile für die Status-Register
        GBS_PosInGleis(GBS_Index) = 2
        GBS_Name(GBS_Index) = GBSSym_Name(20, 0)
        GBS_Typ(GBS_Index) = GBSSym_Typ(20, 0)

        ' Steuer-Gleis 3
        Call P97_Naechster_GBS_Index()
        GBS_GleisNr(GBS_Index) = GBS_Gleis_Status  ' Zeile für die Status-Register
        GBS_PosInGleis(GBS_Index) = 2
        GBS_Name(GBS_Index) = GBSSym_Name(26, 0)
        GBS_Typ(GBS_Index) = GBSSym_Typ(26, 0)

        ' Logo-Differentialgleis
        Call P97_Naechster_GBS_Index()
        GBS_GleisNr(GBS_Index) = GBS_Gleis_Logo  ' Zeile für die Status-Register
        ' On short panels the logo shares the last track of row 1, so it moves to the track's
        ' start position.
        If GBS_AnzZeilen > 3 Then
            GBS_PosInGleis(GBS_Index) = 2
        Else
            GBS_PosInGleis(GBS_Index) = 0.5
        End If
        GBS_Name(GBS_Index) = GBSSym_Name(22, 0)
        GBS_Typ(GBS_Index) = GBSSym_Typ(22, 0)

        ' - - - - - - - - - Gleis für Gleis durchgehen und in GBS eintragen - - - - - - - - -
        For Y = Gly_Low To Gly_High

            ' Each layout row starts on its own panel track at position 0.5, counting within that
            ' row's tracks.
            startGBS = GBS_ZeilenStart(Y - Gly_Low + 1)
            zeile = 1
            PosInGleis = 0.5

            For X = Glx_Low To Glx_High
                ' The PosInGleis step further down also runs for skipped cells, so empty cells
                ' still take up space on the panel.
                If (GlAnl_GleisSymbol(X, Y) <> 255) And (GlAnl_GleisSymbol(X, Y) <> 15) Then
                    ' (255= unbenutzt, 15 = Einfügesymbol im Editor, kann in der EEP-Anlage nicht vorkommen)
                    P97_Naechster_GBS_Index()
                    GBS_GleisNr(GBS_Index) = startGBS
                    GBS_PosInGleis(GBS_Index) = PosInGleis
                    GBS_Name(GBS_Index) = GBSSym_Name(GlAnl_GleisSymbol(X, Y), GlAnl_Ausrichtung(X, Y))
                    GBS_Typ(GBS_Index) = GBSSym_Typ(GlAnl_GleisSymbol(X, Y), GlAnl_Ausrichtung(X, Y))
                    ' The stored index links the grid cell back to its panel entry.
                    GlAnl_GBS_Symbol(X, Y) = GBS_Index  ' Index auf GBS-Symbol-Liste merken
                    z = GlAnl_StartZiel(X, Y)
                    ' Only cells with a start/target assignment get extra entries; 255 marks cells
                    ' without one. The flags from P67E decide whether the start and target entries
                    ' are added at all.
                    If GlAnl_StartZiel(X, Y) <> 255 Then
                        ' Status und Start-Symbol eintragen.
                        Call P67E_GBS_StatusPruefen(X, Y, KzStart_ist_GBS, KzZiel_ist_GBS)

                        ' The extra entries use the same track and position as the cell's own
                        ' symbol. The last argument picks the mirrored or plain variant, which
                        ' depends on the orientation.
                        Select Case GlAnl_GleisSymbol(X, Y)
                        Case 3  ' Schalter für Gleis 1, 1 links und 1 rechts
                            If (GlAnl_Ausrichtung(X, Y) = 0) Or (GlAnl_Ausrichtung(X, Y) = 1) Then
                                Call P67A_GBS_SchalterSignal(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, True)
                                Call P67B_GBS_SchalterStart(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, True)
                                Call P67C_GBS_SchalterZiel(X, Y, startGBS, PosInGleis, KzZiel_ist_GBS, False)
                            Else
                                Call P67A_GBS_SchalterSignal(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, False)
                                Call P67B_GBS_SchalterStart(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, False)
                                Call P67C_GBS_SchalterZiel(X, Y, startGBS, PosInGleis, KzZiel_ist_GBS, True)
                            End If
                        ' For symbol 12 the mirroring is the reverse of symbol 3. A reverse entry
                        ' is only added for orientations 0 and 2, when the start/target has a
                        ' P-track and the cell is a turning track or the panel is wanted without
                        ' the DiPla analogy.
                        Case 12 ' Schalter für Rangier-BF; 3 Symbole + 1 Gleis-Strecke (GBS) um 180 Grad zu drehen
                            If (GlAnl_Ausrichtung(X, Y) = 0) Or (GlAnl_Ausrichtung(X, Y) = 1) Then
                                Call P67A_GBS_SchalterSignal(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, False)
                                Call P67B_GBS_SchalterStart(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, False)
                                Call P67C_GBS_SchalterZiel(X, Y, startGBS, PosInGleis, KzZiel_ist_GBS, False)
                                If (GlAnl_Ausrichtung(X, Y) = 0) Or (GlAnl_Ausrichtung(X, Y) = 2) Then
                                    If (StaZi_Gleis_P(GlAnl_StartZiel(X, Y)) <> 255) And _
                                        (GlAnl_WendeGleis(X, Y) Or ((Not GlAnl_GBS_DiPlaAnalogie) And GBS_Gewuenscht)) Then
                                        Call P67D_GBS_SchalterRiUm(X, Y, startGBS, PosInGleis, KzZiel_ist_GBS, True)
                                    End If
                                End If
                            Else
                                Call P67A_GBS_SchalterSignal(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, True)
                                Call P67B_GBS_SchalterStart(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, True)
                                Call P67C_GBS_SchalterZiel(X, Y, startGBS, PosInGleis, KzZiel_ist_GBS, True)
                                If (GlAnl_Ausrichtung(X, Y) = 0) Or (GlAnl_Ausrichtung(X, Y) = 2) Then
                                    If (StaZi_Gleis_P(GlAnl_StartZiel(X, Y)) <> 255) And _
                                        (GlAnl_WendeGleis(X, Y) Or ((Not GlAnl_GBS_DiPlaAnalogie) And GBS_Gewuenscht)) Then
                                        Call P67D_GBS_SchalterRiUm(X, Y, startGBS, PosInGleis, KzZiel_ist_GBS, False)
                                    End If
                                End If
                            End If
                        Case Else
                            ' For other symbols, direction "W" uses the mirrored start variants
                            ' and the plain target variant, and every other direction does the
                            ' opposite. GlAnl_Start = 1 decides between start and target.
                            Select Case StaZi_GleisRicht(GlAnl_StartZiel(X, Y))
                                Case "W"c
                                    If GlAnl_Start(X, Y) = 1 Then
                                        Call P67A_GBS_SchalterSignal(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, True)
                                        Call P67B_GBS_SchalterStart(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, True)
                                    Else
                                        Call P67C_GBS_SchalterZiel(X, Y, startGBS, PosInGleis, KzZiel_ist_GBS, False)
                                    End If
                                Case Else
                                    If GlAnl_Start(X, Y) = 1 Then
                                        Call P67A_GBS_SchalterSignal(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, False)
                                        Call P67B_GBS_SchalterStart(X, Y, startGBS, PosInGleis, KzStart_ist_GBS, False)
                                    Else
                                        Call P67C_GBS_SchalterZiel(X, Y, startGBS, PosInGleis, KzZiel_ist_GBS, True)
                                    End If
                            End Select
                        End Select

                    End If
                End If
                ' When the next position passes the row length, filling moves to the following
                ' panel track at 0.5. With length 86, positions 0.5 to 84.5 fit 43 symbols per
                ' track.
                PosInGleis = PosInGleis + 2  ' zwei Gleiseinheiten (je 50 cm) pro Symbol
                If zeile = GBS_AnzGleiseProGBSZeile - 2 Then
                    If PosInGleis > GBS_LngZeilen Then
                        zeile = zeile + 1
                        startGBS = startGBS + 1
                        PosInGleis = 0.5
                    End If
                Else
                    If PosInGleis > GBS_LngZeilen Then
                        zeile = zeile + 1
                        startGBS = startGBS + 1
                        PosInGleis = 0.5
                    End If
                End If
            Next

        Next

        ' Every entry from 0 to the last index gets the current GBSGleisZielNr, and P98 is called
        ' with "G" after each. KzFehler stops the loop and leaves the later entries unnumbered.
        For i = 0 To GBS_Index
            GBS_SigNr(i) = GBSGleisZielNr
            Call P98_InterneZielNummernVergabe("G"c)
            If KzFehler Then
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' P67A–P67D share one pattern: return if the flag is false, pick the mirrored or plain symbol
    ''' ID, append an entry, and remember its index for the cell's start/target number.
    ''' </summary>
    Private Sub P67A_GBS_SchalterSignal(ByVal x As Short, ByVal y As Short, ByVal BeginnZeile As Short, _
                                            ByVal PosInGleis As Single, ByVal KzGBSStart As Boolean, ByVal KzSpiegel As Boolean)
        ' Signal eintragen
        Dim IdNr As Byte

        If KzGBSStart = False Then
            Exit Sub
        End If

        If KzSpiegel Then
            IdNr = 30
        Else
            IdNr = 27
        End If

        P97_Naechster_GBS_Index()
        GBS_GleisNr(GBS_Index) = BeginnZeile
        GBS_PosInGleis(GBS_Index) = PosInGleis
        GBS_Name(GBS_Index) = GBSSym_Name(IdNr, 0)
        GBS_Typ(GBS_Index) = GBSSym_Typ(IdNr, 0)
        ' The start/target number of the cell, not the cell itself, indexes StaZi_GBS_Signal, so
        ' later users can find this signal entry.
        StaZi_GBS_Signal(GlAnl_StartZiel(x, y)) = GBS_Index

    End Sub

    ''' <summary>
    ''' This is called right after P67A with the same flag, so when KzGBSStart is set the start
    ''' entry directly follows the signal entry.
    ''' </summary>
    Private Sub P67B_GBS_SchalterStart(ByVal x As Short, ByVal y As Short, ByVal BeginnZeile As Short, _
                                            ByVal PosInGleis As Single, ByVal KzGBSStart As Boolean, ByVal KzSpiegel As Boolean)
        ' Start eintragen
        Dim IdNr As Byte

        If KzGBSStart = False Then
            Exit Sub
        End If
        If KzSpiegel Then
            IdNr = 31
        Else
            IdNr = 28
        End If

        P97_Naechster_GBS_Index()
        GBS_GleisNr(GBS_Index) = BeginnZeile
        GBS_PosInGleis(GBS_Index) = PosInGleis
        GBS_Name(GBS_Index) = GBSSym_Name(IdNr, 0)
        GBS_Typ(GBS_Index) = GBSSym_Typ(IdNr, 0)
        ' StaZi_GBS_Start holds the start entry's index, separate from the signal index that P67A
        ' stores.
        StaZi_GBS_Start(GlAnl_StartZiel(x, y)) = GBS_Index
    End Sub

    ''' <summary>
    ''' This runs on its own flag, KzZiel_ist_GBS, so a cell can get a target entry without start
    ''' entries, or the other way round.
    ''' </summary>
    Private Sub P67C_GBS_SchalterZiel(ByVal x As Short, ByVal y As Short, ByVal BeginnZeile As Short, _
                                            ByVal PosInGleis As Single, ByVal KzGBSZiel As Boolean, ByVal KzSpiegel As Boolean)
        ' Ziel eintragen
        Dim IdNr As Byte

        If KzGBSZiel = False Then
            Exit Sub
        End If
        If KzSpiegel Then
            IdNr = 32
        Else
            IdNr = 29
        End If

        P97_Naechster_GBS_Index()
        GBS_GleisNr(GBS_Index) = BeginnZeile
        GBS_PosInGleis(GBS_Index) = PosInGleis
        GBS_Name(GBS_Index) = GBSSym_Name(IdNr, 0)
        GBS_Typ(GBS_Index) = GBSSym_Typ(IdNr, 0)
        ' A later target entry for the same start/target number replaces the index stored here.
        StaZi_GBS_Ziel(GlAnl_StartZiel(x, y)) = GBS_Index
    End Sub

    ''' <summary>
    ''' P67 only calls this for symbol 12 cells that meet the turning-track condition. It appends
    ''' after the target entry at the same position.
    ''' </summary>
    Private Sub P67D_GBS_SchalterRiUm(ByVal x As Short, ByVal y As Short, ByVal BeginnZeile As Short, _
                                            ByVal PosInGleis As Single, ByVal KzGBSZiel As Boolean, ByVal KzSpiegel As Boolean)
        ' RiUm eintragen
        Dim IdNr As Byte

        If KzGBSZiel = False Then Exit Sub

        If KzSpiegel Then
            IdNr = 17
        Else
            IdNr = 16
        End If

        P97_Naechster_GBS_Index()
        GBS_GleisNr(GBS_Index) = BeginnZeile
        GBS_PosInGleis(GBS_Index) = PosInGleis
        GBS_Name(GBS_Index) = GBSSym_Name(IdNr, 0)
        GBS_Typ(GBS_Index) = GBSSym_Typ(IdNr, 0)
        ' StaZi_GBS_RiUm only changes when this entry is actually added; otherwise it keeps its
        ' previous value.
        StaZi_GBS_RiUm(GlAnl_StartZiel(x, y)) = GBS_Index
    End Sub

End Class
