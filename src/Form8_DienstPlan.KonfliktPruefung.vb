' Checks a service-plan table against the track layout and draws numbered markers onto the plan
' image. The table is held in the DiPla_ arrays: DiPla_Index rows, each with a start track, up to
' eight target tracks ended by 255, filter columns and a direction-reversal flag. The checks map
' track numbers to grid cells through StaZi_Gleis_X/Y and read symbol codes from
' GlAnl_GleisSymbol. Each check reports through ByRef arguments a flag plus 1-based row numbers or
' a text listing them. P27 walks the visible grid and, for each cell that needs a number, first
' builds the base symbol in the shared GlSym_Temp(ZoomStufe) bitmap, then calls P28 to stamp
' digits into it, then copies it onto PictureBox8.Image.
Option Strict Off
Option Explicit On

Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks for two rows that lead into each other: row A's start track is a target of a later row
    ''' B, and row B's start track is one of row A's targets. Example: row 1 starts on track 4 with
    ''' target 7, and row 3 starts on 7 with target 4; this gives QDA=1 and ZDA=3. Only the first
    ''' such pair is reported.
    ''' </summary>
    Private Sub P26_ZielKonfliktPruefen(ByRef KzZielKonflikt As Boolean, ByRef QDA As Byte, ByRef ZDA As Byte)
        Dim Start_Gleis As Byte
        Dim Ziel_Gleis As Byte

        KzZielKonflikt = False

        For DA = 0 To DiPla_Index - 1
            Start_Gleis = DiPla_StartGleis(DA)

            For ZielAnz = 0 To 7

                Ziel_Gleis = DiPla_ZielGleise(DA, ZielAnz)

                ' DA2 starts at DA+1, so each unordered pair of rows is compared only once.
                For DA2 = DA + 1 To DiPla_Index - 1
                    For ZielAnz2 = 0 To 7

                        ' 255 ends a row's target list, so the rest of that row's slots are not
                        ' read.
                        If DiPla_ZielGleise(DA2, ZielAnz2) = 255 Then
                            Exit For
                        ElseIf Start_Gleis = DiPla_ZielGleise(DA2, ZielAnz2) Then
                            If DiPla_StartGleis(DA2) = Ziel_Gleis Then
                                KzZielKonflikt = True
                                ' Row numbers are returned 1-based, matching the rows the user
                                ' sees.
                                QDA = DA + 1
                                ZDA = DA2 + 1
                                Return
                            End If
                        End If
                    Next ZielAnz2
                Next DA2
            Next ZielAnz
        Next DA
    End Sub
    ''' <summary>
    ''' P27_Funktion selects what is drawn. "K" draws a 0 in red on cells flagged as target
    ''' conflicts. "X" draws the crossing number from GlAnl_Knoten in blue. Any other value draws
    ''' the running switch id in green.
    ''' </summary>
    Private Sub P27_AktiveZielKonflikteAnzeigen(ByVal P27_Funktion As Char)
        Dim Bogen As Byte

        Dim Ziffernbild_Rot As Bitmap
        Dim Ziffernbild_Blau As Bitmap
        Dim Ziffernbild_Gruen As Bitmap
        Dim ZiffernBlock As Bitmap
        Dim Anzeigenr As Short
        Dim Im_x1 As Short
        Dim Im_y1 As Short

        Dim Dreh1 As Byte
        Dim Dreh2 As Byte
        ' Bogen is one less than the digit-strip height of the zoom level (11, 16, 34, 50 for 12,
        ' 17, 35, 51). P28 scans pixels 0..Bogen inclusive, so it covers exactly the full symbol
        ' square.
        Select Case ZoomStufe
            Case 0
                Ziffernbild_Rot = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern12_Rot.bmp")
                Ziffernbild_Blau = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern12_Blau.bmp")
                Ziffernbild_Gruen = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern12_Gruen.bmp")
                Bogen = 11 * 1
            Case 1
                Ziffernbild_Rot = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern17_Rot.bmp")
                Ziffernbild_Blau = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern17_Blau.bmp")
                Ziffernbild_Gruen = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern17_Gruen.bmp")
                Bogen = 8 * 2
            Case 2
                Ziffernbild_Rot = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern35_Rot.bmp")
                Ziffernbild_Blau = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern35_Blau.bmp")
                Ziffernbild_Gruen = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern35_Gruen.bmp")
                Bogen = 17 * 2
            Case Else
                Ziffernbild_Rot = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern51_Rot.bmp")
                Ziffernbild_Blau = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern51_Blau.bmp")
                Ziffernbild_Gruen = BildVonDatei(Pfad_PlanEx & "Symbole\Ziffern51_Gruen.bmp")
                Bogen = 25 * 2

        End Select

        ' zeichnen paints onto the visible plan image, and WechselBild prepares the single cell
        ' symbol in the shared temp bitmap for this zoom.
        Dim zeichnen As Graphics = Graphics.FromImage(PictureBox8.Image)
        Dim WechselBild As Graphics = Graphics.FromImage(GlSym_Temp(ZoomStufe))
        Dim Zoom As Byte = ZoomStufe

        For Glx = Glx_Low To Glx_High
            For Gly = Gly_Low To Gly_High
                Select Case P27_Funktion
                    Case "K"   ' Zielkonflikte anzeigen
                        If GlAnl_ZielKonflikt(Glx, Gly) = True Then
                            Anzeigenr = 0
                        Else
                            ' 999 is the marker for "nothing to draw" on this cell; it is tested
                            ' below.
                            Anzeigenr = 999
                        End If
                        ZiffernBlock = Ziffernbild_Rot
                    Case "X"   ' Kreuzungskonflikte anzeigen
                        If GlAnl_Knoten(Glx, Gly) = "------------" Then
                            Anzeigenr = 999
                        Else
                            ' GlAnl_Knoten holds four 3-character groups, where "---" means empty.
                            ' The last non-empty group wins. For example, "---012------" gives 12.
                            For ii = 0 To 3
                                If Mid(GlAnl_Knoten(Glx, Gly), 1 + ii * 3, 3) <> "---" Then
                                    Anzeigenr = CByte(Mid(GlAnl_Knoten(Glx, Gly), 1 + ii * 3, 3))
                                End If

                            Next ii
                        End If

                        ZiffernBlock = Ziffernbild_Blau
                    Case Else
                        ' Cells whose switch id equals Nothing get no number.
                        If GlAnl_LfdWeicheId(Glx, Gly) = Nothing Then
                            Anzeigenr = 999
                        Else
                            Anzeigenr = GlAnl_LfdWeicheId(Glx, Gly)
                        End If
                        ZiffernBlock = Ziffernbild_Gruen
                End Select

                If Anzeigenr <> 999 Then
                    Dim Symbol = GlAnl_GleisSymbol(Glx, Gly)
                    ' The base symbol must be drawn (and rotated) into GlSym_Temp before P28
                    ' overlays the digits onto that same bitmap.
                    WechselBild.DrawImage(GlSym_Bild(Zoom, Symbol, 0), 0, 0)
                    If Symbol_Ausrichtung <> GlAnl_Ausrichtung(Glx, Gly) Then
                        Dreh1 = Symbol_Ausrichtung
                        Dreh2 = GlAnl_Ausrichtung(Glx, Gly)
                        ' The stored symbol is drawn in orientation Symbol_Ausrichtung, so it is
                        ' rotated to this cell's orientation when they differ.
                        PlanEx_Main.P03_SymbolDrehen(Symbol, Dreh1, Dreh2, ZoomStufe)
                    End If

                    P28_ZielKonfliktNummernEinfügen(P27_Funktion, Anzeigenr, ZiffernBlock, Bogen)

                    ' Grid coordinates are multiplied by the cell size GrPlanQua to get the pixel
                    ' position on the plan image.
                    Im_x1 = Glx * GrPlanQua
                    Im_y1 = Gly * GrPlanQua
                    zeichnen.DrawImage(GlSym_Temp(ZoomStufe), Im_x1, Im_y1)
                    GlAnl_Markiert(Glx, Gly) = Nothing
                End If
            Next Gly
        Next Glx
        ' The graphics objects and the three digit strips are created per call, so they are
        ' released here. PictureBox8 is then refreshed to show the changes.
        zeichnen.Dispose()
        WechselBild.Dispose()
        Ziffernbild_Rot.Dispose()
        Ziffernbild_Blau.Dispose()
        Ziffernbild_Gruen.Dispose()
        PictureBox8.Refresh()
    End Sub
    ''' <summary>
    ''' Draws the decimal digits of AnzeigeNr (0..999) into a work bitmap. Pixels of the colour
    ''' matching Funktion are then copied into GlSym_Temp(ZoomStufe), so only the digit shapes land
    ''' on the symbol already there.
    ''' </summary>
    Private Sub P28_ZielKonfliktNummernEinfügen(ByRef Funktion As Char, ByRef AnzeigeNr As Short, ByRef ZiffernBlock As Bitmap,
                                                ByRef AnzPixel As Byte)

        Dim zeichnen As Graphics
        Dim SymNormBlock As Bitmap
        Dim StanDi As Byte
        Dim KonvZe1 As String
        Dim KonvZ11 As Byte
        Dim KonvZ12 As Byte
        Dim KonvZ13 As Byte
        Dim ZiStaxl As Byte
        Dim SySpOfs As Byte
        Dim ZifAblO As Byte
        Dim SymNormOriginal As Bitmap
        Dim Text_unEin As Byte

        ' Under Option Strict Off, the number is turned into text and each Mid character is
        ' converted back into a digit value. For example, 47 gives KonvZ11=4 and KonvZ12=7.
        KonvZe1 = AnzeigeNr
        Select Case AnzeigeNr
            Case Is < 10
                KonvZ11 = Mid(KonvZe1, 1, 1)
            Case Is < 100
                KonvZ11 = Mid(KonvZe1, 1, 1)
                KonvZ12 = Mid(KonvZe1, 2, 1)
            Case Else
                KonvZ11 = Mid(KonvZe1, 1, 1)
                KonvZ12 = Mid(KonvZe1, 2, 1)
                KonvZ13 = Mid(KonvZe1, 3, 1)
        End Select

        ' Per zoom level, ZiStaxl is the digit advance, StanDi the strip height, SySpOfs the left
        ' margin, and ZifAblO the extra gap between digits. Fewer digits get a larger margin so
        ' the number is roughly centred.
        Select Case ZoomStufe
            Case 0
                SymNormOriginal = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
                Text_unEin = 12
                StanDi = 12
                ZiStaxl = 3
                Select Case AnzeigeNr
                    Case Is < 10
                        SySpOfs = 5
                        ZifAblO = 0
                    Case Is < 100
                        SySpOfs = 2
                        ZifAblO = 2
                    Case Else
                        SySpOfs = 1
                        ZifAblO = 1
                End Select
            Case 1
                SymNormOriginal = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")
                Text_unEin = 17
                StanDi = 17
                ZiStaxl = 5
                Select Case AnzeigeNr
                    Case Is < 10
                        SySpOfs = 6
                        ZifAblO = 0
                    Case Is < 100
                        SySpOfs = 2
                        ZifAblO = 3
                    Case Else
                        SySpOfs = 0
                        ZifAblO = 1
                End Select
            Case 2
                SymNormOriginal = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
                Text_unEin = 35
                StanDi = 35
                ZiStaxl = 9
                Select Case AnzeigeNr
                    Case Is < 10
                        SySpOfs = 13
                        ZifAblO = 0
                    Case Is < 100
                        SySpOfs = 7
                        ZifAblO = 3
                    Case Else
                        SySpOfs = 1
                        ZifAblO = 2
                End Select
            Case Else
                SymNormOriginal = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")
                Text_unEin = 51
                StanDi = 51
                ZiStaxl = 14
                Select Case AnzeigeNr
                    Case Is < 10
                        SySpOfs = 18
                        ZifAblO = 0
                    Case Is < 100
                        SySpOfs = 11
                        ZifAblO = 3
                    Case Else
                        SySpOfs = 2
                        ZifAblO = 3
                End Select

        End Select
        SymNormBlock = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")
        zeichnen = Graphics.FromImage(SymNormBlock)
        ' Each glyph sits at x = digit*(ZiStaxl+1) in the strip. At zoom 0 with 47, the '4' is
        ' taken from x=16, width 4, and drawn at x=2. The '7' is taken from x=28 and drawn at
        ' 2+3+2=7.
        zeichnen.DrawImage(ZiffernBlock, SySpOfs, 0,
                           New Rectangle(KonvZ11 * (ZiStaxl + 1), 0, ZiStaxl + 1, StanDi), GraphicsUnit.Pixel)
        If AnzeigeNr >= 10 Then
            zeichnen.DrawImage(ZiffernBlock, SySpOfs + ZiStaxl + ZifAblO, 0,
                           New Rectangle(KonvZ12 * (ZiStaxl + 1), 0, ZiStaxl + 1, StanDi), GraphicsUnit.Pixel)
            If AnzeigeNr >= 100 Then
                zeichnen.DrawImage(ZiffernBlock, SySpOfs + ZiStaxl * 2 + ZifAblO * 2, 0,
                           New Rectangle(KonvZ13 * (ZiStaxl + 1), 0, ZiStaxl + 1, StanDi), GraphicsUnit.Pixel)
            End If
        End If

        Dim SymNormDrehen As Bitmap = GlSym_Temp(ZoomStufe)

        ' Only pixels whose ARGB equals the exact pure colour are copied. Any other shade in the
        ' strip is left out, and the background of the symbol shows through.
        For X_ZS1 = 0 To AnzPixel
            For Y_ZS1 = 0 To AnzPixel
                Select Case Funktion
                    Case "K"
                        If SymNormBlock.GetPixel(X_ZS1, Y_ZS1).ToArgb = Color.Red.ToArgb Then
                            SymNormDrehen.SetPixel(X_ZS1, Y_ZS1, Color.Red)
                        End If
                    ' "P" and "X" both use blue, the colour of the strip P27 passes for "X".
                    Case "P", "X"
                        If SymNormBlock.GetPixel(X_ZS1, Y_ZS1).ToArgb = Color.Blue.ToArgb Then
                            SymNormDrehen.SetPixel(X_ZS1, Y_ZS1, Color.Blue)
                        End If
                    Case Else
                        If SymNormBlock.GetPixel(X_ZS1, Y_ZS1).ToArgb = Color.Green.ToArgb Then
                            SymNormDrehen.SetPixel(X_ZS1, Y_ZS1, Color.Green)
                        End If
                End Select
            Next Y_ZS1
        Next X_ZS1
        GlSym_Temp(ZoomStufe) = SymNormDrehen
        zeichnen.Dispose()
        SymNormBlock.Dispose()
        SymNormOriginal.Dispose()

    End Sub
    ''' <summary>
    ''' A row's first target sets the rule. If the first target has symbol code 3, every later
    ''' target must also be 3. If it is not 3, no later target may be 3. The first row that breaks
    ''' this is returned 1-based.
    ''' </summary>
    Private Sub P29_WendeKonflikteFeststellen(ByRef KzWendeKonflikt As Boolean, ByRef Fehlerzeile As Byte)

        ' Prüft, ob die Gleise, auf denen eine Wende berechnet wurde, als Wendegleis kenntlich gemacht sind
        ' Wenden sind nur in einem Wendegleis, in einer einfachen Bahnsteigweiche bzw. in einer Bahnsteigkreuzung vorgesehen.

        Dim Ziel_Gleis As Byte
        Dim Symbol11 As Byte
        Dim Symbol12 As Byte

        KzWendeKonflikt = False

        If DiPla_Index = 0 Then
            Return
        End If
        For DA1 = 0 To DiPla_Index - 1
            Symbol11 = 255
            For ZielAnz = 0 To 7

                If DiPla_ZielGleise(DA1, ZielAnz) = 255 Then
                    Exit For
                End If
                Ziel_Gleis = DiPla_ZielGleise(DA1, ZielAnz)
                ' Symbol11 is only compared from the second target on; the first target just
                ' records the reference symbol.
                If ZielAnz = 0 Then
                    Symbol12 = GlAnl_GleisSymbol(StaZi_Gleis_X(Ziel_Gleis), StaZi_Gleis_Y(Ziel_Gleis))
                Else
                    Symbol11 = GlAnl_GleisSymbol(StaZi_Gleis_X(Ziel_Gleis), StaZi_Gleis_Y(Ziel_Gleis))
                    Select Case Symbol12
                        Case 3
                            If Symbol11 <> 3 Then
                                KzWendeKonflikt = True
                                Fehlerzeile = DA1 + 1
                                Return
                            End If
                        Case Else
                            If Symbol11 = 3 Then
                                KzWendeKonflikt = True
                                Fehlerzeile = DA1 + 1
                                Return
                            End If
                    End Select
                End If
            Next ZielAnz
        Next DA1

    End Sub
    ''' <summary>
    ''' Opens the detail window modally and releases it once it is closed.
    ''' </summary>
    Private Sub P30_DetailsAnzeigen()
        Dim Detailfenster As New Form13
        Detailfenster.ShowDialog()
        Detailfenster.Dispose()
    End Sub
    ''' <summary>
    ''' Every row whose start track has symbol code 3 must have that track as a target in at least
    ''' one row, which may be the same row. The first row without such a target is reported 1-based.
    ''' </summary>
    Private Sub P31_FehlendeZieleFeststellen(ByRef KzZielFehltKonflikt As Boolean, ByRef FehlerDA As Byte)

        Dim StartGleis1 As Byte
        Dim Start_Gleis_X As Byte
        Dim Start_Gleis_Y As Byte
        Dim Symbol As Byte

        KzZielFehltKonflikt = False

        If DiPla_Index = 0 Then
            Return
        End If

        For DA1 = 0 To DiPla_Index - 1
            StartGleis1 = DiPla_StartGleis(DA1)
            Start_Gleis_X = StaZi_Gleis_X(StartGleis1)
            Start_Gleis_Y = StaZi_Gleis_Y(StartGleis1)
            Symbol = GlAnl_GleisSymbol(Start_Gleis_X, Start_Gleis_Y)

            ' Kreuzungen => lediglich bei Kreuzungen wird im Folgenden geprüft, ob das vorhandene Zielgleis im 
            ' Dienstplan als Zielgleis vorhanden ist

            If Symbol = 3 Then
                For DA2 = 0 To DiPla_Index - 1
                    For ZielAnz = 0 To 7
                        If DiPla_ZielGleise(DA2, ZielAnz) = 255 Then
                            Exit For
                        ElseIf DiPla_ZielGleise(DA2, ZielAnz) = StartGleis1 Then
                            ' A match ends the search for this row and jumps straight to the next
                            ' DA1.
                            GoTo weiter1
                        End If
                    Next ZielAnz

                Next DA2
                KzZielFehltKonflikt = True
                FehlerDA = DA1 + 1
                Return
            End If
