Option Strict Off
Option Explicit On

Imports System.IO


Partial Public Class Form33
    Inherits System.Windows.Forms.Form


#Region "Anlage schreiben"

#Region "Schreiben einzelner Blöcke"

#Region "Gleisblöcke"


    Private Sub P54_GleisBlock(ByRef xl As Byte, ByRef xh As Byte, ByRef yl As Byte, ByRef yh As Byte)
        ' Schreibt einzelne Gleisblöcke ===========================================================================================================================

        ' Datum: 26.03.2007 Update:

        ' Lokale Variabeln:
        Dim Adr_Breite_imSymbol As Single
        Dim Adr_Breite_Gleis As Single
        Dim Adr_Hoehe As Integer
        Dim LfdIdNr As Integer
        Dim BlockDateiName As String

        Dim BlockBinary As FileStream
        Dim BlockWriter

        Dim UserControlNr As Byte

        Dim Symbol As Byte
        Dim Ausricht As Byte
        Dim xs As Byte
        Dim ys As Byte


        'Startwerte setzen
        LfdIdNr = 0 '  Die erste ID-Nr, gleich 0, dann zählen

        If (KzPlanExOrdner = True) Then
            BlockDateiName = Pfad_EEP & "Blocks\Track_objects_waterway\PlanEx_StKreise\" & GlAnl_Name
        Else
            BlockDateiName = Pfad_EEP & "Blocks\Track_objects_waterway\" & GlAnl_Name
        End If

        ' CreateDirectory accepts an existing folder, and FileMode.Create then overwrites any
        ' earlier _STA.bl9.
        IO.Directory.CreateDirectory(BlockDateiName)

        ' Datei öffnen
        BlockBinary = New FileStream(BlockDateiName & "\" & GlAnl_Name & "_STA.bl9", FileMode.Create)
        BlockWriter = New BinaryWriter(BlockBinary)
        Try

        ' Example: SteuStr_Y_High 3 gives ys 4 and a height of 400 + 3 * 200 = 1000, stored as
        ' negative. SteuStr_X_High 3 gives a width of 400 + 4 * 200 = 1200.
        ys = SteuStr_Y_High + 1
        ' Länge und Breite der Steuerstreckenanlage ermitteln
        Rahmen_Hoehe = 400 + ((ys - 1) * 200)
        Rahmen_Hoehe *= -1
        xs = SteuStr_X_High + 1
        Rahmen_Breite = 400 + (xs * 200)

        ' The header is written before any piece, so the extra piece placed at the end is counted
        ' here, with 400 more frame below.
        If BauAuspraegung < 1 Then
            Rahmen_Hoehe -= 400
            AnzSteuerGleise += 1
        End If


        ' Dateikennung
        BlockWriter.Write(Datei_Kennung_SK) ' Schreiben der Blockdatei-Kennung
        ' Anlagenrahmen
        BlockWriter.Write(Rahmen_Breite) ' Schreiben der Breite der Anlage
        BlockWriter.Write(Rahmen_Hoehe) ' Schreiben der Höhe der Anlage
        ' Anzahl Symbole
        BlockWriter.Write(Anzahl_Immos) ' Schreiben der Anzahl von Immoblienflächen
        ' Anzahl Gleise
        BlockWriter.Write(AnzSteuerGleise) ' Schreiben der Anzahl Steuerstreckengleisblöcken

        Gleisstil_ID = Convert.ToInt32(TempStrGlId)
        Kz_Oberleit = False


        For ys = 0 To SteuStr_Y_High
            ZProgBar += 1
            ProgressBar2.Value = ZProgBar

            Adr_Breite_imSymbol = 200
            ' Rows run downward in steps of 200, starting 200 below the frame top. Example:
            ' Rahmen_Hoehe -1000 gives 800 for row 0 and 600 for row 1.
            Adr_Hoehe = (Rahmen_Hoehe * -1) - 200 - (ys * 200)
            For xs = 0 To SteuStr_X_High

                ' 255 marks an empty cell.
                If SteuStreck_Symbol(xs, ys) <> 255 Then '  Sind Gleise in die Anlagenfläche einzutragen

                    ' Gleisblock welches Symbol und welche Ausrichtung
                    Symbol = SteuStreck_Symbol(xs, ys)
                    Ausricht = SteuStreck_Ausrichtung(xs, ys)
                    Adr_Breite_Gleis = Adr_Breite_imSymbol

                    ' LfdIdNr is ByRef, so IDs continue across cells.
                    P55_GleisParameter(BlockBinary, Adr_Breite_Gleis, Adr_Hoehe, LfdIdNr, Symbol, Ausricht, xs, ys, xl, xh, yl, yh)

                End If  '  SteuStr_Symbol(xs, ys) <> 255 Then '  Sind Gleise in die Anlagenfläche einzutragen

                ' The x position also advances for empty cells, so each column keeps the fixed
                ' position 200 + xs * 200.
                Adr_Breite_imSymbol += 200

            Next xs '  in Breite
        Next ys ' in Höhe

        If BauAuspraegung < 1 Then
            xs = xl
            ' yh is ByRef, so the caller sees the extra row, and the bound checks in P55 now
            ' accept neighbours in it.
            yh += 1
            ys = yh
            Symbol = 0
            ' Orientation 9 makes P55 write the overhead-line piece with orientation 0 and a
            ' height taken from Anlage_Version.
            Ausricht = 9   'Blk_307_01_P
            ' The extra 200.9 moves the piece one more row down, and the result is rounded into
            ' the Integer. Example: Rahmen_Hoehe -1400 and ys 4 give 1400 - 200 - 1000.9 = 199.1,
            ' stored as 199.
            Adr_Hoehe = (Rahmen_Hoehe * -1) - 200 - ((ys * 200) + 200.9)
            P55_GleisParameter(BlockBinary, 200, Adr_Hoehe, LfdIdNr, Symbol, Ausricht, xs, ys, xl, xh, yl, yh)

        End If

        ' Datei schließen
        BlockBinary.Flush()
        Finally
            BlockBinary.Close()
        End Try

    End Sub '  Schreib alle Gleisblöcke ...
    Private Sub P55_GleisParameter(ByRef BlockBinary As FileStream, ByRef Adr_Breite_imSymbol As Single, ByRef Adr_Hoehe As Integer, ByRef LfdIdNr As Integer, _
           ByRef s As Byte, ByRef r As Byte, ByRef x As Byte, ByRef y As Byte, ByRef xl As Byte, ByRef xh As Byte, ByRef yl As Byte, ByRef yh As Byte)
        ' Schreibt alle Parameter eines Gleisblockes ===========================================================================================================================

        ' Datum: 26.03.2007 Update:

        ' Lokale Variabeln:
        Dim ans_s As Byte
        Dim ans_r As Byte
        Dim bbl As Byte
        Dim bkl As Byte
        Dim KlNr As Byte

        Dim ySprung As Byte
        Dim xSprung As Byte

        ' Temporäre Variable
        Dim temp_s As String
        Dim temp_l As Long
        Dim Index2 As Byte
        Dim Drin As Boolean

        Dim Temp_Version As Single
        Dim Anl_Vers As Single

        'Datensatz einlesen
        If r = 9 Then
            ' Standardoberleitungsgleis
            r = 0
            Drin = True

            ' Anlage_Version must hold two-digit numbers at characters 31, 42, 45 and 48, or
            ' Convert.ToSingle throws.
            Temp_Version = Convert.ToSingle(Mid(Anlage_Version, 31, 2))
            Anl_Vers = Temp_Version

            Temp_Version = Convert.ToSingle(Mid(Anlage_Version, 42, 2)) * 10
            Temp_Version = Temp_Version + (Convert.ToSingle(Mid(Anlage_Version, 45, 2)) * 10)
            Temp_Version = Temp_Version + Convert.ToSingle(Mid(Anlage_Version, 48, 2))

            ' "100," plus three digits is parsed in the current culture, and gives 100.ddd only
            ' where the comma is the decimal separator. Example: fields 01, 02 and 03 give 10 + 20
            ' + 3 = 33, so 100.033.
            temp_s = "100,   "
            Mid(temp_s, 5, 3) = Temp_Version.ToString("000")
            Temp_Version = Convert.ToSingle(temp_s)

            ' Example: characters 31-32 = 05 give 105.033, so Pos_Z becomes 10503.3.
            Anl_Vers = Anl_Vers + Temp_Version

        Else
            Drin = False


        End If

        ' Welcher Gleisblock ist im Gleisblockdspeicher abgelegt
        For Index2 = 0 To 7
            ' Entries must be contiguous. The first entry with LfdGlNr 0 ends the cell, and a cell
            ' holds at most 8 pieces.
            If SBlock_LfdGlNr(s, r, Index2) = 0 Then

                ' Da sonst nichts mehr kommt,eine Schleife zur nächsten Gleisstrecke springen.
                Exit For
            Else  ' SBlock_Symbol (s, r, Index2) = 0 Then


                GUID1_4 = GBlock_GUID1_4(SBlock_GleisTyp(s, r, Index2))
                GUID5_8 = GBlock_GUID5_8(SBlock_GleisTyp(s, r, Index2))
                GUID9_12 = GBlock_GUID9_12(SBlock_GleisTyp(s, r, Index2))
                GUID13_16 = GBlock_GUID13_16(SBlock_GleisTyp(s, r, Index2))

                Kruemmung = BlockTab_Kruemmung(SBlock_Kruemmung(s, r, Index2))

                Torsion = 0
                Fuehrungsv = 0
                Laenge = SBlock_Laenge(s, r, Index2)
                AnfClsId = GBlock_GUID1_4(SBlock_GleisTyp(s, r, Index2))

                Pos_X = Adr_Breite_imSymbol + SBlock_Adresse(s, r, Index2)
                Pos_Y = Adr_Hoehe + BlockTab_HoehenDiff_SK(SBlock_KzHoehe(s, r, Index2))

                If Drin = True Then
                    Pos_Z = Anl_Vers * 100
                Else
                    ' Höhe temporär berechnen um später ALLE Gleisblöcke im Platzierungsprozess übereinander anzuordnen
                    ' wegen Durchdrehen

                    P58_TempHoeheErmitteln(temp_l)
                    ' Each call of P58 lowers the counter by one, so pieces get distinct heights
                    ' one tenth apart. Example: RefNr_SKA 5000 gives 500, then 499.9.
                    Pos_Z = temp_l / 10



                End If

                Dir_X = BlockTab_AbzwWinkel_SK(SBlock_KzWinkel(s, r, Index2), 0)
                Dir_Y = BlockTab_AbzwWinkel_SK(SBlock_KzWinkel(s, r, Index2), 1)
                Dir_Z = 0
                Nor_X = BlockTab_AbzwWinkel_SK(SBlock_KzWinkel(s, r, Index2), 2)
                Nor_Y = BlockTab_AbzwWinkel_SK(SBlock_KzWinkel(s, r, Index2), 3)
                Nor_Z = 0
                Bin_X = 0
                Bin_Y = 0
                Bin_Z = 1


                ' Haupt-ID-Nummer
                LfdIdNr += 1
                Gleis_ID = LfdIdNr
                Signatur = LfdSigNrSK(LfdIdNr)

                ErstFolge1 = SBlock_Fol_Anf(s, r, Index2)
                ErstFolge2 = SBlock_Fol_End(s, r, Index2)
                ErstFolge3 = SBlock_Fol_Abz(s, r, Index2)
                ErstFolge4 = SBlock_Fol_Koa(s, r, Index2)

                ' Anfangsverknüpfungen
                If SBlock_Int_Anf(s, r, Index2) <> 0 Then
                    ' Internal links are 1-based offsets from the cell's first track number.
                    ' Example: WSGleisNr 40 and Int_Anf 3 give ID 42. WSGleisNr(x, y) must equal
                    ' the ID this cell's first piece receives.
                    VerbAnf_ID = SBlock_Int_Anf(s, r, Index2) + SteuStreck_WSGleisNr(x, y) - 1
                    VerbAnf_Sig = LfdSigNrSK(VerbAnf_ID)
                Else

                    ' Codes 2 and 5 point to the next and previous column, 7 to the next row, and
                    ' any other code to the previous row. KlNr picks the neighbour's piece through
                    ' GlNrTab_SK.
                    Select Case SBlock_Ext_Anf(s, r, Index2)
                        Case 2
                            xSprung = x + 1
                            ySprung = y
                            KlNr = 1
                        Case 5
                            xSprung = x - 1
                            ySprung = y
                            KlNr = 4
                        Case 7
                            xSprung = x
                            ySprung = y + 1
                            KlNr = 6
                        Case Else
                            xSprung = x
                            ySprung = y - 1
                            KlNr = 7

                    End Select


                    ' VB's And evaluates every operand, so SteuStreck_Symbol is read at xSprung,
                    ' ySprung even when the bound checks fail, and the array must hold those
                    ' indices. A neighbour is linked only if its cell is occupied, this cell's
                    ' OhneNaba is "N" and the neighbour lies within xl..xh and yl..yh.
                    If (SteuStreck_Symbol(xSprung, ySprung) <> 255) And (SteuStreck_OhneNaba(x, y) = "N") And (xSprung <= xh) And (xSprung >= xl) And (ySprung <= yh) And (ySprung >= yl) Then
                        bbl = SteuStreck_Symbol(xSprung, ySprung)
                        bkl = SteuStreck_Ausrichtung(xSprung, ySprung)
                        ' Anfangsverknüpfung

                        ' Achtung für Rückwärtige Verknüpfungen die KL-Nummer berücksichigen
                        VerbAnf_ID = SteuStreck_WSGleisNr(xSprung, ySprung) + GlNrTab_SK(bbl, bkl, KlNr)

                        VerbAnf_Sig = LfdSigNrSK(VerbAnf_ID)
                        ' The last argument receives 1 when the neighbour's symbol and orientation
                        ' are listed for this piece in TabFolgeKorrAnf, otherwise 0. Only a hit
                        ' replaces the stored start sequence.
                        P56_KorrFolgeAnf(s, r, bbl, bkl, ans_r) ' KzFolgeKorrAnf

                        If ans_r <> 0 Then
                            ErstFolge1 = ans_r
                        End If


                    Else
                        ' Without a neighbour, the automatic entry cell links its start to the
                        ' exit cell's track with sequence 2. The exit cell mirrors this at its end
                        ' with sequence 1.
                        If (x = Ein_Auto_Auto_X) And (y = Ein_Auto_Auto_Y) Then
                            VerbAnf_ID = SteuStreck_WSGleisNr(Aus_Auto_Auto_X, Aus_Auto_Auto_Y)
                            VerbAnf_Sig = LfdSigNrSK(VerbAnf_ID)
                            ErstFolge1 = 2

                        Else
                            VerbAnf_ID = 0
                            VerbAnf_Sig = 0
                            ErstFolge1 = 0

                            P48_SprungVerknuepfungEingang(x, y)
                        End If

                    End If
                End If

                ' Endverknüpfungen
                If SBlock_Int_End(s, r, Index2) <> 0 Then
                    VerbEnd_ID = SBlock_Int_End(s, r, Index2) + SteuStreck_WSGleisNr(x, y) - 1
                    VerbEnd_Sig = LfdSigNrSK(VerbEnd_ID)

                Else

                    Select Case SBlock_Ext_End(s, r, Index2)
                        Case 2
                            xSprung = x + 1
                            ySprung = y
                            KlNr = 1
                        Case 5
                            xSprung = x - 1
                            ySprung = y
                            KlNr = 4
                        Case 7
                            xSprung = x
                            ySprung = y + 1
                            KlNr = 6
                        Case Else
                            xSprung = x
                            ySprung = y - 1
                            KlNr = 7

                    End Select


                    ' Same rule as for the start link: all operands are evaluated, so the
                    ' neighbour cell is read even outside xl..xh, yl..yh.
                    If (SteuStreck_Symbol(xSprung, ySprung) <> 255) And (SteuStreck_OhneNaba(x, y) = "N") And (xSprung <= xh) And (xSprung >= xl) And (ySprung <= yh) And (ySprung >= yl) Then

                        bbl = SteuStreck_Symbol(xSprung, ySprung)
                        bkl = SteuStreck_Ausrichtung(xSprung, ySprung)
                        ' Endverknüpfung

                        ' Achtung für Rückwärtige Verknüpfungen die KL-Nummer berücksichigen
                        VerbEnd_ID = SteuStreck_WSGleisNr(xSprung, ySprung) + GlNrTab_SK(bbl, bkl, KlNr)

                        VerbEnd_Sig = LfdSigNrSK(VerbEnd_ID)
                        ' As for the start, but a hit in TabFolgeKorrEnd yields sequence 2.
                        P57_KorrFolgeEnd(s, r, bbl, bkl, ans_s) ' KzFolgeKorrEnd
                        If ans_s <> 0 Then
                            ErstFolge2 = ans_s
                        End If

                    Else
                        If (x = Aus_Auto_Auto_X) And (y = Aus_Auto_Auto_Y) Then
                            VerbEnd_ID = SteuStreck_WSGleisNr(Ein_Auto_Auto_X, Ein_Auto_Auto_Y)
                            VerbEnd_Sig = LfdSigNrSK(VerbEnd_ID)
                            ErstFolge2 = 1

                        Else
                            VerbEnd_ID = 0
                            VerbEnd_Sig = 0
                            ErstFolge2 = 0

                            P47_SprungVerknuepfungAusgang(x, y)
                        End If

                    End If
                End If

                ' Abzweigverknüpfung
                If SBlock_Int_Abz(s, r, Index2) <> 0 Then
                    VerbAbz_ID = SBlock_Int_Abz(s, r, Index2) + SteuStreck_WSGleisNr(x, y) - 1
                    VerbAbz_Sig = LfdSigNrSK(VerbAbz_ID)
                Else
                    VerbAbz_ID = 0
                    VerbAbz_Sig = 0
                    ErstFolge3 = 0

                End If

                ' Kopplungsverknüpfung
                If SBlock_Int_Koa(s, r, Index2) <> 0 Then
                    VerbKoa_ID = SBlock_Int_Koa(s, r, Index2) + SteuStreck_WSGleisNr(x, y) - 1
                    VerbKoa_Sig = LfdSigNrSK(VerbKoa_ID)
                Else
                    VerbKoa_ID = 0
                    VerbKoa_Sig = 0
                    ErstFolge4 = 0

                End If


                P08_GleisSchreiben(BlockBinary)

            End If '  SBlock_Symbol (s, r, Index2) = 0 Then
        Next Index2

    End Sub '   Schreib alle Gleisparameter eines Gleisblockes ...
    ''' <summary>
    ''' Builds the key "ssr", e.g. s 5 and r 3 give "053", so r must be a single digit. Every one of
    ''' the 24 table rows that starts with the key is searched in four-character slots from position
    ''' 5, up to 11 slots. Mid past the end returns "", so short rows simply miss. The result is 1
    ''' on the first hit, otherwise 0.
    ''' </summary>
    Private Sub P56_KorrFolgeAnf(ByRef s As Byte, ByRef r As Byte, ByRef ans_s As Byte, ByRef ans_r As Byte, ByRef KorrFolgeAnf As Byte)
        ' Ermittelt die Korrekte Folge bei rückwärtigen Anfangsverknüpfungen ===========================================================================================================================

        ' Datum: 26.03.2007 Update:

        ' Lokale Variabeln:
        Dim DbString As String
        Dim ErmString As String
        Dim DbStr As String
        Dim ErmStr As String
        Dim StelleParameter As Byte
        Dim StelleParameterErm As Byte

        DbString = "   "
        Mid(DbString, 1, 2) = s.ToString("00")
        Mid(DbString, 3, 1) = r.ToString("0")

        ErmString = "   "
        Mid(ErmString, 1, 2) = ans_s.ToString("00")
        Mid(ErmString, 3, 1) = ans_r.ToString("0")


        ' Die Auswertung als Korrekturbasis läuft so ab, dass die zu prüfende Stelle um durch eventuelle lückenlos anzuordnende DATENPAARE
        ' im Tabellearray von Beginn ab "durchgeprüft" wird. Stimmt eine der zu prüfenden Stellen, dann stimmt die Folge
        ' KorrFolgeAnf() = 0  die gesamte Tabelle durchgelaufen, ohne dass der gesuchte Baustein übereinstimmt

        KorrFolgeAnf = 0
        StelleParameter = 0 ' Anfang des Tabellearrays
        While StelleParameter <= 23
            DbStr = Mid(TabFolgeKorrAnf(StelleParameter), 1, 3)
            If DbString = Mid(TabFolgeKorrAnf(StelleParameter), 1, 3) Then

                ' Durchlauf der Folgetabelle
                ' Bis 10 ist der für den Durchlauf größte anzunehmende Wert
                StelleParameterErm = 0
                While StelleParameterErm <= 10

                    ErmStr = Mid(TabFolgeKorrAnf(StelleParameter), 5 + (StelleParameterErm * 4), 3)
                    If ErmString = Mid(TabFolgeKorrAnf(StelleParameter), 5 + (StelleParameterErm * 4), 3) Then
                        KorrFolgeAnf = 1
                        Exit Sub ' Schleife raus

                    End If
                    StelleParameterErm += 1
                End While
            End If
            StelleParameter += 1

        End While

    End Sub  '   Korrekturfolge für die Anfangsfolge ...
    ''' <summary>
    ''' Same search on TabFolgeKorrEnd with up to 8 slots. A hit yields 2.
    ''' </summary>
    Private Sub P57_KorrFolgeEnd(ByRef s As Byte, ByRef r As Byte, ByRef ans_s As Byte, ByRef ans_r As Byte, ByRef KorrFolgeEnd As Byte)
        ' Ermittelt die Korrekte Folge bei rückwärtigen Endverknüpfungen ===========================================================================================================================

        ' Datum: 26.03.2007 Update:

        ' Lokale Variabeln:
        Dim DbString As String
        Dim ErmString As String
        Dim DbStr As String
        Dim ErmStr As String
        Dim StelleParameter As Byte
        Dim StelleParameterErm As Byte

        DbString = "   "
        Mid(DbString, 1, 2) = s.ToString("00")
        Mid(DbString, 3, 1) = r.ToString("0")

        ErmString = "   "
        Mid(ErmString, 1, 2) = ans_s.ToString("00")
        Mid(ErmString, 3, 1) = ans_r.ToString("0")

        ' Die Auswertung als Korrekturbasis läuft so ab, dass die zu prüfende Stelle um durch eventuelle lückenlos anzuordnende DATENPAARE
        ' im Tabellearray von Beginn ab "durchgeprüft" wird. Stimmt eine der zu prüfenden Stellen, dann stimmt die Folge
        ' KorrFolgeEnd() = 0  die gesamte Tabelle durchgelaufen, ohne dass der gesuchte Baustein übereinstimmt


        KorrFolgeEnd = 0
        StelleParameter = 0 ' Anfang des Tabellenarray
        While StelleParameter <= 23
            DbStr = Mid(TabFolgeKorrEnd(StelleParameter), 1, 3)
            If DbString = Mid(TabFolgeKorrEnd(StelleParameter), 1, 3) Then

                ' Durchlauf der Folgetabelle
                ' Bis 7 ist der für den Durchlauf größte anzunehmende Wert
                StelleParameterErm = 0
                While StelleParameterErm <= 7

                    ErmStr = Mid(TabFolgeKorrEnd(StelleParameter), 5 + (StelleParameterErm * 4), 3)
                    If ErmString = Mid(TabFolgeKorrEnd(StelleParameter), 5 + (StelleParameterErm * 4), 3) Then
                        KorrFolgeEnd = 2

                        Exit Sub ' Schleife raus

                    End If
                    StelleParameterErm += 1
                End While
            End If
            StelleParameter += 1

        End While

    End Sub  '   Korrekturfolge für die Endfolge ...

#End Region

    ''' <summary>
    ''' Returns the counter and then lowers it, so successive calls give descending heights.
    ''' </summary>
    Private Sub P58_TempHoeheErmitteln(ByRef Hoehe As Long)
        ' Bestimmt die temporäre Höhe aus der laufenden Ref-Nr ===========================================================================================================================

        ' Datum: 08.06.2007 Update:


        Hoehe = RefNr_SKA
        RefNr_SKA -= 1

    End Sub

#End Region

    ''' <summary>
    ''' Slots 1 to 7 are counted up to the first 255, and slot 0 is never read. Example: slots 1 to
    ''' 3 set and slot 4 = 255 give 3. With ZielGleisPlus set, the count stays 0 and
    ''' DiPla_AnzAltZielGleise keeps its old value.
    ''' </summary>
    Private Sub P61_ErmittelnAnzahlZiele(ByVal d As Byte)
        ' Es werden alle Ziele des Start-Detektorblocks gezählt

        ' Datum: 20.06.2007

        Dim i As Byte

        AnzZieleInDerDA = 0

        ' Plexanlage+ mit mehr als 7 Zielen

        If (DiPla_ZielGleisPlus(d) = True) Then
        Else
            ' Max 7 Ziele
            For i = 1 To 7
                If DiPla_ZielGleise(d, i) = 255 Then
                    Exit For
                End If
                AnzZieleInDerDA += 1
            Next i
            DiPla_AnzAltZielGleise(d) = AnzZieleInDerDA
        End If

    End Sub
    ''' <summary>
    ''' Counts non-zero entries over the full range 0 to each Dim, so zeros may lie between entries.
    ''' </summary>
    Private Sub P62_ErmittelnAnzahlZielkonflikte(ByVal d As Byte, ByVal z As Byte)
        ' Zählt die Konflikte des Ziels im Start-Detektorblock

        ' Datum: 26.06.2007

        AnzKnotenKonflikte = 0
        AnzKnotenKonfWeg1 = 0
        AnzKnotenKonfWeg2 = 0

        AnzWeichenKonflikte = 0
        AnzWeichenKonfWeg1 = 0
        AnzWeichenKonfWeg2 = 0

        AnzPassZieKonflikte = 0
        AnzPassZieKonfWeg1 = 0
        AnzPassZieKonfWeg2 = 0


        Dim i As Byte

        ' Es könnten mehr Konfliktgleisblöcke bei einer Weichenstrassse zustandekommen, obwohl alle
        ' Konfliktknoten und / oder Konfliktweichen berücksichtigt werden wollen;
        ' deshalb entweder für die größte Dimension oder eine Sicherheitsschleife einbauen
        ' Prüfe in Konflikttabelle Knoten  Prio 1
        For i = 0 To DiPla_DimKnoten
            If DiPla_KonfliktKnoten(d, z, i) <> 0 Then
                AnzKnotenKonflikte += 1
            End If

        Next


        For i = 0 To DiPla_DimKnoWeg1
            If DiPla_KonfliktKnoWeg1(d, z, i) <> 0 Then
                AnzKnotenKonfWeg1 += 1
            End If

        Next

        For i = 0 To DiPla_DimKnoWeg2
            If DiPla_KonfliktKnoWeg2(d, z, i) <> 0 Then
                AnzKnotenKonfWeg2 += 1
            End If

        Next

        ' Prüfe in Konflikttabelle Weichen Prio 2
        For i = 0 To DiPla_DimWeichen
            If DiPla_KonfliktWeichen(d, z, i) <> 0 Then
                AnzWeichenKonflikte += 1
            End If
        Next

        ' Wobei es egl. unrelevant ist, welches Vorsignal im Konfliktweg liegt, irrelevant bei GBS,
        ' letztendlich nützlich für den Fahrdienstleiter, aber zu filigran
        For i = 0 To DiPla_DimWeichWeg1
            If DiPla_KonfliktWeichWeg1(d, z, i) <> 0 Then
                AnzWeichenKonfWeg1 += 1
            End If
        Next

        For i = 0 To DiPla_DimWeichWeg2
            If DiPla_KonfliktWeichWeg2(d, z, i) <> 0 Then
                AnzWeichenKonfWeg2 += 1
            End If
        Next

        ' Prio 3
        For i = 0 To DiPla_DimPassZie
            If DiPla_KonfliktPassZie(d, z, i) <> 0 Then
                AnzPassZieKonflikte += 1
            End If
        Next

        For i = 0 To DiPla_DimPassZieWeg1
            If DiPla_KonfliktPassZieWeg1(d, z, i) <> 0 Then
                AnzPassZieKonfWeg1 += 1
            End If
        Next

        For i = 0 To DiPla_DimPassZieWeg2
            If DiPla_KonfliktPassZieWeg2(d, z, i) <> 0 Then
                AnzPassZieKonfWeg2 += 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sums the counts from P62, which must run first for the same target.
    ''' </summary>
    Private Sub P63_ErmAnzahlHorizontZwiSchriBeiZweitweg()
        AnzBedGem = 0
        AnzBedWeg1 = 0
        AnzBedWeg2 = 0
        AnzHoriZwiSchritte = 3

        AnzBedGem = AnzKnotenKonflikte + AnzWeichenKonflikte + AnzPassZieKonflikte
        AnzBedWeg1 = AnzKnotenKonfWeg1 + AnzWeichenKonfWeg1 + AnzPassZieKonfWeg1
        AnzBedWeg2 = AnzKnotenKonfWeg2 + AnzWeichenKonfWeg2 + AnzPassZieKonfWeg2
    End Sub
    ''' <summary>
    ''' ZielRef takes SteuerGleisZielNr before P98_InterneZielNummernVergabe is called. On KzFehler
    ''' the method stops, and AnzZiele then counts only the targets numbered so far.
    ''' </summary>
    Private Sub P64_ErmittelnAnzZieleUndZuteilungZielNummer()
        ' Zuteilung einer Ziel-Nr. für PlanEX, die intern verarbeitet wird
        ' nach Möglichkeit bei allen Gleisen mit GBS-Tauglichkeit anwenden (Signal gewünscht und GBS-Analogie nicht gewünscht)
        ' Datum: 21.08.2007
        ' wird gebraucht für:  PlanEx als auch Plex+, alle Gleisbereiche, ( Planex+ nachgeordnet)

        Dim i As Byte

        AnzZiele = 0

        ' I. Alle Block im Gleisbild
        For i = 0 To 51
            If StaZi_Gleis_X(i) <> 255 Then

                ' And binds tighter than Or. A cell counts if GlAnl_Ziel is set, or if GBS is
                ' wanted and the DiPla analogy is off.
                If GlAnl_Ziel(StaZi_Gleis_X(i), StaZi_Gleis_Y(i)) Or GBS_Gewuenscht And GlAnl_GBS_DiPlaAnalogie = False Then
                    AnzZiele += 1
                    ZielRef(i) = SteuerGleisZielNr
                    P98_InterneZielNummernVergabe("S")
                    If KzFehler = True Then Exit Sub

                    If StaZi_Gleis_P(i) <> 255 Then ' interne passiv Gleisnummer
                        AnzZiele += 1

                        ZielRef(StaZi_Gleis_P(i)) = SteuerGleisZielNr
                        P98_InterneZielNummernVergabe("S")

                        If KzFehler = True Then Exit Sub

                    End If
                End If
            End If

        Next i

        '20.06.2008 PassZiel
        ' II. Alle PassZiele können eingesetzt werden
        If Pas_Dim <> 0 Then
            For i = 0 To Pas_Dim
                If Pas_AnzProPassZie(i) <> 0 Then
                    ' ZielRef is not cleared here, so a pass target already numbered in part I, or
                    ' holding an earlier value, is skipped.
                    If ZielRef(i) = 0 Then
                        AnzZiele += 1

                        ZielRef(i) = SteuerGleisZielNr
                        P98_InterneZielNummernVergabe("S")
                        If KzFehler = True Then Exit Sub

                    End If
                End If
            Next i
        End If

    End Sub

#End Region
End Class
