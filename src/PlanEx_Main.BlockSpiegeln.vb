' Mirrors a rectangular block of the track plan, reads the screen size and builds the background
' tiles. Both mirror routines first size the shared GlTab_ arrays (P37), copy the block into them
' while blanking the plan cells (P38), then remap one coordinate (P39 or P40) so each entry lands
' on its mirror cell, and finally redraw and store every non-empty entry with a swapped
' orientation. The remapping relies on the column-by-column order in which P38 writes the table,
' so these steps must run in that order. P42 picks the background colour and always ends in P43,
' which repaints the four GlSym_Grund tile bitmaps with it and with a grid mark colour.
Imports System.Drawing.Image
Imports System.Drawing.Graphics
Imports System.Windows.Forms.Form
Imports System.Windows.Forms.Application
Imports System.Drawing.Drawing2D
Partial Public Class PlanEx_Main

#Region "Globale Variablen"
    ''' <summary>
    ''' Per-cell value indexed by plan X and Y; P38 resets a cell to 255 when the block containing
    ''' it is moved out.
    ''' </summary>
    Public Shared GlAnl_StartZiel As Byte(,)
    ''' <summary>
    ''' Per-cell value indexed like GlAnl_StartZiel; P38 resets a cell to 0.
    ''' </summary>
    Public Shared GlAnl_Start As Byte(,)
#End Region

#Region "Bereichsfunktionen"
    'Bereich horizontal spiegeln
    Public Shared Sub P35_BlockHorizontalSpiegeln(ByVal MyForm As Form1_EditMain)
        Dim Temp_Ausrichtung As Byte
        Dim Temp_Index As Short
        Dim Temp_Gfx As Graphics
        Dim Temp_X As Short
        Dim Temp_Y As Short
        Dim SymbolNr As Byte
        Dim Temp_Symbol As Byte
        Dim Temp_Gfx2 As Graphics

        ' Order matters: the arrays must be sized before P38 fills them, and P40 needs the filled
        ' table in P38's column-by-column order.
        P37_AuslagerungsTabelleDimensionieren()     'Neue Tabelle dimensionieren
        'Bereich auslagern
        P38_BlockAuslagern()
        'Y-Achse konvertieren (symmetrisch)
        P40_YAchseKonvertieren()

        ' Each entry now holds the original symbol and orientation with its Y reflected inside the
        ' block; entries with symbol 255 were empty cells and are skipped, so their target cells
        ' stay blank as P38 left them.
        For Temp_Index = 0 To GlTab_X.Length - 1
            If GlTab_Symbol(Temp_Index) <> 255 Then
                SymbolNr = GlTab_Symbol(Temp_Index)
                ' Symbol 12 takes its image from symbol 16 when the stored orientation is 1 or 3,
                ' and from 12 otherwise; the plan itself still stores 12 (SymbolNr), only the
                ' drawn picture differs.
                If SymbolNr = 12 Then
                    If GlTab_Ausrichtung(Temp_Index) = 1 Or GlTab_Ausrichtung(Temp_Index) = 3 Then
                        Temp_Symbol = 16
                    Else
                        Temp_Symbol = 12
                    End If
                Else
                    Temp_Symbol = SymbolNr
                End If
                ' The base image (orientation slot 1) is copied into the shared scratch bitmap
                ' GlSym_Temp for the current zoom; P03_SymbolDrehen works on that bitmap and it is
                ' then drawn onto the plan.
                Temp_Gfx2 = Graphics.FromImage(GlSym_Temp(ZoomStufe))
                Temp_Gfx2.DrawImage(GlSym_Bild(ZoomStufe, Temp_Symbol, 1), 0, 0)
                Temp_Gfx2.Dispose()
                ' Horizontal mirroring swaps orientation 0 with 1 and 2 with 3; any value above 3
                ' also ends up as 2.
                Select Case GlTab_Ausrichtung(Temp_Index)
                    Case 0
                        Temp_Ausrichtung = 1
                    Case 1
                        Temp_Ausrichtung = 0
                    Case 2
                        Temp_Ausrichtung = 3
                    Case Else
                        Temp_Ausrichtung = 2
                End Select
                P03_SymbolDrehen(Temp_Symbol, Symbol_Ausrichtung, Temp_Ausrichtung, ZoomStufe)
                ' Posx and Posy are shared class fields here, not locals, so after the loop they
                ' still hold the last cell written.
                Posx = GlTab_X(Temp_Index)
                Posy = GlTab_Y(Temp_Index)
                ' Pixel offset is the cell index times GrPlanQua; e.g. cell (4, 7) with GrPlanQua
                ' 17 is drawn at (68, 119).
                Temp_X = Posx * GrPlanQua
                Temp_Y = Posy * GrPlanQua
                Temp_Gfx = Graphics.FromImage(MyForm.PictureBox8.Image)
                Temp_Gfx.DrawImage(GlSym_Temp(ZoomStufe), Temp_X, Temp_Y)
                Temp_Gfx.Dispose()
                ' Prior values are saved in the shared Symbol_Alt and Ausrichtung_Alt before
                ' overwriting; because P38 blanked the block and each mirrored cell lies inside
                ' it, these are normally the blank values 255 and 0.
                Symbol_Alt = GlAnl_GleisSymbol(Posx, Posy)
                Ausrichtung_Alt = GlAnl_Ausrichtung(Posx, Posy)
                GlAnl_GleisSymbol(Posx, Posy) = SymbolNr
                GlAnl_Ausrichtung(Posx, Posy) = Temp_Ausrichtung
                'Konfliktüberprüfen
                If DiPla_Index <> 0 Then
                    ' The conflict check runs once per moved cell, and only while DiPla_Index is
                    ' non-zero.
                    P83_DienstplanKonfliktePruefen()
                End If
            End If
        Next
    End Sub

    'Bereich vertikal spiegeln
    Public Shared Sub P36_BlockVertikalSpiegeln(ByRef MyForm As Form1_EditMain)
        Dim Temp_Ausrichtung As Byte
        Dim Temp_Index As Short
        Dim Temp_Gfx As Graphics
        Dim Temp_X As Short
        Dim Temp_Y As Short
        Dim SymbolNr As Byte
        Dim Temp_Symbol As Byte
        Dim Temp_Gfx2 As Graphics
        P37_AuslagerungsTabelleDimensionieren()     'Neue Tabelle dimensionieren
        'Bereich auslagern
        P38_BlockAuslagern()
        'X-Achse konvertieren (symmetrisch)
        P39_XAchseKonvertieren()

        ' Same flow as P35, except that P39 reflected the X coordinates and the orientation swap
        ' below differs.
        For Temp_Index = 0 To GlTab_X.Length - 1
            If GlTab_Symbol(Temp_Index) <> 255 Then
                SymbolNr = GlTab_Symbol(Temp_Index)
                If SymbolNr = 12 Then
                    If GlTab_Ausrichtung(Temp_Index) = 1 Or GlTab_Ausrichtung(Temp_Index) = 3 Then
                        Temp_Symbol = 16
                    Else
                        Temp_Symbol = 12
                    End If
                Else
                    Temp_Symbol = SymbolNr
                End If
                Temp_Gfx2 = Graphics.FromImage(GlSym_Temp(ZoomStufe))
                Temp_Gfx2.DrawImage(GlSym_Bild(ZoomStufe, Temp_Symbol, 1), 0, 0)
                Temp_Gfx2.Dispose()
                ' Vertical mirroring swaps orientation 0 with 2 and 1 with 3; any value above 3
                ' becomes 1.
                Select Case GlTab_Ausrichtung(Temp_Index)
                    Case 0
                        Temp_Ausrichtung = 2
                    Case 2
                        Temp_Ausrichtung = 0
                    Case 1
                        Temp_Ausrichtung = 3
                    Case Else
                        Temp_Ausrichtung = 1
                End Select
                P03_SymbolDrehen(Temp_Symbol, Symbol_Ausrichtung, Temp_Ausrichtung, ZoomStufe)
                Posx = GlTab_X(Temp_Index)
                Posy = GlTab_Y(Temp_Index)
                Temp_X = Posx * GrPlanQua
                Temp_Y = Posy * GrPlanQua
                Temp_Gfx = Graphics.FromImage(MyForm.PictureBox8.Image)
                Temp_Gfx.DrawImage(GlSym_Temp(ZoomStufe), Temp_X, Temp_Y)
                Temp_Gfx.Dispose()
                Symbol_Alt = GlAnl_GleisSymbol(Posx, Posy)
                Ausrichtung_Alt = GlAnl_Ausrichtung(Posx, Posy)
                GlAnl_GleisSymbol(Posx, Posy) = SymbolNr
                GlAnl_Ausrichtung(Posx, Posy) = Temp_Ausrichtung
                'Konfliktüberprüfen
                If DiPla_Index <> 0 Then
                    P83_DienstplanKonfliktePruefen()
                End If
            End If
        Next
    End Sub

    'Verwendete Typen Dimensionieren
    Public Shared Sub P37_AuslagerungsTabelleDimensionieren()
        Dim Breite As Short
        Dim Laenge As Short
        Dim MaxIndex As Short

        'Maximum Index der Tabelle berechnen
        Breite = Blockx_High - Blockx_Low + 1
        Laenge = Blocky_High - Blocky_Low + 1
        ' One entry per cell of the inclusive block; e.g. X 2..4 and Y 3..5 give 3 * 3 - 1 = 8,
        ' i.e. nine entries. ReDim without Preserve discards old contents, which P38 then fully
        ' overwrites.
        MaxIndex = (Breite * Laenge) - 1            'Dimensionierungswert des Index
        'Tabelle dimensionieren
        ReDim GlTab_X(MaxIndex)
        ReDim GlTab_Y(MaxIndex)
        ReDim GlTab_Symbol(MaxIndex)
        ReDim GlTab_Ausrichtung(MaxIndex)
    End Sub

    'Bereich auslagern
    Public Shared Sub P38_BlockAuslagern()
        Dim Posx As Byte
        Dim Posy As Byte
        Dim Zaehler As Short

        'Index auf Null setzen
        Zaehler = 0
        'Bereich auslagern
        For Posx = Blockx_Low To Blockx_High

            ' Entries are written column by column: all Y values of the first X, then the next X.
            ' P39 and P40 detect column changes from this order.
            For Posy = Blocky_Low To Blocky_High
                'Daten kopieren
                GlTab_X(Zaehler) = Posx
                GlTab_Y(Zaehler) = Posy
                GlTab_Symbol(Zaehler) = GlAnl_GleisSymbol(Posx, Posy)
                GlTab_Ausrichtung(Zaehler) = GlAnl_Ausrichtung(Posx, Posy)
                'Anlage löschen
                GlAnl_GleisSymbol(Posx, Posy) = 255
                GlAnl_Ausrichtung(Posx, Posy) = 0
                GlAnl_Markiert(Posx, Posy) = 0
                GlAnl_FehlerNr(Posx, Posy) = 0
                GlAnl_StartZiel(Posx, Posy) = 255
                GlAnl_Start(Posx, Posy) = 0
                Zaehler = Zaehler + 1
            Next
        Next
    End Sub

    'Konvertierung der X-Achse
    Public Shared Sub P39_XAchseKonvertieren()
        Dim Index As Short
        Dim Stelle As Short
        Dim MerkeX As Byte

        ' Stelle starts at the block width minus one and drops by 2 at each new column, so column
        ' k (counted from 0) shifts by width - 1 - 2k. E.g. X 2..4: column 2 gets +2 to 4, column
        ' 3 gets 0 and stays 3, column 4 gets -2 to 2.
        Stelle = Blockx_High - Blockx_Low
        MerkeX = GlTab_X(0)
        'X-Achse konvertieren (symmetrisch)
        For Index = 0 To GlTab_X.Length - 1
            ' MerkeX takes the X value before the entry is shifted, so the comparison always uses
            ' unshifted values.
            If GlTab_X(Index) <> MerkeX Then
                MerkeX = GlTab_X(Index)
                Stelle = Stelle - 2
            End If
            GlTab_X(Index) = GlTab_X(Index) + Stelle
        Next
    End Sub

    'Konvertierung der Y-Achse
    Public Shared Sub P40_YAchseKonvertieren()
        Dim Index As Short
        Dim Stelle As Short
        Dim MerkeX As Byte = 255

        ' Within each column Stelle restarts at the height minus one and drops by 2 per entry,
        ' which reverses the Y order: Y 3, 4, 5 become 5, 4, 3.
        For Index = 0 To GlTab_X.Length - 1
            If GlTab_X(Index) <> MerkeX Then
                Stelle = Blocky_High - Blocky_Low
                MerkeX = GlTab_X(Index)
            End If
            GlTab_Y(Index) = GlTab_Y(Index) + Stelle
            Stelle = Stelle - 2
        Next
    End Sub
#End Region

#Region "Bildschirmauflösung festlegen"
    Public Shared Sub P41_BildschirmAufloesung()
        Dim screen As System.Windows.Forms.Screen
        Dim zwi As String
        Dim zwi2 As String = "      "
        Dim zwi3 As String = "      "
        Dim Index As Byte
        Dim Länge1 As Byte
        Dim Länge As Byte

        ' The loop keeps the working area of the last screen in AllScreens; Rectangle text has the
        ' form {X=0,Y=0,Width=1920,Height=1040}.
        For Each screen In System.Windows.Forms.Screen.AllScreens
            zwi = screen.WorkingArea.ToString()
        Next

        Länge1 = Len(zwi)
        For Index = 1 To Länge1
            ' Four characters after each key are taken, so at most four digits are read; e.g.
            ' Width=800, yields "800,".
            If Mid(zwi, Index, 6) = "Width=" Then
                zwi2 = Mid(zwi, Index + 6, 4)
            End If
            If Mid(zwi, Index, 7) = "Height=" Then
                zwi3 = Mid(zwi, Index + 7, 4)
            End If
        Next
        Länge = Len(zwi2)
        For Index = 1 To Länge
            ' Non-digits become spaces, so "800," turns into "800 ", which Convert.ToInt16 accepts
            ' because trailing whitespace is allowed.
            If Mid(zwi2, Index, 1) > "9" Or Mid(zwi2, Index, 1) < "0" Then
                Mid(zwi2, Index, 1) = " "
            End If
        Next
        Länge = Len(zwi3)
        For Index = 1 To Länge
            If Mid(zwi3, Index, 1) > "9" Or Mid(zwi3, Index, 1) < "0" Then
                Mid(zwi3, Index, 1) = " "
            End If
        Next
        BildBreite = Convert.ToInt16(zwi2)
        BildHöhe = Convert.ToInt16(zwi3)
    End Sub
#End Region

    'Grundfarben einstellen
#Region "Grundfarben einstellen"
    Public Shared Sub P42_GrundfarbenEinstellen()
        Dim AlphaK As Byte = 255
        Dim Rot As Byte
        Dim Gruen As Byte
        Dim Blau As Byte
        Dim Zwi As String
        Dim Zaehler As Byte
        Dim Stellen As Byte
        Dim Start As Byte
        Dim Laenge As Byte

        ' A non-zero GrundFarbeNr selects a fixed palette colour and skips the EigColor parsing
        ' entirely.
        If GrundFarbeNr > 0 Then
            GoTo Vor_Definierte
        End If
        Select Case EigColor
            Case "Green"
                Blau = 0
                Gruen = 255
                Rot = 0
            Case "Red"
                Blau = 0
                Gruen = 0
                Rot = 255
            Case "Blue"
                Blau = 255
                Gruen = 0
                Rot = 0
            Case "Aqua"
                Blau = 255
                Gruen = 255
                Rot = 0
            Case "Yellow"
                Blau = 0
                Gruen = 255
                Rot = 255
            Case "Black"
                Blau = 0
                Gruen = 0
                Rot = 0
            Case "White"
                Blau = 255
                Gruen = 255
                Rot = 255
            Case Else
                ' Custom colour text is read as "R;G;B". The first field copies digits to the same
                ' positions in the six-character buffer, so the red value must start at the first
                ' character; later fields append their digits through Stellen.
                Zwi = "      "
                For Zaehler = 1 To Len(EigColor)
                    If Mid(EigColor, Zaehler, 1) = ";" Then
                        GoTo Seite1
                    End If
                    If Not (Asc(Mid(EigColor, Zaehler, 1)) = 32) And
                        Asc(Mid(EigColor, Zaehler, 1)) > 47 And
                        Asc(Mid(EigColor, Zaehler, 1)) < 58 Then
                        Mid(Zwi, Zaehler, 1) = Mid(EigColor, Zaehler, 1)
                    End If
                Next
' A semicolon leaves the loop with Zaehler on it, so Start points just past it; e.g. "128;64;0"
' gives red 128, then green 64 read from position 5, then blue 0 read from position 8.
Seite1:         Start = Zaehler + 1
                ' The padded text such as "128   " is converted implicitly to Byte; a value above
                ' 255 raises an overflow.
                Rot = Zwi
                Zwi = "      "
                Stellen = 1
                Laenge = Len(EigColor)
                For Zaehler = Start To Laenge
                    If Mid(EigColor, Zaehler, 1) = ";" Then
                        GoTo Seite2
                    End If
                    If Not (Asc(Mid(EigColor, Zaehler, 1)) = 32) And
                        Asc(Mid(EigColor, Zaehler, 1)) > 47 And
                        Asc(Mid(EigColor, Zaehler, 1)) < 58 Then
                        Mid(Zwi, Stellen, 1) = Mid(EigColor, Zaehler, 1)
                        Stellen = Stellen + 1
                    End If
                Next
Seite2:         Start = Zaehler + 1
                Gruen = Zwi
                Zwi = "      "
                Stellen = 1
                Laenge = Len(EigColor)
                For Zaehler = Start To Laenge
                    If Mid(EigColor, Zaehler, 1) = ";" Then
                        GoTo Seite3
                    End If
                    If Not (Asc(Mid(EigColor, Zaehler, 1)) = 32) And
                        Asc(Mid(EigColor, Zaehler, 1)) > 47 And
                        Asc(Mid(EigColor, Zaehler, 1)) < 58 Then
                        Mid(Zwi, Stellen, 1) = Mid(EigColor, Zaehler, 1)
                        Stellen = Stellen + 1
                    End If
                Next
Seite3:         Start = Zaehler + 1
                Blau = Zwi
        End Select
        GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, Rot, Gruen, Blau)
        GoTo Nachher
Vor_Definierte:
        ' Palette numbers 1 to 8 map to fixed colours; numbers above 8 reach Case Else with Rot,
        ' Gruen and Blau still 0 because parsing was skipped, which gives opaque black.
        Select Case GrundFarbeNr
            Case 1
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, 224, 224, 224)
            Case 2
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, 192, 255, 255)
            Case 3
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, 255, 255, 255)
            Case 4
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, 255, 192, 255)
            Case 5
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, 192, 192, 255)
            Case 6
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, 192, 255, 192)
            Case 7
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, 255, 255, 192)
            Case 8
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, 0, 192, 0)
            Case Else
                GrundFarbe = System.Drawing.Color.FromArgb(AlphaK, Rot, Gruen, Blau)
        End Select
Nachher:
        'Grundfarbe übernehmen
        P43_GrundfarbenUebernehmen()
    End Sub
#End Region

#Region "Grundfarben übernehmen"
    Public Shared Sub P43_GrundfarbenUebernehmen()
        Dim Temp_Gfx As Graphics
        Dim Temp_Brush As SolidBrush
        ' GlSym_Grund(0) to (3) are filled completely, at 12, 17, 35 and 51 pixels square, with
        ' the same brush.
        Temp_Brush = New SolidBrush(GrundFarbe)
        Temp_Gfx = Graphics.FromImage(GlSym_Grund(0))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(0, 0, 12, 12))
        Temp_Gfx.Dispose()
        Temp_Gfx = Graphics.FromImage(GlSym_Grund(1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(0, 0, 17, 17))
        Temp_Gfx.Dispose()
        Temp_Gfx = Graphics.FromImage(GlSym_Grund(2))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(0, 0, 35, 35))
        Temp_Gfx.Dispose()
        Temp_Gfx = Graphics.FromImage(GlSym_Grund(3))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(0, 0, 51, 51))
        Temp_Gfx.Dispose()
        Temp_Brush.Dispose()
        'Rasterfarbe feststellen
        If KonstRaster = True Then
            If GrundFarbeNr = 5 Or GrundFarbeNr = 1 Then
                RasterFarbe = System.Drawing.Color.FromArgb(255, 128, 128, 128)
            Else
                RasterFarbe = System.Drawing.Color.FromArgb(255, 188, 188, 188)
            End If
        Else
            RasterFarbe = GrundFarbe
        End If
        'Rasterfarbe zeichnen
        Temp_Brush = New SolidBrush(RasterFarbe)
        ' Marks sit on the bottom row and the right column: on the 12-pixel tile there are two
        ' pixels at each end of row 11 and single pixels at the top and near the bottom of column
        ' 11, so tiles placed side by side form small marks at their shared corners.
        Temp_Gfx = Graphics.FromImage(GlSym_Grund(0))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(0, 11, 2, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(10, 11, 2, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(11, 0, 1, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(11, 10, 1, 1))
        Temp_Gfx.Dispose()
        Temp_Gfx = Graphics.FromImage(GlSym_Grund(1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(0, 16, 2, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(15, 16, 2, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(16, 0, 1, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(16, 15, 1, 1))
        Temp_Gfx.Dispose()
        Temp_Gfx = Graphics.FromImage(GlSym_Grund(2))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(0, 34, 4, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(31, 34, 4, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(34, 0, 1, 4))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(34, 31, 1, 4))
        Temp_Gfx.Dispose()
        Temp_Gfx = Graphics.FromImage(GlSym_Grund(3))
        ' Mark length grows with tile size: 2 pixels on the 12 and 17 tiles, 4 on the 35 and 8 on
        ' the 51, while the vertical marks on the two smaller tiles are only 1 pixel.
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(0, 50, 8, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(43, 50, 8, 1))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(50, 0, 1, 8))
        Temp_Gfx.FillRectangle(Temp_Brush, New Rectangle(50, 43, 1, 8))
        Temp_Gfx.Dispose()
        Temp_Brush.Dispose()
    End Sub
#End Region

End Class