weiter1:
        Next DA1

    End Sub
    ''' <summary>
    ''' Pairs a row with direction reversal against a row without it that has the same first target.
    ''' The pair counts as contradictory when both share a filter value. Scanning does not stop at a
    ''' hit, so FehlZeile1/2 hold the last pair found.
    ''' </summary>
    Private Sub P32_WiderspruechlichenRichtungswechselPruefen(ByRef KzWendeKonflikt As Boolean, ByRef FehlZeile1 As Byte, ByRef FehlZeile2 As Byte)

        KzWendeKonflikt = False

        If DiPla_Index = 0 Then
            Return
        End If
        For DA1 = 0 To DiPla_Index - 1
            If DiPla_RichtUmkehr(DA1) = True Then
                Dim Ziel_Gleis1 As Byte = DiPla_ZielGleise(DA1, 0)

                For DA2 = 0 To DiPla_Index - 1
                    If DiPla_RichtUmkehr(DA2) = False Then

                        If DiPla_ZielGleise(DA2, 0) = Ziel_Gleis1 Then
                            For Spa1 = 0 To DiPla_DimFilter
                                ' Eight blanks end a row's filter list. A blank in DA1 jumps to
                                ' the next DA2, and a blank in DA2 moves on to DA1's next filter.
                                If DiPla_Filter(DA1, Spa1) = "        " Then
                                    GoTo weiter1
                                End If
                                For Spa2 = 0 To DiPla_DimFilter
                                    If DiPla_Filter(DA2, Spa2) = "        " Then
                                        Exit For
                                    End If
                                    If DiPla_Filter(DA1, Spa1) = DiPla_Filter(DA2, Spa2) Then
                                        KzWendeKonflikt = True
                                        FehlZeile1 = DA1 + 1
                                        FehlZeile2 = DA2 + 1
                                    End If
                                Next Spa2
                            Next Spa1
                        End If
                    End If
weiter1:
                Next DA2
            End If
        Next DA1

    End Sub
    ''' <summary>
    ''' For each target track with symbol code 12 or 3, some row must start from that track with an
    ''' overlapping filter. Every target without one adds its 1-based row to FehlText. For example,
    ''' failures in rows 2 and 5 give "Zeile=2, Zeile=5". A row can be listed more than once.
    ''' </summary>
    Private Sub P33_EinfahrtenOhneAusfahrten(ByRef KzAusfahrtFehlt As Boolean, ByRef FehlText As String)
        Dim KzErsterFehler As Boolean = True

        KzAusfahrtFehlt = False
        FehlText = Nothing
        If DiPla_Index = 0 Then
            Return
        End If

        For DA1 = 0 To DiPla_Index - 1
            For ZielAnz1 = 0 To 7
                If DiPla_ZielGleise(DA1, ZielAnz1) = 255 Then
                    Exit For
                End If
                ' For rows marked with DiPla_ZielGleisPlus, only the target in slot 1 is checked.
                If DiPla_ZielGleisPlus(DA1) = True Then
                    If ZielAnz1 <> 1 Then
                        GoTo weiter1
                    End If

                End If
                Dim Ziel_Gleis As Byte = DiPla_ZielGleise(DA1, ZielAnz1)
                Dim Start_Gleis_x As Byte = StaZi_Gleis_X(Ziel_Gleis)
                Dim Start_Gleis_y As Byte = StaZi_Gleis_Y(Ziel_Gleis)

                Dim Symbol As Byte = GlAnl_GleisSymbol(Start_Gleis_x, Start_Gleis_y)
                ' The empty Then branch means targets with any symbol other than 12 or 3 are not
                ' checked at all.
                If Symbol <> 12 And Symbol <> 3 Then
                Else
                    ' A symbol-12 target on a row that reverses direction needs no continuing row.
                    If Symbol = 12 And DiPla_RichtUmkehr(DA1) = True Then
                        GoTo weiter1
                    End If

                    For DA2 = 0 To DiPla_Index - 1
                        If DiPla_StartGleis(DA2) = Ziel_Gleis Then
                            ' A row without filters runs for all trains, so it meets any other row.
                            If Trim(DiPla_Filter(DA1, 0)) = "" Or Trim(DiPla_Filter(DA2, 0)) = "" Then GoTo weiter1
                            ' The first matching filter counts as a continuing row, and the search
                            ' goes on with the next target.
                            For Spa1 = 0 To DiPla_DimFilter
                                For Spa2 = 0 To DiPla_DimFilter
                                    If DiPla_Filter(DA1, Spa1) <> "        " AndAlso DiPla_Filter(DA1, Spa1) = DiPla_Filter(DA2, Spa2) Then
                                        GoTo weiter1
                                    End If
                                Next Spa2
                            Next Spa1
                        End If
                    Next DA2
                    KzAusfahrtFehlt = True
                    If KzErsterFehler = True Then
                        ' KzErsterFehler keeps the leading comma off the first entry.
                        FehlText &= "Zeile=" & (DA1 + 1).ToString
                        KzErsterFehler = False
                    Else
                        FehlText &= ", Zeile=" & (DA1 + 1).ToString
                    End If

                End If
