' Loads the plan symbol bitmaps into shared arrays in one pass, which must finish before any of
' those arrays is read. Each tiled slot first gets its own base bitmap of the matching size (12,
' 17, 35 or 51 pixels). A Graphics is then opened on the slot and one square tile is copied from a
' horizontal strip file, tile i taken from x = i × size, y = 0. Head symbols, toolbox icons and
' arrows are loaded whole. Rotatable symbols are loaded four times, and slots 1 to 3 are rewritten
' through the scratch bitmap GlSym_Temp(4), so that scratch slot is loaded before the rotation
' loop runs.
#Region "Imports"
Imports System
Imports System.IO.File
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text.TextRenderingHint
Imports System.Runtime.InteropServices
Imports System.Math
Imports Microsoft.VisualBasic
Imports Druckverwaltung
#End Region

Partial Public Class PlanEx_Main

#Region "Prozeduren PLAN-EX"

    ''' <summary>
    ''' Fills the shared symbol fields of PlanEx_Main from bitmap files under Pfad_PlanEx &amp;
    ''' "Symbole\". There is no Try block here, so an exception from BildVonDatei or a drawing call
    ''' reaches the caller, and every array after the failing line stays unset.
    ''' </summary>
    Public Shared Sub P01_Lesen_Symbole(ByRef MyForm As Form3_Main)
#Region "Variabeln"
        ' Loop counters. Every Do ... Loop Until N block runs its body before testing, so a
        ' counter starting at 0 visits 0 through N inclusive. For example, Until > 16 gives 17
        ' passes.
        Dim IntLauf1, intlauf2 As Short
        ' Tile edge length for the current size phase, always set to the same value for width and
        ' height, so every tile is square.
        Dim intsymbreite, intSymHoehe As Short
        ' Left edge of the current tile in the strip, computed as index × intSymbreite. The
        ' largest value reached is 51 × 51 = 2601, well inside the Short range.
        Dim intposx As Short
        ' Stays 0 for the whole method, so every tile is cut from the top row of its strip file.
        Dim intposy As Short = 0
        ' Rotation index for the DrSym_Bild rewrite near the end. It runs from 1 to 3 only, so
        ' index 0 is never reworked.
        Dim byRichtung As Byte
        ' Holds the strip or source file currently being cut. It is replaced before each tiling
        ' loop.
        Dim imgSymbol As Bitmap
        ' Reassigned for each target slot, because each Graphics.FromImage call binds drawing to
        ' that one bitmap only.
        Dim gs As Graphics
        ' Used only in the rotation loop, bound to the DrSym_Bild slot that receives the result
        ' while gs stays bound to the scratch bitmap.
        Dim gsnew As Graphics
#End Region
        ' First index of the size dimension in GlSym_Bild, GlSym_WeiStra and the five
        ' two-dimensional Bu arrays: 0 for 12, 1 for 17, 2 for 35 and 3 for 51 pixels. It is set
        ' at the start of each size phase together with intSymbreite and intSymHoehe.
        Dim intpos_ly As Short = 0
#Region "Initialisieren der Symbole"
        ' One base image per size, with indices 0 to 3 in the size order 12, 17, 35, 51 used
        ' everywhere below. Later code in this method neither tiles nor changes GlSym_Grund.
        GlSym_Grund(0) = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
        GlSym_Grund(1) = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")
        GlSym_Grund(2) = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
        GlSym_Grund(3) = BildVonDatei(Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")

        ' The same four-size layout for the block base images. These are loaded whole and are not
        ' drawn on afterwards.
        GlSym_Block(0) = BildVonDatei(Pfad_PlanEx & "Symbole\SymBlock12_Grund.bmp")
        GlSym_Block(1) = BildVonDatei(Pfad_PlanEx & "Symbole\SymBlock17_Grund.bmp")
        GlSym_Block(2) = BildVonDatei(Pfad_PlanEx & "Symbole\SymBlock35_Grund.bmp")
        GlSym_Block(3) = BildVonDatei(Pfad_PlanEx & "Symbole\SymBlock51_Grund.bmp")

        ' Pre-fills GlSym_Bild(size, symbol, state) with 4 × 17 × 4 = 272 bitmaps, one
        ' BildVonDatei call per slot. Each tiling loop below opens a Graphics on one of these
        ' slots, and Graphics.FromImage throws on a slot left as Nothing, so this step must come
        ' first.
        intLauf1 = 0 : Do
            intLauf2 = 0 : Do
                ' The third index runs from 0 to 3 and later selects which strip is tiled into the
                ' slot: 0 Norm, 1 Mark, 2 Block and 3 Fehler, going by the files drawn in below.
                GlSym_Bild(0, intLauf1, intLauf2) = BildVonDatei( _
                    Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
                intLauf2 = intLauf2 + 1 : Loop Until intLauf2 > 3

            intLauf2 = 0 : Do
                GlSym_Bild(1, intLauf1, intLauf2) = BildVonDatei( _
                    Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")
                intLauf2 = intLauf2 + 1 : Loop Until intLauf2 > 3

            ' Size index 2 gets the 35-pixel base, so a 35 × 35 tile later lands on a bitmap
            ' loaded from the file of that size.
            intLauf2 = 0 : Do
                GlSym_Bild(2, intLauf1, intLauf2) = BildVonDatei( _
                    Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
                intLauf2 = intLauf2 + 1 : Loop Until intLauf2 > 3

            intLauf2 = 0 : Do
                GlSym_Bild(3, intLauf1, intLauf2) = BildVonDatei( _
                        Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")
                intLauf2 = intLauf2 + 1 : Loop Until intLauf2 > 3

            ' Symbol positions 0 to 16 here match the Until > 16 bound of every GlSym_Bild tiling
            ' loop. Raising one without the other would leave slots untiled or index past the
            ' array.
            intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        ' GlSym_WeiStra(size, symbol) has 25 positions per size (0 to 24), each again given its
        ' own base bitmap, 100 loads in all.
        intLauf1 = 0 : Do

            ' Size index 0 takes the 12-pixel base, and the next three lines follow the same size
            ' order.
            GlSym_WeiStra(0, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
            GlSym_WeiStra(1, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")
            GlSym_WeiStra(2, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
            GlSym_WeiStra(3, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")

        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 24

        ' Pre-fills BuGrund, BuStart, BuZiel, BuAusschl and BuBlau for all four sizes with 52
        ' positions each (0 to 51), which is 1040 loads. It also fills the one-dimensional
        ' BuSteuRot, BuSteuGruen and BuSteuBlau with 52 positions each.
        intLauf1 = 0 : Do

            BuGrund(0, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
            BuStart(0, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
            BuZiel(0, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
            BuAusschl(0, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
            BuBlau(0, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")

            ' The three BuSteu arrays have no size index and receive only the 12-pixel base. This
            ' matches the single 12-pixel tiling loop each of them gets below.
            BuSteuRot(intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
            BuSteuGruen(intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")
            BuSteuBlau(intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm12_Grund.bmp")

            ' Index 1 of each two-dimensional Bu array takes the 17-pixel base. Sizes 2 and 3
            ' follow below with 35 and 51.
            BuGrund(1, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")
            BuStart(1, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")
            BuZiel(1, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")
            BuAusschl(1, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")
            BuBlau(1, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm17_Grund.bmp")

            ' Size index 2 of the Bu arrays receives the 35-pixel base that the 35-pixel phase
            ' later draws into.
            BuGrund(2, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
            BuStart(2, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
            BuZiel(2, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
            BuAusschl(2, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
            BuBlau(2, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")

            ' Size index 3 takes the 51-pixel base, the largest tile size cut in this method.
            BuGrund(3, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")
            BuStart(3, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")
            BuZiel(3, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")
            BuAusschl(3, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")
            BuBlau(3, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymNorm51_Grund.bmp")

        ' 52 passes, 0 to 51, which matches the Until > 51 bound of every Bu tiling loop below.
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

#End Region
        ' The 12-pixel phase works on size index 0 with 12 × 12 tiles. Symbol 16 comes from x = 16
        ' × 12 = 192, so a GlSym_Bild strip must be at least 17 × 12 = 204 pixels wide.
        intpos_ly = 0
        intSymbreite = 12 : intSymHoehe = 12
        ' This is the Norm strip for state 0. This loop writes GlSym_Bild(0, i, 0) directly
        ' instead of through intpos_ly, which holds 0 at this point anyway.
        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Norm12.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            ' Graphics.FromImage throws for bitmaps with an indexed pixel format, so the bitmaps
            ' BildVonDatei returns for these slots must not be indexed.
            gs = Graphics.FromImage(GlSym_Bild(0, intLauf1, 0))
            intposx = intLauf1 * intSymbreite
            ' DrawImage with a source rectangle paints only that region of the strip onto the
            ' target, with its top-left corner at (0, 0) of the slot.
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        ' The Mark strip fills state 1 for the same 17 symbol positions.
        imgSymbol = _
               BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Mark12.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            ' The size index comes from intpos_ly from here on, so each later phase only needs
            ' that variable and the tile size changed.
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        ' The Block strip fills state 2.
        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Block12.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 2))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        ' The Fehler strip fills state 3. This completes all four states of GlSym_Bild for size 0.
        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Fehler12.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 3))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        ' The WeiStra strip holds 25 tiles. At 12 pixels, tile 24 starts at x = 288, so the strip
        ' needs 300 pixels.
        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Fahr12.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            ' The target is two-dimensional, with no state index, unlike GlSym_Bild.
            gs = Graphics.FromImage(GlSym_WeiStra(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
                    intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 24

        ' Each Bu strip carries 52 tiles. At 12 pixels, index 51 starts at x = 612, so the strip
        ' needs 624 pixels.
        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Bu2012Grund.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            ' BuGrund(0, i) receives tile i of the Grund strip. The other four Bu arrays below use
            ' the same layout with their own strips.
            gs = Graphics.FromImage(BuGrund(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2012Start.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuStart(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2012Ziel.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuZiel(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2012Ausschl.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuAusschl(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2012Blau.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuBlau(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        ' The BuSteu arrays are tiled only here, from 12-pixel strips. The larger phases below do
        ' not touch them, so they keep 12-pixel content.
        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\BuSteuRot.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            ' There is no size index, so this loop writes BuSteuRot(i) directly for i from 0 to
            ' 51.
            gs = Graphics.FromImage(BuSteuRot(intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\BuSteuGruen.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuSteuGruen(intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\BuSteuBlau.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuSteuBlau(intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        ' The 17-pixel phase repeats the same strip sequence into size index 1. Symbol 16 comes
        ' from x = 272, WeiStra tile 24 from x = 408 and Bu tile 51 from x = 867, so a Bu strip
        ' needs 884 pixels.
        intpos_ly = 1
        intSymbreite = 17 : intSymHoehe = 17
        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Norm17.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            ' With intSymbreite now 17, symbol 3 for example is cut from x = 51.
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 0))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
               BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Mark17.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Block17.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 2))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Fehler17.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 3))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Fahr17.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_WeiStra(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
                    intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 24

        ' The Bu strips for this size use the 2017 prefix. They fill index 1 of the same five
        ' arrays that the 2012 strips filled at index 0.
        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Bu2017Grund.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuGrund(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2017Start.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuStart(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2017Ziel.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuZiel(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2017Ausschl.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuAusschl(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2017Blau.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuBlau(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        ' The 35-pixel phase fills size index 2. Symbol 16 comes from x = 560, WeiStra tile 24
        ' from x = 840 and Bu tile 51 from x = 1785, so a Bu strip must be 1820 pixels wide.
        intpos_ly = 2
        intSymbreite = 35 : intSymHoehe = 35
        ' The tile size is set once above for all ten loops of this phase. Changing it in between
        ' would shift every later x position.
        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Norm35.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 0))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
               BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Mark35.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Block35.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 2))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Fehler35.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 3))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Fahr35.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_WeiStra(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
                    intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 24

        ' Bu tiles at this size are cut 35 pixels apart. Tile 10, for example, starts at x = 350.
        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Bu2035Grund.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuGrund(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2035Start.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuStart(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2035Ziel.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuZiel(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2035Ausschl.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuAusschl(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2035Blau.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuBlau(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        ' The 51-pixel phase fills size index 3. Symbol 16 comes from x = 816, WeiStra tile 24
        ' from x = 1224 and Bu tile 51 from x = 2601, which needs a 2652-pixel strip.
        intpos_ly = 3
        intSymbreite = 51 : intSymHoehe = 51
        ' This is the last size phase. After it, every slot pre-filled in the first region has
        ' been drawn on once per strip, except BuSteu, which is drawn only at 12 pixels.
        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Norm51.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 0))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
               BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Mark51.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Block51.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 2))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Fehler51.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_Bild(intpos_ly, intLauf1, 3))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 16

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Sym_20_Fahr51.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(GlSym_WeiStra(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
                    intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 24

        imgSymbol = _
             BildVonDatei(Pfad_PlanEx & "Symbole\Bu2051Grund.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuGrund(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2051Start.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuStart(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2051Ziel.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuZiel(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2051Ausschl.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuAusschl(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

        imgSymbol = _
            BildVonDatei(Pfad_PlanEx & "Symbole\Bu2051Blau.bmp")
        intLauf1 = 0 : Do                           ' Kopiere Symbol in Balken
            gs = Graphics.FromImage(BuBlau(intpos_ly, intLauf1))
            intposx = intLauf1 * intSymbreite
            gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
            intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 51

#Region "Initialisierung Kopfdaten"
#Region "Kopfdaten Zielrichtung"
        ' KoSym_Bild(direction, state) is loaded from whole files without tiling. The first index,
        ' 0 to 7, picks one of eight directions by file name: four diagonal entries, then four
        ' straight ones.
        KoSym_Bild(0, 0) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopNorm_Diag_Links_Oben.bmp")
        KoSym_Bild(1, 0) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopNorm_Diag_Rechts_Oben.bmp")
        KoSym_Bild(2, 0) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopNorm_Diag_Links_Unten.bmp")
        KoSym_Bild(3, 0) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopNorm_Diag_Rechts_Unten.bmp")
        KoSym_Bild(4, 0) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopNorm_Links.bmp")
        KoSym_Bild(5, 0) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopNorm_Oben.bmp")
        KoSym_Bild(6, 0) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopNorm_Rechts.bmp")
        KoSym_Bild(7, 0) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopNorm_Unten.bmp")

        ' The second index 1 holds the Mark variant of each of the same eight directions, in the
        ' same order as index 0.
        KoSym_Bild(0, 1) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopMark_Diag_Links_Oben.bmp")
        KoSym_Bild(1, 1) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopMark_Diag_Rechts_Oben.bmp")
        KoSym_Bild(2, 1) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopMark_Diag_Links_Unten.bmp")
        KoSym_Bild(3, 1) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopMark_Diag_Rechts_Unten.bmp")
        KoSym_Bild(4, 1) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopMark_Links.bmp")
        KoSym_Bild(5, 1) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopMark_Oben.bmp")
        KoSym_Bild(6, 1) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopMark_Rechts.bmp")
        KoSym_Bild(7, 1) = BildVonDatei( _
            Pfad_PlanEx & "Symbole\KopMark_Unten.bmp")
#End Region

        ' Loads each of the 14 DrSym_Bild symbol types four times, once per rotation index 0 to 3,
        ' making 56 loads. Slots 1 to 3 start out as the same file as slot 0 and are rewritten by
        ' the rotation loop at the end.
        intlauf1 = 0 : Do
            DrSym_Bild(0, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Gerade.bmp")
            DrSym_Bild(1, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Bogen.bmp")
            DrSym_Bild(2, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Diag_Diagonal.bmp")
            DrSym_Bild(3, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Ende.bmp")
            DrSym_Bild(4, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Abzw_Gerade.bmp")
            DrSym_Bild(5, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Abzw_Diagonal.bmp")
            DrSym_Bild(6, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Dreiweg.bmp")
            DrSym_Bild(7, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Verzweig.bmp")
            DrSym_Bild(8, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Kreuz.bmp")
            DrSym_Bild(9, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_EKW.bmp")
            DrSym_Bild(10, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_DKW.bmp")
            DrSym_Bild(11, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_DiagKreuz.bmp")
            DrSym_Bild(12, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Signal.bmp")
            DrSym_Bild(13, intLauf1) = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Signal_OhneRiUm.bmp")
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 3
        ' These three are single bitmaps with no rotation or size slots.
        DrSym_Grund = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Grund.bmp")
        DrSym_KippHori = BildVonDatei( _
                Pfad_PlanEx & "Symbole\SymDreh_Kippen_Hori.bmp")
        DrSym_KippVert = BildVonDatei( _
               Pfad_PlanEx & "Symbole\SymDreh_Kippen_Vert.bmp")

        ' Pre-fills GlSym_Steu(symbol 0 to 12, set 0 to 1) with 35-pixel bases, giving the strip
        ' copy below 26 targets to draw into.
        intLauf1 = 0 : Do                           ' Initialisiere Steuerung
            intlauf2 = 0 : Do
                GlSym_Steu(intLauf1, intLauf2) = BildVonDatei( _
                    Pfad_PlanEx & "Symbole\SymNorm35_Grund.bmp")
            intlauf2 = intlauf2 + 1 : Loop Until intlauf2 > 1
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 12

        ' Control symbols are cut only at 35 pixels in this method, and the base bitmaps above
        ' have the same size.
        intSymbreite = 35 : intSymHoehe = 35
        imgSymbol = _
               BildVonDatei(Pfad_PlanEx & "Symbole\SteuStreck20.bmp")
        ' The outer loop picks the set and the inner loop the symbol, so all 13 tiles of set 0 are
        ' drawn before set 1 starts.
        intlauf2 = 0 : Do
            intLauf1 = 0 : Do                       ' Kopiere Symbol in Balken
                ' Both loops stop at the same bounds used in the pre-fill, 12 and 1, so every slot
                ' drawn here already exists.
                gs = Graphics.FromImage(GlSym_Steu(intLauf1, intlauf2))
                ' Two sets of 13 symbols share one strip, and set intlauf2 starts 455 pixels
                ' further right. For example, set 1, symbol 2 starts at 455 + 2 × 35 = 525.
                intposx = intlauf2 * 455 + intLauf1 * intSymbreite
                ' The largest source x is 455 + 12 × 35 = 875, so the strip must be at least 910
                ' pixels wide.
                gs.DrawImage(imgSymbol, 0, 0, New Rectangle(intposx, intposy, _
                intSymbreite, intSymHoehe), GraphicsUnit.Pixel)
            intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 12
        intlauf2 = intlauf2 + 1 : Loop Until intlauf2 > 1
#End Region
#Region "Initialisieren Toolbox-Elemente"

        ' Scratch bitmaps: indices 0 to 3 hold the four size bases, and index 4 holds the rotation
        ' base. Index 4 must exist before the rotation loop below draws into it.
        GlSym_Temp(0) = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymNorm12_Grund.bmp")
        GlSym_Temp(1) = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymNorm17_Grund.bmp")
        GlSym_Temp(2) = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymNorm35_Grund.bmp")
        GlSym_Temp(3) = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymNorm51_Grund.bmp")
        GlSym_Temp(4) = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymDreh_Grund.bmp")

        ' Toolbox and view icons, each a whole file, usually in an active and an inactive variant.
        ' Nothing in this method tiles or changes them.
        Sym_ZoomPlus_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Zoom_Plus_Aktiv.bmp")
        Sym_ZoomMinus_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Zoom_Minus_Aktiv.bmp")
        Sym_ZoomPlus_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Zoom_Plus_Deakt.bmp")
        Sym_ZoomMinus_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Zoom_Minus_Deakt.bmp")
        Sym_Loesch_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymMark_Loesch.bmp")
        Sym_Loesch_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymNorm_Loesch.bmp")
        Sym_StaZiLoesch_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_StaZiLoesch_Aktiv.bmp")
        Sym_StaZiLoesch_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_StaZiLoesch_Deakt.bmp")
        Sym_DieZeiAend_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_DieZeiAend_Aktiv.bmp")
        Sym_DieZeiAend_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_DieZeiAend_Deakt.bmp")
        Sym_Ausricht_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymAusAktiv.bmp")
        Sym_Ausricht_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymAusDeakt.bmp")
        Sym_Zug_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymZugAktiv.bmp")
        Sym_Zug_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymZugDeakt.bmp")
        ' These two toolbox images have a single variant each, with no active or inactive pair.
        Sym_Funkt_Export = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Toolbox_06.bmp")
        Sym_Funkt_Automatik = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Toolbox_11.bmp")
        ' The same pattern with Aktiv and Inakt suffixes for the DiZeile and DiPlan images.
        Sym_DiZeile_Move_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymDiPla_Move.bmp")
        Sym_DiZeile_Move_Inakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymDiPla_Move_Inakt.bmp")
        Sym_DiPlan_Analyse_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymDiPla_Analyse_Aktiv.bmp")
        Sym_DiPlan_Analyse_Inakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SymDiPla_Analyse_Inakt.bmp")
        ' Three pieces, L, M and R, for each of the three FahrStr states: Ina, Akt and Aus.
        FahrStrIna_L = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrIna_L.bmp")
        FahrStrIna_M = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrIna_M.bmp")
        FahrStrIna_R = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrIna_R.bmp")
        FahrStrAkt_L = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrAkt_L.bmp")
        FahrStrAkt_M = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrAkt_M.bmp")
        FahrStrAkt_R = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrAkt_R.bmp")
        FahrStrAus_L = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrAus_L.bmp")
        FahrStrAus_M = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrAus_M.bmp")
        FahrStrAus_R = BildVonDatei(Pfad_PlanEx & _
            "Symbole\FaStrAus_R.bmp")

        ' Three display toggles, each with an active image, an inactive image and a third AnzLoe
        ' or Loeschen variant.
        ZielKonfliktAnzeigeAktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_WeiKonf_Aktiv.bmp")
        ZielKonfliktAnzeigeInaktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_WeiKonf_Inaktiv.bmp")
        ZielKonfliktAnzeigeAnzLoe = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_WeiKonf_AnzLoe.bmp")
        WeichenAnzeigeAktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Weichen_Aktiv.bmp")
        WeichenAnzeigeInaktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Weichen_Inaktiv.bmp")
        WeichenAnzeigeLoeschen = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Weichen_AnzLoe.bmp")
        ZielKnotenAnzeigeAktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Knoten_Aktiv.bmp")
        ZielKnotenAnzeigeInaktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Knoten_Inaktiv.bmp")
        ZielKnotenAnzeigeAnzLoe = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Sym_Knoten_AnzLoe.bmp")

        ' Direction images for both orientations at each of the four sizes. They are separate
        ' fields rather than arrays indexed by size, so callers choose them by name.
        SigRicht51_WestOst = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SigRicht51_WestOst.bmp")
        SigRicht51_OstWest = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SigRicht51_OstWest.bmp")
        SigRicht35_WestOst = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SigRicht35_WestOst.bmp")
        SigRicht35_OstWest = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SigRicht35_OstWest.bmp")
        SigRicht17_WestOst = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SigRicht17_WestOst.bmp")
        SigRicht17_OstWest = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SigRicht17_OstWest.bmp")
        SigRicht12_WestOst = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SigRicht12_WestOst.bmp")
        SigRicht12_OstWest = BildVonDatei(Pfad_PlanEx & _
            "Symbole\SigRicht12_OstWest.bmp")

        ' The Bock images use the same two-orientations-by-four-sizes layout as the SigRicht
        ' images above.
        BockRicht51_WestOst = BildVonDatei(Pfad_PlanEx & _
            "Symbole\BockRicht51_WestOst.bmp")
        BockRicht51_OstWest = BildVonDatei(Pfad_PlanEx & _
            "Symbole\BockRicht51_OstWest.bmp")
        BockRicht35_WestOst = BildVonDatei(Pfad_PlanEx & _
            "Symbole\BockRicht35_WestOst.bmp")
        BockRicht35_OstWest = BildVonDatei(Pfad_PlanEx & _
            "Symbole\BockRicht35_OstWest.bmp")
        BockRicht17_WestOst = BildVonDatei(Pfad_PlanEx & _
            "Symbole\BockRicht17_WestOst.bmp")
        BockRicht17_OstWest = BildVonDatei(Pfad_PlanEx & _
            "Symbole\BockRicht17_OstWest.bmp")
        BockRicht12_WestOst = BildVonDatei(Pfad_PlanEx & _
            "Symbole\BockRicht12_WestOst.bmp")
        BockRicht12_OstWest = BildVonDatei(Pfad_PlanEx & _
            "Symbole\BockRicht12_OstWest.bmp")

        ' Four arrows, each in an Aktiv and a Deakt variant.
        Pfeil_links_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Pfeil_links_Aktiv.bmp")
        Pfeil_links_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Pfeil_links_Deakt.bmp")
        Pfeil_rechts_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Pfeil_rechts_Aktiv.bmp")
        Pfeil_rechts_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Pfeil_rechts_Deakt.bmp")
        Pfeil_oben_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Pfeil_oben_Aktiv.bmp")
        Pfeil_oben_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Pfeil_oben_Deakt.bmp")
        Pfeil_unten_Aktiv = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Pfeil_unten_Aktiv.bmp")
        Pfeil_unten_Deakt = BildVonDatei(Pfad_PlanEx & _
            "Symbole\Pfeil_unten_Deakt.bmp")

        ' Offset table for indices 0 to 4. Index 0 means no shift, 1 and 3 hold minus and plus
        ' Hoehe_Diff, and 2 and 4 hold minus and plus GlAnl_Abstand, so each pair mirrors around
        ' zero. Both values are read once here, so they must be set before this method runs, and a
        ' later change does not reach this table.
        BlockTab_HoehenDiff(0) = 0
        BlockTab_HoehenDiff(1) = Hoehe_Diff * -1
        BlockTab_HoehenDiff(2) = GlAnl_Abstand * -1
        BlockTab_HoehenDiff(3) = Hoehe_Diff
        BlockTab_HoehenDiff(4) = GlAnl_Abstand

        ' Symbole Drehen
        intLauf1 = 0 : Do
            ' Rotation index 0 is skipped, so DrSym_Bild(i, 0) keeps its file image. For 1 to 3,
            ' the slot image is drawn onto GlSym_Temp(4), P03_SymbolDrehen is called with the
            ' type, 0, the rotation index and 4, and GlSym_Temp(4) is drawn back over the slot.
            ' For example, type 5 at index 2 ends up holding whatever GlSym_Temp(4) contains after
            ' that call.
            byRichtung = 1 : Do
                ' GlSym_Temp(4) is not cleared between passes in this method. The slot image is
                ' drawn over whatever the previous pass left there.
                gs = Graphics.FromImage(GlSym_Temp(4))
                gs.DrawImage(DrSym_Bild(intLauf1, byRichtung), 0, 0)
                ' This call must come after the copy into the scratch bitmap and before the copy
                ' back, because the value written into the slot is read from GlSym_Temp(4) in
                ' between.
                P03_SymbolDrehen(intLauf1, 0, byRichtung, 4)
                gsnew = Graphics.FromImage(DrSym_Bild(intLauf1, byRichtung))
                ' Drawing back at (0, 0) overwrites the file image in that slot. The outer bound
                ' of 13 gives exactly 14 passes, matching the types 0 to 13 loaded above.
                gsnew.DrawImage(GlSym_Temp(4), 0, 0)
             byRichtung = byRichtung + 1 : Loop Until byRichtung > 3
        intLauf1 = intLauf1 + 1 : Loop Until intLauf1 > 13
#End Region
#Region "Initiale Gleisart für Planelement Bogenweichen öffnen"
        ' Five consecutive track IDs, 421 to 425, for indices 0 to 4 of GBS_GleisID_Ausw.
        GBS_GleisID_Ausw(0) = 421
        GBS_GleisID_Ausw(1) = 422
        GBS_GleisID_Ausw(2) = 423
        GBS_GleisID_Ausw(3) = 424
        GBS_GleisID_Ausw(4) = 425
#End Region


    End Sub

#End Region

End Class
