' Writes one block file (.bl6) for a rectangular section of the track grid. P05_GleisBlock opens
' the file and writes a header with the frame size and track count. It then walks the cells row by
' row and hands each occupied cell to P06_GleisParameter, or to P07_BahnstParameter for platform
' symbols 14 and up. P06_GleisParameter fills the form-level track fields (GUID parts, position,
' direction, follow-ups, connection IDs and signatures) for each piece of a symbol, then calls
' P08_GleisSchreiben to write one record from them, so every field must be set before each P08
' call. Track IDs come from the ObjektAdresse counter passed ByRef, and links to neighbour cells
' are resolved through GlAnl_GleisNrBlock, the first track number of each cell.
Partial Public Class Form33

    Inherits System.Windows.Forms.Form

#Region " Public Declarations "

#End Region

#Region " Bewegliche Gleise "

    ''' <summary>
    ''' Writes the header, then the records for cells xl..xh by yl..yh, where a cell value of 255
    ''' means empty. Because yh is ByRef, the orientation-track pass leaves the caller's yh one
    ''' higher than it was passed in.
    ''' </summary>
    Private Sub P05_GleisBlock(ByRef a As Byte, ByRef xl As Byte, ByRef xh As Byte, _
                               ByRef yl As Byte, ByRef yh As Byte, ByRef LfdBlockNr As String)

        '***************************************************************************************
        '* Routine:  Bewegliche Gleise zuordnen Blockdatei schreiben                           *
        '***************************************************************************************

        Dim GreiflExtern As Boolean
        ' Running x start of the current cell inside the block; it is reset to 200 at the start of
        ' each row.
        Dim Adr_Breite_imSymbol As Single
        Dim SymbolBreiteimBlock As Single
        Dim Adr_Hoehe As Integer
        Dim PlanExOrdner As String
        Dim i As Byte
        ' BW is typed Object, so each Write is bound at run time and the overload follows the
        ' runtime type of the value, which fixes the byte width of each header field.
        Dim BW As Object
        Dim Block_File As System.IO.FileStream
        ' Starts at 0 and is raised by P06 for every piece it writes, so track IDs are 1-based and
        ' continuous across the whole block.
        Dim ObjektAdresse As Integer
        Dim StilId As Integer
        Dim Ausrok, Symbol As Byte
        Dim Zielx As Integer
        Dim AnzGleise As Integer
        Dim lx, ly As Byte

        ' P06 rebuilds this same folder for BlockPfadName, so the two path rules must stay in
        ' step.
        If KzPlanExOrdner = True Then
            PlanExOrdner = Pfad_EEP & "Blocks\Track_objects_Track\PlanEx_Anlagen\" & _
                           GlAnl_Name
        Else
            PlanExOrdner = Pfad_EEP & "Blocks\Track_objects_Track\" & _
                           GlAnl_Name
        End If
        ' CreateDirectory also creates any missing parent folders.
        If System.IO.Directory.Exists(PlanExOrdner) Then
        Else
            System.IO.Directory.CreateDirectory(PlanExOrdner)
        End If

        ' FileMode.Create overwrites an existing block file with the same name.
        Block_File = New System.IO.FileStream(PlanExOrdner & "\" & GlAnl_Name & LfdBlockNr & ".bl6", IO.FileMode.Create)
        BW = New System.IO.BinaryWriter(Block_File)
        Try
        ' ly holds the row count here before it is reused as a loop variable.
        ly = (yh - yl) + 1
        ' Worked example: 3 rows with GlAnl_Abstand 5 give 400 + 2 * 500 = 1400, which is stored
        ' as -1400.
        Rahmen_Hoehe = 400 + ((ly - 1) * (GlAnl_Abstand * 100))
        Rahmen_Hoehe = Rahmen_Hoehe * -1        'Höhe des Blockrahmens als negativer Wert
        'Anzahl der Gleisobjekte
        Anzahl_Gleise = 0
        For lx = xl To xh
            For ly = yl To yh
                If GlAnl_GleisSymbol(lx, ly) <> 255 Then
                    Symbol = GlAnl_GleisSymbol(lx, ly)
                    Ausrok = GlAnl_Ausrichtung(lx, ly)
                    Anzahl_Gleise = Anzahl_Gleise + GlSym_AnzGlTyp(Symbol, Ausrok)
                End If
            Next
        Next
        ' Width is taken from row yl only. Each normal or empty cell adds GlAnl_LaengeObj, and
        ' each platform cell adds 100 per platform part. Example: two normal cells with
        ' GlAnl_LaengeObj 1000 plus a platform with parts 3,2,0 give 400 + 2000 + 500 = 2900.
        Rahmen_Breite = 400
        For lx = xl To xh
            If GlAnl_GleisSymbol(lx, yl) < 14 Or GlAnl_GleisSymbol(lx, yl) = 255 Then
                Rahmen_Breite = Rahmen_Breite + GlAnl_LaengeObj
            Else
                For i = 0 To 9
                    Rahmen_Breite = Rahmen_Breite + (GlSym_BahnstGlTeile(i) * 100)
                Next
            End If
        Next
        ' The orientation row makes the frame one spacing taller and adds one track, matching the
        ' extra P06 call at the end.
        If BauAuspraegung < 1 Then
            Rahmen_Hoehe = Rahmen_Hoehe - (GlAnl_Abstand * 100)
            Anzahl_Gleise = Anzahl_Gleise + 1
        End If
        ' Header order is file marker, width, height, Anzahl_Immos, track count; the records from
        ' P08 follow on the same stream.
        BW.Write(Datei_Kennung)
        BW.Write(Rahmen_Breite)
        BW.Write(Rahmen_Hoehe)
        BW.Write(Anzahl_Immos)
        BW.Write(Anzahl_Gleise)
        ' Zielx reaches P06 as SigStilId and is used only for piece 1 of symbol 12.
        If BauAuspraegung > 0 Then
            'BauAusprägung 'Hinzu Aus-Schalter 1=Laternen; 2=Oberleitung
            StilId = GlAnl_StilId
            Zielx = WendeStrId
            If GlAnl_Oberleitung = True Then
                Kz_Oberleit = 1
            Else
                Kz_Oberleit = 0
            End If
        Else
            StilId = TempGleisId
            Zielx = TempWendeStrId
            Kz_Oberleit = 0
        End If

        For ly = yl To yh                   'Zeilenweise ablaufen
            ' ZProgBar is form-level and is not reset here, so ProgressBar1.Maximum must cover all
            ' rows of all blocks written in one run, or setting Value throws.
            ZProgBar = ZProgBar + 1
            ProgressBar1.Value = ZProgBar
            Adr_Breite_imSymbol = 200      'Adresse der Symbole in Blockkoordinaten
            ' Worked example: with height -1400 and spacing 5, row yl is at 1200, yl+1 at 700 and
            ' yl+2 at 200, so the first row lies at the top.
            Adr_Hoehe = (Rahmen_Hoehe * -1) - 200 - ((ly - yl) * (GlAnl_Abstand * 100)) 'Höhe in Blockkoordinaten
            For lx = xl To xh
                If GlAnl_GleisSymbol(lx, ly) <> 255 Then
                    If GlAnl_GleisSymbol(lx, ly) < 14 Then
                        Symbol = GlAnl_GleisSymbol(lx, ly)
                        Ausrok = GlAnl_Ausrichtung(lx, ly)
                        ' A copy is passed ByRef, so P06 cannot move the running x.
                        SymbolBreiteimBlock = Adr_Breite_imSymbol
                        'Parameter des Gleisobjektes bestimmen
                        Call P06_GleisParameter(Block_File, SymbolBreiteimBlock, Adr_Hoehe, _
                                                ObjektAdresse, Symbol, Ausrok, lx, ly, xl, xh, _
                                                yl, yh, StilId, Zielx)
                        Adr_Breite_imSymbol = Adr_Breite_imSymbol + GlAnl_LaengeObj
                    Else
                        ' Platform cells are handed over as symbol 0, orientation 0. Symbol 15 is
                        ' not passed to P07, but it still advances x by the platform width.
                        Symbol = 0
                        Ausrok = 0
                        Gleisstil_ID = StilId
                        SymbolBreiteimBlock = Adr_Breite_imSymbol
                        'Parameter des Gleisobjektes bestimmen
                        If GlAnl_GleisSymbol(lx, ly) <> 15 Then
                            Call P07_BahnstParameter(Block_File, SymbolBreiteimBlock, Adr_Hoehe, _
                                                     ObjektAdresse, Symbol, Ausrok, lx, ly, xl, xh)
                        End If
                        ' The advance stops at the first zero part. For parts 3,2,0 that is 500.
                        For i = 0 To 9
                            If GlSym_BahnstGlTeile(i) <> 0 Then
                                AnzGleise = GlSym_BahnstGlTeile(i)
                                Adr_Breite_imSymbol = Adr_Breite_imSymbol + (AnzGleise * 100)
                            Else
                                Exit For
                            End If
                        Next
                    End If
                Else
                    'Randbedingung, wenn Symbol nicht belegt
                    Call P09_BahnsteigCheck(lx, yl, yh, GreiflExtern)
                    ' GreiflExtern comes ByRef from P09_BahnsteigCheck for column lx over rows
                    ' yl..yh. When it is set, this empty cell takes the platform's width so later
                    ' cells line up with the row that holds the platform.
                    If GreiflExtern = True Then
                        'Position anpassen wenn ein Bahnsteig am Rand beginnt
                        For i = 0 To 9
                            If GlSym_BahnstGlTeile(i) <> 0 Then
                                AnzGleise = GlSym_BahnstGlTeile(i)
                                Adr_Breite_imSymbol = Adr_Breite_imSymbol + (AnzGleise * 100)
                            Else
                                Exit For
                            End If
                        Next
                    Else
                        ' Otherwise the empty cell counts as one normal cell width.
                        Adr_Breite_imSymbol = Adr_Breite_imSymbol + GlAnl_LaengeObj
                    End If
                End If
            Next
        Next

        If BauAuspraegung < 1 Then
            'Orientierungsgleis hinzu
            lx = xl
            ' Raising yh keeps the extra row inside the yl..yh range checks that P06 applies to
            ' neighbours.
            yh = yh + 1
            ly = yh
            Symbol = 0
            ' Orientation 9 flags the orientation track. P06 turns it back into 0 and takes the Z
            ' position from the version string.
            Ausrok = 9
            ' Worked example: 3 rows with spacing 5 give height -1900. The first row is at 1700,
            ' and the orientation row yl+3 is at 1700 - 1500 = 200, at the bottom.
            Adr_Hoehe = (Rahmen_Hoehe * -1) - 200 - ((ly - yl) * (GlAnl_Abstand * 100)) 'Höhe in Blockkoordinaten
            Call P06_GleisParameter(Block_File, 200, Adr_Hoehe, ObjektAdresse, _
                                    Symbol, Ausrok, lx, ly, xl, xh, yl, yh, StilId, Zielx)
        End If

        GroupBox1.Refresh()
        Block_File.Flush()
        Finally
            ' Close runs in Finally, so the file is released even when a P06 or P07 call throws.
            Block_File.Close()
        End Try

    End Sub

    ''' <summary>
    ''' For symbol s at orientation r, writes each listed piece, up to eight and stopping at the
    ''' first whose GBlock_LfdGlNr is 0, as one record through P08. A value of 9 in r is reset to 0
    ''' ByRef, so the caller's variable changes too.
    ''' </summary>
    Private Sub P06_GleisParameter(ByRef BlockBinary As System.IO.FileStream, _
                                   ByRef Adr_Breite_imSymbol As Single, _
                                   ByRef Adr_Hoehe As Integer, ByRef LfdIdNr As Integer, _
                                   ByRef s As Byte, ByRef r As Byte, ByRef x As Byte, ByRef y As Byte, _
                                   ByRef xl As Byte, ByRef xh As Byte, ByRef yl As Byte, ByRef yh As Byte, _
                                   ByVal OrgStilId As Integer, ByVal SigStilId As Integer)

        '***************************************************************************************
        '* Routine:  Übergabe Gleisparameter Blockdatei                                        *
        '***************************************************************************************

        Dim VerbSS As Byte
        Dim VerX As Byte
        Dim VerY As Byte
        Dim VerbGbr As Byte
        Dim VerbRicht As Byte
        Dim cAnfVers As Single
        Dim cAnfVersNeu As Single
        Dim Version As String
        Dim Gleis_IdNr As Byte
        Dim Signal_Folger As Byte
        Dim Signal_FolgerEnd As Byte
        Dim StopFuerPos As Boolean
        Dim AnfBahnLg As Short

        'Version
        If r = 9 Then
            ' r = 9 marks the orientation track. Its pieces are written as orientation 0, with Z
            ' taken from Anlage_Version.
            r = 0
            StopFuerPos = True
            ' The number is read from fixed character positions in Anlage_Version: characters
            ' 31–32 give the whole part, and 42–43, 45–46 and 48–49 give the fraction.
            cAnfVers = CSng(Mid(Anlage_Version, 31, 2))
            cAnfVersNeu = cAnfVers
            ' Worked example: fields 12, 3, 4, 5 give 30 + 40 + 5 = 75, which becomes "0,075".
            ' CSng parses it with the current culture, so the comma must be the decimal separator
            ' to get 0.075. The total is 12.075, giving Pos_Z 1207.5.
            cAnfVers = CSng(Mid(Anlage_Version, 42, 2)) * 10
            cAnfVers = cAnfVers + (CSng(Mid(Anlage_Version, 45, 2)) * 10)
            cAnfVers = cAnfVers + CSng(Mid(Anlage_Version, 48, 2))
            Version = "0,   "
            Mid(Version, 3, 3) = cAnfVers.ToString("000")
            cAnfVers = CSng(Version)
            cAnfVersNeu = cAnfVersNeu + cAnfVers
        Else
            StopFuerPos = False
        End If

        For Gleis_IdNr = 0 To 7
            If GBlock_LfdGlNr(s, r, Gleis_IdNr) = 0 Then
                Exit For
            End If
            ' The four GUID parts of the piece's track type are held for P08 to write.
            GUID1_4 = GBlock_GUID1_4(GBlock_GleisTyp(s, r, Gleis_IdNr))
            GUID5_8 = GBlock_GUID5_8(GBlock_GleisTyp(s, r, Gleis_IdNr))
            GUID9_12 = GBlock_GUID9_12(GBlock_GleisTyp(s, r, Gleis_IdNr))
            GUID13_16 = GBlock_GUID13_16(GBlock_GleisTyp(s, r, Gleis_IdNr))

            'Wenn Baustelle dann Zeigervariable mit Originalgleisstil auffüllen
            'nur bei dh I 12 Signal I 13 Stiel
            Gleisstil_ID = OrgStilId
            ' For symbol 12, piece 1 gets SigStilId and every other piece keeps OrgStilId.
            If s = 12 Then
                If Gleis_IdNr = 1 Then
                    Gleisstil_ID = SigStilId
                End If
            End If

            P88_WeichenLaternenAnpassen(s, r, Gleis_IdNr, x, y)

            ' Curvature, height offset and angle are codes per piece, turned into values through
            ' the BlockTab_ lookup tables.
            Kruemmung = BlockTab_Kruemmung(GBlock_Kruemmung(s, r, Gleis_IdNr))
            Torsion = 0
            Fuehrungsv = 0
            Laenge = GBlock_Laenge(s, r, Gleis_IdNr)
            AnfClsId = GBlock_GUID1_4(GBlock_GleisTyp(s, r, Gleis_IdNr))

            ' Example: a cell start of 1200 and a piece offset of 300 give Pos_X 1500.
            Pos_X = Adr_Breite_imSymbol + GBlock_Adresse(s, r, Gleis_IdNr)
            Pos_Y = Adr_Hoehe + BlockTab_HoehenDiff(GBlock_KzHoehe(s, r, Gleis_IdNr))
            If StopFuerPos = True Then
                Pos_Z = cAnfVersNeu * 100
            Else
                ' Outside a built style each piece takes RefNr_Anl / 10 and then lowers RefNr_Anl,
                ' so Z differs per piece. Example: 50 gives 5, and the next piece gets 4.9.
                If BauAuspraegung > 0 Then
                    Pos_Z = GlAnl_GlHoehe
                Else
                    Pos_Z = RefNr_Anl / 10
                    AnfBahnLg = (RefNr_Anl * -1) - 1000
                    RefNr_Anl = RefNr_Anl - 1
                End If
            End If

            ' Columns 0–1 of the angle table give the direction and columns 2–3 the normal; both
            ' lie in the plane, and the binormal is always (0,0,1).
            Dir_X = BlockTab_AbzwWinkel(GBlock_KzWinkel(s, r, Gleis_IdNr), 0)
            Dir_Y = BlockTab_AbzwWinkel(GBlock_KzWinkel(s, r, Gleis_IdNr), 1)
            Dir_Z = 0
            Nor_X = BlockTab_AbzwWinkel(GBlock_KzWinkel(s, r, Gleis_IdNr), 2)
            Nor_Y = BlockTab_AbzwWinkel(GBlock_KzWinkel(s, r, Gleis_IdNr), 3)
            Nor_Z = 0
            Bin_X = 0
            Bin_Y = 0
            Bin_Z = 1

            ' The shared counter is P05's ObjektAdresse, and its new value becomes this piece's
            ' ID.
            LfdIdNr = LfdIdNr + 1
            Gleis_ID = LfdIdNr
            Signatur = LfdSigNr(LfdIdNr)
            ErstFolge1 = GBlock_Fol_Anf(s, r, Gleis_IdNr)
            ErstFolge2 = GBlock_Fol_End(s, r, Gleis_IdNr)
            ErstFolge3 = GBlock_Fol_Abz(s, r, Gleis_IdNr)
            ErstFolge4 = GBlock_Fol_Koa(s, r, Gleis_IdNr)

            'Verbindung Anfang
            If GBlock_Int_Anf(s, r, Gleis_IdNr) <> 0 Then
                'interner Anschluß
                VerbAnf_ID = GBlock_Int_Anf(s, r, Gleis_IdNr) - 1 + GlAnl_GleisNrBlock(x, y)
                ' Internal links are a 1-based piece index within this cell added to the cell's
                ' first track number, minus 1. Example: first number 17 and index 3 give 19.
                VerbAnf_Sig = LfdSigNr(VerbAnf_ID)
            Else
                ' Column 0 never gets an external link, which also keeps x - 1 from going below
                ' zero.
                If x = 0 Then
                    VerbAnf_ID = 0
                    VerbAnf_Sig = 0
                    ErstFolge1 = 0
                Else
                    'externer Bahnhofsanschluß
                    Select Case GBlock_Ext_Anf(s, r, Gleis_IdNr)
                        ' Codes 1–3 point to column x+1 and codes 4–6 to column x-1, with row
                        ' offsets +1, 0 and -1. Any other code is handled like 6. VerbGbr (0–5)
                        ' picks the connecting piece of the neighbour in GlNrTab.
                        Case 1
                            VerX = x + 1
                            VerY = y + 1
                            VerbGbr = 0
                        Case 2
                            VerX = x + 1
                            VerY = y
                            VerbGbr = 1
                        Case 3
                            VerX = x + 1
                            VerY = y - 1
                            VerbGbr = 2
                        Case 4
                            VerX = x - 1
                            VerY = y + 1
                            VerbGbr = 3
                        Case 5
                            VerX = x - 1
                            VerY = y
                            VerbGbr = 4
                        Case Else
                            VerX = x - 1
                            VerY = y - 1
                            VerbGbr = 5
                    End Select
                    ' A neighbour index above 100 is treated as outside the grid.
                    If VerX > 100 Or VerY > 100 Then
                        VerbAnf_ID = 0
                        VerbAnf_Sig = 0
                        ErstFolge1 = 0
                    Else
                        ' The neighbour must be occupied and inside this block's range; otherwise
                        ' the link, its signature and the follow-up are cleared.
                        If GlAnl_GleisSymbol(VerX, VerY) <> 255 And (VerX <= xh And VerX >= xl) And _
                                                            (VerY <= yh And VerY >= yl) Then
                            VerbSS = GlAnl_GleisSymbol(VerX, VerY)
                            VerbRicht = GlAnl_Ausrichtung(VerX, VerY)
                            ' If either side is a normal symbol, GlNrTab picks the neighbour's
                            ' piece. Between two platform cells the link goes to the neighbour's
                            ' last platform track.
                            If s < 14 Or VerbSS < 14 Then
                                VerbAnf_ID = GlAnl_GleisNrBlock(VerX, VerY) + GlNrTab(VerbSS, VerbRicht, VerbGbr)
                            Else
                                VerbAnf_ID = GlAnl_GleisNrBlock(VerX, VerY) + (AnzBahnstGleise - 1)
                            End If
                            VerbAnf_Sig = LfdSigNr(VerbAnf_ID)
                            'Korrektur ErstFolge1, wenn sie eine Weiche ist
                            P10_KorrFolgeAnf(s, r, Gleis_IdNr, VerbSS, VerbRicht, VerbGbr, Signal_Folger)
                            ' P10 returns the follow-up ByRef for the neighbour, and it replaces
                            ' the value read from GBlock_Fol_Anf.
                            ErstFolge1 = Signal_Folger
                        Else
                            VerbAnf_ID = 0
                            VerbAnf_Sig = 0
                            ErstFolge1 = 0
                        End If
                    End If
                End If
            End If

            'Verbindung Ende
            If GBlock_Int_End(s, r, Gleis_IdNr) <> 0 Then
                'interner Anschluß
                VerbEnd_ID = GBlock_Int_End(s, r, Gleis_IdNr) - 1 + GlAnl_GleisNrBlock(x, y)
                VerbEnd_Sig = LfdSigNr(VerbEnd_ID)
            Else
                ' The same column-0 rule as at the start side applies here.
                If x = 0 Then
                    VerbEnd_ID = 0
                    VerbEnd_Sig = 0
                    ErstFolge2 = 0
                Else
                    Select Case GBlock_Ext_End(s, r, Gleis_IdNr)
                        Case 1
                            VerX = x + 1
                            VerY = y + 1
                            VerbGbr = 0
                        Case 2
                            VerX = x + 1
                            VerY = y
                            VerbGbr = 1
                        Case 3
                            VerX = x + 1
                            VerY = y - 1
                            VerbGbr = 2
                        Case 4
                            VerX = x - 1
                            VerY = y + 1
                            VerbGbr = 3
                        Case 5
                            VerX = x - 1
                            VerY = y
                            VerbGbr = 4
                        Case Else
                            VerX = x - 1
                            VerY = y - 1
                            VerbGbr = 5
                    End Select
                    ' Piece 1 of symbol 12 never gets an external end link.
                    If VerX > 100 Or VerY > 100 Or (s = 12 And Gleis_IdNr = 1) Then
                        VerbEnd_ID = 0
                        VerbEnd_Sig = 0
                        ErstFolge2 = 0
                    Else
                        ' The end side also skips neighbours with symbol 15, and here the ID rule
                        ' depends only on the neighbour's symbol.
                        If GlAnl_GleisSymbol(VerX, VerY) <> 255 And GlAnl_GleisSymbol(VerX, VerY) <> 15 And (VerX <= xh And VerX >= xl) And _
                                                                  (VerY <= yh And VerY >= yl) Then
                            VerbSS = GlAnl_GleisSymbol(VerX, VerY)
                            VerbRicht = GlAnl_Ausrichtung(VerX, VerY)
                            If VerbSS < 14 Then
                                VerbEnd_ID = GlAnl_GleisNrBlock(VerX, VerY) + GlNrTab(VerbSS, VerbRicht, VerbGbr)
                            Else
                                VerbEnd_ID = GlAnl_GleisNrBlock(VerX, VerY) + (AnzBahnstGleise - 1)
                            End If
                            VerbEnd_Sig = LfdSigNr(VerbEnd_ID)
                            'Korrektur ErstFolge2, wenn sie eine Weiche ist
                            P11_KorrFolgeEnd(s, r, Gleis_IdNr, VerbSS, VerbRicht, VerbGbr, Signal_FolgerEnd)
                            ErstFolge2 = Signal_FolgerEnd
                        Else
                            VerbEnd_ID = 0
                            VerbEnd_Sig = 0
                            ErstFolge2 = 0
                        End If
                    End If
                End If
            End If

            'Verbindung Abzweig 
            If GBlock_Int_Abz(s, r, Gleis_IdNr) <> 0 Then
                ' Branch and coaxial links are only internal to the cell. When there is none, the
                ' follow-up is cleared as well.
                VerbAbz_ID = GBlock_Int_Abz(s, r, Gleis_IdNr) - 1 + GlAnl_GleisNrBlock(x, y)
                VerbAbz_Sig = LfdSigNr(VerbAbz_ID)
            Else
                VerbAbz_ID = 0
                VerbAbz_Sig = 0
                ErstFolge3 = 0
            End If

            'Verbindung Koaxial
            If GBlock_Int_Koa(s, r, Gleis_IdNr) <> 0 Then
                VerbKoa_ID = GBlock_Int_Koa(s, r, Gleis_IdNr) - 1 + GlAnl_GleisNrBlock(x, y)
                VerbKoa_Sig = LfdSigNr(VerbKoa_ID)
            Else
                VerbKoa_ID = 0
                VerbKoa_Sig = 0
                ErstFolge4 = 0
            End If

            ' LfdBlockNr here is the form-level member, not P05's parameter, so it must equal the
            ' block number P05 used for the file name.
            If KzPlanExOrdner = True Then
                BlockPfadName = Pfad_EEP & "Blocks\Track_objects_Track\PlanEx_Anlagen\" & GlAnl_Name & LfdBlockNr & ".bl6"
            Else
                BlockPfadName = Pfad_EEP & "Blocks\Track_objects_Track\" & GlAnl_Name & LfdBlockNr & ".bl6"
            End If

            ' P08 writes one record from the fields set above to the stream opened by P05.
            Call P08_GleisSchreiben(BlockBinary)

        Next

    End Sub

#End Region

End Class