weiter1:
            Next ZielAnz1
        Next DA1

    End Sub
    ''' <summary>
    ''' Rebuilds the start and target marks on the grid from the table. Flags are cleared in the
    ''' visible range first, so tracks no longer used lose their marks.
    ''' </summary>
    Private Sub P34_NeueinstZiele()

        Dim Gl_x As Byte
        Dim Gl_y As Byte


        For Gl_x = Glx_Low To Glx_High
            For Gl_y = Gly_Low To Gly_High
                GlAnl_Ziel(Gl_x, Gl_y) = False
                GlAnl_Start(Gl_x, Gl_y) = Nothing
                ' The turning-track flag is cleared here, but nothing below sets it again.
                GlAnl_WendeGleis(Gl_x, Gl_y) = False
            Next
        Next

        If DiPla_Index <> 0 Then
            For DA = 0 To DiPla_Index - 1
                For ZielAnz = 0 To 7
                    If DiPla_ZielGleise(DA, ZielAnz) = 255 Then
                        Exit For
                    End If
                    ' Each listed target track marks its grid cell as a target, up to the 255 end
                    ' marker.
                    GlAnl_Ziel(StaZi_Gleis_X(DiPla_ZielGleise(DA, ZielAnz)),
                               StaZi_Gleis_Y(DiPla_ZielGleise(DA, ZielAnz))) = True
                Next ZielAnz
            Next DA
        End If

        If DiPla_Index = 0 Then
            Return
        End If

        ' Every row's start track marks its grid cell with start value 1.
        For DA = 0 To DiPla_Index - 1
            Gl_x = StaZi_Gleis_X(DiPla_StartGleis(DA))
            Gl_y = StaZi_Gleis_Y(DiPla_StartGleis(DA))
            GlAnl_Start(Gl_x, Gl_y) = 1
        Next DA
    End Sub
End Class
