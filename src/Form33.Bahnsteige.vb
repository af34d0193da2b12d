' Writes the track segments of a platform (Bahnsteig) as fixed binary records and links each
' segment to its neighbours. P07_BahnstParameter walks the platform's segment lengths and fills
' shared form-level fields for geometry, IDs and connections. It then calls P08_GleisSchreiben
' once per segment, which serialises those fields in a fixed order, so every field must be set
' before each call. The connections look left and right into the GlAnl_* symbol grid, and
' P10_KorrFolgeAnf compares which way the two connected blocks face to set the follow-signal
' value. P09_BahnsteigCheck separately tests a column range for platform symbols.
Imports System.IO

Partial Public Class Form33
    Inherits Form

    ''---------------------------------PLC-Daten-----------------------------------------

    '---------------------------------------------------------------------------------------------------------------------
    '-                                         Anlagenparameter BauStatus                                                -
    '---------------------------------------------------------------------------------------------------------------------
    Private Sub P07_BahnstParameter(ByRef BlockBinary As FileStream, ByRef Adr_Breite_imSymbol As Single, ByRef Adr_Hoehe As Integer,
                                    ByRef LfdIdNr As Integer, ByRef s As Byte, ByRef r As Byte, ByRef x As Byte,
                                    ByRef y As Byte, ByRef xl As Byte, ByRef xh As Byte)
        ' g indexes the third dimension of the GBlock_* tables and stays 0, so every segment takes
        ' its type, curvature, angle and follow values from the same block entry (s, r, 0).
        Dim g As Byte = 0
        Dim PlanID As Short
        Dim Verb_Blk_s, Verb_Blk_r As Byte

        Dim i As Byte = 0

        ' GlSym_BahnstGlTeile holds segment lengths in units of 100 cm, and its first zero ends
        ' the list. At most ten segments (i = 0..9) are written.
        While i <= 9                                                 'max. Bahnsteiggleise
            If GlSym_BahnstGlTeile(i) = 0 Then Exit While

            GUID1_4 = GBlock_GUID1_4(GBlock_GleisTyp(s, r, g))
            GUID5_8 = GBlock_GUID5_8(GBlock_GleisTyp(s, r, g))
            GUID9_12 = GBlock_GUID9_12(GBlock_GleisTyp(s, r, g))
            GUID13_16 = GBlock_GUID13_16(GBlock_GleisTyp(s, r, g))

            Kruemmung = BlockTab_Kruemmung(GBlock_Kruemmung(s, r, g))       'Krümmungswert aus Krümmungstabelle
            Torsion = 0
            Fuehrungsv = 0
            ' For example, a table value of 3 gives a segment length of 300.
            Laenge = GlSym_BahnstGlTeile(i) * 100
            AnfClsId = GBlock_GUID1_4(GBlock_GleisTyp(s, r, g))

            ' Pos_X is the running start of each segment. With lengths 3 and 2 and a start of
            ' 1000, segment 0 sits at 1000 and segment 1 at 1300. Because the parameter is ByRef,
            ' the caller gets back the start of the last segment.
            If i > 0 Then Adr_Breite_imSymbol = Adr_Breite_imSymbol + (GlSym_BahnstGlTeile(i - 1) * 100)               'ADR + Länge letztes Segment in cm
            Pos_X = Adr_Breite_imSymbol
            Pos_Y = Adr_Hoehe
            If BauAuspraegung > 0 Then                                  'ist die Anlage im Bau oder fertig gestellt?
                Pos_Z = GlAnl_GlHoehe                                   'fertig gestellt
            Else
                ' Without a finished build state, the height carries the reference number instead.
                ' RefNr_Anl = 50 gives Pos_Z 5 and PlanID -1050, and RefNr_Anl then drops to 49,
                ' so the next segment gets its own number.
                Pos_Z = RefNr_Anl / 10                                  'mit Gleishöhennummer = LogNr
                PlanID = (RefNr_Anl * -1) - 1000                        'planID mit "-", als Erkennungsmerkmal fürs Rückverfolgen
                RefNr_Anl -= 1
            End If
            Dir_X = BlockTab_AbzwWinkel(GBlock_KzWinkel(s, r, g), 0)     'Dir_X-Wert aus Ausrichtungstabelle "AbzwWinkel"
            Dir_Y = BlockTab_AbzwWinkel(GBlock_KzWinkel(s, r, g), 1)     'Dir_Y-Wert
            Dir_Z = 0
            Nor_X = BlockTab_AbzwWinkel(GBlock_KzWinkel(s, r, g), 2)     'Nor_X-Wert
            Nor_Y = BlockTab_AbzwWinkel(GBlock_KzWinkel(s, r, g), 3)     'Nor_Y-Wert
            Nor_Z = 0
            Bin_X = 0
            Bin_Y = 0
            Bin_Z = 1
            ' LfdIdNr is ByRef and keeps counting across calls, so segment IDs run on
            ' consecutively, and each signature is looked up by that same ID.
            LfdIdNr += 1
            Gleis_ID = LfdIdNr
            Signatur = LfdSigNr(LfdIdNr)

            ' The block's own follow values are the defaults. The branch and second-connection
            ' slots are cleared because platform segments only write start and end links.
            ErstFolge1 = GBlock_Fol_Anf(s, r, g)
            ErstFolge2 = GBlock_Fol_End(s, r, g)
            VerbAbz_Sig = 0
            VerbAbz_ID = 0
            ErstFolge3 = 0
            VerbKoa_Sig = 0
            VerbKoa_ID = 0
            ErstFolge4 = 0

            '-------------------------------Verbindung 1----------------------------------------------------

            If x <> xl Or GlAnl_GleisSymbol(x - 1, y) = 13 Then          'Gleisgeometrie auswerten
                Dim VBs As Byte = x - 1
                Dim VBy As Byte = y
                If GlAnl_GleisSymbol(VBs, VBy) <> 255 Then               'bei "Ende" von EY-Symbol Abbruch: linkes Verbindungsgleis suchen
                    If i = 0 Then                                        'erstes Bahnsteiggleis
                        If GlAnl_GleisSymbol(VBs, VBy) = 13 Then         'Block von links:
                            VerbAnf_ID = 0                               'nur bei Passierpunkte-Block
                            VerbAnf_Sig = 0
                            ErstFolge1 = 0
                        Else
                            Verb_Blk_s = GlAnl_GleisSymbol(VBs, VBy)            'gefundene Nebenanlagenart
                            Verb_Blk_r = GlAnl_Ausrichtung(VBs, VBy)            'gefundene Ausrichtung
                            ' The neighbour's base track number plus its GlNrTab offset for
                            ' connection point 4 gives the ID. Since this branch runs only for i =
                            ' 0, the added i is zero.
                            VerbAnf_ID = GlAnl_GleisNrBlock(VBs, VBy) + GlNrTab(Verb_Blk_s, Verb_Blk_r, 4) + i  'GleisNr. in Nachbarblock mit +i für Durchrutschung
                        End If
                    Else                                                 'folgende Bahnsteiggleise
                        ' Later segments link back to the previous segment of this platform, which
                        ' was written with an ID one lower. Symbol 14 with direction 0 makes
                        ' P10_KorrFolgeAnf treat it as facing 'O'.
                        Verb_Blk_s = 14
                        Verb_Blk_r = 0
                        VerbAnf_ID = Gleis_ID - 1
                    End If
                    ' ID 0 marks the symbol-13 case, which keeps a zero signature and follow value
                    ' and skips the direction correction.
                    If VerbAnf_ID <> 0 Then                              'nicht bei Passierpunkte-Block
                        VerbAnf_Sig = LfdSigNr(VerbAnf_ID)               'Signatur
                        P10_KorrFolgeAnf(s, r, g, Verb_Blk_s, Verb_Blk_r, 4, ErstFolge1)    'Korrektur Folgesignal PZB
                    End If
                End If
            End If
            '-------------------------------Verbindung 2----------------------------------------------------
            If x <> xh Then
                Dim VBs As Byte = x + 1                                  'vordersten Bahnsteig rechtes Nebensymbol untersuchen
                Dim VBy As Byte = y
                ' Only the last segment links into the neighbouring block on the right. Inner
                ' segments use symbol 14 with direction 0 as their right-hand neighbour.
                If GlSym_BahnstGlTeile(i + 1) = 0 Then                   'hinterstes Bahnsteiggleis
                    Verb_Blk_s = GlAnl_GleisSymbol(VBs, VBy)
                    Verb_Blk_r = GlAnl_Ausrichtung(VBs, VBy)
                Else
                    Verb_Blk_s = 14
                    Verb_Blk_r = 0
                End If
                If GlAnl_GleisSymbol(VBs, VBy) <> 255 Then                'Durchschleifung vorhanden?
                    If GlSym_BahnstGlTeile(i + 1) = 0 Or i > 9 Then      'hinteres Bahnsteiggleis vorhanden?
                        ' Connection point 1 of the neighbour block supplies the GlNrTab offset
                        ' here, where the start side used point 4.
                        VerbEnd_ID = GlAnl_GleisNrBlock(VBs, VBy) + GlNrTab(Verb_Blk_s, Verb_Blk_r, 1)
                    Else
                        ' This gives Gleis_ID + 1, the next segment written.
                        VerbEnd_ID = Gleis_ID + 1
                    End If
                    VerbEnd_Sig = LfdSigNr(VerbEnd_ID)                   'Signatur
                    P11_KorrFolgeEnd(s, r, g, Verb_Blk_s, Verb_Blk_r, 1, ErstFolge2)        'Korrektur Folgesignal PZB
                End If
            End If
            '-------------------------------------------------------------------------------------------------
            P08_GleisSchreiben(BlockBinary)

            i += 1
        End While
        ' The number of segments written, from 0 when the first table entry is zero up to 10.
        AnzBahnstGleise = i
    End Sub
    Private Sub P08_GleisSchreiben(ByRef BlockBinary As FileStream)             'Bahnsteiggleis-Parameter
        ' Declared as Object, so each Write is bound late and its overload follows the runtime
        ' type of the field, which sets its byte width. The writer is not disposed, because
        ' disposing a BinaryWriter also closes BlockBinary, which later loop passes still write
        ' to.
        Dim Bahnsteig As Object = New BinaryWriter(BlockBinary)
        '---------------------------------------------------------------------------------------------------------------------
        '                                                 Gleisparameter
        '---------------------------------------------------------------------------------------------------------------------
        Bahnsteig.Write(Gleisstil_ID)
        Bahnsteig.Write(Kz_Oberleit)
        Bahnsteig.Write(GUID1_4)                'Gleistyp
        Bahnsteig.Write(GUID5_8)
        Bahnsteig.Write(GUID9_12)
        Bahnsteig.Write(GUID13_16)
        Bahnsteig.Write(Kruemmung)
        Bahnsteig.Write(Torsion)
        Bahnsteig.Write(Fuehrungsv)
        Bahnsteig.Write(Laenge)
        Bahnsteig.Write(AnfClsId)
        Bahnsteig.Write(Pos_X)
        Bahnsteig.Write(Pos_Y)
        Bahnsteig.Write(Pos_Z)
        Bahnsteig.Write(Dir_X)
        Bahnsteig.Write(Dir_Y)
        Bahnsteig.Write(Dir_Z)
        Bahnsteig.Write(Nor_X)
        Bahnsteig.Write(Nor_Y)
        Bahnsteig.Write(Nor_Z)
        Bahnsteig.Write(Bin_X)
        Bahnsteig.Write(Bin_Y)
        Bahnsteig.Write(Bin_Z)
        Bahnsteig.Write(Signatur)
        Bahnsteig.Write(Gleis_ID)
        ' The start link is written as signature, ID and follow value, then the end link in the
        ' same pattern, then the branch and second-connection triples, which P07 sets to zero for
        ' every segment.
        Bahnsteig.Write(VerbAnf_Sig)
        Bahnsteig.Write(VerbAnf_ID)
        Bahnsteig.Write(ErstFolge1)
        Bahnsteig.Write(VerbEnd_Sig)
        Bahnsteig.Write(VerbEnd_ID)
        Bahnsteig.Write(ErstFolge2)
        Bahnsteig.Write(VerbAbz_Sig)
        Bahnsteig.Write(VerbAbz_ID)
        Bahnsteig.Write(ErstFolge3)
        Bahnsteig.Write(VerbKoa_Sig)
        Bahnsteig.Write(VerbKoa_ID)
        Bahnsteig.Write(ErstFolge4)

    End Sub
    '---------------------------------------------Prüfen ob Bahnsteig--------------------------------------------------------
    Private Sub P09_BahnsteigCheck(ByRef x As Byte, ByRef yl As Byte, ByRef yh As Byte, ByRef KzBahnsteig As Boolean)

        ' The flag starts False, so an empty range (yl > yh) reports no platform. The first symbol
        ' 14 or 15 in column x sets it True and returns at once.
        KzBahnsteig = False
        For y As Byte = yl To yh                                'Bahnsteigsymbole innerhalb des Endsymbols suchen
            If GlAnl_GleisSymbol(x, y) = 14 Or GlAnl_GleisSymbol(x, y) = 15 Then KzBahnsteig = True : Exit Sub
        Next
    End Sub
    '---------------------------------------------Korrektur von Folgesignalen------------------------------------------------
    Private Sub P10_KorrFolgeAnf(ByRef s As Byte, ByRef r As Byte, ByRef l As Byte,
                                 ByRef ans_s As Byte, ByRef ans_r As Byte, ByRef ap As Byte, ByRef KorrFolgeAnf As Byte)
        Dim GleisNr As Byte
        Dim KzGegen1, KzGegen2 As Char
        ' 2 is the default result, kept when the neighbour symbol is above 14 or when both blocks
        ' face the same way. 1 marks opposite facing.
        KorrFolgeAnf = 2
        If ans_s > 14 Then Exit Sub

        ' Symbols above 13 count as facing 'O' without a table lookup. Otherwise angle codes 0, 2
        ' and 3 mean 'O', and any other code means 'W'.
        If s > 13 Then                                  'gegenüber liegender Block Richtung bestimmen
            KzGegen1 = "O"
        Else
            If GBlock_KzWinkel(s, r, l) = 0 Or GBlock_KzWinkel(s, r, l) = 2 Or GBlock_KzWinkel(s, r, l) = 3 Then
                KzGegen1 = "O"              'von links°
            Else
                KzGegen1 = "W"              'von rechts°
            End If
        End If

        If ans_s > 13 Then
            KzGegen2 = "O"
        Else
            ' The neighbour's own track entry for connection point ap selects which angle code of
            ' that block is read.
            GleisNr = GlNrTab(ans_s, ans_r, ap)                         'anschl. Bahnsteiggleis
            If GBlock_KzWinkel(ans_s, ans_r, GleisNr) = 0 Or GBlock_KzWinkel(ans_s, ans_r, GleisNr) = 2 Or GBlock_KzWinkel(ans_s, ans_r, GleisNr) = 3 Then
                KzGegen2 = "O"          'von links°
            Else
                KzGegen2 = "W"          'von rechts°
            End If
        End If

        ' For example, an own angle code of 1 gives 'W' and a neighbour of symbol 14 gives 'O'.
        ' They differ, so the result is 1.
        Select Case KzGegen1                                            'ungleiche Bahnsteiglage =1
            Case "O"c
                If KzGegen2 = "W" Then KorrFolgeAnf = 1
            Case "W"c
                If KzGegen2 = "O" Then KorrFolgeAnf = 1
        End Select
    End Sub
End Class
