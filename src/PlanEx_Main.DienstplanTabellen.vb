' Keeps the shared state of a service plan in parallel arrays, and provides two routines that work
' on it. The arrays hold up to 101 plan rows, with up to eight targets per row and a path of steps
' per target. Three groups of conflict tables are stored as Short, Char or Byte arrays, each with
' a matching Dim counter. P55_DienstPlanLoeschen puts all of this back to its fill values before a
' plan is loaded. It only reallocates the conflict tables, so the per-row arrays must already be
' sized by other code. P54_KommaPunktWandlung swaps a decimal separator in a caller's string.
Partial Public Class PlanEx_Main

    ''' <summary>
    ''' P55_DienstPlanLoeschen sets this count back to zero.
    ''' </summary>
    Public Shared AnzZiele As Byte

    ''' <summary>
    ''' Indices 0 to 51 are filled with 255 only when P55 is called with KzSignaleLoeschen True, so
    ''' these arrays need at least 52 elements.
    ''' </summary>
    Public Shared StaZi_Gleis_X() As Byte
    Public Shared StaZi_Gleis_Y() As Byte
    Public Shared StaZi_Gleis_P() As Byte

    ''' <summary>
    ''' These are Short arrays, but P55 resets them to the same 255 as the Byte arrays above.
    ''' </summary>
    Public Shared StaZi_SchaSi_X() As Short
    Public Shared StaZi_SchaSi_Y() As Short

    ''' <summary>
    ''' Every per-row array indexed by plan row is walked from 0 to 100 by P55, so each needs at
    ''' least 101 elements.
    ''' </summary>
    Public Shared DiPla_StartGleis() As Byte

    ' Der 2. Index kennzeichnet die mgl. Ziel-Nummer (aktuell max. 8)
    Public Shared DiPla_ZielGleise(,) As Byte

    ''' <summary>
    ''' The second index runs from 0 to 7, like DiPla_ZielGleise. The third index is walked up to
    ''' and including DiPla_DimWeg.
    ''' </summary>
    Public Shared DiPla_Weg_X(,,) As Byte
    Public Shared DiPla_Weg_Y(,,) As Byte
    Public Shared DiPla_Weg_N(,,) As Boolean
    Public Shared DiPla_Weg_M(,,) As Boolean
    Public Shared DiPla_Weg_S(,,) As Boolean
    ''' <summary>
    ''' The three Char path arrays are reset to "X"c, not to a null character.
    ''' </summary>
    Public Shared DiPla_Weg_V(,,) As Char
    Public Shared DiPla_Weg_W(,,) As Char
    Public Shared DiPla_Weg_R(,,) As Char

    Public Shared DiPla_ZielGleisPlus() As Boolean

    Public Shared DiPla_ZweitWeg() As Boolean

    ''' <summary>
    ''' Each entry is reset to a string of eight spaces for second indices 0 to DiPla_DimFilter.
    ''' </summary>
    Public Shared DiPla_Filter(,) As String

    Public Shared DiPla_RichtUmkehr() As Boolean

    Public Shared DiPla_Verzoegerung() As Short
    Public Shared DiPla_WendeVerz() As Short

    Public Shared DiPla_Prioritaet() As Boolean
    Public Shared DiPla_StandFilter() As Boolean
    Public Shared DiPla_RoutenFilter() As Boolean

    Public Shared DiPla_SigStHalt() As Byte
    Public Shared DiPla_SigStFahrt() As Byte
    Public Shared DiPla_Sigkmh() As Short

    Public Shared DiPla_SigStFoZiHalt() As Byte
    Public Shared DiPla_SigStFoZiFahrt() As Byte
    Public Shared DiPla_SigFokmh() As Short

    Public Shared DiPla_KzSoundH() As Boolean
    Public Shared DiPla_SoundNameH() As String
    Public Shared DiPla_KzSoundF() As Boolean
    Public Shared DiPla_SoundNameF() As String

    Public Shared DiPla_StreGesch() As Short


    ''' <summary>
    ''' P55 uses these two bounds inclusively in its loops, and it never changes them.
    ''' </summary>
    Public Shared DiPla_DimWeg As Byte
    Public Shared DiPla_DimFilter As Byte

    ''' <summary>
    ''' P55 reallocates each of these arrays to 101 x 8 x 1 without Preserve, which discards all
    ''' earlier entries.
    ''' </summary>
    Public Shared DiPla_KonfliktKnoten(,,) As Short
    Public Shared DiPla_KonfliktKnoWeg1(,,) As Short
    Public Shared DiPla_KonfliktKnoWeg2(,,) As Short

    ''' <summary>
    ''' Each Dim counter here is zeroed together with the ReDim of its matching table.
    ''' </summary>
    Public Shared DiPla_DimKnoten As Byte
    Public Shared DiPla_DimKnoWeg1 As Byte
    Public Shared DiPla_DimKnoWeg2 As Byte

    ''' <summary>
    ''' The Weichen family has one Short table and parallel Char and Byte tables for each of the
    ''' three groups. All of them are reallocated to the same shape in P55.
    ''' </summary>
    Public Shared DiPla_KonfliktWeichen(,,) As Short
    Public Shared DiPla_KonfliktWeiStat(,,) As Char
    Public Shared DiPla_KonfliktWeiRich(,,) As Char
    Public Shared DiPla_KonfliktWeiVerz(,,) As Char
    Public Shared DiPla_KonfliktWeichWeg1(,,) As Short
    Public Shared DiPla_KonfliktWeiStatWeg1(,,) As Char
    Public Shared DiPla_KonfliktWeiRichWeg1(,,) As Char
    Public Shared DiPla_KonfliktWeiVerzWeg1(,,) As Char
    Public Shared DiPla_KonfliktWeiSymbWeg1(,,) As Byte
    Public Shared DiPla_KonfliktWeiAusrWeg1(,,) As Byte
    Public Shared DiPla_KonfliktWeichWeg2(,,) As Short
    Public Shared DiPla_KonfliktWeiStatWeg2(,,) As Char
    Public Shared DiPla_KonfliktWeiRichWeg2(,,) As Char
    Public Shared DiPla_KonfliktWeiVerzWeg2(,,) As Char
    Public Shared DiPla_KonfliktWeiSymbWeg2(,,) As Byte
    Public Shared DiPla_KonfliktWeiAusrWeg2(,,) As Byte

    Public Shared DiPla_DimWeichen As Byte
    Public Shared DiPla_DimWeichWeg1 As Byte
    Public Shared DiPla_DimWeichWeg2 As Byte

    Public Shared DiPla_KonfliktPassZie(,,) As Short
    Public Shared DiPla_KonfliktPassZieWeg1(,,) As Short
    Public Shared DiPla_KonfliktPassZieWeg2(,,) As Short

    Public Shared DiPla_DimPassZie As Byte
    Public Shared DiPla_DimPassZieWeg1 As Byte
    Public Shared DiPla_DimPassZieWeg2 As Byte

    Public Shared DiPla_IndKnoten, DiPla_IndKnoWeg1, DiPla_IndKnoWeg2 As Short
    Public Shared DiPla_IndWeichen, DiPla_IndWeichWeg1, DiPla_IndWeichWeg2 As Short
    Public Shared DiPla_IndPassZie, DiPla_IndPassZieWeg1, DiPla_IndPassZieWeg2 As Short
    Public Shared DiPla_KonfliktWeiSymb(,,), DiPla_KonfliktWeiAusr(,,) As Byte

    ' Gemeinsame (alte) Konflikte je Dienstplanzeile
    Public Shared DiPla_AnzAltZielGleise() As Byte
    Public Shared DiPla_AnzGemAltKnotenKonflikte(), DiPla_AnzGemAltWeiKonflikte(), DiPla_AnzGemAltPassZieKonflikte() As Short
    Public Shared DiPla_DimGemKnoten, DiPla_DimGemWeichen, DiPla_DimGemPassZie As Byte
    Public Shared DiPla_GemKnotenKonflikte(,), DiPla_GemWeichenKonflikte(,), DiPla_GemPassZieKonflikte(,) As Short
    Public Shared DiPla_GemWeiKonStat(,), DiPla_GemWeiKonRich(,), DiPla_GemWeiKonVerz(,) As Char
    Public Shared DiPla_GemWeiKonSymb(,), DiPla_GemWeiKonAusr(,) As Byte

    ' Widersprüche im Dienstplan (Form27)
    Public Shared DiWid_Index, DiWid_Dimen As Short
    Public Shared DiWid_DiPlaZeiQ(), DiWid_DiPlaZeiZ() As Byte
    Public Shared DiWid_DiPlaFilQ(), DiWid_DiPlaFilZ() As String

    ''' <summary>
    ''' P55 zeroes this pair together with the shrink of Kno_AnzProKnoten; Wei_Ind and Wei_Dim are
    ''' handled the same way with Wei_AnzProWeiche.
    ''' </summary>
    Public Shared Kno_Ind As Short
    Public Shared Kno_Dim As Short

    Public Shared Wei_Ind As Short
    Public Shared Wei_Dim As Short


    ''' <summary>
    ''' Changes only the first comma or period it finds, because each branch leaves the loop at
    ''' once. Feld is ByRef, so the caller's string changes in place through the Mid statement. For
    ''' example, "1,5" becomes "1.5", and "1.234,5" becomes "1,234,5". An empty string or Nothing
    ''' has length 0, so the loop does not run and the string is unchanged. CByte throws
    ''' OverflowException for strings longer than 255 characters.
    ''' </summary>
    Public Shared Sub P54_KommaPunktWandlung(ByRef Feld As String)

        ' --------------------------------------------------------------------------------------------
        ' Die Routine wandelt Kommas in Punkte und umgekehrt um.
        ' --------------------------------------------------------------------------------------------

        Dim Zaehler1 As Byte
        Dim Zaehler2 As Byte
        Dim Zaehler3 As Byte

        ' --------------------------------------------------------------------------------------------
        ' Bestimmung der Feldlänge (Anzahl Stellen, Trennzeichen und Nachkommastellen
        ' --------------------------------------------------------------------------------------------
        Zaehler1 = CByte(Len(Feld))

        ' --------------------------------------------------------------------------------------------
        ' Alle Stellen werden durchlaufen ...
        ' --------------------------------------------------------------------------------------------
        For Zaehler2 = 1 To Zaehler1

            ' --------------------------------------------------------------------------------------------
            ' Komma und Punkt werden umgewandelt
            ' --------------------------------------------------------------------------------------------
            If Mid(Feld, Zaehler2, 1) = "," Then
                ' Exit For stops the loop, so the character just written is not swapped back
                ' later.
                Mid(Feld, Zaehler2, 1) = "."
                Exit For
            ElseIf (Mid(Feld, Zaehler2, 1) = ".") Then
                Mid(Feld, Zaehler2, 1) = ","
                Exit For
            End If
        Next Zaehler2

    End Sub

    ''' <summary>
    ''' Clears the plan tables before a new plan is loaded. The KzSignaleLoeschen flag decides
    ''' whether the StaZi tables are cleared as well.
    ''' </summary>
    Public Shared Sub P55_DienstPlanLoeschen(ByVal KzSignaleLoeschen As Boolean)

        ' --------------------------------------------------------------------------------------------
        ' Die Routine löscht den DienstPlan, der zu Beginn neu geladen wird, bzw. geladen werden soll.
        ' --------------------------------------------------------------------------------------------

        Dim Zaehler1 As Short
        Dim Zaehler2 As Byte
        Dim Zaehler3 As Byte

        Dim Zaehler4 As Byte
        Dim Zaehler5 As Byte


        ' The last dimension is 0, so each row and target pair starts with a single slot.
        ReDim DiPla_KonfliktKnoten(100, 7, 0)
        ReDim DiPla_KonfliktKnoWeg1(100, 7, 0)
        ReDim DiPla_KonfliktKnoWeg2(100, 7, 0)

        DiPla_DimKnoten = 0
        DiPla_DimKnoWeg1 = 0
        DiPla_DimKnoWeg2 = 0


        ReDim DiPla_KonfliktWeichen(100, 7, 0)
        ReDim DiPla_KonfliktWeichWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeichWeg2(100, 7, 0)

        ReDim DiPla_KonfliktWeiStat(100, 7, 0)
        ReDim DiPla_KonfliktWeiRich(100, 7, 0)
        ReDim DiPla_KonfliktWeiVerz(100, 7, 0)

        ReDim DiPla_KonfliktWeiStatWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeiRichWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeiVerzWeg1(100, 7, 0)

        ReDim DiPla_KonfliktWeiAusrWeg1(100, 7, 0)
        ReDim DiPla_KonfliktWeiSymbWeg1(100, 7, 0)

        ReDim DiPla_KonfliktWeiStatWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeiRichWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeiVerzWeg2(100, 7, 0)

        ReDim DiPla_KonfliktWeiSymbWeg2(100, 7, 0)
        ReDim DiPla_KonfliktWeiAusrWeg2(100, 7, 0)

        DiPla_DimWeichen = 0
        DiPla_DimWeichWeg1 = 0
        DiPla_DimWeichWeg2 = 0


        ReDim DiPla_KonfliktPassZie(100, 7, 0)
        ReDim DiPla_KonfliktPassZieWeg1(100, 7, 0)
        ReDim DiPla_KonfliktPassZieWeg2(100, 7, 0)

        DiPla_DimPassZie = 0
        DiPla_DimPassZieWeg1 = 0
        DiPla_DimPassZieWeg2 = 0


        ' Without Preserve, the per-switch count array shrinks to one element, and that element is
        ' then set to zero.
        ReDim Wei_AnzProWeiche(0)

        Wei_AnzProWeiche(0) = 0

        Wei_Ind = 0 ' Anzahl aktuell gespeicherter Weichen
        Wei_Dim = 0


        ReDim Kno_AnzProKnoten(0)

        Kno_AnzProKnoten(0) = 0

        Kno_Ind = 0 ' Anzahl aktuell gespeicherter Knoten
        Kno_Dim = 0


        ' This fails with IndexOutOfRangeException if any per-row array was sized below 101
        ' elements.
        For Zaehler1 = 0 To 100

            ' Empty start and target entries are marked with 255, not with 0.
            DiPla_StartGleis(Zaehler1) = 255
            DiPla_ZielGleisPlus(Zaehler1) = False
            DiPla_ZweitWeg(Zaehler1) = False
            DiPla_RichtUmkehr(Zaehler1) = False
            DiPla_Verzoegerung(Zaehler1) = 0
            DiPla_WendeVerz(Zaehler1) = 0
            DiPla_Prioritaet(Zaehler1) = False

            DiPla_StandFilter(Zaehler1) = False
            DiPla_RoutenFilter(Zaehler1) = False

            DiPla_KzSoundH(Zaehler1) = False
            DiPla_SoundNameH(Zaehler1) = Nothing

            DiPla_KzSoundF(Zaehler1) = False
            DiPla_SoundNameF(Zaehler1) = Nothing

            DiPla_SigStHalt(Zaehler1) = 0
            DiPla_SigStFahrt(Zaehler1) = 0
            DiPla_Sigkmh(Zaehler1) = 0

            DiPla_SigStFoZiHalt(Zaehler1) = 0
            DiPla_SigStFoZiFahrt(Zaehler1) = 0
            DiPla_SigFokmh(Zaehler1) = 0

            DiPla_StreGesch(Zaehler1) = 0

            ' The eight target slots of a row are cleared together with the path steps that belong
            ' to each target.
            For Zaehler2 = 0 To 7

                DiPla_ZielGleise(Zaehler1, Zaehler2) = 255

                For Zaehler3 = 0 To DiPla_DimWeg

                    DiPla_Weg_X(Zaehler1, Zaehler2, Zaehler3) = 255
                    DiPla_Weg_Y(Zaehler1, Zaehler2, Zaehler3) = 255
                    DiPla_Weg_N(Zaehler1, Zaehler2, Zaehler3) = False
                    DiPla_Weg_M(Zaehler1, Zaehler2, Zaehler3) = False
                    DiPla_Weg_S(Zaehler1, Zaehler2, Zaehler3) = False

                    DiPla_Weg_V(Zaehler1, Zaehler2, Zaehler3) = "X"c
                    DiPla_Weg_W(Zaehler1, Zaehler2, Zaehler3) = "X"c
                    DiPla_Weg_R(Zaehler1, Zaehler2, Zaehler3) = "X"c

                Next Zaehler3

            Next Zaehler2

            ' Filters are cleared per row, separately from the eight target slots.
            For Zaehler2 = 0 To DiPla_DimFilter

                DiPla_Filter(Zaehler1, Zaehler2) = "        "

            Next Zaehler2


        Next Zaehler1

        ' With False, the StaZi coordinates stay as they are, so a reload keeps them.
        If KzSignaleLoeschen Then

            For Zaehler1 = 0 To 51

                StaZi_Gleis_X(Zaehler1) = 255
                StaZi_Gleis_Y(Zaehler1) = 255
                StaZi_Gleis_P(Zaehler1) = 255

                StaZi_SchaSi_X(Zaehler1) = 255
                StaZi_SchaSi_Y(Zaehler1) = 255

            Next Zaehler1

        End If

        ' These counters and the plan index are reset whatever the value of KzSignaleLoeschen.
        StaZi_VerlVon_X = 0
        StaZi_VerlVon_Y = 0

        DiPla_Index = 0
        AnzZiele = 0

        AnzSteuerGleise = 0

    End Sub

End Class
