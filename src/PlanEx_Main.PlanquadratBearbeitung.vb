' Edits a grid-based track plan. It rotates, deletes and validates the symbol in the square
' selected by the shared Posx/Posy, keeps the occupied bounding box and the platform column count
' current, derives the layout's length and width and checks them against limits, and moves
' settings between the new-layout dialog and shared state. P25 deletes one square or a block; each
' square goes through P17, which clears the data, redraws the background and rescans the bounds
' via P18, and then through P19, which recomputes length and width, validates them with P20 and
' updates the text boxes. P19 relies on P18 having run first, because it reads the Glx/Gly bounds
' and GlAnl_AnzBahnst_XAchse. P22 fills the dialog with defaults, and P23 reads it back and calls
' P24 to split the platform length. Symbol code 255 marks an empty square throughout, and
' KzBauStop tells callers that a limit or compatibility check failed.
Partial Public Class PlanEx_Main

    '-----------------------------------------------------------

    Public Shared KzEckpunkte As Boolean

    ''' <summary>
    ''' Per-part values of the platform split computed by P24; entries 0 to 9 are zeroed first and
    ''' at most five are then filled.
    ''' </summary>
    Public Shared GlSym_BahnstGlTeile() As Decimal


    ''' <summary>
    ''' Rotation-button images indexed by symbol row and orientation 0 to 3; P15 reads row 13 for
    ''' symbol 12 when it lies at orientation 1 or 3.
    ''' </summary>
    Public Shared DrSym_Bild(,) As Image

    ''' <summary>
    ''' Current length derived by P19; zero when no tracks are counted.
    ''' </summary>
    Public Shared GlAnl_LaengeAkt As Decimal
    ''' <summary>
    ''' Current width derived by P19 from the row span times the track spacing.
    ''' </summary>
    Public Shared GlAnl_BreiteAkt As Decimal

    ''' <summary>
    ''' Block selection bounds used by P25; Blockx_Low equal to 255 means no block is selected, and
    ''' only the current square is deleted.
    ''' </summary>
    Public Shared Blockx_Low As Byte
    Public Shared Blockx_High As Byte
    Public Shared Blocky_Low As Byte
    Public Shared Blocky_High As Byte

    ''' <summary>
    ''' Insert values for the error message; P21 writes entries 0 and 1, so the array must already
    ''' be sized to at least two entries before it runs.
    ''' </summary>
    Public Shared Fehl_Inserts As String()

    '##################################################################################################################################

    Public Shared Sub P15_AktivierungDrehButtons(ByRef Form1 As Form1_EditMain)   '#### Aktivierung der DrehButtons

        ' Sets up the four rotation buttons Button17 to Button20 for the square at Posx/Posy.
        ' DrSym_KzAktiviert index 0 to 3 tracks Button17 to Button20, and a disabled button shows
        ' DrSym_Grund. It starts with all four active and then switches off the button of the
        ' current orientation plus those the symbol cannot take.
        Dim Symbol As Byte
        Dim x As Byte

        ' Symbols above 12 get no rotation choice here; P14_DrehSymboleGrundst handles them and
        ' the rest is skipped.
        If GlAnl_GleisSymbol(Posx, Posy) > 12 Then
            P14_DrehSymboleGrundst(Form1)
            Exit Sub
        End If

        ' Symbol 12 takes its images from row 13 when it lies at orientation 1 or 3, and from row
        ' 12 otherwise.
        If GlAnl_GleisSymbol(Posx, Posy) = 12 Then          ' ### Sonderbehandlung für Übergang
            If GlAnl_Ausrichtung(Posx, Posy) = 1 Or GlAnl_Ausrichtung(Posx, Posy) = 3 Then
                Symbol = 13
            Else
                Symbol = 12
            End If
        Else
            Symbol = GlAnl_GleisSymbol(Posx, Posy)          ' ### Normalbehandlung
        End If

        Form1.Button17.Image = DrSym_Bild(Symbol, 0)          ' ### Aktivierung des Bildes der DrehButtons
        Form1.Button18.Image = DrSym_Bild(Symbol, 1)
        Form1.Button19.Image = DrSym_Bild(Symbol, 2)
        Form1.Button20.Image = DrSym_Bild(Symbol, 3)

        ' All four start active; the blocks below only switch buttons off, never back on.
        For x = 0 To 3
            DrSym_KzAktiviert(x) = True
        Next
        '-----------------------------------------------------------------
        If GlAnl_Ausrichtung(Posx, Posy) = 0 Then             ' ### Aktivierung der Buttons links und rechts
            Form1.Button17.Image = DrSym_Grund
            DrSym_KzAktiviert(0) = False
            Select Case GlAnl_GleisSymbol(Posx, Posy)
                Case 2, 8, 10
                    Form1.Button20.Image = DrSym_Grund
                    DrSym_KzAktiviert(3) = False
                Case 0, 3, 6, 7, 11
                    Form1.Button18.Image = DrSym_Grund
                    DrSym_KzAktiviert(1) = False
            End Select
        End If
        If GlAnl_Ausrichtung(Posx, Posy) = 1 Then             ' ### Aktivierung der Buttons Oben und unten
            Form1.Button18.Image = DrSym_Grund
            DrSym_KzAktiviert(1) = False
            Select Case GlAnl_GleisSymbol(Posx, Posy)
                Case 0, 3, 6, 7, 11, 12
                    Form1.Button17.Image = DrSym_Grund
                    DrSym_KzAktiviert(0) = False
                Case 2, 8, 10
                    Form1.Button19.Image = DrSym_Grund
                    DrSym_KzAktiviert(2) = False
            End Select
        End If
        If GlAnl_Ausrichtung(Posx, Posy) = 2 Then             ' ### Aktivierung der Buttons Rechts und links
            Form1.Button19.Image = DrSym_Grund
            DrSym_KzAktiviert(2) = False
            Select Case GlAnl_GleisSymbol(Posx, Posy)
                Case 2, 8, 10
                    Form1.Button18.Image = DrSym_Grund
                    DrSym_KzAktiviert(1) = False
                Case 0, 3, 6, 7, 11, 12
                    Form1.Button20.Image = DrSym_Grund
                    DrSym_KzAktiviert(3) = False
            End Select
        End If
        If GlAnl_Ausrichtung(Posx, Posy) = 3 Then             ' ### Aktivierung der Buttons Unten und oben
            Form1.Button20.Image = DrSym_Grund
            DrSym_KzAktiviert(3) = False
            Select Case GlAnl_GleisSymbol(Posx, Posy)
                Case 2, 8, 10
                    Form1.Button17.Image = DrSym_Grund
                    DrSym_KzAktiviert(0) = False
                Case 0, 3, 6, 7, 11
                    Form1.Button19.Image = DrSym_Grund
                    DrSym_KzAktiviert(2) = False
            End Select
        End If  '----------------------------------------
        ' A final per-symbol pass disables two more buttons for each listed symbol. Example:
        ' symbol 0 at orientation 0 loses Button17 (its own orientation), Button18 (group case)
        ' and Button18/Button20 here, so only Button19 (index 2) stays active. Symbol 12 at
        ' orientation 1 keeps only Button20.
        Select Case GlAnl_GleisSymbol(Posx, Posy)
            Case 0                              ' ### rechts
                Form1.Button18.Image = DrSym_Grund
                DrSym_KzAktiviert(1) = False
                Form1.Button20.Image = DrSym_Grund
                DrSym_KzAktiviert(3) = False
            Case 1
            Case 2                              ' ### oben
                Form1.Button19.Image = DrSym_Grund
                DrSym_KzAktiviert(2) = False
                Form1.Button20.Image = DrSym_Grund
                DrSym_KzAktiviert(3) = False
            Case 3                              ' ### links
                Form1.Button18.Image = DrSym_Grund
                DrSym_KzAktiviert(1) = False
                Form1.Button20.Image = DrSym_Grund
                DrSym_KzAktiviert(3) = False
            Case 4
            Case 5
            Case 6                              ' ### rechts
                Form1.Button18.Image = DrSym_Grund
                DrSym_KzAktiviert(1) = False
                Form1.Button20.Image = DrSym_Grund
                DrSym_KzAktiviert(3) = False
            Case 7                              ' ### links
                Form1.Button18.Image = DrSym_Grund
                DrSym_KzAktiviert(1) = False
                Form1.Button20.Image = DrSym_Grund
                DrSym_KzAktiviert(3) = False
            Case 8                              ' ### rechts
                Form1.Button19.Image = DrSym_Grund
                DrSym_KzAktiviert(2) = False
                Form1.Button20.Image = DrSym_Grund
                DrSym_KzAktiviert(3) = False
            Case 9
            Case 10                             ' ### oben
                Form1.Button19.Image = DrSym_Grund
                DrSym_KzAktiviert(2) = False
                Form1.Button20.Image = DrSym_Grund
                DrSym_KzAktiviert(3) = False
            Case 11                             ' ### links
                Form1.Button18.Image = DrSym_Grund
                DrSym_KzAktiviert(1) = False
                Form1.Button20.Image = DrSym_Grund
                DrSym_KzAktiviert(3) = False
            Case 12
                If GlAnl_Ausrichtung(Posx, Posy) = 0 Or GlAnl_Ausrichtung(Posx, Posy) = 2 Then
                    Form1.Button18.Image = DrSym_Grund
                    DrSym_KzAktiviert(1) = False
                    Form1.Button20.Image = DrSym_Grund
                    DrSym_KzAktiviert(3) = False
                Else
                    Form1.Button17.Image = DrSym_Grund
                    DrSym_KzAktiviert(0) = False
                    Form1.Button19.Image = DrSym_Grund
                    DrSym_KzAktiviert(2) = False
                End If
        End Select
    End Sub   '#############################################################
    ''' <summary>
    ''' Redraws the square at Posx/Posy at orientation P16_SollAusr and stores that orientation in
    ''' GlAnl_Ausrichtung.
    ''' </summary>
    Public Shared Sub P16_DrehenPlanQuadrat(ByRef MyForm As Form1_EditMain, ByVal P16_SollAusr As Byte)

        Dim pos_x, pos_y As Short
        Dim Gr As Graphics
        Dim Symbol As Byte
        Dim ImageBackgr As Graphics
        '-----------------------------------------------------------------------------------------------
        If GlAnl_GleisSymbol(Posx, Posy) = 12 Then
            ' Symbol 12 is drawn from row 16 of GlSym_Bild for target orientations 1 and 3, while
            ' P15 uses row 13 of DrSym_Bild for the same case.
            If P16_SollAusr = 1 Or P16_SollAusr = 3 Then
                Symbol = 16                                                         ' (Sonderbehandlung für Übergang)
            Else
                Symbol = 12
            End If
        Else
            Symbol = GlAnl_GleisSymbol(Posx, Posy)                                  ' (Normalbehandlung)
        End If

        ' GlSym_Temp for the current zoom is overwritten with column 1 of the chosen symbol, so no
        ' earlier image remains in it before any rotation.
        ImageBackgr = Graphics.FromImage(GlSym_Temp(ZoomStufe))                     ' **** Ursprüngliches Symbol löschen
        ImageBackgr.DrawImage(GlSym_Bild(ZoomStufe, Symbol, 1), 0, 0)
        ImageBackgr.Dispose()

        ' P03_SymbolDrehen is called only when the target differs from Symbol_Ausrichtung;
        ' otherwise the temp image is drawn exactly as loaded.
        If P16_SollAusr <> Symbol_Ausrichtung Then
            P03_SymbolDrehen(Symbol, Symbol_Ausrichtung, P16_SollAusr, ZoomStufe)   ' **** Neue Ausrichtung ermitteln
        End If

        GlAnl_Ausrichtung(Posx, Posy) = P16_SollAusr                                ' --> in Objektanlage übertragen
        ' The pixel position is the grid index times the square size GrPlanQua; for example, Posx
        ' 4 with GrPlanQua 20 gives x 80.
        pos_x = Posx * GrPlanQua
        pos_y = Posy * GrPlanQua

        ' Draws into the PictureBox8 image in place; nothing is refreshed here, and P25 calls
        ' MyForm.Refresh after its deletions.
        Gr = Graphics.FromImage(MyForm.PictureBox8.Image)                           ' **** Neues Symbol aufzeichnen
        Gr.DrawImage(GlSym_Temp(ZoomStufe), pos_x, pos_y)
        Gr.Dispose()

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Clears the square at Posx/Posy. It adjusts the track count, empties the data, checks
    ''' timetable conflicts, paints the background tile and recomputes the bounds, in that order.
    ''' </summary>
    Public Shared Sub P17_LoeschenPlanQuadrat(ByRef MyForm As Form1_EditMain)    '#### Planquadrat löschen

        Dim pos_x, pos_y As Short
        Dim ImageBackgr As Graphics
        '------------------------------------------------------
        If GlAnl_GleisSymbol(Posx, Posy) <> 255 Then
            GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt - GlSym_AnzGlTyp(GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))
        End If

        ' The prior symbol and orientation are kept in the shared Symbol_Alt and Ausrichtung_Alt
        ' before being overwritten.
        Symbol_Alt = GlAnl_GleisSymbol(Posx, Posy)                                  ' **** Altes Symbol Merken
        Ausrichtung_Alt = GlAnl_Ausrichtung(Posx, Posy)
        '-----------------
        GlAnl_GleisSymbol(Posx, Posy) = 255                                         ' **** Daten löschen
        ' The conflict check that follows runs only when DiPla_Index is nonzero, and it already
        ' sees the square as empty.
        GlAnl_Ausrichtung(Posx, Posy) = 0
        '-----------------
        If DiPla_Index <> 0 Then P83_DienstplanKonfliktePruefen()

        pos_x = Posx * GrPlanQua
        pos_y = Posy * GrPlanQua
        ' The background tile GlSym_Grund for the current zoom covers the old symbol at the same
        ' pixel position P16 draws to.
        ImageBackgr = Graphics.FromImage(MyForm.PictureBox8.Image)                  ' **** Symbol löschen
        ImageBackgr.DrawImage(GlSym_Grund(ZoomStufe), pos_x, pos_y)
        ImageBackgr.Dispose()

        ' After drawing, the symbol and rotation buttons are reset, and then P18 with mode 0
        ' rescans the whole grid so the cleared square no longer widens the bounds.
        P09_KopierSymboleGrundst(MyForm)

        P14_DrehSymboleGrundst(MyForm)
        P18_EckpunkteErmitteln(0)

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Maintains the occupied bounding box Glx_Low..Glx_High and Gly_Low..Gly_High and the count of
    ''' columns that hold platform symbols. Mode 1 only widens the box to include Posx/Posy, and any
    ''' other mode rescans all 101 by 101 cells. The first call while KzEckpunkte is False just sets
    ''' a one-cell box at Posx/Posy, whatever the mode.
    ''' </summary>
    Public Shared Sub P18_EckpunkteErmitteln(ByVal P18_Funkt As Byte)                   ' (P18_Funkt = 0 für komplette Neuermittlung, 1 = Erweiterung)

        Dim Bahnst As Byte
        Dim x, y As Short
        Dim x_hi, y_hi As Short
        '----------------------------------------------------------------------------------

        If KzEckpunkte = False Then ' -------------------------------------------- Initialisierung

            Glx_Low = Posx
            Glx_High = Posx
            Gly_Low = Posy
            Gly_High = Posy
            KzEckpunkte = True

        Else
            If P18_Funkt = 1 Then ' --------------------------------------------- Grenzen erweitern
                If Posx < Glx_Low Then Glx_Low = Posx
                If Posx > Glx_High Then Glx_High = Posx
                If Posy < Gly_Low Then Gly_Low = Posy
                If Posy > Gly_High Then Gly_High = Posy
            Else ' -------------------------------------------------------------- Grenzen Löschen
                ' The lows start at 100 and the highs at 0, so any occupied cell moves them; for
                ' example, cells (3,5) and (7,2) give x 3 to 7 and y 2 to 5. On an empty grid they
                ' stay at 100 and 0, the column loop below does not run, and the count ends at 0.
                Glx_Low = 100
                Gly_Low = 100
                Glx_High = 0
                Gly_High = 0
                For x = 0 To 100 ' --- Untere Grenzen ermiteln
                    For y = 0 To 100
                        If GlAnl_GleisSymbol(x, y) <> 255 Then
                            If x < Glx_Low Then Glx_Low = x
                            If y < Gly_Low Then Gly_Low = y
                        End If
                    Next
                Next
                For x = 100 To 0 Step -1 ' --- Obere Grenzen ermiteln
                    For y = 100 To 0 Step -1
                        If GlAnl_GleisSymbol(x, y) <> 255 Then
                            If x > Glx_High Then Glx_High = x
                            If y > Gly_High Then Gly_High = y
                        End If
                    Next
                Next
            End If
        End If

        ' Counts the columns inside the box that hold at least one symbol above 13, so a column
        ' with several platform cells counts once; P19 uses this count for the length.
        GlAnl_AnzBahnst_XAchse = 0
        For x = Glx_Low To Glx_High

            Bahnst = 0
            x_hi = Gly_High
            For y = Gly_Low To x_hi
                ' The 255 test excludes empty cells, which would otherwise pass the test for above
                ' 13.
                If GlAnl_GleisSymbol(x, y) <> 255 And GlAnl_GleisSymbol(x, y) > 13 Then
                    Bahnst = Bahnst + 1
                End If
            Next
            If Bahnst > 0 Then GlAnl_AnzBahnst_XAchse = GlAnl_AnzBahnst_XAchse + 1

        Next

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Recomputes length and width from the bounds and platform count set by P18 and validates them
    ''' through P20. It then either shows the results or, when a limit stops construction, takes
    ''' back the tracks of P19_Symbol at P19_Ausricht.
    ''' </summary>
    Public Shared Sub P19_EditStatistik(ByRef MyForm As Form1_EditMain, ByVal P19_Symbol As Byte, ByVal P19_Ausricht As Byte)

        Dim GrAkt_x, GrAkt_y As Short                       ' Anzahl der Planquadrate mit Gleissymbolen
        '-----------------------------------------------------------------------------------------------
        KzBauStop = False
        ' With no tracks counted, both values are zero and the bounds are not read.
        If GlAnl_AnzGleiseAkt = 0 Then                      ' --> Grundstellen
            GlAnl_LaengeAkt = 0.0
            GlAnl_BreiteAkt = 0.0
        Else                                                ' --> Überprüfungen
            GrAkt_x = Glx_High - Glx_Low + 1
            GrAkt_y = Gly_High - Gly_Low + 1

            ' Each non-platform column counts GlAnl_LaengeObj/100 and each platform column counts
            ' GlAnl_LaengeBahnst. Example: x from 3 to 7 is 5 columns; with 1 platform column,
            ' LaengeObj 250 and LaengeBahnst 20, the length is 4 times 2.5 plus 20, which is 30.
            GlAnl_LaengeAkt = (GrAkt_x - GlAnl_AnzBahnst_XAchse) * (GlAnl_LaengeObj / 100)              ' --> Maximal mögliche Länge
            GlAnl_LaengeAkt = GlAnl_LaengeAkt + GlAnl_LaengeBahnst * GlAnl_AnzBahnst_XAchse             ' --> addieren Zugdeckungen und Bahnsteige

            ' For example, y from 2 to 5 with GlAnl_Abstand 4.5 gives a width of 4 times 4.5,
            ' which is 18.
            GlAnl_BreiteAkt = GrAkt_y * GlAnl_Abstand                                                   ' --> Breite
        End If
        '------------------------------------------------------------------
        P20_GrenzenValidieren()
        '------------------------------------------------------------------
        If KzBauStop Then
            ' On a stop the text boxes keep their earlier values, and the count is reduced by the
            ' tracks of the given symbol and orientation.
            GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt - GlSym_AnzGlTyp(P19_Symbol, P19_Ausricht)
        Else
            MyForm.TextBox3.Text = GlAnl_LaengeAkt.ToString("###0.000")
            MyForm.TextBox4.Text = GlAnl_BreiteAkt.ToString("###0.000")
            MyForm.TextBox6.Text = GlAnl_AnzGleiseAkt.ToString("###0")
        End If

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Checks the current length and width against their maximum and warning limits, each pair only
    ''' when its warning flag is set. Exceeding a maximum reports an error, sets KzBauStop and
    ''' returns at once, so a length error skips the length warning and all width checks. Warnings
    ''' only report.
    ''' </summary>
    Public Shared Sub P20_GrenzenValidieren()

        KzBauStop = False
        If GlAnl_LaengeWarnKz = True Then                                                 ' ------------------------ Überschreitung Länge
            If GlAnl_LaengeAkt > GlAnl_LaengeMax Then
                ' Each report calls P98 first, then sets the type and code, and then calls P99.
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-C01-P2000"
                P99_FehlerBehandlung()
                KzBauStop = True
                Exit Sub
            End If
        End If

        If GlAnl_LaengeWarnKz = True Then
            If GlAnl_LaengeAkt > GlAnl_LaengeWarnung Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "W"
                Fehl_Code = "W-C01-P2001"
                P99_FehlerBehandlung()
            End If
        End If

        If GlAnl_BreiteWarnKz = True Then                                                     ' ---------------- Überschreitung Breite
            If GlAnl_BreiteAkt > GlAnl_BreiteMax Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-C01-P2002"
                P99_FehlerBehandlung()
                KzBauStop = True
                Exit Sub
            End If
        End If

        If GlAnl_BreiteWarnKz = True Then
            If GlAnl_BreiteAkt > GlAnl_BreiteWarnung Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "W"
                Fehl_Code = "W-C01-P2003"
                P99_FehlerBehandlung()
            End If
        End If

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Checks that the column Posx + P21_x may hold the selected symbol Symbol_Auswahl, scanning
    ''' rows Gly_Low to Gly_High. Code 255 skips the check. The first conflict found reports an
    ''' error, passes its column and row as inserts with Fehl_Detail set, sets KzBauStop and
    ''' returns.
    ''' </summary>
    Public Shared Sub P21_BahnstGleiseVertraeglichkeit(ByVal P21_x As Short)


        Dim x, y As Short
        '--------------------------------------------------------------------------------------------
        x = Posx + P21_x
        KzBauStop = False
        Select Case Symbol_Auswahl


            Case 255                                                                            ' ###### Löschsymbol

            ' Codes 0 to 12 conflict with any non-empty cell above 12, which means 13 or a
            ' platform code.
            Case 0 To 12                                                                    ' ###### BASIC-Gleissymbole
                For y = Gly_Low To Gly_High
                    If GlAnl_GleisSymbol(x, y) <> 255 And GlAnl_GleisSymbol(x, y) > 12 Then
                        P98_FehlerBehandlungGrundstellen()
                        Fehl_Art = "E"
                        Fehl_Code = "E-C01-P2100"
                        Fehl_Detail = True
                        Fehl_Inserts(0) = x.ToString
                        Fehl_Inserts(1) = y.ToString
                        P99_FehlerBehandlung()
                        KzBauStop = True
                        Exit Sub
                    End If
                Next

            ' Code 13 conflicts with any non-empty cell other than 13, so such a column holds only
            ' 13.
            Case 13                                                                         ' ###### Übergang

                For y = Gly_Low To Gly_High
                    If GlAnl_GleisSymbol(x, y) <> 255 And GlAnl_GleisSymbol(x, y) <> 13 Then
                        P98_FehlerBehandlungGrundstellen()
                        Fehl_Art = "E"
                        Fehl_Code = "E-C01-P2101"
                        Fehl_Detail = True
                        Fehl_Inserts(0) = x.ToString
                        Fehl_Inserts(1) = y.ToString
                        P99_FehlerBehandlung()
                        KzBauStop = True
                        Exit Sub
                    End If
                Next

            ' Codes from 14 up conflict with any cell below 14.
            Case Else                                                                       ' ###### Bahnsteigsymbole, Bahnsteigenden

                For y = Gly_Low To Gly_High
                    If GlAnl_GleisSymbol(x, y) <> 255 And GlAnl_GleisSymbol(x, y) < 14 Then
                        P98_FehlerBehandlungGrundstellen()
                        Fehl_Art = "E"
                        Fehl_Code = "E-C01-P2102"
                        Fehl_Detail = True
                        Fehl_Inserts(0) = x.ToString
                        Fehl_Inserts(1) = y.ToString
                        P99_FehlerBehandlung()
                        KzBauStop = True
                        Exit Sub
                    End If
                Next

        End Select

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Fills the new-layout dialog with defaults from the Vor_ values. The maximum length is
    ''' Int(GlAnl_LaengeObj times Vor_MaxLaenge / 100), the maximum width is Int(Vor_Abstand times
    ''' Vor_MaxBreite), and each warning value is four fifths of its maximum. Example: LaengeObj 250
    ''' and Vor_MaxLaenge 200 give 500, with a warning value of 400.
    ''' </summary>
    Public Shared Sub P22_Form2Grundstellen(ByRef Form2 As Form2_EditNeu)

        Dim VMax_Lg As Decimal
        Dim VMax_Br As Decimal
        Dim Name2 As String
        Dim wert As Decimal = GlAnl_LaengeObj
        '--------------------------------------------------------------------------
        Form2.TextBox1.Text = "[Neu]"
        ' P68 fills Name2 with the style name for Vor_GleisId formatted as four digits.
        P68_GleisStilBezErmitteln(Vor_GleisId.ToString("0000"), Name2, Vor_GleisId_X)
        Form2.ComboBox1.Text = Name2

        ' The height is shown divided by 100, and P23 multiplies it back by 100.
        Form2.TextBox3.Text = (Vor_GlHoehe / 100).ToString("#0.00")
        VMax_Lg = Int(wert * (Vor_MaxLaenge / 100))
        VMax_Br = Int(Vor_Abstand * Vor_MaxBreite)

        Form2.TextBox4.Text = Format(Vor_LgBahnst, "###0.000")
        Form2.TextBox5.Text = (wert / 100).ToString("00.000")
        Form2.TextBox2.Text = VMax_Lg.ToString("###0.000")
        ' Both warning checkboxes start unchecked, which turns off every limit check in P20 until
        ' they are set.
        Form2.CheckBox2.Checked = False
        Form2.TextBox6.Text = ((VMax_Lg / 5) * 4).ToString("###0.000")
        Form2.TextBox7.Text = VMax_Br.ToString("##0.000")
        Form2.CheckBox3.Checked = False
        Form2.TextBox8.Text = ((VMax_Br / 5) * 4).ToString("##0.000")
        Form2.TextBox10.Text = Vor_Abstand.ToString("##0.00")
        Form2.TextBox11.Text = Vor_Winkel.ToString("#0.0")
        Form2.TextBox12.Text = Vor_Radius.ToString("###0")
        Form2.CheckBox1.Checked = Vor_Oberleitg
        Form2.RadioButton1.Checked = False
        Form2.RadioButton2.Checked = False
        ' RadioButton4 is the default; P23 maps buttons 4, 5 and 6 to BauAuspraegung 0, 1 and 2.
        Form2.RadioButton4.Checked = True
        Form2.RadioButton5.Checked = False
        Form2.RadioButton6.Checked = False
        Form2.TextBox13.Text = (wert / 100).ToString("#00.0000")
        Form2.TextBox14.Text = Vor_Abstand.ToString("##0.0000")
        Form2.TextBox15.Text = Vor_Winkel.ToString("#0.0000")

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Copies the dialog values into the shared GlAnl_ settings and then recalculates the platform
    ''' split with P24, which reads the new GlAnl_LaengeBahnst. CDec throws an exception on text
    ''' that is not a number in the current culture.
    ''' </summary>
    Public Shared Sub P23_GrundstellungÜbernehmen(ByRef Form2 As Form2_EditNeu)

        Dim x As Short

        GlAnl_Name = Form2.TextBox1.Text

        GlAnl_Stil = Form2.ComboBox1.Text
        ' Maps the style name to its id by scanning GleisStile from 0 to GleisStileAnz; if no name
        ' matches, GlAnl_StilId keeps its previous value.
        For x = 0 To GleisStileAnz
            If GlAnl_Stil = GleisStile(x) Then
                GlAnl_StilId = GleisStileId(x)
                Exit For
            End If
        Next

        GlAnl_GlHoehe = CDec(Form2.TextBox3.Text) * 100

        ' If none of the three buttons is checked, BauAuspraegung stays unchanged.
        If Form2.RadioButton4.Checked = True Then BauAuspraegung = 0
        If Form2.RadioButton5.Checked = True Then BauAuspraegung = 1
        If Form2.RadioButton6.Checked = True Then BauAuspraegung = 2

        ' Angle, spacing and radius come from shared fields of Form2_EditNeu, not from the text
        ' boxes filled by P22.
        GlAnl_Winkel = Form2_EditNeu.Gleis_Winkel                                                 '#### Planungsausrichtung
        GlAnl_Abstand = Form2_EditNeu.Gleis_Abstand
        GlAnl_Radius = Form2_EditNeu.Gleis_Radius

        GlAnl_LaengeBahnst = CDec(Form2.TextBox4.Text)                                          '#### Bahnsteiglänge

        GlAnl_LaengeMax = CDec(Form2.TextBox2.Text)
        GlAnl_LaengeWarnKz = Form2.CheckBox2.Checked
        GlAnl_LaengeWarnung = CDec(Form2.TextBox6.Text)                                          '#### Maximale Länge
        GlAnl_BreiteMax = CDec(Form2.TextBox7.Text)                                             '#### Maximale Breite
        GlAnl_BreiteWarnKz = Form2.CheckBox3.Checked
        GlAnl_BreiteWarnung = CDec(Form2.TextBox8.Text)

        GlAnl_Oberleitung = Form2.CheckBox1.Checked                                               '#### Oberleitung

        GlAnl_GBS_DiPlaAnalogie = Form2_EditNeu.KzDiAnalogie
        P24_BahnstBerechnen()

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Splits GlAnl_LaengeBahnst into two to five parts in GlSym_BahnstGlTeile and sets the track
    ''' count of symbol 14 to the number of parts for all four orientations. Lengths below 200 give
    ''' two parts, each further 100 adds one part, and lengths from 400 up give five.
    ''' </summary>
    Public Shared Sub P24_BahnstBerechnen()

        Dim x As Byte
        Dim AnzGlTeile As Byte
        Dim Zw01, Zw02 As Short
        '------------------------------------------------------------------------------------------
        For x = 0 To 9
            GlSym_BahnstGlTeile(x) = 0
        Next

        Select Case GlAnl_LaengeBahnst
            ' Two near halves: 151 gives Int(75.5) = 75 and 151 - 75 = 76.
            Case Is < 200
                For Zw01 = 0 To 3
                    GlSym_AnzGlTyp(14, Zw01) = 2
                Next
                ' AnzGlTeile is a Byte, so a negative length makes this conversion fail. Zw02 is a
                ' Short, so a fractional remainder is rounded when stored, and the parts may then
                ' not add up exactly to the length.
                AnzGlTeile = Int(GlAnl_LaengeBahnst / 2)                                      '### Bahnsteig von 10 bis 19.999 m

                Zw02 = GlAnl_LaengeBahnst - AnzGlTeile
                GlSym_BahnstGlTeile(0) = AnzGlTeile
                GlSym_BahnstGlTeile(1) = Zw02
            Case Is < 300
                For Zw01 = 0 To 3
                    GlSym_AnzGlTyp(14, Zw01) = 3
                Next
                ' Equal parts of Int(L/3)+1, with the remainder last: 250 gives 84, 84 and 82. The
                ' four- and five-part bands follow the same pattern; for example, 350 gives 88,
                ' 88, 88 and 86.
                AnzGlTeile = Int(GlAnl_LaengeBahnst / 3) + 1                                  '### Bahnsteig von 20 bis 29.999 m

                Zw02 = GlAnl_LaengeBahnst - (AnzGlTeile * 2)
                GlSym_BahnstGlTeile(0) = AnzGlTeile
                GlSym_BahnstGlTeile(1) = AnzGlTeile
                GlSym_BahnstGlTeile(2) = Zw02
            Case Is < 400
                For Zw01 = 0 To 3
                    GlSym_AnzGlTyp(14, Zw01) = 4
                Next
                AnzGlTeile = Int(GlAnl_LaengeBahnst / 4) + 1                                  '### Bahnsteig von 30 bis 39.999 m

                Zw02 = GlAnl_LaengeBahnst - (AnzGlTeile * 3)
                GlSym_BahnstGlTeile(0) = AnzGlTeile
                GlSym_BahnstGlTeile(1) = AnzGlTeile
                GlSym_BahnstGlTeile(2) = AnzGlTeile
                GlSym_BahnstGlTeile(3) = Zw02
            Case Is < 500
                For Zw01 = 0 To 3
                    GlSym_AnzGlTyp(14, Zw01) = 5
                Next
                AnzGlTeile = Int(GlAnl_LaengeBahnst / 5) + 1                                  '### Bahnsteig von 40 bis 49.999 m

                Zw02 = GlAnl_LaengeBahnst - (AnzGlTeile * 4)
                GlSym_BahnstGlTeile(0) = AnzGlTeile
                GlSym_BahnstGlTeile(1) = AnzGlTeile
                GlSym_BahnstGlTeile(2) = AnzGlTeile
                GlSym_BahnstGlTeile(3) = AnzGlTeile
                GlSym_BahnstGlTeile(4) = Zw02
            ' From 500 up, each of the five parts is set to 100 regardless of the length.
            Case Else
                For Zw01 = 0 To 3
                    GlSym_AnzGlTyp(14, Zw01) = 5
                Next
                GlSym_BahnstGlTeile(0) = 100                                         '### Bahnsteig von 50 bis 99.999 m
                GlSym_BahnstGlTeile(1) = 100
                GlSym_BahnstGlTeile(2) = 100
                GlSym_BahnstGlTeile(3) = 100
                GlSym_BahnstGlTeile(4) = 100
        End Select

    End Sub                                                 '#############################################################
    ''' <summary>
    ''' Deletes either the selected block or the single square at Posx/Posy, but only while
    ''' KzLoeschen is set; otherwise it beeps and does nothing.
    ''' </summary>
    Public Shared Sub P25_ObjekteLoeschen(ByRef MyForm As Form1_EditMain)

        Dim Symbol As Byte
        Dim Ausr As Byte
        '--------------------------------------------------------------------------------------------------------------------
        If KzLoeschen = False Then Beep() : Exit Sub                                            ' ##### Sperre aktiviert
        '-------------------------------------------------------------------------------------------------------------------
        If Blockx_Low <> 255 Then                                                               ' ##### Löschen ganze Gruppe

            ' The shared Posx/Posy serve as loop variables because P17 and P19 act on the square
            ' they point to; they are left changed after the loops.
            For Posx = Blockx_Low To Blockx_High
                For Posy = Blocky_Low To Blocky_High

                    ' The symbol and orientation are read before P17 sets them to 255 and 0,
                    ' because P19 needs them to take back the tracks if validation stops.
                    Symbol = GlAnl_GleisSymbol(Posx, Posy)
                    Ausr = GlAnl_Ausrichtung(Posx, Posy)
                    ' Each square triggers a full bounds rescan in P17 and a statistics update in
                    ' P19, so the bounds and totals are current after every square.
                    P17_LoeschenPlanQuadrat(MyForm)
                    P19_EditStatistik(MyForm, Symbol, Ausr)

                Next
            Next
            ' Once the whole block is deleted, P33 clears the block addresses.
            P33_BlockAdressenLoeschen()

        Else                                                                                    ' ##### Löschen einzelner Gleisabschnitt
            Symbol = GlAnl_GleisSymbol(Posx, Posy)
            Ausr = GlAnl_Ausrichtung(Posx, Posy)
            P17_LoeschenPlanQuadrat(MyForm)
            P19_EditStatistik(MyForm, Symbol, Ausr)

        End If
        ' Refresh repaints the form so that the images changed by P17 show.
        MyForm.Refresh()
    End Sub                                                 '#############################################################

End Class
