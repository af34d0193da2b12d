Partial Public Class Form33
    Inherits System.Windows.Forms.Form

    'GBS: Die Knoten einer Weichenstraße


    'GBS: Struktur einer Weichenstraße
    'Weichen Record Weiche
    'GBS: Weichenweg
    'Weichen Record Weiche
    'GBS: Weichen Richtung
    'Weichen Record Weiche
    'GBS: Weichen Verzweigungsrichtung
    'GBS: Weichen Symbol
    'GBS: Weichen Ausrichtung


    'GBS: Struktur einer Weichenstraße
    'Vorsignal Record PassZie


    'TB/TW: Strukturen

    ' Struktur Strecke Symbol
    ' Struktur Strecke Ausrichtung

    ' *** Diplan: Aktuelle X und Y Indices (SteuStreckYInd)

    ''' <summary>
    ''' The caller's counter moves to the next shared-node slot. xK is a Byte, so passing 255 throws
    ''' OverflowException under VB's default overflow checks, whatever DiPla_DimGemKnoten holds.
    ''' </summary>
    Private Sub P3205_GemKnotenIndErhoehen(ByRef xK As Byte)
        'diese Routine erhöht den Gemeinsame Knoten Index 
        'und vergrößert die Arrays für gemeinsame Knoten bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        xK += 1
        ' Only the last dimension grows, because ReDim Preserve may change only the last bound.
        ' The fixed 100 must match the bound the array was first created with, or ReDim Preserve
        ' fails at run time.
        If xK > PlanEx_Main.DiPla_DimGemKnoten Then
            ' Growth is in steps of 10. The index rises by one per call, so one step always covers
            ' it. For example, with Dim 10 and index 10, the index becomes 11 and Dim becomes 20.
            PlanEx_Main.DiPla_DimGemKnoten += 10
            ReDim Preserve _
                PlanEx_Main.DiPla_GemKnotenKonflikte(100, PlanEx_Main.DiPla_DimGemKnoten)
        End If
    End Sub
    ''' <summary>
    ''' Both arrays grow to exactly d with no headroom, so X and Y always share the same upper
    ''' bound. A smaller d leaves them unchanged.
    ''' </summary>
    Private Sub P3206_PrioWeicheEinstellen(ByVal d As Byte)
        'diese Routine vergrößert wenn nötig die Arrays der Prioweichen
        ' A U F R U F : P14
        ' X X X X X X :
        If d > PrioWeicheDim Then
            ReDim Preserve PrioWeiche_X(d)
            ReDim Preserve PrioWeiche_Y(d)
            PrioWeicheDim = d
        End If
    End Sub
    ''' <summary>
    ''' The index is raised before the check, so the new index is the slot that must fit. For
    ''' example, with Ind 5 and Dim 5, Ind becomes 6 and all six arrays are grown to 10.
    ''' </summary>
    Private Sub P3207_DiPla_NaechstenIndWeichenEinstellen()
        'diese Routine erhöht den Weichen Index 
        'für die automatische Erstellung des Diagramms
        'und vergrößert die Arrays bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        PlanEx_Main.DiPla_IndWeichen += 1
        ' The six Konflikt arrays are indexed in parallel and must keep one common last bound. A
        ' new parallel array has to be grown here too.
        If PlanEx_Main.DiPla_IndWeichen > PlanEx_Main.DiPla_DimWeichen Then
            PlanEx_Main.DiPla_DimWeichen += 5
            ' Only the last bound may change under ReDim Preserve, so the 100 and 7 must stay as
            ' created.
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeichen(100, 7, PlanEx_Main.DiPla_DimWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiStat(100, 7, PlanEx_Main.DiPla_DimWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiRich(100, 7, PlanEx_Main.DiPla_DimWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiVerz(100, 7, PlanEx_Main.DiPla_DimWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiSymb(100, 7, PlanEx_Main.DiPla_DimWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiAusr(100, 7, PlanEx_Main.DiPla_DimWeichen)
        End If
    End Sub
    ''' <summary>
    ''' This works the same way as P3207, but for the Weg1 set of six parallel arrays.
    ''' </summary>
    Private Sub P3208_DiPla_NaechstenIndWeichWeg1Einstellen()
        'diese Routine erhöht den Wechselweg1 Index 
        'für die automatische Erstellung des Diagramms
        'und vergrößert die Arrays bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        PlanEx_Main.DiPla_IndWeichWeg1 += 1
        If PlanEx_Main.DiPla_IndWeichWeg1 > PlanEx_Main.DiPla_DimWeichWeg1 Then
            PlanEx_Main.DiPla_DimWeichWeg1 += 5
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeichWeg1(100, 7, PlanEx_Main.DiPla_DimWeichWeg1)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiStatWeg1(100, 7, PlanEx_Main.DiPla_DimWeichWeg1)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiRichWeg1(100, 7, PlanEx_Main.DiPla_DimWeichWeg1)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiVerzWeg1(100, 7, PlanEx_Main.DiPla_DimWeichWeg1)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiSymbWeg1(100, 7, PlanEx_Main.DiPla_DimWeichWeg1)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiAusrWeg1(100, 7, PlanEx_Main.DiPla_DimWeichWeg1)
        End If
    End Sub
    ''' <summary>
    ''' This works the same way as P3207, but for the Weg2 set of six parallel arrays.
    ''' </summary>
    Private Sub P3209_DiPla_NaechstenIndWeichWeg2Einstellen()
        'diese Routine erhöht den Wechselweg2 Index 
        'für die automatische Erstellung des Diagramms
        'und vergrößert die Arrays bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        PlanEx_Main.DiPla_IndWeichWeg2 += 1
        If PlanEx_Main.DiPla_IndWeichWeg2 > PlanEx_Main.DiPla_DimWeichWeg2 Then
            PlanEx_Main.DiPla_DimWeichWeg2 += 5
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeichWeg2(100, 7, PlanEx_Main.DiPla_DimWeichWeg2)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiStatWeg2(100, 7, PlanEx_Main.DiPla_DimWeichWeg2)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiRichWeg2(100, 7, PlanEx_Main.DiPla_DimWeichWeg2)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiVerzWeg2(100, 7, PlanEx_Main.DiPla_DimWeichWeg2)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiSymbWeg2(100, 7, PlanEx_Main.DiPla_DimWeichWeg2)
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktWeiAusrWeg2(100, 7, PlanEx_Main.DiPla_DimWeichWeg2)
        End If
    End Sub
    ''' <summary>
    ''' Wei_Ind is set to i on every call, even when nothing grows. The arrays grow to exactly i,
    ''' and all eight keep Wei_Dim as their common upper bound.
    ''' </summary>
    Private Sub P3210_Index_Wei_IndEinstellen(ByVal i As Short)
        'Wei_Ind festlegen, und die Arrays Wei_Dim anpassen
        ' A U F R U F : P12   P14
        ' X X X X X X :
        If i > PlanEx_Main.Wei_Dim Then
            PlanEx_Main.Wei_Dim = i
            ReDim Preserve PlanEx_Main.Wei_AnzProWeiche(PlanEx_Main.Wei_Dim)
            ReDim Preserve PlanEx_Main.Wei_FahrSchema(PlanEx_Main.Wei_Dim)
            ReDim Preserve PlanEx_Main.Wei_Symbol(PlanEx_Main.Wei_Dim)
            ReDim Preserve PlanEx_Main.Wei_Ausrichtung(PlanEx_Main.Wei_Dim)
            ReDim Preserve PlanEx_Main.Wei_PosX(PlanEx_Main.Wei_Dim)
            ReDim Preserve PlanEx_Main.Wei_PosY(PlanEx_Main.Wei_Dim)
            ReDim Preserve PlanEx_Main.Wei_Status(PlanEx_Main.Wei_Dim)
            ReDim Preserve PlanEx_Main.Wei_KzFrei(PlanEx_Main.Wei_Dim)
        End If
        PlanEx_Main.Wei_Ind = i
    End Sub
    Private Sub P3211_DiPla_NaechstenIndPassZieEinstellen()
        'diese Routine erhöht den  PassZie Index 
        'für die automatische Erstellung des Diagramms
        'und vergrößert die Arrays bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        PlanEx_Main.DiPla_IndPassZie += 1
        If PlanEx_Main.DiPla_IndPassZie > PlanEx_Main.DiPla_DimPassZie Then
            PlanEx_Main.DiPla_DimPassZie += 5
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktPassZie(100, 7, PlanEx_Main.DiPla_DimPassZie)
        End If
    End Sub
    Private Sub P3212_DiPla_NaechstenIndPassZieWeg1Einstellen()
        'diese Routine erhöht den  PassZieWeg1 Index 
        'für die automatische Erstellung des Diagramms
        'und vergrößert die Arrays bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        PlanEx_Main.DiPla_IndPassZieWeg1 += 1
        If PlanEx_Main.DiPla_IndPassZieWeg1 > PlanEx_Main.DiPla_DimPassZieWeg1 Then
            PlanEx_Main.DiPla_DimPassZieWeg1 += 5
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktPassZieWeg1(100, 7, PlanEx_Main.DiPla_DimPassZieWeg1)
        End If
    End Sub
    Private Sub P3213_DiPla_NaechstenIndPassZieWeg2Einstellen()
        'diese Routine erhöht den  PassZieWeg2 Index 
        'für die automatische Erstellung des Diagramms
        'und vergrößert die Arrays bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        PlanEx_Main.DiPla_IndPassZieWeg2 += 1
        If PlanEx_Main.DiPla_IndPassZieWeg2 > PlanEx_Main.DiPla_DimPassZieWeg2 Then
            PlanEx_Main.DiPla_DimPassZieWeg2 += 5
            ReDim Preserve _
                PlanEx_Main.DiPla_KonfliktPassZieWeg2(100, 7, PlanEx_Main.DiPla_DimPassZieWeg2)
        End If
    End Sub
    ''' <summary>
    ''' This grows Pas_AnzProPassZie to exactly i and always sets Pas_Ind to i.
    ''' </summary>
    Private Sub P3214_Index_Pas_IndEinstellen(ByVal i As Short)
        'Pas_Ind festlegen, und die Arrays Pas_Dim anpassen
        ' A U F R U F : P12   P14
        ' X X X X X X :
        If i > PlanEx_Main.Pas_Dim Then
            PlanEx_Main.Pas_Dim = i
            ReDim Preserve PlanEx_Main.Pas_AnzProPassZie(i)
        End If
        PlanEx_Main.Pas_Ind = i
    End Sub
    ''' <summary>
    ''' xK is a Byte, so incrementing from 255 throws OverflowException.
    ''' </summary>
    Private Sub P3215_GemWeichenIndErhoehen(ByRef xK As Byte)
        'diese Routine erhöht den Gemeinsame Weichen Index 
        'und vergrößert die Arrays für gemeinsame Weichen bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        xK += 1
        ' The six GemWei arrays are parallel and grow together in steps of 10. Only their last
        ' bound changes.
        If xK > PlanEx_Main.DiPla_DimGemWeichen Then
            PlanEx_Main.DiPla_DimGemWeichen += 10
            ReDim Preserve _
                PlanEx_Main.DiPla_GemWeichenKonflikte(100, PlanEx_Main.DiPla_DimGemWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_GemWeiKonStat(100, PlanEx_Main.DiPla_DimGemWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_GemWeiKonRich(100, PlanEx_Main.DiPla_DimGemWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_GemWeiKonVerz(100, PlanEx_Main.DiPla_DimGemWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_GemWeiKonSymb(100, PlanEx_Main.DiPla_DimGemWeichen)
            ReDim Preserve _
                PlanEx_Main.DiPla_GemWeiKonAusr(100, PlanEx_Main.DiPla_DimGemWeichen)
        End If
    End Sub
    ''' <summary>
    ''' Here the counter is a Short, so unlike the Byte counters it can pass 255.
    ''' </summary>
    Private Sub P3216_GemPassZieIndErhoehen(ByRef xK As Short)
        'diese Routine erhöht den GemPassZie Index 
        'und vergrößert die Arrays für gemeinsame PassZie bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        xK += 1
        If xK > PlanEx_Main.DiPla_DimGemPassZie Then
            PlanEx_Main.DiPla_DimGemPassZie += 10
            ReDim Preserve _
                PlanEx_Main.DiPla_GemPassZieKonflikte(100, PlanEx_Main.DiPla_DimGemPassZie)
        End If
    End Sub
    ''' <summary>
    ''' The array grows to exactly w. AnzWeiVerwDim then records the new upper bound.
    ''' </summary>
    Private Sub P3217_AnzWeiVerwEinstellen(ByVal w As Short)
        'diese Routine vergrößert bei Bedarf die Arrays der Anzahl zu verwendender Weichen
        ' A U F R U F : P14
        ' X X X X X X :
        If w > AnzWeiVerwDim Then
            ReDim Preserve AnzWeiVerw(w)
            AnzWeiVerwDim = w
        End If
    End Sub
    Private Sub P3218_WeiGleisNrIndErhoehen(ByRef xW As Short)
        'diese Routine erhöht den Weichen Index 
        'und vergrößert die Arrays für den Transfer der Ploikennummern bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        xW += 1
        ' WeiGleisNr and WeiGleisGrust are grown together so they stay the same length.
        If xW > PlanEx_Main.WeiGleisNrDim Then
            PlanEx_Main.WeiGleisNrDim += 10
            ReDim Preserve PlanEx_Main.WeiGleisNr(PlanEx_Main.WeiGleisNrDim)
            ReDim Preserve PlanEx_Main.WeiGleisGrust(PlanEx_Main.WeiGleisNrDim)
        End If
    End Sub
    ''' <summary>
    ''' k is only read here. The array grows by at least 5, or straight to k if k is further out.
    ''' For example, with Dim 10, k 12 gives 15 and k 20 gives 20.
    ''' </summary>
    Private Sub P3219_AnzKnoVerwIndEinstellen(ByRef k As Short)
        '---------------------------------------------------------------------
        'diese Routine kontrolliert ob das Array ausreichend dimensioniert ist
        'und vergrößert dieses bei Bedarf
        ' A U F R U F : P14
        ' X X X X X X :
        If k > AnzKnoVerw_Dim Then
            ' AnzKnoVerw_Dim is a Byte, so a bound above 255 throws OverflowException.
            AnzKnoVerw_Dim += 5
            If k > AnzKnoVerw_Dim Then
                AnzKnoVerw_Dim = k
            End If
            ReDim Preserve AnzKnoVerw(AnzKnoVerw_Dim)
        End If
    End Sub
    Private Sub P3220_GBSWeiStraKnotenInd_Einstellen()
        'GBSWeiStraKnotenInd festlegen 
        'und ggf die Arrays vergrößern
        ' A U F R U F : P14
        ' X X X X X X :
        GBS_WeiStra_Knoten_Ind += 1
        ' The index is raised before the check and grows in steps of 5. One step always covers a
        ' single increment.
        If GBS_WeiStra_Knoten_Ind > GBS_WeiStra_Knoten_Dim Then
            GBS_WeiStra_Knoten_Dim += 5
            ReDim Preserve GBS_WeiStra_Knoten(255, GBS_WeiStra_Knoten_Dim)
        End If
    End Sub
    Private Sub P3221_GBSWeiStraWeichenInd_Einstellen()
        'GBSWeiStraWeichenInd festlegen 
        'und ggf die Arrays vergrößern
        ' A U F R U F : P14
        ' X X X X X X :
        GBS_WeiStra_Weichen_Ind += 1
        ' The six GBS_WeiStra Weichen arrays share one second bound, so a Weichen index valid in
        ' one is valid in all.
        If GBS_WeiStra_Weichen_Ind > GBS_WeiStra_Weichen_Dim Then
            GBS_WeiStra_Weichen_Dim += 5
            ReDim Preserve GBS_WeiStra_Weichen(255, GBS_WeiStra_Weichen_Dim)
            ReDim Preserve GBS_WeiStra_WeiStat(255, GBS_WeiStra_Weichen_Dim)
            ReDim Preserve GBS_WeiStra_WeiRich(255, GBS_WeiStra_Weichen_Dim)
            ReDim Preserve GBS_WeiStra_WeiVerz(255, GBS_WeiStra_Weichen_Dim)
            ReDim Preserve GBS_WeiStra_WeiSymb(255, GBS_WeiStra_Weichen_Dim)
            ReDim Preserve GBS_WeiStra_WeiAusr(255, GBS_WeiStra_Weichen_Dim)
        End If
    End Sub
    ''' <summary>
    ''' This grows the array to exactly KnotenNr, then counts one more use of that node. The Byte
    ''' conversion throws for a KnotenNr above 255, and the Byte count throws when it passes 255.
    ''' </summary>
    Private Sub P3222_GBS_Knoten_AnzVerwendEinstellen(ByVal KnotenNr As Short)
        'GBS_Knoten_AnzVerwend festlegen 
        'und ggf die Arrays vergrößern
        ' A U F R U F : P14
        ' X X X X X X :
        If KnotenNr > GBS_Knoten_AnzVerwend_Dim Then
            ReDim Preserve GBS_Knoten_AnzVerwend(KnotenNr)
            GBS_Knoten_AnzVerwend_Dim = CType(KnotenNr, Byte)
        End If
        GBS_Knoten_AnzVerwend(KnotenNr) += 1
    End Sub
    ''' <summary>
    ''' Here the bound is a Short, but each use count is still a Byte, so a 256th use of one Weiche
    ''' throws OverflowException.
    ''' </summary>
    Private Sub P3223_GBS_Weichen_AnzVerwendEinstellen(ByVal WeicheNr As Short)
        'GBS_Weichen_AnzVerwend festlegen 
        'und ggf die Arrays vergrößern
        ' A U F R U F : P14
        ' X X X X X X :
        If WeicheNr > GBS_Weichen_AnzVerwend_Dim Then
            ReDim Preserve GBS_Weichen_AnzVerwend(WeicheNr)
            GBS_Weichen_AnzVerwend_Dim = WeicheNr
        End If
        GBS_Weichen_AnzVerwend(WeicheNr) += 1
    End Sub
    Private Sub P3224_GBSWeiStraPassZieInd_Einstellen()
        'GBSWeiStraPassZieInd festlegen 
        'und ggf die Arrays vergrößern
        ' A U F R U F : P14
        ' X X X X X X :
        GBS_WeiStra_PassZie_Ind += 1
        If GBS_WeiStra_PassZie_Ind > GBS_WeiStra_PassZie_Dim Then
            GBS_WeiStra_PassZie_Dim += 5
            ReDim Preserve GBS_WeiStra_PassZie(255, GBS_WeiStra_PassZie_Dim)
        End If
    End Sub
    ''' <summary>
    ''' This writes symbol and orientation codes into the shared SteuStreck grid, starting at StX
    ''' and StY. Both arrays must already be large enough for columns StX to StX+13 on every row
    ''' reached.
    ''' </summary>
    Private Sub P4000A_SteuerkreisEingang_OhneGBS()
        'Routine erzeugt einen Ringeingang ohne GBS.
        'Es gibt als Eingabe die Zugfolge-Fahrstraße und die darauf folgenden Abhängig-Fahrstraßen.
        ' A U F R U F : P13
        ' X X X X X X :
        Dim aI As Byte
        ' This is the Zugfolge row. Every later write goes to the row that P96_SteuStreckYErhoehen
        ' leaves in StY.
        SteuStreck_Symbol(StX, StY) = 1
        SteuStreck_Ausrichtung(StX, StY) = 0
        P96_SteuStreckYErhoehen(-1)
        SteuStreck_Symbol(StX, StY) = 1
        SteuStreck_Ausrichtung(StX, StY) = 0
        'Abhängig Fahrstraßen
        For aI = 0 To 6
            ' Seven passes add seven rows with symbol 1. There is no row step after the loop, so
            ' the symbol 10 written next lands in the last of these rows and replaces its 1.
            P96_SteuStreckYErhoehen(-1)
            SteuStreck_Symbol(StX, StY) = 1
            SteuStreck_Ausrichtung(StX, StY) = 0
        Next
        'verknüpfungen des MG 2 (Fahrstr) untereinander
        SteuStreck_Symbol(StX, StY) = 10
        SteuStreck_Ausrichtung(StX, StY) = 0
        SteuStreck_Symbol(StX + 1, StY) = 0
        SteuStreck_Ausrichtung(StX + 1, StY) = 0
        SteuStreck_Symbol(StX + 2, StY) = 5
        SteuStreck_Ausrichtung(StX + 2, StY) = 1
        ' From here on, the row carries symbol 2 at StX and symbol 7 at StX+2, with orientation 1.
        P96_SteuStreckYErhoehen(-1)
        SteuStreck_Symbol(StX, StY) = 2
        SteuStreck_Ausrichtung(StX, StY) = 0
        SteuStreck_Symbol(StX + 1, StY) = 0
        SteuStreck_Ausrichtung(StX + 1, StY) = 0
        SteuStreck_Symbol(StX + 2, StY) = 7
        SteuStreck_Ausrichtung(StX + 2, StY) = 1
        ' Columns StX+3 to StX+13 are set to 0 in this row. Together with StX+1, the codes at StX
        ' and StX+2 are the only non-zero cells in columns StX to StX+13.
        SteuStreck_Symbol(StX + 3, StY) = 0
        SteuStreck_Ausrichtung(StX + 3, StY) = 0
        SteuStreck_Symbol(StX + 4, StY) = 0
        SteuStreck_Ausrichtung(StX + 4, StY) = 0
        SteuStreck_Symbol(StX + 5, StY) = 0
        SteuStreck_Ausrichtung(StX + 5, StY) = 0
        SteuStreck_Symbol(StX + 6, StY) = 0
        SteuStreck_Ausrichtung(StX + 6, StY) = 0
        SteuStreck_Symbol(StX + 7, StY) = 0
        SteuStreck_Ausrichtung(StX + 7, StY) = 0
        SteuStreck_Symbol(StX + 8, StY) = 0
        SteuStreck_Ausrichtung(StX + 8, StY) = 0
        SteuStreck_Symbol(StX + 9, StY) = 0
        SteuStreck_Ausrichtung(StX + 9, StY) = 0
        SteuStreck_Symbol(StX + 10, StY) = 0
        SteuStreck_Ausrichtung(StX + 10, StY) = 0
        SteuStreck_Symbol(StX + 11, StY) = 0
        SteuStreck_Ausrichtung(StX + 11, StY) = 0
        SteuStreck_Symbol(StX + 12, StY) = 0
        SteuStreck_Ausrichtung(StX + 12, StY) = 0
        SteuStreck_Symbol(StX + 13, StY) = 0
        SteuStreck_Ausrichtung(StX + 13, StY) = 0
    End Sub
End Class
